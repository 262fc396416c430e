' Posts a date-range query for either an index or an equity symbol to a fixed web host through
' WinINet handles. A caller sets the properties, calls Execute with a fixed passcode, then reads
' ReturnValue. Execute fills a dictionary of form fields and calls Connect, which opens the
' session and connection handles kept in fields. PostRequest then encodes the fields as a POST
' body and sends it, and Disconnect closes all three handles. Option Compare Text makes string
' comparisons here case-insensitive.
Option Compare Text

Imports Ionic.Zip
Imports Microsoft.Win32
Imports System.Environment
Imports System.text.regularexpressions
Imports System.IO
Imports System.Net.Mime
Imports System.Runtime.InteropServices
Imports System.Threading.Thread


''' <summary>
''' The ProgId registers this class for COM under this name, so COM clients can create it.
''' </summary>
<ProgId("Data_NET.Data")> _
Public Class Data
    Private Const INTERNET_OPEN_TYPE_PRECONFIG As Short = 0
    Private Const INTERNET_OPEN_TYPE_PROXY As Short = 3
    Private Const INTERNET_INVALID_PORT_NUMBER As Short = 0
    Private Const INTERNET_SERVICE_HTTP As Short = 3
    Private Const INTERNET_FLAG_KEEP_CONNECTION As Integer = &H400000
    Private Const RESPONSE_LENGTH As Short = 1024
    ''' <summary>
    ''' plHandle holds the InternetOpen session, plConnection the InternetConnect handle and
    ''' plRequest the HttpOpenRequest handle; Disconnect closes and zeroes all three.
    ''' </summary>
    Private plHandle As Integer
    Private plConnection As Integer
    Private plRequest As Integer
    Private psServerName As String
    ''' <summary>
    ''' Form fields for the POST body, sent in the order they were added.
    ''' </summary>
    Private pDictValues As Scripting.Dictionary
    ''' <summary>
    ''' ReturnVal stays Nothing unless Execute records a failure.
    ''' </summary>
    Private FDate, TDate, NSEIndex, TMonth, FYear, FDay, FMonth, TDay, TYear, ReturnVal, SymbolEQ As Object
    Private PostURL As String
    ''' <summary>
    ''' Server path of the script that receives the POST; it is passed to HttpOpenRequest.
    ''' </summary>
    Public WriteOnly Property Path() As Object
        Set(ByVal value As Object)
            PostURL = value
        End Set
    End Property
    Public WriteOnly Property Index() As Object
        Set(ByVal value As Object)
            NSEIndex = value
        End Set
    End Property
    Public WriteOnly Property Symbol() As Object
        Set(ByVal value As Object)
            SymbolEQ = value
        End Set
    End Property
    
    Public WriteOnly Property FromDate() As Object
        Set(ByVal value As Object)
            FDate = value
        End Set
    End Property
    Public WriteOnly Property ToDate() As Object
        Set(ByVal value As Object)
            TDate = value
        End Set
    End Property
    ''' <summary>
    ''' Execute builds its request from FromDate and ToDate, not from the day, month and year fields
    ''' these setters fill.
    ''' </summary>
    Public WriteOnly Property F1() As Object
        Set(ByVal value As Object)
            FDay = value
        End Set
    End Property
    Public WriteOnly Property F2() As Object
        Set(ByVal value As Object)
            FMonth = value
        End Set
    End Property
    Public WriteOnly Property F3() As Object
        Set(ByVal value As Object)
            FYear = value
        End Set
    End Property
    Public WriteOnly Property T1() As Object
        Set(ByVal value As Object)
            TDay = value
        End Set
    End Property
    Public WriteOnly Property T2() As Object
        Set(ByVal value As Object)
            TMonth = value
        End Set
    End Property
    Public WriteOnly Property T3() As Object
        Set(ByVal value As Object)
            TYear = value
        End Set
    End Property
    ''' <summary>
    ''' Returns True only when the request was sent. The response body is not read.
    ''' </summary>
    Public Function Execute(ByRef Data As String) As Boolean

        ' Any other argument returns False before any network call, and ReturnVal keeps its value
        ' from the previous call.
        If Not Data = "147852" Then
            Exit Function
        End If


        ' A new dictionary on each call keeps fields from an earlier call out of this request.
        pDictValues = New Scripting.DictionaryClass
        ReturnVal = Nothing

        With Me
            Dim isConnected As Boolean
            ' An empty proxy name makes Connect use the system's preconfigured internet settings.
            isConnected = .Connect("www.nseindia.com", "")
            If isConnected Then

                'call function and pass required parameter

                If SymbolEQ = "" Then
                    ' Replacing "&" with "%26" stops it being read as a field separator, so "M&A"
                    ' is sent as "M%26A". Other reserved characters are sent unencoded.
                    pDictValues.Add("IndexType", Trim(Replace(Trim(NSEIndex), "&", "%26")))
                Else

                    pDictValues.Add("inputtext", Trim(Replace(Trim(SymbolEQ), "&", "%26")))
                    pDictValues.Add("series", Trim("EQ"))
                    pDictValues.Add("data-type", Trim("OnlyPriceVolume"))
                End If
                ' Dates are only trimmed. Their format is passed through as the caller set it.
                pDictValues.Add("FromDate", Trim(FDate))
                pDictValues.Add("ToDate", Trim(TDate))

                Execute = PostRequest(PostURL)
                ' ReturnVal is set only on failure; it is cleared at the start of each call.
                ' ReturnValue turns an unset value into "Pass".
                If Execute = False Then ReturnVal = "Failed"
            Else
                ReturnVal = "Failed"
            End If

            ' Runs on both paths, so no handle outlives the call.
            .Disconnect()

        End With
    End Function

    ''' <summary>
    ''' Returns False if either handle fails to open. Port 0 (INTERNET_INVALID_PORT_NUMBER) tells
    ''' WinINet to use the default port for the HTTP service.
    ''' </summary>
    Private Function Connect(ByRef ServerName As String, _
    Optional ByRef ProxyName As _
    String = "") As Boolean
        Dim lReturn As Integer
        Dim sAgent As String, lAccessType As Integer, sProxyBypass As String
        Dim Chk As String

        ' The assembly name is sent as the user-agent string.
        sAgent = My.Application.Info.AssemblyName

        Dim p As String = ProxyName
        Select Case p
            Case ""
                ' INTERNET_OPEN_TYPE_PRECONFIG uses the system's internet settings.
                ' INTERNET_OPEN_TYPE_PROXY uses the named proxy.
                lReturn = InternetOpen(sAgent, INTERNET_OPEN_TYPE_PRECONFIG, "", "", 0)

            Case Else
                sProxyBypass = ""
                lReturn = InternetOpen(sAgent, INTERNET_OPEN_TYPE_PROXY, p, sProxyBypass, 0)
        End Select
        ' A nonzero handle counts as True, so a zero handle leaves Connect False.
        If lReturn Then
            'retain the Internet session handle
            plHandle = lReturn

            'Make the connection
            Chk = InternetConnect(plHandle, ServerName, INTERNET_INVALID_PORT_NUMBER, "", "", _
             INTERNET_SERVICE_HTTP, 0, 0)
            If Not Chk = 0 Then
                'retain the session handle
                plConnection = Chk
                Connect = True
            Else
                'unable to make connection
                Connect = False
                Disconnect()
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the body as key=value pairs joined by "&amp;". With IndexType=X, FromDate=a and
    ''' ToDate=b it gives "IndexType=X&amp;FromDate=a&amp;ToDate=b". Returns False if the open or
    ''' the send fails.
    ''' </summary>
    Private Function PostRequest(ByRef ScriptName As String) As Boolean
        Dim i As Integer
        Dim sHeader As String
        Dim lHeadLen As Integer
        Dim sPath As String
        Dim lReturn As Integer
        Dim PostData As String
        Dim sVerb As String

        'Data to be posted
        If pDictValues.Count > 0 Then
            sVerb = "POST"
            'For a get the post data is appended to the url
            'So prepare a url in this case
            If sVerb = "GET" Then PostData = "?"

            ' UBound of the Keys array is Count-1, so "&" goes between pairs and never after the
            ' last one.
            For i = 0 To UBound(pDictValues.Keys)
                PostData = PostData & pDictValues.Keys()(i) & "=" & _
                    pDictValues.Items()(i)
                If i < UBound(pDictValues.Keys) Then PostData = PostData & "&"
                ' DoEvents lets the calling application process pending window messages during the
                ' work.
                My.Application.DoEvents()
            Next
        End If

        'the path to the script
        sPath = ScriptName

        'For a get the post data is appended to the url
        If sVerb = "GET" Then
            sPath = sPath & PostData
            PostData = ""
        End If

        'OPen the request
        lReturn = HttpOpenRequest(plConnection, sVerb, _
            sPath, "HTTP/1.1", "", 0, INTERNET_FLAG_KEEP_CONNECTION, 0)
        My.Application.DoEvents()

        ' On failure it closes the handles, and the function keeps its default of False.
        If lReturn <> 0 Then
            'Keep the request handle
            plRequest = lReturn
        Else
            'Unable to open request
            Disconnect()
            Exit Function
        End If

        If sVerb = "POST" Then
            ' This header tells the server the body is form-urlencoded. Its length is passed as a
            ' character count.
            sHeader = "Content-Type: application/x-www-form-urlencoded"
            lHeadLen = Len(sHeader)
        End If
        'send the request, with the headers and Query string
        lReturn = HttpSendRequest(plRequest, sHeader, lHeadLen, _
              PostData, Len(PostData))
        ' A nonzero result from HttpSendRequest means the request was sent.
        If lReturn > 0 Then

            My.Application.DoEvents()
            PostRequest = True
        Else
            Disconnect()
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Closes the request, then the connection, then the session. On Error Resume Next lets every
    ''' close be attempted even after an error, and zeroing the fields keeps stale handles from
    ''' being reused.
    ''' </summary>
    Private Sub Disconnect()
        On Error Resume Next

        InternetCloseHandle(plRequest)
        InternetCloseHandle(plConnection)
        InternetCloseHandle(plHandle)
        plRequest = 0
        plConnection = 0
        plHandle = 0
        My.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns "Pass" when no failure was recorded. It also stores "Pass" in ReturnVal, where it
    ''' stays until the next Execute clears it.
    ''' </summary>
    Public ReadOnly Property ReturnValue()
        Get
            If IsNothing(ReturnVal) Then ReturnVal = "Pass"
            ReturnValue = ReturnVal
        End Get
    End Property
End Class
