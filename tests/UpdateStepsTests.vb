' Job tests of Download Data From Web (Step1..Step6 of mdlStepByStepUpdation, as frmUpdateSecurities
' runs them) and the step form's own buttons 3, 5 and 9, on a small data tree and stand-in NSE files.
Public Class UpdateStepsTests
    Implements IDisposable

    ''' <summary>
    ''' The program's own My.Forms, so tests reach the same default form instances; setting one to
    ''' Nothing disposes it and the next use builds a fresh one.
    ''' </summary>
    Private Shared ReadOnly Forms As Global.META_DATA.My.MyProject.MyForms = Global.META_DATA.My.MyProject.Forms
    ''' <summary>
    ''' xUnit builds a new instance for each test, so all dates in one test count from the same day
    ''' even if the run crosses midnight.
    ''' </summary>
    Private ReadOnly Today As Date = Now.Date
    ''' <summary>
    ''' NewSystemFolder copies winmdo.dat into a fresh folder and points META_DATA_SYSDIR at it.
    ''' </summary>
    Private ReadOnly Sys As String = NewSystemFolder()
    ''' <summary>
    ''' With the date file three days back, the steps must cover the day before yesterday, yesterday
    ''' and today.
    ''' </summary>
    Private ReadOnly Root As String = NewDataTree(Now.Date.AddDays(-3))
    ''' <summary>
    ''' A fresh GUID folder on the exchange host keeps each test's files apart; Substring(24) cuts
    ''' the scheme, host and slash to leave md7&lt;guid&gt;/ as the path on the host.
    ''' </summary>
    Private ReadOnly Base As String = "http://www.nseindia.com/md7" & Guid.NewGuid.ToString("N") & "/"

    ''' <summary>
    ''' Upper case matches the month form used in the exchange files, e.g. 09-DEC-2026.
    ''' </summary>
    Private Shared Function D(ByVal Day As Date) As String
        Return Format(Day, "dd-MMM-yyyy").ToUpper
    End Function

    ''' <summary>
    ''' Builds a zip archive in memory with a single entry named Name.
    ''' </summary>
    Private Shared Function Zip(ByVal Name As String, ByVal Text As String) As Byte()
        Using Z As New Ionic.Zip.ZipFile, M As New MemoryStream
            Z.AddEntry(Name, Text)
            Z.Save(M)
            Return M.ToArray()
        End Using
    End Function

    Private Sub ServeNse(ByVal Name As String, ByVal Content As Object)
        ' Strings are served as UTF-8 text, byte arrays as they are.
        If TypeOf Content Is String Then Serve("www.nseindia.com", Base.Substring(24) & Name, CStr(Content)) Else Serve("www.nseindia.com", Base.Substring(24) & Name, CType(Content, Byte()))
    End Sub

    Private Sub ServeUrls(ByVal Mode As String)
        ' mdu2.csv gives the program each list and day-file URL under Base; Mode becomes CSVORZIP,
        ' which picks zip or plain csv day files.
        Serve("downloads.example", "download/mdu2.csv", String.Join(vbCrLf, {"NSEEquityList," & Base & "EQUITY_L.csv", "NSENiftyList," & Base & "ind_niftylist.csv",
            "NSEChangeInSymbol," & Base & "symbolchange.csv", "NSEChangeInName," & Base & "namechange.csv", "NSEIndicesGetDataFromURL," & Base & "ind/",
            "NSEIndicesPostURL," & Base & "post", "NSECMDaywiseURL," & Base & "cm/", "CSVORZIP," & Mode}) & vbCrLf)
    End Sub

    ' The tree (date file three days back) and the list files of the stand-in: ACC in ABC, INFY in NIFTY,
    ' SBIN and TCS in STU; the CM file of the day before yesterday (zip) and today (csv).
    Private Sub Prepare(Optional ByVal Mode As String = "ZIP")
        CalledFromFrmMain = True
        TMPPath = NewFolder()  ' the day files of one test's run, apart from the others'
        ' Creates the folder the downloaded list files are written into.
        Directory.CreateDirectory(Path.GetDirectoryName(FileEquityList))
        ' Seven quotes from ten days back cover days -10 to -4, so both served day files fall
        ' after each security's last quote.
        AddSecurity(Root & "\NSE\A-Z\ABC", "ACC", "ACC LTD", Today.AddDays(-10), 7)
        AddSecurity(Root & "\NSE\NIFTY", "INFY", "INFOSYS LTD", Today.AddDays(-10), 7)
        AddSecurity(Root & "\NSE\A-Z\STU", "SBIN", "STATE BANK", Today.AddDays(-10), 7)
        AddSecurity(Root & "\NSE\A-Z\STU", "TCS", "TATA CONSULTANCY", Today.AddDays(-10), 7)
        Serve("downloads.example", "download/mdsi.csv", "MDSI,1" & vbCrLf)
        ServeUrls(Mode)
        ' Step1 is expected to unpack this archive's BANKS.csv into the system folder's mdsg.
        Serve("downloads.example", "download/mdsg/mdsg.zip", Zip("BANKS.csv", "SBIN" & vbCrLf))
        ' NEWCO is an EQ listing from 30 days back; OLDCO is a BE row with a non-INE ISIN, and no
        ' test lets it into MAPPING or the tree.
        ServeNse("EQUITY_L.csv", "SYMBOL,NAME OF COMPANY,SERIES,DATE OF LISTING,PAID UP VALUE,MARKET LOT,ISIN NUMBER,FACE VALUE" & vbCrLf &
                 "ACC,ACC LIMITED,EQ,01-SEP-1995,10,1,INE012A01025,10" & vbCrLf & "NEWCO,NEWCO LIMITED,EQ," & D(Today.AddDays(-30)) & ",10,1,INE999A01011,10" & vbCrLf &
                 "INFY,INFOSYS LIMITED,EQ,08-FEB-1995,5,1,INE009A01021,5" & vbCrLf & "OLDCO,OLDCO LIMITED,BE," & D(Today.AddDays(-30)) & ",10,1,US9999999999,10" & vbCrLf)
        ' Names one A-Z security and one already in NIFTY, so Step5 must move only the first.
        ServeNse("ind_niftylist.csv", "Company Name,Industry,Symbol,Series,ISIN Code" & vbCrLf & "ACC LIMITED,CEMENT,ACC,EQ,INE012A01025" & vbCrLf & "INFOSYS LIMITED,IT,INFY,EQ,INE009A01021" & vbCrLf)
        ' A symbol change dated 20 days back, which Step4 applies as a rename in place.
        ServeNse("symbolchange.csv", "SM_NAME_OF_COMPANY,SM_KEY_SYMBOL,SM_NEW_SYMBOL,SM_APPLICABLE_FROM" & vbCrLf & "STATE BANK,SBIN,SBI," & D(Today.AddDays(-20)) & vbCrLf)
        ' A name change whose new name starts with Z, which Step4 turns into a move to A-Z\YZ.
        ServeNse("namechange.csv", "NCH_SYMBOL,NCH_PREV_NAME,NCH_NEW_NAME,NCH_DT" & vbCrLf & "TCS,TATA CONSULTANCY,ZEN CONSULTANCY," & D(Today.AddDays(-20)) & vbCrLf)
        ' Every row closes at 205; the N1 row is a second series of a listed symbol, and NOMAP has
        ' no MAPPING entry.
        Dim Cm As Func(Of Date, String) = Function(Day) "SYMBOL,SERIES,OPEN,HIGH,LOW,CLOSE,LAST,PREVCLOSE,TOTTRDQTY,TOTTRDVAL,TIMESTAMP" & vbCrLf &
            String.Join("", {"ACC,EQ", "INFY,EQ", "NEWCO,EQ", "ACC,N1", "NOMAP,EQ"}.Select(Function(S) S & ",200,210,190,205,205,200,5000,1," & D(Day) & vbCrLf))
        ' For 09-DEC-2026 this gives cm/cm09DEC2026bhav.csv; Substring(3) drops cm/ to name the
        ' zip entry.
        Dim Name As Func(Of Date, String) = Function(Day) "cm/cm" & D(Day).Replace("-", "") & "bhav.csv"
        ' The day before yesterday is served only as a zip, yesterday not at all, and today both
        ' ways, so either mode finds today.
        ServeNse(Name(Today.AddDays(-2)) & ".zip", Zip(Name(Today.AddDays(-2)).Substring(3), Cm(Today.AddDays(-2))))
        ServeNse(Name(Today), Cm(Today))
        ServeNse(Name(Today) & ".zip", Zip(Name(Today).Substring(3), Cm(Today)))
    End Sub

    ' While the update window lives, its Timer1 shows LSTUpdationDT in frmMain: each test ends both.
    Public Sub Dispose() Implements IDisposable.Dispose
        LSTUpdationDT = ""
        ' Disposing the window stops its timer and gives the next test a fresh one.
        Forms.frmUpdateSecurities = Nothing
    End Sub

    ''' <summary>
    ''' Nothing when the folder has no such security, so Null asserts mean it is absent; empty quote
    ''' slots are dropped.
    ''' </summary>
    Private Function Quotes(ByVal Folder As String, ByVal Symbol As String) As List(Of Quote)
        Dim M As Metafile = New Portfolio(Root & "\NSE\" & Folder, True).Security(Symbol)
        If M Is Nothing Then Return Nothing
        M.LoadQuotes()
        Return M.QuoteData.Where(Function(Q) Q IsNot Nothing).ToList()
    End Function

    Private Function Mapping() As List(Of String)
        Dim Names As New List(Of String)
        ' Reads MAPPING straight from winmd.dat in the system folder, ordered by symbol so the
        ' comparison is stable.
        Using Con As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Sys & "/winmd.dat"), Cmd As New Mono.Data.Sqlite.SqliteCommand("select SYMBOL || '=' || NAME from MAPPING order by SYMBOL", Con)
            Con.Open()
            Using R = Cmd.ExecuteReader()
                Do While R.Read()
                    Names.Add(R.GetString(0))
                Loop
            End Using
        End Using
        Return Names
    End Function

    <Fact>
    Public Sub Step1DownloadsListFilesFillsMappingAndUnpacksGroups()
        Prepare()
        Step1()
        Assert.True(File.Exists(Sys & "/mdsi.dat") And File.Exists(Sys & "/mdu2.dat"))
        Assert.Equal(Base & "cm/", NSECMDaywiseURL)
        ' OLDCO is absent: only the other three rows of the equity list reach MAPPING.
        Assert.Equal({"ACC=ACC LIMITED", "INFY=INFOSYS LIMITED", "NEWCO=NEWCO LIMITED"}, Mapping())
        Assert.True(File.Exists(FileNiftyList) And File.Exists(FileChangeInName) And File.Exists(FileChangeInSymbol))
        Assert.Equal("SBIN" & vbCrLf, File.ReadAllText(Sys & "/mdsg/BANKS.csv"))
    End Sub

    ' Without the equity list (404) Step1 lists it and goes on: MAPPING stays, the groups are unpacked;
    ' Step6 then skips the new listing NEWCO and applies the day to the others.
    <Fact>
    Public Sub Step1AndStep6GoOnWithoutTheEquityList()
        Prepare()
        Step1()
        ' Removes the local list, its served copy and the unpacked group, so the second Step1 must
        ' fetch again and cannot find the list.
        File.Delete(FileEquityList)
        File.Delete(Path.Combine(StubData, "www.nseindia.com", Base.Substring(24) & "EQUITY_L.csv"))
        File.Delete(Sys & "/mdsg/BANKS.csv")
        Step1()
        Assert.Contains("EQUITY_L.csv", Forms.Meta_Data.lstListFilesNOTDownloaded.Items.Cast(Of String))
        Assert.Equal({"ACC=ACC LIMITED", "INFY=INFOSYS LIMITED", "NEWCO=NEWCO LIMITED"}, Mapping())
        Assert.True(File.Exists(Sys & "/mdsg/BANKS.csv"))
        Step3()
        Step6()
        Assert.Equal(Today, Quotes("A-Z\ABC", "ACC").Last.QDate)
        Assert.Equal("", FindSecuritySymbol("NEWCO"))
        ' Both day files were applied, so the date advances to today.
        Assert.Equal(Today, CDate(GetLastUpdationDateFromDATfile(Root)))
    End Sub

    ' Without the groups archive (404, and none left from an earlier run) Step1 lists it and goes on.
    <Fact>
    Public Sub Step1ListsTheMissingGroupsArchiveAndGoesOn()
        Prepare()
        File.Delete(Path.Combine(StubData, "downloads.example", "download/mdsg/mdsg.zip"))
        ' Removes the cached archive too, so nothing from an earlier run stands in for the
        ' download.
        File.Delete(FileIO.SpecialDirectories.Temp & "\mdsg.dat")
        Step1()
        Assert.Contains("mdsg.dat", Forms.Meta_Data.lstListFilesNOTDownloaded.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub Step2BringsIndicesUpToDateAndLeavesTheMissingOne()
        Prepare()
        Step1()
        AddSecurity(Root & "\NSE\INDICES", "CNXIT", "CNX IT", Today.AddDays(-10), 5)
        ' Only the first index gets a served file; the second must be reported missing.
        AddSecurity(Root & "\NSE\INDICES", "CNXBANK", "CNX BANK", Today.AddDays(-10), 5)
        ServeNse("ind/CNX IT.csv", "Date,Open,High,Low,Close,Shares Traded" & vbCrLf & D(Today.AddDays(-1)) & ",500,510,490,505,7000" & vbCrLf)
        Dim Visible As frmUpdateSecurities = Forms.frmUpdateSecurities  ' its Timer3 takes the index requests
        Dim Listed As String() = Nothing
        ' Step2 runs on a worker thread while this thread pumps messages, so timers of forms on
        ' the test thread keep ticking.
        Dim Worker As New Threading.Thread(Sub()
                                     Step2()
                                     Listed = Global.META_DATA.My.MyProject.Forms.Meta_Data.lstIndicesNOTDownloaded.Items.Cast(Of String).ToArray()
                                 End Sub)
        Dim Shown As List(Of String) = AnswerMessageBoxes(Sub()
                                                              Worker.Start()
                                                              Do While Worker.IsAlive
                                                                  Application.DoEvents()
                                                              Loop
                                                          End Sub)
        Assert.Equal(Today.AddDays(-1), Quotes("INDICES", "CNXIT").Last.QDate)
        ' The unserved index keeps exactly its five original quotes.
        Assert.Equal(5, Quotes("INDICES", "CNXBANK").Count)
        ' Items are trimmed because the list may hold padded names.
        Assert.Equal({"CNX BANK"}, Listed.Select(Function(N) Trim(N)))
        Assert.Contains("CNX BANK", Assert.Single(Shown))
    End Sub

    <Fact>
    Public Sub StepFormButton6TakesTheIndicesThroughTheUpdateWindowsTimer()
        Prepare()
        Step1()
        AddSecurity(Root & "\NSE\INDICES", "CNXIT", "CNX IT", Today.AddDays(-10), 5)
        ServeNse("ind/CNX IT.csv", "Date,Open,High,Low,Close,Shares Traded" & vbCrLf & D(Today.AddDays(-1)) & ",500,510,490,505,7000" & vbCrLf)
        Forms.Meta_Data.Show()
        Assert.Equal({"Done"}, Click("Button6_Click"))
        ' Click set CalledFromFrmMain False; it is set back before the form closes.
        CalledFromFrmMain = True
        Forms.Meta_Data.Close()
        Assert.Equal(Today.AddDays(-1), Quotes("INDICES", "CNXIT").Last.QDate)
    End Sub

    ' NSE's index history file: Index Name, Index Date, Open, High, Low, Close, Points Change, Change(%),
    ' Volume, Turnover, P/E, P/B, Div Yield.
    <Fact>
    Public Sub IndexHistoryFileAddsEachRowOnItsDate()
        AddSecurity(Root & "\NSE\INDICES", "CNXIT", "CNX IT", Today.AddDays(-10), 5)
        Dim Csv As String = NewFolder() & "\ind_close_all.csv"
        ' This file writes dates as dd-MM-yyyy, not the dd-MMM-yyyy form of the other files.
        File.WriteAllText(Csv, "Index Name,Index Date,Open Index Value,High Index Value,Low Index Value,Closing Index Value,Points Change,Change(%),Volume,Turnover (Rs. Cr.),P/E,P/B,Div Yield" & vbCrLf &
                          "CNX IT," & Format(Today.AddDays(-1), "dd-MM-yyyy") & ",500,510,490,505,5,1.0,7000,12.5,20.5,3.25,1.5" & vbCrLf)
        UpdateMSFilesWithDownloadedNSEINDICESData(Csv, False)
        Assert.Equal(Today.AddDays(-1), Quotes("INDICES", "CNXIT").Last.QDate)
        Assert.Equal(505.0!, Quotes("INDICES", "CNXIT").Last.QClose)
    End Sub

    <Fact>
    Public Sub Step3DownloadsOneCMFilePerDayAndListsTheMissingDay()
        Prepare()
        Step1()
        Step3()
        ' Day files are named NSE plus the date without dashes, e.g. NSE09DEC2026 for 09-DEC-2026.
        Assert.True(File.Exists(TMPPath & "\NSE" & D(Today.AddDays(-2)).Replace("-", "")))
        Assert.False(File.Exists(TMPPath & "\NSE" & D(Today.AddDays(-1)).Replace("-", "")))
        Assert.True(File.Exists(TMPPath & "\NSE" & D(Today).Replace("-", "")))
        Assert.Equal({Today.AddDays(-1)}, Forms.Meta_Data.lstNotDownloadedDates.Items.Cast(Of Date))
    End Sub

    <Fact>
    Public Sub Step3TakesPlainCsvFilesWhenCSVORZIPSaysSo()
        Prepare("CSV")
        Step1()
        Step3()
        Assert.Contains("NEWCO,EQ", File.ReadAllText(TMPPath & "\NSE" & D(Today).Replace("-", "")))
        ' In CSV mode the day before yesterday, served only as a zip, is missing as well as
        ' yesterday.
        Assert.Equal(2, Forms.Meta_Data.lstNotDownloadedDates.Items.Count)
    End Sub

    <Fact>
    Public Sub Step4RenamesSymbolsAndMovesRenamedSecurities()
        Prepare()
        Step1()
        Step4()
        Assert.NotNull(Quotes("A-Z\STU", "SBI"))
        Assert.Null(Quotes("A-Z\STU", "SBIN"))
        Assert.Null(Quotes("A-Z\STU", "TCS"))
        ' All seven quotes move with the renamed security into YZ.
        Assert.Equal(7, Quotes("A-Z\YZ", "TCS").Count)
    End Sub

    <Fact>
    Public Sub Step5MovesSecuritiesToAndFromNifty()
        Prepare()
        Step1()
        Step5()
        Assert.Equal(7, Quotes("NIFTY", "ACC").Count)
        ' The security that joins NIFTY must leave its A-Z folder.
        Assert.Null(Quotes("A-Z\ABC", "ACC"))
    End Sub

    <Fact>
    Public Sub Step6AppliesEachDayCreatesNamesSortsAndAdvancesTheDate()
        Prepare()
        Step1()
        Step3()
        ' A security with no quotes at all, which Step6 is expected to remove.
        AddSecurity(Root & "\NSE\A-Z\DEF", "DEADCO", "DEAD CO", Today, 0)
        Step6()
        ' After the seven original quotes come only the two served days; yesterday has no file.
        Assert.Equal({Today.AddDays(-2), Today}, Quotes("A-Z\ABC", "ACC").Skip(7).Select(Function(Q) Q.QDate))
        Assert.Equal(205.0!, Quotes("NIFTY", "INFY").Last.QClose)
        ' NEWCO is created from the two day files, one quote each.
        Assert.Equal(2, Quotes("A-Z\MNO", "NEWCO").Count)
        ' Step6 also takes the name from the equity list.
        Assert.Equal("ACC LIMITED", New Portfolio(Root & "\NSE\A-Z\ABC", True).Security("ACC").GetName.Trim())
        Assert.Null(Quotes("A-Z\DEF", "DEADCO"))
        Assert.Equal("", FindSecuritySymbol("NOMAP"))
        Assert.Equal(Today, CDate(GetLastUpdationDateFromDATfile(Root)))
        Assert.Equal(D(Today), LSTUpdationDT.ToUpper)
    End Sub

    ' Run from the main form on the folder vMDFolderPath while MetaDataPath names another one (its A-Z
    ' empty), Step6 tidies every A-Z folder of the folder it updates: the empty DEADCO goes.
    <Fact>
    Public Sub Step6FromTheMainFormTidiesTheFolderItUpdates()
        Prepare()
        AddSecurity(Root & "\NSE\A-Z\DEF", "DEADCO", "DEAD CO", Today, 0)
        Dim Other As String = NewDataTree(Today.AddDays(-3))
        ' vMDFolderPath is set back to Root while MetaDataPath still names Other.
        vMDFolderPath = Root
        CalledFromFrmMain = True
        For Each Folder As String In Directory.GetDirectories(Other & "/NSE/A-Z")
            Directory.Delete(Folder, True)
        Next
        ' A day file with only the header gives Step6 a day to apply without any quotes.
        File.WriteAllText(TMPPath & "\NSE" & D(Today).Replace("-", ""), "SYMBOL,SERIES,OPEN,HIGH,LOW,CLOSE,LAST,PREVCLOSE,TOTTRDQTY,TOTTRDVAL,TIMESTAMP" & vbCrLf)
        Step6()
        Assert.Equal(-1, New Portfolio(Root & "\NSE\A-Z\DEF", True).FindSecurityBySymbol("DEADCO"))
    End Sub

    <Fact>
    Public Sub DownloadDataFromWebRunsEveryStepThroughFrmUpdateSecuritiesEachTime()
        Prepare()
        AddSecurity(Root & "\NSE\INDICES", "CNXIT", "CNX IT", Today.AddDays(-10), 5)
        ServeNse("ind/CNX IT.csv", "Date,Open,High,Low,Close,Shares Traded" & vbCrLf & D(Today.AddDays(-1)) & ",500,510,490,505,7000" & vbCrLf)
        Dim Shown As List(Of String) = AnswerMessageBoxes(Sub() Forms.frmUpdateSecurities.ShowDialog())
        Assert.Empty(Shown)
        Assert.Equal(Today, CDate(GetLastUpdationDateFromDATfile(Root)))
        Assert.Equal(Today.AddDays(-1), Quotes("INDICES", "CNXIT").Last.QDate)
        Assert.Equal(Today, Quotes("NIFTY", "ACC").Last.QDate)
        Assert.Equal(7, Quotes("A-Z\YZ", "TCS").Count)
        Assert.Equal(D(Today), Forms.frmMain.txtUpdatedUpto.Text.ToUpper)
        ' A second run on the same day must add no quote twice.
        AnswerMessageBoxes(Sub() Forms.frmUpdateSecurities.ShowDialog()) ' the same day again: no new CM day
        ' Range(-10, 5) gives days -10 to -6; yesterday must appear just once after them.
        Assert.Equal(Enumerable.Range(-10, 5).Concat({-1}).Select(Function(i) Today.AddDays(i)), Quotes("INDICES", "CNXIT").Select(Function(Q) Q.QDate))
        ' Setting the date three days back and switching to CSV makes the third run redo the days
        ' from plain files.
        UpdateLastUpdationDateFile(D(Today.AddDays(-3)))
        ServeUrls("CSV")
        AnswerMessageBoxes(Sub() Forms.frmUpdateSecurities.ShowDialog())
        Assert.Equal(Today, CDate(GetLastUpdationDateFromDATfile(Root)))
    End Sub

    ' Clicks a button of the step form as its user does (not called from frmMain); answers its message boxes.
    Private Shared Function Click(ByVal Handler As String) As List(Of String)
        ' The step form's buttons act as the user's clicks only with CalledFromFrmMain False.
        CalledFromFrmMain = False
        Return AnswerMessageBoxes(Sub() TestSupport.Click(Forms.Meta_Data, Handler))
    End Function

    <Fact>
    Public Sub StepFormButton3DeletesTheDownloadedListFiles()
        Prepare()
        Step1()
        Assert.Equal({"Done"}, Click("Button3_Click"))
        Assert.False(File.Exists(FileEquityList) Or File.Exists(FileNiftyList) Or File.Exists(FileChangeInName) Or File.Exists(FileChangeInSymbol))
    End Sub

    <Fact>
    Public Sub StepFormButton5CreatesNewEqSecuritiesListedAfter2009()
        Prepare()
        Step1()
        Assert.Equal({"Done"}, Click("Button5_Click"))
        Assert.Equal("NEWCO LIMITED", New Portfolio(Root & "\NSE\A-Z\MNO", True).Security("NEWCO").GetName.Trim())
        Assert.Equal("", FindSecuritySymbol("OLDCO"))
        ' NEWCO, just created, is listed as not updated.
        Assert.Equal({"NEWCO"}, Forms.Meta_Data.lstSymbolsNotUpdated.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub StepFormButton9DeletesTheSecuritiesListedAsMoved()
        Prepare()
        Forms.Meta_Data.lstToBeDeleted.Items.Clear()
        ' Each entry is the symbol padded to 14 characters followed by its folder.
        Forms.Meta_Data.lstToBeDeleted.Items.Add("SBIN".PadRight(14) & Root & "\NSE\A-Z\STU")
        ' The button shows no message box at all.
        Assert.Empty(Click("Button9_Click"))
        Assert.Null(Quotes("A-Z\STU", "SBIN"))
        Assert.NotNull(Quotes("A-Z\STU", "TCS"))
    End Sub

End Class
