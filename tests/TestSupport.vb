' Shared helpers of the job tests: scratch folders, the program's system folder and web database,
' the stand-in server's data folder, and message boxes answered and recorded instead of blocking.
Public Module TestSupport

    Public Function NewFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "mdtest-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ' The stand-in server's data folder (tests/run.sh starts the server on it).
    Public ReadOnly Property StubData As String
        Get
            Return If(Environment.GetEnvironmentVariable("STUB_DATA"), "/tmp/metadata-stubdata")
        End Get
    End Property

    ' Puts a file where the stand-in server serves it as http(s)://host/path.
    Public Sub Serve(ByVal Host As String, ByVal UrlPath As String, ByVal Content As Byte())
        Dim Target As String = Path.Combine(StubData, Host, UrlPath.TrimStart("/"c))
        Directory.CreateDirectory(Path.GetDirectoryName(Target))
        File.WriteAllBytes(Target, Content)
    End Sub

    Public Sub Serve(ByVal Host As String, ByVal UrlPath As String, ByVal Content As String)
        Serve(Host, UrlPath, System.Text.Encoding.UTF8.GetBytes(Content))
    End Sub

    ' A fresh system folder holding the program's winmdo.dat, as the program's GetSystemDirectory answers it.
    Public Function NewSystemFolder() As String
        Dim Folder As String = NewFolder()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "winmdo.dat"), Path.Combine(Folder, "winmdo.dat"))
        Environment.SetEnvironmentVariable("META_DATA_SYSDIR", Folder)
        Return Folder
    End Function

    ' A fresh web database behind the ADODB stand-in, named to the program by SQLServer.csv on the server.
    Public Function NewWebDatabase(ByVal ParamArray Statements As String()) As String
        Dim DbFile As String = Path.Combine(NewFolder(), "webdb.dat")
        Using Con As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & DbFile)
            Con.Open()
            For Each Sql As String In {"CREATE TABLE GENERALINFO ([Description] TEXT, [PROGVersion] TEXT, [CValue] TEXT)",
                                       "CREATE TABLE COMMONMESSAGE ([Product] TEXT, [Date] DATETIME, [Subject] TEXT, [MSGText] TEXT, [VisitURL] TEXT, [PictureName] TEXT, [RTFName] TEXT)",
                                       "CREATE TABLE USERMESSAGE ([Product] TEXT, [Date] DATETIME, [Subject] TEXT, [MSGText] TEXT, [VisitURL] TEXT, [PictureName] TEXT, [RTFName] TEXT, [UID] TEXT)"}.Concat(Statements)
                Using Cmd As New Mono.Data.Sqlite.SqliteCommand(Sql, Con)
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Environment.SetEnvironmentVariable("META_DATA_WEBDB", DbFile)
        Serve("www.sbcmsolutions.example", "download/SQLServer.csv", "127.0.0.1,sa,stub,METADATA" & vbCrLf)
        Return DbFile
    End Function

    ' A small Meta-Data folder: NSE\A-Z\0-9..YZ, NSE\NIFTY and NSE\INDICES as empty MetaStock folders and
    ' the date file holding UpdatedUpto; the program's MetaDataPath and vMDFolderPath point at it.
    Public Function NewDataTree(ByVal UpdatedUpto As Date) As String
        Dim Root As String = NewFolder()
        MetaDataPath = Root
        vMDFolderPath = Root
        CalledFromFrmMain = False
        For Each SubFolder As String In {"A-Z\0-9", "A-Z\ABC", "A-Z\DEF", "A-Z\GHI", "A-Z\JKL", "A-Z\MNO", "A-Z\PQR", "A-Z\STU", "A-Z\VWX", "A-Z\YZ", "NIFTY", "INDICES"}
            Dim Writer As New METALIBLib.MLWriter
            Writer.CreateDirectory(Root & "\NSE\" & SubFolder)
            Writer.CloseDirectory()
        Next
        UpdateLastUpdationDateFile(Format(UpdatedUpto, "dd-MMM-yyyy"))
        Return Root
    End Function

    ' Adds a security with one quote a day from FirstDay (close 100, 101, ...; volume 1000, 2000, ...).
    Public Function AddSecurity(ByVal Folder As String, ByVal Symbol As String, ByVal Name As String, ByVal FirstDay As Date, ByVal Days As Integer) As Metafile
        Dim M As Metafile = New Portfolio(Folder, True).NewSecurity(Symbol, Name, FirstDay)
        M.LoadQuotes()
        For i As Integer = 0 To Days - 1
            M.AddQuote(Format(FirstDay.AddDays(i), "dd-MMM-yyyy"), 100 + i, 110 + i, 90 + i, 100 + i, 0, 1000 * (i + 1))
        Next
        M.Save()
        Return M
    End Function

    ' Runs Action; every message box it shows is recorded and answered with Answer instead of blocking.
    Public Function AnswerMessageBoxes(ByVal Action As Action, Optional ByVal Answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim Shown As New List(Of String)
        Dim Watcher As New Timer With {.Interval = 100}
        AddHandler Watcher.Tick, Sub()
                                     For Each Box As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                         If Box.GetType.Name = "MessageBoxForm" Then
                                             Dim Text As String = CStr(Box.GetType.GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Box))
                                             Shown.Add(Text)
                                             Box.DialogResult = Answer
                                             Box.Close()
                                         End If
                                     Next
                                 End Sub
        Watcher.Start()
        Try
            Action()
        Finally
            Watcher.Stop()
            Watcher.Dispose()
        End Try
        Return Shown
    End Function

    ' Runs Action; each form that it opens is recorded by name (frmStockSplits and frmUserID with the
    ' adjustment type or renewal flag they open with), handed to Answer, and closed.
    Public Function FormsOpenedBy(ByVal Action As Action, Optional ByVal Answer As Action(Of Form) = Nothing) As List(Of String)
        Dim Before As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim Opened As New List(Of String)
        Dim Watcher As New Timer With {.Interval = 100}
        AddHandler Watcher.Tick, Sub()
                                     Dim Top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(F) F.Visible AndAlso Not Before.Contains(F))
                                     If Top Is Nothing Then Exit Sub
                                     Opened.Add(Top.Name & If(Top.Name = "frmStockSplits", ":" & SecurityAdjustmentType, "") & If(Top.Name = "frmUserID", ":" & SubscriptionRenewal, ""))
                                     If Answer IsNot Nothing Then Answer(Top)
                                     If Not Top.IsDisposed Then Top.Close()
                                 End Sub
        Watcher.Start()
        Try
            Action()
        Finally
            Watcher.Stop()
            Watcher.Dispose()
        End Try
        Return Opened
    End Function

    ' Calls a form's event handler (most are Private) as its control's event does.
    Public Sub Click(ByVal Target As Object, ByVal Handler As String)
        Target.GetType.GetMethod(Handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(Target, {Target, EventArgs.Empty})
    End Sub

End Module
