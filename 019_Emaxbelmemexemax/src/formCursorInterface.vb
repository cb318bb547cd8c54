''' <summary>
''' The dialog that renames a stored cursor column of a spectrum window's cursor grid: it shows the
''' current name, and on OK hands the new one to the window (its setCursorName property).
''' </summary>
Public Class formCursorInterface
    Inherits Form

    Private ReadOnly _txtName As New TextBox()
    Private ReadOnly _btnOK As New Button()
    Private ReadOnly _btnCancel As New Button()
    Private _owner As Object

    Public Sub New()
        Text = MultiLang.Translate("Cursor Name")
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 80)
        _txtName.SetBounds(10, 10, 240, 20)
        _btnOK.SetBounds(94, 45, 75, 25)
        _btnOK.Text = MultiLang.Translate("OK")
        _btnCancel.SetBounds(175, 45, 75, 25)
        _btnCancel.Text = MultiLang.Translate("Cancel")
        _btnCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {_txtName, _btnOK, _btnCancel})
        AcceptButton = _btnOK
        CancelButton = _btnCancel
        AddHandler _btnOK.Click, AddressOf btnOK_Click
    End Sub

    ''' <summary>The window whose cursor is renamed, and the cursor's name now.</summary>
    Public Sub FormInitialize(ByVal owner As Object, ByVal cursor_name As String)
        _owner = owner
        _txtName.Text = cursor_name
    End Sub

    Public ReadOnly Property CursorName As String
        Get
            Return _txtName.Text
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _owner IsNot Nothing Then _owner.setCursorName = _txtName.Text
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
