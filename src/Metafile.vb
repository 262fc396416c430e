' Keeps one security's header values and quote history, taken from a MASTER and EMASTER record
' pair or from an XMASTER record, and moves its quotes between memory and the binary data file
' named by File. The constructors copy header fields, and IsX records which master layout the
' security lives in. LoadQuotes fills QuoteData from the data file, AddQuote, Update and Sort
' change that array in memory, and Save is what writes the quotes and the last date back to disk.
' Sort, AddQuote, Update and Save call LoadQuotes first when DataLoaded is false, while
' UnloadQuotes and SetLDateFromQuotes clear the array, so unsaved changes are lost if either runs
' before Save. Delete removes the data file and rewrites the master files without this security's
' entries, and Option Compare Text makes the = and <> string tests here case-insensitive,
' including the TimeFrame checks and the symbol match in RecordNumber.
Option Compare Text

Imports System.IO
Imports System.Threading

''' <summary>
''' Represents a security with all its historic data
''' </summary>
<ComClass()>
Public Class Metafile
    ''' <summary>
    ''' Full path of the quote data file. FileName strips it to the bare name, Save uses it when no
    ''' SaveTo is given, and RecordNumber and Delete take its folder to find the master files.
    ''' </summary>
    Private File As String = ""

    ''' <summary>
    ''' Bytes per record in the data file. LoadQuotes steps through the file by it, CountQuotes
    ''' divides the file length by it, and Save writes quotes starting at RecLen + 1, just past the
    ''' header record. The checking constructors reject a value of zero or less, which would
    ''' otherwise be a division by zero.
    ''' </summary>
    Private RecLen As Integer = 0

    ''' <summary>
    ''' Upper bound of QuoteData computed by the last LoadQuotes; -1 until a load finds at least one
    ''' quote.
    ''' </summary>
    Private Quotecount As Integer = -1

    Public Name As String = ""
    Public Symbol As String = ""
    Public FDate As DateTime
    Public LDate As DateTime
    Private FileNum As Integer
    Public TimeFrame As String
    Public AutoRun As Boolean
    Friend QuoteData() As Quote
    ''' <summary>
    ''' Number of 4-byte fields per record. LoadQuotes reads this many floats from each record and
    ''' Save hands it to QuoteByteArray, so it has to agree with RecLen.
    ''' </summary>
    Public RecCount As Short 'THESE ARE ALL RECORD SPECIFIC VALUES
    ''' <summary>
    ''' True while QuoteData holds the working quotes. Methods that need quotes call LoadQuotes when
    ''' it is false, which rereads the file and replaces anything held in memory.
    ''' </summary>
    Friend DataLoaded As Boolean = False
    Public FileType As String
    ''' <summary>
    ''' Filled only from an EMASTER record; the XMASTER constructors leave it unset.
    ''' </summary>
    Public FirstDateLng As String
    Public IDATime As Short

    Public v28 As Boolean
    ''' <summary>
    ''' Selects the XMASTER code paths in RecordNumber, Save and Delete. It is set by the
    ''' constructors taking an XMasterFileRecord and by the new-security constructor once LastRecNum
    ''' reaches 255.
    ''' </summary>
    Dim IsX As Boolean = False
    ''' <summary>
    ''' A value of -1 makes RecordNumber scan the master file; the Friend constructors leave it at
    ''' -1.
    ''' </summary>
    Dim RecNumber As Integer = -1 ' it has the record number that this file has in the master file (Not recorded position, logical order)
    Public DefaultService As DataProviders.Service = DataProviders.Service.YahooEOD
    ''' <summary>
    ''' Returned by HasDelayed; nothing in this class changes it from False.
    ''' </summary>
    Dim Has20Minute As Boolean = False
    ''' <summary>
    ''' How many quotes the last AddQuote or Update appended, read through LastUpdateQuoteCount.
    ''' </summary>
    Dim LastUpdQuoteCount As Long = 0
    ''' <summary>
    ''' Starttime is compared in Update against the clock written as an HHMMSS number, so 9:35:07
    ''' becomes 93507.
    ''' </summary>
    Public Starttime As Single, Stoptime As Single, LastVolume As Single
    ''' <summary>
    ''' Flags for which price fields the data file stores. LoadQuotes picks a column layout from
    ''' FieldHigh, FieldLow, FieldOpenInterest and FieldOpenPrice, and Save passes them to
    ''' QuoteByteArray.
    ''' </summary>
    Public StoredFields As Fields

    ''' <returns>Boolean</returns>
    Public ReadOnly Property HasDelayed()
        Get
            ' The property has no As clause, so callers receive the Boolean boxed as Object.
            Return Has20Minute
        End Get
    End Property

    ''' <returns>String</returns>
    Public ReadOnly Property GetSymbol() As String
        Get
            Return Symbol
        End Get
    End Property

    ''' <returns>String</returns>
    Public ReadOnly Property GetName() As String
        Get
            Return Name
        End Get
    End Property

    ''' <returns>Long</returns>
    Public ReadOnly Property LastUpdateQuoteCount() As Long
        Get
            Return LastUpdQuoteCount
        End Get
    End Property

    ''' <param name="index">Index in the Quote Array</param>
    ''' <returns>Quote</returns>
    Public ReadOnly Property GetQuote(ByVal index As Integer) As Quote
        Get
            ' Reads QuoteData directly without loading, so LoadQuotes must have run; an index
            ' outside 0 to QuoteData.Length - 1 raises the array's out-of-range exception.
            Return QuoteData(index)
        End Get
    End Property

    ''' <returns>String</returns>
    Public ReadOnly Property FileName() As String
        Get
            ' Only the file name; the folder part of File is dropped.
            Return Path.GetFileName(File)
        End Get
    End Property

    ''' <param name="Qdate">The date to look for</param>
    ''' <returns>Quote</returns>
    Public ReadOnly Property GetQuote(ByVal Qdate As DateTime) As Quote
        Get
            ' Binary search over QuoteData, which must already be in ascending date order, as Sort
            ' leaves it. The range low..high shrinks around the probe until the probe matches or
            ' the range is a single slot.
            Dim low As Integer = 0
            Dim current As Integer
            Dim high As Integer = QuoteData.Length - 1

            ' The / operator yields a Double that is rounded on assignment, so high 4 gives a
            ' first probe of 2 and high 3 gives 2 as well, because 1.5 rounds to the even number.
            current = high / 2


            ' With intraday data many quotes share a date, and the first probe that matches is
            ' returned, which need not be the earliest time of that day.
            Do Until QuoteData(current).QDate = Qdate OrElse high = low
                If Qdate > QuoteData(current).QDate Then
                    ' The wanted date is later than the probe, so everything up to the probe is
                    ' dropped. With 5 quotes and a probe at 2, a date at index 3 gives low 3 and a
                    ' new probe 3 + (4 - 3) \ 2 = 3.
                    low = current + 1
                    current = low + (high - low) \ 2
                Else
                    ' The probe stays in the range here because it may itself be the match once
                    ' the range closes.
                    high = current
                    current = low + (high - low) \ 2
                End If
            Loop

            ' The loop can stop on a single slot that holds a different date. For a date between
            ' indexes 0 and 1 of 5 quotes the probes go 2, 1, 0, 1, then low and high meet at 1,
            ' which does not match, so Nothing comes back.
            If QuoteData(current).QDate <> Qdate Then Return Nothing

            Return QuoteData(current)
        End Get
    End Property

    ''' <returns>Boolean</returns>
    Public ReadOnly Property QuotesAreLoaded() As Boolean
        Get
            Return DataLoaded
        End Get
    End Property

    ''' <returns>Boolean</returns>
    Public ReadOnly Property IsUpToDate() As Boolean
        Get
            ' Up to date means LDate equals today on a weekday, or the preceding Friday on a
            ' weekend. Only weekends are stepped over, so on a weekday holiday LDate must still
            ' equal that day.
            Dim fridayOffset As Integer = 0
            Dim lastWeekday As DateTime = Now()
            Dim dow As System.DayOfWeek = Now.DayOfWeek

            ' DayOfWeek runs from Sunday = 0 to Saturday = 6, so this range covers Monday to
            ' Friday.
            If dow > DayOfWeek.Sunday AndAlso dow < DayOfWeek.Saturday Then
                ' Only the date part of the clock is compared, so LDate must carry no time of day
                ' to match.
                Return lastWeekday.Date = LDate
            Else
                Select Case dow
                    Case DayOfWeek.Sunday
                        ' Sunday minus two days and Saturday minus one day both land on Friday.
                        Dim twodays As TimeSpan = New TimeSpan(2, 0, 0, 0)
                        lastWeekday = lastWeekday.Subtract(twodays)
                    Case DayOfWeek.Saturday
                        Dim oneday As TimeSpan = New TimeSpan(1, 0, 0, 0)
                        lastWeekday = lastWeekday.Subtract(oneday)
                End Select

                Return lastWeekday.Date = LDate
            End If
        End Get
    End Property

    ''' <summary>
    '''  This method is used to get the quotes from a master and emaster file using a record of the master to populate the Metafile object (Shallow init)
    ''' </summary>
    ''' <param name="filename">the full path name to the datafile</param>
    ''' <param name="mfr">Master file record for this security</param>
    ''' <param name="emfr">EMaster file record for this security</param>
    Private Sub New(ByVal filename As String, ByRef mfr As MasterFileRecord, ByRef emfr As EMasterFileRecord, ByVal RecordNumber As Integer)
        ' Both checks run before any field is set, so a missing data file or a non-positive record
        ' length produces no object.
        If Not System.IO.File.Exists(filename) Then Throw New Exception("File not found: " & filename)
        If mfr.recordLength <= 0 Then Throw New Exception("RecordLength must be greater or equal to zero")

        File = filename
        RecLen = mfr.recordLength
        RecCount = mfr.recordCount
        Name = mfr.issueName
        Symbol = mfr.symbol
        FDate = mfr.firstDate
        LDate = mfr.lastDate
        FileNum = mfr.fileNum
        TimeFrame = mfr.timeFrame
        IDATime = mfr.idaTime
        AutoRun = mfr.autorun
        FileType = mfr.fileType
        ' FirstDateLng, Starttime, Stoptime and StoredFields come from the EMASTER record; every
        ' other header value comes from the MASTER record.
        FirstDateLng = emfr.firstdatelng
        Starttime = emfr.Starttime
        Stoptime = emfr.Stoptime
        v28 = mfr.v28
        IsX = False
        ' Keeping the position lets RecordNumber answer for a MASTER security without rereading
        ' the MASTER file.
        RecNumber = RecordNumber
        StoredFields = emfr.EMFields
    End Sub

    '****************************************
    ' Name: SetLDateFromQuotes()
    ' Description: Sets the LDate value from the last quote
    ' Parameters: none
    ' Returns: nothing
    '****************************************
    Private Sub SetLDateFromQuotes()
        ' Loads, reads and then unloads unconditionally, so quotes appended in memory and not yet
        ' saved are dropped; Update calls this first, so changes must be saved before calling
        ' Update.
        If Not DataLoaded Then LoadQuotes()
        If Not QuoteData Is Nothing AndAlso Not QuoteData.Length = 0 Then
            ' The last element is taken as the latest quote, which holds while QuoteData is in
            ' date order. With no quotes LDate keeps the value copied from the master record.
            LDate = QuoteData(QuoteData.Length - 1).QDate
        End If
        UnloadQuotes()
    End Sub


    '****************************************
    ' Name: new()
    ' Description: This method is used to get the quotes from a xmaster using a record of the xmaster to populate the Metafile object (Shallow init)
    ' Parameters: 
    '   filename   - the full path name to the datafile
    '   xmfr - x Master file record for this security
    ' Returns: nothing
    '****************************************
    Private Sub New(ByVal filename As String, ByRef xmfr As XMasterFileRecord, ByVal recordnumber As Integer)
        ' Same checks as the MASTER form; IsX is set so later lookups and saves go to XMASTER.
        If Not System.IO.File.Exists(filename) Then Throw New Exception("File not found: " & filename)
        If xmfr.recordLength <= 0 Then Throw New Exception("RecordLength must be greater or equal to zero")

        IsX = True
        File = filename
        RecLen = xmfr.recordLength
        RecCount = xmfr.recordCount
        Name = xmfr.issueName
        Symbol = xmfr.symbol
        FDate = xmfr.firstDate
        LDate = xmfr.lastDate
        FileNum = xmfr.fileNum
        TimeFrame = xmfr.timeFrame
        IDATime = xmfr.idaTime
        AutoRun = xmfr.autorun
        FileType = xmfr.fileType
        v28 = xmfr.v28
        ' Stored, but RecordNumber rescans XMASTER for IsX objects anyway.
        RecNumber = recordnumber
        StoredFields = xmfr.XMFields
    End Sub

    '****************************************
    ' Name: new()
    ' Description: Creates a metafile using the master and eMaster records
    ' Parameters: filename, master structure, emaster structure
    ' Returns: nothing
    '****************************************
    Friend Sub New(ByVal filename As String, ByRef mfr As MasterFileRecord, ByRef emfr As EMasterFileRecord)
        ' No file or record-length checks here, and RecNumber stays -1, so the position is found
        ' by scanning MASTER later.
        File = filename
        RecLen = mfr.recordLength
        RecCount = mfr.recordCount
        ' Nothing is treated as an empty string when compared in VB, so an empty EMASTER name also
        ' falls back to the MASTER name, as does the value "6".
        Name = emfr.issueName
        If Name <> Nothing Then
            If Name = "6" Then
                Name = mfr.issueName
            Else
                ' The EMASTER long name is the whole name; the MASTER one holds its first 16
                ' characters.
                Name = emfr.issueName
            End If
        Else
            Name = mfr.issueName
        End If

        ' Apart from the name, header values come from the MASTER record and FirstDateLng, the
        ' start and stop times and the field flags from the EMASTER record.
        Symbol = mfr.symbol
        FDate = mfr.firstDate
        LDate = mfr.lastDate
        FileNum = mfr.fileNum
        TimeFrame = mfr.timeFrame
        IDATime = mfr.idaTime
        AutoRun = mfr.autorun
        FileType = mfr.fileType
        FirstDateLng = emfr.firstdatelng
        Starttime = emfr.Starttime
        Stoptime = emfr.Stoptime
        v28 = mfr.v28
        IsX = False
        StoredFields = emfr.EMFields
    End Sub

    '****************************************
    ' Name: new()
    ' Description: Creates a metafile using a xmaster record
    ' Parameters: filename, xmaster structure
    ' Returns: nothing
    '****************************************
    Friend Sub New(ByVal filename As String, ByRef xmfr As XMasterFileRecord)
        ' XMASTER counterpart of the constructor above, with the file and record-length checks;
        ' RecNumber is left at -1.
        If Not System.IO.File.Exists(filename) Then Throw New Exception("File not found: " & filename)
        If xmfr.recordLength <= 0 Then Throw New Exception("RecordLength must bu greater or equal to zero")
        IsX = True
        File = filename
        RecLen = xmfr.recordLength
        RecCount = xmfr.recordCount
        Name = xmfr.issueName
        Symbol = xmfr.symbol
        FDate = xmfr.firstDate
        LDate = xmfr.lastDate
        FileNum = xmfr.fileNum
        TimeFrame = xmfr.timeFrame
        IDATime = xmfr.idaTime
        AutoRun = xmfr.autorun
        FileType = xmfr.fileType
        v28 = xmfr.v28
        StoredFields = xmfr.XMFields
    End Sub

    '****************************************
    ' Name: new()
    ' Description: Creates a Metafile for a new security, initializes default values
    '               and sets defaults for structures
    ' Parameters: Path, Symbol, Description, StartDate, LastRecordNumber
    ' Returns: nothing
    '****************************************
    Friend Sub New(ByVal path As String, ByVal Symbol As String, ByVal Desc As String, ByVal StartDate As DateTime, ByVal LastRecNum As Integer)
        ' The trailing backslash makes Path.GetDirectoryName return the folder itself: for C:\db\
        ' it gives C:\db, whereas C:\db would give C:\. The XMASTER branch also appends file names
        ' straight onto path.
        If Not path(path.Length - 1) = "\" Then path = path & "\"
        ' Below 255 the new security is added to MASTER and EMASTER; from 255 on it goes to
        ' XMASTER.
        If LastRecNum < 255 Then
            Dim mfr As New MasterFileRecord
            Dim Emfr As New EMasterFileRecord
            Dim DatF() As Byte = {}
            Array.Resize(DatF, 1)
            ' The new file number is kept as one byte because that byte is also patched into the
            ' MASTER and EMASTER headers below; Convert.ToByte throws OverflowException if
            ' GetFreeFilenum returns more than 255.
            DatF(0) = System.Convert.ToByte(GetFreeFilenum(System.IO.Path.GetDirectoryName(path)))
            mfr.fileNum = DatF(0)
            Emfr.fileNum = mfr.fileNum
            mfr.symbol = Symbol
            Emfr.symbol = Symbol
            mfr.firstDate = StartDate.Date
            mfr.lastDate = StartDate.Date
            Emfr.firstDate = mfr.firstDate
            Emfr.firstdatelng = mfr.firstDate
            Emfr.lastDate = mfr.lastDate
            mfr.issueName = Desc
            Emfr.issueName = mfr.issueName
            mfr.autorun = False
            Emfr.autorun = False
            ' Defaults for a daily security: 7 fields of 4 bytes each give the record length of 28
            ' set below.
            mfr.fileType = &H6500
            Emfr.fileType = &H6500
            mfr.idaTime = 0
            Emfr.idaTime = 0
            mfr.recordLength = 28
            mfr.timeFrame = "D"
            Emfr.timeFrame = "D"
            mfr.v28 = False
            Emfr.v28 = False
            Emfr.id_code = &H42
            mfr.recordCount = 7
            Emfr.recordCount = 7
            ' The XMASTER branch creates its field flags with the same value.
            Emfr.EMFields = New Fields(&H7F)
            Dim bytes() As Byte = MasterByteArray(mfr)
            ' The new record is added to MASTER and then EMASTER; the calls with False then patch
            ' single header bytes of both files with the new file number at positions 1 and 3.
            WriteTo(bytes, System.IO.Path.GetDirectoryName(path), "MASTER", 0, True)
            bytes = EMasterByteArray(Emfr)
            WriteTo(bytes, System.IO.Path.GetDirectoryName(path), "EMASTER", 0, True)
            WriteTo(DatF, System.IO.Path.GetDirectoryName(path), "MASTER", 1, False)
            WriteTo(DatF, System.IO.Path.GetDirectoryName(path), "MASTER", 3, False)
            WriteTo(DatF, System.IO.Path.GetDirectoryName(path), "EMASTER", 1, False)
            WriteTo(DatF, System.IO.Path.GetDirectoryName(path), "EMASTER", 3, False)
            CreateFile(path, mfr.getFileName)
            ' A 28-byte zeroed header record starts the new data file. With RecLen 28, LoadQuotes
            ' computes 28 / 28 - 2 = -1 and so finds no quotes yet.
            Dim nulldataptr(27) As Byte
            WriteTo(nulldataptr, System.IO.Path.GetDirectoryName(path), mfr.getFileName, 0, True)
            ' GetDirectoryName removes only the trailing backslash added above, so File ends up as
            ' folder plus data file name.
            File = System.IO.Path.GetDirectoryName(path) & "\" & mfr.getFileName
            RecLen = mfr.recordLength
            RecCount = mfr.recordCount
            Name = mfr.issueName
            Me.Symbol = mfr.symbol
            FDate = DateTime.Parse(mfr.firstDate)
            LDate = DateTime.Parse(mfr.lastDate)
            FileNum = mfr.fileNum
            TimeFrame = mfr.timeFrame
            AutoRun = mfr.autorun
            FileType = mfr.fileType
            FirstDateLng = Emfr.firstdatelng
            v28 = mfr.v28
            IsX = False
            StoredFields = Emfr.EMFields
        Else
            Dim xmfr As New XMasterFileRecord
            Dim xdesc As New XMasterFileDescriptor
            ' The whole XMASTER is read to take the next free file number and the file count from
            ' its header.
            Dim Xmaster() As Byte = ReadFile(path & "XMASTER")
            Dim nfb() As Byte = {}
            Dim nnfb() As Byte = {}
            Array.Resize(nfb, 2)
            Array.Resize(nnfb, 2)
            ' Both header counters are little-endian 16-bit values: low byte plus high byte times
            ' 256, so bytes 44 and 1 give 300.
            Dim nf As Int64 = System.Convert.ToInt16((Xmaster(xdesc.NEXT_FILE_0) + (Xmaster(xdesc.NEXT_FILE_1) * 256)).ToString)
            Dim nnf As Int64 = System.Convert.ToInt16((Xmaster(xdesc.NUM_FILES_0) + (Xmaster(xdesc.NUM_FILES_1) * 256)).ToString)
            xmfr.firstDate = StartDate.Date
            xmfr.lastDate = StartDate.Date
            xmfr.issueName = Desc
            xmfr.symbol = Symbol
            xmfr.timeFrame = "D"
            ' The new security takes the current next free file number, and both header counters
            ' then go up by one.
            xmfr.fileNum = CType(nf, Int16)
            xmfr.XMFields = New Fields(&H7F)
            nf = nf + 1
            nnf = nnf + 1
            ' Split back into little-endian bytes: 301 becomes 45 and 1.
            nfb(0) = System.Convert.ToByte(nf And &HFF)
            nfb(1) = System.Convert.ToByte((nf And &HFF00) >> 8)
            nnfb(0) = System.Convert.ToByte(nnf And &HFF)
            nnfb(1) = System.Convert.ToByte((nnf And &HFF00) >> 8)
            Dim xbytes() As Byte = XMasterByteArray(xmfr)
            WriteTo(xbytes, path, "XMASTER", 0, True)
            ' WriteTo positions are the zero-based descriptor offsets plus one, as elsewhere in
            ' this class. The file count is written to both NUM_FILES and NNUM_FILES.
            WriteTo(nnfb, path, "XMASTER", xdesc.NUM_FILES_0 + 1, False)
            WriteTo(nnfb, path, "XMASTER", xdesc.NNUM_FILES_0 + 1, False)
            WriteTo(nfb, path, "XMASTER", xdesc.NEXT_FILE_0 + 1, False)
            CreateFile(path, xmfr.getFileName)
            Dim nulldataptr(27) As Byte
            WriteTo(nulldataptr, path, xmfr.getFileName, 0, True)
            File = System.IO.Path.GetDirectoryName(path) & "\" & xmfr.getFileName
            ' Record length and field count are set directly to 28 and 7 here rather than read
            ' from xmfr.
            RecLen = 28
            RecCount = 7
            Name = xmfr.issueName
            Me.Symbol = xmfr.symbol
            FDate = DateTime.Parse(xmfr.firstDate)
            LDate = DateTime.Parse(xmfr.lastDate)
            FileNum = xmfr.fileNum
            TimeFrame = xmfr.timeFrame
            AutoRun = False
            FileType = &H6500
            v28 = False
            IsX = True
            StoredFields = xmfr.XMFields
        End If
    End Sub

    ''' <summary>
    ''' Obtains the number of quotes in the datafile. If QuoteData() is not null it will bypass reading the file
    ''' </summary>
    Public ReadOnly Property CountQuotes()
        Get
            ' When quotes are loaded the array length is the count. Otherwise the file size is
            ' used: 280 bytes with RecLen 28 give 280 / 28 - 1 = 9 quotes, the header record being
            ' subtracted. The property has no As clause, so the value comes back as Object.
            If DataLoaded Then
                Return QuoteData.Length
            Else
                Return CDbl(ReadFile(File).Length) / CDbl(RecLen) - 1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Loads the quotes from the data file into the QuoteData array of the meta file
    ''' </summary>
    Public Sub LoadQuotes()
        Dim offset As Integer
        Dim cf As Integer
        Dim idx As Integer = 0
        ' The whole data file is read into memory at once.
        Dim RawData() As Byte = ReadFile(File)
        ' The first record is a header and the ubound is one less than the count. For example, 280
        ' bytes with RecLen 28 is 10 records, giving ubound 8 and 9 quotes. A file holding a
        ' single quote gives 0, and a file with only its header -1 and no quotes.
        Quotecount = ((RawData.Length / RecLen) - 2) 'having name=nothing for the ubound

        ' With no quote records DataLoaded is set false and QuoteData is not touched.
        If Quotecount >= 0 Then
            ReDim QuoteData(Quotecount)
            ' flds holds at most 8 values; the slots past RecCount are zeroed for every record so
            ' layouts that read, say, flds(5) get 0 rather than a value left from the previous
            ' record.
            Dim flds(Math.Min(RecCount - 1, 7)) As Single
            ' Starting at RecLen skips the header record; each pass handles one quote record.
            For offset = RecLen To RawData.Length - 1 Step RecLen
                For cf = 0 To RecCount - 1
                    ' Each field is a 4-byte Microsoft BASIC float; field cf of a record starting
                    ' at byte 56 sits at 56 + cf * 4, so field 2 is at 64.
                    flds(cf) = readMicrosoftBASICfloat(RawData, offset + (cf * 4))
                Next
                For ZeroField As Integer = RecCount To flds.Length - 1
                    flds(ZeroField) = 0
                Next
                If TimeFrame = "D" Then
                    ' The four flags select which columns the record holds. Fields 1 to 4 fill the
                    ' Quote constructor's open, high, low and close parameters in order, field 6
                    ' goes to interest and field 5 to volume. When no branch matches, the slot for
                    ' this record stays Nothing.
                    If StoredFields.FieldHigh And StoredFields.FieldLow And StoredFields.FieldOpenInterest And StoredFields.FieldOpenPrice Then
                        'Date, High, Low, Open, Close, Interest, Volume
                        QuoteData(idx) = New Quote(SingleToDate(flds(0)), flds(1), flds(2), flds(3), flds(4), flds(6), flds(5))
                    ElseIf StoredFields.FieldHigh And StoredFields.FieldLow And Not StoredFields.FieldOpenInterest And StoredFields.FieldOpenPrice Then
                        'Date, High, Low, Open, Close, Volume
                        QuoteData(idx) = New Quote(SingleToDate(flds(0)), flds(1), flds(2), flds(3), flds(4), Nothing, flds(5))
                    ElseIf StoredFields.FieldHigh And StoredFields.FieldLow And Not StoredFields.FieldOpenInterest And Not StoredFields.FieldOpenPrice Then
                        'Date, High, Low, Close, Volume

                        QuoteData(idx) = New Quote(SingleToDate(flds(0)), Nothing, flds(1), flds(2), flds(3), Nothing, flds(4))
                    End If
                ElseIf TimeFrame = "I" Then
                    ' When IDATime is 0 only fields 0 to 2 are used, whatever StoredFields says.
                    If IDATime = 0 Then
                        QuoteData(idx) = New Quote(SingleToDate(flds(0)), flds(1), Nothing, Nothing, Nothing, flds(1), Nothing, flds(2))
                    ElseIf StoredFields.FieldHigh And StoredFields.FieldLow And StoredFields.FieldOpenInterest And StoredFields.FieldOpenPrice Then
                        'Date,Time,High,Low,Open,Close,Volume,Interest
                        QuoteData(idx) = New Quote(SingleToDate(flds(0)), flds(1), flds(2), flds(3), flds(4), flds(5), flds(7), flds(6))
                    ElseIf StoredFields.FieldHigh And StoredFields.FieldLow And Not StoredFields.FieldOpenInterest And StoredFields.FieldOpenPrice Then
                        'Date,Time,High,Low,Open,Close,Volume
                        QuoteData(idx) = New Quote(SingleToDate(flds(0)), flds(1), flds(2), flds(3), flds(4), flds(5), Nothing, flds(6))
                    ElseIf StoredFields.FieldHigh And StoredFields.FieldLow And Not StoredFields.FieldOpenInterest And Not StoredFields.FieldOpenPrice Then
                        'Date,Time,Close,High,Low,Volume

                        QuoteData(idx) = New Quote(SingleToDate(flds(0)), flds(1), Nothing, flds(2), flds(3), flds(4), Nothing, flds(5))
                    End If
                End If
                ' idx follows the record number, so quote n comes from the record at byte (n + 1)
                ' * RecLen.
                idx = idx + 1
            Next
            DataLoaded = True
        Else
            DataLoaded = False
        End If
    End Sub

    ''' <summary>
    ''' Frees the QuoteData array from the meta file
    ''' </summary>
    Public Sub UnloadQuotes()
        ' The next call that needs quotes reloads them from the file, so unsaved changes are
        ' discarded here.
        QuoteData = Nothing
        DataLoaded = False
    End Sub

    ''' <summary>
    ''' This sub will sort the quotedata array
    ''' </summary>
    ''' <param name="DeleteDuplicates">Boolean that controls the deletion of duplicate quotes. Possible values are True or False</param>
    Public Sub Sort(ByRef DeleteDuplicates As Boolean)
        If Not DataLoaded Then LoadQuotes()
        ' Q refers to the same array as QuoteData, so Array.Sort reorders it in place; the ReDim
        ' below gives QuoteData a new array and leaves Q holding the sorted quotes.
        Dim Q = QuoteData
        ' The comparer is built with the time frame, which the intraday duplicate test below
        ' relies on to keep equal date and time next to each other.
        Dim qc As New QuoteComparer(TimeFrame)
        Array.Sort(Q, qc)
        ' QuoteData is rebuilt from the sorted copy, starting from one slot that takes the first
        ' quote.
        ReDim QuoteData(0)
        ' After sorting, duplicates are adjacent, so comparing each quote with the last one kept
        ' is enough: dates 1, 1, 2 become 1, 2, and the first of each run is kept.
        If DeleteDuplicates Then
            For q_idx As Integer = 0 To Q.Length - 1
                If q_idx = 0 Then
                    QuoteData(0) = Q(0)
                Else
                    If TimeFrame = "I" Then
                        ' For intraday data a quote is a duplicate only when both date and time
                        ' equal the last kept quote.
                        If Q(q_idx).QDate <> QuoteData(QuoteData.Length - 1).QDate Then
                            ' The array grows by one slot for each quote kept.
                            ReDim Preserve QuoteData(QuoteData.Length)
                            QuoteData(QuoteData.Length - 1) = Q(q_idx)
                        ElseIf Q(q_idx).QTime <> QuoteData(QuoteData.Length - 1).QTime Then
                            ReDim Preserve QuoteData(QuoteData.Length)
                            QuoteData(QuoteData.Length - 1) = Q(q_idx)
                        End If
                    Else
                        If Q(q_idx).QDate <> QuoteData(QuoteData.Length - 1).QDate Then
                            ReDim Preserve QuoteData(QuoteData.Length)
                            QuoteData(QuoteData.Length - 1) = Q(q_idx)
                        End If
                    End If

                End If
            Next
        Else
            ' Without deduplication QuoteData ends up referencing the sorted array itself.
            ReDim QuoteData(Q.Length - 1)
            QuoteData = Q
        End If

    End Sub

    ''' <summary>
    ''' It searches the master file for the record containing this symbol and returns it's
    ''' position for reading/modifyng
    ''' </summary>
    ''' <returns>The record number for this symbol</returns>
    Public Function RecordNumber() As Integer
        ' A record number from a constructor is reused without rereading the file. An XMASTER
        ' entry is always looked up again: deleting an earlier entry moves it.
        If RecNumber >= 0 And Not IsX Then Return RecNumber
        ' Record numbers are zero-based positions after the header record; -1 means the symbol was
        ' not found.
        Dim r As Integer = 0
        If IsX Then
            ' XMASTER is looked for in the same folder as the data file.
            Dim xmf As Byte() = ReadFile(Path.GetDirectoryName(File) & "\XMASTER")
            Dim found As Integer = -1
            Dim xmfr As New XMasterFileDescriptor
            ' The header occupies the first record slot, so it is left out of the count.
            Dim recnum As Integer = xmf.Length / xmfr.MASTER_RECORD_LENGTH - 1
            Do While found < 0 And r < recnum
                ' Record r starts at (r + 1) record lengths, past the header. The match is
                ' case-insensitive because of Option Compare Text, so msft matches MSFT.
                If Symbol = readXString(xmf, (r + 1) * xmfr.MASTER_RECORD_LENGTH + xmfr.SYMBOL_0, xmfr.SYMBOL_LEN) Then found = r
                r = r + 1
            Loop
            If found > -1 Then
                ' A MASTER lookup also rescans on every call unless a constructor set RecNumber.
                RecNumber = found
                Return found
            Else
                Return -1
            End If
        Else
            ' MASTER is looked for in the same folder as the data file, and symbols there are
            ' compared over 14 characters.
            Dim mf As Byte() = ReadFile(Path.GetDirectoryName(File) & "\MASTER")
            Dim found As Integer = -1
            Dim mfr As New MasterFileDescriptor
            Dim recnum As Integer
            ' When MASTER reads back as Nothing or empty, r is still 0 and that is returned, so
            ' the caller gets record 0 rather than -1.
            If (Not mf Is Nothing) AndAlso (mf.Length > 0) Then
                recnum = mf.Length / mfr.MASTER_RECORD_LENGTH - 1
                Do While found < 0 And r < recnum
                    If Symbol = readString(mf, (r + 1) * mfr.MASTER_RECORD_LENGTH + mfr.SYMBOL_0, 14) Then found = r
                    r = r + 1
                Loop
                If found > -1 Then
                    Return found
                Else
                    Return -1
                End If
            Else
                Return r
            End If
        End If
    End Function

    ''' <summary>
    ''' This functions is used to add quotes to the metafile
    ''' </summary>
    ''' <returns>returns number of quotes added</returns>
    ''' <remarks>Making a call to this function for each quote to be added will make it slow.</remarks>
    Public Function AddQuote(ByVal QDate As String, ByVal QClose As Single, ByVal QHigh As Single, ByVal QLow As Single, ByVal QOpen As Single, ByVal QInterest As Single, ByVal QVolume As Single)
        ' Appends one quote at the end of QuoteData without sorting or duplicate checks; the
        ' function has no As clause, so the count comes back as Object.
        Dim UBound As Integer
        Dim QData() As Quote
        Dim idx As Integer
        Dim Fixdel As Integer

        If TimeFrame = "D" Then
            Dim wasLoaded As Boolean = DataLoaded
            ReDim QData(0)
            ' CType converts the date string using the current culture.
            QData(0) = New Quote(CType(QDate, Date), QOpen, QHigh, QLow, QClose, QInterest, QVolume)
            If Not DataLoaded Then LoadQuotes()
            ' UBound is the number of quotes already held, which is the index the new quote goes
            ' to.
            If QuoteData Is Nothing Then UBound = 0 Else UBound = QuoteData.Length
            If Not QData Is Nothing AndAlso QData.Length > 0 Then
                ' QuoteData is Nothing when the data file held no quotes, since LoadQuotes then
                ' leaves it unset.
                If QuoteData Is Nothing Then
                    LastUpdQuoteCount = QData.Length
                    ReDim Preserve QuoteData(QData.Length - 1)
                    ' The copy loop walks QData from its end, which for this single quote writes
                    ' it at index UBound.
                    For idx = (QData.Length - 1) To 0 Step -1
                        Dim IQuote As New Quote(QData(idx).QDate, QData(idx).QOpen, QData(idx).QHigh, QData(idx).QLow, QData(idx).QClose, QData(idx).QInterest, QData(idx).QVolume)
                        QuoteData(UBound) = IQuote
                        UBound = UBound + 1
                    Next
                    ' LDate becomes the date just added even if it is earlier than existing
                    ' quotes; Sort restores date order.
                    LDate = QuoteData(QuoteData.Length - 1).QDate
                    ' LoadQuotes left DataLoaded false for an empty file, so it is set here to
                    ' stop the next call reloading and losing the new quote.
                    DataLoaded = True
                    Return QData.Length
                Else
                    LastUpdQuoteCount = QData.Length
                    ' Fixdel is 0 in this method, so the array grows by exactly the one new quote.
                    ReDim Preserve QuoteData(QuoteData.Length + QData.Length - 1 + Fixdel)
                    For idx = (QData.Length - 1) To 0 Step -1
                        Dim IQuote As New Quote(QData(idx).QDate, QData(idx).QOpen, QData(idx).QHigh, QData(idx).QLow, QData(idx).QClose, QData(idx).QInterest, QData(idx).QVolume)
                        QuoteData(UBound) = IQuote
                        UBound = UBound + 1
                    Next
                    LDate = QuoteData(QuoteData.Length - 1).QDate
                    Return QData.Length
                End If
            Else
                Return 0
            End If
        Else
            ' Intraday securities must use the overload that takes a time.
            Throw New Exception("This Symbol:" & Symbol & " has a timeFrame other than Daily and cannot use this function")
        End If

    End Function

    ''' <summary>
    ''' This functions is used to add quotes to the metafile
    ''' </summary>
    ''' <returns>returns number of quotes added</returns>
    ''' <remarks>Making a call to this function for each quote to be added will make it slow.</remarks>
    Public Function AddQuote(ByVal QDate As String, ByVal QTime As Single, ByVal QClose As Single, ByVal QHigh As Single, ByVal QLow As Single, ByVal QOpen As Single, ByVal QInterest As Single, ByVal QVolume As Single)

        ' Intraday counterpart of the daily AddQuote: one quote with a time is appended at the end
        ' without sorting or duplicate checks.
        Dim UBound As Integer
        Dim idx As Integer
        If TimeFrame = "I" Then
            Dim wasLoaded As Boolean = DataLoaded
            Dim QData(0) As Quote
            ' QDate is split on "/" and read as month, day and year in that order, each converted
            ' with ToInt16.
            QData(0) = New Quote(New Date(System.Convert.ToInt16(QDate.Split("/")(2)), System.Convert.ToInt16(QDate.Split("/")(0)), System.Convert.ToInt16(QDate.Split("/")(1))), QTime, QOpen, QHigh, QLow, QClose, QInterest, QVolume)
            If Not DataLoaded Then LoadQuotes()
            If QuoteData Is Nothing Then UBound = 0 Else UBound = QuoteData.Length
            If Not QData Is Nothing AndAlso QData.Length > 0 Then
                ' Set before the branch, so LastUpdateQuoteCount is 1 after either path.
                LastUpdQuoteCount = QData.Length
                If QuoteData Is Nothing Then
                    ' QuoteData is Nothing when the file held no quotes, so a new one-slot array
                    ' is created.
                    ReDim Preserve QuoteData(QData.Length - 1)
                    For idx = (QData.Length - 1) To 0 Step -1
                        Dim IQuote As New Quote(QData(idx).QDate, QData(idx).QTime, QData(idx).QOpen, QData(idx).QHigh, QData(idx).QLow, QData(idx).QClose, QData(idx).QInterest, QData(idx).QVolume)
                        QuoteData(UBound) = IQuote
                        UBound = UBound + 1
                    Next
                    LDate = QuoteData(QuoteData.Length - 1).QDate
                    ' This path returns without setting DataLoaded.
                    Return QData.Length
                Else
                    ' The array grows by one and the new quote goes to the index equal to the
                    ' previous count.
                    ReDim Preserve QuoteData(QuoteData.Length + QData.Length - 1)
                    For idx = (QData.Length - 1) To 0 Step -1
                        Dim IQuote As New Quote(QData(idx).QDate, QData(idx).QTime, QData(idx).QOpen, QData(idx).QHigh, QData(idx).QLow, QData(idx).QClose, QData(idx).QInterest, QData(idx).QVolume)
                        QuoteData(UBound) = IQuote
                        UBound = UBound + 1
                    Next
                    LDate = QuoteData(QuoteData.Length - 1).QDate
                    Return QData.Length
                End If
            Else
                Return 0
            End If
        Else
            ' Daily securities must use the overload without a time.
            Throw New Exception("This Symbol:" & Symbol & " has a timeFrame other than Intraday and cannot use this function")
        End If

    End Function

    ''' <summary>
    '''  This function adds missing quotes to the MetaFile structure.
    '''  It must be followed by a call to Save in order to make effective changes on the data base
    ''' </summary>
    ''' <param name="Service">Member of the DataProviders.Service enumeration, currently only EODdata provides updates</param>
    ''' <param name="AdjustSplits">If true will adjust open, high, low, close for splits </param>
    ''' <returns>Returns the number of quotes added, Integer.MinValue if not enough time has elapsed to check for update</returns>
    Public Function Update(ByVal Service As DataProviders.Service, ByVal AdjustSplits As Boolean, ByVal Delayed20min As Boolean) As Long
        ' Returns the number of quotes fetched; changes stay in memory until Save runs.
        If TimeFrame = "D" Then
            ' Refreshes LDate from the data file, which also drops any unsaved quotes held in
            ' memory.
            SetLDateFromQuotes()
            Dim lastqd As DateTime
            If Delayed20min Then
                ' With the delayed option the request starts two days before LDate, so recent days
                ' are fetched again and merged by the overlap handling below.
                lastqd = LDate.Subtract(New TimeSpan(2, 0, 0, 0))
            Else
                lastqd = LDate
            End If
            Dim qdata() As Quote
            Dim UBound As Integer
            Dim initialUBound As Integer
            Dim idx As Integer
            Dim wasDataLoaded = DataLoaded
            Select Case Service
                Case DataProviders.Service.YahooEOD
                    ' Each provider is asked for the range from lastqd up to today.
                    qdata = New YahooEODQuote().GetQuoteRange(Symbol, lastqd, Now.Date, AdjustSplits)
                Case DataProviders.Service.GoogleEOD
                    qdata = New GoogleEODQuote().GetQuoteRange(Symbol, lastqd, Now.Date, AdjustSplits)
                Case DataProviders.Service.BSEEOD
                    qdata = New BSEEODQuote().GetQuoteRange(Symbol, lastqd, Now.Date, AdjustSplits)
                Case Else
                    ' Any other service value, intraday ones included, is rejected before the data
                    ' file is touched.
                    Throw New Exception("Service " & Service & " is not a valid service identifier")
            End Select
            If Not DataLoaded Then LoadQuotes()
            If QuoteData Is Nothing Then UBound = 0 Else UBound = QuoteData.Length
            If Not qdata Is Nothing AndAlso qdata.Length > 0 Then
                ' With no stored quotes the fetched ones become the whole array; initialUBound is
                ' never assigned, so it is 0 and writing starts at index 0.
                If QuoteData Is Nothing Then
                    LastUpdQuoteCount = qdata.Length
                    ReDim Preserve QuoteData(qdata.Length - 1 + initialUBound)
                    For idx = (qdata.Length - 1) To 0 Step -1
                        Dim IQuote As New Quote(qdata(idx).QDate, qdata(idx).QOpen, qdata(idx).QHigh, qdata(idx).QLow, qdata(idx).QClose, qdata(idx).QInterest, qdata(idx).QVolume)
                        QuoteData(UBound + initialUBound) = IQuote
                        UBound = UBound + 1
                    Next
                    LDate = QuoteData(QuoteData.Length - 1).QDate
                    ' DataLoaded becomes true only when the newest quote is dated today; otherwise
                    ' it keeps the value LoadQuotes left.
                    If Now.Date = LDate Then DataLoaded = True
                    Return qdata.Length
                Else
                    ' Fixdel shifts the write position back when the fetched data overlaps what is
                    ' stored. The loop writes qdata from its last element to its first, so
                    ' qdata(qdata.Length - 1) is written first and is the one compared with the
                    ' stored tail.
                    Dim Fixdel As Integer = 0
                    If UBound > 0 Then
                        ' If it matches the second-to-last stored date, writing starts one slot
                        ' earlier still. The -1 test runs after this one, so it wins when both
                        ' dates match.
                        If UBound > 1 AndAlso (QuoteData(QuoteData.Length - 2).QDate = qdata(qdata.Length - 1).QDate) Then Fixdel = -2
                        If (QuoteData(QuoteData.Length - 1).QDate = qdata(qdata.Length - 1).QDate) Then Fixdel = -1
                    End If
                    LastUpdQuoteCount = qdata.Length
                    ' Example: 10 stored quotes and 3 fetched with the first written equal to the
                    ' stored last date give Fixdel -1, an array of 10 + 3 - 1 = 12 slots and
                    ' writes at indexes 9, 10 and 11, replacing the old last quote.
                    ReDim Preserve QuoteData(QuoteData.Length + qdata.Length - 1 + Fixdel)
                    For idx = (qdata.Length - 1) To 0 Step -1
                        Dim IQuote As New Quote(qdata(idx).QDate, qdata(idx).QOpen, qdata(idx).QHigh, qdata(idx).QLow, qdata(idx).QClose, qdata(idx).QInterest, qdata(idx).QVolume)
                        QuoteData(UBound + Fixdel) = IQuote
                        UBound = UBound + 1
                    Next
                    LDate = QuoteData(QuoteData.Length - 1).QDate
                    If Now.Date = LDate Then DataLoaded = True
                    ' The count returned is the number fetched, including any quote that replaced
                    ' an overlapping one.
                    Return qdata.Length
                End If
            Else
                Return 0
            End If
        ElseIf TimeFrame = "I" Then
            ' Intraday updates run only after Starttime, taken as HHMMSS; at 9:35:00 the clock
            ' value is 93500, and before Starttime the method falls through and returns 0.
            If Starttime < (Now.Hour * 10000) + (Now.Minute * 100) + Now.Second Then
                Dim wasloaded As Boolean = DataLoaded
                If Not DataLoaded Then LoadQuotes()
                Dim qdata() As Quote
                Dim upd As Boolean
                Dim UBound As Integer
                Dim initialUBound As Integer
                Dim idx As Integer
                Select Case Service
                    Case DataProviders.Service.YahooIntraday
                        ' Only YahooIntraday is accepted for intraday securities; the quotes are
                        ' loaded before the provider is called.
                        qdata = New YahooIntradayQuote().GetQuoteRange(Symbol)
                    Case Else
                        Throw New Exception("Service " & Service & " is not a valid service identifier")
                End Select
                If QuoteData Is Nothing Then UBound = 0 Else UBound = QuoteData.Length
                ' upd is true when the stored last quote has the same date and time as qdata(0).
                If UBound = 0 OrElse qdata Is Nothing Then
                    upd = False
                ElseIf (QuoteData(QuoteData.Length - 1).QDate = qdata(0).QDate) And (QuoteData(QuoteData.Length - 1).QTime = qdata(0).QTime) Then
                    upd = True
                Else
                    upd = False
                End If
                ' A single fetched quote equal to the stored last quote brings nothing new, so
                ' this empty branch skips straight to unloading and returns 0.
                If upd AndAlso qdata.Length = 1 Then
                Else
                    If Not qdata Is Nothing AndAlso qdata.Length > 0 Then
                        ' With no stored quotes every fetched quote is taken, written from qdata's
                        ' last element to its first.
                        If QuoteData Is Nothing Then
                            LastUpdQuoteCount = qdata.Length
                            ReDim Preserve QuoteData(qdata.Length - 1)
                            For idx = (qdata.Length - 1) To 0 Step -1
                                Dim IQuote As New Quote(qdata(idx).QDate, qdata(idx).QTime, qdata(idx).QOpen, qdata(idx).QHigh, qdata(idx).QLow, qdata(idx).QClose, qdata(idx).QInterest, qdata(idx).QVolume)
                                QuoteData(UBound + initialUBound) = IQuote
                                UBound = UBound + 1
                            Next
                            LDate = QuoteData(QuoteData.Length - 1).QDate
                            DataLoaded = True
                            Return qdata.Length
                        Else
                            Dim Fixdel As Integer = 0
                            ' Fixdel here counts fetched quotes at the end of qdata that are not
                            ' newer than the stored last time; they are left out.
                            If Not QuoteData.Length = 0 Then
                                ' A fetched first date later than the stored last date means all
                                ' fetched quotes are new and Fixdel stays 0.
                                If QuoteData(QuoteData.Length - 1).QDate < qdata(0).QDate Then
                                Else
                                    ' Scans from the end for the first quote with a later time.
                                    ' Example: 5 fetched, stored last time 100500, qdata(4) at
                                    ' 100000, qdata(3) at 100500, qdata(2) at 101000: i is 2,
                                    ' Fixdel is 2, and qdata(2) down to qdata(0) are appended, 3
                                    ' quotes.
                                    For i As Integer = qdata.Length - 1 To 0 Step -1
                                        If qdata(i).QTime > QuoteData(QuoteData.Length - 1).QTime Then
                                            Fixdel = qdata.Length - 1 - i
                                            ' Setting the loop variable to 0 makes Next step it to
                                            ' -1, which ends the loop.
                                            i = 0 'exits loop
                                        End If
                                    Next
                                End If
                            End If
                            LastUpdQuoteCount = qdata.Length - Fixdel
                            ' The array grows by the number of quotes kept; initialUBound is 0, so
                            ' writing starts at the old length.
                            ReDim Preserve QuoteData(QuoteData.Length + qdata.Length - 1 - Fixdel + initialUBound)
                            For idx = (qdata.Length - 1 - Fixdel) To 0 Step -1
                                Dim IQuote As New Quote(qdata(idx).QDate, qdata(idx).QTime, qdata(idx).QOpen, qdata(idx).QHigh, qdata(idx).QLow, qdata(idx).QClose, qdata(idx).QInterest, qdata(idx).QVolume)
                                QuoteData(UBound + initialUBound) = IQuote
                                UBound = UBound + 1
                            Next
                            LDate = QuoteData(QuoteData.Length - 1).QDate
                            DataLoaded = True
                            Return qdata.Length - Fixdel
                        End If
                    Else
                        ' Return Nothing in a function typed Long returns 0.
                        Return Nothing
                    End If
                End If
                ' Reached only after the skipped single-quote case, and unloads only if this call
                ' did the loading.
                If Not wasloaded Then UnloadQuotes()
            End If
        End If
        ' Other time frames and intraday calls before Starttime end here with 0.
        Return Nothing
    End Function

    ''' <summary>
    ''' This sub saves the data in the metafile object to the disk files
    ''' </summary>
    ''' <remarks>Stores changes made to the metafile into the master, emaster and data files
    ''' If the saveto parameter is used (not an empty string) it will save the object to the path 
    ''' specified in saveto, if saveto is not supplied, it defaults to the path established when 
    ''' the file was loaded or created.
    ''' The data in the metafile must match the periodicity of the security (enforced in ver 2.0)</remarks>
    Public Sub Save(Optional ByVal OverrideLocks As Boolean = True, Optional ByVal SaveTo As String = "")
        ' Writes the last quote date into the master record and the quotes into the data file;
        ' both the daily and the intraday branch run the same steps.
        Dim MasterLoc As Integer
        Dim EMasterLoc As Integer
        ' The record number is looked up in the masters beside File while the writes go to the
        ' folder of SaveTo, so that folder is expected to hold the same master layout.
        Dim rnumber As Integer = RecordNumber()
        Dim Unlocked As Boolean = True
        If SaveTo = "" Then SaveTo = File
        If TimeFrame = "D" Then
            ' A locked folder is an error unless OverrideLocks is true, in which case an unlock is
            ' attempted; Unlocked starts True so an unlocked folder goes straight on.
            If IsLocked(Path.GetDirectoryName(SaveTo)) And Not OverrideLocks Then
                Throw New Exception("The Master and EMaster Are Currently Locked for Symbol:" & symbol)
            End If
            If IsLocked(Path.GetDirectoryName(SaveTo)) Then Unlocked = UnLock(Path.GetDirectoryName(SaveTo))
            If Not Unlocked Then
                Throw New Exception("Unable to Unlock Master and EMaster for Symbol:" & Symbol)
            End If
            If Not IsX Then
                Try
                    Dim MDesc As New MasterFileDescriptor
                    Dim EMDesc As New EMasterFileDescriptor


                    ' Thrown with an empty message only to reach the Catch below, which wraps it
                    ' as Unable to save.
                    If rnumber < 0 Then Throw New Exception("")
                    ' Record rnumber sits rnumber + 1 record lengths in, past the header, and the
                    ' + 1 turns the zero-based descriptor offset into the position WriteTo takes.
                    MasterLoc = (rnumber + 1) * MDesc.MASTER_RECORD_LENGTH + MDesc.LAST_DATE_0 + 1
                    EMasterLoc = (rnumber + 1) * EMDesc.MASTER_RECORD_LENGTH + EMDesc.LAST_DATE_0 + 1
                    If Not DataLoaded Then LoadQuotes()
                    Dim fixedDateField(3) As Byte
                    Dim fixedDateField1(3) As Byte

                    ' The last date written comes from the last quote in the array, or from LDate
                    ' when there are none. MASTER gets the MBF form and EMASTER the CVS form.
                    If (QuoteData Is Nothing) OrElse (QuoteData.Length <= 0) Then
                        fixedDateField = DatetoMBF(LDate)
                        fixedDateField1 = DatetoCVS(LDate)
                    Else
                        fixedDateField = DatetoMBF(QuoteData(QuoteData.Length - 1).QDate)
                        fixedDateField1 = DatetoCVS(QuoteData(QuoteData.Length - 1).QDate)

                    End If

                    ' A named mutex is shared across processes, so every writer using the name
                    ' Masters takes turns updating MASTER and EMASTER.
                    Dim mlock As New System.Threading.Mutex(False, "Masters")
                    mlock.WaitOne()
                    WriteTo(fixedDateField, Path.GetDirectoryName(SaveTo), "MASTER", MasterLoc, False)
                    WriteTo(fixedDateField1, Path.GetDirectoryName(SaveTo), "EMASTER", EMasterLoc, False)
                    mlock.ReleaseMutex()

                    If Not QuoteData Is Nothing Then

                        ' QuoteByteArray serialises the quotes with RecCount fields each, laid out
                        ' by StoredFields.
                        Dim bytes() As Byte = QuoteByteArray(QuoteData, RecCount, StoredFields)
                        Dim Rc() As Byte = {0, 0}
                        ' The header holds the record count, the quotes plus the header record
                        ' itself, as a little-endian 16-bit value written at position 3: 300
                        ' quotes give 301, bytes 45 and 1.
                        Rc(0) = CByte((QuoteData.Length + 1) And 255)
                        Rc(1) = CByte((((QuoteData.Length + 1) And 65280) >> 8) And 255)
                        ' A second named mutex, one per symbol, guards the data file writes.
                        mlock = New System.Threading.Mutex(False, "Data File " & Symbol)
                        mlock.WaitOne()
                        WriteTo(Rc, Path.GetDirectoryName(SaveTo), Path.GetFileName(SaveTo), 3, False)
                        ' Quote records start right after the header record, at position RecLen +
                        ' 1.
                        If QuoteData.Length > 0 Then WriteTo(bytes, Path.GetDirectoryName(SaveTo), Path.GetFileName(SaveTo), RecLen + 1, False)
                        mlock.ReleaseMutex()
                    End If
                Catch e As Exception
                    ' The inner exception is kept so the cause survives the wrap.
                    Debug.WriteLine(e.Message)
                    Throw New Exception("Unable to save " & Symbol, e)
                End Try
            Else
                ' XMASTER has no EMASTER partner; failures here are not wrapped in a Try.
                Dim XDesc As New XMasterFileDescriptor
                If rnumber < 0 Then Throw New Exception("Unable to save " & Symbol)
                ' The same long-form date is written to both the LAST_DATE and LLAST_DATE fields
                ' of the XMASTER record.
                MasterLoc = (rnumber + 1) * XDesc.MASTER_RECORD_LENGTH + XDesc.LAST_DATE_0 + 1
                If Not DataLoaded Then LoadQuotes()
                Dim fixedDateFieldX(3) As Byte
                If (QuoteData Is Nothing) OrElse (QuoteData.Length <= 0) Then
                    fixedDateFieldX = DatetoCVSLng(LDate)
                Else
                    fixedDateFieldX = DatetoCVSLng(QuoteData(QuoteData.Length - 1).QDate)
                End If
                Dim xlock As New System.Threading.Mutex(False, "XMaster")
                xlock.WaitOne()
                WriteTo(fixedDateFieldX, Path.GetDirectoryName(SaveTo), "XMASTER", MasterLoc, False)
                MasterLoc = (rnumber + 1) * XDesc.MASTER_RECORD_LENGTH + XDesc.LLAST_DATE_0 + 1
                WriteTo(fixedDateFieldX, Path.GetDirectoryName(SaveTo), "XMASTER", MasterLoc, False)
                xlock.ReleaseMutex()

                If Not QuoteData Is Nothing Then
                ' Same data file layout as the MASTER case: count at position 3, records from
                ' RecLen + 1.
                Dim barray() As Byte = QuoteByteArray(QuoteData, RecCount, StoredFields)
                Dim Rc() As Byte = {0, 0}
                Rc(0) = CByte((QuoteData.Length + 1) And 255)
                Rc(1) = CByte((((QuoteData.Length + 1) And 65280) >> 8) And 255)
                xlock = New System.Threading.Mutex(False, "Data File " & Symbol)
                xlock.WaitOne()
                WriteTo(Rc, Path.GetDirectoryName(SaveTo), Path.GetFileName(SaveTo), 3, False)
                WriteTo(barray, Path.GetDirectoryName(SaveTo), Path.GetFileName(SaveTo), RecLen + 1, False)
                xlock.ReleaseMutex()
                End If
            End If
        ElseIf TimeFrame = "I" Then
            ' Same steps as the daily branch; only the TimeFrame test differs.
            If IsLocked(Path.GetDirectoryName(SaveTo)) And Not OverrideLocks Then
                Throw New Exception("The Master and EMaster Are Currently Locked for Symbol:" & symbol)
            End If
            If IsLocked(Path.GetDirectoryName(SaveTo)) Then Unlocked = UnLock(Path.GetDirectoryName(SaveTo))
            If Not Unlocked Then
                Throw New Exception("Unable to Unlock Master and EMaster for Symbol:" & Symbol)
            End If
            If Not IsX Then
                Try
                    Dim MDesc As New MasterFileDescriptor
                    Dim EMDesc As New EMasterFileDescriptor

                    ' Thrown only to reach the Catch below, which wraps it as Unable to save.
                    If rnumber < 0 Then Throw New Exception("")
                    MasterLoc = (rnumber + 1) * MDesc.MASTER_RECORD_LENGTH + MDesc.LAST_DATE_0 + 1
                    EMasterLoc = (rnumber + 1) * EMDesc.MASTER_RECORD_LENGTH + EMDesc.LAST_DATE_0 + 1

                    If Not DataLoaded Then LoadQuotes()
                    Dim fixedDateField(3) As Byte
                    Dim fixedDateField1(3) As Byte
                    If (QuoteData Is Nothing) OrElse (QuoteData.Length <= 0) Then
                        fixedDateField = DatetoMBF(LDate)
                        fixedDateField1 = DatetoCVS(LDate)
                    Else
                        fixedDateField = DatetoMBF(QuoteData(QuoteData.Length - 1).QDate)
                        fixedDateField1 = DatetoCVS(QuoteData(QuoteData.Length - 1).QDate)
                    End If

                    ' Same named mutex as the daily branch, so daily and intraday saves also take
                    ' turns on the masters.
                    Dim mlock As New System.Threading.Mutex(False, "Masters")
                    mlock.WaitOne()
                    WriteTo(fixedDateField, Path.GetDirectoryName(SaveTo), "MASTER", MasterLoc, False)
                    WriteTo(fixedDateField1, Path.GetDirectoryName(SaveTo), "EMASTER", EMasterLoc, False)
                    mlock.ReleaseMutex()

                    If Not QuoteData Is Nothing Then
                    Dim bytes() As Byte = QuoteByteArray(QuoteData, RecCount, StoredFields)
                    Dim Rc() As Byte = {0, 0}
                    Rc(0) = CByte((QuoteData.Length + 1) And 255)
                    Rc(1) = CByte((((QuoteData.Length + 1) And 65280) >> 8) And 255)
                    mlock = New System.Threading.Mutex(False, "Data File " & Symbol)
                    mlock.WaitOne()
                    WriteTo(Rc, Path.GetDirectoryName(SaveTo), Path.GetFileName(SaveTo), 3, False)
                    If QuoteData.Length > 0 Then WriteTo(bytes, Path.GetDirectoryName(SaveTo), Path.GetFileName(SaveTo), RecLen + 1, False)
                    mlock.ReleaseMutex()
                    End If
                Catch e As Exception
                    Debug.WriteLine(e.Message)
                    Throw New Exception("Unable to save " & Symbol, e)
                End Try
            Else
                ' XMASTER path for intraday data, again writing both last-date fields and then the
                ' data file.
                Dim XDesc As New XMasterFileDescriptor
                If rnumber < 0 Then Throw New Exception("Unable to save " & Symbol)
                MasterLoc = (rnumber + 1) * XDesc.MASTER_RECORD_LENGTH + XDesc.LAST_DATE_0 + 1
                If Not DataLoaded Then LoadQuotes()
                Dim fixedDateField1(3) As Byte
                If (QuoteData Is Nothing) OrElse (QuoteData.Length <= 0) Then
                    fixedDateField1 = DatetoCVSLng(LDate)
                Else
                    fixedDateField1 = DatetoCVSLng(QuoteData(QuoteData.Length - 1).QDate)
                End If
                Dim xlock As New System.Threading.Mutex(False, "XMaster")
                xlock.WaitOne()
                WriteTo(fixedDateField1, Path.GetDirectoryName(SaveTo), "XMASTER", MasterLoc, False)
                MasterLoc = (rnumber + 1) * XDesc.MASTER_RECORD_LENGTH + XDesc.LLAST_DATE_0 + 1
                WriteTo(fixedDateField1, Path.GetDirectoryName(SaveTo), "XMASTER", MasterLoc, False)
                xlock.ReleaseMutex()
                If Not QuoteData Is Nothing Then
                Dim barray() As Byte = QuoteByteArray(QuoteData, RecCount, StoredFields)
                Dim Rc() As Byte = {0, 0}
                Rc(0) = CByte((QuoteData.Length + 1) And 255)
                Rc(1) = CByte((((QuoteData.Length + 1) And 65280) >> 8) And 255)
                xlock = New System.Threading.Mutex(False, "Data File " & Symbol)
                xlock.WaitOne()
                WriteTo(Rc, Path.GetDirectoryName(SaveTo), Path.GetFileName(SaveTo), 3, False)
                WriteTo(barray, Path.GetDirectoryName(SaveTo), Path.GetFileName(SaveTo), RecLen + 1, False)
                xlock.ReleaseMutex()
                End If
            End If
        Else
            ' Any other time frame is rejected before anything is written.
            Throw New Exception("Data will not match periodicity for Symbol:" & symbol)
        End If


    End Sub

    '*****************************************
    'Name: delete
    'Description: Deletes the file from the disk, it is only called by MetaData and inheritors when deleting a file
    '********************************************
    Friend Sub Delete()
        ' Removes the data file, then rebuilds the master files keeping every entry whose file
        ' number differs from this one.
        Dim idx As Integer
        Dim Xidx As Integer
        Dim xmfd As XMasterFileDescriptor
        Dim XM() As XMasterFileRecord
        Dim nuf As Byte()
        Dim emfd As EMasterFileDescriptor
        Dim EM() As Byte
        Dim MR As Integer
        Dim emntf As EMasterFileRecord()
        Dim mfd As MasterFileDescriptor
        Dim M() As Byte
        Dim ntf() As MasterFileRecord
        Dim ukn() As Byte

        'Deletes the file first, then reorders the masters file and rewrites it

        System.IO.File.Delete(File)

        ' XMASTER entries are filtered, the old file is deleted, and a new one is built from a
        ' blank header plus the kept records.
        If IsX Then
            xmfd = New XMasterFileDescriptor
            M = ReadFile(Path.GetDirectoryName(File) & "\XMASTER")
            ' The header takes the first record slot, so it is not counted.
            MR = (M.Length / xmfd.MASTER_RECORD_LENGTH) - 1
            ' XM is sized for all entries and trimmed after filtering; if nothing is kept, ReDim
            ' to -1 gives an empty array.
            ReDim XM(MR - 1)
            idx = 0
            For Xidx = 0 To MR - 1
                Dim MFR As New XMasterFileRecord

                ' Parses entry Xidx out of the XMASTER bytes read above.
                MFR.Initialize(M, Xidx)
                ' Entries are matched by file number, so every entry pointing at this data file is
                ' dropped.
                If MFR.fileNum <> FileNum Then
                    XM(idx) = MFR
                    idx = idx + 1
                End If
            Next
            ReDim Preserve XM(idx - 1)
            ' The old XMASTER is deleted and a 150-byte zeroed header is written first, so each
            ' kept record appended after it lands in its own slot.
            If System.IO.File.Exists(System.IO.Path.GetDirectoryName(File) & "\XMASTER") Then System.IO.File.Delete(Path.GetDirectoryName(File) & "\XMASTER")
            ReDim nuf(149)
            WriteTo(nuf, Path.GetDirectoryName(File) & "\", "XMASTER", 1, False)

            For XMfnr As Integer = 0 To XM.Length - 1
                Dim bytes() As Byte = XMasterByteArray(XM(XMfnr))
                WriteTo(bytes, Path.GetDirectoryName(File) & "\", "XMASTER", 0, True)
            Next
            Dim nfb(1) As Byte
            Dim nnfb(1) As Byte
            ' Header bytes are taken from the copy of the old XMASTER still held in M.
            nfb(0) = M(xmfd.NEXT_FILE_0)
            nfb(1) = M(xmfd.NEXT_FILE_1)
            ' The file count becomes the number of kept entries, little-endian over two bytes.
            nnfb(0) = Convert.ToByte(XM.Length And 255)
            nnfb(1) = Convert.ToByte((XM.Length And 65280) >> 8)
            WriteTo(nnfb, Path.GetDirectoryName(File) & "\", "XMASTER", xmfd.NUM_FILES_0 + 1, False)
            ' The file count goes to both NUM_FILES and NNUM_FILES, as when a security is created.
            WriteTo(nnfb, Path.GetDirectoryName(File) & "\", "XMASTER", xmfd.NNUM_FILES_0 + 1, False)
            ' The next free file number of the old header is kept, so no data file is given out twice.
            WriteTo(nfb, Path.GetDirectoryName(File) & "\", "XMASTER", xmfd.NEXT_FILE_0 + 1, False)
        Else
            ' MASTER and EMASTER are filtered separately by file number and then rebuilt the same
            ' way.
            mfd = New MasterFileDescriptor
            M = ReadFile(Path.GetDirectoryName(File) & "\MASTER")
            MR = CInt(M.Length / mfd.MASTER_RECORD_LENGTH - 1)
            ReDim ntf(MR - 1)
            idx = 0
            For Ridx As Integer = 0 To MR - 1
                Dim MFR As New MasterFileRecord
                MFR.Initialize(M, Ridx)
                If MFR.fileNum <> FileNum Then
                    ntf(idx) = MFR
                    idx = idx + 1
                End If
            Next
            ReDim Preserve ntf(idx - 1)
            emfd = New EMasterFileDescriptor
            EM = ReadFile(Path.GetDirectoryName(File) & "\EMASTER")
            ' MR is reused for the EMASTER entry count, and that value feeds the header count
            ' below.
            MR = CInt(EM.Length / emfd.MASTER_RECORD_LENGTH - 1)
            ReDim emntf(MR - 1)
            idx = 0
            For Ridx As Integer = 0 To MR - 1
                Dim Emfr As New EMasterFileRecord
                Emfr.Initialize(EM, Ridx)
                If Emfr.fileNum <> FileNum Then
                    emntf(idx) = Emfr
                    idx = idx + 1
                End If
            Next

            ReDim Preserve emntf(idx - 1)

            ' Both old files are deleted before the blank headers are written.
            If System.IO.File.Exists(Path.GetDirectoryName(File) & "\MASTER") Then System.IO.File.Delete(Path.GetDirectoryName(File) & "\MASTER")
            If System.IO.File.Exists(Path.GetDirectoryName(File) & "\EMASTER") Then System.IO.File.Delete(Path.GetDirectoryName(File) & "\EMASTER")

            ' Blank headers are 53 bytes for MASTER and 192 bytes for EMASTER, written before the
            ' kept records are appended.
            Dim nnnf(52) As Byte 'for the master write a blank file without information
            nnnf.Initialize()
            WriteTo(nnnf, Path.GetDirectoryName(File) & "\", "MASTER", 1, False)
            ReDim nnnf(191)
            WriteTo(nnnf, Path.GetDirectoryName(File) & "\", "EMASTER", 1, False)

            For NMfnr As Integer = 0 To ntf.Length - 1
                Dim bytes() As Byte = MasterByteArray(ntf(NMfnr))
                WriteTo(bytes, Path.GetDirectoryName(File), "MASTER", 0, True)
            Next

            For NEMfnr As Integer = 0 To emntf.Length - 1
                Dim bytes() As Byte = EMasterByteArray(emntf(NEMfnr))
                WriteTo(bytes, Path.GetDirectoryName(File), "EMASTER", 0, True)
            Next

            ReDim ukn(0)
            ' The count is the old EMASTER entry count minus one for the removed security: 10
            ' entries give 9, written at position 1 of both files.
            ukn(0) = Convert.ToByte(MR - 1)
            WriteTo(ukn, Path.GetDirectoryName(File), "MASTER", 1, False)
            WriteTo(ukn, Path.GetDirectoryName(File), "EMASTER", 1, False)
            ' The next free file number of the old header is kept, so no data file is given out twice.
            ukn(0) = M(mfd.NEXT_FILE_0)
            ' The same NEXT_FILE_0 offset from the MASTER descriptor is used for EMASTER too.
            WriteTo(ukn, Path.GetDirectoryName(File), "MASTER", mfd.NEXT_FILE_0 + 1, False)
            WriteTo(ukn, Path.GetDirectoryName(File), "EMASTER", mfd.NEXT_FILE_0 + 1, False)
        End If
    End Sub

End Class
