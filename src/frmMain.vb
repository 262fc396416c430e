Option Compare Text

''' <summary>
''' Main window: the data folder, its "updated up to" date, the program version and the
''' registration state; the registered user reaches every screen from here.
''' </summary>
Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        My.Computer.FileSystem.CreateDirectory(TMPPath)
        CheckStatusOfWINMD()
        UpdateNSEURLs()
        ' GetValue gives "" when the value is missing and Nothing when the key is missing, so
        ' either way the label ends up empty.
        lblVersion.Text = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "PROGVersion", "")
        ShowMetaDataFolder(GetMetaDataPath())
        ShowRegistrationState()
    End Sub

    Public Sub ShowMetaDataFolder(ByVal FolderPath As String)
        ' Trailing backslashes are removed, so "C:\Data\" becomes "C:\Data" and the later & "\"
        ' adds exactly one.
        MetaDataPath = FolderPath.TrimEnd("\"c)
        vMDFolderPath = MetaDataPath
        txtMDDirPath.Text = MetaDataPath
        txtUpdatedUpto.Text = ""
        ' AndAlso keeps an empty path from being checked. The "updated up to" date appears only
        ' for a folder with the expected structure and stays blank otherwise.
        If MetaDataPath <> "" AndAlso MetaDataFolderStructure(MetaDataPath & "\") = True Then
            txtUpdatedUpto.Text = Format(CDate(GetLastUpdationDateFromDATfile(MetaDataPath)), "dd-MMM-yyyy")
        End If
    End Sub

    Public Sub ShowRegistrationState()
        ' And, unlike AndAlso, makes both registry reads run. The user counts as registered only
        ' when both values are non-empty.
        Dim Registered As Boolean = GetEncryptedUSERIDFromRegistry() <> "" And GetEncryptedExpiryDateFromRegistry() <> ""
        ' Yesterday is the fallback, so an unregistered user or an unreadable date can never count
        ' as active.
        Dim ExpiryDate As Date = Now.Date.AddDays(-1)
        If Registered Then
            Try
                ' An expiry value that does not convert to a date is treated as unregistered, so
                ' the Registration button shows instead of renewal.
                ExpiryDate = Convert.ToDateTime(EncryptedExpiryDate())
            Catch ex As Exception
                Registered = False
            End Try
        End If
        ' An expiry date equal to today still counts as active and is shown as "(0 Days)".
        Dim Active As Boolean = Registered And ExpiryDate >= Now.Date
        ' Three states result: unregistered (Registration button shown, downloads and tools
        ' disabled), registered but expired (renewal label and button shown), and active (expiry
        ' label shown, everything enabled).
        cmdRegistration.Visible = Not Registered
        cmdDownloadDataFromWeb.Enabled = Active
        ToolStrip1.Enabled = Active
        txtMDDirPath.Enabled = Active
        txtUpdatedUpto.Enabled = Active
        lblSubscriptionExpiryDate.Visible = Active
        lblSubscriptionRenewalStatus.Visible = Registered And Not Active
        cmdRenewSubscription.Visible = Registered And Not Active
        If Active Then
            ' The day count runs from today to expiry, so an expiry ten days ahead reads "(10
            ' Days)".
            lblSubscriptionExpiryDate.Text = "Subscription Expiry Date : " & Format(ExpiryDate, "dd-MMM-yyyy") & _
                " (" & DateDiff(DateInterval.Day, Now.Date, ExpiryDate) & " Days)"
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabling the timer first makes each enabling produce a single refresh.
        Timer1.Enabled = False
        ShowRegistrationState()
    End Sub

    Private Sub txtMDDirPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMDDirPath.Click
        Using FolderDialog As New FolderBrowserDialog
            FolderDialog.SelectedPath = txtMDDirPath.Text
            ' Cancelling the dialog leaves the saved path and the display untouched.
            If FolderDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
            ChangeMetaDataFolder(FolderDialog.SelectedPath)
        End Using
    End Sub

    Public Sub ChangeMetaDataFolder(ByVal FolderPath As String)
        ' Both stored settings take the new folder before it is shown, so they change even when
        ' the folder turns out not to be a Meta-Data folder.
        SaveMetaDataPath(FolderPath)
        SaveLastSecurityPath(FolderPath)
        ShowMetaDataFolder(FolderPath)
        If MetaDataFolderStructure(MetaDataPath & "\") = False Then
            If MsgBox("The chosen Folder is not a Meta-Data® Folder     " & vbCrLf & vbCrLf & "Do you want to Download the Meta-Data® Database ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Meta-Data®") = MsgBoxResult.Yes Then
                ' The flag is raised only while the modal download dialog is open and is reset
                ' once it closes, so frmDownloadUpdates sees it only for this database download;
                ' the setup file is saved on the desktop.
                DownloadingDatabaseFromServer = True
                MetaDataDatabase = My.Computer.FileSystem.SpecialDirectories.Desktop & "\Meta-Data_Setup.exe"
                frmDownloadUpdates.ShowDialog()
                DownloadingDatabaseFromServer = False
            End If
        End If
    End Sub

    Private Sub cmdRegistration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegistration.Click
        ' The shared SubscriptionRenewal flag must be set before the modal frmUserID opens,
        ' because it picks between the new-registration flow and the renewal flow.
        SubscriptionRenewal = False
        frmUserID.ShowDialog()
    End Sub

    Private Sub cmdRenewSubscription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRenewSubscription.Click
        SubscriptionRenewal = True
        frmUserID.ShowDialog()
    End Sub

    Private Sub cmdDownloadDataFromWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDownloadDataFromWeb.Click
        ' Each check that fails ends the click before frmUpdateSecurities opens, in this order:
        ' battery, folder in use, internet.
        If CheckForBattery() = True Then Exit Sub
        If IsFolderUsedByAnyOtherProgram() = True Then
            MsgBox("Meta-Data® Folder is used by another Program     " & vbCrLf & vbCrLf & "Please close it and Try Again", MsgBoxStyle.Exclamation, "Meta-Data®")
            Exit Sub
        End If
        If CheckForInternetConnection() = False Then Exit Sub
        vMDFolderPath = MetaDataPath
        frmUpdateSecurities.ShowDialog()
        ' The date is reread only after the modal update dialog closes, so it shows what that
        ' dialog wrote.
        txtUpdatedUpto.Text = Format(CDate(GetLastUpdationDateFromDATfile(MetaDataPath)), "dd-MMM-yyyy")
        lblUpdationSubStatus.Text = ""
        ' The version check runs only on an open web connection, and that connection is closed
        ' right after the check.
        If OpenWebConnection() = True Then
            CheckForNewVersionOfEXE()
            WEBCon.Close()
        End If
        If NewVersionFoundOnWeb = True Then
            If MsgBox("NEW Version " & NewVersionNumber & " of Meta-Data® is available     " & vbCrLf & vbCrLf & "Do you want to Download it ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Meta-Data®") = MsgBoxResult.Yes Then
                DownloadNewUpdates()
            End If
        End If
    End Sub

    Private Sub btnMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMessages.Click
        frmMessageLog.ShowDialog()
    End Sub

    Private Sub btnGroups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGroups.Click
        frmGroups.ShowDialog()
    End Sub

    Private Sub btnBonus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBonus.Click
        ' frmStockSplits is shared between Bonus and Split, and it reads SecurityAdjustmentType to
        ' know which adjustment it handles, so the value is set before ShowDialog.
        SecurityAdjustmentType = "Bonus"
        frmStockSplits.ShowDialog()
    End Sub

    Private Sub btnSplit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSplit.Click
        SecurityAdjustmentType = "Split"
        frmStockSplits.ShowDialog()
    End Sub

    Private Sub btnStepByStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStepByStep.Click
        Meta_Data.ShowDialog()
    End Sub

    Private Sub btnIndexEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIndexEditor.Click
        Form1.ShowDialog()
    End Sub

End Class
