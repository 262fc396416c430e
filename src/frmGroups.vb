Option Compare Text

Imports System.IO
Imports System.Text

Public Class frmGroups

    Private PfG As New PortfolioGroup
    Private portfolio As Portfolio
    Private SECCOUNT As Integer = 0
    Public Shared Property myDataGridView As DataGridView
    ''' <summary>
    ''' Switches GetSecSymbol between two jobs: when True it also writes the encrypted group file
    ''' through CreateSecurityGroup, and when False it only fills DataGridView1. Only the
    ''' create-groups button sets it to True, and only for the length of its loop.
    ''' </summary>
    Private CalledFromCreateGroup As Boolean = False

    'Create Meta-Chart Fiels
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateGroups.Click
        If CheckedListBox1.CheckedItems.Count <= 0 Then Exit Sub
        If MsgBox("Do you want to Create Group(s) in Meta-Chart® ?        ", _
                    MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Meta-Data®") = MsgBoxResult.No Then Exit Sub

        ' From here on, an error in any statement is skipped and the next one runs, so a group
        ' file that fails part-way does not stop the loop over the other checked groups.
        On Error Resume Next

        Dim X As New frmConnectingToWebServer
        X.lblMsg.Text = "Creating Group(s) in Meta-Chart®" & vbCrLf & vbCrLf & "Please wait..."
        X.Show()
        CalledFromCreateGroup = True
        DataGridView1.Visible = False
        Application.DoEvents()

        For Each itm In CheckedListBox1.CheckedItems
            Dim mitm As String = CStr(itm)
            ' List items carry an 11-character prefix, so Mid from position 12 gives back the file
            ' name: " ELDELIN - Banks" becomes "Banks", then "Banks.csv".
            mitm = Mid(mitm, 12) & ".csv"
            GetSecSymbol(mitm)
            Application.DoEvents()
        Next
        Application.DoEvents()

        CalledFromCreateGroup = False
        X.Close()
        X = Nothing
        Application.DoEvents()
        MsgBox("Security Group(s) Created in Meta-Chart®     ", MsgBoxStyle.Information, "Meta-Data®")
        Application.DoEvents()

    End Sub

    'Form Load
    Private Sub frmGroups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckedListBox1.Items.Clear()

        Dim folder As New System.Text.StringBuilder(MAX_PATH)
        GetSystemDirectory(folder, MAX_PATH)
        Dim ZTemp As String

        'Download Security Groups
        If My.Computer.FileSystem.DirectoryExists(folder.ToString & "\" & "mdsg") = False Then
            My.Computer.FileSystem.CreateDirectory(folder.ToString & "\" & "mdsg")
            Application.DoEvents()
            If CheckForInternetConnection() = True Then
                Application.DoEvents()
                frmConnectingToWebServer.lblMsg.Text = "Downloading Security Group Information..."
                frmConnectingToWebServer.Show()
                Application.DoEvents()
                ZTemp = My.Computer.FileSystem.SpecialDirectories.Temp & "\mdsg.dat"
                DownloadFileFromWeb("https://www.groupdownloads.example/download/mdsg/mdsg.zip", ZTemp, False)

                If My.Computer.FileSystem.FileExists(ZTemp) = True Then
                    ' The archive is saved as mdsg.dat in the temp folder and opened here. Its
                    ' entries go into the mdsg folder under the system directory, and existing
                    ' files there are overwritten.
                    Dim zit As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(ZTemp)
                    Dim mdsgDir As String = Path.GetFullPath(folder.ToString & "\" & "mdsg\")
                    For Each entry As Ionic.Zip.ZipEntry In zit
                        ' Each entry name is resolved to a full path, and only entries whose path
                        ' still starts with the mdsg folder are extracted. Names that resolve
                        ' outside it, such as ones that climb with "..", are skipped.
                        Dim target As String = Path.GetFullPath(Path.Combine(mdsgDir, entry.FileName))
                        If target.StartsWith(mdsgDir, StringComparison.OrdinalIgnoreCase) Then
                            entry.Extract(mdsgDir, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
                        End If
                    Next
                    zit.Dispose()
                End If

                Sleep(3000)
                frmConnectingToWebServer.Close()
                Application.DoEvents()
            End If
        End If



        For Each filename As String In My.Computer.FileSystem.GetFiles(folder.ToString & "\" & "mdsg")
            ' String.EndsWith is not governed by Option Compare Text, so only names ending in
            ' lowercase ".csv" are listed.
            If My.Computer.FileSystem.GetName(filename).EndsWith(".csv") Then
                Dim flnm As String = My.Computer.FileSystem.GetName(filename)
                ' Drops the four-character extension and adds the leading prefix that
                ' Button1_Click and the double-click handler later strip with Mid(…, 12). For
                ' example, "Banks.csv" becomes " ELDELIN - Banks".
                flnm = " ELDELIN - " & Mid(flnm, 1, (Len(flnm) - 4))
                CheckedListBox1.Items.Add(flnm)
            End If
        Next

        ' The select and create buttons are usable only when at least one group file was found.
        ' Otherwise the empty-list label is shown instead.
        If CheckedListBox1.Items.Count > 0 Then
            lblNothingToDiaplay.Visible = False
            btnSelectAll.Enabled = True
            btnUnSelectAll.Enabled = True
            btnCreateGroups.Enabled = True
            CheckedListBox1.SelectedIndex = 0
        Else
            lblNothingToDiaplay.Visible = True
            btnSelectAll.Enabled = False
            btnUnSelectAll.Enabled = False
            btnCreateGroups.Enabled = False
        End If
        Application.DoEvents()
    End Sub


    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim ctr As Integer
        For ctr = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(ctr, True)
        Next
    End Sub

    Private Sub btnUnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnSelectAll.Click
        Dim ctr As Integer
        For ctr = 0 To CheckedListBox1.Items.Count - 1
            CheckedListBox1.SetItemChecked(ctr, False)
        Next
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Function GetSecSymbol(ByVal FLNM As String) As String
        Dim StrExportType As String = ""

        Dim key As String = "147852"
        Dim tde As New Simple3Des(key)

        Dim folder As New System.Text.StringBuilder(MAX_PATH)
        GetSystemDirectory(folder, MAX_PATH)


        Dim MsdaPath As String = GetLastSecurityPath()
        Dim di As New IO.DirectoryInfo(MsdaPath)

        If My.Computer.FileSystem.DirectoryExists(folder.ToString & "\" & "mdsg") = False Then
            My.Computer.FileSystem.CreateDirectory(folder.ToString & "\" & "mdsg")
        End If
        ' FLNM arrives as a bare file name such as "Banks.csv" and is turned into a path inside
        ' the mdsg folder, which is created first if it is missing.
        FLNM = folder.ToString & "\" & "mdsg\" & FLNM

        If My.Computer.FileSystem.FileExists(Trim(FLNM)) = False Then
            StrExportType = ""
        Else
            Dim SYMBOLNM As String = ""
            Dim Exportrow As Integer

            Exportrow = 1

            ' The grid is cleared for each file, so it holds only this group's securities when
            ' CreateSecurityGroup writes them or the double-click handler copies them.
            DataGridView1.Rows.Clear()

            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(Trim(FLNM))

                MyReader.TextFieldType = FileIO.FieldType.Delimited
                MyReader.SetDelimiters(",")
                While Not MyReader.EndOfData
                    Try
                        Dim currentRow As String() = MyReader.ReadFields()
                        Dim currentField As String
                        Dim Fieldcounter As Integer = 1

                        ' Only the first field of each CSV line is kept as the symbol. For the
                        ' line "IBM,International Business Machines", SYMBOLNM is "IBM".
                        For Each currentField In currentRow
                            Select Case Fieldcounter
                                Case 1
                                    SYMBOLNM = ""
                                    SYMBOLNM = currentField
                            End Select

                            Fieldcounter += 1
                        Next

                        SYMBOLNM = Trim(SYMBOLNM)

                        ' SearchSymbolInDirectories adds a row unless an error jumps past its
                        ' Rows.Add. If the row count is unchanged, the search is tried again with
                        ' the symbol padded to 14 characters.
                        Dim RowsBefore As Integer = DataGridView1.Rows.Count
                        SearchSymbolInDirectories(di.GetDirectories, SYMBOLNM)
                        SYMBOLNM = Trim(SYMBOLNM).PadRight(14)
                        If DataGridView1.Rows.Count = RowsBefore Then SearchSymbolInDirectories(di.GetDirectories, SYMBOLNM)
                        Exportrow = Exportrow + 1


                    Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    End Try

                End While
            End Using

            FLNM = My.Computer.FileSystem.GetName(FLNM)
            ' Rebuilds the group name from the path, without the leading space the list items
            ' have. For example, "…\mdsg\Banks.csv" becomes "ELDELIN - Banks", and that name
            ' becomes the .g file name.
            FLNM = "ELDELIN - " & Mid(FLNM, 1, Len(FLNM) - 4)

            If CalledFromCreateGroup = True Then
                CreateSecurityGroup(FLNM)
            End If

        End If

        Return StrExportType
    End Function

    Private Sub SearchSymbolInDirectories(ByVal subDirs() As DirectoryInfo, ByVal SYMBOLNM As String)
        On Error GoTo Err_SearchSymbolInDirectories
        ' Searches from GetLastSecurityPath, including its subdirectories, with no dialog shown.
        ' The subDirs argument is not used by this search.
        Dim objSf As New METALIBLib.MLSecurityFinder
        With objSf
            .bDisplaySearchDialog = False
            .bScanSubDirectories = True
            .FindSecurity(SYMBOLNM, GetLastSecurityPath)
            .CloseSearch()
        End With

        Dim sSymbol = objSf.SecSymbol
        Dim sSecName = objSf.SecName
        Dim sFileName = objSf.SecFileName
        objSf = Nothing

        ' When the finder returns no symbol, the searched text is stored instead, so every
        ' security in the group file still gets a row.
        If sSymbol = "" Then sSymbol = SYMBOLNM

        Dim RowId As Integer
        DataGridView1.Rows.Add()
        RowId = DataGridView1.Rows.Count - 1

        DataGridView1.Rows(RowId).Cells(0).Value = Trim(sSecName)
        DataGridView1.Rows(RowId).Cells(1).Value = Trim(sSymbol)
        DataGridView1.Rows(RowId).Cells(2).Value = Trim(sFileName)

' Normal runs also arrive here, but objSf was already set to Nothing, so CloseSearch runs a second
' time only when an error jumped here before that point.
Err_SearchSymbolInDirectories:
        If objSf IsNot Nothing Then objSf.CloseSearch()
    End Sub

    Private Sub CreateSecurityGroup(ByVal FLNM)

        Dim SName As String = ""
        Dim sym As String = ""
        Dim Fileame As String = ""

        Dim folder As New System.Text.StringBuilder(MAX_PATH)
        GetSystemDirectory(folder, MAX_PATH)

        Dim GTempFilePath As String
        GTempFilePath = folder.ToString & "\" & "mcg"

        If My.Computer.FileSystem.DirectoryExists(GTempFilePath) = False Then
            My.Computer.FileSystem.CreateDirectory(GTempFilePath)
        End If
        Application.DoEvents()

        Dim GrpNm As String
        ' One file per group is written in the mcg folder under the system directory, named after
        ' the group, for example "ELDELIN - Banks.g". Any previous file with that name is
        ' replaced.
        GrpNm = GTempFilePath & "\" & Trim(FLNM) & ".g"

        If My.Computer.FileSystem.FileExists(GrpNm) = True Then
            My.Computer.FileSystem.DeleteFile(GrpNm)
        End If

        Dim fsg As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(GrpNm, False)

        ' Sorting on column 0 before writing means the file's lines come out in ascending
        ' security-name order.
        DataGridView1.Sort(DataGridView1.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        Application.DoEvents()

        Dim key As String = "147852"
        Dim tde As New Simple3Des(key)

        Dim ctr As Integer
        For ctr = 0 To DataGridView1.Rows.Count - 1
            SName = ""
            sym = ""
            Fileame = ""
            SName = DataGridView1.Rows(ctr).Cells(0).Value
            sym = DataGridView1.Rows(ctr).Cells(1).Value
            Fileame = DataGridView1.Rows(ctr).Cells(2).Value

            ' Each line holds three separately encrypted fields joined by commas, in the same
            ' name, symbol, file order as cells 0 to 2. Each value is passed through
            ' RemoveCommaAndLF before EncryptData.
            fsg.WriteLine(tde.EncryptData(RemoveCommaAndLF(SName)) + "," + tde.EncryptData(RemoveCommaAndLF(sym)) + "," + tde.EncryptData(RemoveCommaAndLF(Fileame)))
        Next
        fsg.Close()
        Application.DoEvents()

    End Sub

    Private Sub CheckedListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.DoubleClick
        Dim Z As New frmConnectingToWebServer
        Z.lblMsg.Text = "Collecting Group Securities Information" & vbCrLf & vbCrLf & "Please wait..."
        Z.Show()
        Application.DoEvents()

        Dim SelectedGroup As String = CheckedListBox1.SelectedItem
        ' NM gets the display name without the list's leading space, for example "ELDELIN -
        ' Banks". SelectedGroup becomes the file name "Banks.csv".
        Dim NM As String = "ELDELIN - " & Mid(SelectedGroup, 12)
        SelectedGroup = Mid(SelectedGroup, 12) & ".csv"

        ' CalledFromCreateGroup is False here, so this call only loads the group's securities into
        ' DataGridView1 and writes no .g file.
        GetSecSymbol(SelectedGroup)

        Dim W As New frmGroupSecurities
        Dim row As DataGridViewRow
        With W
            row = New DataGridViewRow()
            For Each row In DataGridView1.Rows
                .DataGridView1.Rows.Add(row.Cells(0).Value, row.Cells(1).Value, row.Cells(2).Value)
            Next
            .ManageDataGridView()
            Application.DoEvents()
            .txtName.Text = NM
            ' The progress form is closed before ShowDialog, because ShowDialog does not return
            ' until the securities window is closed.
            Z.Close()
            Z = Nothing

            .ShowDialog()
        End With

    End Sub

    Private Sub ManageDataGridView()
        Application.DoEvents()
        Dim ScrollBarwidth As Integer
        ScrollBarwidth = SystemInformation.VerticalScrollBarWidth
        If DataGridView1.RowCount > 15 Then
            ' Column 1 takes the width that column 0 leaves free. Above 15 rows the vertical
            ' scrollbar width is also taken off: with a grid 500 wide, column 0 at 200 and a
            ' scrollbar of 17, column 1 is 283 instead of 300.
            DataGridView1.Columns(1).Width = (DataGridView1.Width - DataGridView1.Columns(0).Width) - ScrollBarwidth
        Else
            DataGridView1.Columns(1).Width = (DataGridView1.Width - DataGridView1.Columns(0).Width)
        End If
        Application.DoEvents()


        ' After sorting by name, every row is deselected and then only the first row is selected.
        ' An empty grid is left with nothing selected.
        DataGridView1.Sort(DataGridView1.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        If DataGridView1.Rows.Count > 0 Then
            Dim ctr As Integer
            For ctr = 0 To DataGridView1.Rows.Count - 1
                DataGridView1.Rows(ctr).Selected = False
            Next
            DataGridView1.Rows(0).Selected = True
        End If

        Application.DoEvents()
    End Sub

End Class
