' Job tests of the main window: its start-up state behind the registration check (nothing here
' registers), the chosen data folder, and the joins from its buttons to each screen.
Public Class MainWindowTests

    ''' <summary>
    ''' Sets up a fresh system folder, the saved data folder and a version value in the registry
    ''' before the first Show, so start-up reads them. The form is the My.Forms default instance,
    ''' the same one the program's own code reaches.
    ''' </summary>
    Private Shared Function StartMainWindow(ByVal Folder As String) As frmMain
        NewSystemFolder()
        SaveMetaDataPath(Folder)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "PROGVersion", "1.0.0")
        Dim Main As frmMain = Global.META_DATA.My.MyProject.Forms.frmMain
        Main.Show()
        Return Main
    End Function

    <Fact>
    Public Sub StartUpShowsFolderDateVersionAndTheUnregisteredState()
        Dim Root As String = NewDataTree(#12/11/2026#)
        ' Deleting the temp folder first lets the check below show that start-up creates it again.
        If Directory.Exists(TMPPath) Then Directory.Delete(TMPPath, True)
        ' The trailing backslash is passed on purpose: the asserts expect Root without it, in the
        ' text box and in both path variables.
        Dim Main As frmMain = StartMainWindow(Root & "\")
        Try
            Assert.Equal(Root, Main.txtMDDirPath.Text)
            Assert.Equal(Root, MetaDataPath)
            Assert.Equal(Root, vMDFolderPath)
            ' The date given to NewDataTree comes back in dd-MMM-yyyy form.
            Assert.Equal("11-Dec-2026", Main.txtUpdatedUpto.Text)
            Assert.Equal("1.0.0", Main.lblVersion.Text)
            Assert.True(Directory.Exists(TMPPath))
            ' With no registration, only the registration button is offered; download, the
            ' toolbar, both path fields and the subscription controls stay off.
            Assert.True(Main.cmdRegistration.Visible)
            Assert.False(Main.cmdDownloadDataFromWeb.Enabled)
            Assert.False(Main.ToolStrip1.Enabled)
            Assert.False(Main.txtMDDirPath.Enabled)
            Assert.False(Main.txtUpdatedUpto.Enabled)
            Assert.False(Main.lblSubscriptionExpiryDate.Visible)
            Assert.False(Main.cmdRenewSubscription.Visible)
        Finally
            Main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingAFolderSavesItAndOffersTheDatabaseForAPlainFolder()
        Dim Root As String = NewDataTree(#12/9/2026#)
        Dim Plain As String = NewFolder()
        Dim Main As frmMain = StartMainWindow(Root & "\")
        Try
            ' The plain folder's warning is answered No, yet the folder is still saved and the
            ' updated-to date cleared. Switching back to the data tree then raises no message and
            ' restores its date.
            Dim Shown As List(Of String) = AnswerMessageBoxes(Sub() Main.ChangeMetaDataFolder(Plain), DialogResult.No)
            Assert.Contains("not a Meta-Data® Folder", Assert.Single(Shown))
            Assert.Equal(Plain, GetMetaDataPath())
            Assert.Equal("", Main.txtUpdatedUpto.Text)

            Assert.Empty(AnswerMessageBoxes(Sub() Main.ChangeMetaDataFolder(Root)))
            Assert.Equal("09-Dec-2026", Main.txtUpdatedUpto.Text)
            ' Choosing the data tree also stores it as the last security path.
            Assert.Equal(Root, GetLastSecurityPath())
        Finally
            Main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ButtonsOpenTheirScreens()
        Dim Main As frmMain = StartMainWindow(NewDataTree(#12/11/2026#) & "\")
        Try
            ' Registration: frmUserID, whose demo check leads to frmDemoCheck and, on Register, frmRegistration.
            Dim Opened As List(Of String) = FormsOpenedBy(Sub() Click(Main, "cmdRegistration_Click"),
                                                          Sub(F) If F.Name = "frmDemoCheck" Then CType(F, frmDemoCheck).btnRegister.PerformClick())
            ' The expected order puts the two forms opened from inside frmUserID ahead of it. Its
            ' entry carries False here and True for the renewal button below.
            Assert.Equal({"frmDemoCheck", "frmRegistration", "frmUserID:False"}, Opened)
            Assert.Contains("frmUserID:True", FormsOpenedBy(Sub() Click(Main, "cmdRenewSubscription_Click")))
            Assert.Equal({"frmStockSplits:Bonus"}, FormsOpenedBy(Sub() Click(Main, "btnBonus_Click")))
            Assert.Equal({"frmStockSplits:Split"}, FormsOpenedBy(Sub() Click(Main, "btnSplit_Click")))
            Assert.Equal({"frmMessageLog"}, FormsOpenedBy(Sub() Click(Main, "btnMessages_Click")))
            CalledFromFrmMain = True
            Assert.Equal({"Meta_Data"}, FormsOpenedBy(Sub() Click(Main, "btnStepByStep_Click")))
        Finally
            Main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DownloadStopsWhenTheFolderIsInUse()
        Dim Root As String = NewDataTree(#12/11/2026#)
        Dim Main As frmMain = StartMainWindow(Root & "\")
        Try
            ' Read-only master files and a lock file in one security folder make the data folder
            ' count as in use. The download click must then show one message and never open
            ' frmUpdateSecurities.
            File.SetAttributes(Root & "\NSE\A-Z\ABC\MASTER", FileAttributes.ReadOnly)
            File.SetAttributes(Root & "\NSE\A-Z\ABC\EMASTER", FileAttributes.ReadOnly)
            File.WriteAllText(Root & "\NSE\A-Z\ABC\~MSFL.LCK", "")
            Dim Opened As New List(Of String)
            ' FormsOpenedBy runs inside AnswerMessageBoxes, so the message raised during the click
            ' is answered while the opened forms are still recorded.
            Dim Shown As List(Of String) = AnswerMessageBoxes(Sub() Opened = FormsOpenedBy(Sub() Click(Main, "cmdDownloadDataFromWeb_Click")))
            Assert.Contains("used by another Program", Assert.Single(Shown))
            Assert.DoesNotContain("frmUpdateSecurities", Opened)
        Finally
            Main.Close()
        End Try
    End Sub

End Class
