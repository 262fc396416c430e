Option Compare Text

Imports ADODB

Public Class frmUserID
    ''' <summary>
    ''' Starts True and is cleared only after a successful verification; the Cancel button and
    ''' FormClosing read it to decide whether leaving this form ends the whole program.
    ''' </summary>
    Dim CloseThisApplication As Boolean = True

    ''' <summary>
    ''' Polls the USER ID box and enables Verify only when it is non-empty. In renewal mode Load
    ''' turns this timer off and enables the button directly, because the box is hidden there.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If txtUSERID.Text = "" Then
            btnVerify.Enabled = False
        Else
            btnVerify.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can be placed inside a single-quoted SQL string
    ''' literal; every ID built into the queries below goes through it.
    ''' </summary>
    Private Function SqlLiteral(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Looks up the registration or renewal record on the web database, checks it against what the
    ''' user entered, then writes new activation and expiry dates in one transaction. After that it
    ''' stores the results in the registry and unlocks the main form. Each failure branch shows a
    ''' message and falls through to the shared cleanup at the end.
    ''' </summary>
    Private Sub btnVerify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerify.Click
        ' Either failed check returns before any recordset or transaction exists, so there is
        ' nothing to clean up.
        If CheckForInternetConnection() = False Then
            Exit Sub
        End If
        ' True only between BeginTrans and CommitTrans, so ErrTrap rolls back only a transaction
        ' that is actually open.
        Dim blnRSOpened As Boolean = False
        If OpenWebConnection() = False Then
            Exit Sub
        End If

        Dim rstRegistration As New Recordset
        ' Both queries join user, activation and payment rows on the same UID. Renewal mode
        ' filters by the renewal child ID instead of the current one.
        If SubscriptionRenewal = False Then
            rstRegistration.Open("select m.[USERID], a.[ReferenceNumber], a.[SerialNumber], a.[ActivationKey], a.[IsActive], m.[UID], getdate() as [ServerDateTime], p.[PaymentType] from [USERMASTER] m inner join [USERACTIVATIONDETAILS] a on m.[UID] = a.[REFUID] inner join [USERPAYMENTDETAILS] p on m.[UID] = p.[REFUID] where a.[UID] = '" & SqlLiteral(EncryptedCHILDID()) & "' and p.[UID] = '" & SqlLiteral(EncryptedCHILDID()) & "'", WEBCon)
        Else
            rstRegistration.Open("select m.[USERID], a.[ReferenceNumber], a.[SerialNumber], a.[ActivationKey], a.[IsActive], m.[UID], getdate() as [ServerDateTime], p.[PaymentType] from [USERMASTER] m inner join [USERACTIVATIONDETAILS] a on m.[UID] = a.[REFUID] inner join [USERPAYMENTDETAILS] p on m.[UID] = p.[REFUID] where a.[UID] = '" & SqlLiteral(EncryptedRenewCHILDID()) & "' and p.[UID] = '" & SqlLiteral(EncryptedRenewCHILDID()) & "'", WEBCon)
        End If
        ' No joined row at all means the ID is unknown, and the outer Else reports an incorrect
        ' USER ID.
        If rstRegistration.EOF = False Then
            ' USERID, SerialNumber and IsActive must all be non-null. Otherwise the record counts
            ' as not yet generated.
            If IsDBNull(rstRegistration.Fields("USERID").Value) = False And IsDBNull(rstRegistration.Fields("SerialNumber").Value) = False And IsDBNull(rstRegistration.Fields("IsActive").Value) = False Then
                If rstRegistration.Fields("IsActive").Value = True Then
                    Dim strUSERID As String = ""
                    If SubscriptionRenewal = False Then
                        ' Builds the expected ID from the database, for example USERID "ABC" with
                        ' serial 7 gives "ABC-MD07".
                        strUSERID = rstRegistration.Fields("USERID").Value &
                                    "-MD" &
                                    Format(rstRegistration.Fields("SerialNumber").Value, "00")
                    Else
                        ' The user ID box is hidden in renewal mode, so the stored ID is copied
                        ' into it. The test below then depends in effect on the reference number
                        ' only.
                        strUSERID = EncryptedUSERID()
                        txtUSERID.Text = strUSERID
                    End If

                    ' Option Compare Text makes these string comparisons case-insensitive, so
                    ' "abc-md07" matches "ABC-MD07".
                    If (txtUSERID.Text = strUSERID) And
                       (txtRefeenceNumber.Text = rstRegistration.Fields("ReferenceNumber").Value) Then
                        ' The error trap is armed only from here on. Errors in the earlier queries
                        ' are not routed to ErrTrap.
                        On Error GoTo ErrTrap
                        ' Subscription length in months. It defaults to 12 and is overridden from
                        ' GENERALINFO for the free bundled payment type.
                        Dim strDuration As String = "12"
                        If rstRegistration.Fields("PaymentType").Value = "FREE with Meta-Chart" Then
                            Dim rstMetaData As New Recordset
                            rstMetaData.Open("select [CValue] from [GENERALINFO] where [Description] = 'Meta-Data Free With Meta-Chart'", WEBCon)
                            ' Reads the first matching row. The value must later convert to an
                            ' integer, or Convert.ToInt32 raises an error that lands in ErrTrap.
                            strDuration = rstMetaData.Fields("CValue").Value
                            rstMetaData.Close()
                            rstMetaData = Nothing
                        End If

                        Dim rstUserPaymentDetails As New Recordset
                        If SubscriptionRenewal = False Then
                            rstUserPaymentDetails.Open("select a.[PaymentType] from [USERPAYMENTDETAILS] a where a.[UID] = '" & SqlLiteral(EncryptedCHILDID()) & "'", WEBCon)
                        Else
                            rstUserPaymentDetails.Open("select a.[PaymentType] from [USERPAYMENTDETAILS] a where a.[UID] = '" & SqlLiteral(EncryptedRenewCHILDID()) & "'", WEBCon)
                        End If
                        ' Stays empty when no payment row exists, which sends the code down the
                        ' expiry-date branch below.
                        Dim strPaymentType As String = ""
                        If rstUserPaymentDetails.EOF = False Then
                            strPaymentType = rstUserPaymentDetails.Fields("PaymentType").Value
                        End If
                        rstUserPaymentDetails.Close()
                        rstUserPaymentDetails = Nothing

                        ' Start date for the new period. It defaults to today and may be replaced
                        ' by a date read from the database.
                        Dim dtExistingActivationDate As Date = Now.Date
                        ' For the bundled free type, the period starts from the activation date of
                        ' the record under the other product's child ID, keeping both
                        ' subscriptions aligned.
                        If strPaymentType = "FREE with Meta-Chart" Then
                            rstUserPaymentDetails = New Recordset
                            rstUserPaymentDetails.Open("select a.[ActivationDate] from [USERACTIVATIONDETAILS] a where a.[UID] = '" & SqlLiteral(EncryptedMetaChartCHILDID()) & "'", WEBCon)
                            If rstUserPaymentDetails.EOF = False Then
                                dtExistingActivationDate = rstUserPaymentDetails.Fields("ActivationDate").Value
                            End If
                            rstUserPaymentDetails.Close()
                            rstUserPaymentDetails = Nothing
                        Else
                            rstUserPaymentDetails = New Recordset
                            ' This reads the expiry of the current child ID in both modes, so a
                            ' renewal extends whatever period the existing record has.
                            rstUserPaymentDetails.Open("select a.[ExpiryDate] from [USERACTIVATIONDETAILS] a where a.[UID] = '" & SqlLiteral(EncryptedCHILDID()) & "'", WEBCon)
                            If rstUserPaymentDetails.EOF = False Then
                                If IsDBNull(rstUserPaymentDetails.Fields("ExpiryDate").Value) = False Then
                                    Dim dtExpiryDate As Date = rstUserPaymentDetails.Fields("ExpiryDate").Value
                                    ' Uses the later of today and the stored expiry. If the stored
                                    ' expiry is 10 days away, the new period starts there. If it
                                    ' lies in the past, the period starts today.
                                    If dtExistingActivationDate <= dtExpiryDate Then
                                        dtExistingActivationDate = dtExpiryDate
                                    End If
                                End If
                            End If
                            rstUserPaymentDetails.Close()
                            rstUserPaymentDetails = Nothing
                        End If

                        ' The activation updates below run inside this transaction, so they either
                        ' commit together or are rolled back by ErrTrap.
                        WEBCon.BeginTrans()
                        blnRSOpened = True

                        Dim strActivationStatement As String = ""
                        Dim dtActivationDate As Date
                        If SubscriptionRenewal = False Then
                            dtActivationDate = dtExistingActivationDate
                        Else
                            ' A renewal starts the day after the existing period ends, so the two
                            ' periods do not overlap on a shared day.
                            dtActivationDate = DateAdd(DateInterval.Day, 1, dtExistingActivationDate)
                        End If
                        ' Both dates go into the UPDATE as MM/dd/yyyy strings. Expiry is
                        ' activation plus the duration, for example 12 months later.
                        Dim strActivationDate As String = Format(dtActivationDate, "MM/dd/yyyy")
                        Dim strExpiryDate As String = Format(DateAdd(DateInterval.Month, System.Convert.ToInt32(strDuration), dtActivationDate), "MM/dd/yyyy")

                        If SubscriptionRenewal = False Then
                            strActivationStatement = "Update [USERACTIVATIONDETAILS]" &
                                                     " set [ActivationDate] = '" & strActivationDate & "', [EXPIRYDATE] = '" & strExpiryDate &
                                                     "' where [UID] = '" & SqlLiteral(EncryptedCHILDID()) & "'"
                        Else
                            strActivationStatement = "Update [USERACTIVATIONDETAILS]" &
                                                     " set [ActivationDate] = '" & strActivationDate & "', [EXPIRYDATE] = '" & strExpiryDate &
                                                     "' where [UID] = '" & SqlLiteral(EncryptedRenewCHILDID()) & "'"
                        End If
                        WEBCon.Execute(strActivationStatement)

                        ' In a renewal, the old child record is deactivated within the same
                        ' transaction that activates the renewal record.
                        If SubscriptionRenewal = True Then
                            strActivationStatement = "Update [USERACTIVATIONDETAILS]" &
                                                     " set [IsActive] = 0 where [UID] = '" & SqlLiteral(EncryptedCHILDID()) & "'"
                            WEBCon.Execute(strActivationStatement)
                        End If
                        WEBCon.CommitTrans()
                        ' The transaction is committed, so a later error in the registry or form
                        ' code reaches ErrTrap without any rollback.
                        blnRSOpened = False

                        Dim m_objEncryption As New Simple3Des("147852")
                        ' The registry is written only after the commit, so the local state
                        ' reflects what the server has already accepted.
                        SetSubscriptionRenewalSubmissionCompletedToRegistry("0")
                        If SubscriptionRenewal = False Then
                            SetEncryptedCHILDIDToRegistry(m_objEncryption.EncryptData(EncryptedCHILDID()))
                            ' The pending renewal ID is cleared by storing an encrypted single
                            ' space. In renewal mode, the renewal ID is first promoted to become
                            ' the main child ID.
                            SetEncryptedRenewCHILDIDToRegistry(m_objEncryption.EncryptData(" "))
                        Else
                            SetEncryptedCHILDIDToRegistry(m_objEncryption.EncryptData(EncryptedRenewCHILDID()))
                            SetEncryptedRenewCHILDIDToRegistry(m_objEncryption.EncryptData(" "))
                        End If
                        Dim dtDateToSaveRegistry As Date
                        If SubscriptionRenewal = False Then
                            ' A first registration counts from the server's date returned by the
                            ' query, not the local clock. The short-date round trip drops the time
                            ' portion before the duration is added.
                            dtDateToSaveRegistry = FormatDateTime(rstRegistration.Fields("ServerDateTime").Value, DateFormat.ShortDate)
                            dtDateToSaveRegistry = dtDateToSaveRegistry.AddMonths(System.Convert.ToInt32(strDuration))
                        Else
                            ' A renewal stores the same expiry that was written to the database:
                            ' the activation date plus the duration in months.
                            dtDateToSaveRegistry = DateAdd(DateInterval.Month, System.Convert.ToInt32(strDuration), dtActivationDate)
                        End If
                        ' Stored as a two-digit day, the month text from MonthInWords, and the
                        ' year, joined by hyphens.
                        Dim strExpiryDateToSaveRegistry As String = Format(dtDateToSaveRegistry.Day, "00") & "-" &
                                                            MonthInWords(Format(dtDateToSaveRegistry.Month, "00")) & "-" &
                                                            dtDateToSaveRegistry.Year
                        SetEncryptedExpiryDateToRegistry(m_objEncryption.EncryptData(strExpiryDateToSaveRegistry))

                        ' The activation key is copied only when the database holds a non-empty
                        ' value, so an existing registry key is not overwritten with blank.
                        If rstRegistration.Fields("ActivationKey").Value.ToString <> "" Then
                            SetActivationKeyToRegistry(rstRegistration.Fields("ActivationKey").Value.ToString)
                        End If
                        ' The registry always receives the ID rebuilt from USERID and
                        ' SerialNumber, even in renewal mode.
                        SetEncryptedUSERIDToRegistry(m_objEncryption.EncryptData(rstRegistration.Fields("USERID").Value &
                                                                     "-MD" &
                                                                     Format(rstRegistration.Fields("SerialNumber").Value, "00")))
                        SetCNTRToRegistry(True)
                        SetVerificationCNTRToRegistry(True)
                        ' Panel2 was moved over Panel1 at load, so showing it replaces the entry
                        ' fields. Clearing CloseThisApplication lets the form close without ending
                        ' the program.
                        Panel2.Visible = True
                        CloseThisApplication = False

                        ' Unlocks the download controls on the main form and hides the
                        ' registration and renewal prompts.
                        With My.Forms.frmMain
                            .Timer1.Enabled = True
                            .cmdRegistration.Visible = False
                            .cmdDownloadDataFromWeb.Enabled = True
                            .ToolStrip1.Enabled = True
                            .txtMDDirPath.Enabled = True
                            .txtUpdatedUpto.Enabled = True
                            ' Reads back the expiry just saved and shows it with the days
                            ' remaining from today. For example, an expiry 30 days ahead shows
                            ' "(30 Days)".
                            .lblSubscriptionExpiryDate.Text = "Subscription Expiry Date : " & Format(System.Convert.ToDateTime(EncryptedExpiryDate()), "dd-MMM-yyyy") &
                                                    " (" & DateDiff(DateInterval.Day, Now.Date, System.Convert.ToDateTime(EncryptedExpiryDate())) & " Days)"
                            .lblSubscriptionExpiryDate.Visible = True
                            .lblSubscriptionRenewalStatus.Visible = False
                            .cmdRenewSubscription.Visible = False
                            .lblMDDirPath.Visible = True
                            .lblUpdatedUpto.Visible = True
                            .txtMDDirPath.Visible = True
                            .txtUpdatedUpto.Visible = True
                        End With
                        RegistrationDone = True
                    Else
                        ' The record exists and is active, but the entered ID or reference number
                        ' does not match.
                        If SubscriptionRenewal = False Then
                            MsgBox("Registration Confirmation Failed        " & vbNewLine & vbNewLine &
                            " Please Enter Correct USER ID", vbCritical, "Meta-Data®")
                        Else
                            MsgBox("Subscription Renewal Confirmation Failed        " & vbNewLine & vbNewLine &
                            " Please Enter Correct USER ID", vbCritical, "Meta-Data®")
                        End If
                        txtUSERID.SelectAll()
                        txtUSERID.Focus()
                    End If
                Else
                    ' The record exists but IsActive is false, so activation or renewal has not
                    ' been confirmed yet.
                    If SubscriptionRenewal = False Then
                        MsgBox("USER ID Not yet Activated       ", vbExclamation, "Meta-Data®")
                    Else
                        MsgBox("Subscription Renewal Not yet Confirmed       ", vbExclamation, "Meta-Data®")
                    End If
                End If
            Else
                If SubscriptionRenewal = False Then
                    MsgBox("USER ID Not yet Generated       ", vbExclamation, "Meta-Data®")
                Else
                    MsgBox("Subscription Renewal Not yet Confirmed       ", vbExclamation, "Meta-Data®")
                End If
            End If
        Else
            MsgBox("InCorrect USER ID       ", vbCritical, "Meta-Data®")
        End If

        ' Shared cleanup for every non-error path. The connection is closed and released, so the
        ' next click opens a new one.
        rstRegistration.Close()
        rstRegistration = Nothing
        WEBCon.Close()
        WEBCon = Nothing
        ' Stops execution before the ErrTrap label so the normal path never runs the rollback
        ' code.
        Exit Sub

        '*****************************************************************************
        'There was an error
        '*****************************************************************************

ErrTrap:
        'We've got to roll back the Transaction
        If blnRSOpened Then
            ' Rolls back only when the error struck between BeginTrans and CommitTrans.
            WEBCon.RollbackTrans()
        End If
        blnRSOpened = False
        MsgBox("Unable to Connect to Web Server       " & vbNewLine & vbNewLine &
               "   Please try after some time", vbCritical, "Meta-Data®")
        ' Every trapped error shows the same connection message and then releases the recordset
        ' and connection, just as the normal path does.
        rstRegistration.Close()
        rstRegistration = Nothing
        WEBCon.Close()
        WEBCon = Nothing
    End Sub

    Private Sub frmUserID_Activated(ByVal _
                        sender As Object, ByVal _
                        e As System.EventArgs) Handles MyBase.Activated
        ' Keeps the cursor in the USER ID box whenever the form regains focus.
        txtUSERID.Focus()
    End Sub

    Private Sub frmUserID_FormClosing(ByVal _
                                      sender As Object, ByVal _
                                      e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' With no demo uses left and no successful verification, closing this form terminates the
        ' program with End.
        If DEMOCOUNT() <= 0 Then
            If CloseThisApplication = True Then
                End
            End If
        End If
        My.Application.DoEvents()
    End Sub

    Private Sub frmUserID_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stacks Panel2 exactly over Panel1 so it can replace it after verification succeeds.
        Panel2.Location = New Point(Panel1.Location.X, Panel1.Location.Y)
        ' Renewal mode hides the USER ID entry and relabels the form, and it enables Verify
        ' directly because Timer1 is switched off.
        If SubscriptionRenewal = True Then
            lblYourUserID.Visible = False
            txtUSERID.Visible = False
            lblRegRefNo.Text = "Subscription Renewal Reference"
            lblRegRefNo.Location = New Point(7, 30)
            txtRefeenceNumber.Location = New Point(238, 27)

            Timer1.Enabled = False
            btnVerify.Text = "Click Here, to Check the Confirmation of your Subscription Renewal"
            btnVerify.Enabled = True
            btnVerify.Focus()
            lblInfo2.Text = "for the confirmation mail from us, having your USER ID and this Subscription Renewal Reference"
            lblInfo6.Visible = False
        End If
        DemoCheck()
        ' Prefills the email label and the reference number from stored values, so the user
        ' normally has to type only the USER ID.
        Me.lblEmail.Text = EncryptedEmailID()
        txtRefeenceNumber.Text = EncryptedReferenceID()
        txtUSERID.Focus()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Mirrors FormClosing: with no demo uses left and no verification, Cancel ends the program
        ' instead of just closing this form.
        If DEMOCOUNT() <= 0 Then
            If CloseThisApplication = True Then
                End
            Else
                Me.Close()
                My.Application.DoEvents()
            End If
        Else
            Me.Close()
            My.Application.DoEvents()
        End If
    End Sub
End Class
