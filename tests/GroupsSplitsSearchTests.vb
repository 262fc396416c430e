' Job tests of the security groups (frmGroups), the bonus and split adjustment (frmStockSplits with
' frmSelectSecurity and frmSearchSecurity) and the security search, behind the registration check:
' the forms are opened and their handlers called as the program's buttons call them.
Public Class GroupsSplitsSearchTests

    ''' <summary>
    ''' These are the My.Forms default instances, the ones the program's own code opens, so a form
    ''' that another form shows can be reached here by its type.
    ''' </summary>
    Private Shared ReadOnly Forms As Global.META_DATA.My.MyProject.MyForms = Global.META_DATA.My.MyProject.Forms

    ' A data tree with ACC LTD and ABB LTD in NSE\A-Z\ABC, chosen as frmMain's data folder.
    Private Shared Function NewTree() As String
        NewSystemFolder()
        Dim Root As String = NewDataTree(#1/20/2026#)
        ' Both securities go into one folder, so ACC gets F1.DAT and ABB gets F2.DAT; each has 6
        ' daily quotes from 5 Jan.
        AddSecurity(Root & "\NSE\A-Z\ABC", "ACC", "ACC LTD", #1/5/2026#, 6)
        AddSecurity(Root & "\NSE\A-Z\ABC", "ABB", "ABB LTD", #1/5/2026#, 6)
        Forms.frmMain.ChangeMetaDataFolder(Root)
        Return Root
    End Function

    <Fact>
    Public Sub GroupIsListedShownAndCreatedInMetaChart()
        ' INFY is named by its symbol, so a lookup by either form of the symbol finds it; it is listed once.
        AddSecurity(NewTree() & "\NSE\A-Z\GHI", "INFY", "INFY", #1/5/2026#, 1)
        NewWebDatabase()
        Dim Zip As New MemoryStream
        Using Z As New Ionic.Zip.ZipFile
            ' Cement.csv lists three symbols, one per line, and becomes the group ELDELIN -
            ' Cement.
            Z.AddEntry("Cement.csv", "ACC" & vbCrLf & "ABB" & vbCrLf & "INFY" & vbCrLf)
            Z.Save(Zip)
        End Using
        Serve("www.groupdownloads.example", "download/mdsg/mdsg.zip", Zip.ToArray)
        Dim F As New frmGroups
        ' Showing the form fetches the served zip; any message boxes raised meanwhile are
        ' answered.
        AnswerMessageBoxes(Sub() F.Show())
        Assert.Equal({" ELDELIN - Cement"}, F.CheckedListBox1.Items.Cast(Of String).ToArray)

        ' The double-click shows the group's securities in frmGroupSecurities (closed here once shown).
        Dim Shown As frmGroupSecurities = Nothing
        ' FormsOpenedBy gives the names of the forms that the double-click opened and hands each
        ' window to the callback, which keeps it for the checks below.
        Assert.Equal({"frmGroupSecurities"}, FormsOpenedBy(Sub() Click(F, "CheckedListBox1_DoubleClick"), Sub(W) Shown = CType(W, frmGroupSecurities)))
        Assert.Equal("ELDELIN - Cement", Shown.txtName.Text)
        ' The rows come out in name order, ABB before ACC, though the csv lists ACC first; INFY is
        ' found under its symbol in GHI.
        Assert.Equal({"ABB LTD|ABB", "ACC LTD|ACC", "INFY|INFY"}, Shown.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(R) R.Cells(0).Value & "|" & R.Cells(1).Value).ToArray)

        Click(F, "btnSelectAll_Click")
        Assert.Equal(1, F.CheckedListBox1.CheckedItems.Count)
        Dim Boxes As List(Of String) = AnswerMessageBoxes(Sub() Click(F, "Button1_Click"), DialogResult.Yes)
        Assert.Contains("Security Group(s) Created in Meta-Chart®     ", Boxes)
        ' Each comma-separated field of the group file is encrypted on its own with this key.
        Dim Des As New Simple3Des("147852")
        Dim Lines As String() = File.ReadAllLines(Path.Combine(Environment.GetEnvironmentVariable("META_DATA_SYSDIR"), "mcg", "ELDELIN - Cement.g"))
        ' Only the name of the quote file is compared: F2.DAT for ABB, the second security in ABC,
        ' and F1.DAT for ACC and INFY, the first in ABC and in GHI.
        Assert.Equal({"ABB LTD|ABB|F2.DAT", "ACC LTD|ACC|F1.DAT", "INFY|INFY|F1.DAT"}, Lines.Select(Function(L) L.Split(","c).Select(Function(x) Des.DecryptData(x)).ToArray).
                     Select(Function(x) x(0) & "|" & x(1) & "|" & Path.GetFileName(x(2))).ToArray)
        Click(F, "btnUnSelectAll_Click")
        Assert.Equal(0, F.CheckedListBox1.CheckedItems.Count)
        F.Close()
    End Sub

    ' Chooses the security through frmSearchSecurity and frmSelectSecurity, sets the ratio and adjusts.
    Private Shared Sub Adjust(ByVal AdjustmentType As String, ByVal Name As String, ByVal A As Integer, ByVal B As Integer)
        ' This is set before the form is shown, so frmStockSplits opens for this kind of
        ' adjustment.
        SecurityAdjustmentType = AdjustmentType
        Forms.frmStockSplits.Show()
        ' The ex-date's upper bound is 20 Jan 2026, the date NewTree passes to NewDataTree.
        Assert.Equal(#1/20/2026#, Forms.frmStockSplits.dtExDate.MaxDate)
        Forms.frmSearchSecurity.Show()
        Forms.frmSearchSecurity.txtSearchecurity.Text = Name
        ' Search, then Apply, then OK in frmSelectSecurity bring the name into txtSecName, which
        ' is checked next.
        Click(Forms.frmSearchSecurity, "cmdSearch_Click")
        Click(Forms.frmSearchSecurity, "cmdApply_Click")
        Click(Forms.frmSelectSecurity, "btnOK_Click")
        Assert.Equal(Name, Forms.frmStockSplits.txtSecName.Text)
        ' With quotes on 5 to 10 Jan, an ex-date of 8 Jan leaves 5, 6 and 7 Jan to be rescaled.
        Forms.frmStockSplits.dtExDate.Value = #1/8/2026#
        If AdjustmentType = "Bonus" Then Forms.frmStockSplits.nudGet.Value = A : Forms.frmStockSplits.nudFor.Value = B
        If AdjustmentType = "Split" Then Forms.frmStockSplits.nudFromRs.Value = A : Forms.frmStockSplits.nudToRs.Value = B
        Assert.Contains(If(AdjustmentType = "Bonus", "Received 1 Share for Every 2 Shares", "Received 4 Shares for Every 1 Share"), Forms.frmStockSplits.txtMeaning.Text)
        AnswerMessageBoxes(Sub() Click(Forms.frmStockSplits, "btnAdjust_Click"), DialogResult.Yes)
        Forms.frmStockSplits.Close()
    End Sub

    <Fact>
    Public Sub BonusAndSplitRescaleTheDaysBeforeTheExDate()
        Dim Root As String = NewTree()
        Adjust("Bonus", "ACC LTD", 1, 2)
        Adjust("Split", "ABB LTD", 10, 2)
        Dim P As New Portfolio(Root & "\NSE\A-Z\ABC", True)
        ' A 1 for 2 bonus scales prices before the ex-date by 2/3 and volumes by 3/2, and a split
        ' from 10 to 2 scales them by 1/5 and 5; for ACC on 5 Jan, open 100 becomes 66.667 and
        ' volume 1000 becomes 1500.
        For Each Check In {New With {.Symbol = "ACC", .Price = 2 / 3, .Volume = 3 / 2}, New With {.Symbol = "ABB", .Price = 1 / 5, .Volume = 5.0}}
            Dim M As Metafile = P.Security(Check.Symbol)
            M.LoadQuotes()
            Assert.Equal(6, CInt(M.CountQuotes))
            For i As Integer = 0 To 5
                Dim Q As Quote = M.GetQuote(i)
                Dim Before As Boolean = Q.QDate < #1/8/2026#
                Assert.Equal(#1/5/2026#.AddDays(i), Q.QDate)
                Assert.Equal((100 + i) * If(Before, Check.Price, 1), Q.QOpen, 3)
                Assert.Equal((110 + i) * If(Before, Check.Price, 1), Q.QHigh, 3)
                Assert.Equal((90 + i) * If(Before, Check.Price, 1), Q.QLow, 3)
                Assert.Equal((100 + i) * If(Before, Check.Price, 1), Q.QClose, 3)
                Assert.Equal(1000 * (i + 1) * If(Before, Check.Volume, 1), Q.QVolume, 1)
            Next
        Next
    End Sub

    <Fact>
    Public Sub SearchFindsNamesInMetaStockFoldersWithNseNamesFromMapping()
        Dim Root As String = NewTree()
        ' This is called first so that winmd.dat holds the MAPPING table that the insert writes
        ' to.
        CheckStatusOfWINMD()
        Using Con As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Environment.GetEnvironmentVariable("META_DATA_SYSDIR"), "winmd.dat"))
            Con.Open()
            ' ACC, in an NSE folder, is shown as ACC LIMITED from MAPPING; ACCX, in Other, keeps
            ' ACC OTHER despite its own mapping.
            Using Cmd As New Mono.Data.Sqlite.SqliteCommand("INSERT INTO MAPPING (SYMBOL, NAME) VALUES ('ACC', 'ACC LIMITED'), ('ACCX', 'NOT NSE')", Con)
                Cmd.ExecuteNonQuery()
            End Using
        End Using
        For Each Folder As String In {"Other", "MSSmart"}
            Call New METALIBLib.MLWriter().CreateDirectory(Root & "\" & Folder)
        Next
        AddSecurity(Root & "\Other", "ACCX", "ACC OTHER", #1/5/2026#, 1)
        ' ACCS matches acc, yet the results leave it out, so the MSSmart folder is not searched.
        AddSecurity(Root & "\MSSmart", "ACCS", "ACC SMART", #1/5/2026#, 1)
        Dim F As New frmSearchSecurity
        F.Show()
        Click(F, "cmdSearch_Click")
        Assert.StartsWith("Enter your Search Characters", F.Label1.Text)
        F.txtSearchecurity.Text = "acc"
        Click(F, "cmdSearch_Click")
        ' Lower-case acc finds ACC and ACCX; ABB, with no acc in its name or symbol, is left out.
        Assert.Equal({"ACC LIMITED|ACC", "ACC OTHER|ACCX"}, F.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(R) R.Cells(0).Value & "|" & Trim(R.Cells(1).Value)).ToArray)
        F.txtSearchecurity.Text = "WIPRO"
        Click(F, "cmdSearch_Click")
        Assert.StartsWith("No Securities were found", F.Label1.Text)
        Assert.False(F.cmdApply.Visible)
        F.Close()
    End Sub

    <Fact>
    Public Sub GroupsAlreadyFetchedListOnlyCsvFilesAndCreateNothingUnchecked()
        Dim Sys As String = NewSystemFolder()
        ' These are groups fetched before: the form lists only the csv files already in mdsg, not
        ' notes.txt.
        Directory.CreateDirectory(Sys & "/mdsg")
        File.WriteAllText(Sys & "/mdsg/Bank.csv", "SBIN")
        File.WriteAllText(Sys & "/mdsg/notes.txt", "")
        Dim F As New frmGroups
        F.Show()
        Assert.Equal({" ELDELIN - Bank"}, F.CheckedListBox1.Items.Cast(Of String).ToArray)
        ' With no group checked, Button1 shows no message box and writes no mcg folder.
        Assert.Empty(AnswerMessageBoxes(Sub() Click(F, "Button1_Click")))
        Assert.False(Directory.Exists(Sys & "/mcg"))
        F.Close()
    End Sub

End Class
