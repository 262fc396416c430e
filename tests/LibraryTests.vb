' Job tests of the MetaStock library (Portfolio, Metafile, Converter, SymbolList), each on a small
' folder that the test makes through the project's own classes.
Public Class LibraryTests

    Private Shared Function NewFolder() As String
        ' The trailing backslash lets callers append file names such as MASTER directly.
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "mdtest-" & Guid.NewGuid.ToString("N")) & "\"
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>
    ''' Writes a security with Days daily quotes from 5 Jan, where day i has open 100+i, high 110+i,
    ''' low 90+i, close 95+i, no open interest and volume 1000*(i+1), then returns a Portfolio
    ''' opened anew on the folder.
    ''' </summary>
    Private Shared Function MakeSecurity(ByVal Folder As String, ByVal Symbol As String, ByVal Name As String, ByVal Days As Integer) As Portfolio
        Dim P As New Portfolio(Folder, False)
        Dim M As Metafile = P.NewSecurity(Symbol, Name, #1/1/2026#)
        M.LoadQuotes()
        For i As Integer = 0 To Days - 1
            M.AddQuote(Format(#1/5/2026#.AddDays(i), "dd-MMM-yyyy"), 100 + i, 110 + i, 90 + i, 95 + i, 0, 1000 * (i + 1))
        Next
        M.Save()
        Return New Portfolio(Folder, True)
    End Function

    ' ABB is marked autorun in MASTER ("*" in the record's flag byte, 51).
    <Fact>
    Public Sub PortfolioCreatesListsFindsDeletesAndSavesElsewhere()
        Dim Folder As String = NewFolder()
        ' False starts an empty portfolio; the reopenings below pass True to read what was saved.
        Dim P As New Portfolio(Folder, False)
        P.NewSecurity("TCSL", "TCS LOGISTICS", #1/1/2026#)
        P.NewSecurity("ABB", "ABB LTD", #1/1/2026#)
        P.NewSecurity("TCS", "TATA CONSULTANCY", #1/1/2026#)
        P.NewSecurity("INFY", "INFOSYS", #1/1/2026#)
        Using Master As New FileStream(Folder & "MASTER", FileMode.Open)
            ' MASTER records are 53 bytes and record 0 is the header, so 2*53 = 106 starts the
            ' record of ABB, the second security added, and 106+51 = 157 is its flag byte.
            Master.Position = 2 * 53 + 51
            Master.WriteByte(Asc("*"))
        End Using
        Dim Reopened As New Portfolio(Folder, True)
        Assert.Equal(4, Reopened.SecurityCount)
        Assert.Equal("ABB LTD", Reopened.Security(Reopened.FindSecurityBySymbol("ABB")).GetName.Trim())
        Assert.Equal("INFY", Reopened.Security(Reopened.FindSecurityByName("INFOSYS")).GetSymbol.Trim())
        Assert.Equal(-1, Reopened.FindSecurityBySymbol("WIPRO"))
        Assert.True(Reopened.Security("ABB").AutoRun)
        Assert.False(Reopened.Security("INFY").AutoRun)
        ' TCS is deleted while TCSL, whose symbol starts the same, stays, as the copy's checks
        ' show.
        Reopened.Delete("TCS")
        Dim Other As String = NewFolder()
        ' Saved into another folder, so the copy read from there has the 3 remaining securities.
        Reopened.Save(Other, True)
        Dim Copy As New Portfolio(Other, True)
        Assert.Equal(3, Copy.SecurityCount)
        Assert.Null(Copy.Security("TCS"))
        Assert.NotNull(Copy.Security("TCSL"))
        Assert.True(Copy.Security("ABB").AutoRun) ' kept when the MASTER records are written anew
    End Sub

    ' MASTER and EMASTER hold 255 securities (names of 17 characters whole in EMASTER); the rest go into XMASTER.
    <Fact>
    Public Sub PortfolioKeepsSecuritiesPast255InXMaster()
        Dim Folder As String = NewFolder()
        Dim P As New Portfolio(Folder, False)
        ' Security i gets one 5 Jan quote with close i, which is read back below as CSng(i).
        For i As Integer = 1 To 257
            Dim M As Metafile = P.NewSecurity("X" & i, "XTEST COMPANY " & i, #1/1/2026#)
            M.AddQuote("05-Jan-2026", i, i + 1, i - 1, i, 0, 100 * i)
            M.Save()
        Next
        Dim Reopened As New Portfolio(Folder, True)
        Assert.Equal(257, Reopened.SecurityCount)
        ' 1 and 255 are the first and last securities in MASTER, and 256 and 257 are the two in
        ' XMASTER.
        For Each i As Integer In {1, 255, 256, 257}
            Dim M As Metafile = Reopened.Security("X" & i)
            Assert.Equal("XTEST COMPANY " & i, M.GetName)
            M.LoadQuotes()
            Assert.Equal(1, CInt(M.CountQuotes))
            Assert.Equal(CSng(i), M.GetQuote(#1/5/2026#).QClose)
        Next
        Reopened.Security("X257").Save() ' its XMASTER entry is looked up before X256's deletion moves it
        Reopened.Delete("X256")
        Reopened.Security("X257").AddQuote("06-Jan-2026", 258, 259, 256, 258, 0, 100)
        Reopened.Security("X257").Save()
        ' After X256's deletion, these two more make 257-1+2 = 258 securities.
        Reopened.NewSecurity("Y1", "Y ONE", #1/1/2026#)
        Reopened.NewSecurity("Y2", "Y TWO", #1/1/2026#)
        Dim Final As New Portfolio(Folder, True)
        ' No two of the 258 securities share a quote file name.
        Assert.Equal(258, Enumerable.Range(0, 258).Select(Function(i) Final.Security(i).FileName).Distinct().Count())
        Final.Security("X257").LoadQuotes()
        ' X257 keeps its 5 Jan quote after X256's deletion, and its last date becomes the added 6
        ' Jan.
        Assert.Equal(257.0!, Final.Security("X257").GetQuote(#1/5/2026#).QClose)
        Assert.Equal(#1/6/2026#, Final.Security("X257").LDate)
        ' XMASTER keeps 14 characters of a symbol: one of 15 is not found again, and its save fails.
        Assert.ThrowsAny(Of Exception)(Function() Final.NewSecurity("XLONGSYMBOL1234", "LONG SYMBOL", #1/1/2026#))
        ' Bytes 20 to 149 of XMASTER are compared with 130 zero bytes, so they must all still be
        ' zero after the adds, the deletion and the failed save.
        Assert.Equal(New Byte(149) {}.Skip(20), File.ReadAllBytes(Folder & "XMASTER").Take(150).Skip(20))
    End Sub

    <Fact>
    Public Sub MetafileSortsWithoutDuplicatesSavesAndFindsByDate()
        Dim Folder As String = NewFolder()
        Dim P As New Portfolio(Folder, False)
        Dim M As Metafile = P.NewSecurity("SBIN", "STATE BANK", #1/1/2026#)
        ' The quotes are loaded before the first AddQuote, though the new security has none yet.
        M.LoadQuotes()
        M.AddQuote("07-Jan-2026", 30, 31, 29, 30, 0, 300)
        Assert.True(M.QuotesAreLoaded) ' the first quote of a security without quotes
        Assert.Equal(1, CInt(M.CountQuotes))
        M.AddQuote("05-Jan-2026", 10, 11, 9, 10, 0, 100)
        M.AddQuote("06-Jan-2026", 20, 21, 19, 20, 0, 200)
        ' The same 6 Jan quote is added twice; Sort(True) orders the quotes by date and leaves 3,
        ' so the duplicate is dropped.
        M.AddQuote("06-Jan-2026", 20, 21, 19, 20, 0, 200)
        M.Sort(True)
        M.Save()
        Dim Reloaded As Metafile = New Portfolio(Folder, True).Security("SBIN")
        Reloaded.LoadQuotes()
        Assert.Equal(3, CInt(Reloaded.CountQuotes))
        Assert.Equal(#1/5/2026#, Reloaded.GetQuote(0).QDate)
        Assert.Equal(#1/7/2026#, Reloaded.GetQuote(2).QDate)
        ' GetQuote by date finds the 6 Jan quote in the reloaded file.
        Assert.Equal(20.0!, Reloaded.GetQuote(#1/6/2026#).QClose)
        Assert.Equal(200.0!, Reloaded.GetQuote(#1/6/2026#).QVolume)
    End Sub

    <Fact>
    Public Sub ConverterRoundTripsDelimitedAndXml()
        Dim Source As Portfolio = MakeSecurity(NewFolder(), "ITC", "ITC LTD", 4)
        Dim Original As Metafile = Source.Security("ITC")
        Dim C As New Converter
        Dim Csv As String = NewFolder() & "ITC.csv"
        Dim Xml As String = NewFolder() & "ITC.xml"
        File.WriteAllLines(Csv, Enumerable.Repeat("01/01/2020,1,1,1,1,1,0", 20)) ' an export replaces an older, longer file
        C.MetaToDelimited(Original, Csv, ","c)
        ' 5 lines means one more than the 4 quotes, with none of the 20 old lines left.
        Assert.Equal(5, File.ReadAllLines(Csv).Length)
        File.WriteAllText(Csv, File.ReadAllText(Csv).TrimEnd()) ' the last row without a line end
        C.MetaToXML(Original, Xml)

        ' The converter adds to a folder that already holds the MetaStock files.
        Dim FromCsv As Portfolio = MakeSecurity(NewFolder(), "ACC", "ACC LTD", 1)
        ' ITC is added next to ACC, read from the csv that the export just wrote.
        C.DelimitedToMeta("ITC", "ITC LTD", Csv, FromCsv, ","c)
        Dim FromXml As Portfolio = MakeSecurity(NewFolder(), "ACC", "ACC LTD", 1)
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US") ' month first
        Try
            C.XMLToMeta(Xml, FromXml)
        Finally
            ' The earlier culture is put back even if the import throws, so later tests are not
            ' affected.
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try

        Original.LoadQuotes()
        ' Each target folder is read anew by its Path, so the converted ITC comes from disk.
        For Each Converted As Metafile In {New Portfolio(FromCsv.Path, True).Security("ITC"), New Portfolio(FromXml.Path, True).Security("ITC")}
            Converted.LoadQuotes()
            Assert.Equal(CInt(Original.CountQuotes), CInt(Converted.CountQuotes))
            For i As Integer = 0 To CInt(Original.CountQuotes) - 1
                Assert.Equal(Original.GetQuote(i).QDate, Converted.GetQuote(i).QDate)
                Assert.Equal(Original.GetQuote(i).QOpen, Converted.GetQuote(i).QOpen)
                Assert.Equal(Original.GetQuote(i).QClose, Converted.GetQuote(i).QClose)
                Assert.Equal(Original.GetQuote(i).QVolume, Converted.GetQuote(i).QVolume)
            Next
        Next
    End Sub

    ' A bare file name is one in the current folder; a failed export or import is reported.
    <Fact>
    Public Sub ConverterExportsToABareFileNameAndReportsFailures()
        Dim Source As Portfolio = MakeSecurity(NewFolder(), "ITC", "ITC LTD", 2)
        Dim C As New Converter
        Dim Here As String = Environment.CurrentDirectory
        ' A fresh current folder, restored in Finally, so the bare names are written there.
        Environment.CurrentDirectory = NewFolder()
        Try
            C.MetaToDelimited(Source.Security("ITC"), "ITC.csv", ","c)
            C.MetaToXML(Source.Security("ITC"), "ITC.xml")
            ' 2 quotes give 3 lines, one more than the number of quotes.
            Assert.Equal(3, File.ReadAllLines("ITC.csv").Length)
            Assert.True(File.Exists("ITC.xml"))
        Finally
            Environment.CurrentDirectory = Here
        End Try
        ' An existing folder with this path makes writing a file there fail.
        Dim Taken As String = NewFolder().TrimEnd("\"c) ' a folder of the file's name
        Assert.ThrowsAny(Of Exception)(Sub() C.MetaToDelimited(Source.Security("ITC"), Taken, ","c))
        Assert.ThrowsAny(Of Exception)(Sub() C.MetaToXML(Source.Security("ITC"), Taken))
        Dim Csv As String = NewFolder() & "BAD.csv"
        ' A header and then a row whose date cannot be read, so the import throws.
        File.WriteAllText(Csv, "DATE,OPEN,HIGH,LOW,CLOSE,VOLUME,OPEN INTEREST" & vbLf & "not a date,1,1,1,1,1,0" & vbLf)
        Assert.ThrowsAny(Of Exception)(Sub() C.DelimitedToMeta("BAD", "BAD LTD", Csv, Source, ","c))
    End Sub

    <Fact>
    Public Sub SymbolListReadsTheSymbolDatabase()
        Dim Folder As String = NewFolder()
        ' Version 9 layout: 128-byte records, name at 12 (17), symbol at 58 (9), exchange at 73 (7);
        ' the last record of the file is not read.
        Dim Data(128 * 3 - 1) As Byte
        ' Writes Text padded with spaces to Length at Offset; the third record stays all zero.
        Dim Put As Action(Of Integer, Integer, String) = Sub(Offset, Length, Text) System.Text.Encoding.ASCII.GetBytes(Text.PadRight(Length)).CopyTo(Data, Offset)
        Put(12, 17, "RELIANCE IND") : Put(58, 9, "RELIANCE") : Put(73, 7, "NSE")
        Put(128 + 12, 17, "ABB LTD") : Put(128 + 58, 9, "ABB") : Put(128 + 73, 7, "BSE")
        File.WriteAllBytes(Folder & "SymbolDatabase90.dta", Data)
        ' SymbolList reads SymbolDatabase90.dta in this folder, and its 3 records give 2 entries.
        Dim List As New SymbolList(Folder)
        Assert.Equal(2, List.GetSymbolList.Length)
        Assert.Equal("RELIANCE", List.GetSymbolList(0).symbol.Trim())
        Assert.Equal("ABB LTD", List.GetSymbolList(1).issueName.Trim())
        ' The exchanges come in record order, one per security.
        Assert.Equal({"NSE", "BSE"}, List.SExchangeList.Select(Function(x) x.Trim()).ToArray())
    End Sub

End Class
