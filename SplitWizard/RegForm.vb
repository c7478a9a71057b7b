''' <summary>
''' The licence dialog: OK puts the key typed here into SplitDialog.regcode and closes with
''' DialogResult.OK; Cancel closes and leaves regcode as it is.
''' </summary>
Friend Class RegForm
    Inherits System.Windows.Forms.Form

    Friend txtKey As New TextBox
    Private WithEvents btnOK As New Button
    Private btnCancel As New Button

    Friend Sub New()
        Dim lblKey As New Label
        lblKey.Text = "License key:"
        lblKey.SetBounds(12, 15, 336, 20)
        txtKey.SetBounds(12, 40, 336, 20)
        btnOK.Text = "OK"
        btnOK.SetBounds(192, 75, 75, 25)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(273, 75, 75, 25)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.ClientSize = New Size(360, 110)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Register XmlSplit"
        Me.Controls.AddRange(New Control() {lblKey, txtKey, btnOK, btnCancel})
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        SplitDialog.regcode = txtKey.Text.Trim()
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
