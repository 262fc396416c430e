' Stand-in for the COM library METALIBLib (MetaStock folder reader/writer: MLRegistration, MLReader,
' MLWriter, MLSecurityFinder). The file work is handed on to the project's own Portfolio, Metafile and
' Functions (MASTER/EMASTER/XMASTER and Fn.DAT/Fn.MWD); only single master fields are written here,
' with the project's descriptors and encoders, where the project has no routine for them.
' Paths use "\" like the callers, so run under Mono with MONO_IOMAP=all.
Imports META_DATA

Namespace Global.METALIBLib

    Public Enum PERIODICITY
        ePERDAILY = 68 ' "D", the only periodicity Metafile creates
    End Enum

    ''' <summary>Records the registration; there is no licensing.</summary>
    Public Class MLRegistration
        Public RegisteredName As String = "", RegistrationKey As String = ""
        Public Sub SetRegistrationInfo(ByVal name As String, ByVal key As String)
            RegisteredName = name
            RegistrationKey = key
        End Sub
    End Class
    Public Class MLRegistrationClass : Inherits MLRegistration : End Class

    ''' <summary>
    ''' One open MetaStock folder (a Portfolio, loaded afresh by OpenDirectory) and at most one open
    ''' security, whose quotes are held in Quotes with Pos the index of the next one ReadDay returns.
    ''' </summary>
    Public Class MLReader
        ''' <summary>What ReadDay answers in iSeDate for a security with no quotes (Module1 tests it).</summary>
        Public Const EmptySecurityDate As Integer = 19550319

        Protected Pf As Portfolio          ' Nothing when the folder does not exist
        Protected Sec As Metafile          ' open security, or Nothing
        Protected Quotes As List(Of Quote)
        Protected Pos As Integer
        Private MaNext As Integer

        Public sMaSecSymbol As String = "", sMaSecName As String = "", sMaSecFileName As String = ""
        Public iMaRecords As Integer, iMaFirstDate As Integer
        Public iSeDate As Integer
        Public dSeOpen, dSeHigh, dSeLow, dSeClose, dSeVolume, dSeOpenInterest As Double

        Public Sub OpenDirectory(ByVal path As String)
            CloseDirectory()
            If IO.Directory.Exists(path) Then Pf = New Portfolio(path, IsMetastockDirectory(path))
            MaNext = 0
        End Sub

        Public Sub CloseDirectory()
            CloseSecurity()
            Pf = Nothing
        End Sub

        Public Function IsMetastockDirectory(ByVal path As String) As Boolean
            Return IO.File.Exists(InDir(path, "MASTER")) AndAlso IO.File.Exists(InDir(path, "EMASTER"))
        End Function

        ''' <summary>Creates the folder with header-only MASTER and EMASTER (as Portfolio.NewSecurity does) and opens it.</summary>
        Public Sub CreateDirectory(ByVal path As String)
            IO.Directory.CreateDirectory(path)
            If Not IsMetastockDirectory(path) Then
                WriteTo(New Byte(52) {}, path, "MASTER", 1, False)
                WriteTo(New Byte(191) {}, path, "EMASTER", 1, False)
            End If
            OpenDirectory(path)
        End Sub

        ''' <summary>True when the folder is locked by MetaStock (Functions.IsLocked).</summary>
        Public Function bIsUsed(ByVal path As String) As Boolean
            Return IsMetastockDirectory(path) AndAlso IsLocked(path)
        End Function

        Public Function bSymbolExists(ByVal symbol As String) As Boolean
            Return FindIndex(symbol, False) >= 0
        End Function

        Public ReadOnly Property iMaRecordsLeft() As Integer
            Get
                If Pf Is Nothing Then Return 0
                Return Pf.Stocks.Count - MaNext
            End Get
        End Property

        Public Sub ReadMaster()
            SetMaster(Pf.Stocks(MaNext))
            MaNext += 1
        End Sub

        Public Sub OpenSecurityBySymbol(ByVal symbol As String)
            OpenSecurity(FindIndex(symbol, False), symbol)
        End Sub

        Public Sub OpenSecurityByName(ByVal name As String)
            OpenSecurity(FindIndex(name, True), name)
        End Sub

        ''' <summary>Takes the data file's full path; opens its folder first.</summary>
        Public Sub OpenSecurityByFilename(ByVal fileName As String)
            OpenDirectory(IO.Path.GetDirectoryName(fileName))
            Dim i As Integer = -1
            If Pf IsNot Nothing Then
                For k As Integer = 0 To Pf.Stocks.Count - 1
                    If Same(Pf.Security(k).FileName, IO.Path.GetFileName(fileName)) Then i = k
                Next
            End If
            OpenSecurity(i, fileName)
        End Sub

        Public Overridable Sub CloseSecurity()
            Sec = Nothing
            Quotes = Nothing
        End Sub

        Public ReadOnly Property iSeRecordsLeft() As Integer
            Get
                Return Quotes.Count - Pos
            End Get
        End Property

        Public Sub SeekToBegin()
            Pos = 0
        End Sub

        Public Sub SeekToEnd()
            Pos = Quotes.Count
        End Sub

        ''' <summary>Moves n records from the current position (SeekToEnd: Seek(-1) is the last record).</summary>
        Public Sub Seek(ByVal n As Integer)
            Pos = Math.Max(0, Math.Min(Quotes.Count, Pos + n))
        End Sub

        ''' <summary>
        ''' Reads the record at the position and moves past it. On a security with no quotes it
        ''' answers iSeDate = EmptySecurityDate and zero prices; past the last record it changes nothing.
        ''' </summary>
        Public Sub ReadDay()
            If Pos < Quotes.Count Then
                Dim q As Quote = Quotes(Pos)
                iSeDate = DateToInt(q.QDate)
                dSeOpen = q.QOpen : dSeHigh = q.QHigh : dSeLow = q.QLow : dSeClose = q.QClose
                dSeVolume = q.QVolume : dSeOpenInterest = q.QInterest
                Pos += 1
            ElseIf Quotes.Count = 0 Then
                iSeDate = EmptySecurityDate
                dSeOpen = 0 : dSeHigh = 0 : dSeLow = 0 : dSeClose = 0 : dSeVolume = 0 : dSeOpenInterest = 0
            End If
        End Sub

        ' ---- helpers shared with MLWriter ----

        ''' <summary>Index in Pf.Stocks of the security with this symbol (or name): trimmed, case-insensitive, as Portfolio.Exists.</summary>
        Protected Function FindIndex(ByVal text As String, ByVal byName As Boolean) As Integer
            If Pf Is Nothing Then Return -1
            For i As Integer = 0 To Pf.Stocks.Count - 1
                If Same(If(byName, Pf.Security(i).Name, Pf.Security(i).Symbol), text) Then Return i
            Next
            Return -1
        End Function

        Private Sub OpenSecurity(ByVal index As Integer, ByVal what As String)
            CloseSecurity()
            If index < 0 Then Throw New ArgumentException("Security not found: " & what)
            Sec = Pf.Security(index)
            Sec.UnloadQuotes()
            Sec.LoadQuotes()
            Quotes = New List(Of Quote)
            If Sec.QuotesAreLoaded Then Quotes.AddRange(Sec.QuoteData.Where(Function(q) q IsNot Nothing))
            Pos = 0
            SetMaster(Sec)
        End Sub

        Private Sub SetMaster(ByVal m As Metafile)
            sMaSecSymbol = m.Symbol
            sMaSecName = m.Name
            sMaSecFileName = Pf.Path & m.FileName
            iMaFirstDate = DateToInt(m.FDate)
            iMaRecords = If(m Is Sec, Quotes.Count, CInt(m.CountQuotes))
        End Sub

        Friend Shared Function Same(ByVal a As String, ByVal b As String) As Boolean
            Return String.Equals(Trim(a), Trim(b), StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Shared Function InDir(ByVal folder As String, ByVal name As String) As String
            Return folder.TrimEnd("\"c, "/"c) & "\" & name
        End Function

        Friend Shared Function DateToInt(ByVal d As Date) As Integer
            Return d.Year * 10000 + d.Month * 100 + d.Day
        End Function

        Friend Shared Function IntToDate(ByVal v As Long) As Date
            Return New Date(CInt(v \ 10000), CInt((v \ 100) Mod 100), CInt(v Mod 100))
        End Function
    End Class
    Public Class MLReaderClass : Inherits MLReader : End Class

    ''' <summary>
    ''' Adds the writes. Security and master changes go to disk at once; quote changes are kept in
    ''' Quotes and saved with Metafile.Save at CloseSecurity (and so at CloseDirectory).
    ''' </summary>
    Public Class MLWriter : Inherits MLReader
        Private Dirty As Boolean

        Public Overrides Sub CloseSecurity()
            If Sec IsNot Nothing AndAlso Dirty Then
                Sec.QuoteData = Quotes.ToArray()
                Sec.DataLoaded = True
                Sec.Save()
                ' Save writes the records over the old ones; cut off any left behind by SortEx.
                Dim f As String = Pf.Path & Sec.FileName, size As Long = (Quotes.Count + 1) * Sec.RecCount * 4
                If New IO.FileInfo(f).Length > size Then
                    Using s As New IO.FileStream(f, IO.FileMode.Open) : s.SetLength(size) : End Using
                End If
            End If
            Dirty = False
            MyBase.CloseSecurity()
        End Sub

        ''' <summary>Creates the security (Portfolio.NewSecurity) in the open folder; the symbol is stored blank-padded to 14, the name cut to 16 (MASTER).</summary>
        Public Sub AppendSecurity(ByVal symbol As String, ByVal name As String, ByVal period As PERIODICITY)
            Dim m As Metafile = Pf.NewSecurity(Trim(symbol), Left(name, 16), Date.Today)
            PutMasterFields(m, name, symbol)
            Reload()
        End Sub

        ''' <summary>Changes the name and/or symbol of the security with this symbol; "-1" keeps a field.</summary>
        Public Sub ChangeSecurityRecord(ByVal symbol As String, ByVal name As String, ByVal newSymbol As String)
            Dim i As Integer = FindIndex(symbol, False)
            If i < 0 Then Throw New ArgumentException("Security not found: " & symbol)
            PutMasterFields(Pf.Security(i), If(name = "-1", Nothing, name), If(newSymbol = "-1", Nothing, newSymbol))
            Reload()
        End Sub

        Public Sub DeleteSecurity(ByVal symbol As String)
            Dim i As Integer = FindIndex(symbol, False)
            If i < 0 Then Return
            If Sec Is Pf.Security(i) Then MyBase.CloseSecurity() : Dirty = False
            Pf.Delete(i)
            Reload()
        End Sub

        Public Sub AppendDataRec(ByVal iDate As Integer, ByVal iTime As Integer, ByVal dOpen As Double, ByVal dHigh As Double, ByVal dLow As Double,
                                 ByVal dClose As Double, ByVal dVolume As Double, ByVal dOpenInterest As Double)
            If Sec Is Nothing Then Throw New InvalidOperationException("No security is open")
            Quotes.Add(New Quote(IntToDate(iDate), CSng(dOpen), CSng(dHigh), CSng(dLow), CSng(dClose), CSng(dOpenInterest), CSng(dVolume)))
            Dirty = True
        End Sub

        ''' <summary>Replaces the prices of the quote(s) dated iDate (daily data: iTime and iReserved are not used).</summary>
        Public Sub ChangePriceFields(ByVal iDate As Integer, ByVal iTime As Integer, ByVal iReserved As Integer, ByVal dOpen As Double, ByVal dHigh As Double,
                                     ByVal dLow As Double, ByVal dClose As Double, ByVal dVolume As Double, ByVal dOpenInterest As Double)
            For i As Integer = 0 To Quotes.Count - 1
                If DateToInt(Quotes(i).QDate) = iDate Then
                    Quotes(i) = New Quote(Quotes(i).QDate, CSng(dOpen), CSng(dHigh), CSng(dLow), CSng(dClose), CSng(dOpenInterest), CSng(dVolume))
                    Dirty = True
                End If
            Next
        End Sub

        ''' <summary>Writes the first date into the master record now; the last date is written by Metafile.Save at CloseSecurity (from the last quote, or this date when there is none).</summary>
        Public Sub WriteFirstLastDate(ByVal iFirst As Integer, ByVal iLast As Integer)
            Sec.FDate = IntToDate(iFirst)
            Sec.LDate = IntToDate(iLast)
            Dim n As Integer = Sec.RecordNumber()
            If Sec.FileName.ToUpper().EndsWith(".MWD") Then
                Dim x As New XMasterFileDescriptor
                PutBytes("XMASTER", x.MASTER_RECORD_LENGTH, n, x.FIRST_DATE_0, DatetoCVSLng(Sec.FDate).Take(4).ToArray())
            Else
                Dim md As New MasterFileDescriptor, ed As New EMasterFileDescriptor
                PutBytes("MASTER", md.MASTER_RECORD_LENGTH, n, md.FIRST_DATE_0, DatetoMBF(Sec.FDate))
                PutBytes("EMASTER", ed.MASTER_RECORD_LENGTH, n, ed.FIRST_DATE_0, DatetoCVS(Sec.FDate))
                PutBytes("EMASTER", ed.MASTER_RECORD_LENGTH, n, ed.FIRST_DATE_LNG_0, DatetoCVSLng(Sec.FDate).Take(4).ToArray())
            End If
            Dirty = True
        End Sub

        ''' <summary>Sorts the open security's quotes by date (Metafile.Sort).</summary>
        Public Sub Sort()
            SortQuotes(False)
        End Sub

        ''' <summary>Sorts and keeps one quote per date (Metafile.Sort with DeleteDuplicates).</summary>
        Public Sub SortEx()
            SortQuotes(True)
        End Sub

        Private Sub SortQuotes(ByVal dedupe As Boolean)
            If Quotes.Count < 2 Then Return
            Sec.QuoteData = Quotes.ToArray()
            Sec.DataLoaded = True
            Sec.Sort(dedupe)
            Quotes = New List(Of Quote)(Sec.QuoteData)
            Dirty = True
        End Sub

        ''' <summary>Writes name and symbol (Nothing = keep) into the security's MASTER/EMASTER or XMASTER (45-character name) record, blank-padded.</summary>
        Private Sub PutMasterFields(ByVal m As Metafile, ByVal name As String, ByVal symbol As String)
            Dim n As Integer = m.RecordNumber()
            If m.FileName.ToUpper().EndsWith(".MWD") Then
                Dim x As New XMasterFileDescriptor
                If name IsNot Nothing Then PutText("XMASTER", x.MASTER_RECORD_LENGTH, n, x.ISSUE_NAME_0, x.ISSUE_NAME_LEN, name)
                If symbol IsNot Nothing Then PutText("XMASTER", x.MASTER_RECORD_LENGTH, n, x.SYMBOL_0, x.SYMBOL_LEN, symbol)
            Else
                ' Both files get 16 characters of name and 14 of symbol (MASTER's widths): EMASTER's
                ' time frame and dates follow its name field closely. EMASTER's long name, at the
                ' record's end, gets the whole name.
                Dim md As New MasterFileDescriptor, ed As New EMasterFileDescriptor
                If name IsNot Nothing Then
                    PutText("MASTER", md.MASTER_RECORD_LENGTH, n, md.ISSUE_NAME_0, md.ISSUE_NAME_LEN, name)
                    PutText("EMASTER", ed.MASTER_RECORD_LENGTH, n, ed.ISSUE_NAME_0, md.ISSUE_NAME_LEN, name)
                    PutText("EMASTER", ed.MASTER_RECORD_LENGTH, n, ed.FILLER10 - 1, ed.FILLER10_LEN + 1, name)
                End If
                If symbol IsNot Nothing Then
                    PutText("MASTER", md.MASTER_RECORD_LENGTH, n, md.SYMBOL_0, md.SYMBOL_LEN, symbol)
                    PutText("EMASTER", ed.MASTER_RECORD_LENGTH, n, ed.SYMBOL_0, md.SYMBOL_LEN, symbol)
                End If
            End If
        End Sub

        Private Sub PutText(ByVal file As String, ByVal recLen As Integer, ByVal n As Integer, ByVal field As Integer, ByVal length As Integer, ByVal text As String)
            PutBytes(file, recLen, n, field, StringtoByteArray(Left(Trim(text), length).PadRight(length)))
        End Sub

        ''' <summary>Writes bytes at a field of master record n (the header record comes first), as Metafile.Save does.</summary>
        Private Sub PutBytes(ByVal file As String, ByVal recLen As Integer, ByVal n As Integer, ByVal field As Integer, ByVal bytes() As Byte)
            If n < 0 Then Throw New InvalidOperationException("Security not in " & file)
            WriteTo(bytes, Pf.Path, file, (n + 1) * recLen + field + 1, False)
        End Sub

        ''' <summary>Reloads the folder from disk after a master change, keeping the open security and its quotes.</summary>
        Private Sub Reload()
            Dim open As String = If(Sec Is Nothing, Nothing, Sec.FileName)
            Pf = New Portfolio(Pf.Path, True)
            If open Is Nothing Then Return
            For i As Integer = 0 To Pf.Stocks.Count - 1
                If Pf.Security(i).FileName = open Then Sec = Pf.Security(i)
            Next
        End Sub
    End Class
    Public Class MLWriterClass : Inherits MLWriter : End Class

    ''' <summary>
    ''' Finds a security by symbol or name in a folder (and its subfolders when bScanSubDirectories).
    ''' A MASTER name holds 16 characters, so a stored name of 16 that starts the wanted text also matches.
    ''' </summary>
    Public Class MLSecurityFinder
        Public bDisplaySearchDialog As Boolean
        Public bScanSubDirectories As Boolean
        Public SecSymbol As String = "", SecName As String = "", SecFileName As String = ""

        Public Function FindSecurity(ByVal text As String, ByVal folder As String) As Boolean
            Dim dirs As New List(Of String) From {folder}
            If bScanSubDirectories AndAlso IO.Directory.Exists(folder) Then dirs.AddRange(IO.Directory.GetDirectories(folder, "*", IO.SearchOption.AllDirectories))
            Dim r As New MLReader
            For Each d As String In dirs
                If Not r.IsMetastockDirectory(d) Then Continue For
                r.OpenDirectory(d)
                Do While r.iMaRecordsLeft > 0
                    r.ReadMaster()
                    Dim nm As String = Trim(r.sMaSecName)
                    If String.Equals(r.sMaSecSymbol, text, StringComparison.OrdinalIgnoreCase) OrElse MLReader.Same(nm, text) OrElse
                       (nm.Length >= 16 AndAlso Trim(text).StartsWith(nm, StringComparison.OrdinalIgnoreCase)) Then
                        SecSymbol = r.sMaSecSymbol : SecName = r.sMaSecName : SecFileName = r.sMaSecFileName
                        r.CloseDirectory()
                        Return True
                    End If
                Loop
                r.CloseDirectory()
            Next
            Throw New ArgumentException("Security not found: " & text)
        End Function

        ''' <summary>Ends the search; the results stay readable.</summary>
        Public Sub CloseSearch()
        End Sub
    End Class

End Namespace
