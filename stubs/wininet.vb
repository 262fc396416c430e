' Stand-ins for the wininet.dll calls of Data.vb (InternetOpen, InternetConnect, HttpOpenRequest,
' HttpSendRequest, InternetReadFile, InternetCloseHandle): the same names and parameters, the request
' sent over System.Net. A handle is a number standing for a session, a connection or a request.
Partial Class Data

    Private Class WinINetHandle
        Public ServerName As String
        Public Port As Short
        Public Verb As String
        Public ObjectName As String
        Public Response As Byte()
        Public ReadAt As Integer
    End Class

    Private Shared ReadOnly WinINetHandles As New Dictionary(Of Integer, WinINetHandle)
    Private Shared WinINetLastHandle As Integer = 0

    Private Shared Function NewWinINetHandle(ByVal H As WinINetHandle) As Integer
        SyncLock WinINetHandles
            WinINetLastHandle = WinINetLastHandle + 1
            WinINetHandles(WinINetLastHandle) = H
            Return WinINetLastHandle
        End SyncLock
    End Function

    Private Shared Function FindWinINetHandle(ByVal hInet As Integer) As WinINetHandle
        SyncLock WinINetHandles
            If WinINetHandles.ContainsKey(hInet) Then Return WinINetHandles(hInet)
        End SyncLock
        Return Nothing
    End Function

    Private Shared Function InternetOpen(ByVal sAgent As String, ByVal lAccessType As Integer, ByVal sProxyName As String, ByVal sProxyBypass As String, ByVal lFlags As Integer) As Integer
        ' Agent, access type, proxy and flags are ignored here, unlike WinINet, which applies them
        ' to the session.
        Return NewWinINetHandle(New WinINetHandle)
    End Function

    Private Shared Function InternetConnect(ByVal hInternetSession As Integer, ByVal sServerName As String, ByVal nServerPort As Short, ByVal sUsername As String, ByVal sPassword As String, ByVal lService As Integer, ByVal lFlags As Integer, ByVal lContext As Integer) As Integer
        If FindWinINetHandle(hInternetSession) Is Nothing Then Return 0
        Return NewWinINetHandle(New WinINetHandle With {.ServerName = sServerName, .Port = nServerPort})
    End Function

    Private Shared Function HttpOpenRequest(ByVal hHttpSession As Integer, ByVal sVerb As String, ByVal sObjectName As String, ByVal sVersion As String, ByVal sReferer As String, ByVal something As Integer, ByVal lFlags As Integer, ByVal lContext As Integer) As Integer
        Dim Connection As WinINetHandle = FindWinINetHandle(hHttpSession)
        If Connection Is Nothing Then Return 0
        Return NewWinINetHandle(New WinINetHandle With {.ServerName = Connection.ServerName, .Port = Connection.Port, .Verb = sVerb, .ObjectName = sObjectName})
    End Function

    Private Shared Function HttpSendRequest(ByVal hHttpRequest As Integer, ByVal sHeaders As String, ByVal lHeadersLength As Integer, ByVal sOptional As String, ByVal lOptionalLength As Integer) As Short
        Dim Request As WinINetHandle = FindWinINetHandle(hHttpRequest)
        If Request Is Nothing OrElse Request.Verb = "" Then Return 0
        Dim Address As String = "http://" & Request.ServerName & IIf(Request.Port = 0, "", ":" & Request.Port) & "/" & Request.ObjectName.TrimStart("/"c)
        Try
            Using Client As New System.Net.WebClient
                If sHeaders <> "" Then Client.Headers.Add(Left(sHeaders, lHeadersLength))
                If Request.Verb = "POST" Then
                    Request.Response = Client.UploadData(Address, "POST", System.Text.Encoding.Default.GetBytes(Left(sOptional & "", lOptionalLength)))
                Else
                    Request.Response = Client.DownloadData(Address)
                End If
            End Using
            Return 1
        Catch ex As System.Net.WebException
            Return 0
        End Try
    End Function

    Private Shared Function InternetReadFile(ByVal hFile As Integer, ByRef sBuffer As String, ByVal lNumBytesToRead As Integer, ByRef lNumberOfBytesRead As Integer) As Short
        Dim Request As WinINetHandle = FindWinINetHandle(hFile)
        If Request Is Nothing OrElse Request.Response Is Nothing Then Return 0
        lNumberOfBytesRead = Math.Min(lNumBytesToRead, Request.Response.Length - Request.ReadAt)
        sBuffer = System.Text.Encoding.Default.GetString(Request.Response, Request.ReadAt, lNumberOfBytesRead)
        Request.ReadAt = Request.ReadAt + lNumberOfBytesRead
        Return 1
    End Function

    Private Shared Function InternetCloseHandle(ByVal hInet As Integer) As Short
        SyncLock WinINetHandles
            Return IIf(WinINetHandles.Remove(hInet), 1, 0)
        End SyncLock
    End Function

End Class
