Option Compare Text


Imports METALIBLib
Imports Microsoft.VisualBasic.FileIO


Partial Module Module1

    ''' <summary>
    ''' Filled by OpenWebConnection from the database server's getdate() once a connection succeeds,
    ''' so it follows the server's clock rather than the local one; it keeps its old value when a
    ''' connection attempt fails.
    ''' </summary>
    Public ServerDate As Date

    Public AllowReRegistration As Boolean = False

    ''' <summary>
    ''' The module-level ADODB connection; CheckStatusOfWINMD declares a local CON of its own, which
    ''' hides this field inside that method.
    ''' </summary>
    Public CON As ADODB.Connection
    ''' <summary>
    ''' Opened by OpenWebConnection and then shared: CheckForNewMessage and CheckForNewVersionOfEXE
    ''' query through it and expect it to be open already. OpenWebConnection closes it and sets it
    ''' to Nothing when JustChekingInternetConnection is True, and CheckForNewMessage closes it at
    ''' its end.
    ''' </summary>
    Public WEBCon As ADODB.Connection

    Private PfG As New PortfolioGroup
    ''' <summary>
    ''' Set to Nothing at the end of UpdateIndicesData; nothing else in this module assigns it.
    ''' </summary>
    Private CurrentPortfolio As Portfolio

    ''' <summary>
    ''' Declared As String, so the False and True assigned here and in CheckForNewVersionOfEXE are
    ''' stored as the text "False" or "True" through VB's implicit conversion.
    ''' </summary>
    Public NewVersionFoundOnWeb As String = False
    ''' <summary>
    ''' CheckForNewVersionOfEXE fills this with the trimmed server version, and DownloadNewUpdates
    ''' writes it to the registry after replacing the executable, so it must be set before that
    ''' call.
    ''' </summary>
    Public NewVersionNumber As String = ""

    ''' <summary>
    ''' DownloadNewUpdates reads this flag after its download dialog closes and replaces the
    ''' executable only when it is True.
    ''' </summary>
    Public MetaDataUpdatesDownloadComplete As Boolean = False
    ''' <summary>
    ''' DownloadNewUpdates sets this to a new GUID-named path under the temp folder before showing
    ''' the download dialog, then moves the file at this path over the executable.
    ''' </summary>
    Public MetaDataUpdates As String = ""

    ''' <summary>
    ''' Set by UpdateNSEURLs from the mdu2.dat row keyed "CSVORZIP"; unlike the URL fields it is not
    ''' cleared first, so it keeps its last value when that row is absent.
    ''' </summary>
    Public CSVORZIP As String = ""

    Public DownloadingDatabaseFromServer As Boolean = False
    Public MetaDataDatabase As String = ""

    Public SecurityAdjustmentType As String = ""


    Public NewMessageArrived As Boolean = False
    ''' <summary>
    ''' Set by every DownloadFileFromWeb call, whatever file it fetched, so it reflects only the
    ''' most recent download, including the server-details file OpenWebConnection fetches and the
    ''' message pictures and RTF files.
    ''' </summary>
    Public MetaDataDatabaseDownloadComplete As Boolean = False

    Public ShowConnectonMessage As Boolean = True

    Public LSTUpdationDT As String

    ''' <summary>
    ''' A new GUID-named folder path under the user's temp directory, fixed once when the module is
    ''' initialised; the four list files below are GUID-named paths inside it, so each run gets file
    ''' names distinct from earlier runs.
    ''' </summary>
    Public TMPPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & Guid.NewGuid.ToString
    ''' <summary>
    ''' Read as a comma-separated equity list by GetSecName, GetISINNumber and
    ''' UpdateMappingTableWithEquityList, which take column 1 as the symbol, 2 as the name, 3 as the
    ''' series and 7 as the ISIN.
    ''' </summary>
    Public FileEquityList As String = TMPPath & "\" & Guid.NewGuid.ToString.ToUpper
    Public FileNiftyList As String = TMPPath & "\" & Guid.NewGuid.ToString.ToUpper
    Public FileChangeInName As String = TMPPath & "\" & Guid.NewGuid.ToString.ToUpper
    Public FileChangeInSymbol As String = TMPPath & "\" & Guid.NewGuid.ToString.ToUpper

    ''' <summary>
    ''' These URL fields are emptied and reloaded by UpdateNSEURLs from key/value rows in mdu2.dat
    ''' in the system directory; a key missing from that file leaves its field empty.
    ''' </summary>
    Public NSEEquityList As String = ""
    Public NSENiftyList As String = ""
    Public NSEChangeInSymbol As String = ""
    Public NSEChangeInName As String = ""


    Public NSEIndicesPostURL As String = ""
    ''' <summary>
    ''' GetIndicesData appends the upper-cased index name (spaces as %20) and ".csv" to this prefix
    ''' to build each index download URL.
    ''' </summary>
    Public NSEIndicesGetDataFromURL As String = ""
    Public NSECMDaywiseURL As String = ""


    ''' <summary>
    ''' DownloadFileFromWebMethod2 stores its target path here before starting Inet1, then waits for
    ''' a file to appear at this path.
    ''' </summary>
    Public NameForCSVFile As String = ""


    ''' <summary>
    ''' Filled by GetSQLServerDetails from the downloaded server-details file and combined by
    ''' OpenWebConnection into the SQLOLEDB connection string; GetSQLServerDetails clears all four
    ''' first, so a missing file leaves them empty.
    ''' </summary>
    Public SQLServerIP As String = ""
    Public SQLServerUser As String = ""
    Public SQLServerPWD As String = ""
    Public SQLServerName As String = ""


    Public SubscriptionRenewal As Boolean = False

    Public FullUpdationCompleted As Boolean = False


    ''' <summary>
    ''' Root folder for all security data: every bucket, INDICES and NIFTY path in this module is
    ''' built as MetaDataPath &amp; "\NSE\...", and FindSecuritySymbol searches everything under
    ''' MetaDataPath &amp; "\NSE". MetaDataFolderStructure takes a parameter of the same name that
    ''' hides this field.
    ''' </summary>
    Public MetaDataPath As String = ""
    Public MetaDataVersion As String = "NSE EOD"



    ''' <summary>
    ''' These Windows API declarations and the three constants below serve
    ''' ConvertSysDateTo_ddmmyyyy.
    ''' </summary>
    Private Declare Function SetLocaleInfo Lib "kernel32" Alias "SetLocaleInfoA" (ByVal Locale As Long, ByVal LCType As Long, ByVal lpLCData As String) As Boolean
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Long, ByVal wMsg As Long, ByVal wParam As Long, ByVal lParam As Long) As Long
    Private Declare Function GetSystemDefaultLCID Lib "kernel32" () As Long
    Private Const WM_SETTINGCHANGE As Int32 = &H1A  ' //WM_SETTINGCHANGE uMsg code
    Private Const HWND_BROADCAST As Int64 = &HFFFF
    Private Const LOCALE_SSHORTDATE As Int32 = &H1F



    ''' <summary>
    ''' Capacity handed to GetSystemDirectory together with the StringBuilder buffers that the
    ''' system-directory lookups in this module allocate with the same size.
    ''' </summary>
    Public Const MAX_PATH As Integer = 255


    Public inetSNM As String = ""
    Public inetFromDate As String = ""
    Public inetToDate As String = ""
    Public inetGetINDICESCompleted As Boolean = False
    ''' <summary>
    ''' UpdateIndicesData sets this to True after it has read an index file to its end.
    ''' </summary>
    Public inetINDICESUpdated As Boolean = False


    ''' <summary>
    ''' When True, OpenWebConnection uses a 5-second connection timeout instead of 10 and closes
    ''' WEBCon before returning; CheckForInternetConnection sets it around its call and clears it
    ''' afterwards, and CheckForNewMessage clears it before connecting.
    ''' </summary>
    Public JustChekingInternetConnection As Boolean = False
    Public ShowMessageForInternetConnectionChecking As Boolean = False


    Public ShowRegistrationForm As Boolean = False

    '--------------------------------------------------------
    '
    '  UPDATION
    '
    '--------------------------------------------------------
    Public Function GetSystemDir() As String
        ' GetSystemDirectory writes the folder into the space-filled string s and returns the
        ' number of characters written; Left(s, l) keeps only those characters and drops the
        ' unused trailing spaces.
        Dim l As Long
        Dim s As String
        s = "                                                               "
        l = GetSystemDirectory(s, MAX_PATH)
        GetSystemDir = Left(s, l)
    End Function
    ''' <summary>
    ''' Applies symbol or name changes from the CSV file FLName to the stored securities. SorN "S"
    ''' sends each qualifying row to ChangeSecuritySymbol and any other value to ChangeSecurityName,
    ''' both with columns 2 and 3 as the old and new values. A row qualifies when it is not the
    ''' first line and its fourth column, read as a date, falls after the date six months before
    ''' today. Column 2 of each applied row is shown in frmMain.lblUpdationSubStatus as progress.
    ''' </summary>
    Public Sub UpdateSymbolOrName(ByVal FLName As String, ByVal SorN As String)

        Dim LNo As Integer = 0

        Dim CSVSymbol As String = ""
        Dim CSVName As String = ""
        Dim CSVSeries As String = ""
        Dim CSVOpen As String = ""
        Dim CSVHigh As String = ""
        Dim CSVLow As String = ""
        Dim CSVClose As String = ""
        Dim CSVLast As String = ""
        Dim CSVPclose As String = ""
        Dim CSVTrades As String = ""
        Dim ASOn As String

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FLName)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()

            'Loop through all fields in the file. 
            While Not MyReader.EndOfData
                ' Only MalformedLineException is caught, so a malformed CSV line is skipped and
                ' reading goes on; any other exception from this block, such as a FormatException
                ' from the date conversion below, leaves the method.
                Try
                    ' LineNumber is read before ReadFields, while it still names the line about to
                    ' be parsed, so the header row gets LNo = 1 and is skipped below.
                    LNo = MyReader.LineNumber
                    currentRow = MyReader.ReadFields()
                    Dim currentField As String
                    Dim F As Integer = 1
                    'Loop through fields in the line. 
                    For Each currentField In currentRow

                        ' F is the 1-based column number; each column is copied into its own
                        ' variable, and values from a previous row stay in any variable the
                        ' current row does not reach.
                        Select Case F
                            Case 1
                                CSVSymbol = ""
                                CSVSymbol = currentField
                            Case 2
                                CSVName = ""
                                CSVName = currentField
                            Case 3
                                CSVSeries = ""
                                CSVSeries = currentField
                            Case 4
                                CSVOpen = ""
                                CSVOpen = currentField
                            Case 5
                                CSVHigh = ""
                                CSVHigh = currentField
                            Case 6
                                CSVLow = ""
                                CSVLow = currentField
                            Case 7
                                CSVClose = ""
                                CSVClose = currentField
                            Case 8
                                CSVLast = ""
                                CSVLast = currentField
                            Case 9
                                CSVPclose = ""
                                CSVPclose = currentField
                            Case 10
                                CSVTrades = ""
                                CSVTrades = currentField
                        End Select

                        F = F + 1
                        ' The loop stops once F reaches 5, so only columns 1 to 4 are copied;
                        ' CSVHigh and the later variables keep the empty strings they started
                        ' with.
                        If F = 5 Then
                            Exit For
                        End If
                    Next

                    If LNo <> 1 Then
                        ' ASOn is a String, so the cutoff is stored as text in the current
                        ' culture's date format and converted back with Convert.ToDateTime below.
                        ' For a run on the 10th of a month the cutoff is the 10th of the month six
                        ' months earlier, and only rows dated after it are applied.
                        ASOn = DateAdd(DateInterval.Month, -6, Now.Date)
                        ' Both conversions use the current culture, so the fourth column must be
                        ' in a form that culture parses; text it cannot parse throws
                        ' FormatException.
                        If Convert.ToDateTime(CSVOpen) > Convert.ToDateTime(ASOn) Then
                            If SorN = "S" Then
                                ChangeSecuritySymbol(CSVName, CSVSeries)
                            Else
                                ChangeSecurityName(CSVName, CSVSeries)
                            End If
                            frmMain.lblUpdationSubStatus.Text = CSVName

                        End If
                    End If

                    ' DoEvents lets the form repaint and handle input between rows, which also
                    ' means other event handlers can run while this file is still open.
                    Application.DoEvents()
                Catch ex2 As Microsoft.VisualBasic.FileIO.MalformedLineException
                End Try
            End While
        End Using

    End Sub
    ''' <summary>
    ''' Renames the security PrevSymbol to NewSymbol in the folder FindSecuritySymbol finds for it.
    ''' The directory is opened and closed four times, each time testing one spelling of PrevSymbol
    ''' (as given, trimmed, upper-case, upper-case padded to 14) and calling ChangeSecurityRecord
    ''' when that spelling exists. The new symbol is written upper-case and padded to 14 characters
    ''' in every attempt. Any runtime error jumps to L0 and the method returns False; otherwise it
    ''' returns True.
    ''' </summary>
    Public Function ChangeSecuritySymbol(ByVal PrevSymbol As String, ByVal NewSymbol As String) As Boolean
        On Error GoTo L0
        Dim SecPath As String = ""

        ' FindSecuritySymbol returns an empty string when no folder under MetaDataPath & "\NSE"
        ' holds the symbol, and that empty path is what OpenDirectory then receives.
        SecPath = FindSecuritySymbol(PrevSymbol)

        Application.DoEvents()
        Dim PrevWriter As New METALIBLib.MLWriter

        PrevWriter.OpenDirectory(SecPath)
        Application.DoEvents()
        If PrevWriter.bSymbolExists(PrevSymbol) = True Then
            PrevWriter.ChangeSecurityRecord(PrevSymbol, "-1", NewSymbol.PadRight(14).ToUpper())
        End If

        PrevWriter.CloseDirectory()
        Application.DoEvents()

        PrevWriter.OpenDirectory(SecPath)
        Application.DoEvents()
        If PrevWriter.bSymbolExists(Trim(PrevSymbol)) = True Then
            PrevWriter.ChangeSecurityRecord(Trim(PrevSymbol), "-1", NewSymbol.PadRight(14).ToUpper())
        End If

        PrevWriter.CloseDirectory()
        Application.DoEvents()

        PrevWriter.OpenDirectory(SecPath)
        Application.DoEvents()
        If PrevWriter.bSymbolExists(PrevSymbol.ToUpper()) = True Then
            PrevWriter.ChangeSecurityRecord(PrevSymbol.ToUpper(), "-1", NewSymbol.PadRight(14).ToUpper())
        End If

        PrevWriter.CloseDirectory()
        Application.DoEvents()

        PrevWriter.OpenDirectory(SecPath)
        Application.DoEvents()
        If PrevWriter.bSymbolExists(PrevSymbol.ToUpper().PadRight(14)) = True Then
            PrevWriter.ChangeSecurityRecord(PrevSymbol.ToUpper().PadRight(14), "-1", NewSymbol.PadRight(14).ToUpper())
        End If
        Application.DoEvents()

        PrevWriter.CloseDirectory()
        PrevWriter = Nothing
        Return True
L0:
        Return False
    End Function
    ''' <summary>
    ''' Looks up the security named PrevName anywhere under MetaDataPath with MLSecurityFinder (no
    ''' dialog, subdirectories included) and reads its symbol. When the first letters of the old and
    ''' new names differ, ignoring case, SecurityMovement may move the security into the folder for
    ''' the new letter; when they match, nothing is written at all. Runtime errors jump to L0 and
    ''' return False.
    ''' </summary>
    Public Function ChangeSecurityName(ByVal PrevName As String, ByVal NewName As String) As Boolean
        On Error GoTo L0
        Dim SecFinder As New METALIBLib.MLSecurityFinder

        SecFinder.bDisplaySearchDialog = False
        SecFinder.bScanSubDirectories = True

        SecFinder.FindSecurity(PrevName, MetaDataPath)

        SecFinder.CloseSearch()

        Dim SecPath As String = SecFinder.SecFileName
        Dim SecSym As String = SecFinder.SecSymbol
        SecFinder = Nothing

        ' Example: "Alpha" to "Apex" stops here because both start with A; "Alpha" to "Delta" goes
        ' on to SecurityMovement.
        If Mid(PrevName.ToUpper(), 1, 1) <> Mid(NewName.ToUpper(), 1, 1) Then
            Call SecurityMovement(SecSym, PrevName, NewName)
        End If
        Return True
L0:
        Return False
    End Function
    ''' <summary>
    ''' Moves a security between bucket folders when a name change alters its first letter. The
    ''' source folder comes from GetFromSecurityPath, which never creates folders, and the target
    ''' from GetToSecurityPath, which creates the OTHER folder when it is missing. The first-letter
    ''' test repeats ChangeSecurityName's check, so this method also returns early when called
    ''' directly with matching letters.
    ''' </summary>
    Private Sub SecurityMovement(ByVal SSym As String, ByVal PrevNM As String, ByVal NewNM As String)
        If Mid(PrevNM.ToUpper(), 1, 1) = Mid(NewNM.ToUpper(), 1, 1) Then
            Exit Sub
        End If
        Dim FirstChar As String = ""
        Dim FROMPATH As String = ""
        Dim TOPATH As String = ""

        ' Mid on an empty name returns an empty string, which both path functions send to their
        ' Case Else, the OTHER folder.
        FirstChar = Mid(PrevNM, 1, 1)
        FirstChar = FirstChar.ToUpper()

        FROMPATH = GetFromSecurityPath(FirstChar)

        FirstChar = Mid(NewNM, 1, 1)
        FirstChar = FirstChar.ToUpper()

        TOPATH = GetToSecurityPath(FirstChar)
        ' Letters in the same group share a folder: "Alpha" to "Beta" gives ABC for both and
        ' returns here, while "Alpha" to "Delta" gives ABC and DEF and calls MoveSecurity.
        If FROMPATH = TOPATH Then Exit Sub

        Call MoveSecurity(SSym, NewNM, FROMPATH, TOPATH)

    End Sub
    ''' <summary>
    ''' Copies a security's daily records from FromFolder into a new security in ToFolder and then
    ''' deletes it from FromFolder. The stages run in this order: clear any old copy in the target,
    ''' create the new security and set its name, copy every record from the source, set the name
    ''' again, then list and delete the source. Each stage opens and closes its own directory, with
    ''' a fresh MLWriter between stages. Symbols are written upper-case and padded to 14 characters,
    ''' names padded or cut to exactly 45 characters.
    ''' </summary>
    Public Function MoveSecurity(ByVal SSymbol As String, ByVal SName As String, ByVal FromFolder As String, ByVal ToFolder As String) As Boolean
        Application.DoEvents()
        Dim WRTNew As New MLWriter
        Dim FromDate As String

        ' Any security already in the target under one of the four spellings is deleted first, so
        ' the append below starts from an empty record.
        WRTNew.OpenDirectory(ToFolder)
        If WRTNew.bSymbolExists(SSymbol) = True Then
            WRTNew.DeleteSecurity(SSymbol)
        End If
        If WRTNew.bSymbolExists(Trim(SSymbol)) = True Then
            WRTNew.DeleteSecurity(Trim(SSymbol))
        End If

        If WRTNew.bSymbolExists(SSymbol.ToUpper()) = True Then
            WRTNew.DeleteSecurity(SSymbol.ToUpper())
        End If

        If WRTNew.bSymbolExists(SSymbol.ToUpper().PadRight(14)) = True Then
            WRTNew.DeleteSecurity(SSymbol.ToUpper().PadRight(14))
        End If
        Application.DoEvents()

        ' Left(SName.PadRight(45), 45) fixes the name at 45 characters: an 8-character name gets
        ' 37 trailing spaces, and a 50-character name loses its last 5.
        WRTNew.AppendSecurity(SSymbol.ToUpper().PadRight(14), Left(SName.PadRight(45), 45), METALIBLib.PERIODICITY.ePERDAILY)

        Application.DoEvents()
        WRTNew.CloseDirectory()

        Application.DoEvents()
        WRTNew.OpenDirectory(ToFolder)
        ' The name is set again on a newly opened directory after the append; the same call is
        ' repeated once more after the data copy.
        WRTNew.ChangeSecurityRecord(SSymbol.ToUpper().PadRight(14), Left(SName.PadRight(45), 45), "-1")

        Application.DoEvents()
        WRTNew.CloseDirectory()

        WRTNew = Nothing


        WRTNew = New MLWriter
        WRTNew.OpenDirectory(ToFolder)

        ' Each spelling that exists reopens the security, so when several match, the last one
        ' tested stays open for the AppendDataRec calls below.
        If WRTNew.bSymbolExists(SSymbol) = True Then
            WRTNew.OpenSecurityBySymbol(SSymbol)
        End If

        If WRTNew.bSymbolExists(Trim(SSymbol)) = True Then
            WRTNew.OpenSecurityBySymbol(Trim(SSymbol))
        End If

        If WRTNew.bSymbolExists(SSymbol.ToUpper()) = True Then
            WRTNew.OpenSecurityBySymbol(SSymbol.ToUpper())
        End If

        If WRTNew.bSymbolExists(SSymbol.ToUpper().PadRight(14)) = True Then
            WRTNew.OpenSecurityBySymbol(SSymbol.ToUpper().PadRight(14))
        End If


        Dim thisREAD As MLReader
        thisREAD = New MLReader
        With thisREAD
            .OpenDirectory(FromFolder)

            If .bSymbolExists(SSymbol) = True Then
                .OpenSecurityBySymbol(SSymbol)
            End If

            If .bSymbolExists(Trim(SSymbol)) = True Then
                .OpenSecurityBySymbol(Trim(SSymbol))
            End If

            If .bSymbolExists(SSymbol.ToUpper()) = True Then
                .OpenSecurityBySymbol(SSymbol.ToUpper())
            End If

            If .bSymbolExists(SSymbol.ToUpper().PadRight(14)) = True Then
                .OpenSecurityBySymbol(SSymbol.ToUpper().PadRight(14))
            End If

            ' The first ReadDay only captures the first stored date for the header; SeekToBegin
            ' runs again so the copy loop starts from that same first record.
            .SeekToBegin()
            .ReadDay()
            FromDate = .iSeDate
            .SeekToBegin()
            Do While (.iSeRecordsLeft > 0)
                .ReadDay()
                WRTNew.AppendDataRec(.iSeDate, 0, .dSeOpen, .dSeHigh, .dSeLow, .dSeClose, .dSeVolume, .dSeOpenInterest)
                Application.DoEvents()
                ' The header's first and last dates are rewritten after each appended record, so
                ' after the loop they span from the source's first date to the date of the last
                ' record copied.
                WRTNew.WriteFirstLastDate(FromDate, .iSeDate)
                Application.DoEvents()
            Loop
            .CloseSecurity()
            .CloseDirectory()
        End With


        WRTNew.CloseSecurity()
        WRTNew.CloseDirectory()

        WRTNew = Nothing

        Application.DoEvents()

        WRTNew = New MLWriter
        WRTNew.OpenDirectory(ToFolder)
        WRTNew.ChangeSecurityRecord(SSymbol.ToUpper().PadRight(14), Left(SName.PadRight(45), 45), "-1")

        Application.DoEvents()
        WRTNew.CloseDirectory()
        WRTNew = Nothing

        Application.DoEvents()

        Dim WR As New METALIBLib.MLWriter

        WR.OpenDirectory(FromFolder)


        ' From here to the end of the method every runtime error is ignored, including a failure
        ' to add to the list or to delete from the source.
        On Error Resume Next
        ' The list entry is the symbol, upper-case and padded to 14 characters, followed by the
        ' source folder, so the first 14 characters give the symbol and the rest the folder.
        My.Forms.Meta_Data.lstToBeDeleted.Items.Add(SSymbol.ToUpper.PadRight(14) & FromFolder)
        ' The source is deleted under every spelling that exists, matching the four spellings used
        ' when the copy was opened.
        If WR.bSymbolExists(SSymbol) = True Then
            WR.DeleteSecurity(SSymbol)
        End If

        If WR.bSymbolExists(Trim(SSymbol)) = True Then
            WR.DeleteSecurity(Trim(SSymbol))
        End If

        If WR.bSymbolExists(SSymbol.ToUpper()) = True Then
            WR.DeleteSecurity(SSymbol.ToUpper())
        End If

        If WR.bSymbolExists(SSymbol.ToUpper.PadRight(14)) = True Then
            WR.DeleteSecurity(SSymbol.ToUpper.PadRight(14))
        End If
        Application.DoEvents()

        Application.DoEvents()
        WR.CloseDirectory()
        Application.DoEvents()
        WR = Nothing

        Application.DoEvents()


    End Function
    ''' <summary>
    ''' Downloads FromURL to PathAndFileName, trying up to 25 times, or 5 when IsSunday is True. An
    ''' attempt counts as successful when a file exists at the target afterwards; the return value
    ''' and MetaDataDatabaseDownloadComplete are both set from that test. Under On Error Resume Next
    ''' an exception from DownloadFile, such as a timeout or server error, just leaves the file
    ''' missing and the next attempt runs. With the 5000 ms connection timeout the waits alone can
    ''' reach 25 × 5 = 125 seconds, or 5 × 5 = 25 seconds on the IsSunday path, plus the pauses
    ''' between attempts.
    ''' </summary>
    Public Function DownloadFileFromWeb(ByVal FromURL As String, ByVal PathAndFileName As String, Optional ByVal IsSunday As Boolean = False) As Boolean

        '--------------------------- Downloading Master File from Internet -----------------------------------------------
        '   LINK = 	http://www.nseindia.com/content/historical/EQUITIES/2006/AUG/cm17AUG2006bhav.csv.zip

        On Error Resume Next

        Dim I As Integer
        Dim URL As String

        Dim NL As Integer = 25
        If IsSunday = True Then
            NL = 5
        End If
        For I = 1 To NL
            URL = FromURL
            ' The empty user name and password, False for the progress dialog and True for
            ' overwrite make the call run without UI and replace any file already at the target.
            My.Computer.Network.DownloadFile(URL, PathAndFileName, "", "", False, 5000, True)
            Application.DoEvents()

            If My.Computer.FileSystem.FileExists(PathAndFileName) = True Then
                DownloadFileFromWeb = True
                MetaDataDatabaseDownloadComplete = True
                Exit For
            Else
                DownloadFileFromWeb = False
                MetaDataDatabaseDownloadComplete = False
                Sleep(100)
            End If
        Next I
        Application.DoEvents()

    End Function
    ''' <summary>
    ''' Creates an empty daily security for NSymbol unless it already exists under any of the four
    ''' spellings, in the bucket folder chosen from the first letter of the name NName, not of the
    ''' symbol. The new security gets its first and last dates both set to the date in DT, and its
    ''' name record is set once more after the directory is reopened.
    ''' </summary>
    Public Function CreateNEWSecurity(ByVal NSymbol As String, ByVal NName As String, ByVal DT As String) As Boolean
        '------------------------------ CREATE NEW SECURITY ----------------------------------------------

        Dim FROMDATE As Integer
        Dim Path As String = ""
        Dim FirstChar As String
        Dim DateOfNewSecurity As Date

        FirstChar = Mid(NName, 1, 1)
        FirstChar = FirstChar.ToUpper()

        Path = GetToSecurityPath(FirstChar)
        ' DT is parsed with the current culture; text it cannot parse throws FormatException, and
        ' with no error handler in this method the exception reaches the caller.
        DateOfNewSecurity = Convert.ToDateTime(DT)
        ' The date becomes a yyyymmdd number: Format pads month and day to two digits, so month 3
        ' and day 7 yield the year followed by "0307", and the concatenated text is then converted
        ' to the Integer FROMDATE.
        FROMDATE = DateOfNewSecurity.Year & Format((DateOfNewSecurity.Month), "00") & Format((DateOfNewSecurity.Day), "00")

        Dim NewSecurity As New METALIBLib.MLWriter
        NewSecurity.OpenDirectory(Path)

        ' These branches are empty: an existing security under any spelling is left untouched and
        ' nothing is created.
        If NewSecurity.bSymbolExists(NSymbol) = True Then
        ElseIf NewSecurity.bSymbolExists(Trim(NSymbol)) = True Then
        ElseIf NewSecurity.bSymbolExists(NSymbol.ToUpper()) = True Then
        ElseIf NewSecurity.bSymbolExists(NSymbol.ToUpper().PadRight(14)) = True Then
        Else
            NewSecurity.AppendSecurity(NSymbol.ToUpper().PadRight(14), Left(NName.PadRight(45), 45), PERIODICITY.ePERDAILY)

            Application.DoEvents()
            NewSecurity.CloseDirectory()

            NewSecurity.OpenDirectory(Path)
            ' The security is opened under the padded upper-case symbol, the same spelling
            ' AppendSecurity just used.
            NewSecurity.OpenSecurityBySymbol(NSymbol.ToUpper().PadRight(14))


            NewSecurity.WriteFirstLastDate(FROMDATE, FROMDATE)

            Application.DoEvents()
            NewSecurity.CloseSecurity()

            Application.DoEvents()
            NewSecurity.CloseDirectory()

            Application.DoEvents()
            NewSecurity.OpenDirectory(Path)
            NewSecurity.ChangeSecurityRecord(NSymbol.ToUpper().PadRight(14), Left(NName.PadRight(45), 45), "-1")
            Application.DoEvents()
            NewSecurity.CloseDirectory()
            Application.DoEvents()

        End If


    End Function
    ''' <summary>
    ''' Stores DT as the value DMAPool under the fixed HKEY_LOCAL_MACHINE key shown; writing under
    ''' that hive needs rights the process may not have, and SetValue throws when it lacks them.
    ''' </summary>
    Public Sub SetLastUpdationDateToRegistry(ByVal DT As String)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Resource\Address", "DMAPool", DT)
    End Sub

    ''' <summary>
    ''' Returns the date stored, encrypted, in the hidden marker file inside PTH, the file
    ''' UpdateLastUpdationDateFile writes. Each line's last field is decrypted with Simple3Des, and
    ''' the value from the last line is returned. If a line holds the literal "xxxxx", the file is
    ''' rewritten with a fixed default date and reading starts over from Again. An empty file leaves
    ''' DecLastDateUpdated unassigned, so Nothing is returned; a missing file makes the
    ''' TextFieldParser constructor throw.
    ''' </summary>
    Public Function GetLastUpdationDateFromDATfile(ByVal PTH As String) As String
        Dim ENStr As String = ""
        Dim DecLastDateUpdated As String
        ' The marker file name is fixed; MetaDataFolderStructure renames older spellings of it to
        ' this one, and UpdateLastUpdationDateFile builds the same name.
        Dim LUPATH As String = PTH & "\Meta-Data® - © ELDELIN Solutions Private Limited"

Again:
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(LUPATH)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()

            'Loop through all fields in the file. 
            While Not MyReader.EndOfData
                currentRow = MyReader.ReadFields()
                Dim currentField As String
                'Loop through fields in the line. 
                For Each currentField In currentRow
                    ENStr = ""
                    ENStr = currentField
                Next
                Dim Dec3DES As New Simple3Des("<encryption-key>")

                ' The reader is closed before UpdateLastUpdationDateFile deletes and recreates the
                ' file, so the file is not held open during the rewrite. After GoTo Again the
                ' Using block reopens the file, whose line is now the encrypted default date, so
                ' this branch does not repeat.
                If ENStr = "xxxxx" Then
                    MyReader.Close()
                    UpdateLastUpdationDateFile("19-Sep-2008", PTH)
                    GoTo Again

                End If
                DecLastDateUpdated = Dec3DES.DecryptData(ENStr)
                Application.DoEvents()

            End While
        End Using
        Return (DecLastDateUpdated)


    End Function
    ''' <summary>
    ''' Appends one day's prices from a daily CSV to the matching stored securities. Columns are
    ''' read as 1 symbol, 2 series, 3 open, 4 high, 5 low, 6 close, 7 last, 8 previous close, 9
    ''' volume, 10 trades, 11 date. Only rows whose series is EQ or BE are used, and the header row
    ''' (symbol "SYMBOL") is skipped. Each row's folder is looked up in three places; a symbol found
    ''' nowhere is created when the equity list and MAPPING table both know it; then the record is
    ''' appended and the header's date range updated.
    ''' </summary>
    Public Function UpdateMSFilesWithDownloadedNSEData(ByVal FLName As String, ByVal SortSecurity As Boolean) As Boolean
        Dim LNo As Integer
        ' Open the CSV file.

        Dim CSVSymbol As String

        Dim CSVSeries As String
        Dim CSVOpen As String
        Dim CSVHigh As String
        Dim CSVLow As String
        Dim CSVClose As String
        Dim CSVLast As String
        Dim CSVPClose As String
        Dim CSVVolume As String
        Dim CSVTrades As String
        Dim CSVDate As String
        Dim Found As Boolean

        CSVSymbol = ""

        CSVSeries = ""
        CSVOpen = ""
        CSVHigh = ""
        CSVLow = ""
        CSVClose = ""
        CSVLast = ""
        CSVPClose = ""
        CSVVolume = ""
        CSVTrades = ""
        CSVDate = ""

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FLName)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()

            'Loop through all fields in the file. 
            While Not MyReader.EndOfData
                currentRow = MyReader.ReadFields()
                Dim currentField As String
                ' Variables are not reset between rows, so a row with fewer than 11 columns keeps
                ' the previous row's values in the columns it lacks.
                Dim F As Integer = 1
                'Loop through fields in the line. 
                For Each currentField In currentRow
                    Select Case F
                        Case 1
                            CSVSymbol = ""
                            CSVSymbol = currentField
                        Case 2
                            CSVSeries = ""
                            CSVSeries = currentField
                        Case 3
                            CSVOpen = ""
                            CSVOpen = currentField
                        Case 4
                            CSVHigh = ""
                            CSVHigh = currentField
                        Case 5
                            CSVLow = ""
                            CSVLow = currentField
                        Case 6
                            CSVClose = ""
                            CSVClose = currentField
                        Case 7
                            CSVLast = ""
                            CSVLast = currentField
                        Case 8
                            CSVPClose = ""
                            CSVPClose = currentField
                        Case 9
                            CSVVolume = ""
                            CSVVolume = currentField
                        Case 10
                            CSVTrades = ""
                            CSVTrades = currentField
                        Case 11
                            CSVDate = ""
                            CSVDate = currentField
                    End Select
                    F = F + 1

                Next
                ' The ToUpper calls make the header and series checks case-insensitive; Option
                ' Compare Text already has that effect on these = and <> comparisons.
                If CSVSymbol.ToUpper <> "SYMBOL" And (CSVSeries.ToUpper = "EQ" Or CSVSeries.ToUpper = "BE") Then
                    Dim SecPath As String = ""
                    Dim FirstChar As String
                    FirstChar = Mid(CSVSymbol, 1, 1)
                    FirstChar = FirstChar.ToUpper()
                    ' First lookup: the bucket folder for the symbol's first letter, tried with
                    ' the four spellings used throughout (as given, trimmed, upper-case,
                    ' upper-case padded to 14); SecSymg records the spelling that matched.
                    SecPath = GetToSecurityPath(FirstChar)
                    Dim FoundSymbol As String = ""
                    Dim RetWR As New MLWriter
                    RetWR.OpenDirectory(SecPath)
                    Dim SecSymg As String = ""
                    Dim FoundSymbolFromSecPath As Boolean = False
                    If RetWR.bSymbolExists(CSVSymbol) = True Then
                        SecSymg = CSVSymbol
                        FoundSymbolFromSecPath = True
                    ElseIf RetWR.bSymbolExists(Trim(CSVSymbol)) = True Then
                        SecSymg = Trim(CSVSymbol)
                        FoundSymbolFromSecPath = True
                    ElseIf RetWR.bSymbolExists(CSVSymbol.ToUpper()) = True Then
                        SecSymg = CSVSymbol.ToUpper()
                        FoundSymbolFromSecPath = True
                    ElseIf RetWR.bSymbolExists(CSVSymbol.ToUpper().PadRight(14)) = True Then
                        SecSymg = CSVSymbol.ToUpper().PadRight(14)
                        FoundSymbolFromSecPath = True
                    End If
                    If FoundSymbolFromSecPath = True Then
                        FoundSymbol = SecPath
                    Else
                        ' Second lookup: the NIFTY folder under MetaDataPath, with the same four
                        ' spellings in the same order.
                        RetWR.CloseDirectory()
                        SecPath = MetaDataPath & "\NSE\NIFTY"
                        RetWR.OpenDirectory(SecPath)
                        Dim FoundSymbolFromNifty As Boolean = False
                        If RetWR.bSymbolExists(CSVSymbol) = True Then
                            SecSymg = CSVSymbol
                            FoundSymbolFromNifty = True
                        ElseIf RetWR.bSymbolExists(Trim(CSVSymbol)) = True Then
                            SecSymg = Trim(CSVSymbol)
                            FoundSymbolFromNifty = True
                        ElseIf RetWR.bSymbolExists(CSVSymbol.ToUpper()) = True Then
                            SecSymg = CSVSymbol.ToUpper()
                            FoundSymbolFromNifty = True
                        ElseIf RetWR.bSymbolExists(CSVSymbol.ToUpper().PadRight(14)) = True Then
                            SecSymg = CSVSymbol.ToUpper().PadRight(14)
                            FoundSymbolFromNifty = True
                        End If
                        RetWR.CloseDirectory()

                        If FoundSymbolFromNifty = True Then
                            FoundSymbol = SecPath
                        Else
                            ' Third lookup: FindSecuritySymbol scans every directory under
                            ' MetaDataPath & "\NSE". SecPath still names the NIFTY folder here, so
                            ' these checks run against NIFTY again; when they find nothing,
                            ' SecSymg stays empty and the spelling is settled later from
                            ' FoundSymbol's folder.
                            RetWR.CloseDirectory()
                            FoundSymbol = FindSecuritySymbol(CSVSymbol)
                            RetWR.OpenDirectory(SecPath)
                            If RetWR.bSymbolExists(CSVSymbol) = True Then
                                SecSymg = CSVSymbol
                            ElseIf RetWR.bSymbolExists(Trim(CSVSymbol)) = True Then
                                SecSymg = Trim(CSVSymbol)
                            ElseIf RetWR.bSymbolExists(CSVSymbol.ToUpper()) = True Then
                                SecSymg = CSVSymbol.ToUpper()
                            ElseIf RetWR.bSymbolExists(CSVSymbol.ToUpper().PadRight(14)) = True Then
                                SecSymg = CSVSymbol.ToUpper().PadRight(14)
                            End If
                            RetWR.CloseDirectory()
                        End If
                    End If

                    Dim GoAheadAndUpdate As Boolean = True
                    ' A symbol found nowhere is only created when GetSecName finds it with series
                    ' EQ in the equity list and the MAPPING table in winmd.dat has a row for it;
                    ' otherwise GoAheadAndUpdate turns False and the row is skipped.
                    If FoundSymbol = "" Then
                        Dim URSECNM As String = GetSecName(CSVSymbol)
                        If URSECNM <> "" Then
                            Dim sysDirLoc As New System.Text.StringBuilder(MAX_PATH)
                            GetSystemDirectory(sysDirLoc, MAX_PATH)
                            Dim f1 As String
                            f1 = sysDirLoc.ToString & "\winmd.dat"
                            ' Exit Function here stops processing of this row and every later row,
                            ' and the function returns its default False.
                            If My.Computer.FileSystem.FileExists(f1) = False Then
                                Exit Function
                            End If
                            Dim CONDb As New ADODB.Connection
                            CONDb.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                            CONDb.Open("Driver={Microsoft Access Driver (*.mdb)};PWD=<database-password>;DBQ=" & f1 & "")

                            Dim RS As New ADODB.Recordset
                            ' The symbol is trimmed, upper-cased and has single quotes doubled
                            ' before it goes into the SQL text.
                            RS.Open("select * from MAPPING where SYMBOL = '" & Replace(Trim(CSVSymbol.ToUpper), "'", "''") & "' order by SYMBOL", CONDb)
                            If RS.EOF = False Then
                                ' CreateNEWSecurity picks the folder from the first letter of the
                                ' name, which can differ from the symbol's bucket, so the folder
                                ' is found again with FindSecuritySymbol rather than computed;
                                ' SecSymg is set to the padded upper-case spelling
                                ' CreateNEWSecurity used.
                                CreateNEWSecurity(CSVSymbol, URSECNM, CSVDate)
                                My.Forms.Meta_Data.lstSymbolsNotUpdated.Items.Add(CSVSymbol)
                                FoundSymbol = FindSecuritySymbol(CSVSymbol)
                                SecSymg = CSVSymbol.ToUpper.PadRight(14)
                            Else
                                URSECNM = ""
                                GoAheadAndUpdate = False
                            End If
                            RS.Close()
                            RS = Nothing
                            CONDb.Close()
                            CONDb = Nothing
                        End If
                        If URSECNM = "" Then
                            GoAheadAndUpdate = False
                        End If
                    End If
                    If GoAheadAndUpdate = True Then

                        ' ExReader reads the first stored record to learn the security's first
                        ' date and its file name; the new record itself is written through NEWDD,
                        ' which opens the security by that file name.
                        RetWR.CloseDirectory()
                        Dim ExReader As New MLReader

                        ExReader.OpenDirectory(FoundSymbol)


                        ' SecSymg is still empty when the third lookup found the folder; here the
                        ' four spellings are tried against the folder it returned.
                        If SecSymg = "" Then
                            If ExReader.bSymbolExists(CSVSymbol) = True Then
                                SecSymg = CSVSymbol
                            ElseIf ExReader.bSymbolExists(Trim(CSVSymbol)) = True Then
                                SecSymg = Trim(CSVSymbol)
                            ElseIf ExReader.bSymbolExists(CSVSymbol.ToUpper()) = True Then
                                SecSymg = CSVSymbol.ToUpper()
                            ElseIf ExReader.bSymbolExists(CSVSymbol.ToUpper().PadRight(14)) = True Then
                                SecSymg = CSVSymbol.ToUpper().PadRight(14)
                            End If
                        End If
                        ExReader.OpenSecurityBySymbol(SecSymg)
                        My.Forms.Meta_Data.Label3.Text = ExReader.sMaSecName
                        mdlStepByStepUpdation.TextSub = ExReader.sMaSecName

                        ExReader.SeekToBegin()
                        ExReader.ReadDay()

                        ' PrevDate is the date of the first stored record and becomes the header's
                        ' first date; the header's last date becomes the CSV date.
                        Dim PrevDate As String = ExReader.iSeDate
                        Dim NDT As Date
                        NDT = Convert.ToDateTime(CSVDate)

                        Dim FROMDATE As String

                        ' Year plus two-digit month and day give yyyymmdd text: month 3 and day 7
                        ' give the year followed by "0307".
                        Dim y1 As String = CStr(NDT.Year)
                        Dim m1 As String = NDT.Month.ToString.PadLeft(2, "0")
                        FROMDATE = y1 & m1 & NDT.Day.ToString.PadLeft(2, "0")

                        Dim NEWDD As New MLWriter


                        NEWDD.OpenSecurityByFilename(ExReader.sMaSecFileName)

                        ' The record is appended and the security closed before it is reopened for
                        ' WriteFirstLastDate, so the header is written in a separate open from the
                        ' data.
                        NEWDD.AppendDataRec(FROMDATE, 0, CSVOpen, CSVHigh, CSVLow, CSVClose, CSVVolume, 0)

                        NEWDD.CloseSecurity()

                        Application.DoEvents()

                        NEWDD.OpenSecurityByFilename(ExReader.sMaSecFileName)

                        ' When the first stored date equals this fixed value, the new CSV date is
                        ' written as both the first and the last date.
                        If PrevDate = 19550319 Then
                            PrevDate = FROMDATE
                        End If

                        NEWDD.WriteFirstLastDate(PrevDate, FROMDATE)

                        Application.DoEvents()
                        NEWDD.CloseSecurity()

                        Application.DoEvents()

                        ExReader.CloseSecurity()
                        ExReader.CloseDirectory()


                        Application.DoEvents()
                    End If
                End If
                Application.DoEvents()


            End While
        End Using

    End Function
    ''' <summary>
    ''' Opens WEBCon to the database server whose address and login come from a downloaded details
    ''' file, and on success stores the server's current date in ServerDate. The details file is
    ''' fetched to ssd.tmp in the temp folder through DownloadFileFromWeb, parsed by
    ''' GetSQLServerDetails and then deleted. If the connection stays closed, the user can retry,
    ''' which goes back to L0 and downloads the file again, or cancel, which returns False. With On
    ''' Error Resume Next in force, a failed download, open or query raises no exception here.
    ''' </summary>
    Public Function OpenWebConnection() As Boolean

L0:
        On Error Resume Next
        Application.DoEvents()
        ' frmConnectingToWebServer stays on screen for the whole attempt and is closed on the
        ' failure path and again at the common exit after L1.
        frmConnectingToWebServer.Show()
        Application.DoEvents()
        WEBCon = New ADODB.Connection
        WEBCon.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' The 5-second timeout applies to the quick check run by CheckForInternetConnection; every
        ' other caller gets 10 seconds.
        If JustChekingInternetConnection = True Then
            WEBCon.ConnectionTimeout = 5
        Else
            WEBCon.ConnectionTimeout = 10
            Application.DoEvents()
            ShowMessageForInternetConnectionChecking = False
        End If

        Dim CON_STRING1 As String

        Dim TMP As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\ssd.tmp"

        ' Each pass through L0 can spend up to 25 download tries inside DownloadFileFromWeb before
        ' GetSQLServerDetails runs.
        DownloadFileFromWeb("https://www.sbcmsolutions.example/download/SQLServer.csv", TMP)


        GetSQLServerDetails()
        My.Computer.FileSystem.DeleteFile(TMP)
        CON_STRING1 = "Provider=SQLOLEDB.1;Data Source=" & SQLServerIP & ";User ID=" & SQLServerUser & ";Password=" & SQLServerPWD & ";Initial Catalog=" & SQLServerName & ""
        WEBCon.Open(CON_STRING1)
        ' Testing State is what detects failure here, because On Error Resume Next swallows any
        ' exception from Open.
        If WEBCon.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenWebConnection = False
            frmConnectingToWebServer.Close()
            Application.DoEvents()
            If MsgBox("Unable to Connect to Web Server        ", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "Meta-Data®") = MsgBoxResult.Retry Then
                GoTo L0
            End If
            GoTo L1
        End If
        Dim RS As New ADODB.Recordset
        ' getdate() runs on the server, so ServerDate follows the server's clock; the value is
        ' converted locally with Convert.ToDateTime.
        RS.Open("select getdate() as [ServerDate]", WEBCon)
        ServerDate = Convert.ToDateTime(RS.Fields("ServerDate").Value)
        RS.Close()

        OpenWebConnection = True
L1:
        ' In the checking case the connection is closed and released at once; otherwise it stays
        ' open for the caller's later queries. On the cancel path WEBCon is already closed, and
        ' any error from closing it again is ignored under On Error Resume Next.
        If JustChekingInternetConnection = True Then
            WEBCon.Close()
            WEBCon = Nothing
        Else
            Application.DoEvents()
        End If

        frmConnectingToWebServer.Close()
        Application.DoEvents()
    End Function
    ''' <summary>
    ''' Reports whether the database server can be reached: JustChekingInternetConnection is set so
    ''' OpenWebConnection uses its short timeout and closes the connection afterwards, and it is
    ''' cleared again before returning. On failure the Retry/Cancel prompt from OpenWebConnection
    ''' still appears before False comes back.
    ''' </summary>
    Public Function CheckForInternetConnection() As Boolean
        frmMain.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        JustChekingInternetConnection = True
        If OpenWebConnection() = False Then
            CheckForInternetConnection = False
            frmMain.Cursor = Cursors.Default
            Application.DoEvents()
        Else
            CheckForInternetConnection = True
        End If
        JustChekingInternetConnection = False

        frmMain.Cursor = Cursors.Default
        Application.DoEvents()
    End Function
    Function IsValidEmailAddress(ByVal AddressString As String) As Boolean
        Dim nAt As Integer

        If Len(Trim(AddressString)) = 0 Then
            IsValidEmailAddress = False
            Exit Function
        Else
            ' // Move all address checking code here.
            Dim sInvalidChars As String
            Dim nCount As Integer

            ' // Check for invalid characters.
            sInvalidChars = "!#$%^&*()=+{}[]|\" & ";:'/?>,< "
            For nCount = 1 To Len(AddressString)
                If InStr(sInvalidChars, Mid(AddressString, nCount, 1)) > 0 Then
                    IsValidEmailAddress = False
                    Exit Function
                End If
            Next
            ' // Check for at-sign.
            nAt = InStr(AddressString, "@")
            If ((nAt = 0) Or (Left(AddressString, 1) = "@")) Then
                IsValidEmailAddress = False
                Exit Function
            Else
                ' // Now check that there are enough characters in the tld.
                Dim sHost As String

                sHost = Mid(AddressString, nAt + 1)
                If InStr(sHost, "@") > 0 Then
                    IsValidEmailAddress = False
                    Exit Function
                Else
                    IsValidEmailAddress = IsValidIPHost(UCase(sHost))
                End If
            End If
        End If

    End Function
    Private Function IsValidIPHost(ByVal HostString As String) As Boolean
        Dim IPStr As String
        Dim IPCount As Integer
        Dim isNumericIP As Boolean
        Dim nCount As Integer

        IPStr = HostString
        If InStr(IPStr, ".") = 0 Then
            IsValidIPHost = False
        Else
            Dim hostElements() As String

            hostElements = Split(IPStr, ".")
            ' UBound 3 means four parts; a four-part host with a non-numeric part skips this block
            ' and goes on to the top-level-domain check.
            If UBound(hostElements) = 3 Then
                isNumericIP = True
                For IPCount = 0 To 3
                    If Not IsNumeric(hostElements(IPCount)) Then
                        isNumericIP = False
                        Exit For
                    End If
                Next IPCount
                If (isNumericIP) Then
                    IsValidIPHost = True
                    For nCount = 0 To 3
                        If nCount = 0 Then
                            IsValidIPHost = (Val(hostElements(nCount)) <= 239)
                            If Not IsValidIPHost Then Exit For
                        Else
                            IsValidIPHost = (Val(hostElements(nCount)) <= 255)
                            If Not IsValidIPHost Then Exit For
                        End If
                    Next nCount
                    Exit Function
                End If
            End If
            IsValidIPHost = isTopLevelDomain(hostElements(UBound(hostElements)))
        End If

    End Function
    ''' <summary>
    ''' Returns True when DomainString equals an entry in the table. The loop compares against
    ''' indices 0 to nTLDs - 1, so adding an entry means raising nTLDs as well as assigning the new
    ''' index. Under Option Compare Text the = comparison ignores case, so "com" matches "COM" even
    ''' though callers pass upper-case text. An unmatched string leaves TLDStr at its default False.
    ''' </summary>
    Private Function isTopLevelDomain(ByVal DomainString As String) As Boolean
        Dim arrTLDs() As String
        Dim TLDStr As Boolean
        Dim nCount As Integer
        Dim nTLDs As Integer = 254

        ReDim arrTLDs(nTLDs - 1)

        arrTLDs(0) = "COM"
        arrTLDs(1) = "ORG"
        arrTLDs(2) = "NET"
        arrTLDs(3) = "EDU"
        arrTLDs(4) = "GOV"
        arrTLDs(5) = "MIL"
        arrTLDs(6) = "INT"
        arrTLDs(7) = "AF"
        arrTLDs(8) = "AL"
        arrTLDs(9) = "DZ"

        arrTLDs(10) = "AS"
        arrTLDs(11) = "AD"
        arrTLDs(12) = "AO"
        arrTLDs(13) = "AI"
        arrTLDs(14) = "AQ"
        arrTLDs(15) = "AG"
        arrTLDs(16) = "AR"
        arrTLDs(17) = "AM"
        arrTLDs(18) = "AW"
        arrTLDs(19) = "AC"

        arrTLDs(20) = "AU"
        arrTLDs(21) = "AT"
        arrTLDs(22) = "AZ"
        arrTLDs(23) = "BS"
        arrTLDs(24) = "BH"
        arrTLDs(25) = "BD"
        arrTLDs(26) = "BB"
        arrTLDs(27) = "BY"
        arrTLDs(28) = "BZ"
        arrTLDs(29) = "BT"

        arrTLDs(30) = "BJ"
        arrTLDs(31) = "BE"
        arrTLDs(32) = "BM"
        arrTLDs(33) = "BO"
        arrTLDs(34) = "BA"
        arrTLDs(35) = "BW"
        arrTLDs(36) = "BV"
        arrTLDs(37) = "BR"
        arrTLDs(38) = "IO"
        arrTLDs(39) = "BN"

        arrTLDs(40) = "BG"
        arrTLDs(41) = "BF"
        arrTLDs(42) = "BI"
        arrTLDs(43) = "KH"
        arrTLDs(44) = "CM"
        arrTLDs(45) = "CA"
        arrTLDs(46) = "CV"
        arrTLDs(47) = "KY"
        arrTLDs(48) = "CF"
        arrTLDs(49) = "TD"

        arrTLDs(50) = "CL"
        arrTLDs(51) = "CN"
        arrTLDs(52) = "CX"
        arrTLDs(53) = "CC"
        arrTLDs(54) = "CO"
        arrTLDs(55) = "KM"
        arrTLDs(56) = "CD"
        arrTLDs(57) = "CG"
        arrTLDs(58) = "CK"
        arrTLDs(59) = "CR"

        arrTLDs(60) = "CI"
        arrTLDs(61) = "HR"
        arrTLDs(62) = "CU"
        arrTLDs(63) = "CY"
        arrTLDs(64) = "CZ"
        arrTLDs(65) = "DK"
        arrTLDs(66) = "DJ"
        arrTLDs(67) = "DM"
        arrTLDs(68) = "DO"
        arrTLDs(69) = "TP"

        arrTLDs(70) = "EC"
        arrTLDs(71) = "EG"
        arrTLDs(72) = "SV"
        arrTLDs(73) = "GQ"
        arrTLDs(74) = "ER"
        arrTLDs(75) = "EE"
        arrTLDs(76) = "ET"
        arrTLDs(77) = "FK"
        arrTLDs(78) = "FO"
        arrTLDs(79) = "FJ"

        arrTLDs(80) = "FI"
        arrTLDs(81) = "FR"
        arrTLDs(82) = "GF"
        arrTLDs(83) = "PF"
        arrTLDs(84) = "TF"
        arrTLDs(85) = "GA"
        arrTLDs(86) = "GM"
        arrTLDs(87) = "GE"
        arrTLDs(88) = "DE"
        arrTLDs(89) = "GH"

        arrTLDs(90) = "GI"
        arrTLDs(91) = "GR"
        arrTLDs(92) = "GL"
        arrTLDs(93) = "GD"
        arrTLDs(94) = "GP"
        arrTLDs(95) = "GU"
        arrTLDs(96) = "GT"
        arrTLDs(97) = "GG"
        arrTLDs(98) = "GN"
        arrTLDs(99) = "GW"

        arrTLDs(100) = "GY"
        arrTLDs(101) = "HT"
        arrTLDs(102) = "HM"
        arrTLDs(103) = "VA"
        arrTLDs(104) = "HN"
        arrTLDs(105) = "HK"
        arrTLDs(106) = "HU"
        arrTLDs(107) = "IS"
        arrTLDs(108) = "IN"
        arrTLDs(109) = "ID"

        arrTLDs(110) = "IR"
        arrTLDs(111) = "IQ"
        arrTLDs(112) = "IE"
        arrTLDs(113) = "IM"
        arrTLDs(114) = "IL"
        arrTLDs(115) = "IT"
        arrTLDs(116) = "JM"
        arrTLDs(117) = "JP"
        arrTLDs(118) = "JE"
        arrTLDs(119) = "JO"

        arrTLDs(120) = "KZ"
        arrTLDs(121) = "KE"
        arrTLDs(122) = "KI"
        arrTLDs(123) = "KP"
        arrTLDs(124) = "KR"
        arrTLDs(125) = "KW"
        arrTLDs(126) = "KG"
        arrTLDs(127) = "LA"
        arrTLDs(128) = "LV"
        arrTLDs(129) = "LB"

        arrTLDs(130) = "LS"
        arrTLDs(131) = "LR"
        arrTLDs(132) = "LY"
        arrTLDs(133) = "LI"
        arrTLDs(134) = "LT"
        arrTLDs(135) = "LU"
        arrTLDs(136) = "MO"
        arrTLDs(137) = "MK"
        arrTLDs(138) = "MG"
        arrTLDs(139) = "MW"

        arrTLDs(140) = "MY"
        arrTLDs(141) = "MV"
        arrTLDs(142) = "ML"
        arrTLDs(143) = "MT"
        arrTLDs(144) = "MH"
        arrTLDs(145) = "MQ"
        arrTLDs(146) = "MR"
        arrTLDs(147) = "MU"
        arrTLDs(148) = "YT"
        arrTLDs(149) = "MX"

        arrTLDs(150) = "FM"
        arrTLDs(151) = "MD"
        arrTLDs(152) = "MC"
        arrTLDs(153) = "MN"
        arrTLDs(154) = "MS"
        arrTLDs(155) = "MA"
        arrTLDs(156) = "MZ"
        arrTLDs(157) = "MM"
        arrTLDs(158) = "NA"
        arrTLDs(159) = "NR"

        arrTLDs(160) = "NP"
        arrTLDs(161) = "NL"
        arrTLDs(162) = "AN"
        arrTLDs(163) = "NC"
        arrTLDs(164) = "NZ"
        arrTLDs(165) = "NI"
        arrTLDs(166) = "NE"
        arrTLDs(167) = "NG"
        arrTLDs(168) = "NU"
        arrTLDs(169) = "NF"

        arrTLDs(170) = "MP"
        arrTLDs(171) = "NO"
        arrTLDs(172) = "OM"
        arrTLDs(173) = "PK"
        arrTLDs(174) = "PW"
        arrTLDs(175) = "PA"
        arrTLDs(176) = "PG"
        arrTLDs(177) = "PY"
        arrTLDs(178) = "PE"
        arrTLDs(179) = "PH"

        arrTLDs(180) = "PN"
        arrTLDs(181) = "PL"
        arrTLDs(182) = "PT"
        arrTLDs(183) = "PR"
        arrTLDs(184) = "QA"
        arrTLDs(185) = "RE"
        arrTLDs(186) = "RO"
        arrTLDs(187) = "RU"
        arrTLDs(188) = "RW"
        arrTLDs(189) = "KN"

        arrTLDs(190) = "LC"
        arrTLDs(191) = "VC"
        arrTLDs(192) = "WS"
        arrTLDs(193) = "SM"
        arrTLDs(194) = "ST"
        arrTLDs(195) = "SA"
        arrTLDs(196) = "SN"
        arrTLDs(197) = "SC"
        arrTLDs(198) = "SL"
        arrTLDs(199) = "SG"

        arrTLDs(200) = "SK"
        arrTLDs(201) = "SI"
        arrTLDs(202) = "SB"
        arrTLDs(203) = "SO"
        arrTLDs(204) = "ZA"
        arrTLDs(205) = "GS"
        arrTLDs(206) = "ES"
        arrTLDs(207) = "LK"
        arrTLDs(208) = "SH"
        arrTLDs(209) = "PM"

        arrTLDs(210) = "SD"
        arrTLDs(211) = "SR"
        arrTLDs(212) = "SJ"
        arrTLDs(213) = "SZ"
        arrTLDs(214) = "SE"
        arrTLDs(215) = "CH"
        arrTLDs(216) = "SY"
        arrTLDs(217) = "TW"
        arrTLDs(218) = "TJ"
        arrTLDs(219) = "TZ"

        arrTLDs(220) = "TH"
        arrTLDs(221) = "TG"
        arrTLDs(222) = "TK"
        arrTLDs(223) = "TO"
        arrTLDs(224) = "TT"
        arrTLDs(225) = "TN"
        arrTLDs(226) = "TR"
        arrTLDs(227) = "TM"
        arrTLDs(228) = "TC"
        arrTLDs(229) = "TV"

        arrTLDs(230) = "UG"
        arrTLDs(231) = "UA"
        arrTLDs(232) = "AE"
        arrTLDs(233) = "GB"
        arrTLDs(234) = "US"
        arrTLDs(235) = "UM"
        arrTLDs(236) = "UY"
        arrTLDs(237) = "UZ"
        arrTLDs(238) = "VU"
        arrTLDs(239) = "VE"

        arrTLDs(240) = "VN"
        arrTLDs(241) = "VG"
        arrTLDs(242) = "VI"
        arrTLDs(243) = "WF"
        arrTLDs(244) = "EH"
        arrTLDs(245) = "YE"
        arrTLDs(246) = "YU"
        arrTLDs(247) = "ZR"
        arrTLDs(248) = "ZM"
        arrTLDs(249) = "ZW"
        arrTLDs(250) = "UK"
        arrTLDs(251) = "BIZ"
        arrTLDs(252) = "INFO"
        arrTLDs(253) = "EU"

        For nCount = 0 To nTLDs - 1
            If arrTLDs(nCount) = DomainString Then
                TLDStr = True
                Exit For
            End If
        Next nCount


        isTopLevelDomain = TLDStr

    End Function
    '------------------------------------------------------------------------------------------------------------------------------------------
    '       READ   LATEST   SECURITY   PATH
    '       SAVE   LATEST   SECURITY   PATH
    '-------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub SaveLastSecurityPath(ByVal LastPTH As String)
        ' The same path is written under two sibling registry keys, but GetLastSecurityPath reads
        ' only the first of them.
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "LastPath", LastPTH)
        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Chart", "LastPath", LastPTH)
    End Sub
    Public Function GetLastSecurityPath() As String
        ' Returns "" when the value is missing; Registry.GetValue returns Nothing instead when the
        ' key itself does not exist.
        Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "LastPath", "")
    End Function
    Public Sub SaveMetaDataPath(ByVal ApplicationPath As String)

        My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "ApplicationPath", ApplicationPath)
    End Sub
    Public Function GetMetaDataPath() As String
        ' Reads back what SaveMetaDataPath wrote; neither method assigns the module's MetaDataPath
        ' field.
        Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "ApplicationPath", "")
    End Function
    ''' <summary>
    ''' Migrates older spellings of the marker file, which differ in the ™ or ® sign and in the
    ''' owner wording, to the one current name, then returns True only if a file with that current
    ''' name exists. The parameter hides the MetaDataPath field and is joined to the file names with
    ''' no separator, so the caller must pass a folder path that already ends in "\".
    ''' </summary>
    Public Function MetaDataFolderStructure(ByVal MetaDataPath As String) As Boolean

        ' When the ™ file with the older owner wording exists, the current file is removed, the ®
        ' file with the older wording is renamed into its place if present, and the ™ file is
        ' moved over it with overwrite; the ™ file with the current wording, if present, is then
        ' moved over the result, so its content wins.
        If My.Computer.FileSystem.FileExists(MetaDataPath & "Meta-Data™ - © ELDELIN Securities") = True Then
            If My.Computer.FileSystem.FileExists(MetaDataPath & "Meta-Data® - © ELDELIN Solutions Private Limited") = True Then
                My.Computer.FileSystem.DeleteFile(MetaDataPath & "Meta-Data® - © ELDELIN Solutions Private Limited")
            End If
            If My.Computer.FileSystem.FileExists(MetaDataPath & "Meta-Data® - © ELDELIN Securities") = True Then My.Computer.FileSystem.RenameFile(MetaDataPath & "Meta-Data® - © ELDELIN Securities", "Meta-Data® - © ELDELIN Solutions Private Limited")
            My.Computer.FileSystem.MoveFile(MetaDataPath & "Meta-Data™ - © ELDELIN Securities", MetaDataPath & "Meta-Data® - © ELDELIN Solutions Private Limited", True)
            If My.Computer.FileSystem.FileExists(MetaDataPath & "Meta-Data™ - © ELDELIN Solutions Private Limited") = True Then My.Computer.FileSystem.MoveFile(MetaDataPath & "Meta-Data™ - © ELDELIN Solutions Private Limited", MetaDataPath & "Meta-Data® - © ELDELIN Solutions Private Limited", True)
        End If

        ' The ™ file with the current wording can only still be here when the branch above did not
        ' run; it replaces any existing current file.
        If My.Computer.FileSystem.FileExists(MetaDataPath & "Meta-Data™ - © ELDELIN Solutions Private Limited") = True Then
            If My.Computer.FileSystem.FileExists(MetaDataPath & "Meta-Data® - © ELDELIN Solutions Private Limited") = True Then
                My.Computer.FileSystem.DeleteFile(MetaDataPath & "Meta-Data® - © ELDELIN Solutions Private Limited")
            End If
            My.Computer.FileSystem.RenameFile(MetaDataPath & "Meta-Data™ - © ELDELIN Solutions Private Limited", "Meta-Data® - © ELDELIN Solutions Private Limited")
        End If
        Dim Ret As Boolean = True


        If My.Computer.FileSystem.FileExists(MetaDataPath & "Meta-Data® - © ELDELIN Solutions Private Limited") = False Then
            Ret = False
        End If

        Return (Ret)
    End Function
    ''' <summary>
    ''' Returns True when MLWriter.bIsUsed reports any of the security folders as in use: the ten
    ''' letter and digit buckets, OTHER, INDICES and NIFTY. Each folder is checked even after one
    ''' has been found in use. OTHER is only checked when it holds an EMASTER or MASTER file; that
    ''' folder is created on demand by GetToSecurityPath.
    ''' </summary>
    Public Function IsFolderUsedByAnyOtherProgram() As Boolean
        Dim Ret As Boolean = False

        Dim WR As New MLWriter

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\0-9") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\ABC") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\DEF") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\GHI") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\JKL") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\MNO") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\PQR") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\STU") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\VWX") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\YZ") = True Then
            Ret = True
        End If

        If My.Computer.FileSystem.FileExists(MetaDataPath & "\NSE\A-Z\OTHER\EMASTER") = True Then
            If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\OTHER") = True Then
                Ret = True
            End If
        End If

        If My.Computer.FileSystem.FileExists(MetaDataPath & "\NSE\A-Z\OTHER\MASTER") = True Then
            If WR.bIsUsed(MetaDataPath & "\NSE\A-Z\OTHER") = True Then
                Ret = True
            End If

        End If
        If WR.bIsUsed(MetaDataPath & "\NSE\INDICES") = True Then
            Ret = True
        End If

        If WR.bIsUsed(MetaDataPath & "\NSE\NIFTY") = True Then
            Ret = True
        End If

        WR = Nothing

        Return (Ret)


    End Function
    ''' <summary>
    ''' Maps the first character of a name or symbol to its bucket folder under MetaDataPath &amp;
    ''' "\NSE\A-Z": letters in groups of three (two for Y and Z), digits to 0-9, and anything else,
    ''' including an empty string or punctuation, to OTHER. Only the OTHER case touches the disk,
    ''' creating that folder through MLWriter.CreateDirectory when missing. GetFromSecurityPath must
    ''' keep the same table, or a security moved into one folder would be looked for in another.
    ''' Example: "m" is upper-cased and maps to MNO.
    ''' </summary>
    Public Function GetToSecurityPath(ByVal FirstChar As String) As String
        Select Case FirstChar.ToUpper()
            Case "A", "B", "C"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\ABC"
            Case "D", "E", "F"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\DEF"
            Case "G", "H", "I"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\GHI"
            Case "J", "K", "L"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\JKL"
            Case "M", "N", "O"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\MNO"
            Case "P", "Q", "R"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\PQR"
            Case "S", "T", "U"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\STU"
            Case "V", "W", "X"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\VWX"
            Case "Y", "Z"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\YZ"
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\0-9"
            Case Else
                If My.Computer.FileSystem.DirectoryExists(MetaDataPath & "\NSE\A-Z\OTHER") = False Then
                    Dim CSvNew As New METALIBLib.MLWriter
                    CSvNew.CreateDirectory(MetaDataPath & "\NSE\A-Z\OTHER")
                    Application.DoEvents()
                    CSvNew.CloseDirectory()
                End If
                GetToSecurityPath = MetaDataPath & "\NSE\A-Z\OTHER"

        End Select
    End Function
    ''' <summary>
    ''' Same table as GetToSecurityPath but never creates the OTHER folder; SecurityMovement uses it
    ''' for the source side of a move.
    ''' </summary>
    Public Function GetFromSecurityPath(ByVal FirstChar As String) As String
        Select Case FirstChar.ToUpper()
            Case "A", "B", "C"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\ABC"
            Case "D", "E", "F"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\DEF"
            Case "G", "H", "I"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\GHI"
            Case "J", "K", "L"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\JKL"
            Case "M", "N", "O"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\MNO"
            Case "P", "Q", "R"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\PQR"
            Case "S", "T", "U"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\STU"
            Case "V", "W", "X"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\VWX"
            Case "Y", "Z"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\YZ"
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\0-9"
            Case Else
                GetFromSecurityPath = MetaDataPath & "\NSE\A-Z\OTHER"

        End Select
    End Function
    ''' <summary>
    ''' Walks every subdirectory under MetaDataPath &amp; "\NSE", at any depth, in the order
    ''' GetDirectories returns them, and returns the first security directory holding the symbol
    ''' under any of the four spellings, or "" when none does. VB's Or evaluates all four
    ''' bSymbolExists calls even after one succeeds. Each call opens every security directory in
    ''' turn, and it is the last of the three lookups in UpdateMSFilesWithDownloadedNSEData.
    ''' </summary>
    Public Function FindSecuritySymbol(ByVal SSymbol As String) As String
        For Each SecPath As String In My.Computer.FileSystem.GetDirectories(MetaDataPath & "\NSE", FileIO.SearchOption.SearchAllSubDirectories)
            Dim FindReader As New MLReader
            If FindReader.IsMetastockDirectory(SecPath) = True Then
                FindReader.OpenDirectory(SecPath)
                Dim Found As Boolean = FindReader.bSymbolExists(SSymbol) Or FindReader.bSymbolExists(Trim(SSymbol)) Or FindReader.bSymbolExists(SSymbol.ToUpper()) Or FindReader.bSymbolExists(SSymbol.ToUpper().PadRight(14))
                FindReader.CloseDirectory()
                If Found = True Then Return SecPath
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Returns the name (column 2) of the first row in FileEquityList whose symbol matches SSymbol
    ''' and whose series is "EQ", or "" when the file is missing or no row matches. Only the first
    ''' three columns are read, and under Option Compare Text both comparisons ignore case. Any
    ''' exception while reading a row is swallowed and that row skipped. GoTo Last leaves the Using
    ''' block, which disposes the reader.
    ''' </summary>
    Public Function GetSecName(ByVal SSymbol As String) As String
        Dim NSESecName As String = ""
        Dim EQSym As String
        Dim EQName As String
        Dim EQSeries As String
        EQSym = ""
        EQName = ""
        EQSeries = ""
        If Not My.Computer.FileSystem.FileExists(FileEquityList) Then Return NSESecName

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FileEquityList)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()

            While Not MyReader.EndOfData
                Try
                    currentRow = MyReader.ReadFields()
                    Dim currentField As String
                    Dim F As Integer = 1
                    'Loop through fields in the line. 
                    For Each currentField In currentRow
                        Select Case F
                            Case 1
                                EQSym = ""
                                EQSym = currentField
                            Case 2
                                EQName = ""
                                EQName = currentField
                            Case 3
                                EQSeries = ""
                                EQSeries = currentField
                        End Select
                        F = F + 1
                        If F = 4 Then
                            Exit For
                        End If
                    Next
                    If EQSym = SSymbol And EQSeries = "EQ" Then
                        NSESecName = EQName
                        GoTo Last
                    End If
                    Application.DoEvents()
                Catch ex As Exception

                End Try
            End While
        End Using
Last:
        Return (NSESecName)

    End Function
    ''' <summary>
    ''' Returns column 7 of the first row in FileEquityList whose symbol matches SSymbol, whatever
    ''' its series, or "" when none matches. The loop stops at column 7, so the later variables stay
    ''' empty. Unlike GetSecName there is no existence check, so a missing file makes the
    ''' TextFieldParser constructor throw outside the Try.
    ''' </summary>
    Public Function GetISINNumber(ByVal SSymbol As String) As String
        Dim NSEISINNumber As String = ""
        Dim EQSym As String
        Dim EQName As String
        Dim EQSeries As String
        Dim EQYear As String
        Dim EQPAIDUPV As String
        Dim EQFV As String
        Dim EQISIN As String
        Dim EQDateOfListing As String
        Dim EQTradingStartDate As String
        Dim EQSurvIndi As String
        EQSym = ""
        EQName = ""
        EQSeries = ""
        EQYear = ""
        EQPAIDUPV = ""
        EQFV = ""
        EQISIN = ""
        EQDateOfListing = ""
        EQTradingStartDate = ""
        EQSurvIndi = ""

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FileEquityList)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()

            'Loop through all fields in the file. 
            'If any lines are corrupt, skip them and continue parsing. 
            While Not MyReader.EndOfData
                Try
                    currentRow = MyReader.ReadFields()
                    Dim currentField As String
                    Dim F As Integer = 1
                    'Loop through fields in the line. 
                    For Each currentField In currentRow
                        Select Case F
                            Case 1
                                EQSym = ""
                                EQSym = currentField
                            Case 2
                                EQName = ""
                                EQName = currentField
                            Case 3
                                EQSeries = ""
                                EQSeries = currentField
                            Case 4
                                EQYear = ""
                                EQYear = currentField
                            Case 5
                                EQPAIDUPV = ""
                                EQPAIDUPV = currentField
                            Case 6
                                EQFV = ""
                                EQFV = currentField
                            Case 7
                                EQISIN = ""
                                EQISIN = currentField
                            Case 8
                                EQDateOfListing = ""
                                EQDateOfListing = currentField
                            Case 9
                                EQTradingStartDate = ""
                                EQTradingStartDate = currentField
                            Case 10
                                EQSurvIndi = ""
                                EQSurvIndi = currentField
                        End Select
                        F = F + 1
                        If F = 8 Then
                            Exit For
                        End If
                    Next

                    If EQSym = SSymbol Then
                        NSEISINNumber = EQISIN
                        GoTo Last
                    End If
                    Application.DoEvents()

                Catch ex As Exception

                End Try

            End While
        End Using
Last:
        Return (NSEISINNumber)

    End Function
    ''' <summary>
    ''' Rebuilds winmd.dat in the system directory from the template winmdo.dat while keeping its
    ''' MESSAGES rows, then refills its MAPPING table from FileEquityList. The copy runs through
    ''' winmdnew.dat: the template is copied there, every MESSAGES row from winmd.dat is inserted
    ''' into it, and it is copied back over winmd.dat and deleted. Tables other than MESSAGES and
    ''' MAPPING therefore come back as they are in the template.
    ''' </summary>
    Public Sub UpdateMappingTableWithEquityList()
        Dim EQSym As String
        Dim EQName As String
        Dim EQSeries As String
        Dim EQYear As String
        Dim EQISIN As String
        Dim EQFV As String
        Dim EQPAIDUPV As String
        Dim EQDateOfListing As String
        Dim EQTradingStartDate As String
        Dim EQSurvIndi As String
        Dim LineNo As Integer

        Dim sysDirLoc As New System.Text.StringBuilder(MAX_PATH)

        GetSystemDirectory(sysDirLoc, MAX_PATH)


        ' winmd.dat is created from the template first when missing, so the MESSAGES read below
        ' has a database to open.
        If My.Computer.FileSystem.FileExists(sysDirLoc.ToString & "\winmd.dat") = False Then
            My.Computer.FileSystem.CopyFile(sysDirLoc.ToString & "\winmdo.dat", sysDirLoc.ToString & "\winmd.dat", True)
        End If

        My.Computer.FileSystem.CopyFile(sysDirLoc.ToString & "\winmdo.dat", sysDirLoc.ToString & "\winmdnew.dat", True)
        Application.DoEvents()


        Dim ConNewDB As New ADODB.Connection
        Dim PTHDBNEW As String = sysDirLoc.ToString & "\winmdnew.dat"
        ConNewDB.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ConNewDB.Open("Driver={Microsoft Access Driver (*.mdb)};PWD=<database-password>;DBQ=" & PTHDBNEW & "")

        Dim ConDB As New ADODB.Connection
        Dim PTHDB As String = sysDirLoc.ToString & "\winmd.dat"
        ConDB.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ConDB.Open("Driver={Microsoft Access Driver (*.mdb)};PWD=<database-password>;DBQ=" & PTHDB & "")

        Dim OLDRS As New ADODB.Recordset
        OLDRS.Open("select [UID], [Date], [Subject], [MSGText], [VisitURL], [PictureName], [RTFName], [IsRead], [IsDeleted] from [MESSAGES]", ConDB)
        If OLDRS.EOF = False Then
            OLDRS.MoveFirst()
        End If

        Do While OLDRS.EOF = False
            Dim DT As Date
            DT = CDate(OLDRS.Fields("Date").Value)
            ' The date is written as a #MM/dd/yyyy# literal, month first; the "/" in the format
            ' string is the current culture's date separator. Text fields have single quotes
            ' doubled, and the two flags become the literals yes or No.
            ConNewDB.Execute("insert into MESSAGES ([UID], [Date], [Subject], [MSGText], [VisitURL], [PictureName], [RTFName], [IsRead], [IsDeleted])" & _
                             " values ( '" & Replace(OLDRS.Fields("UID").Value & "", "'", "''") & "', #" & Format(DT, "MM/dd/yyyy") & "#, '" & Replace(OLDRS.Fields("Subject").Value & "", "'", "''") & "', '" & Replace(OLDRS.Fields("MSGText").Value & "", "'", "''") & "', '" & Replace(OLDRS.Fields("VisitURL").Value & "", "'", "''") & "', '" & Replace(OLDRS.Fields("PictureName").Value & "", "'", "''") & "', '" & Replace(OLDRS.Fields("RTFName").Value & "", "'", "''") & "', " & IIf(OLDRS.Fields("IsRead").Value, "yes", "No") & ", " & IIf(OLDRS.Fields("IsDeleted").Value, "yes", "No") & ")")
            OLDRS.MoveNext()
        Loop

        OLDRS.Close()
        OLDRS = Nothing
        ConDB.Close()
        ConDB = Nothing
        ConNewDB.Close()
        ConNewDB = Nothing

        ' The copy back runs only after all three objects are closed, so neither database file is
        ' open during the overwrite.
        My.Computer.FileSystem.CopyFile(sysDirLoc.ToString & "\winmdnew.dat", sysDirLoc.ToString & "\winmd.dat", True)
        Application.DoEvents()

        If My.Computer.FileSystem.FileExists(sysDirLoc.ToString & "\winmdnew.dat") = True Then
            My.Computer.FileSystem.DeleteFile(sysDirLoc.ToString & "\winmdnew.dat")
        End If

        Application.DoEvents()

        Dim ConMapDB As New ADODB.Connection
        Dim PTHDB2 As String = sysDirLoc.ToString & "\winmd.dat"
        ConMapDB.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ConMapDB.Open("Driver={Microsoft Access Driver (*.mdb)};PWD=<database-password>;DBQ=" & PTHDB2 & "")

        ' MAPPING is emptied before the refill, so symbols no longer in the current list disappear
        ' from it.
        ConMapDB.Execute("delete from MAPPING")

        LineNo = 0

        EQSym = ""
        EQName = ""
        EQSeries = ""
        EQYear = ""
        EQPAIDUPV = ""
        EQFV = ""
        EQISIN = ""
        EQDateOfListing = ""
        EQTradingStartDate = ""
        EQSurvIndi = ""


        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FileEquityList)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()

            'Loop through all fields in the file. 
            'If any lines are corrupt, skip them and continue parsing. 
            While Not MyReader.EndOfData
                Try
                    LineNo = MyReader.LineNumber
                    currentRow = MyReader.ReadFields()
                    Dim currentField As String
                    Dim F As Integer = 1
                    'Loop through fields in the line. 
                    For Each currentField In currentRow
                        Select Case F
                            Case 1
                                EQSym = ""
                                EQSym = currentField
                            Case 2
                                EQName = ""
                                ' Single quotes in names become backticks, while the symbol and
                                ' ISIN have theirs doubled; both keep the SQL text well formed.
                                EQName = Replace(currentField, "'", "`")
                            Case 3
                                EQSeries = ""
                                EQSeries = currentField
                            Case 4
                                EQYear = ""
                                EQYear = currentField
                            Case 5
                                EQPAIDUPV = ""
                                EQPAIDUPV = currentField
                            Case 6
                                EQFV = ""
                                EQFV = currentField
                            Case 7
                                EQISIN = ""
                                EQISIN = currentField
                            Case 8
                                EQDateOfListing = ""
                                EQDateOfListing = currentField
                            Case 9
                                EQTradingStartDate = ""
                                EQTradingStartDate = currentField
                            Case 10
                                EQSurvIndi = ""
                                EQSurvIndi = currentField
                        End Select
                        F = F + 1
                        ' The loop stops once F reaches 8, so only columns 1 to 7 are read and the
                        ' last three variables stay empty.
                        If F = 8 Then
                            Exit For
                        End If
                    Next
                    If LineNo <> 1 Then
                        ' Rows after the header are stored only when the ISIN starts with "INE",
                        ' ignoring case; all other rows are left out of MAPPING.
                        If Mid(EQISIN, 1, 3).ToUpper = "INE" Then
                            ConMapDB.Execute("insert into MAPPING (SYMBOL, NAME, ISIN) values ( '" & Replace(EQSym, "'", "''") & "', '" & EQName & "', '" & Replace(EQISIN, "'", "''") & "')")
                        End If
                    End If
                    Application.DoEvents()
                Catch ex As Exception
                End Try
            End While
        End Using
        ConMapDB.Close()
    End Sub
    ''' <summary>
    ''' Downloads FromURL to PathAndFileName through the Inet1 control on frmUpdateSecurities, in up
    ''' to three rounds. Each round sets NameForCSVFile and the URL, starts the request, then spins
    ''' with DoEvents until a file appears at NameForCSVFile or 15 seconds pass; success is judged
    ''' by whether PathAndFileName exists. The worst case is 3 × 15 = 45 seconds of waiting plus the
    ''' pauses.
    ''' </summary>
    Public Function DownloadFileFromWebMethod2(ByVal FromURL As String, ByVal PathAndFileName As String, Optional ByVal IsSunday As Boolean = False) As Boolean
        Dim RetTimes As Integer = 1

        While RetTimes <= 3

            NameForCSVFile = ""
            NameForCSVFile = PathAndFileName
            frmUpdateSecurities.Inet1.URL = FromURL
            frmUpdateSecurities.Inet1.Execute()

            Dim STTM As DateTime
            STTM = Now

            ' The wait tests NameForCSVFile rather than the parameter, and DoEvents lets other
            ' handlers run during it; the success check after the loop uses PathAndFileName.
            While My.Computer.FileSystem.FileExists(NameForCSVFile) = False
                Application.DoEvents()
                ' DateDiff counts whole seconds between the start time and now, so the loop gives
                ' up at the first check made 15 or more seconds after the request started.
                If DateDiff(DateInterval.Second, STTM, Now) >= 15 Then
                    Exit While
                End If
            End While
            Application.DoEvents()

            If My.Computer.FileSystem.FileExists(PathAndFileName) = True Then
                DownloadFileFromWebMethod2 = True
                Exit While
            Else
                DownloadFileFromWebMethod2 = False
                Sleep(100)

            End If
            RetTimes = RetTimes + 1
        End While
        Application.DoEvents()
    End Function
    ''' <summary>
    ''' Downloads the CSV for index NDX and passes it to UpdateIndicesData, trying up to three times
    ''' and stopping as soon as a file arrives. Each DownloadFileFromWebMethod2 call makes up to
    ''' three requests of up to 15 seconds, so the whole method can wait about 9 × 15 = 135 seconds.
    ''' FRMDT and TDT are parsed with Convert.ToDateTime on every pass, so text the current culture
    ''' cannot read throws FormatException.
    ''' </summary>
    Public Sub GetIndicesData(ByVal NDX As String, ByVal FRMDT As String, ByVal TDT As String)
        Dim I As Integer = 0
        Do Until I = 3
            Dim F1 As Date
            Dim F2 As Date
            Dim FROMDATE As String
            Dim TODATE As String

            F1 = Convert.ToDateTime(FRMDT)
            F2 = Convert.ToDateTime(TDT)

            NDX = Trim(NDX)
            FROMDATE = Format(F1.Day, "00") & "-" & Format(F1.Month, "00") & "-" & F1.Year
            TODATE = Format(F2.Day, "00") & "-" & Format(F2.Month, "00") & "-" & F2.Year


            Dim NDXx As String
            Dim POST_URL As String
            Dim ReadFROM As String
            Dim STORETO As String

            NDXx = NDX
            POST_URL = NSEIndicesPostURL
            ReadFROM = NSEIndicesGetDataFromURL
            STORETO = "D:\Meta-Chart\TEMP"

            Application.DoEvents()

            Dim NDX1 As String
            Dim NDX2 As String
            Dim NDXStr As String
            Dim GetFROM As String

            NDX1 = NDX
            NDX1 = Replace(NDX1, " ", "%20")
            NDX2 = Replace(Trim(NDXx.ToUpper), " ", "%20")
            ' The URL is NSEIndicesGetDataFromURL followed by the trimmed, upper-cased index name
            ' with spaces as %20 and ".csv": "cnx it" gives the prefix followed by "CNX%20IT.csv".
            NDXStr = ReadFROM & NDX2 & ".csv"

            ' Each attempt downloads to a fresh GUID-named file under TMPPath, so a file from an
            ' earlier attempt is never mistaken for this one.
            GetFROM = TMPPath & "\" & Guid.NewGuid.ToString.ToUpper
            Application.DoEvents()
            If My.Computer.FileSystem.FileExists(GetFROM) Then
                My.Computer.FileSystem.DeleteFile(GetFROM)
            End If

            Application.DoEvents()
            DownloadFileFromWebMethod2(NDXStr, GetFROM)

            Application.DoEvents()
            If My.Computer.FileSystem.FileExists(GetFROM) = True Then
                UpdateIndicesData(NDX, GetFROM)
                Exit Do
            End If
            I = I + 1
        Loop
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Appends each data row of the index file FLName to the security for NDX in the INDICES
    ''' folder. Columns 1 to 6 are read as date, open, high, low, close and volume, and a "-" in any
    ''' price or volume column becomes "0". The header row (first column "DATE", any case) is
    ''' skipped. The symbol is NDX with spaces removed and upper-cased; the unpadded spelling is
    ''' opened first, and the padded one, if it exists, reopens the security. Unlike the stock
    ''' updates, no first/last-date header is written here.
    ''' </summary>
    Public Sub UpdateIndicesData(ByVal NDX As String, ByVal FLName As String)
        Dim MSProgPath As String = (MetaDataPath & "\NSE\INDICES")
        Dim INDX As String = Replace(NDX, " ", "")

        Dim CSVDATE As String = "0"
        Dim CSVOPEN As String = "0"
        Dim CSVHIGH As String = "0"
        Dim CSVLOW As String = "0"
        Dim CSVCLOSE As String = "0"
        Dim CSVVOLUME As String = "0"

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FLName)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()

            'Loop through all fields in the file. 
            While Not MyReader.EndOfData
                currentRow = MyReader.ReadFields()
                Dim currentField As String
                Dim F As Integer = 1
                'Loop through fields in the line. 
                For Each currentField In currentRow
                    Select Case F
                        Case 1
                            CSVDATE = ""
                            CSVDATE = currentField
                        Case 2
                            CSVOPEN = ""
                            CSVOPEN = currentField
                            If CSVOPEN = "-" Then
                                CSVOPEN = "0"
                            End If
                        Case 3
                            CSVHIGH = ""
                            CSVHIGH = currentField
                            If CSVHIGH = "-" Then
                                CSVHIGH = "0"
                            End If
                        Case 4
                            CSVLOW = "0"
                            CSVLOW = currentField
                            If CSVLOW = "-" Then
                                CSVLOW = "0"
                            End If
                        Case 5
                            CSVCLOSE = ""
                            CSVCLOSE = currentField
                            If CSVCLOSE = "-" Then
                                CSVCLOSE = "0"
                            End If
                        Case 6
                            CSVVOLUME = ""
                            CSVVOLUME = currentField
                            If CSVVOLUME = "-" Then
                                CSVVOLUME = "0"
                            End If

                    End Select
                    F = F + 1

                    If F = 7 Then
                        Exit For
                    End If
                Next

                If CSVDATE.ToUpper <> "DATE" Then
                    ' A row whose first column contains "Not Found" ends the method at once, so
                    ' inetINDICESUpdated is not set for that file.
                    If InStr(CSVDATE, "Not Found") <> 0 Then
                        Exit Sub
                    End If
                    Application.DoEvents()
                    Dim Path As String

                    Path = MetaDataPath & "\NSE\INDICES"

                    Dim NDT As Date
                    Dim FROMDATE As String
                    ' The date text is parsed with the current culture and turned into yyyymmdd as
                    ' in the other update methods.
                    NDT = Convert.ToDateTime(CSVDATE)
                    Dim yy As String = CStr(NDT.Year)
                    Dim mm As String = NDT.Month.ToString.PadLeft(2, "0")
                    FROMDATE = yy & mm & NDT.Day.ToString.PadLeft(2, "0")


                    Dim NEWDD As New MLWriter


                    ' The directory and security are opened and closed once per row.
                    NEWDD.OpenDirectory(Path)

                    Dim SecSymg As String = Replace(NDX, " ", "")
                    If NEWDD.bSymbolExists(SecSymg.ToUpper) Then
                        NEWDD.OpenSecurityBySymbol(SecSymg.ToUpper)
                    End If
                    If NEWDD.bSymbolExists(SecSymg.ToUpper.PadRight(14)) Then
                        NEWDD.OpenSecurityBySymbol(SecSymg.ToUpper.PadRight(14))
                    End If

                    NEWDD.AppendDataRec(FROMDATE, 0, CSVOPEN, CSVHIGH, CSVLOW, CSVCLOSE, CSVVOLUME, 0)

                    Application.DoEvents()
                    NEWDD.CloseSecurity()
                    NEWDD.CloseDirectory()

                End If
                Application.DoEvents()

            End While
        End Using
        CurrentPortfolio = Nothing
        Dim PTH As String
        PTH = (MetaDataPath & "\NSE\INDICES")

        Dim NSESYM2 As String = Replace(NDX, " ", "")
        Application.DoEvents()
        On Error Resume Next
        ' Reached only after the whole file has been read; with On Error Resume Next in force,
        ' nothing from here on raises.
        inetINDICESUpdated = True

    End Sub
    ''' <summary>
    ''' Writes DT, encrypted, as the only line of the hidden marker file. The folder is PTH when
    ''' given, otherwise vMDFolderPath when CalledFromFrmMain is True, otherwise MetaDataPath. DT is
    ''' parsed with CDate and stored in dd-MMM-yyyy form before encryption with Simple3Des, and
    ''' GetLastUpdationDateFromDATfile decrypts that same line. An existing file has its attributes
    ''' reset to Normal and is deleted first, and the new file is marked Hidden after the write.
    ''' </summary>
    Public Sub UpdateLastUpdationDateFile(ByVal DT As String, Optional ByVal PTH As String = "")

        Dim DtLastUpdated As Date
        Dim EncLastDateUpdated As String
        Dim FPth As String
        Dim objWriter As System.IO.StreamWriter
        Dim FILPth As String = ""
        If CalledFromFrmMain = False Then
            FILPth = MetaDataPath
        Else
            FILPth = vMDFolderPath
        End If
        If PTH <> "" Then FILPth = PTH
        FPth = (FILPth & "\Meta-Data® - © ELDELIN Solutions Private Limited")

        Dim Enc3DES As New Simple3Des("<encryption-key>")

        DtLastUpdated = CDate(DT)
        EncLastDateUpdated = Enc3DES.EncryptData(Format(DtLastUpdated, "dd-MMM-yyyy"))
        If My.Computer.FileSystem.FileExists(FPth) = True Then
            System.IO.File.SetAttributes(FPth, IO.FileAttributes.Normal)
            Application.DoEvents()
            My.Computer.FileSystem.DeleteFile(FPth)
        End If
        ' With the old file gone, opening in append mode creates a new, empty file, so it ends up
        ' holding exactly one line.
        objWriter = My.Computer.FileSystem.OpenTextFileWriter(FPth, True)

        objWriter.WriteLine(EncLastDateUpdated)
        objWriter.Close()
        System.IO.File.SetAttributes(FPth, IO.FileAttributes.Hidden)
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Fills the four SQL server fields from the first four columns of ssd.tmp in the temp folder,
    ''' the file OpenWebConnection downloads just before calling this. Every row overwrites the
    ''' fields, so the last row wins, and rows that fail to parse are skipped. When the file is
    ''' missing the fields stay empty.
    ''' </summary>
    Public Sub GetSQLServerDetails()
        SQLServerIP = ""
        SQLServerUser = ""
        SQLServerPWD = ""
        SQLServerName = ""

        Dim sysDirLoc As New System.Text.StringBuilder(MAX_PATH)
        GetSystemDirectory(sysDirLoc, MAX_PATH)
        Dim F1 As String
        F1 = My.Computer.FileSystem.SpecialDirectories.Temp & "\ssd.tmp"
        If My.Computer.FileSystem.FileExists(F1) = False Then
            Exit Sub
        End If

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(F1)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()
            While Not MyReader.EndOfData
                Try
                    currentRow = MyReader.ReadFields()
                    Dim currentField As String
                    Dim F As Integer = 1
                    For Each currentField In currentRow
                        Select Case F
                            Case 1
                                SQLServerIP = ""
                                SQLServerIP = currentField
                            Case 2
                                SQLServerUser = ""
                                SQLServerUser = currentField
                            Case 3
                                SQLServerPWD = ""
                                SQLServerPWD = currentField
                            Case 4
                                SQLServerName = ""
                                SQLServerName = currentField
                        End Select
                        F = F + 1
                        If F = 5 Then
                            Exit For
                        End If
                    Next
                    Application.DoEvents()
                Catch ex As Exception
                End Try
            End While
        End Using

    End Sub
    ''' <summary>
    ''' Loads the URL fields and CSVORZIP from key/value rows in mdu2.dat in the system directory.
    ''' Column 1 is the key and column 2 the value; keys are matched by Select Case, which ignores
    ''' case under Option Compare Text, unknown keys are ignored, and a key that appears twice keeps
    ''' its last value. The URL fields are cleared first, so a missing file or key leaves them
    ''' empty.
    ''' </summary>
    Public Sub UpdateNSEURLs()
        NSEEquityList = ""
        NSENiftyList = ""
        NSEChangeInSymbol = ""
        NSEChangeInName = ""


        NSEIndicesPostURL = ""
        NSEIndicesGetDataFromURL = ""
        NSECMDaywiseURL = ""

        Dim sysDirLoc As New System.Text.StringBuilder(MAX_PATH)

        GetSystemDirectory(sysDirLoc, MAX_PATH)
        Dim FPth As String
        FPth = sysDirLoc.ToString & "\mdu2.dat"
        If My.Computer.FileSystem.FileExists(FPth) = False Then
            Exit Sub
        End If
        Dim FLD1 As String = ""
        Dim FLD2 As String = ""
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FPth)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()

            While Not MyReader.EndOfData
                Try
                    currentRow = MyReader.ReadFields()
                    Dim currentField As String
                    Dim F As Integer = 1
                    For Each currentField In currentRow
                        ' FLD1 and FLD2 carry over between rows, so a row with only one column
                        ' pairs its key with the previous row's value.
                        Select Case F
                            Case 1
                                FLD1 = ""
                                FLD1 = currentField

                            Case 2
                                FLD2 = ""
                                FLD2 = currentField
                        End Select
                        F = F + 1
                        If F = 3 Then
                            Exit For
                        End If
                    Next
                    Select Case FLD1
                        Case Is = "NSEChangeInName"
                            NSEChangeInName = FLD2
                        Case Is = "NSEChangeInSymbol"
                            NSEChangeInSymbol = FLD2
                        Case Is = "NSECMDaywiseURL"
                            NSECMDaywiseURL = FLD2
                        Case Is = "NSEEquityList"
                            NSEEquityList = FLD2
                        Case Is = "NSEIndicesGetDataFromURL"
                            NSEIndicesGetDataFromURL = FLD2
                        Case Is = "NSEIndicesPostURL"
                            NSEIndicesPostURL = FLD2
                        Case Is = "NSENiftyList"
                            NSENiftyList = FLD2
                        Case Is = "CSVORZIP"
                            CSVORZIP = FLD2


                    End Select

                    Application.DoEvents()
                Catch ex As Exception
                End Try
            End While
        End Using

    End Sub
    ''' <summary>
    ''' Copies new messages from the server into the MESSAGES table of winmd.dat. It opens WEBCon
    ''' with the normal timeout and returns False if that fails, True otherwise. Common messages
    ''' and, when a user ID is in the registry, messages for that user are read for this product or
    ''' 'ALL' from the date in frmMain.txtUpdatedUpto onward. A message is copied only when no local
    ''' row has the same date and subject, and its picture and RTF files go into the mdm folder.
    ''' Both connections are closed at the end.
    ''' </summary>
    Public Function CheckForNewMessage() As Boolean

        Dim RetMSG As Boolean = False
        ' Clearing the flag makes OpenWebConnection leave WEBCon open for the queries below.
        JustChekingInternetConnection = False
        If OpenWebConnection() = False Then
            Exit Function
        End If
        RetMSG = True


        Dim sysDirLoc As New System.Text.StringBuilder(MAX_PATH)
        GetSystemDirectory(sysDirLoc, MAX_PATH)
        Dim Con As New ADODB.Connection
        Dim RS As New ADODB.Recordset

        If My.Computer.FileSystem.DirectoryExists(sysDirLoc.ToString & "\mdm") = False Then
            My.Computer.FileSystem.CreateDirectory(sysDirLoc.ToString & "\mdm")
        End If

        Dim PTHDB As String = sysDirLoc.ToString & "\winmd.dat"
        If My.Computer.FileSystem.FileExists(sysDirLoc.ToString & "\winmd.dat") = False Then
            My.Computer.FileSystem.CopyFile(sysDirLoc.ToString & "\winmdo.dat", sysDirLoc.ToString & "\winmd.dat", True)
        End If

        Con.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Con.Open("Driver={Microsoft Access Driver (*.mdb)};PWD=<database-password>;DBQ=" & PTHDB & "")

        NewMessageArrived = False

        ' The cutoff is the text of frmMain.txtUpdatedUpto passed as a quoted string, with single
        ' quotes doubled.
        RS.Open("select * from [COMMONMESSAGE] where ([Product] = 'Meta-Data' or [Product] = 'ALL') and [Date] >= '" & Replace(frmMain.txtUpdatedUpto.Text, "'", "''") & "' order by [Date]", WEBCon)
        If RS.EOF = False Then
            RS.MoveFirst()
        End If

        Dim DT As Date

        Do While RS.EOF = False

            Dim RS1 As New ADODB.Recordset
            DT = CDate(RS.Fields("Date").Value)
            ' A message counts as already stored when a local row has the same day (the
            ' dd-MMM-yyyy format drops the time) and the same subject.
            RS1.Open("select * from MESSAGES where [Date] = #" & Format(DT, "dd-MMM-yyyy") & "# and [Subject] = '" & Replace(RS.Fields("Subject").Value & "", "'", "''") & "'", Con)
            If RS1.EOF = True Then

                RS1.Close()
                Dim PIC As String = ""
                ' The picture is only downloaded when the server-supplied name, joined to the mdm
                ' path, still resolves inside mdm; a name such as "..\x.bmp" fails
                ' IsPathInsideFolder and an empty PictureName is stored instead.
                If IsDBNull(RS.Fields("PictureName").Value) = False Then
                    PIC = sysDirLoc.ToString & "\mdm\" & RS.Fields("PictureName").Value
                    If IsPathInsideFolder(sysDirLoc.ToString & "\mdm", PIC) Then
                        DownloadFileFromWeb("https://www.sbcmsolutions.example/download/MSGPICS/" & RS.Fields("PictureName").Value, PIC)
                    Else
                        PIC = ""
                    End If
                End If
                Dim RTF As String = ""
                If IsDBNull(RS.Fields("RTFName").Value) = False Then
                    RTF = sysDirLoc.ToString & "\mdm\" & RS.Fields("RTFName").Value
                    If IsPathInsideFolder(sysDirLoc.ToString & "\mdm", RTF) Then
                        DownloadFileFromWeb("https://www.sbcmsolutions.example/download/MSGRTFS/" & RS.Fields("RTFName").Value, RTF)
                    Else
                        RTF = ""
                    End If
                End If

                DT = CDate(RS.Fields("Date").Value)

                ' The insert stores the local paths, not the server names, in PictureName and
                ' RTFName; IsRead and IsDeleted are left to the table.
                Con.Execute("insert into MESSAGES ([Date], [Subject], [MSGText], [VisitURL], [PictureName], [RTFName])" & _
                " values ( #" & Format(DT, "dd-MMM-yyyy") & "#, '" & Replace(RS.Fields("Subject").Value & "", "'", "''") & "', '" & Replace(RS.Fields("MSGText").Value & "", "'", "''") & "', '" & Replace(RS.Fields("VisitURL").Value & "", "'", "''") & "', '" & Replace(PIC, "'", "''") & "', '" & Replace(RTF, "'", "''") & "')")
                NewMessageArrived = True

            Else
                RS1.Close()
            End If
            RS1 = Nothing
            RS.MoveNext()
        Loop

        RS.Close()

        ' The user-specific pass repeats the common pass against USERMESSAGE, filtered by the
        ' registry UID as well.
        If GetUIDFromRegistry() <> "" Then

            RS.Open("select * from [USERMESSAGE] where ([Product] = 'Meta-Data' or [Product] = 'ALL') and [Date] >= '" & Replace(frmMain.txtUpdatedUpto.Text, "'", "''") & "' and [UID] = '" & Replace(mdlRegistration.GetUIDFromRegistry(), "'", "''") & "' order by [Date]", WEBCon)
            If RS.EOF = False Then
                RS.MoveFirst()
            End If

            Do While RS.EOF = False

                Dim RS1 As New ADODB.Recordset
                DT = CDate(RS.Fields("Date").Value)
                RS1.Open("select * from MESSAGES where [Date] = #" & Format(DT, "dd-MMM-yyyy") & "# and [Subject] = '" & Replace(RS.Fields("Subject").Value & "", "'", "''") & "'", Con)
                If RS1.EOF = True Then

                    RS1.Close()
                    Dim PIC As String = ""
                    If IsDBNull(RS.Fields("PictureName").Value) = False Then
                        PIC = sysDirLoc.ToString & "\mdm\" & RS.Fields("PictureName").Value
                        If IsPathInsideFolder(sysDirLoc.ToString & "\mdm", PIC) Then
                            DownloadFileFromWeb("https://www.sbcmsolutions.example/download/MSGPICS/" & RS.Fields("PictureName").Value, PIC)
                        Else
                            PIC = ""
                        End If
                    End If
                    Dim RTF As String = ""
                    If IsDBNull(RS.Fields("RTFName").Value) = False Then
                        RTF = sysDirLoc.ToString & "\mdm\" & RS.Fields("RTFName").Value
                        If IsPathInsideFolder(sysDirLoc.ToString & "\mdm", RTF) Then
                            DownloadFileFromWeb("https://www.sbcmsolutions.example/download/MSGRTFS/" & RS.Fields("RTFName").Value, RTF)
                        Else
                            RTF = ""
                        End If
                    End If

                    DT = CDate(RS.Fields("Date").Value)

                    Con.Execute("insert into MESSAGES ([Date], [Subject], [MSGText], [VisitURL], [PictureName], [RTFName])" & _
                    " values ( #" & Format(DT, "dd-MMM-yyyy") & "#, '" & Replace(RS.Fields("Subject").Value & "", "'", "''") & "', '" & Replace(RS.Fields("MSGText").Value & "", "'", "''") & "', '" & Replace(RS.Fields("VisitURL").Value & "", "'", "''") & "', '" & Replace(PIC, "'", "''") & "', '" & Replace(RTF, "'", "''") & "')")
                    NewMessageArrived = True
                Else

                    RS1.Close()

                End If
                RS1 = Nothing
                RS.MoveNext()
            Loop

            RS.Close()

        End If
        RS = Nothing

        Con.Close()
        Con = Nothing
        ' WEBCon is closed but not set to Nothing, so later callers find a closed connection
        ' object.
        WEBCon.Close()

        Return (RetMSG)
    End Function
    ''' <summary>
    ''' Returns True only when Candidate, after full-path normalisation, lies under BaseFolder. The
    ''' base gets exactly one trailing separator, so a sibling folder sharing its prefix is not
    ''' taken for a child. Example with base X:\sys\mdm: X:\sys\mdm\a.rtf passes, X:\sys\mdm2\a.rtf
    ''' fails on the separator, and X:\sys\mdm\..\a.rtf normalises to X:\sys\a.rtf and fails. The
    ''' comparison ignores case, and any exception from GetFullPath, such as one for invalid
    ''' characters, gives False.
    ''' </summary>
    Private Function IsPathInsideFolder(ByVal BaseFolder As String, ByVal Candidate As String) As Boolean
        Try
            Dim BaseFull As String = System.IO.Path.GetFullPath(BaseFolder).TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            Dim FullName As String = System.IO.Path.GetFullPath(Candidate)
            Return FullName.StartsWith(BaseFull, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets the short-date format of the system default locale to dd/MM/yyyy through SetLocaleInfoA
    ''' and, only when that call succeeds, posts WM_SETTINGCHANGE to all top-level windows so they
    ''' can pick up the change.
    ''' </summary>
    Public Sub ConvertSysDateTo_ddmmyyyy()
        Dim DTF As System.Globalization.DateTimeFormatInfo = _
            System.Globalization.DateTimeFormatInfo.CurrentInfo
        MsgBox(DTF.ToString())

        Dim lcid As Long
        Dim LCT As Long
        Dim LCD As String

        lcid = GetSystemDefaultLCID()
        LCT = LOCALE_SSHORTDATE
        LCD = "dd/MM/yyyy"

        'CHANGE LOCALE INFO AND CHECK TO MAKE SURE IT WORKED
        If SetLocaleInfo(lcid, LCT, LCD) Then
            'NOTIFY EVERYTHING ELSE OF THE CHANGE
            PostMessage(HWND_BROADCAST, WM_SETTINGCHANGE, 0, 0)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Val reads the leading number, so "03" and "3" both give "Mar" and "12x" gives "Dec";
    ''' anything outside 1 to 12, or text with no leading number, leaves the result unassigned and
    ''' returns Nothing.
    ''' </summary>
    Public Function MonthInWords(ByVal MNTH As String) As String

        Select Case Val(MNTH)
            Case 1
                MonthInWords = "Jan"
            Case 2
                MonthInWords = "Feb"
            Case 3
                MonthInWords = "Mar"
            Case 4
                MonthInWords = "Apr"
            Case 5
                MonthInWords = "May"
            Case 6
                MonthInWords = "Jun"
            Case 7
                MonthInWords = "Jul"
            Case 8
                MonthInWords = "Aug"
            Case 9
                MonthInWords = "Sep"
            Case 10
                MonthInWords = "Oct"
            Case 11
                MonthInWords = "Nov"
            Case 12
                MonthInWords = "Dec"
        End Select

    End Function
    ''' <summary>
    ''' Compares the program version held in GENERALINFO on the server with the PROGVersion registry
    ''' value; WEBCon must already be open. With no registry value yet, the server version is
    ''' written there and to frmMain.lblVersion and no update is flagged. Otherwise
    ''' NewVersionFoundOnWeb becomes True when the trimmed strings differ, and NewVersionNumber
    ''' takes the server version. The test is plain inequality, not an ordering, so "1.9" against
    ''' "1.10" counts as new either way. When the query returns no row, nothing is flagged.
    ''' </summary>
    Public Sub CheckForNewVersionOfEXE()
        Dim RS As New ADODB.Recordset
        NewVersionFoundOnWeb = False
        RS.Open("select PROGVersion from [GENERALINFO] where [Description] = 'Meta-Data'", WEBCon)
        If RS.EOF = False Then

            Dim CRV As String = ""
            CRV = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "PROGVersion", "")
            If CRV = "" Then
                My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "PROGVersion", Trim(RS.Fields("PROGVersion").Value.ToString))
                frmMain.lblVersion.Text = Trim(RS.Fields("PROGVersion").Value.ToString)
                NewVersionFoundOnWeb = False
                Application.DoEvents()
                Exit Sub
            End If

            If Trim(RS.Fields("PROGVersion").Value.ToString) = Trim(CRV) Then
            Else
                NewVersionFoundOnWeb = True
            End If
            NewVersionNumber = Trim(RS.Fields("PROGVersion").Value.ToString)
        End If
        RS.Close()

    End Sub
    ''' <summary>
    ''' Downloads a new executable through frmDownloadUpdates and installs it when
    ''' MetaDataUpdatesDownloadComplete is True. The order matters: the old backup is deleted first,
    ''' because RenameFile throws when the target name already exists; the running executable is
    ''' then renamed to the backup name, the download is moved into its place, and the registry
    ''' version is set to NewVersionNumber, which CheckForNewVersionOfEXE must have set beforehand.
    ''' </summary>
    Public Sub DownloadNewUpdates()
        MetaDataUpdates = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & Guid.NewGuid.ToString

        Dim FRMDNF As New frmDownloadUpdates
        ' MetaDataUpdates is set before the dialog opens and is the file moved into place below;
        ' ShowDialog blocks until the form closes.
        FRMDNF.ShowDialog()

        If MetaDataUpdatesDownloadComplete = True Then

            Dim PTH As String
            PTH = My.Application.Info.DirectoryPath & "\oldMETA-DATA.exe"
            If My.Computer.FileSystem.FileExists(PTH) = True Then
                My.Computer.FileSystem.DeleteFile(PTH)
            End If
            Application.DoEvents()


            Dim PTH1 As String

            PTH1 = My.Application.Info.DirectoryPath & "\META-DATA.exe"

            If My.Computer.FileSystem.FileExists(PTH1) = True Then
                My.Computer.FileSystem.RenameFile(PTH1, "oldMETA-DATA.exe")
            End If
            Application.DoEvents()

            My.Computer.FileSystem.MoveFile(MetaDataUpdates, PTH1, True)
            Application.DoEvents()

            FRMDNF = Nothing


            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ELDELIN Solutions\Meta-Data", "PROGVersion", NewVersionNumber)

            Application.DoEvents()
            MsgBox(" NEW Updates for Meta-Data® are Downloaded     " & vbCrLf & _
                                vbCrLf & _
                                " Please Re-Start Meta-Data®....    ", MsgBoxStyle.Information, "Meta-Chrt™")
            ' The End statement that follows stops the process immediately, so this message is the
            ' last thing shown and the new file runs only after a restart.
            Application.DoEvents()
            End
        End If
        FRMDNF = Nothing
    End Sub
    ''' <summary>
    ''' Makes sure the local database winmd.dat exists and can be opened: the mdm folder is created,
    ''' the file is copied from the template winmdo.dat if missing, and a test connection is opened
    ''' and closed. If the copy or the open fails, L0 overwrites winmd.dat with the template,
    ''' discarding its contents. The folder creation runs before On Error GoTo, so an error there
    ''' reaches the caller.
    ''' </summary>
    Public Sub CheckStatusOfWINMD()

        Dim sysDirLoc As New System.Text.StringBuilder(MAX_PATH)
        GetSystemDirectory(sysDirLoc, MAX_PATH)
        Dim CON As New ADODB.Connection
        If My.Computer.FileSystem.DirectoryExists(sysDirLoc.ToString & "\mdm") = False Then
            My.Computer.FileSystem.CreateDirectory(sysDirLoc.ToString & "\mdm")
        End If

        Dim PTHDB As String = sysDirLoc.ToString & "\winmd.dat"

        On Error GoTo L0
        If My.Computer.FileSystem.FileExists(sysDirLoc.ToString & "\winmd.dat") = False Then
            My.Computer.FileSystem.CopyFile(sysDirLoc.ToString & "\winmdo.dat", sysDirLoc.ToString & "\winmd.dat", True)
        End If

        CON.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        CON.Open("Driver={Microsoft Access Driver (*.mdb)};PWD=<database-password>;DBQ=" & PTHDB & "")

        CON.Close()
        CON = Nothing

        Exit Sub
L0:
        My.Computer.FileSystem.CopyFile(sysDirLoc.ToString & "\winmdo.dat", sysDirLoc.ToString & "\winmd.dat", True)


    End Sub
    ''' <summary>
    ''' Returns True when the caller should stop because of battery power. On mains power, or when
    ''' the line status is Unknown, it returns False without asking. Otherwise the fraction becomes
    ''' a percentage: 0.12 gives 12, below 15, so a warning is shown and True returned; 0.5 gives
    ''' 50, and the user is asked, with Yes returning False and No returning True.
    ''' </summary>
    Public Function CheckForBattery() As Boolean

        Dim pwr As PowerStatus = SystemInformation.PowerStatus
        Dim BatPercent As Single = pwr.BatteryLifePercent * 100
        If pwr.PowerLineStatus <> PowerLineStatus.Offline Then
            Return (False)
        End If

        If BatPercent < 15 Then

            MsgBox("Your Computer is running on LOW Battery Power" & " (" & BatPercent & "%" & " available)" & vbCrLf & vbCrLf & _
                "To Continue, please connect to the External Power Supply", MsgBoxStyle.Critical, "Meta-Data®")
            Return (True)

        End If

        If MsgBox("Your Computer is running on Battery Power" & " (" & BatPercent & "%" & " available)" & vbCrLf & vbCrLf & _
                "Do you want to Continue ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Meta-Data®") = MsgBoxResult.Yes Then

            Return (False)

        End If

        Return (True)

    End Function
    ''' <summary>
    ''' Encodes commas and line breaks as single marker characters so text can sit in one CSV field;
    ''' AddCommaAndLF reverses it. LF is replaced before CRLF, so a CRLF pair never reaches the CRLF
    ''' step: "a" CR LF "b" becomes "a" CR "ÿ" "b" and then "aëÿb". The &amp; "" turns a Nothing
    ''' result into an empty string.
    ''' </summary>
    Public Function RemoveCommaAndLF(ByVal Exp As String) As String

        Exp = Replace(Exp, ",", "ý")
        Exp = Replace(Exp, vbLf, "ÿ")
        Exp = Replace(Exp, vbCrLf, "é")
        Exp = Replace(Exp, vbCr, "ë")

        Return (Exp & "")

    End Function
    ''' <summary>
    ''' Reverses RemoveCommaAndLF: in "aëÿb" the "ÿ" turns back into LF and then the "ë" into CR,
    ''' giving "a" CR LF "b" again. Any of the four marker characters already present in the
    ''' original text also comes back as a comma or line break.
    ''' </summary>
    Public Function AddCommaAndLF(ByVal Exp As String) As String

        Exp = Replace(Exp, "ý", ",")
        Exp = Replace(Exp, "ÿ", vbLf)
        Exp = Replace(Exp, "é", vbCrLf)
        Exp = Replace(Exp, "ë", vbCr)

        Return (Exp & "")

    End Function
    ''' <summary>
    ''' Appends each row of a multi-index CSV to the matching security in the INDICES folder.
    ''' Columns are index name, date, open, high, low and close, followed by seven more values; the
    ''' header row ("Index Name", any case) is skipped. Each row goes through the same read, append
    ''' and header steps as UpdateMSFilesWithDownloadedNSEData, including the fixed first-date
    ''' check.
    ''' </summary>
    Public Function UpdateMSFilesWithDownloadedNSEINDICESData(ByVal FLName As String, ByVal SortSecurity As Boolean) As Boolean
        Dim LineNo As Integer
        ' Open the CSV file.
        Dim Found As Boolean

        Dim CSVIndexName As String
        Dim CSVDate As String
        Dim CSVOpen As String
        Dim CSVHigh As String
        Dim CSVLow As String
        Dim CSVClose As String
        Dim CSVAdjClose As String
        Dim CSVvolume As String
        Dim CSVYtd As String
        Dim CSVPe As String
        Dim CSVPb As String
        Dim CSVDy As String
        Dim CSVTr As String

        CSVIndexName = ""
        CSVDate = ""
        CSVOpen = ""
        CSVHigh = ""
        CSVLow = ""
        CSVClose = ""
        CSVAdjClose = ""
        CSVvolume = ""
        CSVYtd = ""
        CSVPe = ""
        CSVPb = ""
        CSVDy = ""
        CSVTr = ""

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(FLName)
            MyReader.TextFieldType = FieldType.Delimited
            MyReader.SetDelimiters(",")
            Dim currentRow As String()

            'Loop through all fields in the file. 
            While Not MyReader.EndOfData
                currentRow = MyReader.ReadFields()
                Dim currentField As String
                Dim F As Integer = 1
                'Loop through fields in the line. 
                For Each currentField In currentRow
                    Select Case F
                        Case 1
                            CSVIndexName = ""
                            CSVIndexName = currentField
                        Case 2
                            CSVDate = ""
                            CSVDate = currentField

                        Case 3
                            CSVOpen = ""
                            CSVOpen = currentField

                        Case 4
                            CSVHigh = ""
                            CSVHigh = currentField

                        Case 5
                            CSVLow = ""
                            CSVLow = currentField

                        Case 6
                            CSVClose = ""
                            CSVClose = currentField

                        Case 7
                            CSVAdjClose = ""
                            CSVAdjClose = currentField

                        Case 8
                            CSVvolume = ""
                            CSVvolume = currentField

                        Case 9
                            CSVYtd = ""
                            CSVYtd = currentField

                        Case 10
                            CSVPe = ""
                            CSVPe = currentField

                        Case 11
                            CSVPb = ""
                            CSVPb = currentField

                        Case 12
                            CSVDy = ""
                            CSVDy = currentField

                        Case 13
                            CSVTr = ""
                            CSVTr = currentField

                    End Select

                    F = F + 1

                Next

                If CSVIndexName.ToUpper <> "Index Name".ToUpper Then

                    Dim PTH As String
                    Dim SecSymg As String
                    PTH = ""
                    PTH = MetaDataPath & "\NSE\INDICES"
                    SecSymg = ""
                    ' The display name is mapped to a fixed stored symbol; Select Case ignores
                    ' case under Option Compare Text, so the cases written without .ToUpper match
                    ' as well. A name not in the table leaves SecSymg empty, and that empty symbol
                    ' is what OpenSecurityBySymbol receives.
                    Select Case CSVIndexName.ToUpper
                        Case "CNX Bank".ToUpper
                            SecSymg = "BANKNIFTY"
                        Case "CNX 100"
                            SecSymg = "CNX100"
                        Case "CNX IT"
                            SecSymg = "CNXIT"
                        Case "CNX Midcap".ToUpper
                            SecSymg = "CNXMidcap".ToUpper
                        Case "CNX Nifty Junior".ToUpper
                            SecSymg = "CNXNiftyJunior".ToUpper
                        Case "NIFTY Midcap 50".ToUpper
                            SecSymg = "NIFTYMidcap50".ToUpper
                        Case "CNX 500"
                            SecSymg = "S&PCNX500"
                        Case "CNX DEFTY"
                            SecSymg = "S&PCNXDEFTY"
                        Case "CNX Nifty".ToUpper
                            SecSymg = "S&PCNXNifty".ToUpper
                    End Select

                    Dim ExReader As New MLReader
                    ExReader.OpenDirectory(PTH)

                    ExReader.OpenSecurityBySymbol(SecSymg)
                    My.Forms.Meta_Data.Label3.Text = ExReader.sMaSecName

                    mdlStepByStepUpdation.TextSub = ExReader.sMaSecName

                    ExReader.SeekToBegin()
                    ExReader.ReadDay()

                    Dim PrevDate As String = ExReader.iSeDate

                    Dim NDT As Date
                    Dim FROMDATE As String
                    ' Parsed with the current culture and turned into yyyymmdd as in the stock
                    ' update.
                    NDT = Convert.ToDateTime(CSVDate)
                    Dim y1 As String = CStr(NDT.Year)
                    Dim m1 As String = NDT.Month.ToString.PadLeft(2, "0")
                    FROMDATE = y1 & m1 & NDT.Day.ToString.PadLeft(2, "0")
                    Dim NEWDD As New MLWriter

                    NEWDD.OpenSecurityByFilename(ExReader.sMaSecFileName)
                    NEWDD.AppendDataRec(FROMDATE, 0, CSVOpen, CSVHigh, CSVLow, CSVClose, CSVYtd, 0)
                    NEWDD.CloseSecurity()

                    Application.DoEvents()

                    NEWDD.OpenSecurityByFilename(ExReader.sMaSecFileName)
                    ' Same fixed first-date check as in the stock update: the CSV date becomes the
                    ' first date when the stored first date equals this value.
                    If PrevDate = 19550319 Then
                        PrevDate = FROMDATE
                    End If
                    NEWDD.WriteFirstLastDate(PrevDate, FROMDATE)
                    Application.DoEvents()
                    NEWDD.CloseSecurity()
                    Application.DoEvents()
                    ExReader.CloseSecurity()
                    ExReader.CloseDirectory()

                    Application.DoEvents()

                End If

                Application.DoEvents()

            End While
        End Using

    End Function
End Module
