' Loads a folder of securities from its MASTER, EMASTER and optional XMASTER index files into
' Stocks, one Metafile each with XMASTER entries first, and creates those files as securities are
' added. Update either refreshes and saves every security inline, or starts UThread, whose
' UpdateThreaded keeps up to MaxThreads SUTC workers busy and publishes progress through UDone,
' UCount and SecUpd. DataProvider and ThreadCount refuse changes while URunning is set. Option
' Compare Text makes = and <> on strings ignore case.
Option Compare Text

<ComClass()> Public Class Portfolio
    Private dir As String
    ''' <summary>
    ''' Number of securities loaded or added by NewSecurity, returned by SecurityCount and given to
    ''' each new Metafile as its number; Delete leaves it unchanged, so it can differ from
    ''' Stocks.Count.
    ''' </summary>
    Friend SecCount As Integer = 0
    ''' <summary>
    ''' Holds the Metafile objects, whose members are reached late-bound, as in
    ''' Stocks.Item(i).symbol.
    ''' </summary>
    Friend Stocks As New ArrayList
    Private DefaultService As DataProviders.Service = DataProviders.Service.YahooEOD
    Private AdjustSplits As Boolean = False
    Private Use20Minutes As Boolean = False '20minutes after market closes at 4:20pm est or 16:20
    ''' <summary>
    ''' UDone counts securities finished and UCount quotes added in the current threaded update;
    ''' Update resets both and the update thread writes them through Interlocked.
    ''' </summary>
    Private UDone As Integer = 0, UCount As Integer = 0 'updates completed
    Private URunning As Boolean = False 'true if update is running
    Private MaxThreads As Integer = 3 'number of threads to be used
    ''' <summary>
    ''' New String(MaxThreads) {} makes MaxThreads + 1 slots, four for the default three, while the
    ''' ThreadCount setter resizes to exactly MaxThreads.
    ''' </summary>
    Private SecUpd() As String = New String(MaxThreads) {}  'securities in the process of updating, "" if none
    ''' <summary>
    ''' A Thread can be started only once, so Update replaces this unless an update is running.
    ''' </summary>
    Private UThread As New Threading.Thread(AddressOf UpdateThreaded) 'update thread, used if we have threading

    ''' <summary>
    ''' Reports a fraction rather than a percent: with 3 of 12 securities done it returns 0.25, and
    ''' it returns 1 whenever no threaded update is running.
    ''' </summary>
    ReadOnly Property UpdatePercentage() As Decimal
        Get
            If URunning Then
                Return UDone / Stocks.Count
            Else
                Return 1
            End If
        End Get
    End Property

    Property Use20Min() As Boolean
        Get
            Return Use20Minutes
        End Get
        Set(ByVal value As Boolean)
            Use20Minutes = value
        End Set
    End Property

    Property DataProvider(ByVal DataSource As Object) As DataProviders.Service
        Get
            Return DefaultService
        End Get
        Set(ByVal value As DataProviders.Service)
            ' Refused during an update because each SUTC worker receives DefaultService when it is
            ' created.
            If URunning Then
                Throw New Exception("Update is in progress, cannot change DataProvider.")
            Else
                DefaultService = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns a copy so callers cannot alter SecUpd; while idle every element is Nothing, since
    ''' ReDim fills strings with Nothing and Initialize leaves reference-type elements alone.
    ''' </summary>
    ReadOnly Property UpdatingSecurities() As String()
        Get
            Dim tmp() As String
            If Not URunning Then
                ReDim tmp(SecUpd.Length - 1)
                tmp.Initialize()
                Return tmp
            Else
                ReDim tmp(SecUpd.Length - 1)
                Array.Copy(SecUpd, tmp, SecUpd.Length)
                Return tmp
            End If
        End Get
    End Property

    Property ThreadCount() As Integer
        Get
            Return MaxThreads
        End Get
        Set(ByVal value As Integer)
            If Not URunning Then
                MaxThreads = value
                ReDim SecUpd(MaxThreads - 1)
            Else
                Throw New Exception("Update is running")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Quotes added by the last threaded update, growing as workers finish; the non-threaded Update
    ''' returns its total instead of storing it here.
    ''' </summary>
    ReadOnly Property QuotesUpdated() As Long
        Get
            Return UCount
        End Get
    End Property

    ReadOnly Property Security(ByVal index As Integer) As Metafile
        Get
            Try
                Return Stocks.Item(index)
            Catch ex As Exception
                Throw New Exception("Security " & index & " doesn't exist", ex)
            End Try
        End Get
    End Property

    ReadOnly Property Security(ByVal symbol As String) As Metafile
        Get
            For i As Integer = 0 To Stocks.Count - 1
                ' Whole-symbol match ignoring case; returns Nothing when no entry matches, unlike
                ' FindSecurityBySymbol which accepts substrings.
                If Stocks.Item(i).symbol.tolower = symbol.ToLower Then
                    Return Stocks.Item(i)
                End If
            Next

            Return Nothing
        End Get
    End Property

    ReadOnly Property Path() As String
        Get
            Return dir
        End Get
    End Property

    ReadOnly Property SecurityCount() As Integer
        Get
            Return SecCount
        End Get
    End Property

    Sub New(ByVal Path As String, ByVal IsExisting As Boolean, Optional ByVal AdjustForSplits As Boolean = False)

        ' Indexing the last character throws on an empty path; a path such as data becomes data\
        ' so file names can be appended directly.
        If Path(Path.Length - 1) <> "\" Then
            Path &= "\"
        End If

        If Not IO.Directory.Exists(Path) Then
            Throw New Exception("Path does not exist: " & Path)
        End If

        dir = Path
        AdjustSplits = AdjustForSplits

        Dim masterdata As Byte(), emasterdata As Byte()

        If IsExisting Then
            With New MasterFileDescriptor
                Dim emfd As EMasterFileDescriptor
                emfd = New EMasterFileDescriptor
                Dim count As Int32 = 0
                Dim emasterfilerecords() As EMasterFileRecord

                Dim xmasterfilerecords() As XMasterFileRecord
                If System.IO.File.Exists(dir & "XMASTER") Then
                    Dim xmfd As XMasterFileDescriptor
                    xmfd = New XMasterFileDescriptor
                    Dim buff3 As Byte()
                    buff3 = ReadFile(Path & "XMASTER")
                    ' count is file length over record length minus one, so a file four record
                    ' lengths long gives 3 records, indices 0 to 2 passed to Initialize; CInt
                    ' rounds if the length is not an exact multiple.
                    count = CInt(buff3.Length / xmfd.MASTER_RECORD_LENGTH - 1)
                    ReDim xmasterfilerecords(count - 1)
                    For i As Integer = 0 To count - 1
                        xmasterfilerecords(i) = New XMasterFileRecord
                        xmasterfilerecords(i).Initialize(buff3, i)
                    Next
                    'we have the xmaster data
                    For i As Integer = 0 To count - 1
                        Dim k As Metafile = New Metafile(dir & xmasterfilerecords(i).getFileName, xmasterfilerecords(i))
                        Stocks.Add(k)
                    Next
                    'now all that remains is to load the other 255, UP TO A MILLION!
                End If
                masterdata = ReadFile(Path & "MASTER")
                count = masterdata.Length / .MASTER_RECORD_LENGTH - 1
                Dim masterfilerecords(count - 1) As MasterFileRecord
                For j As Integer = 0 To count - 1
                    masterfilerecords(j) = New MasterFileRecord
                    masterfilerecords(j).Initialize(masterdata, j)
                Next
                emasterdata = ReadFile(Path & "EMASTER")
                count = emasterdata.Length / emfd.MASTER_RECORD_LENGTH - 1
                ReDim emasterfilerecords(count - 1)
                For x As Integer = 0 To count - 1
                    emasterfilerecords(x) = New EMasterFileRecord
                    emasterfilerecords(x).Initialize(emasterdata, x)
                Next
                ' MASTER and EMASTER records are paired by position over EMASTER's count, so both
                ' files must list securities in the same order; any exception for a record,
                ' including a MASTER shorter than EMASTER, is swallowed and that security skipped.
                For y As Integer = 0 To count - 1
                    Try
                        'F0.DAT is not a security but contains info
                        If masterfilerecords(y).getFileName.ToUpper <> "F0.DAT" Then
                            Dim temp As Metafile = New Metafile(dir & masterfilerecords(y).getFileName, masterfilerecords(y), emasterfilerecords(y))
                            Stocks.Add(temp)
                        End If
                    Catch es As Exception
                    End Try
                Next
                SecCount = Stocks.Count
            End With
        Else
            SecCount = 0
        End If
    End Sub


    ''' <summary>
    ''' Saving to the portfolio's own folder saves each security in place; saving elsewhere first
    ''' copies every file of the folder, then saves each security into the new folder over its copy.
    ''' </summary>
    Sub Save(Optional ByVal path As String = "", Optional ByVal CreateDir As Boolean = False)
        If path = "" Then
            path = dir
        End If

        If path(path.Length - 1) <> "\" Then
            path &= "\"
        End If

        ' Option Compare Text makes this comparison ignore case, so DATA\ and data\ count as the
        ' same folder.
        If path <> dir Then
            Try
                If Not IO.Directory.Exists(path) And CreateDir Then
                    IO.Directory.CreateDirectory(path)
                End If

                If IO.Directory.Exists(path) Then
                    Dim s() As String = System.IO.Directory.GetFiles(dir)
                    For i As Integer = 0 To s.Length - 1
                        ' File.Copy does not overwrite, so the target folder must not already hold
                        ' a file with the same name or the whole save fails.
                        System.IO.File.Copy(s(i), s(i).Replace(dir, path))
                    Next

                    For i As Integer = 0 To Stocks.Count - 1
                        Security(i).Save(True, path & Security(i).FileName)
                    Next
                Else
                    Throw New Exception("The path " & path & " doesn't exist")
                End If
            Catch ex As Exception
                Throw New Exception("Unable to save portfolio to new directory", ex)
            End Try
        Else
            Try
                For i As Integer = 0 To Stocks.Count - 1
                    Stocks.Item(i).save()
                Next
            Catch ex As Exception
                Throw New Exception("Unable to save portfolio", ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Aborting the dispatcher raises ThreadAbortException in UpdateThreaded, whose handler waits
    ''' for the workers already started; URunning is cleared here at once.
    ''' </summary>
    Sub StopUpdate()
        If URunning Then
            UThread.Abort()
            URunning = False
        Else
            Throw New Exception("No update in progess")
        End If
    End Sub

    Sub Delete(ByVal index As Integer)
        Security(index).Delete()
        ' Only the list entry is removed; SecCount and SecurityCount stay as they were.
        Stocks.RemoveAt(index)
    End Sub

    Sub Delete(ByVal symbol As String)
        ' If no security has this symbol, index -1 makes Security throw before anything is
        ' removed.
        Security(Stocks.IndexOf(Security(symbol))).Delete()
        ' This second lookup still finds the entry because it stays in Stocks until RemoveAt runs.
        Stocks.RemoveAt(Stocks.IndexOf(Security(symbol)))
    End Sub

    Function FindSecurityBySymbol(ByVal symbol As String) As Integer
        For i As Integer = 0 To Stocks.Count - 1
            ' Substring match ignoring case, first hit wins: IB finds IBM, and an empty symbol
            ' matches index 0 whenever any security exists.
            If Stocks.Item(i).symbol.tolower.indexof(symbol.ToLower) >= 0 Then
                Return i
            End If
        Next
        Return -1
    End Function

    Function FindSecurityByName(ByVal name As String) As Integer
        For i As Integer = 0 To Stocks.Count - 1
            If Stocks.Item(i).name.tolower.indexof(name.ToLower) >= 0 Then
                Return i
            End If
        Next
        Return -1
    End Function

    Function NewSecurity(ByVal Symbol As String, ByVal Desc As String, ByVal StartDate As Date) As Metafile

        ' The first security needs zero-filled MASTER and EMASTER files; no duplicate check is
        ' made since none has been counted.
        If SecCount = 0 Then
            Dim file(52) As Byte
            file.Initialize()
            WriteTo(file, dir, "MASTER", 1, False)
            file = New Byte(191) {}
            WriteTo(file, dir, "EMASTER", 1, False)
        ElseIf SecCount = 255 AndAlso Not System.IO.File.Exists(dir & "XMASTER") Then
            If Exists(Symbol) Then
                Throw New Exception("Symbol already in database")
            Else
                Dim file As Byte()
                file = New Byte(149) {}
                WriteTo(file, dir, "XMASTER", 1, False)
            End If
        ElseIf Exists(Symbol) Then
            Throw New Exception("Symbol already in database")
        End If

        ' SecCount before incrementing becomes the new security's number, so the first is 0 and
        ' the 256th is 255.
        Dim s As Metafile = New Metafile(dir, Symbol, Desc, StartDate, SecCount)
        s.Save(True, "")
        Stocks.Add(s)
        SecCount += 1
        Return s
    End Function

    Function Exists(ByVal symbol As String) As Boolean
        For i As Integer = 0 To Stocks.Count - 1
            If Stocks.Item(i).symbol.toupper = symbol.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' With threading it returns 0 at once and progress is read through UpdatePercentage,
    ''' QuotesUpdated and UpdatingSecurities; without it, it returns the total quotes added.
    ''' </summary>
    Function Update(Optional ByVal UseThreading As Boolean = True) As Long
        ' A running update keeps its thread, so StopUpdate still reaches it.
        If Not URunning Then UThread = New Threading.Thread(AddressOf UpdateThreaded) 'prepare the thread
        If UseThreading Then
            If URunning Then
                Throw New InvalidOperationException("Update is allready in progress")
            End If

            Try
                ' URunning is set before Start so a second call throws, and the counters are reset
                ' for the new run.
                URunning = True
                Threading.Interlocked.Exchange(UCount, 0)
                Threading.Interlocked.Exchange(UDone, 0)
                UThread.Priority = Threading.ThreadPriority.BelowNormal
                UThread.IsBackground = True
                UThread.Start()
                Return 0
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Else
            ' The inline path updates and saves each security in turn without touching URunning,
            ' UDone or UCount.
            Dim tmpq As Long = 0
            For i As Integer = 0 To Stocks.Count - 1
                tmpq += Security(i).Update(DefaultService, AdjustSplits, Use20Minutes)
                Security(i).Save()
            Next
            Return tmpq
        End If
    End Function

    ''' <summary>
    ''' Each outer pass fills empty slots and replaces finished ones with the next security, then
    ''' spins until some slot reports state 0; once every security is assigned, a drain loop waits
    ''' for the rest.
    ''' </summary>
    Private Sub UpdateThreaded()
        Dim curr As Integer = 0
        ' With 3 threads and 2 securities na is 2; with no securities na is 0, both loops are
        ' skipped and the update ends at once.
        Dim na As Integer = Math.Min(MaxThreads, Stocks.Count)

        Dim UThreads(na - 1) As SUTC

        Try 'we may get a threadabortexception, in which case we should wait for all threads to finish

            'we need to start threads on all the securities

            Do While curr < Stocks.Count
                For i As Integer = 0 To na - 1
                    If UThreads(i) Is Nothing Then ' make sure we always have na running threads
                        If curr < Stocks.Count Then
                            SecUpd(i) = Stocks.Item(curr).symbol
                            UThreads(i) = New SUTC(Stocks.Item(curr), DefaultService, AdjustSplits, Use20Minutes)
                            UThreads(i).Thread.Priority = Threading.ThreadPriority.BelowNormal
                            UThreads(i).Thread.IsBackground = True
                            UThreads(i).Thread.Start()
                            curr += 1
                        End If
                    ElseIf UThreads(i).UpdateState = 0 Then
                        If curr < Stocks.Count Then
                            Threading.Interlocked.Exchange(UCount, UCount + UThreads(i).UpdateCount) ' 0 unless it finished after the poll
                            SecUpd(i) = Stocks.Item(curr).symbol
                            UThreads(i) = New SUTC(Stocks.Item(curr), DefaultService, AdjustSplits, Use20Minutes)
                            UThreads(i).Thread.Priority = Threading.ThreadPriority.BelowNormal
                            UThreads(i).Thread.IsBackground = True
                            UThreads(i).Thread.Start()
                            curr += 1
                        End If
                    End If
                Next

                ' Busy-waits without sleeping; a finished slot adds to UDone and UCount here and
                ' is replaced on the next pass while securities remain.
                Dim poll As Boolean = True
                Do While poll
                    For tU As Integer = 0 To na - 1
                        If UThreads(tU).UpdateState = 0 Then
                            poll = False
                            SecUpd(tU) = ""
                            Threading.Interlocked.Increment(UDone)
                            Threading.Interlocked.Exchange(UCount, UCount + UThreads(tU).UpdateCount)
                            UThreads(tU).UpdateCount = 0 ' counted: the drain below must not add it again
                        End If
                    Next
                Loop
            Loop

            ' z is the total before draining; each pass recounts x as slots not yet at state 0 and
            ' y as their uncounted quotes, so with 10 securities and one slot running UDone is 9.
            Dim x As Integer = na, y As Integer = 0, z As Integer = UCount
            While x > 0 'while more then one loop is working
                x = na
                y = 0
                For i As Integer = 0 To na - 1
                    If UThreads(i).UpdateState = 0 Then
                        SecUpd(i) = ""
                        x -= 1
                        y += UThreads(i).UpdateCount
                    End If
                Next
                Threading.Interlocked.Exchange(UDone, (Stocks.Count - x))
                Threading.Interlocked.Exchange(UCount, z + y)
            End While
            URunning = False
        Catch ex As Threading.ThreadAbortException

            Dim x As Integer = na, y As Integer = 0, z As Integer = UCount
            While x > 0 'while more then one loop is working
                x = na
                y = 0
                For i As Integer = 0 To na - 1
                    If UThreads(i).UpdateState = 0 Then
                        SecUpd(i) = ""
                        x -= 1
                        y += UThreads(i).UpdateCount
                    End If
                Next
                Threading.Interlocked.Exchange(UDone, (Stocks.Count - x))
                Threading.Interlocked.Exchange(UCount, z + y)
            End While

        End Try

    End Sub

End Class
