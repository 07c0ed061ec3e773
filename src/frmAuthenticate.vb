Public Class frmAuthenticate
    Public authCode As String
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Setting DialogResult ends the dialog and keeps the form alive, so the caller can still read
        ' authCode; Hide would leave the owner disabled under Mono. Cancel leaves it empty.
        authCode = ""
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        authCode = TextBox1.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub TextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp

        ' Enter submits the code through the OK handler.
        If (e.KeyCode = Keys.Enter) Then btnOK.PerformClick()

    End Sub

    Private Sub frmAuthenticate_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        TextBox1.Focus()
    End Sub

    Private Sub frmAuthenticate_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        TextBox1.Focus()
    End Sub

    Private Sub btnRequestCode_Click(sender As Object, e As EventArgs) Handles btnRequestCode.Click
        Me.DialogResult = DialogResult.Cancel
        frmGARRERIAInstaller.requestCode()
    End Sub
End Class
