' Dialog for entering free-text remarks of at most 375 characters, which callers read back through
' Remarks. forminitialize sets the translated title and makes Button1 answer Enter and Button3
' answer Escape. Button2 empties the text.
Imports belmemex.util
Public Class RemarksDialog


    Public ReadOnly Property Remarks As String
        Get
            Return Me.remarksBox.Text
        End Get
    End Property

    Public Sub forminitialize()
        Me.Text = MultiLang.Translate("Add Comments")
        Me.AcceptButton = Button1
        Me.CancelButton = Button3
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.remarksBox.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Over 375 characters the dialog stays open with an error message and no DialogResult is
        ' set; exactly 375 characters is accepted.
        If Me.remarksBox.Text.Length > 375 Then
            MessageBox.Show(MultiLang.Translate("A maximum of 375 characters are allowed"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
