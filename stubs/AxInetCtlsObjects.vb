' Stand-in for the Internet Transfer ActiveX control (AxInetCtlsObjects.AxInet) of frmUpdateSecurities:
' Execute fetches URL over System.Net without blocking the caller, then StateChanged is raised on the
' UI thread with state 12 (response completed) or 11 (no response); GetHeader and GetChunk read the response.
Namespace AxInetCtlsObjects

    Public Class DInetEvents_StateChangedEvent
        Public state As Short

        Public Sub New(ByVal state As Short)
            Me.state = state
        End Sub
    End Class

    Public Delegate Sub DInetEvents_StateChangedEventHandler(ByVal sender As Object, ByVal e As DInetEvents_StateChangedEvent)

    Public Class AxInet
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event StateChanged As DInetEvents_StateChangedEventHandler

        Public Property URL As String = ""
        Public Property OcxState As AxHost.State

        Private ResponseHeader As String = ""
        Private ResponseBody As String = ""
        Private ReadAt As Integer = 0

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Sub Execute()
            If Not IsHandleCreated Then CreateHandle()
            Dim Address As String = URL
            Dim Fetch As New System.Threading.Thread(Sub() Me.Fetch(Address))
            Fetch.IsBackground = True
            Fetch.Start()
        End Sub

        Private Sub Fetch(ByVal Address As String)
            Dim Header As String = "", Body As String = "", State As Short = 11
            Dim Response As System.Net.HttpWebResponse = Nothing
            Try
                Response = System.Net.WebRequest.Create(Address).GetResponse()
            Catch ex As System.Net.WebException
                Response = ex.Response
            End Try
            If Response IsNot Nothing Then
                ' The status line here always reads HTTP/1.1 and is followed by the headers as
                ' .NET formats them, not the exact header text the server sent.
                Header = "HTTP/1.1 " & CInt(Response.StatusCode) & " " & Response.StatusDescription & vbCrLf & Response.Headers.ToString()
                Using Reader As New System.IO.StreamReader(Response.GetResponseStream())
                    Body = Reader.ReadToEnd()
                End Using
                Response.Close()
                State = 12
            End If
            BeginInvoke(New Action(Sub()
                                       ResponseHeader = Header
                                       ResponseBody = Body
                                       ReadAt = 0
                                       RaiseEvent StateChanged(Me, New DInetEvents_StateChangedEvent(State))
                                   End Sub))
        End Sub

        Public Function GetHeader() As String
            Return ResponseHeader
        End Function

        Public Function GetChunk(ByVal Size As Integer) As Object
            Dim Chunk As String = Mid(ResponseBody, ReadAt + 1, Size)
            ReadAt = ReadAt + Chunk.Length
            Return Chunk
        End Function

    End Class

End Namespace
