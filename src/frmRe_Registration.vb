Option Compare Text

''' <summary>
''' Verifies an existing registration against the web database and, once the user confirms, binds
''' that activation to the current machine. The button handler validates the inputs and splits the
''' typed user ID into its lookup parts. It queries for an active matching activation record, then
''' updates that row with the motherboard and disk serial numbers inside a transaction. Next it
''' stores encrypted registration details in the registry and unlocks controls on frmMain. The load
''' handler places Panel1 over pnlUserDetails so the success panel takes the place of the input
''' fields.
''' </summary>
Public Class frmRe_Registration
    Private Sub btnVerify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerify.Click
        ' Checks run in order, and only the first failure is reported; focus moves to the field at
        ' fault.
        If (Trim(txtUSERID.Text) = "") Then
            MsgBox((lblUSERID.Text & " should not be blank     "), MsgBoxStyle.Exclamation, "Meta-Data®")

            txtUSERID.Focus()
            Exit Sub
        ElseIf (Trim(txtEmail.Text) = "") Then
            MsgBox((lblEmail.Text & " should not be blank     "), MsgBoxStyle.Exclamation, "Meta-Data®")

            txtEmail.Focus()
            Exit Sub
        ElseIf (Not IsValidEmailAddress(Trim(txtEmail.Text))) Then
            MsgBox("Email ID is Invalid     ", MsgBoxStyle.Exclamation, "Meta-Data®")

            txtEmail.Focus()
            Exit Sub
        End If

        ' If either check fails, the handler returns at once, before WEBCon is used or closed.
        If (Not CheckForInternetConnection()) Then : Exit Sub : End If

        If (Not OpenWebConnection()) Then : Exit Sub : End If

        Dim cAdoRs As New ADODB.Recordset
        cAdoRs.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        Dim SQL As String = "select a.[UID], m.[UID] as MUID, m.[Name], m.[Company], m.[RegisteredTo], a.[ReferenceNumber], a.[ExpiryDate], a.[IsActive] " & _
            "from [USERMASTER] as m inner join [USERACTIVATIONDETAILS] as a on m.[UID] = a.[REFUID] where a.[Product] = 'Meta-Data' and " & _
            "a.[ProductShortName] = ? and a.[IsActive] = 1 and m.[USERID] = ?" & _
            " and a.[SerialNumber] = ? and m.[Email] = ?"

        Dim cmdSelect As New ADODB.Command
        cmdSelect.ActiveConnection = WEBCon
        cmdSelect.CommandText = SQL
        ' The user ID is sliced by position: characters 1 to 6 are the user, 8 and 9 the product
        ' short name, and 10 and 11 the serial number, read through Val. For example,
        ' "ABC123-XY05" gives "ABC123", "XY" and 5. Character 7 is never read, and a non-numeric
        ' serial gives 0.
        cmdSelect.Parameters.Append(cmdSelect.CreateParameter("ProductShortName", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Mid(Trim(txtUSERID.Text), 8, 2)))
        cmdSelect.Parameters.Append(cmdSelect.CreateParameter("USERID", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Mid(Trim(txtUSERID.Text), 1, 6)))
        cmdSelect.Parameters.Append(cmdSelect.CreateParameter("SerialNumber", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 8, Val(Mid(Trim(txtUSERID.Text), 10, 2))))
        cmdSelect.Parameters.Append(cmdSelect.CreateParameter("Email", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(txtEmail.Text)))

        ' The forward-only, read-only cursor is only used to test for a match with EOF and to read
        ' fields from the first row.
        cAdoRs.Open(cmdSelect, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        If Not cAdoRs.EOF Then

            If (MsgBox("  Your Original Registration Information is Verified     " & vbCrLf & vbCrLf & "Do you want to Re-Register using this Information ?    ", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Meta-Data®") = MsgBoxResult.Yes) Then

                My.Application.DoEvents()

                ' Runtime errors from this point jump to ErrorHandler, which rolls back the
                ' transaction started next.
                On Error GoTo ErrorHandler

                WEBCon.BeginTrans()

                Dim CHILDUID As String = cAdoRs.Fields("UID").Value
                ' These two steps drop the first and last characters of the UID, so "{X1}" becomes
                ' "X1".
                CHILDUID = Mid(CHILDUID, 2, Len(CHILDUID))
                CHILDUID = Mid(CHILDUID, 1, Len(CHILDUID) - 1)

                SQL = "update [USERACTIVATIONDETAILS] set [ComputerSerialNumber] = ?, [HardDiskSerialNumber] = ? where [UID] = ?"

                Dim cmdUpdate As New ADODB.Command
                cmdUpdate.ActiveConnection = WEBCon
                cmdUpdate.CommandText = SQL
                cmdUpdate.Parameters.Append(cmdUpdate.CreateParameter("ComputerSerialNumber", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, MBSerialNumber()))
                cmdUpdate.Parameters.Append(cmdUpdate.CreateParameter("HardDiskSerialNumber", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, HDDSerialNumber()))
                cmdUpdate.Parameters.Append(cmdUpdate.CreateParameter("UID", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, CHILDUID))
                ' Binds the verified activation row to this machine's hardware serials.
                cmdUpdate.Execute()

                Dim s1 As New Simple3Des("<ENCRYPTION-KEY>")

                SetEncryptedUSERIDToRegistry(s1.EncryptData(txtUSERID.Text))
                SetEncryptedEmailIDToRegistry(s1.EncryptData(txtEmail.Text))
                SetEncryptedCHILDIDToRegistry(s1.EncryptData(CHILDUID))
                SetEncryptedExpiryDateToRegistry(s1.EncryptData(cAdoRs.Fields("ExpiryDate").Value))
                SetEncryptedREFERENCEIDToRegistry(s1.EncryptData(cAdoRs.Fields("ReferenceNumber").Value))
                ' RegisteredTo decides whether the personal name or the company name is stored as
                ' the registrant.
                If cAdoRs.Fields("RegisteredTo").Value = "Personal Name" Then
                    SetEncryptedREGISTEREDTOToRegistry(s1.EncryptData(cAdoRs.Fields("Name").Value))
                Else
                    SetEncryptedREGISTEREDTOToRegistry(s1.EncryptData(cAdoRs.Fields("Company").Value))
                End If
                SetRegistrationSubmissionCompletedToRegistry("1")

                SetCNTRToRegistry(True)
                SetVerificationCNTRToRegistry(True)

                ' MUID is trimmed the same way as the child UID before it is saved.
                Dim PUID As String = cAdoRs.Fields("MUID").Value
                PUID = Mid(PUID, 2, Len(PUID))
                PUID = Mid(PUID, 1, Len(PUID) - 1)

                SetUIDToRegistry(PUID)

                ' The commit comes only after every registry write has run, so an error in any of
                ' them still reaches the rollback.
                WEBCon.CommitTrans()

                Panel1.Visible = True
                With frmMain
                    .Timer1.Enabled = True
                    .cmdRegistration.Visible = False
                    .cmdDownloadDataFromWeb.Enabled = True
                    .ToolStrip1.Enabled = True
                    .txtMDDirPath.Enabled = True
                    .txtUpdatedUpto.Enabled = True
                    ' The expiry is read back through EncryptedExpiryDate and shown with its day
                    ' count from today. An expiry 30 days ahead shows "(30 Days)", and a past date
                    ' gives a negative count.
                    .lblSubscriptionExpiryDate.Text = "Subscription Expiry Date : " & _
                        Format(Convert.ToDateTime(EncryptedExpiryDate), "dd-MMM-yyyy") & _
                        " (" & DateDiff(DateInterval.Day, Now.Date, Convert.ToDateTime(EncryptedExpiryDate)) & " Days)"
                    .lblSubscriptionExpiryDate.Visible = True
                End With
                ReRegistrationDone = True
            End If

        Else
            MsgBox("Your Original Registration Information COULD NOT be Verified     " & vbCrLf & vbCrLf & "        Please check Your USER ID and Your Email ID", MsgBoxStyle.Critical, "Meta-Data®")
        End If

        ' Both the verified path and the unverified path end here. Exit Sub keeps normal flow from
        ' falling into ErrorHandler.
        cAdoRs.Close()
        cAdoRs = Nothing

        WEBCon.Close()
        WEBCon = Nothing
        My.Application.DoEvents()
        Exit Sub

ErrorHandler:

        ' Undoes the activation update, releases the connection and reports the failure as a
        ' connectivity problem.
        WEBCon.RollbackTrans()
        WEBCon.Close()
        WEBCon = Nothing
        My.Application.DoEvents()
        MsgBox("               Re-Registration Failed      " & vbCrLf & vbCrLf & "Please check Internet Connection and Try Again     ", MsgBoxStyle.Critical, "Meta-Data®")
        My.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Each time the form is activated, frmDemoCheck is hidden and focus returns to the user ID
    ''' box.
    ''' </summary>
    Private Sub frmRe_Registration_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        frmDemoCheck.Hide()
        txtUSERID.Focus()
    End Sub

    Private Sub frmRe_Registration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        My.Application.DoEvents()

        frmDemoCheck.Close()

        ' Panel1 gets the same position as pnlUserDetails, so when it is made visible after
        ' success it sits over the input area.
        Panel1.Location = New Point(pnlUserDetails.Location.X, pnlUserDetails.Location.Y)

        ShowRegistrationForm = False

        My.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Cancel only closes this form; nothing is written to the database or the registry.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
        My.Application.DoEvents()
    End Sub
End Class
