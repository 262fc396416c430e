' Job tests of the program's own parts that the first commit used and did not hold: the date file
' (Simple3Des), FindSecuritySymbol and the step form's NIFTY moves (Meta_Data.Button2_Click).
Public Class ProgramPartsTests

    ''' <summary>
    ''' Every test joins this name to a data root; the leading backslash makes Root &amp;
    ''' DateFileName a path inside that root.
    ''' </summary>
    Private Const DateFileName As String = "\Meta-Data® - © ELDELIN Solutions Private Limited"

    <Fact>
    Public Sub DateFileIsWrittenEncryptedAndReadBack()
        ' NewDataTree writes the date through UpdateLastUpdationDateFile, so the file exists
        ' before the raw read below.
        Dim Root As String = NewDataTree(#12/11/2026#)
        Dim Stored As String = File.ReadAllText(Root & DateFileName)
        ' Neither the year nor a comma may appear in the stored text, yet reading it back through
        ' GetLastUpdationDateFromDATfile must give the dd-MMM-yyyy form.
        Assert.DoesNotContain("2026", Stored)
        Assert.DoesNotContain(",", Stored.TrimEnd())
        Assert.Equal("11-Dec-2026", GetLastUpdationDateFromDATfile(Root))

        ' A file holding xxxxx stands for 19-Sep-2008, and is rewritten with that date.
        File.WriteAllText(Root & DateFileName, "xxxxx")
        Assert.Equal("19-Sep-2008", GetLastUpdationDateFromDATfile(Root))
        ' The read must also replace the bad content on disk, not just answer the fixed date.
        Assert.NotEqual("xxxxx", File.ReadAllText(Root & DateFileName).Trim())

        ' So is the file of a folder other than the program's, and that one alone.
        Dim Other As String = NewDataTree(#12/11/2026#)
        ' NewDataTree has pointed MetaDataPath and vMDFolderPath at Other, so Root is no longer
        ' the program's folder when its file is spoiled here.
        File.WriteAllText(Root & DateFileName, "xxxxx")
        ' The read runs on a worker thread with a 30-second limit, so a read that never returns
        ' fails the test instead of hanging the run.
        Dim Read As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Run(Function() GetLastUpdationDateFromDATfile(Root))
        Assert.True(Read.Wait(30000))
        Assert.Equal("19-Sep-2008", Read.Result)
        ' Other's file must come through untouched by the rewrite of Root's.
        Assert.Equal("11-Dec-2026", GetLastUpdationDateFromDATfile(Other))
    End Sub

    ' A folder of an older version holds the date file under an old name: it is taken under the new one.
    <Fact>
    Public Sub DateFileOfAnOldNameIsTakenOver()
        Dim Root As String = NewDataTree(#12/11/2026#)
        ' After the rename the tree has no file under the current name, only under the older one.
        File.Move(Root & DateFileName, Root & "\Meta-Data™ - © ELDELIN Securities")
        ' The folder check takes the root with a trailing backslash and must succeed; the two
        ' asserts after it show the file was moved to the current name.
        Assert.True(MetaDataFolderStructure(Root & "\"))
        Assert.Equal("11-Dec-2026", GetLastUpdationDateFromDATfile(Root))
        Assert.False(File.Exists(Root & "\Meta-Data™ - © ELDELIN Securities"))
    End Sub

    <Fact>
    Public Sub FindSecuritySymbolFindsTheFolderInEachSymbolForm()
        Dim Root As String = NewDataTree(#12/11/2026#)
        AddSecurity(Root & "\NSE\A-Z\STU", "TCS", "TATA CONSULTANCY", #12/1/2026#, 2)
        ' GetFullPath on both sides compares the folders even if the returned path differs in
        ' separators or relative parts.
        Assert.Equal(Path.GetFullPath(Root & "\NSE\A-Z\STU"), Path.GetFullPath(FindSecuritySymbol("TCS")))
        ' Surrounding spaces and lower case must still find the same folder.
        Assert.Equal(Path.GetFullPath(Root & "\NSE\A-Z\STU"), Path.GetFullPath(FindSecuritySymbol(" tcs ")))
        ' An unknown symbol gives an empty string, not Nothing.
        Assert.Equal("", FindSecuritySymbol("INFY"))
    End Sub

    <Fact>
    Public Sub Button2MovesSecuritiesOutOfAndIntoNiftyWithTheirQuotes()
        Dim Root As String = NewDataTree(#12/11/2026#)
        ' Two securities sit in NIFTY and one in an A-Z folder; the list written below names one
        ' of the NIFTY pair and the A-Z one, so the other NIFTY security must leave and the A-Z
        ' one must come in.
        AddSecurity(Root & "\NSE\NIFTY", "ONGC", "ONGC LTD", #12/1/2026#, 3)
        AddSecurity(Root & "\NSE\NIFTY", "SBIN", "STATE BANK", #12/1/2026#, 3)
        AddSecurity(Root & "\NSE\A-Z\ABC", "ACC", "ACC LTD", #12/1/2026#, 4)
        ' The list file lives under TMPPath, which may not exist yet.
        Directory.CreateDirectory(TMPPath)
        File.WriteAllText(FileNiftyList, "Company Name,Industry,Symbol,Series,ISIN Code" & vbCrLf &
                          "STATE BANK,BANKS,SBIN,EQ,INE062A01020" & vbCrLf & "ACC LTD,CEMENT,ACC,EQ,INE012A01025" & vbCrLf)

        Dim Shown As List(Of String) = AnswerMessageBoxes(Sub() Call New Meta_Data().Button2_Click(Nothing, EventArgs.Empty))

        Assert.Equal({"Done"}, Shown)
        Dim Nifty As New Portfolio(Root & "\NSE\NIFTY", True)
        Assert.Equal(-1, Nifty.FindSecurityBySymbol("ONGC"))
        Assert.NotEqual(-1, Nifty.FindSecurityBySymbol("SBIN"))
        Dim MovedIn As Metafile = Nifty.Security("ACC")
        MovedIn.LoadQuotes()
        ' All four quotes written by AddSecurity must travel with the moved security.
        Assert.Equal(4, CInt(MovedIn.CountQuotes))
        Assert.Equal(-1, New Portfolio(Root & "\NSE\A-Z\ABC", True).FindSecurityBySymbol("ACC"))
        ' The security leaving NIFTY is expected in MNO, the A-Z folder whose letters hold its
        ' first letter.
        Dim MovedOut As Metafile = New Portfolio(Root & "\NSE\A-Z\MNO", True).Security("ONGC")
        MovedOut.LoadQuotes()
        Assert.Equal(3, CInt(MovedOut.CountQuotes))
        ' AddSecurity gives day i the close 100 + i, so 3 Dec (i = 2) must close at 102.
        Assert.Equal(102.0!, MovedOut.GetQuote(#12/3/2026#).QClose)
    End Sub

    <Fact>
    Public Sub Button2MovesNothingWhenTheNiftyListIsMissing()
        Dim Root As String = NewDataTree(#12/11/2026#)
        AddSecurity(Root & "\NSE\NIFTY", "ONGC", "ONGC LTD", #12/1/2026#, 1)
        If File.Exists(FileNiftyList) Then File.Delete(FileNiftyList)
        ' Unlike the test above, the click runs with CalledFromFrmMain True and outside
        ' AnswerMessageBoxes.
        CalledFromFrmMain = True
        Call New Meta_Data().Button2_Click(Nothing, EventArgs.Empty)
        Assert.NotEqual(-1, New Portfolio(Root & "\NSE\NIFTY", True).FindSecurityBySymbol("ONGC"))
    End Sub

End Class
