Option Compare Text

''' <summary>
''' Lets the user pick the security to adjust. frmSearchSecurity hands its choice back through the
''' SearchTemps fields; OK puts it into frmStockSplits.
''' </summary>
Public Class frmSelectSecurity

    ''' <summary>
    ''' frmSearchSecurity fills these fields while its modal dialog is open; they stay empty until a
    ''' security is chosen.
    ''' </summary>
    Public SearchTempsSelectedFile As String = ""
    Public SearchTempsSelectedName As String = ""
    Public SearchTempsSelectedSymbol As String = ""
    Public SearchTempsSelectedPath As String = ""

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        frmSearchSecurity.ShowDialog()
        ' ShowDialog blocks, so the text boxes get the search result only after the search window
        ' closes.
        txtName.Text = SearchTempsSelectedName
        txtSymbol.Text = SearchTempsSelectedSymbol
        txtPath.Text = SearchTempsSelectedPath
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' frmStockSplits is filled only when a data file was chosen; otherwise OK just closes and
        ' leaves it unchanged.
        If SearchTempsSelectedFile <> "" Then
            frmStockSplits.txtSecName.Text = SearchTempsSelectedName
            frmStockSplits.txtSecSymbol.Text = SearchTempsSelectedSymbol
            frmStockSplits.txtSecPath.Text = SearchTempsSelectedPath
            frmStockSplits.txtFileName.Text = SearchTempsSelectedFile
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
