' A search form that looks for text inside security names across a folder tree and hands the
' chosen security back to frmSelectSecurity. Pressing Enter or the search button walks every
' folder under the last security path. Each folder with a MASTER file is opened as a Portfolio,
' and each matching security becomes a grid row through LoadSecurities. The search then hides
' incomplete rows and shows either the grid or a not-found message. Apply writes the selected row
' into frmSelectSecurity's shared fields and Cancel blanks them, and both then close the form.
' Option Compare Text makes every = and InStr string comparison here case-insensitive.
Option Compare Text

Imports System.IO
Imports ADODB

Public Class frmSearchSecurity

    ''' <summary>
    ''' Replaced with a new Portfolio for each folder that holds a MASTER file, so after a search it
    ''' refers only to the last such folder.
    ''' </summary>
    Private portfolio As Portfolio

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click

        ' An empty box just returns focus to it. Text made only of spaces still runs a search,
        ' because Contains later matches a trimmed empty string against every name.
        If txtSearchecurity.Text = "" Then
            txtSearchecurity.Focus()
            Exit Sub
        End If

        DataGridView1.Visible = False
        DataGridView1.Rows.Clear()

        Cursor = Cursors.WaitCursor

        Label1.Text = "Searching for '" & Trim(txtSearchecurity.Text) & "'" _
         & vbNewLine _
         & vbNewLine _
         & "WITHIN the Security Names"

        Dim XX As Integer, I As Integer

        Dim theDir As String, obj As DirectoryInfo

        theDir = GetLastSecurityPath()
        obj = New DirectoryInfo(theDir)

        SearchInDirectories(obj.GetDirectories)

        ' XX starts at the last row index and drops by one for each hidden row, so it ends below
        ' zero only when every row is hidden. For example, with 3 rows all hidden, XX goes 2, 1,
        ' 0, -1.
        XX = DataGridView1.RowCount - 1

        For I = 0 To DataGridView1.RowCount - 1
            ' Rows with a missing symbol, a blank symbol or a blank name are hidden rather than
            ' removed. Only visible rows count as results.
            If Trim(DataGridView1.Rows.Item(I).Cells(1).Value) = Nothing Then
                DataGridView1.Rows(I).Visible = False
            ElseIf Trim(DataGridView1.Rows(I).Cells(1).Value.ToString) = "" Then
                DataGridView1.Rows(I).Visible = False
            ElseIf Trim(DataGridView1.Rows(I).Cells(0).Value.ToString) = "" Then
                DataGridView1.Rows(I).Visible = False
            Else
                Continue For
            End If
            XX = XX - 1
        Next

        My.Application.DoEvents()

        If XX < 0 Then
            Label1.Text = "No Securities were found" _
             & vbNewLine _
             & vbNewLine _
             & "having '" & txtSearchecurity.Text & "'" _
             & vbNewLine _
             & vbNewLine _
             & "WITHIN their Names"
            cmdApply.Visible = False
        Else
            DataGridView1.Visible = True
            cmdApply.Visible = True
            Label1.Text = "Nothing to Display"
            SendKeys.Send("^{HOME}")
            DataGridView1.Focus()
        End If

        Cursor = Cursors.Default

    End Sub

    Private Sub SearchInDirectories(ByVal subDirs() As DirectoryInfo)

        Dim folder As DirectoryInfo, subs() As DirectoryInfo
        Dim XX As Integer, SymResult As String, SymName As String, FileName As String

        For Each folder In subDirs

            ' Subfolders are searched before the skip test below. The contents of a skipped folder
            ' are still searched, and only the folder itself is passed over.
            subs = folder.GetDirectories

            If subs.Length <> 0 Then
                SearchInDirectories(subs)
            End If

            ' Because of Option Compare Text, these names match regardless of case.
            If folder.Name = "Meta-Chart Info" Or folder.Name = "Meta-Chart Data" Or folder.Name = "MSSmart" Then
                GoTo NextFolder
            End If

            ' A folder counts as a portfolio only when it contains a file named MASTER.
            If My.Computer.FileSystem.FileExists(folder.FullName & "\MASTER") Then

                portfolio = New Portfolio(folder.FullName, True, False)

                For XX = 0 To portfolio.SecurityCount - 1

                    ' Both sides are upper-cased and the search text is trimmed, so "tata" matches
                    ' a name such as "Tata Steel".
                    If portfolio.Security(XX).Name.ToUpper.Contains(Trim(txtSearchecurity.Text.ToUpper)) Then

                        SymName = portfolio.Security(XX).Name
                        SymResult = portfolio.Security(XX).Symbol
                        ' The full path lets Apply later split it back into a file name and a
                        ' parent folder.
                        FileName = folder.FullName & "\" & portfolio.Security(XX).FileName

                        LoadSecurities(SymName, SymResult, FileName)
                    End If

                Next

            End If

NextFolder:

        Next

    End Sub

    Private Sub LoadSecurities(ByVal NM As String, ByVal SM As String, ByVal FN As String)

        My.Application.DoEvents()

        ' From here on, any runtime error skips to the next statement instead of stopping the
        ' search. A failed lookup still lets the row be added.
        On Error Resume Next

        Dim META_CON As ADODB.Connection, INDEX_CONNECTION_AVAILABLE As Boolean = False

        META_CON = New ADODB.Connection

        Dim XX As Integer, DataSource As String

        Dim META_REC As New ADODB.Recordset

        ' The mapping lookup is tried only when four things hold: the mapping database exists, the
        ' file lies under the main form's data path, its folder is not INDICES, and its path
        ' contains an NSE folder. Slashes are normalised to backslashes before the path tests.
        If My.Computer.FileSystem.FileExists(GetSystemDir() & "\winmd.dat") Then
            If FN.Replace("/", "\").ToUpper.StartsWith(frmMain.txtMDDirPath.Text.Replace("/", "\").ToUpper & "\") Then
                ' Takes the last 7 characters of the parent folder path. For example,
                ' "C:\Data\INDICES" ends in "INDICES", so no lookup is made.
                If StrReverse(Mid(StrReverse(My.Computer.FileSystem.GetParentPath(FN)), 1, 7)) = "INDICES" Then
                    'No Action Required
                Else
                    If InStr(FN.Replace("/", "\"), "\NSE\", CompareMethod.Text) Then
                        If My.Computer.FileSystem.FileExists(frmMain.txtMDDirPath.Text & "\Meta-Data® - © ELDELIN Solutions Private Limited") Then
                            META_CON.CursorLocation = CursorLocationEnum.adUseClient
                            META_CON.Open("Driver={Microsoft Access Driver (*.mdb)};PWD=YOUR_DB_PASSWORD;DBQ=" & GetSystemDir() & "\winmd.dat")
                            INDEX_CONNECTION_AVAILABLE = True
                        End If
                    End If
                End If
            End If
        End If

        ' The row count is read before Rows.Add, so XX is the index of the row about to be added.
        XX = DataGridView1.Rows.Count

        If INDEX_CONNECTION_AVAILABLE = True Then
            ' Single quotes in the symbol are doubled so they stay inside the SQL string literal.
            META_REC.Open("select SYMBOL, NAME from MAPPING where SYMBOL = '" & Replace(SM, "'", "''") & "' order by SYMBOL", META_CON, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            If META_REC.EOF = False Then
                ' When the symbol is in the mapping table, its stored name and symbol replace the
                ' portfolio's values. Backticks in names are shown as apostrophes.
                NM = Replace(META_REC.Fields("NAME").Value, "`", "'")
                SM = META_REC.Fields("SYMBOL").Value
            Else
                NM = Replace(Trim(NM), "`", "'")
                SM = SM
            End If
            META_REC.Close()
        Else
            NM = Replace(Trim(NM), "`", "'")
            SM = SM
        End If

        DataSource = FN

        If DataSource = "" Then
        Else
            DataGridView1.Rows.Add()

            DataGridView1.Rows.Item(XX).Cells(0).Value = NM
            DataGridView1.Rows.Item(XX).Cells(1).Value = SM
            DataGridView1.Rows.Item(XX).Cells(2).Value = FN
        End If

        If INDEX_CONNECTION_AVAILABLE = True Then
            META_CON.Close()
        End If

        My.Application.DoEvents()

        Dim ScrollBarWidth As Integer
        ScrollBarWidth = SystemInformation.VerticalScrollBarWidth

        ' Past 15 rows the grid gets a vertical scrollbar, so the symbol column shrinks by the
        ' scrollbar width to avoid a horizontal scroll.
        If DataGridView1.RowCount > 15 Then
            DataGridView1.Columns.Item(1).Width = DataGridView1.Width - DataGridView1.Columns.Item(0).Width - ScrollBarWidth
        Else
            DataGridView1.Columns.Item(1).Width = DataGridView1.Width - DataGridView1.Columns.Item(0).Width
        End If

        My.Application.DoEvents()

        DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        ' The grid is re-sorted by name after every added row, so results stay alphabetical as
        ' they arrive.
        DataGridView1.Sort(DataGridView1.Columns.Item(0), System.ComponentModel.ListSortDirection.Ascending)

        My.Application.DoEvents()

        ' Moves the selection back to the first row after the sort.
        DataGridView1.CurrentCell = DataGridView1.Rows.Item(0).Cells(0)
        My.Application.DoEvents()
    End Sub

    Private Sub frmSearchSecurity_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        txtSearchecurity.Focus()
    End Sub

    Private Sub frmSearchSecurity_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DataGridView1.Visible = False
        DataGridView1.Rows.Clear()
        ' Starts each showing of the form with an empty search and a hidden grid.
        txtSearchecurity.Text = ""

        My.Application.DoEvents()

        Label1.Text = "Enter your Search Characters in the TextBox above" _
         & vbNewLine _
         & vbNewLine _
         & "These Characters will be Searched WITHIN the Security Names"

    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click

        ' The selected row's path cell is split into the file name and its folder for
        ' frmSelectSecurity.
        frmSelectSecurity.SearchTempsSelectedFile = My.Computer.FileSystem.GetName(CType(DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(2).Value, String))
        frmSelectSecurity.SearchTempsSelectedName = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(0).Value
        frmSelectSecurity.SearchTempsSelectedSymbol = DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(1).Value
        frmSelectSecurity.SearchTempsSelectedPath = My.Computer.FileSystem.GetParentPath(CType(DataGridView1.Rows.Item(DataGridView1.CurrentRow.Index).Cells(2).Value, String))

        DataGridView1.Visible = False
        DataGridView1.Rows.Clear()
        txtSearchecurity.Text = ""

        My.Application.DoEvents()

        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Blank values tell frmSelectSecurity that nothing was chosen.
        frmSelectSecurity.SearchTempsSelectedFile = ""
        frmSelectSecurity.SearchTempsSelectedName = ""
        frmSelectSecurity.SearchTempsSelectedSymbol = ""
        frmSelectSecurity.SearchTempsSelectedPath = ""

        DataGridView1.Visible = False
        DataGridView1.Rows.Clear()
        txtSearchecurity.Text = ""

        My.Application.DoEvents()

        Me.Close()

    End Sub

    Private Sub DataGridView1_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentDoubleClick
        ' Double-clicking a cell acts the same as pressing Apply on the current row.
        cmdApply_Click(Nothing, Nothing)
    End Sub

    Private Sub txtSearchecurity_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchecurity.KeyPress
        ' Pressing Enter in the search box runs the same search as the button.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
            cmdSearch_Click(Nothing, Nothing)
        End If
    End Sub


End Class
