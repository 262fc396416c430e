' Issue 10's jobs against the stand-in servers: the new-version check in the web database, the update put
' in place of a copy of the program, and the database download.
Public Class VersionUpdateTests

    Private Const Key As String = "HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data"

    Private Shared Sub CheckAgainstWeb(ByVal WebVersion As String)
        NewWebDatabase("INSERT INTO GENERALINFO VALUES ('Meta-Data', '" & WebVersion & "', '')")
        Assert.True(OpenWebConnection())
        CheckForNewVersionOfEXE()
        ' WEBCon is closed after each check, so the next call's OpenWebConnection starts from a
        ' closed connection.
        WEBCon.Close()
    End Sub

    <Fact>
    Public Sub NewVersionCheckStoresTheFirstAndFindsOnlyADifferentOne()
        ' An empty PROGVersion means no version is stored yet, so the first check should store the
        ' web version rather than report it as new.
        My.Computer.Registry.SetValue(Key, "PROGVersion", "")
        CheckAgainstWeb("3.1")
        Assert.Equal("3.1", My.Computer.Registry.GetValue(Key, "PROGVersion", ""))
        Assert.Equal("3.1", Global.META_DATA.My.MyProject.Forms.frmMain.lblVersion.Text)
        ' The flag holds the strings "True" and "False", not Boolean values.
        Assert.Equal("False", NewVersionFoundOnWeb)
        CheckAgainstWeb("3.1")
        Assert.Equal("False", NewVersionFoundOnWeb)
        CheckAgainstWeb("3.2")
        Assert.Equal("True", NewVersionFoundOnWeb)
        Assert.Equal("3.2", NewVersionNumber)
        ' A differing web version sets NewVersionNumber and the flag, but leaves the stored
        ' PROGVersion at the first value, 3.1.
        Assert.Equal("3.1", My.Computer.Registry.GetValue(Key, "PROGVersion", ""))
    End Sub

    ' DownloadNewUpdates replaces the program it runs in (My.Application.Info.DirectoryPath) and ends the
    ' process (End), so the test runs it in a copy of the test output that it starts itself, with a registry
    ' of its own; the copy flushes the registry as it ends, since the message box is answered before Mono's
    ' delayed registry write.
    <Fact>
    Public Sub UpdateTakesThePlaceOfTheProgramAndTheOldOneIsKept()
        ' Only the child started below has this variable set, so only the child runs the update;
        ' the parent sets up, waits and checks.
        If Environment.GetEnvironmentVariable("METADATA_UPDATE_COPY") = "1" Then
            NewVersionNumber = "3.2"
            ' The key is opened in the child's own registry, the folder given to it in
            ' MONO_REGISTRY_PATH.
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\ELDELIN Solutions\Meta-Data").Flush()
            AnswerMessageBoxes(AddressOf DownloadNewUpdates)
            Return
        End If
        ' A 60000-character body makes the downloaded program easy to tell from the real one by
        ' its size alone.
        Serve("www.updates-server.example", "download/Meta-Data_Setup.exe", New String("U"c, 60000))
        ' One fresh folder holds the copy of the program and the other holds the child's registry,
        ' so the real ones are never touched.
        Dim Copy As String = NewFolder(), Registry As String = NewFolder()
        For Each F As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(F, Path.Combine(Copy, Path.GetFileName(F)))
        Next
        ' Argument 0 of this process is the test runner, so the runner is started again on the
        ' copied assembly with only this test selected.
        Dim Run As New Diagnostics.ProcessStartInfo("mono", Environment.GetCommandLineArgs()(0) & " " & Copy & "/METADATA.Tests.dll -noshadow -method " &
                                                    "META_DATA.Tests.VersionUpdateTests.UpdateTakesThePlaceOfTheProgramAndTheOldOneIsKept") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Run.EnvironmentVariables("METADATA_UPDATE_COPY") = "1"
        Run.EnvironmentVariables("MONO_REGISTRY_PATH") = Registry
        Using Child As Diagnostics.Process = Diagnostics.Process.Start(Run)
            ' After 120000 ms (two minutes) the child is killed, and the checks below run on
            ' whatever it left behind.
            If Not Child.WaitForExit(120000) Then Child.Kill()
        End Using
        Assert.Equal(60000, New FileInfo(Copy & "/META-DATA.exe").Length)
        ' The program that was replaced must survive byte for byte as oldMETA-DATA.exe beside the
        ' new one.
        Assert.Equal(File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "META-DATA.exe")), File.ReadAllBytes(Copy & "/oldMETA-DATA.exe"))
        ' Mono keeps each key as a lower-cased folder with a values.xml, and the new version 3.2
        ' must appear there as element text.
        Assert.Contains(">3.2<", File.ReadAllText(Registry & "/LocalMachine/software/eldelin solutions/meta-data/values.xml"))
    End Sub

    ' Shows the downloader; True when its download came over https, the server's certificate checked.
    Private Shared Function ShownOverHttps(ByVal Downloader As frmDownloadUpdates) As Boolean
        Dim Checked As Boolean = False
        ' The callback runs only during a TLS handshake, so Checked becomes True only when the
        ' download went over https.
        Net.ServicePointManager.ServerCertificateValidationCallback = Function(Sender, Certificate, Chain, Errors)
                                                                           Checked = True
                                                                           Return Errors = Net.Security.SslPolicyErrors.None
                                                                       End Function
        Try
            Downloader.ShowDialog()
        Finally
            ' The callback is cleared even if ShowDialog throws, so later connections are not
            ' affected by it.
            Net.ServicePointManager.ServerCertificateValidationCallback = Nothing
        End Try
        Return Checked
    End Function

    <Fact>
    Public Sub UpdatesAreDownloadedOverHttps()
        Serve("www.updates-server.example", "download/Meta-Data_Setup.exe", New String("S"c, 60000))
        ' With False the downloader fetches the program update into MetaDataUpdates; with True it
        ' fetches the database into MetaDataDatabase.
        DownloadingDatabaseFromServer = False
        MetaDataUpdates = NewFolder() & "\update"
        Assert.True(ShownOverHttps(New frmDownloadUpdates))
        Assert.True(MetaDataUpdatesDownloadComplete)
        Assert.Equal(60000, New FileInfo(MetaDataUpdates).Length)
    End Sub

    <Fact>
    Public Sub DatabaseIsDownloadedWithProgress()
        Serve("www.updates-server.example", "download/Meta-Data_DB_EOD.exe", New String("D"c, 50000))
        DownloadingDatabaseFromServer = True
        MetaDataDatabase = NewFolder() & "\Meta-Data_Setup.exe"
        Dim Downloader As New frmDownloadUpdates
        Assert.True(ShownOverHttps(Downloader))
        ' The flag is reset straight after the dialog so later tests take the update path again.
        DownloadingDatabaseFromServer = False
        Assert.True(MetaDataUpdatesDownloadComplete)
        Assert.Equal(50000, New FileInfo(MetaDataDatabase).Length)
        ' DNLDPercent is private, so it is read by reflection, and a finished 50000-byte download
        ' should leave it at exactly 100.
        Assert.Equal(100, GetType(frmDownloadUpdates).GetField("DNLDPercent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Downloader))
    End Sub

End Class
