Option Compare Text

''' <summary>
''' New registration: the user's details go to the vendor's web database, and the submission is
''' marked done once the web database holds them.
''' </summary>
Public Class frmRegistration

    ''' <summary>
    ''' Name is checked before email. The first field that fails gets the focus and stops the
    ''' submission before any network work.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        If Trim(txtName.Text) = "" Then
            MsgBox(lblName.Text & " should not be blank     ", MsgBoxStyle.Exclamation, "Meta-Data®")
            txtName.Focus()
            Exit Sub
        ElseIf Not IsValidEmailAddress(Trim(txtEmail.Text)) Then
            MsgBox("Email ID is Invalid     ", MsgBoxStyle.Exclamation, "Meta-Data®")
            txtEmail.Focus()
            Exit Sub
        End If

        If Not CheckForInternetConnection() Then Exit Sub
        If Not OpenWebConnection() Then Exit Sub

        ' A fresh GUID is upper-cased and braced, giving a 38-character identifier; a retry after
        ' a failure makes a new one.
        Dim UID As String = "{" & Guid.NewGuid.ToString.ToUpper & "}"
        Dim cmdInsert As New ADODB.Command
        cmdInsert.ActiveConnection = WEBCon
        ' The "?" placeholders are bound by position, so the Append calls must keep the column
        ' order UID, Name, Company, Email.
        cmdInsert.CommandText = "insert into [USERMASTER] ([UID], [Name], [Company], [Email]) values (?, ?, ?, ?)"
        cmdInsert.Parameters.Append(cmdInsert.CreateParameter("UID", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, UID))
        cmdInsert.Parameters.Append(cmdInsert.CreateParameter("Name", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(txtName.Text)))
        cmdInsert.Parameters.Append(cmdInsert.CreateParameter("Company", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(txtCompany.Text)))
        cmdInsert.Parameters.Append(cmdInsert.CreateParameter("Email", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(txtEmail.Text)))
        cmdInsert.Execute()

        Dim cmdSelect As New ADODB.Command
        cmdSelect.ActiveConnection = WEBCon
        ' Reading the row back by its UID confirms the insert reached the web database. Submitted
        ' is true only when at least one row comes back.
        cmdSelect.CommandText = "select [UID] from [USERMASTER] where [UID] = ?"
        cmdSelect.Parameters.Append(cmdSelect.CreateParameter("UID", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, UID))
        Dim RS As New ADODB.Recordset
        RS.Open(cmdSelect, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        Dim Submitted As Boolean = Not RS.EOF
        RS.Close()
        ' The connection is closed and cleared before any message, so no dialog waits while it is
        ' held open.
        WEBCon.Close()
        WEBCon = Nothing

        ' The UID and the submitted mark go to the registry only after confirmation. On failure
        ' nothing is saved and the form stays open, so the user can try again.
        If Submitted Then
            SetUIDToRegistry(UID)
            SetRegistrationSubmissionCompletedToRegistry("1")
            MsgBox("Your Registration Details are Submitted     ", MsgBoxStyle.Information, "Meta-Data®")
            Me.Close()
        Else
            MsgBox("Registration Failed     " & vbCrLf & vbCrLf & "Please check Internet Connection and Try Again     ", MsgBoxStyle.Critical, "Meta-Data®")
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
