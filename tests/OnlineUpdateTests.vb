' Job tests of the library's online update (Metafile.Update, Portfolio.Update through SUTC) against
' the quote stand-in, and of Data and cDownload as callers use them.
Public Class OnlineUpdateTests

    ''' <summary>
    ''' A random nine-character upper-case symbol. Tests never share served files or the per-symbol
    ''' named locks.
    ''' </summary>
    Private Shared Function NewSymbol() As String
        Return "Q" & Guid.NewGuid.ToString("N").Substring(0, 8).ToUpper
    End Function

    ' A MetaStock folder with a security per symbol, quoted 5-7 Jan 2026; the quote stand-in holds
    ' each symbol's days 5-12 Jan 2026 (open 200 + day index, close 205).
    Private Shared Function NewPortfolio(ByVal ParamArray Symbols As String()) As Portfolio
        Dim Folder As String = NewFolder()
        ' An empty folder is created and closed first; AddSecurity then adds each security to it.
        Dim Writer As New METALIBLib.MLWriter
        Writer.CreateDirectory(Folder)
        Writer.CloseDirectory()
        For Each Sym As String In Symbols
            ' Three stored days against eight served lines leave five days for an update to add.
            ' The served open rises by one per day, so the eighth line opens at 200 + 7 = 207.
            AddSecurity(Folder, Sym, Sym & " LTD", #1/5/2026#, 3)
            Serve("quotes", Sym & ".csv", String.Join(vbLf, Enumerable.Range(0, 8).Select(Function(i) Format(#1/5/2026#.AddDays(i), "yyyy-MM-dd") & "," & (200 + i) & ",210,190,205,5000")))
        Next
        Return New Portfolio(Folder, True)
    End Function

    ' Reads under the locks that Metafile.Save takes, so a worker's write is never read half done.
    Private Shared Function StoredQuotes(ByVal P As Portfolio, ByVal Sym As String) As Metafile
        ' Masters is taken before the symbol's data file lock and released after it. Using
        ' disposes both mutexes only after the Finally releases.
        Using Masters As New Threading.Mutex(False, "Masters"), DataFile As New Threading.Mutex(False, "Data File " & Sym)
            Masters.WaitOne()
            DataFile.WaitOne()
            Try
                ' A second Portfolio on the same path, so the quotes are not read through the
                ' object the update wrote with.
                Dim M As Metafile = New Portfolio(P.Path, True).Security(Sym)
                M.LoadQuotes()
                Return M
            Finally
                DataFile.ReleaseMutex()
                Masters.ReleaseMutex()
            End Try
        End Using
    End Function

    Private Shared Sub WaitFor(ByVal Condition As Func(Of Boolean))
        ' Polls every 10 ms for at most 30 seconds. The final assert then fails a timeout with the
        ' condition still false.
        Dim Until As Date = Now.AddSeconds(30)
        Do Until Condition() OrElse Now > Until
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(Condition())
    End Sub

    ' Culture: the program's culture for the fetch, when not the tests' day-first one.
    <Theory>
    <InlineData(DataProviders.Service.YahooEOD, False, 5)>
    <InlineData(DataProviders.Service.GoogleEOD, False, 5)>
    <InlineData(DataProviders.Service.BSEEOD, False, 5)>
    <InlineData(DataProviders.Service.BSEEOD, False, 5, "en-US")>
    <InlineData(DataProviders.Service.YahooEOD, True, 7)>
    Public Sub MetafileUpdateAddsTheMissingDaysFromEachEodService(ByVal Service As DataProviders.Service, ByVal Delayed20min As Boolean, ByVal Count As Integer, Optional ByVal Culture As String = Nothing)
        Dim Sym As String = NewSymbol()
        Dim P As Portfolio = NewPortfolio(Sym)
        Dim M As Metafile = P.Security(Sym)
        ' The culture is changed only around Update and restored in Finally, so later steps and
        ' tests keep the day-first culture.
        Dim Before As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        If Culture IsNot Nothing Then Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(Culture)
        Try
            ' The expected count comes from the data row: five for the missing days, or seven with
            ' Delayed20min set. Both cases store eight quotes.
            Assert.Equal(CLng(Count), M.Update(Service, False, Delayed20min))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Before
        End Try
        Assert.Equal(CLng(Count), M.LastUpdateQuoteCount)
        M.Save()
        Dim Stored As Metafile = StoredQuotes(P, Sym)
        ' Three stored plus five added gives eight. The last opens at 207, and the third stored
        ' day is still in place.
        Assert.Equal(8, CInt(Stored.CountQuotes))
        Assert.Equal(#1/12/2026#, Stored.GetQuote(7).QDate)
        Assert.Equal(207.0!, Stored.GetQuote(7).QOpen)
        Assert.Equal(#1/7/2026#, Stored.GetQuote(2).QDate)
    End Sub

    <Fact>
    Public Sub MetafileUpdateAddsTheMissingDaysAfterASingleQuote()
        Dim Sym As String = NewSymbol()
        ' With no symbols, NewPortfolio serves nothing, so this security's lines are served by
        ' hand below.
        Dim P As Portfolio = NewPortfolio()
        ' One stored quote on the third served day. The five later days are added, giving six
        ' stored; the two earlier served days are not added.
        Dim M As Metafile = AddSecurity(P.Path, Sym, Sym & " LTD", #1/7/2026#, 1)
        Serve("quotes", Sym & ".csv", String.Join(vbLf, Enumerable.Range(0, 8).Select(Function(i) Format(#1/5/2026#.AddDays(i), "yyyy-MM-dd") & "," & (200 + i) & ",210,190,205,5000")))
        Assert.Equal(5L, M.Update(DataProviders.Service.YahooEOD, False, False))
        M.Save()
        Assert.Equal(6, CInt(StoredQuotes(P, Sym).CountQuotes))
    End Sub

    <Fact>
    Public Sub MetafileUpdateAddsTheNewBarsFromYahooIntraday()
        Dim Sym As String = NewSymbol()
        ' Bars(n) builds n one-minute bars from minute 15 on: open 10 + index, close 11.
        Dim Bars As Func(Of Integer, String) = Function(n) String.Join(vbLf, Enumerable.Range(0, n).Select(Function(i) "2026-01-12 09:" & (15 + i) & "," & (10 + i) & ",12,9,11,100"))
        Dim M As Metafile = New Portfolio(NewFolder(), False).NewSecurity(Sym, "INTRADAY", #1/12/2026#)
        ' An intraday security: time, open, high and low stored (7 fields of 4 bytes).
        M.TimeFrame = "I"
        M.IDATime = 1
        M.StoredFields = New Fields(&HB8)
        M.Save() ' no quotes yet
        Assert.Equal(0L, M.Update(DataProviders.Service.YahooIntraday, False, False)) ' the service has no bars yet
        Serve("quotes", Sym & ".intraday.csv", Bars(3))
        Assert.Equal(3L, M.Update(DataProviders.Service.YahooIntraday, False, False))
        Assert.Equal(3L, M.LastUpdateQuoteCount)
        M.Save()
        Serve("quotes", Sym & ".intraday.csv", Bars(5))
        ' With five bars served and three stored, only the two new bars are added.
        Assert.Equal(2L, M.Update(DataProviders.Service.YahooIntraday, False, False))
        Assert.Equal(2L, M.LastUpdateQuoteCount)
        M.Save()
        ' Unloading then loading reads the quotes back as the saves left them.
        M.UnloadQuotes()
        M.LoadQuotes()
        Assert.Equal(5, CInt(M.CountQuotes))
        Assert.Equal(#1/12/2026#, M.GetQuote(4).QDate)
        ' The time comes back as hours, minutes and seconds packed into one number: minute 15 + 4
        ' = 19 gives 91900. The open is 10 + 4 = 14.
        Assert.Equal(91900.0!, M.GetQuote(4).QTime)
        Assert.Equal(14.0!, M.GetQuote(4).QOpen)
        Assert.Equal(11.0!, M.GetQuote(4).QClose)
    End Sub

    ' Each call lets its connection go, so more calls than the two connections allowed per host
    ' do not wait for one.
    <Fact>
    Public Sub TodayQuoteCalledAgainAndAgainDoesNotStall()
        Dim Sym As String = NewSymbol()
        Serve("quotes", Sym & ".csv", "2026-01-12,200,210,190,205,5000")
        ' Run on a task, so a stalled call fails the test after 20 seconds instead of hanging it.
        Dim Calls As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub()
                                                                         For k As Integer = 1 To 3
                                                                             Assert.Equal(205.0!, New GoogleEODQuote().TodayQuote(Sym).QClose)
                                                                         Next
                                                                     End Sub)
        Assert.True(Calls.Wait(20000))
    End Sub

    ' The snapshot's date comes month first ("1/13/2026"), whatever the program's culture.
    <Theory>
    <InlineData(DataProviders.Service.YahooEOD)>
    <InlineData(DataProviders.Service.GoogleEOD)>
    Public Sub TodayQuoteReadsTheSnapshotDateUnderAMonthFirstCulture(ByVal Service As DataProviders.Service)
        Dim Sym As String = NewSymbol()
        ' Two served days; the snapshot is the later one, with close 206.
        Serve("quotes", Sym & ".csv", "2026-01-12,200,210,190,205,5000" & vbLf & "2026-01-13,201,211,191,206,6000")
        Dim Before As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            Dim Q As Quote = If(Service = DataProviders.Service.YahooEOD, New YahooEODQuote().TodayQuote(Sym), New GoogleEODQuote().TodayQuote(Sym))
            Assert.Equal(#1/13/2026#, Q.QDate)
            Assert.Equal(206.0!, Q.QClose)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Before
        End Try
    End Sub

    <Fact>
    Public Sub PortfolioUpdateWithoutThreadingUpdatesAndSavesEverySecurity()
        Dim A As String = NewSymbol(), B As String = NewSymbol()
        Dim P As Portfolio = NewPortfolio(A, B)
        P.DataProvider(Nothing) = DataProviders.Service.GoogleEOD
        ' Two securities each missing five days give 10. The stored counts are read as soon as the
        ' call returns.
        Assert.Equal(10L, P.Update(False))
        Assert.Equal(8, CInt(StoredQuotes(P, A).CountQuotes))
        Assert.Equal(8, CInt(StoredQuotes(P, B).CountQuotes))
    End Sub

    ' Holding a security's "Data File" lock keeps its worker in Save, so the progress can be read.
    <Fact>
    Public Sub PortfolioUpdateOnThreadsReportsItsProgress()
        Dim A As String = NewSymbol(), B As String = NewSymbol()
        Dim P As Portfolio = NewPortfolio(A, B)
        ' With one worker, A is updated and saved before B's worker blocks on the held lock.
        P.ThreadCount = 1
        Using Hold As New Threading.Mutex(False, "Data File " & B)
            Hold.WaitOne()
            ' A threaded Update returns 0 at once; the count comes later through QuotesUpdated.
            Assert.Equal(0L, P.Update())
            WaitFor(Function() P.UpdatingSecurities.Contains(B))
            ' A done and B held gives half the securities and A's five quotes.
            Assert.Equal(0.5D, P.UpdatePercentage)
            Assert.Equal(5L, P.QuotesUpdated)
            Hold.ReleaseMutex()
        End Using
        ' Releasing the lock lets B finish: 1 for the percentage, ten quotes, and the single slot
        ' back to Nothing.
        WaitFor(Function() P.UpdatePercentage = 1)
        Assert.Equal(10L, P.QuotesUpdated)
        Assert.Equal({Nothing}, P.UpdatingSecurities)
        Assert.Equal(8, CInt(StoredQuotes(P, A).CountQuotes))
        Assert.Equal(8, CInt(StoredQuotes(P, B).CountQuotes))
    End Sub

    ' Securities already up to date end at once, so slots 0-6 are handed on again and again while B, in
    ' slot 7, fetches its days; it mostly ends while the other slots get their next workers, after the
    ' poll looked at slot 7, and must be counted when slot 7 is handed on (uncounted, 5 runs in 6 lost it).
    <Fact>
    Public Sub PortfolioUpdateOnThreadsCountsAWorkerThatEndsWhileOtherSlotsAreHandedOn()
        ' The last weekday on or before today: Sunday steps back 2 and Saturday 1, both to Friday.
        ' The quote added below then leaves the other securities nothing to fetch.
        Dim Upto As Date = Now.Date.AddDays(If(Now.DayOfWeek = DayOfWeek.Sunday, -2, If(Now.DayOfWeek = DayOfWeek.Saturday, -1, 0)))
        ' Repeated because the ordering under test does not occur on every run.
        For Run As Integer = 1 To 5
            Dim B As String = NewSymbol(), Others As String() = Enumerable.Range(1, 100).Select(Function(i) NewSymbol()).ToArray()
            ' Seven others, then B, then the rest, so B is the eighth security the eight threads
            ' take.
            Dim P As Portfolio = NewPortfolio(Others.Take(7).Concat({B}).Concat(Others.Skip(7)).ToArray())
            For Each Sym As String In Others
                P.Security(Sym).AddQuote(Format(Upto, "dd-MMM-yyyy"), 1, 1, 1, 1, 0, 1)
                P.Security(Sym).Save()
            Next
            P.ThreadCount = 8
            P.Update()
            WaitFor(Function() P.UpdatePercentage = 1 AndAlso P.UpdatingSecurities(0) Is Nothing) ' ended
            ' Only B misses days, five of them, so any other total means a worker was lost or
            ' counted twice.
            Assert.Equal(5L, P.QuotesUpdated)
        Next
    End Sub

    <Fact>
    Public Sub StopUpdateStopsARunningUpdate()
        Dim A As String = NewSymbol(), B As String = NewSymbol(), C As String = NewSymbol()
        Dim P As Portfolio = NewPortfolio(A, B, C)
        P.ThreadCount = 1
        Using Hold As New Threading.Mutex(False, "Data File " & B)
            Hold.WaitOne()
            P.Update()
            WaitFor(Function() P.UpdatingSecurities.Contains(B))
            Threading.Thread.Sleep(300) ' B's worker started (aborted before its start, the update would wait for it forever)
            Assert.Throws(Of InvalidOperationException)(Function() P.Update()) ' refused; StopUpdate still stops the running one
            P.StopUpdate()
            Hold.ReleaseMutex()
        End Using
        ' Once the lock is released, B's blocked worker still saves all eight quotes, and the
        ' update ends at 1.
        WaitFor(Function() StoredQuotes(P, B).CountQuotes = 8)
        Assert.Equal(1D, P.UpdatePercentage)
        Threading.Thread.Sleep(2000) ' time enough for C's update, had the update gone on
        ' C keeps its three quotes, so the stop kept the update from reaching C.
        Assert.Equal(3, CInt(StoredQuotes(P, C).CountQuotes))
        ' With no update running, StopUpdate throws.
        Assert.Throws(Of Exception)(Sub() P.StopUpdate())
    End Sub

    <Fact>
    Public Sub DataPostsTheIndexFormToNse()
        Dim Ndx As String = "H6 INDEX " & NewSymbol()
        Serve("quotes", Ndx & ".csv", "2026-01-05,100,110,90,105,1000" & vbLf & "2026-01-06,101,111,91,106,2000")
        ' Created late-bound through CreateObject, so its members are reached through Object.
        Dim D As Object = CreateObject("Data_NET.Data")
        D.Path = "/marketinfo/indices/histdata/historicalindices.jsp"
        D.Index = Ndx
        D.FromDate = "01-01-2026"
        D.ToDate = "31-01-2026"
        ' One argument value makes Execute return False, while the other runs the fetch and sets
        ' ReturnValue.
        Assert.False(D.Execute("1"))
        Assert.True(D.Execute("147852"))
        Assert.Equal("Pass", D.ReturnValue)
        ' The table is written under the served data tree, named by the index followed by both
        ' dates. Its rows carry a dd-MMM-yyyy date.
        Dim Made As String = File.ReadAllText(Path.Combine(StubData, "www.nseindia.com", "content", "indices", "histdata", Ndx & "01-01-2026-31-01-2026.csv"))
        Assert.Contains("06-Jan-2026,101,111,91,106,2000", Made)
        ' An unknown index gives Failed, and the good index then passes again on the same object.
        D.Index = "H6 NO SUCH INDEX"
        Assert.False(D.Execute("147852"))
        Assert.Equal("Failed", D.ReturnValue)
        D.Index = Ndx
        Assert.True(D.Execute("147852"))
        Assert.Equal("Pass", D.ReturnValue)
    End Sub

    <Fact>
    Public Sub CDownloadDownloadsIntoANewFolderWithProgressAndTheServersDate()
        Dim Name As String = NewSymbol() & ".exe"
        ' New Byte(10000) has 10001 zero bytes. That is more than two 4096-byte buffers, so
        ' progress is raised more than once.
        Serve("www.updates-server.example", "download/" & Name, New Byte(10000) {})
        ' The served file's write time is what the downloaded file must carry.
        Dim Served As Date = File.GetLastWriteTime(Path.Combine(StubData, "www.updates-server.example", "download", Name))
        Dim Target As String = Path.Combine(NewFolder(), "new", "local-" & Name) ' saved under the remote name, then renamed
        Dim D As New cDownload With {.BufferSize = 4096}
        Dim Received As New List(Of Long)
        AddHandler D.DownloadProgress, Sub(Min, Max, Value, Left, Speed, Seconds) Received.Add(Value)
        Dim ErrNum As Integer, ErrSrc As String = "", ErrDesc As String = ""
        Assert.True(D.DownloadFile(Target, "http://www.updates-server.example/download/" & Name, False, 10000, ErrNum))
        Assert.True(Received.Count > 1)
        Assert.Equal(10001L, Received.Last())
        Assert.Equal(10001L, New FileInfo(Target).Length)
        ' Compared in sortable form, to the second.
        Assert.Equal(Served.ToString("s"), File.GetLastWriteTime(Target).ToString("s"))
        ' With False as the third argument, downloading again onto the existing target fails with
        ' ErrNum 58. With True, the same download succeeds.
        Assert.False(D.DownloadFile(Target, "http://www.updates-server.example/download/" & Name, False, 10000, ErrNum))
        Assert.Equal(58, ErrNum)
        Assert.True(D.DownloadFile(Target, "http://www.updates-server.example/download/" & Name, True, 10000, ErrNum))
        ' A missing file returns False, with a non-zero ErrNum and 404 in ErrDesc.
        Assert.False(D.DownloadFile(Target, "http://www.updates-server.example/download/missing-" & Name, True, 10000, ErrNum, ErrSrc, ErrDesc))
        Assert.NotEqual(0, ErrNum)
        Assert.Contains("404", ErrDesc)
        ' A generated reply (a quote table) comes without Last-Modified; it is downloaded all the same.
        Dim Sym As String = NewSymbol()
        Serve("quotes", Sym & ".csv", "2026-01-12,200,210,190,205,5000")
        Dim Table As String = Path.Combine(NewFolder(), "table.csv")
        ' ErrDesc is the assert's message, so a failure shows the reason.
        Assert.True(D.DownloadFile(Table, "http://ichart.finance.yahoo.com/table.csv?s=" & Sym & "&a=0&b=5&c=2026&d=0&e=12&f=2026&g=d", True, 10000, ErrNum, ErrSrc, ErrDesc), ErrDesc)
        Assert.Contains("2026-01-12,200,210,190,205,5000", File.ReadAllText(Table))
    End Sub

End Class
