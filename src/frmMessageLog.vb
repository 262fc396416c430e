' Lists the messages kept in an Access database in the Windows system folder, and lets the user
' open, mark as read and delete them. Load fills the grid through ADODB and stores each record's
' fields in grid cells. SelectionChanged, View and Delete then work from the current row's cells
' instead of querying again. Each database action opens its own connection with the same
' connection string and closes it before it returns. Delete is shown only for rows whose IsRead
' cell is True, so a message has to be viewed before it can be deleted. Option Compare Text makes
' string comparisons in this file ignore case.
Option Compare Text

Public Class frmMessageLog

    Private Sub frmMessageLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts from the layout for a grid with rows, because Check for New calls Load again
        ' after an empty load has hidden the grid and its buttons.
        pnlNothingToDisplay.Visible = False
        DataGridView1.Visible = True
        cmdView.Visible = True
        cmdDelete.Visible = True
        cmdCheckForNew.Location = New Point(200, 223)

        Dim connWinmdDat As ADODB.Connection
        Dim rsWinmdDat As ADODB.Recordset
        Dim strConn As String
        Dim WinmdDat As String
        Dim n As Integer
        Dim MessageDate As Date

        Dim sysInfo As New System.Text.StringBuilder(MAX_PATH)
        Dim SystemDir As String

        ' The API writes the system folder path into the buffer, and the database file is looked
        ' for there.
        GetSystemDirectory(sysInfo, MAX_PATH)

        SystemDir = sysInfo.ToString
        connWinmdDat = New ADODB.Connection
        WinmdDat = SystemDir & "\winmd.dat"

        ' If the file is absent, the grid is not touched and the row count check below decides the
        ' layout.
        If My.Computer.FileSystem.FileExists(WinmdDat) = True Then
            connWinmdDat.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            strConn = "Driver={Microsoft Access Driver (*.mdb)};PWD=YOUR_DB_PASSWORD;DBQ=" & WinmdDat & ""
            connWinmdDat.Open(strConn)

            n = 0
            DataGridView1.Rows.Clear()
            DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.White

            rsWinmdDat = New ADODB.Recordset
            ' Rows flagged IsDeleted are left out, and the newest message comes first.
            rsWinmdDat.Open("select * from MESSAGES where [IsDeleted] <> TRUE order by date desc", connWinmdDat _
                      , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)

            ' MoveFirst is called only when there is at least one record, because the loop below
            ' reads from the start.
            If rsWinmdDat.EOF = False Then rsWinmdDat.MoveFirst()
            Do While rsWinmdDat.EOF = False
                ' The grid was just cleared, so n is always the index of the row this line adds.
                DataGridView1.Rows.Add()
                MessageDate = rsWinmdDat.Fields("Date").Value()
                ' Column 1 shows the date as two-digit day, abbreviated month name and four-digit
                ' year, and View copies this text into the dialog unchanged.
                DataGridView1.Rows.Item(n).Cells(1).Value = Format(MessageDate, "dd-MMM-yyyy")

                ' Appending "" turns a null field into an empty string, so View's checks against
                ' "" treat a missing text, picture or RTF as absent.
                DataGridView1.Rows.Item(n).Cells("Subject").Value = rsWinmdDat.Fields("Subject").Value() & ""
                DataGridView1.Rows.Item(n).Cells("MSGText").Value = rsWinmdDat.Fields("MSGText").Value() & ""
                DataGridView1.Rows.Item(n).Cells("VisitURL").Value = rsWinmdDat.Fields("VisitURL").Value() & ""
                DataGridView1.Rows.Item(n).Cells("PictureName").Value = rsWinmdDat.Fields("PictureName").Value() & ""
                DataGridView1.Rows.Item(n).Cells("RTFName").Value = rsWinmdDat.Fields("RTFName").Value() & ""

                ' IsRead and UID are stored as raw values: SelectionChanged compares IsRead with
                ' True or False, and Delete and View send UID back in their updates.
                DataGridView1.Rows.Item(n).Cells("IsRead").Value = rsWinmdDat.Fields("IsRead").Value()
                DataGridView1.Rows.Item(n).Cells("UID").Value = rsWinmdDat.Fields("UID").Value()

                ' Column 0 gets the unread or read icon, taken from the background images of two
                ' picture boxes on the form.
                If rsWinmdDat.Fields("IsRead").Value() = False Then
                    DataGridView1.Rows.Item(n).Cells(0).Value = pctMailUnSeen.BackgroundImage
                Else
                    DataGridView1.Rows.Item(n).Cells(0).Value = pctMailSeen.BackgroundImage
                End If
                n = n + 1
                rsWinmdDat.MoveNext()
            Loop

            rsWinmdDat.Close()
            rsWinmdDat = Nothing
            connWinmdDat.Close()
            connWinmdDat = Nothing
        End If
        ' From here to the end of the sub, errors are ignored. CurrentRow is Nothing until the
        ' grid picks a row, and Delete stays hidden until then.
        On Error Resume Next
        If DataGridView1.RowCount = 0 Then
            pnlNothingToDisplay.Visible = True
            DataGridView1.Visible = False
            cmdView.Visible = False
            cmdDelete.Visible = False
            cmdCheckForNew.Location = New Point(12, 223)
        Else
            ' Check for New has three slots: x=12 when it is the only button, 106 beside View
            ' alone, and 200 when Delete is shown too.
            If DataGridView1.CurrentRow IsNot Nothing AndAlso DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("IsRead").Value = True Then
                cmdDelete.Visible = True
                cmdCheckForNew.Location = New Point(200, 223)
            Else
                cmdDelete.Visible = False
                cmdCheckForNew.Location = New Point(106, 223)
            End If
        End If

        Dim vz As Integer = SystemInformation.VerticalScrollBarWidth
        DataGridView1.Columns.Item(2).Width = 390
        If DataGridView1.RowCount > 8 Then
            ' Column 2 takes the width left over after columns 0 and 1, minus 3 pixels. With more
            ' than 8 rows the vertical scroll bar is also taken off: a 600-pixel grid with columns
            ' of 30 and 90 and a 17-pixel scroll bar gives 600-120-17-3 = 460, or 477 without the
            ' bar.
            DataGridView1.Columns.Item(2).Width = DataGridView1.Width - (DataGridView1.Columns.Item(0).Width + DataGridView1.Columns.Item(1).Width) - vz - 3
        Else
            DataGridView1.Columns.Item(2).Width = DataGridView1.Width - (DataGridView1.Columns.Item(0).Width + DataGridView1.Columns.Item(1).Width) - 3
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' Answering No returns before any database work is done.
        If MsgBox("Do you really want to Delete this Message ?        ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Meta-Data®") = MsgBoxResult.No Then Exit Sub
        Dim connWinmdDat As ADODB.Connection
        Dim rsWinmdDat As ADODB.Recordset
        Dim strConn As String
        Dim WinmdDat As String

        Dim sysInfo As New System.Text.StringBuilder(MAX_PATH)
        Dim SystemDir As String

        GetSystemDirectory(sysInfo, MAX_PATH)

        SystemDir = sysInfo.ToString
        connWinmdDat = New ADODB.Connection
        WinmdDat = SystemDir & "\winmd.dat"


        connWinmdDat.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        strConn = "Driver={Microsoft Access Driver (*.mdb)};PWD=YOUR_DB_PASSWORD;DBQ=" & WinmdDat & ""
        connWinmdDat.Open(strConn)

        Dim cmdUpdate As New ADODB.Command
        cmdUpdate.ActiveConnection = connWinmdDat
        ' Only a soft delete: the record stays and is just hidden from the next Load. UID is sent
        ' as a text parameter of up to 255 characters.
        cmdUpdate.CommandText = "update MESSAGES set [IsDeleted] = TRUE where UID = ?"
        cmdUpdate.Parameters.Append(cmdUpdate.CreateParameter("UID", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, CStr(DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("UID").Value & "")))
        cmdUpdate.Execute()
        My.Application.DoEvents()

        rsWinmdDat = New ADODB.Recordset
        ' Purge pass: for each soft-deleted message dated on or before the date in frmMain's
        ' txtUpdatedUpto box, the picture and RTF files it names are removed. The date is written
        ' as yyyy-MM-dd between # signs, as Access date literals need.
        rsWinmdDat.Open("select * from MESSAGES where [IsDeleted] = TRUE and [Date] <= #" & Format(Convert.ToDateTime(frmMain.txtUpdatedUpto.Text), "yyyy-MM-dd") & "# ", connWinmdDat _
                  , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        If rsWinmdDat.EOF = False Then rsWinmdDat.MoveFirst()
        Do While rsWinmdDat.EOF = False
            ' The file path is tested for existence only when the field is non-empty; a missing
            ' file is simply skipped.
            If rsWinmdDat.Fields("PictureName").Value() & "" <> "" Then
                If My.Computer.FileSystem.FileExists(rsWinmdDat.Fields("PictureName").Value()) Then
                    My.Computer.FileSystem.DeleteFile(rsWinmdDat.Fields("PictureName").Value())
                End If
                My.Application.DoEvents()
            End If

            If rsWinmdDat.Fields("RTFName").Value() & "" <> "" Then
                If My.Computer.FileSystem.FileExists(rsWinmdDat.Fields("RTFName").Value()) Then
                    My.Computer.FileSystem.DeleteFile(rsWinmdDat.Fields("RTFName").Value())
                End If
                My.Application.DoEvents()
            End If
            rsWinmdDat.MoveNext()
        Loop

        rsWinmdDat.Close()
        rsWinmdDat = Nothing

        ' Database rows are removed only when they are strictly older than that date, whereas the
        ' file loop above also includes the date itself.
        connWinmdDat.Execute("delete from MESSAGES where [IsDeleted] = TRUE and [Date] < #" & Format(Convert.ToDateTime(frmMain.txtUpdatedUpto.Text), "yyyy-MM-dd") & "# ")

        connWinmdDat.Close()
        connWinmdDat = Nothing

        ' CurrentRow still points at the message just flagged, so its grid row is removed only
        ' after all database work has finished.
        DataGridView1.Rows.RemoveAt(DataGridView1.CurrentRow.Index)
        If DataGridView1.RowCount = 0 Then
            pnlNothingToDisplay.Visible = True
            DataGridView1.Visible = False
            cmdView.Visible = False
            cmdDelete.Visible = False
            cmdCheckForNew.Location = New Point(12, 223)
        End If

        ' Same column 2 sizing as Load, so the text column widens again when the scroll bar goes
        ' away.
        Dim vz As Integer = SystemInformation.VerticalScrollBarWidth
        If DataGridView1.RowCount > 8 Then
            DataGridView1.Columns.Item(2).Width = DataGridView1.Width - (DataGridView1.Columns.Item(0).Width + DataGridView1.Columns.Item(1).Width) - vz - 3
        Else
            DataGridView1.Columns.Item(2).Width = DataGridView1.Width - (DataGridView1.Columns.Item(0).Width + DataGridView1.Columns.Item(1).Width) - 3
        End If

        My.Application.DoEvents()
    End Sub

    Private Sub DataGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DoubleClick
        ' A double click behaves the same as the View button, on the current row.
        cmdView_Click(Nothing, Nothing)
    End Sub

    Private Sub DataGridView1_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        ' CurrentRow is Nothing while the grid is empty or being filled, and then there is nothing
        ' to decide.
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        ' Unread messages cannot be deleted, so Delete is hidden and Check for New moves to the
        ' slot next to View.
        If DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("IsRead").Value = False Then
            cmdDelete.Visible = False
            cmdCheckForNew.Location = New Point(106, 223)
        Else
            cmdDelete.Visible = True
            cmdCheckForNew.Location = New Point(200, 223)
        End If
    End Sub

    Private Sub cmdView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdView.Click
        ' A new dialog is made for each view and disposed once it closes or is skipped.
        Dim frmMessage As New frmMessage
        ' All three content controls start hidden, and each is shown only if the row has that
        ' content, so text, picture and RTF can appear together.
        frmMessage.pctMessage.Visible = False
        frmMessage.txtMessage.Visible = False
        frmMessage.rtbMessage.Visible = False

        frmMessage.lblDate.Text = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(1).Value
        frmMessage.lblSubject.Text = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("Subject").Value

        ' bln becomes False when a named picture or RTF file is not on disk. The dialog is then
        ' replaced by an error box, but the message is still marked read below.
        Dim bln As Boolean = True
        If DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("MSGText").Value <> "" Then
            frmMessage.txtMessage.Visible = True

            frmMessage.txtMessage.Text = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("MSGText").Value
        End If

        If DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("PictureName").Value <> "" Then
            frmMessage.pctMessage.Visible = True

            ' The stored name may be relative; GetFullPath resolves it against the current
            ' directory before loading.
            If My.Computer.FileSystem.FileExists(DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("PictureName").Value) Then
                frmMessage.pctMessage.Load(System.IO.Path.GetFullPath(DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("PictureName").Value))
            Else
                bln = False
            End If
        End If

        If DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("RTFName").Value <> "" Then
            frmMessage.rtbMessage.Visible = True

            If My.Computer.FileSystem.FileExists(DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("RTFName").Value) Then
                frmMessage.rtbMessage.LoadFile(DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("RTFName").Value)
            Else
                bln = False
            End If
        End If

        My.Application.DoEvents()

        If bln = True Then
            frmMessage.ShowDialog()
        Else
            MsgBox("Message File is Missing     ", MsgBoxStyle.Critical, "Meta-Data®")
        End If
        frmMessage.Dispose()

        ' Marks the message read in the grid first, then in the database using the same UID
        ' parameter form as Delete.
        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(0).Value = pctMailSeen.BackgroundImage
        DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("IsRead").Value = True
        cmdDelete.Visible = True

        Dim sysInfo As New System.Text.StringBuilder(MAX_PATH)
        Dim SystemDir As String
        GetSystemDirectory(sysInfo, MAX_PATH)
        SystemDir = sysInfo.ToString
        Dim connWinmdDat As New ADODB.Connection
        Dim WinmdDat As String = SystemDir & "\winmd.dat"
        connWinmdDat.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim strConn As String = "Driver={Microsoft Access Driver (*.mdb)};PWD=YOUR_DB_PASSWORD;DBQ=" & WinmdDat & ""
        connWinmdDat.Open(strConn)

        Dim cmdUpdate As New ADODB.Command
        cmdUpdate.ActiveConnection = connWinmdDat
        cmdUpdate.CommandText = "update MESSAGES set [IsRead] = TRUE where UID = ?"
        cmdUpdate.Parameters.Append(cmdUpdate.CreateParameter("UID", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, CStr(DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells("UID").Value & "")))
        cmdUpdate.Execute()
        My.Application.DoEvents()

        connWinmdDat.Close()
        connWinmdDat = Nothing

        ' Called directly so that Check for New moves to the slot used when Delete is visible.
        DataGridView1_SelectionChanged(Nothing, Nothing)
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub cmdCheckForNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckForNew.Click
        ' When CheckForNewMessage returns False, nothing is shown. Otherwise the NewMessageArrived
        ' flag decides which message box appears and whether the grid is reloaded from the
        ' database.
        If CheckForNewMessage() = False Then Exit Sub
        If NewMessageArrived = True Then
            MsgBox("You have NEW Message(s), from ELDELIN Solutions     ", MsgBoxStyle.Information, "Meta-Data®")
            frmMessageLog_Load(Nothing, Nothing)
        Else
            MsgBox("No NEW Messages, from ELDELIN Solutions     ", MsgBoxStyle.Information, "Meta-Data®")
        End If
    End Sub
End Class
