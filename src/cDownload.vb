''' <summary>
''' This class downloads one file per call over WebRequest, with optional proxy and server
''' credentials, and raises DownloadProgress once per received block.
''' </summary>
Public Class cDownload

    Dim m_blnCancel As Boolean
    Dim m_ServerAddress As String
    Dim m_LocalDirectory As String
    Dim m_BufferSize As Int32
    Dim m_RequestMethod As String
    Dim m_Timeout As Int32
    Dim m_OverwriteIfExists As Boolean
    Dim m_ProxyAddress As String
    Dim m_ProxyPort As Integer
    Dim m_ProxyName As String
    Dim m_ProxyPass As String
    Dim m_ProxyBypassForLocal As Boolean
    Dim m_ProxyBypassList As String()

#Region "Constructors"

    ''' <summary>
    ''' Initializes a new instance of the cDownload class, specifiying the remote web address, local directory to store files in, the
    ''' proxy address and port to use, the username and password with which to authenticate with the proxy, and whether or not to direct local requests
    ''' through the proxy
    ''' </summary>
    ''' <param name="strServerAddress">Default: "", Remote web address from which to download files</param>
    ''' <param name="strLocalDirectory">Default: "C:\", Local directory to store downloaded files</param>
    ''' <param name="strProxyAddress">Default: "", Address of web proxy</param>
    ''' <param name="intProxyPort">Default: 80, Port of web proxy</param>
    ''' <param name="strProxyName">Default: "", Username to log into proxy requiring authentication</param>
    ''' <param name="strProxyPassword">Default: "", Password to log into proxy requiring authentication</param>
    ''' <param name="blnBypassProxyForLocal">Default: True, Whether or not requests to local resources bypass the proxy</param>
    Public Sub New(Optional ByVal strServerAddress As String = "", _
            Optional ByVal strLocalDirectory As String = "C:\", _
            Optional ByVal strProxyAddress As String = "", _
            Optional ByVal intProxyPort As Integer = 80, _
            Optional ByVal strProxyName As String = "", _
            Optional ByVal strProxyPassword As String = "", _
            Optional ByVal blnBypassProxyForLocal As Boolean = True)
        m_ServerAddress = Trim(strServerAddress)
        m_LocalDirectory = Trim(strLocalDirectory)
        m_ProxyAddress = Trim(strProxyAddress)
        m_ProxyPort = intProxyPort
        m_ProxyName = Trim(strProxyName)
        m_ProxyPass = Trim(strProxyPassword)
        m_ProxyBypassForLocal = blnBypassProxyForLocal
        m_BufferSize = 4096
        m_OverwriteIfExists = True
        m_RequestMethod = "GET"
        m_Timeout = 100000
        ' This compares (m_LocalDirectory = "") with False, so it is true for a non-empty path. An
        ' empty path is left as is and later makes DownloadFile raise.
        If m_LocalDirectory = "" = False Then
            m_LocalDirectory = Replace(m_LocalDirectory, "/", "\")
            If Right(m_LocalDirectory, 1) <> "\" Then m_LocalDirectory &= "\"
        End If
        If m_ServerAddress = "" = False Then
            m_ServerAddress = Replace(m_ServerAddress, "\", "/")
            If Right(m_ServerAddress, 1) <> "/" Then m_ServerAddress &= "/"
            If InStr(m_ServerAddress, "://") < 1 Then m_ServerAddress = "http://" & m_ServerAddress
        End If
        ' Unlike the server address, no trailing slash is added here, because ":" and the port are
        ' appended when the proxy is built.
        If m_ProxyAddress = "" = False Then
            m_ProxyAddress = Replace(m_ProxyAddress, "\", "/")
            If InStr(m_ProxyAddress, "://") < 1 Then m_ProxyAddress = "http://" & m_ProxyAddress
        End If
    End Sub    'New

#End Region

#Region "Properties"

    Public Property RemoteDirectoryPath() As String
        Get
            Return m_ServerAddress
        End Get
        Set(ByVal Value As String)
            m_ServerAddress = Value
            If m_ServerAddress = "" = False Then
                m_ServerAddress = Replace(m_ServerAddress, "\", "/")
                If Right(m_ServerAddress, 1) <> "/" Then m_ServerAddress &= "/"
                If InStr(m_ServerAddress, "://") < 1 Then m_ServerAddress = "http://" & m_ServerAddress
            End If
        End Set
    End Property    'RemoteDirectoryPath

    Public Property LocalDirectoryPath() As String
        Get
            Return m_LocalDirectory
        End Get
        Set(ByVal Value As String)
            m_LocalDirectory = Value
            If m_LocalDirectory = "" = False Then
                m_LocalDirectory = Replace(m_LocalDirectory, "/", "\")
                If Right(m_LocalDirectory, 1) <> "\" Then m_LocalDirectory &= "\"
            End If
        End Set
    End Property    'LocalDirectoryPath

    Public Property BufferSize() As Int32
        Get
            Return m_BufferSize
        End Get
        Set(ByVal Value As Int32)
            ' Zero or negative sizes are stored as 1 rather than rejected.
            If Value > 0 Then
                m_BufferSize = Value
            Else
                m_BufferSize = 1
            End If
        End Set
    End Property

    Public Property OverwriteIfFilesExist() As Boolean
        Get
            Return m_OverwriteIfExists
        End Get
        Set(ByVal Value As Boolean)
            m_OverwriteIfExists = Value
        End Set
    End Property

    Public Property RequestMethod() As String
        Get
            Return m_RequestMethod
        End Get
        Set(ByVal Value As String)
            m_RequestMethod = Value
        End Set
    End Property

    Public Property TimeOut() As Int32
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Int32)
            ' WebRequest.Timeout is in milliseconds, and values of zero or below become 1 ms.
            If Value > 0 Then
                m_Timeout = Value
            Else
                m_Timeout = 1
            End If
        End Set
    End Property

#Region "Proxy Settings"

    Public Property ProxyAddress() As String
        Get
            Return m_ProxyAddress
        End Get
        Set(ByVal Value As String)
            m_ProxyAddress = Value
            If m_ProxyAddress = "" = False Then
                m_ProxyAddress = Replace(m_ProxyAddress, "\", "/")
                If InStr(m_ProxyAddress, "://") < 1 Then m_ProxyAddress = "http://" & m_ProxyAddress
            End If
        End Set
    End Property

    Public Property ProxyPort() As Integer
        Get
            Return m_ProxyPort
        End Get
        Set(ByVal Value As Integer)
            ' Zero is accepted as a port, and only negatives fall back to 80.
            If Value >= 0 Then
                m_ProxyPort = Value
            Else
                m_ProxyPort = 80
            End If
        End Set
    End Property

    Public Property ProxyName() As String
        Get
            Return m_ProxyName
        End Get
        Set(ByVal Value As String)
            m_ProxyName = Value
        End Set
    End Property

    Public Property ProxyPassword() As String
        Get
            Return m_ProxyPass
        End Get
        Set(ByVal Value As String)
            m_ProxyPass = Value
        End Set
    End Property

    Public Property ProxyBypassForLocal() As Boolean
        Get
            Return m_ProxyBypassForLocal
        End Get
        Set(ByVal Value As Boolean)
            m_ProxyBypassForLocal = Value
        End Set
    End Property

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Cancels the current download
    ''' </summary>
    ''' <remarks>
    ''' Cancels the current download, but exits the download loop gracefully and executes the cleanup code
    ''' </remarks>
    Public Sub CancelDownload()
        ' This only sets a flag. The download loop checks it between blocks, then closes the
        ' stream and file on its way out instead of aborting mid-write.
        m_blnCancel = True
        Application.DoEvents()
    End Sub    'CancelDownload

#Region "Download Methods"

    ''' <summary>
    ''' Attempts to download a file from an open http server to the specified local path/filename
    ''' </summary>
    ''' <param name="intTimeOut">Default: 100000 milliseconds</param>
    ''' <param name="Return_ErrNum">Error number, or 0 (zero) if successful</param>
    ''' <param name="Return_ErrSrc">Error source</param>
    ''' <param name="Return_ErrDesc">Error description</param>
    ''' <returns>Returns True if downloaded, False if not</returns>
    ''' <remarks>
    ''' Fully self-handles the download process, ensuring the specified directories/files exist (existing 
    ''' files will be overwritten if specified to happen previously), and creating those paths 
    ''' if necessary.  Also handles the setting of file dates for completed downloads
    ''' </remarks>
    Public Function DownloadFile( _
                ByVal strLocalFilePath As String, _
                ByVal strRemoteFilePath As String, _
                ByVal blnOverwriteIfExists As Boolean, _
                Optional ByVal intTimeOut As Integer = 100000, _
                Optional ByRef Return_ErrNum As Integer = 0, _
                Optional ByRef Return_ErrSrc As String = "", _
                Optional ByRef Return_ErrDesc As String = "") As Boolean
        ' These assignments change instance state, so the overwrite flag and timeout stay in force
        ' for every later download on this object.
        m_OverwriteIfExists = blnOverwriteIfExists
        m_Timeout = intTimeOut
        Return DownloadFile(strLocalFilePath, strRemoteFilePath, "", "", Return_ErrNum, Return_ErrSrc, Return_ErrDesc)
    End Function   'DownloadFile

    ''' <summary>
    ''' Attempts to download a file from an open http server to the specified local path/filename
    ''' </summary>
    ''' <param name="strLocalFilePath">Local path and file name to which the remote file will be saved... If the file exists it will be 
    ''' overwritten</param>
    ''' <param name="strRemoteFilePath">Remote path and file name from which the file will be downloaded</param>
    ''' <param name="Return_ErrNum">Error number, or 0 (zero) if successful</param>
    ''' <param name="Return_ErrSrc">Error source</param>
    ''' <param name="Return_ErrDesc">Error description</param>
    ''' <returns>Returns True if downloaded, False if not</returns>
    ''' <remarks>
    ''' Fully self-handles the download process, ensuring the specified directories/files exist (existing 
    ''' files will be overwritten), and creating those paths if necessary.  Also handles the setting 
    ''' of file dates for completed downloads
    ''' </remarks>
    Public Function DownloadFile(ByVal strLocalFilePath As String, _
            ByVal strRemoteFilePath As String, _
            Optional ByRef Return_ErrNum As Integer = 0, _
            Optional ByRef Return_ErrSrc As String = "", _
            Optional ByRef Return_ErrDesc As String = "") As Boolean
        Return DownloadFile(strLocalFilePath, strRemoteFilePath, "", "", Return_ErrNum, Return_ErrSrc, Return_ErrDesc)
    End Function   'DownloadFile

    ''' <summary>
    ''' Attempts to download a file from an open http server to the specified local path/filename
    ''' </summary>
    ''' <param name="strLocalFilePath">Local path and file name to which the remote file will be saved... If the file exists it will be 
    ''' overwritten</param>
    ''' <param name="strRemoteFilePath">Remote path and file name from which the file will be downloaded</param>
    ''' <param name="strPageAuthName">Username with which to authenticate with the remote server</param>
    ''' <param name="strPageAuthPassword">Password with which to authenticate with the remote server</param>
    ''' <param name="Return_ErrNum">Error number, or 0 (zero) if successful</param>
    ''' <param name="Return_ErrSrc">Error source</param>
    ''' <param name="Return_ErrDesc">Error description</param>
    ''' <returns>Returns True if downloaded, False if not</returns>
    ''' <remarks>
    ''' Fully self-handles the download process, ensuring the specified directories/files exist (existing 
    ''' files will be overwritten), and creating those paths if necessary.  Also handles the setting 
    ''' of file dates for completed downloads
    ''' </remarks>
    Public Function DownloadFile(ByVal strLocalFilePath As String, _
            ByVal strRemoteFilePath As String, _
            ByVal strPageAuthName As String, _
            ByVal strPageAuthPassword As String, _
            Optional ByRef Return_ErrNum As Integer = 0, _
            Optional ByRef Return_ErrSrc As String = "", _
            Optional ByRef Return_ErrDesc As String = "") As Boolean
        On Error GoTo ErrHnd
        Return_ErrNum = 0
        Return_ErrSrc = ""
        Return_ErrDesc = ""
        ' The path is split at the last separator, so "C:\a\b.txt" gives the file "b.txt" and the
        ' folder "C:\a\". With no separator the whole text is the file name and the folder is
        ' empty, which the inner overload rejects.
        strLocalFilePath = Trim(Replace(strLocalFilePath, "/", "\"))
        Dim strLocalFile As String = Right(strLocalFilePath, Len(strLocalFilePath) - InStrRev(strLocalFilePath, "\"))
        Dim strLocalPath As String = Left(strLocalFilePath, Len(strLocalFilePath) - Len(strLocalFile))
        strRemoteFilePath = Trim(Replace(strRemoteFilePath, "\", "/"))
        Dim strRemoteFile As String = Right(strRemoteFilePath, Len(strRemoteFilePath) - InStrRev(strRemoteFilePath, "/"))
        Dim strRemotePath As String = Left(strRemoteFilePath, Len(strRemoteFilePath) - Len(strRemoteFile))
        m_ServerAddress = strRemotePath
        m_LocalDirectory = strLocalPath
        ' The file is saved under the remote name and then renamed. The case-insensitive compare
        ' means a name differing only in case keeps the remote spelling. An existing file of the
        ' local name is overwritten or refused (error 58) as for the remote name.
        If UCase(strLocalFile) <> UCase(strRemoteFile) And IO.File.Exists(strLocalPath & strLocalFile) Then
            If m_OverwriteIfExists = False Then Err.Raise(58, "cDownload >> DownloadFile", "File already exists")
            IO.File.Delete(strLocalPath & strLocalFile)
        End If
        DownloadFile = DownloadFile(strRemoteFile, strPageAuthName, strPageAuthPassword, Return_ErrNum, Return_ErrSrc, Return_ErrDesc)
        If DownloadFile And UCase(strLocalFile) <> UCase(strRemoteFile) Then IO.File.Move(strLocalPath & strRemoteFile, strLocalPath & strLocalFile)
        Exit Function
ErrHnd:
        Return_ErrNum = Err.Number
        Return_ErrSrc = Err.Source
        Return_ErrDesc = Err.Description
        Err.Clear()
        Return False
    End Function   'DownloadFile

    ''' <summary>
    ''' Downloads the specified file from a previously set remote path (via properties) to a previously set
    ''' local path
    ''' </summary>
    ''' <param name="strFileName">File to download (no path information)</param>
    ''' <param name="strPageAuthName">Username with which to authenticate</param>
    ''' <param name="strPageAuthPassword">Password with which to authenticate</param>
    ''' <returns>Returns True if downloaded, False if not</returns>
    ''' <remarks>
    ''' This method requires that the RemoteDirectoryPath and the LocalDirectoryPath have already
    ''' been set to the correct path (either at the time of object creation, or later through their respective properties)
    ''' </remarks>
    Public Function DownloadFile(ByVal strFileName As String, _
            ByVal strPageAuthName As String, _
            ByVal strPageAuthPassword As String, _
            Optional ByRef Return_ErrNum As Integer = 0, _
            Optional ByRef Return_ErrSrc As String = "", _
            Optional ByRef Return_ErrDesc As String = "") As Boolean
        Dim lngTotalBytesReceived As Long
        Dim i As Long
        On Error GoTo ErrHnd
        ' A VB array bound is the upper index, so this holds m_BufferSize + 1 bytes, and only the
        ' first m_BufferSize are ever read into.
        Dim bytRem() As Byte = New Byte(m_BufferSize) {}
        Return_ErrNum = 0
        Return_ErrSrc = ""
        Return_ErrDesc = ""
        ' The flag is cleared so that a cancel left over from an earlier download does not stop
        ' this one at the first block.
        m_blnCancel = False
        Dim strFullFile As String
        Dim strFullLocalFile As String
        Dim lngBytesRecieved As Long
        Dim lngTotalDLSize As Long
        strFileName = Trim(strFileName)
        m_ServerAddress = Trim(m_ServerAddress)
        m_LocalDirectory = Trim(m_LocalDirectory)
        If m_ServerAddress = "" Then
            Err.Raise(-1, "cDownload >> DownloadFile", "No server address specified to download from")
        ElseIf strFileName = "" Then
            Err.Raise(-1, "cDownload >> DownloadFile", "No file specified to download")
        ElseIf m_LocalDirectory = "" Then
            Err.Raise(-1, "cDownload >> DownloadFile", "No local path specified to save to")
        End If
        m_ServerAddress = Replace(m_ServerAddress, "\", "/")
        If Right(m_ServerAddress, 1) <> "/" Then m_ServerAddress &= "/"
        m_LocalDirectory = Replace(m_LocalDirectory, "/", "\")
        If Right(m_LocalDirectory, 1) <> "\" Then m_LocalDirectory &= "\"
        ' Only one leading separator is stripped, so it does not double up with the directory's
        ' trailing slash.
        If Left(strFileName, 1) = "\" Or Left(strFileName, 1) = "/" Then strFileName = Right(strFileName, Len(strFileName) - 1)
        strFullFile = m_ServerAddress & strFileName
        ' This is the full local file path, directory plus file name.
        strFullLocalFile = m_LocalDirectory & strFileName
        If IO.Directory.Exists(m_LocalDirectory) = False Then IO.Directory.CreateDirectory(m_LocalDirectory)
        ' Error 58 is raised when the file exists and overwriting is off. Like the checks above,
        ' it jumps to ErrHnd and returns False.
        If m_OverwriteIfExists = False And IO.File.Exists(strFullLocalFile) Then
            Err.Raise(58, "cDownload >> DownloadFile", "File already exists")
        ElseIf IO.File.Exists(strFullLocalFile) Then
            ' The old file is deleted before the request is sent. This matters because
            ' FileMode.OpenOrCreate does not truncate, so a longer leftover file would keep stale
            ' trailing bytes.
            IO.File.Delete(strFullLocalFile)
        End If
        Dim wr As Net.WebRequest
        Dim prox As Net.WebProxy
        Dim resp As Net.WebResponse
        wr = Net.WebRequest.Create(strFullFile)
        wr.Method = m_RequestMethod
        wr.Timeout = m_Timeout
        ' These headers ask the server and any proxy for a fresh copy. The Expires date lies in
        ' the past so nothing counts as cached.
        wr.Headers.Add("Pragma", "no-cache")
        wr.Headers.Add("Cache-Control", "no-cache, no-store, max-age=0")
        wr.Headers.Add("Expires", "Mon, 26 Jul 1997 05:00:00 GMT")
        If m_ProxyAddress <> "" Then
            ' WebProxy takes "address:port"; the second argument decides whether local addresses
            ' skip the proxy.
            prox = New Net.WebProxy(m_ProxyAddress & ":" & m_ProxyPort.ToString, m_ProxyBypassForLocal)
            ' Proxy credentials are attached only when a name or a password was given.
            If m_ProxyName <> "" Or m_ProxyPass <> "" Then prox.Credentials = New Net.NetworkCredential(m_ProxyName, m_ProxyPass)
            wr.Proxy = prox
        End If
        ' Server credentials follow the same rule, so the overloads that pass "" send none.
        If strPageAuthName <> "" Or strPageAuthPassword <> "" Then wr.Credentials = New Net.NetworkCredential(strPageAuthName, strPageAuthPassword)
        resp = wr.GetResponse()
        ' A missing or non-numeric Content-Length becomes -1. That value is passed on as lngMax,
        ' bytes left and seconds left in every progress event.
        Dim strSize As String = Trim(resp.Headers("Content-Length"))
        If strSize <> "" And IsNumeric(strSize) Then
            lngTotalDLSize = CLng(strSize)
        Else
            lngTotalDLSize = -1
        End If
        Dim stream As IO.Stream = resp.GetResponseStream
        Dim fs As New IO.FileStream(strFullLocalFile, IO.FileMode.OpenOrCreate, IO.FileAccess.Write, IO.FileShare.None)
        ' Timer counts seconds since midnight, back to 0 at midnight. i goes up by at most one per
        ' block once a second has passed, so it counts elapsed seconds only while blocks keep
        ' arriving at least once a second.
        Dim dblLastTime As Double = DateAndTime.Timer + 1
        lngBytesRecieved = stream.Read(bytRem, 0, m_BufferSize)
        Do While lngBytesRecieved > 0 And m_blnCancel = False
            lngTotalBytesReceived += lngBytesRecieved
            ' Read never returns more than m_BufferSize, so CInt cannot overflow here.
            fs.Write(bytRem, 0, CInt(lngBytesRecieved))
            ' DoEvents lets the UI thread run a CancelDownload handler and repaint between blocks.
            ' The loop then sees the flag before the next write.
            Application.DoEvents()
            ' A last time more than a second ahead means the timer wrapped at midnight.
            If dblLastTime <= DateAndTime.Timer Or dblLastTime - DateAndTime.Timer > 1 Then
                i += 1
                dblLastTime = DateAndTime.Timer + 1
            End If
            If lngTotalDLSize <> -1 Then
                If i > 0 Then
                    ' Speed is total bytes over i ticks, and seconds left is the projected total
                    ' time minus i. For example, 3,000,000 bytes after 3 ticks gives 1,000,000
                    ' B/s, and with a 5,000,000 byte total that leaves 5,000,000 / 1,000,000 - 3 =
                    ' 2 seconds.
                    RaiseEvent DownloadProgress(0, lngTotalDLSize, lngTotalBytesReceived, lngTotalDLSize - lngTotalBytesReceived, lngTotalBytesReceived / i, lngTotalDLSize / (lngTotalBytesReceived / i) - i)
                Else
                    RaiseEvent DownloadProgress(0, lngTotalDLSize, lngTotalBytesReceived, lngTotalDLSize - lngTotalBytesReceived, 0, 0)
                End If
            Else
                If i > 0 Then
                    RaiseEvent DownloadProgress(0, -1, lngTotalBytesReceived, -1, lngTotalBytesReceived / i, -1)
                Else
                    RaiseEvent DownloadProgress(0, -1, lngTotalBytesReceived, -1, 0, -1)
                End If
            End If
            lngBytesRecieved = stream.Read(bytRem, 0, m_BufferSize)
        Loop
        ' On cancel the response is closed before the stream and the date step is skipped. The
        ' partial file stays on disk and the method still returns True.
        If m_blnCancel = True Then resp.Close()
        stream.Close()
        stream = Nothing
        fs.Flush()
        fs.Close()
        fs = Nothing
        ' The server's date is read as HTTP writes it, whatever the culture. Without a readable
        ' Last-Modified header the file keeps the time it was written.
        Dim dtModified As Date
        If m_blnCancel = False AndAlso Date.TryParse(resp.Headers("Last-Modified"), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtModified) Then IO.File.SetLastWriteTime(strFullLocalFile, dtModified)
        If m_blnCancel = False Then resp.Close()
        resp = Nothing
        Return True
ErrHnd:
        Return_ErrNum = Err.Number
        Return_ErrSrc = Err.Source
        Return_ErrDesc = Err.Description
        Err.Clear()
        ' fs and resp are Nothing when the error came before they were created, hence the checks.
        If Not fs Is Nothing Then
            fs.Flush()
            fs.Close()
            fs = Nothing
        End If
        If Not resp Is Nothing Then
            resp.Close()
            resp = Nothing
        End If
        wr = Nothing
        Return False
    End Function   'DownloadFile

#End Region

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised when an event doing great amounts of work on a large scale is active, and provides an event handler 
    ''' with information as to that work
    ''' </summary>
    ''' <remarks>
    ''' Currently this event is raised for each block received during a download, and provides
    ''' information as to the state of the download, as well as the remaining file size
    ''' </remarks>
    Public Event DownloadProgress(ByVal lngMin As Long, ByVal lngMax As Long, ByVal lngValue As Long, ByVal lngBytesLeft As Long, ByVal dblBytesPerSecond As Double, ByVal dblSecondsLeft As Double)

#End Region

End Class    'cDownload
