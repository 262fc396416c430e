' Rewrites the stored price history of one security so that bars before a chosen ex-date reflect
' either a bonus issue or a face-value split, with the mode taken from the shared
' SecurityAdjustmentType value. Ratio inputs and the ex-date feed UpdateMeaning, which writes a
' plain-language summary into txtMeaning or clears it when a ratio field is zero. Timer1 polls the
' text fields and enables the adjust button only while that summary is non-empty. btnAdjust_Click
' then reads every daily record with a reader object and writes scaled prices and volume back
' through a writer object opened on the same file. Option Compare Text makes the "Bonus" and
' "Split" comparisons case-insensitive.
Option Compare Text
Imports System.Data.OleDb
Imports METALIBLib
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Image
Public Class frmStockSplits

    Private Sub btnOpenSecurity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenSecurity.Click
        frmSelectSecurity.ShowDialog()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub nudGet_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudGet.ValueChanged
        If SecurityAdjustmentType = "Bonus" Then
            UpdateMeaning()
        End If
    End Sub
    ''' <summary>
    ''' Builds the summary for the current mode. An empty txtMeaning is the signal Timer1 uses to
    ''' disable btnAdjust, so both ratio inputs must be non-zero before an adjustment can start.
    ''' </summary>
    Public Sub UpdateMeaning()
        If SecurityAdjustmentType = "Bonus" Then

            If Not nudGet.Value = 0 And Not nudFor.Value = 0 Then
                Dim strG As String = ""
                Dim strF As String = ""


                If nudGet.Value > 1 Then strG = "Shares" Else strG = "Share"
                If nudFor.Value > 1 Then strF = "Shares" Else strF = "Share"
                txtMeaning.Text = "On " & dtExDate.Text & _
                                         " Received " & nudGet.Value & " " & strG & " for Every " & nudFor.Value & " " & strF
                ' The button names the last date that will be changed, the day before the ex-date,
                ' because only bars strictly earlier than the ex-date are rewritten.
                btnAdjust.Text = "Click Here, to Adjust Security from Start to " & Format(dtExDate.Value.AddDays(-1), "dd-MMM-yyyy")
            Else
                txtMeaning.Text = ""
            End If
        End If
        If SecurityAdjustmentType = "Split" Then

            If Not nudFromRs.Value = 0 And Not nudToRs.Value = 0 Then
                Dim strG As String = ""
                Dim strF As String = ""


                ' Extra shares per held share is the face-value ratio minus one, e.g. from 10 to 2
                ' gives 10/2-1 = 4, shown as "Received 4 Shares for Every 1 Share".
                If nudFromRs.Value / nudToRs.Value - 1 > 1 Then strG = "Shares" Else strG = "Share"
                txtMeaning.Text = "On " & dtExDate.Text & _
                                         " Received " & nudFromRs.Value / nudToRs.Value - 1 & " " & strG & " for Every 1 Share"
                btnAdjust.Text = "Click Here, to Adjust Security from Start to " & Format(dtExDate.Value.AddDays(-1), "dd-MMM-yyyy")
            Else
                txtMeaning.Text = ""
            End If
        End If

    End Sub


    Private Sub nudFor_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudFor.ValueChanged
        If SecurityAdjustmentType = "Bonus" Then
            UpdateMeaning()
        End If
    End Sub

    Private Sub dtExDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtExDate.ValueChanged
        UpdateMeaning()
    End Sub

    Private Sub frmStockSplits_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objRegistration As New MLRegistration
        objRegistration.SetRegistrationInfo("Sample Licensee", "YOUR_REGISTRATION_KEY")

        ' MaxDate is set before Value so the assigned date cannot fall outside the allowed range;
        ' both come from the main form's last-updated text through implicit date conversion.
        dtExDate.MaxDate = frmMain.txtUpdatedUpto.Text
        dtExDate.Value = frmMain.txtUpdatedUpto.Text
        txtSecName.Text = ""
        txtSecSymbol.Text = ""
        txtSecPath.Text = ""
        txtFileName.Text = ""
        txtMeaning.Text = ""
        ' Zeroing the ratio inputs raises their ValueChanged handlers, and the zeros make
        ' UpdateMeaning clear the summary, so the adjust button stays disabled until new ratios
        ' are entered.
        nudGet.Value = 0
        nudFor.Value = 0
        nudFromRs.Value = 0
        nudToRs.Value = 0


        ' Each mode shows only its own pair of ratio inputs, matching the fields UpdateMeaning and
        ' btnAdjust_Click read for that mode.
        If SecurityAdjustmentType = "Bonus" Then
            Me.Text = " Adjust Bonus"
            Label3.Text = "Ratio"
            nudGet.Visible = True
            Label6.Visible = True
            nudFor.Visible = True
            Label5.Visible = False
            nudFromRs.Visible = False
            Label7.Visible = False
            nudToRs.Visible = False
        End If
        If SecurityAdjustmentType = "Split" Then
            Me.Text = " Adjust Split"
            Label3.Text = "Face Value"

            nudGet.Visible = False
            Label6.Visible = False
            nudFor.Visible = False
            Label5.Visible = True
            nudFromRs.Visible = True
            Label7.Visible = True
            nudToRs.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' Polls form state instead of reacting to events: the ratio panel opens only once a security
    ''' name is present, and the adjust controls follow whether a summary exists.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If txtSecName.Text = "" Then
            Panel2.Enabled = False
        Else
            Panel2.Enabled = True
        End If

        If txtMeaning.Text = "" Then
            lblMSG1.Visible = False
            lblMSG2.Visible = False
            btnAdjust.Enabled = False
            btnAdjust.Text = ""
        Else
            lblMSG1.Visible = True
            lblMSG2.Visible = True
            btnAdjust.Enabled = True
        End If
    End Sub

    Private Sub btnAdjust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjust.Click
        If MsgBox("Do you really want to Adjust '" & Trim(txtSecName.Text) & "'       " & vbCrLf & vbCrLf, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Meta-Data®") = MsgBoxResult.Yes Then
            ' The timer is stopped so its tick cannot re-enable the panel or button while records
            ' are being rewritten.
            Timer1.Enabled = False
            Me.Focus()
            Me.Cursor = Cursors.WaitCursor
            My.Application.DoEvents()
            ControlBox = False
            Panel2.Enabled = False
            pnlWorking.Visible = True
            btnAdjust.Enabled = False
            btnOpenSecurity.Visible = False
            Button2.Enabled = False
            lblMSG1.Visible = False
            My.Application.DoEvents()

            Dim dtLastDateOfEndTime As New DateTime
            Dim strSymbol As String = ""
            Dim objReader As New MLReaderClass
            objReader.OpenDirectory(txtSecPath.Text)
            objReader.OpenSecurityByFilename(Trim(txtSecPath.Text) & "\" & Trim(txtFileName.Text))
            strSymbol = objReader.sMaSecSymbol
            Dim intFirstDate As Integer = objReader.iMaFirstDate

            ' Round-tripping through a formatted string drops the time part of the ex-date minus
            ' one day.
            dtLastDateOfEndTime = Format(dtExDate.Value.AddDays(-1), "dd-MMM-yyyy")
            Dim strYear As String = dtLastDateOfEndTime.Year.ToString
            Dim strMonth As String = dtLastDateOfEndTime.Month.ToString.PadLeft(2, "0")
            Dim strDay As String = dtLastDateOfEndTime.Day.ToString.PadLeft(2, "0")


            Dim intDBDate As Integer = strYear & strMonth & strDay

            Dim objDBWriter As New MLWriterClass
            objDBWriter.OpenDirectory(txtSecPath.Text)
            objDBWriter.OpenSecurityByFilename(Trim(txtSecPath.Text) & "\" & Trim(txtFileName.Text))

            ' The first record is read and the reader rewound, so the loop below starts again from
            ' the earliest bar.
            objReader.SeekToBegin()
            objReader.ReadDay()

            Dim strFirstDate As String = objReader.iSeDate
            objReader.SeekToBegin()
            Do While objReader.iSeRecordsLeft > 0
                objReader.ReadDay()

                ' iSeDate is split as a yyyyMMdd number: characters 6-7 are the day, 4-5 the month
                ' and 0-3 the year, and they are joined into a day-month-year string converted
                ' implicitly to Date.
                Dim strDate As String() = {objReader.iSeDate.ToString.Substring(6, 2), "-", _
                                            MonthInWords(objReader.iSeDate.ToString.Substring(4, 2)), "-", _
                                            objReader.iSeDate.ToString.Substring(0, 4)}

                Dim dtTradedDate As Date = strDate(0) + strDate(1) + strDate(2) + strDate(3) + strDate(4)

                ' Bars on or after the ex-date already trade on the new basis and are left
                ' untouched.
                If dtTradedDate < dtExDate.Value Then
                    Dim dOpen As Double = 0
                    Dim dHigh As Double = 0
                    Dim dLow As Double = 0
                    Dim dClose As Double = 0
                    Dim dVolume As Double = 0

                    If SecurityAdjustmentType = "Bonus" Then
                        ' Bonus adjustment scales prices by For/(Get+For). With 1 bonus for every
                        ' 2 held, a close of 300 becomes 300/3*2 = 200.
                        dOpen = objReader.dSeOpen / Convert.ToSingle(nudGet.Value + nudFor.Value)
                        dHigh = objReader.dSeHigh / Convert.ToSingle(nudGet.Value + nudFor.Value)
                        dLow = objReader.dSeLow / Convert.ToSingle(nudGet.Value + nudFor.Value)
                        dClose = objReader.dSeClose / Convert.ToSingle(nudGet.Value + nudFor.Value)

                        dOpen = dOpen * Convert.ToDouble(nudFor.Value)
                        dHigh = dHigh * Convert.ToDouble(nudFor.Value)
                        dLow = dLow * Convert.ToDouble(nudFor.Value)
                        dClose = dClose * Convert.ToDouble(nudFor.Value)

                        ' Volume moves the opposite way, by (Get+For)/For, so 900 shares under a
                        ' 1-for-2 bonus becomes 900/2*3 = 1350.
                        dVolume = objReader.dSeVolume / Convert.ToSingle(nudFor.Value) * Convert.ToSingle((nudGet.Value + nudFor.Value))

                    End If

                    If SecurityAdjustmentType = "Split" Then
                        ' Split adjustment divides prices by the face-value ratio From/To. Going
                        ' from 10 to 2 gives a ratio of 5, so a price of 500 becomes 100 and a
                        ' volume of 100 becomes 500.
                        dOpen = objReader.dSeOpen / Convert.ToSingle(nudFromRs.Value / nudToRs.Value)
                        dHigh = objReader.dSeHigh / Convert.ToSingle(nudFromRs.Value / nudToRs.Value)
                        dLow = objReader.dSeLow / Convert.ToSingle(nudFromRs.Value / nudToRs.Value)
                        dClose = objReader.dSeClose / Convert.ToSingle(nudFromRs.Value / nudToRs.Value)

                        dVolume = objReader.dSeVolume * Convert.ToSingle(nudFromRs.Value / nudToRs.Value)

                    End If


                    ' Any negative result is clamped to zero before it is written back.
                    If dOpen < 0 Then dOpen = 0
                    If dHigh < 0 Then dHigh = 0
                    If dLow < 0 Then dLow = 0
                    If dClose < 0 Then dClose = 0
                    If dVolume < 0 Then dVolume = 0

                    ' The record is identified by its own iSeDate, and open interest is passed
                    ' through unchanged from the reader.
                    objDBWriter.ChangePriceFields(objReader.iSeDate, -1, 0, dOpen, dHigh, dLow, dClose, dVolume, objReader.dSeOpenInterest)

                End If
                ' Yielding after each record keeps the working panel painted during long
                ' histories.
                My.Application.DoEvents()
            Loop

            ' Both handles on the security file are closed before the controls are restored and
            ' the completion message is shown.
            objReader.CloseSecurity()
            objReader.CloseDirectory()

            objDBWriter.CloseSecurity()
            objDBWriter.CloseDirectory()

            objReader = Nothing
            objDBWriter = Nothing

            btnAdjust.Enabled = True
            btnOpenSecurity.Visible = True
            Button2.Enabled = True
            pnlWorking.Visible = False
            Panel2.Enabled = True
            lblMSG1.Visible = True
            ControlBox = True
            My.Application.DoEvents()
            Me.Cursor = Cursors.Default
            My.Application.DoEvents()

            MsgBox("Adjustment for '" & Trim(txtSecName.Text) & "' has been Completed         " & vbCrLf & vbCrLf, MsgBoxStyle.Information, "Meta-Data®")
            Timer1.Enabled = True
            My.Application.DoEvents()
            Me.Close()
            My.Application.DoEvents()
        Else
            Exit Sub
        End If


    End Sub

    Private Sub nudFromRs_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudFromRs.ValueChanged
        If SecurityAdjustmentType = "Split" Then
            UpdateMeaning()
        End If
    End Sub

    Private Sub nudToRs_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudToRs.ValueChanged
        If SecurityAdjustmentType = "Split" Then
            UpdateMeaning()
        End If
    End Sub
End Class
