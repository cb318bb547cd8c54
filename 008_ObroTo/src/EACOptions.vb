''' <summary>
''' Asked by the licence key page when a key is for an EAC: the alias the EAC is known by (name) and
''' the identifier it gets (uuid, a new one for this installation). OK keeps both.
''' </summary>
Public Class EACOptions
    Inherits System.Windows.Forms.Form

    Private WithEvents aliasTB As New TextBox
    Private WithEvents okBtn As New Button
    Private cancelBtn As New Button

    Public Shadows Property name As String
    Public Property uuid As System.Guid = System.Guid.NewGuid

    Public Sub New()

        Me.Text = "EAC Options"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(320, 96)
        Dim aliasLabel As New Label With {.Text = "EAC alias:", .Location = New Point(12, 15), .AutoSize = True}
        aliasTB.Location = New Point(90, 12)
        aliasTB.Width = 218
        okBtn.Text = "OK"
        okBtn.Location = New Point(152, 56)
        okBtn.DialogResult = DialogResult.OK
        cancelBtn.Text = "Cancel"
        cancelBtn.Location = New Point(233, 56)
        cancelBtn.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {aliasLabel, aliasTB, okBtn, cancelBtn})
        Me.AcceptButton = okBtn
        Me.CancelButton = cancelBtn

    End Sub

    Private Sub okBtn_Click(sender As Object, e As EventArgs) Handles okBtn.Click
        name = aliasTB.Text.Trim
    End Sub

End Class
