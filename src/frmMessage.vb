''' <summary>
''' Windows form whose cancel button click closes the form by calling Me.Close on itself.
''' </summary>
Public Class frmMessage

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSubject.Click

    End Sub
End Class
