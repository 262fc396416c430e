' Job tests of the messages behind the registration check: frmMessageLog lists, views (frmMessage),
' deletes and checks for new messages, on a fresh system folder's winmd.dat and a fresh web database.
Public Class MessageTests

    ''' <summary>
    ''' Set by NewMessages and read by Query, so each test calls NewMessages before its first query.
    ''' </summary>
    Private SysDir As String
    ''' <summary>
    ''' Host under which the files fetched by Check for New are served.
    ''' </summary>
    Private Const Web As String = "www.sbcmsolutions.example"

    ' A fresh system folder whose winmd.dat (made by CheckStatusOfWINMD) holds Rows of
    ' {Date, Subject, MSGText, PictureName, RTFName, IsRead, IsDeleted}; frmMain shows 15-Dec-2026.
    Private Sub NewMessages(ByVal ParamArray Rows As Object()())
        ' CheckStatusOfWINMD runs only after the new system folder exists, because Query opens
        ' winmd.dat in that folder. The date is put on the default frmMain instance before any row
        ' is added.
        SysDir = NewSystemFolder()
        CheckStatusOfWINMD()
        Global.META_DATA.My.MyProject.Forms.frmMain.txtUpdatedUpto.Text = "15-Dec-2026"
        AddMessages(Rows)
    End Sub

    Private Sub AddMessages(ByVal ParamArray Rows As Object()())
        For Each Row As Object() In Rows
            ' Each row gives the seven values in column order, bound to the ? placeholders by
            ' position. A row may carry DBNull.Value for a NULL column.
            Query("insert into MESSAGES ([Date],[Subject],[MSGText],[PictureName],[RTFName],[IsRead],[IsDeleted]) values (?,?,?,?,?,?,?)", Row)
        Next
    End Sub

    Private Function Query(ByVal Sql As String, ByVal ParamArray Values As Object()) As List(Of Object())
        Dim Result As New List(Of Object())
        ' A new connection per call, closed by Using, so the test never holds winmd.dat open while
        ' the forms use it.
        Using Con As New SqliteConnection("Data Source=" & Path.Combine(SysDir, "winmd.dat")), Cmd As New SqliteCommand(Sql, Con)
            Con.Open()
            ' Parameters are added unnamed and in order to match the ? placeholders. Inserts also
            ' go through ExecuteReader; they return no rows and leave Result empty.
            For Each V As Object In Values
                Cmd.Parameters.Add(New SqliteParameter With {.Value = V})
            Next
            Using R As SqliteDataReader = Cmd.ExecuteReader()
                While R.Read()
                    ' FieldCount - 1 is the upper bound, so the array has one slot per column and
                    ' GetValues fills them all.
                    Dim Row(R.FieldCount - 1) As Object
                    R.GetValues(Row)
                    Result.Add(Row)
                End While
            End Using
        End Using
        Return Result
    End Function

    ' The message log as frmMain opens it, with row Index selected.
    Private Function OpenLog(Optional ByVal Index As Integer = 0) As frmMessageLog
        ' A new instance rather than a default one, so each test's log is filled afresh when Show
        ' runs.
        Dim Log As New frmMessageLog
        Log.Show()
        ' Selecting a cell in column 1 makes row Index current. A grid with no more than Index
        ' rows gets no selection, as with an empty log.
        If Log.DataGridView1.RowCount > Index Then Log.DataGridView1.CurrentCell = Log.DataGridView1.Rows(Index).Cells(1)
        Return Log
    End Function

    <Fact>
    Public Sub ListShowsMessagesNotDeletedNewestFirstWithUnreadMark()
        ' One read, one unread and one deleted message, given out of date order. The grid must
        ' sort them newest first and leave out the deleted one.
        NewMessages({"2026-12-10 00:00:00", "Old and read", "a", "", "", True, False},
                    {"2026-12-12 00:00:00", "New", "b", "", "", False, False},
                    {"2026-12-11 00:00:00", "Deleted", "c", "", "", True, True})
        Dim Log As frmMessageLog = OpenLog()
        Assert.Equal(2, Log.DataGridView1.RowCount)
        Assert.Equal("12-Dec-2026", Log.DataGridView1.Rows(0).Cells(1).Value)
        Assert.Equal("New", Log.DataGridView1.Rows(0).Cells("Subject").Value)
        ' Column 0 holds the very image object of the seen or unseen picture box, so Assert.Same
        ' compares references.
        Assert.Same(Log.pctMailUnSeen.BackgroundImage, Log.DataGridView1.Rows(0).Cells(0).Value)
        Assert.Same(Log.pctMailSeen.BackgroundImage, Log.DataGridView1.Rows(1).Cells(0).Value)
        ' With the unread newest row selected, the delete button stays hidden.
        Assert.False(Log.cmdDelete.Visible)
        Log.Close()
    End Sub

    <Fact>
    Public Sub ViewShowsTheMessageAndMarksItRead()
        NewMessages()
        ' Both files go in the mdm subfolder. It already exists after NewMessages, since these
        ' writes do not create it.
        Dim Pic As String = Path.Combine(SysDir, "mdm", "p.png")
        Dim Rtf As String = Path.Combine(SysDir, "mdm", "r.rtf")
        Using B As New Drawing.Bitmap(4, 4)
            B.Save(Pic, Drawing.Imaging.ImageFormat.Png)
        End Using
        File.WriteAllText(Rtf, "{\rtf1\ansi Formatted news\par}")
        ' Named as Check for New names them: the system folder & "\mdm\" & the name.
        Query("insert into MESSAGES ([Date],[Subject],[MSGText],[PictureName],[RTFName]) values ('2026-12-12 00:00:00','Hello','Plain text',?,?)", SysDir & "\mdm\p.png", SysDir & "\mdm\r.rtf")
        Dim Log As frmMessageLog = OpenLog()
        Dim Seen As New List(Of String)
        ' FormsOpenedBy hands the opened frmMessage to the callback, which reads its controls
        ' while the form is open. The picture is checked only for being loaded, and the rich text
        ' is trimmed of the line break its \par leaves.
        Assert.Equal({"frmMessage"}, FormsOpenedBy(Sub() Click(Log, "DataGridView1_DoubleClick"),
                                                   Sub(W)
                                                       Dim F As frmMessage = CType(W, frmMessage)
                                                       Seen.AddRange({F.lblDate.Text, F.lblSubject.Text, F.txtMessage.Text, CStr(F.pctMessage.Image IsNot Nothing), F.rtbMessage.Text.Trim()})
                                                   End Sub))
        Assert.Equal({"12-Dec-2026", "Hello", "Plain text", "True", "Formatted news"}, Seen)
        ' Viewing turns the row's mark to seen, shows the delete button and sets IsRead in the
        ' table.
        Assert.Same(Log.pctMailSeen.BackgroundImage, Log.DataGridView1.Rows(0).Cells(0).Value)
        Assert.True(Log.cmdDelete.Visible)
        Assert.Equal(True, Query("select [IsRead] from MESSAGES")(0)(0))
        Log.Close()
    End Sub

    <Fact>
    Public Sub ViewOfAMessageWhoseFileIsGoneSaysSoAndStillMarksItRead()
        ' The picture path does not exist. The expected box text keeps the program's trailing
        ' spaces exactly.
        NewMessages({"2026-12-12 00:00:00", "Lost", "", "/nowhere\gone.png", "", False, False})
        Dim Log As frmMessageLog = OpenLog()
        Assert.Equal({"Message File is Missing     "}, AnswerMessageBoxes(Sub() Click(Log, "cmdView_Click")))
        Assert.Equal(True, Query("select [IsRead] from MESSAGES")(0)(0))
        Log.Close()
    End Sub

    <Fact>
    Public Sub DeleteFlagsTheReadMessageRemovesFilesAndPurgesOlderDeletedRows()
        NewMessages()
        ' Three files: the picture of the read message to delete, the rich text of an older row
        ' already flagged deleted, and the picture of an unread message, which must survive.
        Dim Files As String() = {SysDir & "\mdm\today.png", SysDir & "\mdm\old.rtf", SysDir & "\mdm\unread.png"}
        For Each F As String In Files
            File.WriteAllText(F, "x")
        Next
        AddMessages({"2026-12-15 00:00:00", "Read today", "", Files(0), "", True, False},
                    {"2026-12-14 00:00:00", "Unread", "", Files(2), "", False, False},
                    {"2026-12-01 00:00:00", "Deleted long ago", "", DBNull.Value, Files(1), True, True})
        ' After the newest-first sort, row 1 is the unread message, so delete starts hidden.
        ' Selecting row 0, the read one, lets the Yes-confirmed click go ahead.
        Dim Log As frmMessageLog = OpenLog(1)
        Assert.False(Log.cmdDelete.Visible)
        Log.DataGridView1.CurrentCell = Log.DataGridView1.Rows(0).Cells(1)
        Assert.Equal({"Do you really want to Delete this Message ?        "}, AnswerMessageBoxes(Sub() Click(Log, "cmdDelete_Click"), DialogResult.Yes))
        Assert.Equal(1, Log.DataGridView1.RowCount)
        Assert.Equal("Unread", Log.DataGridView1.Rows(0).Cells("Subject").Value)
        ' Deleting removes the deleted message's picture and the older deleted row's rich text,
        ' but keeps the unread message's picture.
        Assert.Equal({False, False, True}, Files.Select(Function(F) File.Exists(F)))
        ' The read message stays in the table flagged deleted, while the older deleted row is
        ' purged entirely.
        Dim Left As List(Of Object()) = Query("select [Subject], [IsDeleted] from MESSAGES order by [Date]")
        Assert.Equal({"Unread", "Read today"}, Left.Select(Function(R) CStr(R(0))))
        Assert.Equal(True, Left(1)(1))
        Log.Close()
    End Sub

    ' The web database holds Rows (COMMONMESSAGE or USERMESSAGE inserts); the log is open on the held ones.
    Private Function CheckForNew(ByVal Answer As String, ByVal ParamArray Rows As String()) As frmMessageLog
        ' NewWebDatabase takes raw insert statements, so the rows below list their values in table
        ' column order.
        NewWebDatabase(Rows)
        Dim Log As frmMessageLog = OpenLog()
        ' Exactly one message box is expected, its text starting with Answer.
        Assert.Equal({Answer & ", from ELDELIN Solutions     "}, AnswerMessageBoxes(Sub() Click(Log, "cmdCheckForNew_Click")))
        Return Log
    End Function

    <Fact>
    Public Sub CheckForNewCopiesMessagesForThisProductAndInstallationWithTheirFiles()
        NewMessages({"2026-12-16 00:00:00", "Held", "", "", "", True, False})
        Dim Id As String = Guid.NewGuid.ToString("N")
        ' The user row is copied only when its last value matches the UID written here.
        SetUIDToRegistry("UID-" & Id)
        ' Both files are served under the picture and rich-text download paths, named by the id as
        ' the Common row names them.
        Serve(Web, "download/MSGPICS/" & Id & ".png", "picture")
        Serve(Web, "download/MSGRTFS/" & Id & ".rtf", "{\rtf1 doc}")
        Dim Log As frmMessageLog = CheckForNew("You have NEW Message(s)",
            "INSERT INTO COMMONMESSAGE VALUES ('Meta-Data', '2026-12-18 09:30:00', 'Common', 'c', '', '" & Id & ".png', '" & Id & ".rtf')",
            "INSERT INTO COMMONMESSAGE VALUES ('ALL', '2026-12-15 00:00:00', 'To all', 'a', '', NULL, NULL)",
            "INSERT INTO COMMONMESSAGE VALUES ('Meta-Chart', '2026-12-16 00:00:00', 'Other product', '', '', NULL, NULL)",
            "INSERT INTO COMMONMESSAGE VALUES ('Meta-Data', '2026-12-14 00:00:00', 'Too old', '', '', NULL, NULL)",
            "INSERT INTO COMMONMESSAGE VALUES ('Meta-Data', '2026-12-16 00:00:00', 'Held', '', '', NULL, NULL)",
            "INSERT INTO USERMESSAGE VALUES ('Meta-Data', '2026-12-17 00:00:00', 'For you', 'u', '', NULL, NULL, 'UID-" & Id & "')",
            "INSERT INTO USERMESSAGE VALUES ('Meta-Data', '2026-12-17 00:00:00', 'For another', '', '', NULL, NULL, 'UID-x')")
        ' Newest first: the product's row, the matching user row, the held row once and the
        ' all-products row. Left out are the other product's row, the earliest-dated row, the
        ' other user's row and the second copy of Held.
        Assert.Equal({"Common", "For you", "Held", "To all"}, Log.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(R) CStr(R.Cells("Subject").Value)))
        ' The picture lands in mdm under its web name. The stored RTFName is a path the test can
        ' read the fetched file from.
        Assert.Equal("picture", File.ReadAllText(Path.Combine(SysDir, "mdm", Id & ".png")))
        Assert.Equal("{\rtf1 doc}", File.ReadAllText(Log.DataGridView1.Rows(0).Cells("RTFName").Value))
        Log.Close()
    End Sub

    <Fact>
    Public Sub CheckForNewFetchesNoFileWhoseNameLeavesMdm()
        NewMessages()
        Dim Id As String = Guid.NewGuid.ToString("N")
        ' The file is served one level above the picture folder, where a name starting with ../
        ' would lead.
        Serve(Web, "download/" & Id & ".png", "outside")
        Dim Log As frmMessageLog = CheckForNew("You have NEW Message(s)",
            "INSERT INTO COMMONMESSAGE VALUES ('ALL', '2026-12-16 00:00:00', 'Sly', '', '', '../" & Id & ".png', NULL)")
        ' Nothing is written outside mdm, and the copied message keeps an empty picture name.
        Assert.False(File.Exists(Path.Combine(SysDir, Id & ".png")))
        Assert.Equal("", Query("select [PictureName] from MESSAGES")(0)(0))
        Log.Close()
    End Sub

    <Fact>
    Public Sub CheckForNewWithNothingNewSaysSoAndKeepsTheEmptyPanel()
        NewMessages()
        Dim Log As frmMessageLog = CheckForNew("No NEW Messages",
            "INSERT INTO COMMONMESSAGE VALUES ('Meta-Data', '2026-12-14 00:00:00', 'Too old', '', '', NULL, NULL)")
        Assert.True(Log.pnlNothingToDisplay.Visible)
        Assert.False(Log.DataGridView1.Visible)
        Log.Close()
    End Sub

End Class
