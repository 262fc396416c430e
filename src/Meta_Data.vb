' Keeps a local store of securities data current from downloaded exchange files, with each button
' handler doing one stage of the work. The list files, history archive, daily bhav files and index
' data land in the system directory, in TMPPath and in the folders under MetaDataPath. Later
' stages then read those files back to rename, create, move, update and re-sort securities through
' MLReader and MLWriter. The stages share state only through module-level variables (file paths,
' TMPPath, MetaDataPath, vMDFolderPath, the inet* flags) and the files they leave on disk.
' CalledFromFrmMain selects the data folder in Button7 and Button8 and suppresses the final "Done"
' message boxes when frmMain drives the stages. Option Compare Text makes =, <> and Like on
' strings case-insensitive throughout this file.
Option Compare Text

Imports System.IO
Imports System.IO.File
Imports System.Text
Imports Ionic.Zip
Imports ADODB.CursorTypeEnum
Imports ADODB.CursorLocationEnum
Imports ADODB.LockTypeEnum
Imports ADODB.DataTypeEnum

''' <summary>
''' Handlers can be run one by one from the form's buttons or called directly, since all of them
''' except Button9_Click are Public; lstToBeDeleted and lstSymbolsNotUpdated are filled or cleared
''' by more than one handler.
''' </summary>
Public Class Meta_Data

    ''' <summary>
    ''' Button8_Click appends one Portfolio per folder it tidies and then reads that one back
    ''' through PfG.Count - 1. This class never removes entries, so the group keeps growing for as
    ''' long as the form instance lives.
    ''' </summary>
    Private PfG As New PortfolioGroup
    ''' <summary>
    ''' Holds the Portfolio most recently built by Button8_Click until it is added to PfG.
    ''' </summary>
    Private objPortfolio As Portfolio


    ''' <summary>
    ''' Read only by Mainxx.
    ''' </summary>
    Private Const FILE_NAME As String = "http://www.nseindia.com/content/indices/histdata/NIFTY MIDCAP 5019-07-2008-27-08-2008.csv"

    Public Sub New()
        InitializeComponent()
        ' Button2_Click has no Handles clause, so this line is the only thing wiring it to
        ' Button2; without it the button would do nothing when clicked.
        AddHandler Button2.Click, AddressOf Button2_Click
    End Sub

    ''' <summary>
    ''' Echoes the file named by FILE_NAME to the console line by line, and prints a message and
    ''' returns when File.Exists reports it missing.
    ''' </summary>
    Public Shared Sub Mainxx()
        If Not File.Exists(FILE_NAME) Then
            Console.WriteLine("{0} does not exist!", FILE_NAME)
            Return
        End If

        Dim fileStream As New FileStream(FILE_NAME, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim streamReader As New StreamReader(fileStream)
        ' Peek returns -1 once the stream is exhausted, so the loop ends right after the last line
        ' has been read.
        While streamReader.Peek() > -1
            Dim fileLine As String = streamReader.ReadLine()

            Console.WriteLine(fileLine)

        End While
        ' Closing the StreamReader also closes the FileStream it wraps.
        streamReader.Close()
    End Sub

#Region "Download List Files"
    ''' <summary>
    ''' Extracts only those entries whose resolved full path falls inside targetFolder; any other
    ''' entry is skipped without a message. action decides what happens when a file of the same name
    ''' already exists.
    ''' </summary>
    Private Shared Sub ExtractEntriesInto(ByVal zip As ZipFile, ByVal targetFolder As String, ByVal action As ExtractExistingFileAction)
        Dim basePath As String = Path.GetFullPath(targetFolder)
        ' The trailing separator makes the prefix test below exact: without it, a base of C:\tmp
        ' would also accept C:\tmp2\x.csv, because that string starts with C:\tmp.
        If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            basePath &= Path.DirectorySeparatorChar
        End If
        For Each entry As ZipEntry In zip
            ' GetFullPath collapses any ".." parts. An entry named ..\a.csv therefore resolves to
            ' the parent of basePath and fails the StartsWith test below.
            Dim entryPath As String = Path.GetFullPath(Path.Combine(basePath, entry.FileName))
            ' Windows paths are case-insensitive, so the prefix check ignores case.
            If entryPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
                entry.Extract(targetFolder, action)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closing the form deletes the four downloaded list files through Button3_Click. If
    ''' CalledFromFrmMain is False, that also shows its "Done" box.
    ''' </summary>
    Private Sub Meta_Data_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call Button3_Click(sender, e)
    End Sub

    Private Sub Meta_Data_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim regMetaDaata As New METALIBLib.MLRegistration
        Call regMetaDaata.SetRegistrationInfo("Sample User", "YOUR_METALIB_LICENSE_KEY")
        ' Makes this form owned by frmMain, so it stays above and minimises with the main window.
        Me.Owner = frmMain
        ' Button6's index requests are taken by frmUpdateSecurities' Timer3.
        frmUpdateSecurities.Timer3.Start()
    End Sub

    ''' <summary>
    ''' Downloads every list file and the zipped history archive in turn. Each failed download only
    ''' adds the file's name to lstListFilesNOTDownloaded, and the remaining downloads still run.
    ''' </summary>
    Public Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'PROGRESS : Downloading Security Details...
        TextMain = ""
        TextSub = ""
        TextCenter = "Downloading Security Details..."
        Dim SubDir As String
        Dim ManHistFilesPath As String
        Dim strSys As New System.Text.StringBuilder(MAX_PATH)
        Dim LocalFileName As String
        Dim LocalFileNameMDU2 As String

        ' The MAX_PATH buffer receives the system directory. mdsi.dat, mdu2.dat and the mdsg
        ' folder are all kept there.
        Call GetSystemDirectory(strSys, MAX_PATH)
        ' mdsi.dat and mdu2.dat are saved under fixed names in the system directory, whatever the
        ' names of the files downloaded.
        LocalFileName = strSys.ToString & "\" & "mdsi.dat"

        If DownloadFileFromWeb("https://downloads.example/download/mdsi.csv", LocalFileName, False) = False Then
            lstListFilesNOTDownloaded.Items.Add("mdsi.dat")
        End If

        LocalFileNameMDU2 = strSys.ToString & "\" & "mdu2.dat"

        If DownloadFileFromWeb("https://downloads.example/download/mdu2.csv", LocalFileNameMDU2, False) = False Then
            lstListFilesNOTDownloaded.Items.Add("mdu2.dat")
        End If

        ' Called before the four downloads below, which read NSEEquityList, NSENiftyList,
        ' NSEChangeInSymbol, NSEChangeInName and their matching File* paths.
        Call UpdateNSEURLs()

        If DownloadFileFromWeb(NSEEquityList, FileEquityList, False) = False Then
            lstListFilesNOTDownloaded.Items.Add("EQUITY_L.csv")
        End If

        If DownloadFileFromWeb(NSENiftyList, FileNiftyList, False) = False Then
            lstListFilesNOTDownloaded.Items.Add("ind_niftylist.csv")
        End If

        If DownloadFileFromWeb(NSEChangeInSymbol, FileChangeInSymbol, False) = False Then
            lstListFilesNOTDownloaded.Items.Add("symbolchange.csv")
        End If

        If DownloadFileFromWeb(NSEChangeInName, FileChangeInName, False) = False Then
            lstListFilesNOTDownloaded.Items.Add("namechange.csv")
        End If

        ' Runs after EQUITY_L.csv has been fetched into FileEquityList, and only when it was.
        If My.Computer.FileSystem.FileExists(FileEquityList) Then Call UpdateMappingTableWithEquityList()

        ' The mdsg folder is created up front, because the history entries are extracted into it
        ' below.
        SubDir = strSys.ToString & "\mdsg"

        If My.Computer.FileSystem.DirectoryExists(SubDir) = False Then
            Call My.Computer.FileSystem.CreateDirectory(SubDir)
        End If

        'Download the zipped history files
        ManHistFilesPath = My.Computer.FileSystem.SpecialDirectories.Temp & "\mdsg.dat"
        ' A failed download is listed like the files above, and there is then no archive to read.
        If DownloadFileFromWeb("https://downloads.example/download/mdsg/mdsg.zip", ManHistFilesPath, False) = False Then
            lstListFilesNOTDownloaded.Items.Add("mdsg.dat")
            GoTo HistFilesDone
        End If
        ' The archive is read from the temp folder; the mdsg.dat copy there is left in place after
        ' extraction.
        Dim zip As ZipFile = ZipFile.Read(ManHistFilesPath)

        ' OverwriteSilently replaces any history file already in the mdsg folder with the
        ' archive's copy.
        ExtractEntriesInto(zip, strSys.ToString & "\mdsg\", _
                ExtractExistingFileAction.OverwriteSilently)

        ' Dispose releases the handle on mdsg.dat, so the next run can download over it.
        zip.Dispose()
        zip = Nothing

' Reached either after extraction or straight from a failed archive download; both paths end with
' the same status text.
HistFilesDone:
        TextCenter = "Done..."
        ' Keeps "Done..." visible for one second before the status text is cleared.
        Sleep(1000)
        TextCenter = ""

        ' The message box appears only when the form is used on its own; when driven by frmMain
        ' the stage finishes silently.
        If CalledFromFrmMain = False Then
            MsgBox("Done", MsgBoxStyle.OkOnly)
        End If

    End Sub
#End Region

#Region "Update Change in Names and Symbol in Meta-Data Files"
    ''' <summary>
    ''' Applies the downloaded name-change file first and the symbol-change file second. Each is
    ''' applied only if Button1 left it on disk.
    ''' </summary>
    Public Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Emptied at the start of each run; Button9_Click later deletes whatever entries the list
        ' holds.
        lstToBeDeleted.Items.Clear()
        Dim FSO As Microsoft.VisualBasic.MyServices.FileSystemProxy
        FSO = My.Computer.FileSystem

        TextMain = ""
        TextSub = ""
        TextCenter = ""
        TextCenter = ""
        TextCenter = "Looking for and Updating Security Name Change, if any..."
        ' Lets the form repaint the new status text before the long update starts.
        My.Application.DoEvents()

        If FSO.FileExists(FileChangeInName) Then
            ' "N" selects name-change handling in UpdateSymbolOrName, and "S" below selects symbol
            ' changes.
            Call UpdateSymbolOrName(FileChangeInName, "N")
        End If

        TextCenter = "Done..."
        Sleep(1000)

        TextCenter = "Looking for and Updating Security Symbol Change, if any..."
        My.Application.DoEvents()
        If FSO.FileExists(FileChangeInSymbol) Then
            Call UpdateSymbolOrName(FileChangeInSymbol, "S")
        End If

        TextCenter = "Done..."
        Sleep(1000)
        TextCenter = ""

        FSO = Nothing

        If CalledFromFrmMain = False Then
            MsgBox("Done", MsgBoxStyle.OkOnly)
        End If

    End Sub

    ''' <summary>
    ''' Moves securities to and from the NIFTY folder: one no longer in the downloaded NIFTY list
    ''' goes back to its A-Z folder, one new to the list comes into NIFTY.
    ''' </summary>
    Public Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TextMain = ""
        TextSub = ""
        TextCenter = "Moving Securities To and From NIFTY Folder..."
        lstNIFTYList.Items.Clear()
        lstNIFTYFolder.Items.Clear()
        lstMoveFromNIFTY.Items.Clear()
        lstMoveToNIFTY.Items.Clear()
        ' NIFTY securities live in their own folder under MetaDataPath\NSE; all other securities
        ' sit in folders chosen by GetToSecurityPath.
        Dim NiftyFolder As String = MetaDataPath & "\NSE\NIFTY"
        ' Maps upper-cased symbol to security name from both sources. A symbol found in the folder
        ' overwrites the name taken from the list file, since the folder is read second.
        Dim SecNames As New Dictionary(Of String, String)

        If My.Computer.FileSystem.FileExists(FileNiftyList) Then
            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FileNiftyList)
                MyReader.TextFieldType = FileIO.FieldType.Delimited
                MyReader.SetDelimiters(",")
                Dim currentRow As String()
                While Not MyReader.EndOfData
                    Try
                        ' For a row such as "Abc Ltd,Banks, abc ,EQ,..." the symbol stored is
                        ' "ABC" and the name is "Abc Ltd".
                        currentRow = MyReader.ReadFields()
                        ' Company Name, Industry, Symbol, Series, ISIN Code; the header row is skipped.
                        If currentRow.Length >= 3 AndAlso Trim(currentRow(2)).ToUpper <> "SYMBOL" Then
                            lstNIFTYList.Items.Add(Trim(currentRow(2)).ToUpper)
                            ' Indexing the dictionary by key adds or replaces the entry, so a
                            ' symbol repeated in the file leaves no error and keeps its last name.
                            SecNames(Trim(currentRow(2)).ToUpper) = Trim(currentRow(0))
                        End If
                    Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    End Try
                End While
            End Using
        End If

        Dim MLR As New METALIBLib.MLReader
        MLR.OpenDirectory(NiftyFolder)
        ' Reads master records one at a time until the reader reports none left; an empty folder
        ' adds nothing.
        Do Until MLR.iMaRecordsLeft <= 0
            MLR.ReadMaster()
            lstNIFTYFolder.Items.Add(Trim(MLR.sMaSecSymbol).ToUpper)
            SecNames(Trim(MLR.sMaSecSymbol).ToUpper) = Trim(MLR.sMaSecName)
        Loop
        MLR.CloseDirectory()

        ' An empty list means the NIFTY list was not downloaded: nothing is moved.
        If lstNIFTYList.Items.Count > 0 Then
            ' Both lists hold upper-cased, trimmed symbols, so Contains compares like with like.
            ' Example: folder {A, B} and list {B, C} give A to move out and C to move in.
            For Each SSymbol As String In lstNIFTYFolder.Items
                If Not lstNIFTYList.Items.Contains(SSymbol) Then lstMoveFromNIFTY.Items.Add(SSymbol)
            Next
            For Each SSymbol As String In lstNIFTYList.Items
                If Not lstNIFTYFolder.Items.Contains(SSymbol) Then lstMoveToNIFTY.Items.Add(SSymbol)
            Next
        End If

        For Each SSymbol As String In lstMoveFromNIFTY.Items
            TextSub = SecNames(SSymbol)
            ' The target folder is chosen from the first character of the security's name; a name
            ' beginning "Zeta" goes to GetToSecurityPath("Z").
            MoveSecurity(SSymbol, SecNames(SSymbol), NiftyFolder, GetToSecurityPath(Mid(SecNames(SSymbol), 1, 1)))
        Next
        For Each SSymbol As String In lstMoveToNIFTY.Items
            ' An empty result from FindSecuritySymbol means no folder holds the symbol. That
            ' symbol is skipped, so this step never creates securities.
            Dim FromFolder As String = FindSecuritySymbol(SSymbol)
            If FromFolder <> "" Then
                TextSub = SecNames(SSymbol)
                MoveSecurity(SSymbol, SecNames(SSymbol), FromFolder, NiftyFolder)
            End If
        Next

        TextSub = ""
        TextCenter = "Done..."
        Sleep(1000)
        TextCenter = ""

        If CalledFromFrmMain = False Then
            MsgBox("Done", MsgBoxStyle.OkOnly)
        End If
    End Sub

    ''' <summary>
    ''' Deletes only the four list files at the File* paths; mdsi.dat, mdu2.dat, the mdsg folder and
    ''' the temp archive are not touched.
    ''' </summary>
    Public Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Delete Downloaded Files
        Dim FSO As Microsoft.VisualBasic.MyServices.FileSystemProxy

        FSO = My.Computer.FileSystem

        If FSO.FileExists(FileEquityList) Then
            FSO.DeleteFile(FileEquityList)
        End If
        ' Lets the window process messages between deletions, so it stays responsive.
        My.Application.DoEvents()
        If FSO.FileExists(FileNiftyList) Then
            FSO.DeleteFile(FileNiftyList)
        End If
        My.Application.DoEvents()
        If FSO.FileExists(FileChangeInName) Then
            FSO.DeleteFile(FileChangeInName)
        End If
        My.Application.DoEvents()
        If FSO.FileExists(FileChangeInSymbol) Then
            FSO.DeleteFile(FileChangeInSymbol)
        End If
        My.Application.DoEvents()
        FSO = Nothing


        If CalledFromFrmMain = False Then
            MsgBox("Done", MsgBoxStyle.OkOnly)
        End If

    End Sub

    ''' <summary>
    ''' Creates a security for each newly listed equity in FileEquityList that no folder holds yet,
    ''' and records its symbol in lstSymbolsNotUpdated.
    ''' </summary>
    Public Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim iLineNo As Integer = 0
        Dim NSymbol As String = ""
        Dim NCompanyName As String = ""
        Dim NSeries As String = ""
        Dim NDateOfListing As String = ""
        Dim NPaidUpValue As String = ""
        Dim NMarketLot As String = ""
        Dim NISIN As String = ""
        Dim NFaceValue As String = ""

        Using MyReader As New _
                Microsoft.VisualBasic.FileIO.TextFieldParser(FileEquityList)
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()
            Dim currentField As String

            'Loop through all the lines in the file. 
            'Corrupt lines are skipped. 
            While Not MyReader.EndOfData
                Try
                    iLineNo = MyReader.LineNumber()
                    currentRow = MyReader.ReadFields()
                    Dim iFieldNo As Integer = 1
                    'Loop through the fields in the line. 
                    For Each currentField In currentRow
                        ' Fields are matched by position, counting from 1 in the file's column
                        ' order: symbol, company name, series, listing date and so on.
                        Select Case iFieldNo
                            Case 1  'Symbol
                                NSymbol = ""
                                NSymbol = currentField
                            Case 2  'Company Name
                                NCompanyName = ""
                                NCompanyName = currentField
                            Case 3  'Series
                                NSeries = ""
                                NSeries = currentField
                            Case 4  'DateofListing
                                NDateOfListing = ""
                                NDateOfListing = currentField
                            Case 5  'PaidUpValue
                                NPaidUpValue = ""
                                NPaidUpValue = currentField
                            Case 6  'MarketLot
                                NMarketLot = ""
                                NMarketLot = currentField
                            Case 7  'ISIN
                                NISIN = ""
                                NISIN = currentField
                            Case 8  'FaceValue
                                NFaceValue = ""
                                NFaceValue = currentField
                        End Select
                        iFieldNo = iFieldNo + 1
                        If iFieldNo = 8 Then
                            Exit For
                        End If
                    Next
                    ' The header row is still parsed above; this skip only keeps it out of the
                    ' checks below.
                    If iLineNo = 1 Then
                        Continue While
                    End If
                    ' Only listings after 01-JAN-2009 are considered.
                    If Convert.ToDateTime(NDateOfListing) > Convert.ToDateTime("01-JAN-2009") Then
                        ' Only ISINs whose first three characters are INE pass; the test ignores
                        ' case because of ToUpper.
                        If Mid(NISIN.ToUpper, 1, 3) = "INE" Then
                            ' VB's And and Or do not short-circuit, so FindSecuritySymbol runs for
                            ' every row that reaches this test. A security is created only when no
                            ' folder holds the symbol and the series is EQ or BE.
                            If FindSecuritySymbol(NSymbol) = "" And _
                                (NSeries.ToUpper = "EQ" Or _
                                NSeries.ToUpper = "BE") Then
                                Call CreateNEWSecurity(NSymbol, NCompanyName, NDateOfListing)
                                ' Marks the new symbol so a later stage can tell it has no price
                                ' data yet.
                                lstSymbolsNotUpdated.Items.Add(NSymbol)
                            End If
                        End If
                    End If
                    My.Application.DoEvents()
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                End Try
            End While
        End Using
        If CalledFromFrmMain = False Then
            MsgBox("Done", MsgBoxStyle.OkOnly)
        End If
    End Sub
#End Region

#Region "Download EOD Data from NSE and Update Meta-Data Files"
    ''' <summary>
    ''' For each index security in the INDICES folder, requests data from five days before its last
    ''' stored day up to today. The request is made through shared variables, and every index that
    ''' fails is collected for a single summary message.
    ''' </summary>
    Public Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'PROGRESS : Downloading Indices Details...
        TextMain = ""
        TextSub = ""
        TextCenter = "Downloading Indices Details..."
        Dim MessageToShow As String
        Dim MLR As METALIBLib.MLReader
        Dim sFolderPath As String
        Dim sSecurityName As String
        Dim sFromDate As String
        Dim sToDate As Date
        Dim iCounter As Integer
        Dim sToDateS As String


        ' Cleared per run, so the summary lists only this run's failures.
        lstIndicesNOTDownloaded.Items.Clear()


        MLR = New METALIBLib.MLReader

        sFolderPath = MetaDataPath & "\NSE\INDICES"

        With MLR
            .OpenDirectory(sFolderPath)
            ' One pass per master record; the reader advances through the folder's master list on
            ' each ReadMaster.
            Do Until .iMaRecordsLeft <= 0
                .ReadMaster()
                Label3.Text = .sMaSecName
                My.Application.DoEvents()
                sSecurityName = .sMaSecName
                .OpenSecurityByName(.sMaSecName)
                .SeekToEnd()
                ' SeekToEnd then Seek(-1) positions on the last stored day, so ReadDay loads the
                ' latest date.
                .Seek(-1)
                .ReadDay()
                ' iSeDate is read as yyyymmdd digits: characters 1-4 give the year, 5-6 the month
                ' (turned into a month name by MonthInWords) and 7-8 the day.
                sToDate = Convert.ToDateTime(Mid(.iSeDate, 7, 2) & "-" & MonthInWords(Mid(.iSeDate, 5, 2)) & "-" & Mid(.iSeDate, 1, 4))
                ' Starting five days back means the last few stored days are requested again, not
                ' only the days after them.
                sToDate = sToDate.AddDays(-5)
                .CloseSecurity()
                sFromDate = sToDate.Date
                sToDateS = Now.Date


                ' If the stored data runs more than five days past today, the start date is
                ' clamped to today.
                If sToDate.Date > Now.Date Then
                    sFromDate = Now.Date
                End If

                ' These shared variables form the request that Timer3 picks up. Both flags are
                ' reset before each index so that a previous index's result cannot end the wait
                ' early.
                inetSNM = sSecurityName
                inetFromDate = sFromDate
                inetToDate = sToDateS
                inetGetINDICESCompleted = False
                inetINDICESUpdated = False
                ' This loop ends only when inetGetINDICESCompleted is set True by frmUpdateSecurities'
                ' Timer3, on the window's thread (whose messages it processes when run from this form).
                Do Until inetGetINDICESCompleted = True
                    My.Application.DoEvents()
                Loop
                My.Application.DoEvents()
                ' A request that finished without setting inetINDICESUpdated counts as a failure
                ' for this index.
                If inetINDICESUpdated = False Then lstIndicesNOTDownloaded.Items.Add(sSecurityName)
            Loop
            .CloseDirectory()


            If lstIndicesNOTDownloaded.Items.Count > 0 Then
                MessageToShow = ""
                ' Only the wording changes with the count; one failure uses "Indice", more than
                ' one use "Indices".
                If lstIndicesNOTDownloaded.Items.Count = 1 Then
                    MessageToShow = "Following Indice Could NOT be Downloaded and Updated            " & vbCrLf & vbCrLf
                Else
                    MessageToShow = "Following Indices Could NOT be Downloaded and Updated            " & vbCrLf & vbCrLf
                End If
                For iCounter = 0 To lstIndicesNOTDownloaded.Items.Count - 1
                    MessageToShow = MessageToShow & "                     " & _
                                    "•   " & _
                                    lstIndicesNOTDownloaded.Items.Item(iCounter) & _
                                        vbCrLf
                Next iCounter
                MessageToShow = MessageToShow & vbCrLf & _
                    "                     Please Try again Later" & vbCrLf
                MsgBox(MessageToShow, MsgBoxStyle.Critical, "Meta-Data®")
            End If

            TextMain = ""
            TextSub = ""
            TextCenter = "Done..."
            Sleep(1000)
            TextCenter = ""

            If CalledFromFrmMain = False Then
                MsgBox("Done", MsgBoxStyle.OkOnly)
            End If

        End With

    End Sub
#End Region

#Region "Download Daywise CM Data for each day from last updated day"
    ''' <summary>
    ''' Downloads one exchange daily file per calendar day after the last update date, up to and
    ''' including today. Each file is stored in TMPPath as NSEddMONyyyy, the name Button8_Click
    ''' looks for.
    ''' </summary>
    Public Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim iCounter As Integer
        Dim daDifference As Integer
        Dim dtDTFromDate As Date
        Dim DateToGET As Date
        Dim DownloadURL As String
        Dim DownloadFilePath As String
        Dim DownloadFileName As String
        Dim bHolidayOrWeekEnd As Boolean
        Dim DownloadZipFilePath As String
        Dim zip As ZipFile
        'PROGRESS : Downloading CM Data...
        TextMain = ""
        TextSub = ""
        TextCenter = ""
        ' The last update date is read from MetaDataPath when run from this form and from
        ' vMDFolderPath when frmMain drives the stage.
        If CalledFromFrmMain = False Then
            dtDTFromDate = Convert.ToDateTime(GetLastUpdationDateFromDATfile(MetaDataPath))
        Else
            dtDTFromDate = GetLastUpdationDateFromDATfile(vMDFolderPath)
        End If

        ' If the last update was three days ago, daDifference is 3 and the loop fetches the next
        ' three days, today included; zero or a negative value runs no iterations.
        daDifference = DateDiff(DateInterval.Day, dtDTFromDate, Now.Date)
        My.Application.DoEvents()
        lstNotDownloadedDates.Items.Clear()
        For iCounter = 1 To daDifference
            DateToGET = DateAdd(DateInterval.Day, iCounter, dtDTFromDate)
            TextMain = "Downloading NSE EOD Data..."
            TextSub = "for " & Format(DateToGET, "dd-MMM-yyyy")
            bHolidayOrWeekEnd = False

            'Saturday, Sunday : WeekEnd
            bHolidayOrWeekEnd = False
            If DateToGET.DayOfWeek = DayOfWeek.Saturday Then
                bHolidayOrWeekEnd = True
            End If
            If DateToGET.DayOfWeek = DayOfWeek.Sunday Then
                bHolidayOrWeekEnd = True
            End If

            'DownloadFileName - Original file name on NSE Site
            'cmddMONyyyybhav.csv      (by default)
            DownloadFileName = "cm" & DateToGET.Day.ToString.PadLeft(2, "0") & _
                                Mid(MonthName(DateToGET.Month, False).ToUpper, 1, 3) & _
                                DateToGET.Year & _
                                "bhav.csv"

            'DownloadFilePath - Name the downloaded file gets in TMP folder
            'NSEddMONyyyy      (by default)
            DownloadFilePath = "NSE" & DateToGET.Day.ToString.PadLeft(2, "0") & _
                                Mid(MonthName(DateToGET.Month, False).ToUpper, 1, 3) & _
                                DateToGET.Year

            'DownloadZipFilePath - Path where file could be downloaded ( using WebClient Class)
            'TMP\NSEddMONyyyy
            DownloadZipFilePath = TMPPath & "\" & DownloadFilePath


            ' Example for the 5th day of March: DownloadFileName is cm05MAR plus the year plus
            ' bhav.csv, and the temp name is NSE05MAR plus the year.
            DownloadURL = NSECMDaywiseURL & DownloadFileName

            ' CSVORZIP picks between fetching the zipped daily file and fetching the CSV itself.
            If CSVORZIP = "ZIP" Then
                'PROGRESS : Downloading ZIP File
                If DownloadFileFromWeb(DownloadURL & ".zip", DownloadZipFilePath & ".zip", bHolidayOrWeekEnd) = False Then
                    lstNotDownloadedDates.Items.Add(DateToGET)
                End If
                'PROGRESS : Extracting ZIP File
                If My.Computer.FileSystem.FileExists(DownloadZipFilePath & ".zip") Then
                    zip = ZipFile.Read(DownloadZipFilePath & ".zip")

                    ' zip.ExtractExistingFile is the archive's own setting for files already
                    ' present in TMPPath.
                    ExtractEntriesInto(zip, TMPPath & "\", zip.ExtractExistingFile)

                    zip.Dispose()
                    zip = Nothing

                    My.Application.DoEvents()
                    ' Renames the extracted cmddMONyyyybhav.csv to the extension-less NSEddMONyyyy
                    ' name used by the CSV branch below, so Button8 finds both the same way.
                    My.Computer.FileSystem.RenameFile(TMPPath & "\" & DownloadFileName, DownloadFilePath)
                    My.Application.DoEvents()
                    ' A failed delete of the zip is passed over without a message.
                    On Error Resume Next
                    My.Computer.FileSystem.DeleteFile(DownloadZipFilePath & ".zip")
                    On Error GoTo 0
                    My.Application.DoEvents()
                End If
            Else
                ' In CSV mode the file is saved straight under the NSEddMONyyyy name, with no
                ' extraction step.
                If DownloadFileFromWeb(DownloadURL, DownloadZipFilePath, bHolidayOrWeekEnd) = False Then
                    lstNotDownloadedDates.Items.Add(DateToGET)
                End If
            End If
        Next iCounter

        TextMain = ""
        TextSub = ""
        TextCenter = "Done..."
        Sleep(1000)
        TextCenter = ""

        If CalledFromFrmMain = False Then
            MsgBox("Done", MsgBoxStyle.OkOnly)
        End If

    End Sub
#End Region


#Region "Update Master, Day Files using downloaded EOD Data"
    ''' <summary>
    ''' Applies each downloaded daily file in date order and then, if any was applied, tidies every
    ''' security in the A-Z subfolders and the NIFTY folder: it refreshes the name from the mapping
    ''' table, sorts, writes first and last dates, and deletes empty securities. The INDICES folder
    ''' is then tidied the same way, without the name step.
    ''' </summary>
    Public Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim objConnection As ADODB.Connection
        Dim dtLastUpdateDate As Date
        Dim iDayDiff As Integer
        Dim iCounter As Integer
        Dim dtDateToCheck As Date
        Dim dtNowDate As Date
        Dim sCMFilePath As String
        Dim sCMFileToCheck As String
        Dim sLastUpdationDate As String
        Dim bUpdated As Boolean
        Dim sDATFolderPath As String
        Dim sMDFolderPath As String
        Dim sDirPath As String
        Dim iSecurityCount As Integer
        Dim iSecurityCountN As Integer
        Dim objDirReader As METALIBLib.MLReader

        'A-Z folders
        Dim iSecCounter As Integer
        Dim sSymbol As String
        Dim sDBPath As String
        Dim sbSysDir As System.Text.StringBuilder
        Dim iFirstDate As Integer
        Dim iLastDate As Integer
        Dim iRecords As Integer
        Dim objReader As METALIBLib.MLReader
        Dim objWriter As METALIBLib.MLWriter
        Dim rsMapping As ADODB.Recordset
        Dim cmdMapping As ADODB.Command

        'NIFTY folder
        Dim iSecCounterN As Integer
        Dim sSymbolN As String
        Dim sDBPathN As String
        Dim sbSysDirN As System.Text.StringBuilder
        Dim iFirstDateN As Integer
        Dim iLastDateN As Integer
        Dim iRecordsN As Integer
        Dim objReaderN As METALIBLib.MLReader
        Dim objWriterN As METALIBLib.MLWriter
        Dim rsMappingN As ADODB.Recordset
        Dim cmdMappingN As ADODB.Command

        'INDICES folder
        Dim iSecCounterI As Integer
        Dim sSymbolI As String
        Dim iFirstDateI As Integer
        Dim iLastDateI As Integer
        Dim iRecordsI As Integer
        Dim objReaderI As METALIBLib.MLReader
        Dim objWriterI As METALIBLib.MLWriter

        'PROGRESS : Updating Security Data

        'Create a New Instance of ADODB Connection
        objConnection = New ADODB.Connection

        bUpdated = False
        ' The start date is always read from MetaDataPath here, whichever caller runs this stage.
        dtLastUpdateDate = Convert.ToDateTime(GetLastUpdationDateFromDATfile(MetaDataPath))

        dtNowDate = Now.Date

        ' Both loops below cover the same days as Button7_Click: from the day after the last
        ' update through today.
        iDayDiff = DateDiff(DateInterval.Day, dtLastUpdateDate, Now.Date)
        '
        'Loop through all days from last updated date to today

        For iCounter = 1 To iDayDiff
            'Current Last updated date + daywise count
            dtDateToCheck = DateAdd(DateInterval.Day, iCounter, dtLastUpdateDate)

            'Create File Name, as Button7 saves it. (i.e. '/TMP/NSE' + ddMONyyyy (default) )
            sCMFileToCheck = TMPPath & "\NSE" & dtDateToCheck.Day.ToString.PadLeft(2, "0") & _
                        Mid(MonthName(dtDateToCheck.Month, False).ToUpper, 1, 3) & _
                        dtDateToCheck.Year
            ' After this loop, dtNowDate is the latest day with a NSEddMONyyyy file in TMPPath. If
            ' there is none, it stays today.
            If My.Computer.FileSystem.FileExists(sCMFileToCheck) Then
                dtNowDate = dtDateToCheck
            End If
        Next iCounter

        ' Days are applied in ascending order, and the last-update file is rewritten after each
        ' one. If a run stops part way, the stored date is the last day applied.
        For iCounter = 1 To iDayDiff
            'Current Last updated date + daywise count
            dtDateToCheck = DateAdd(DateInterval.Day, iCounter, dtLastUpdateDate)

            'Date string stored as last updation date
            sLastUpdationDate = Format(dtDateToCheck.Day, "00") & "-" & MonthInWords(Format(dtDateToCheck.Month, "00")) & "-" & dtDateToCheck.Year

            'Create File Name, as used by NSE. (i.e. '/TMP/NSE' + ddMONyyyy (default) )
            sCMFilePath = TMPPath & "\NSE" & dtDateToCheck.Day.ToString.PadLeft(2, "0") & _
                        Mid(MonthName(dtDateToCheck.Month, False).ToUpper, 1, 3) & _
                        dtDateToCheck.Year


            'Check whether file exists or not
            If My.Computer.FileSystem.FileExists(sCMFilePath) = True Then
                If CalledFromFrmMain = False Then
                    Label2.Text = Format(dtDateToCheck, "dd-MMM-yyyy")
                End If
                TextMain = "Updating Security Data for " & Format(dtDateToCheck, "dd-MMM-yyyy") & "..."
                lstSymbolsNotUpdated.Items.Clear()
                My.Application.DoEvents()
                ' The second argument is True only for the latest day that has a file, as found by
                ' the first loop.
                Call UpdateMSFilesWithDownloadedNSEData(sCMFilePath, (dtDateToCheck = dtNowDate))
                Call UpdateLastUpdationDateFile(sLastUpdationDate)
                sDATFolderPath = ""
                If CalledFromFrmMain = False Then
                    sDATFolderPath = MetaDataPath
                Else
                    sDATFolderPath = vMDFolderPath
                End If
                ' LSTUpdationDT is read back from the file just written, so it shows the date
                ' actually stored.
                LSTUpdationDT = Format(Convert.ToDateTime(GetLastUpdationDateFromDATfile(sDATFolderPath)), "dd-MMM-yyyy")
                My.Application.DoEvents()
                bUpdated = True
            End If
        Next iCounter

        ' A-Z and NIFTY are skipped when no NSE day file was found for any date in the range;
        ' INDICES, to which Step2 adds the index rows on every run, is always sorted.
        If bUpdated = True Then
            TextMain = "Optimizing DataBase..."
            sMDFolderPath = ""
            sDirPath = ""
            iSecurityCount = 0

            '''''''''''''''''''''''''''''''''''
            'A-Z folders
            '''''''''''''''''''''''''''''''''''
            For iCounter = 0 To My.Computer.FileSystem.GetDirectories(If(CalledFromFrmMain = False, MetaDataPath, vMDFolderPath) & "\NSE\A-Z").Count - 1
                If CalledFromFrmMain = False Then
                    sMDFolderPath = MetaDataPath
                Else
                    sMDFolderPath = vMDFolderPath
                End If
                sDirPath = My.Computer.FileSystem.GetDirectories(sMDFolderPath & "\NSE\A-Z")(iCounter)
                objDirReader = New METALIBLib.MLReader
                objDirReader.OpenDirectory(sDirPath)
                ' A folder the reader does not recognise as a data folder is closed and skipped
                ' before any Portfolio is built for it.
                If objDirReader.IsMetastockDirectory(sDirPath) = False Then
                    objDirReader.CloseDirectory()
                    Continue For
                End If
                objDirReader.CloseDirectory()
                objDirReader = Nothing
                objPortfolio = New Portfolio(sDirPath, True, False)
                PfG.add(objPortfolio)
                ' Highest security index in the Portfolio just added; a folder with no securities
                ' gives -1, and the inner loop then runs no iterations.
                iSecurityCount = PfG.Portfolio(PfG.Count - 1).SecurityCount - 1
                For iSecCounter = 0 To iSecurityCount
                    sSymbol = PfG.Portfolio(PfG.Count - 1).Security(iSecCounter).Symbol
                    Label1.Text = sDirPath
                    Label3.Text = sSymbol
                    TextSub = Trim(PfG.Portfolio(PfG.Count - 1).Security(iSecCounter).Name)
                    My.Application.DoEvents()
                    ' From here on, any runtime error in this method is ignored and execution
                    ' continues with the next statement, so one failing security does not stop the
                    ' folder loop.
                    On Error Resume Next
                    objReader = New METALIBLib.MLReader
                    objReader.OpenDirectory(sDirPath)
                    objReader.OpenSecurityBySymbol(sSymbol)
                    objReader.SeekToBegin()
                    objReader.ReadDay()
                    ' The first and last stored dates and the record count are captured with the
                    ' reader before the writer opens the same folder.
                    iFirstDate = objReader.iSeDate
                    My.Application.DoEvents()
                    objReader.SeekToEnd()
                    objReader.Seek(-1)
                    objReader.ReadDay()
                    iLastDate = objReader.iSeDate
                    My.Application.DoEvents()
                    iRecords = objReader.iMaRecords
                    objReader.CloseSecurity()
                    objReader.CloseDirectory()
                    objReader = Nothing
                    My.Application.DoEvents()
                    objWriter = New METALIBLib.MLWriter
                    objWriter.OpenDirectory(sDirPath)
                    sbSysDir = New System.Text.StringBuilder(MAX_PATH)
                    Call GetSystemDirectory(sbSysDir, MAX_PATH)
                    sDBPath = sbSysDir.ToString & "\winmd.dat"
                    objConnection.CursorLocation = adUseClient
                    ' The mapping database is the winmd.dat file in the system directory; the
                    ' connection is opened and closed again for every security.
                    objConnection.Open("Driver={Microsoft Access Driver (*.mdb)};PWD=YOUR_DB_PASSWORD;DBQ=" & sDBPath & "", "", "", -1)
                    rsMapping = New ADODB.Recordset
                    cmdMapping = New ADODB.Command
                    cmdMapping.ActiveConnection = objConnection
                    cmdMapping.CommandText = "select NAME from MAPPING where SYMBOL=? order by SYMBOL"
                    ' The symbol is passed as a parameter, so the name lookup takes no SQL text
                    ' from the data.
                    cmdMapping.Parameters.Append(cmdMapping.CreateParameter("SYMBOL", adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(sSymbol)))
                    rsMapping.Open(cmdMapping, , adOpenForwardOnly, adLockReadOnly, -1)
                    If Not rsMapping.EOF Then
                        ' The mapped name is trimmed and padded to 45 characters before it
                        ' replaces the stored name. A symbol with no mapping row keeps its current
                        ' name.
                        objWriter.ChangeSecurityRecord(sSymbol, Trim(CStr(rsMapping.Fields("NAME").Value)).PadRight(45), "-1")
                    End If
                    rsMapping.Close()
                    rsMapping = Nothing
                    objConnection.Close()
                    My.Application.DoEvents()
                    objWriter.OpenSecurityBySymbol(sSymbol)
                    objWriter.Sort()
                    objWriter.SortEx()
                    My.Application.DoEvents()
                    objWriter.CloseSecurity()
                    My.Application.DoEvents()
                    objWriter.OpenSecurityBySymbol(sSymbol)
                    ' Writes back the dates read before the sort, with the security reopened after
                    ' sorting.
                    objWriter.WriteFirstLastDate(iFirstDate, iLastDate)
                    My.Application.DoEvents()
                    objWriter.CloseSecurity()
                    My.Application.DoEvents()
                    objWriter.OpenSecurityBySymbol(sSymbol)
                    ' A security whose first date reads 19000000 while its last reads 0 is
                    ' deleted.
                    If iFirstDate = 19000000 And iLastDate = 0 Then
                        objWriter.DeleteSecurity(sSymbol)
                    End If
                    My.Application.DoEvents()
                    objWriter.CloseSecurity()
                    My.Application.DoEvents()
                    objWriter.OpenSecurityBySymbol(sSymbol)
                    ' A security with no records is deleted, even if the date test above did not
                    ' remove it.
                    If iRecords <= 0 Then
                        objWriter.DeleteSecurity(sSymbol)
                    End If
                    My.Application.DoEvents()
                    objWriter.CloseSecurity()
                    My.Application.DoEvents()
                    objWriter.CloseDirectory()
                    objWriter = Nothing
                    My.Application.DoEvents()
                Next iSecCounter
            Next iCounter

            '''''''''''''''''''''''''''''''''''
            'NIFTY folder
            '''''''''''''''''''''''''''''''''''
            sMDFolderPath = ""
            If CalledFromFrmMain = False Then
                sMDFolderPath = MetaDataPath
            Else
                sMDFolderPath = vMDFolderPath
            End If
            ' The same per-security steps as for the A-Z folders, applied to the single NIFTY
            ' folder.
            sDirPath = sMDFolderPath & "\NSE\NIFTY"
            objPortfolio = New Portfolio(sDirPath, True, False)
            PfG.add(objPortfolio)
            iSecurityCountN = PfG.Portfolio(PfG.Count - 1).SecurityCount - 1
            For iSecCounterN = 0 To iSecurityCountN
                sSymbolN = PfG.Portfolio(PfG.Count - 1).Security(iSecCounterN).Symbol
                Label1.Text = sDirPath
                Label3.Text = sSymbolN
                TextSub = Trim(PfG.Portfolio(PfG.Count - 1).Security(iSecCounterN).Name)
                My.Application.DoEvents()
                On Error Resume Next
                objReaderN = New METALIBLib.MLReader
                objReaderN.OpenDirectory(sDirPath)
                objReaderN.OpenSecurityBySymbol(sSymbolN)
                objReaderN.SeekToBegin()
                objReaderN.ReadDay()
                iFirstDateN = objReaderN.iSeDate
                My.Application.DoEvents()
                objReaderN.SeekToEnd()
                objReaderN.Seek(-1)
                objReaderN.ReadDay()
                iLastDateN = objReaderN.iSeDate
                My.Application.DoEvents()
                iRecordsN = objReaderN.iMaRecords
                objReaderN.CloseSecurity()
                objReaderN.CloseDirectory()
                objReaderN = Nothing
                My.Application.DoEvents()
                objWriterN = New METALIBLib.MLWriter
                objWriterN.OpenDirectory(sDirPath)
                sbSysDirN = New System.Text.StringBuilder(MAX_PATH)
                Call GetSystemDirectory(sbSysDirN, MAX_PATH)
                sDBPathN = sbSysDirN.ToString & "\winmd.dat"
                objConnection.CursorLocation = adUseClient
                objConnection.Open("Driver={Microsoft Access Driver (*.mdb)};PWD=YOUR_DB_PASSWORD;DBQ=" & sDBPathN & "", "", "", -1)
                rsMappingN = New ADODB.Recordset
                cmdMappingN = New ADODB.Command
                cmdMappingN.ActiveConnection = objConnection
                cmdMappingN.CommandText = "select NAME from MAPPING where SYMBOL=? order by SYMBOL"
                cmdMappingN.Parameters.Append(cmdMappingN.CreateParameter("SYMBOL", adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(sSymbolN)))
                rsMappingN.Open(cmdMappingN, , adOpenForwardOnly, adLockReadOnly, -1)
                If Not rsMappingN.EOF Then
                    objWriterN.ChangeSecurityRecord(sSymbolN, Trim(CStr(rsMappingN.Fields("NAME").Value)).PadRight(45), "-1")
                End If
                rsMappingN.Close()
                rsMappingN = Nothing
                objConnection.Close()
                My.Application.DoEvents()
                objWriterN.OpenSecurityBySymbol(sSymbolN)
                objWriterN.Sort()
                objWriterN.SortEx()
                My.Application.DoEvents()
                objWriterN.CloseSecurity()
                My.Application.DoEvents()
                objWriterN.OpenSecurityBySymbol(sSymbolN)
                objWriterN.WriteFirstLastDate(iFirstDateN, iLastDateN)
                My.Application.DoEvents()
                objWriterN.CloseSecurity()
                My.Application.DoEvents()
                objWriterN.OpenSecurityBySymbol(sSymbolN)
                If iFirstDateN = 19000000 And iLastDateN = 0 Then
                    objWriterN.DeleteSecurity(sSymbolN)
                End If
                My.Application.DoEvents()
                objWriterN.CloseSecurity()
                My.Application.DoEvents()
                objWriterN.OpenSecurityBySymbol(sSymbolN)
                If iRecordsN <= 0 Then
                    objWriterN.DeleteSecurity(sSymbolN)
                End If
                My.Application.DoEvents()
                objWriterN.CloseSecurity()
                My.Application.DoEvents()
                objWriterN.CloseDirectory()
                objWriterN = Nothing
                My.Application.DoEvents()
            Next iSecCounterN
        End If

            '''''''''''''''''''''''''''''''''''
            'INDICES folder
            '''''''''''''''''''''''''''''''''''
            sMDFolderPath = ""
            If CalledFromFrmMain = False Then
                sMDFolderPath = MetaDataPath
            Else
                sMDFolderPath = vMDFolderPath
            End If
            ' Index securities get the sort, date and delete steps, but no name lookup in the
            ' mapping table.
            sDirPath = sMDFolderPath & "\NSE\INDICES"
            objPortfolio = New Portfolio(sDirPath, True, False)
            PfG.add(objPortfolio)
            iSecurityCount = PfG.Portfolio(PfG.Count - 1).SecurityCount - 1
            For iSecCounterI = 0 To iSecurityCount
                sSymbolI = PfG.Portfolio(PfG.Count - 1).Security(iSecCounterI).Symbol
                Label1.Text = sDirPath
                Label3.Text = sSymbolI
                TextSub = Trim(PfG.Portfolio(PfG.Count - 1).Security(iSecCounterI).Name)
                My.Application.DoEvents()
                On Error Resume Next
                objReaderI = New METALIBLib.MLReader
                objReaderI.OpenDirectory(sDirPath)
                objReaderI.OpenSecurityBySymbol(sSymbolI)
                objReaderI.SeekToBegin()
                objReaderI.ReadDay()
                iFirstDateI = objReaderI.iSeDate
                My.Application.DoEvents()
                objReaderI.SeekToEnd()
                objReaderI.Seek(-1)
                objReaderI.ReadDay()
                iLastDateI = objReaderI.iSeDate
                My.Application.DoEvents()
                iRecordsI = objReaderI.iMaRecords
                objReaderI.CloseSecurity()
                objReaderI.CloseDirectory()
                objReaderI = Nothing
                My.Application.DoEvents()
                objWriterI = New METALIBLib.MLWriter
                objWriterI.OpenDirectory(sDirPath)
                My.Application.DoEvents()
                objWriterI.OpenSecurityBySymbol(sSymbolI)
                objWriterI.Sort()
                objWriterI.SortEx()
                My.Application.DoEvents()
                objWriterI.CloseSecurity()
                My.Application.DoEvents()
                objWriterI.OpenSecurityBySymbol(sSymbolI)
                objWriterI.WriteFirstLastDate(iFirstDateI, iLastDateI)
                My.Application.DoEvents()
                objWriterI.CloseSecurity()
                My.Application.DoEvents()
                objWriterI.OpenSecurityBySymbol(sSymbolI)
                If iFirstDateI = 19000000 And iLastDateI = 0 Then
                    objWriterI.DeleteSecurity(sSymbolI)
                End If
                My.Application.DoEvents()
                objWriterI.CloseSecurity()
                My.Application.DoEvents()
                objWriterI.OpenSecurityBySymbol(sSymbolI)
                If iRecordsI <= 0 Then
                    objWriterI.DeleteSecurity(sSymbolI)
                End If
                My.Application.DoEvents()
                objWriterI.CloseSecurity()
                My.Application.DoEvents()
                objWriterI.CloseDirectory()
                objWriterI = Nothing
                My.Application.DoEvents()
            Next iSecCounterI

        TextMain = ""
        TextSub = ""
        TextCenter = "Done..."
        ' Set on every run that reaches this point, whether or not any daily file was applied.
        FullUpdationCompleted = True
        Sleep(1000)
        TextCenter = ""

        If CalledFromFrmMain = False Then
            MsgBox("Done", MsgBoxStyle.OkOnly)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Deletes each security listed in lstToBeDeleted. Every entry holds the symbol in its first 14
    ''' characters and the folder path from character 15 on.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim MLW As METALIBLib.MLWriter
        Dim ixCounter As Integer


        For ixCounter = 0 To lstToBeDeleted.Items.Count - 1

            ' An entry whose folder or security cannot be opened is passed over, and the loop
            ' moves on to the next entry.
            On Error Resume Next
            MLW = New METALIBLib.MLWriter
            ' Example: for an entry "ABC" plus 11 spaces followed by a folder path, this opens the
            ' trimmed folder path.
            Call MLW.OpenDirectory(Trim(Mid(lstToBeDeleted.Items.Item(ixCounter), 15, Len(lstToBeDeleted.Items.Item(ixCounter)))))
            ' Deletion is tried with the symbol padded to 14 characters and again trimmed, so a
            ' stored symbol in either form is removed.
            Call MLW.DeleteSecurity(Trim(Mid(lstToBeDeleted.Items.Item(ixCounter), 1, 14)).PadRight(14)) 'BOSCHLTD
            Call MLW.DeleteSecurity(Trim(Mid(lstToBeDeleted.Items.Item(ixCounter), 1, 14))) 'BOSCHLTD
            Call MLW.CloseDirectory()

            My.Application.DoEvents()
        Next ixCounter

    End Sub


End Class
