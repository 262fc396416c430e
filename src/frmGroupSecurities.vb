''' <summary>
''' Shows the securities of one group (name, symbol and file), sorted by name.
''' </summary>
Public Class frmGroupSecurities

    Public Sub ManageDataGridView()
        DataGridView1.Sort(DataGridView1.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        If DataGridView1.Rows.Count > 0 Then DataGridView1.Rows(0).Selected = True
    End Sub

End Class
