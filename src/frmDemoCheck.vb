Option Compare Text

''' <summary>
''' Shown while the registration is not yet submitted: Register leads to frmRegistration (through
''' ShowRegistrationForm), Re-Register to frmRe_Registration.
''' </summary>
Public Class frmDemoCheck

    Private Sub frmDemoCheck_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowRegistrationForm = False
        lblMsg.Text = "Meta-Data® is not yet Registered" & vbCrLf & vbCrLf & "Please Register, or Re-Register with your USER ID"
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        ShowRegistrationForm = True
        Me.Close()
    End Sub

    Private Sub btnReRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReRegister.Click
        frmRe_Registration.ShowDialog()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
