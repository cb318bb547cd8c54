' Asks for a password before granting access. The OK button and the Enter key both call logIn,
' which compares the typed text with the stored field and sets allowAccess on a match. It then
' hides the form instead of closing it, so the caller can still read allowAccess afterward.
Imports belmemex.util
Public Class formPassword
    Dim password As String = "chewbacca"
    Public allowAccess As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        CenterToScreen()
    End Sub

    Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click
        logIn()
    End Sub

    Private Sub cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBtn.Click
        allowAccess = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Despite its name, this handles KeyDown, so pressing Enter submits just like OK.
    ''' </summary>
    Private Sub passwordTB_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles passwordTB.KeyDown
        If e.KeyData = Keys.Return Then
            logIn()
        End If
    End Sub

    Public Sub logIn()
        If passwordTB.Text = password Then
            allowAccess = True
            Me.Hide()
        Else
            ' On a mismatch the form stays visible and allowAccess keeps its prior value.
            MessageBox.Show(MultiLang.Translate("Please ensure the password is correct"), MultiLang.Translate("Incorrect Password"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

End Class
