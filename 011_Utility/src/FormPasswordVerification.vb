' Asks the user to re-enter the current SQL Server password before a change is allowed. The caller
' passes the stored password to formInitialize, shows the dialog, and afterwards reads allowChange
' and cancelled. OK succeeds only when the trimmed entry equals that password; cancelling leaves
' allowChange False.
Imports belmemex.util
Public Class FormPasswordVerification

    ''' <summary>
    ''' Set True by the cancel button and False on a match; closing the window any other way leaves
    ''' it at its last value.
    ''' </summary>
    Private _cancelled As Boolean
    Public ReadOnly Property cancelled() As Boolean
        Get
            Return _cancelled
        End Get
    End Property

    Private _allowChange As Boolean
    Public ReadOnly Property allowChange() As Boolean
        Get
            Return _allowChange
        End Get
    End Property

    Private _oldPassword As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub formInitialize(ByVal old_password As String)
        infoLabel.Text = MultiLang.TranslateFormat("In order to change the password, you must enter the old password.{0}Please enter the old password.", Environment.NewLine)
        Me.Text = MultiLang.Translate("SQL Server Password Change")
        passwordTB.UseSystemPasswordChar = True
        sqlTT.Active = True

        ' Reset on every initialization so that a reused dialog does not keep an earlier approval.
        _allowChange = False
        _oldPassword = old_password
        CenterToParent()
    End Sub

    Private Sub cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBtn.Click
        _cancelled = True
        _allowChange = False
        Me.Close()
    End Sub

    Private Sub okBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okBtn.Click
        ' An empty or all-whitespace entry is rejected and the dialog stays open.
        If passwordTB.Text.Trim.Length <= 0 Then
            MessageBox.Show(MultiLang.TranslateFormat("There is no password entered. Please enter a valid password or{0}click on the 'cancel' button", Environment.NewLine), MultiLang.Translate("Empty Field"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If
        ' The entry is trimmed before the case-sensitive comparison, so " secret " matches a
        ' stored "secret".
        If passwordTB.Text.Trim = _oldPassword Then
            _allowChange = True
            _cancelled = False
            Me.Close()
        Else
            ' On a mismatch the dialog stays open for another try.
            MessageBox.Show(MultiLang.TranslateFormat("The new password does not match the previous.{0}Please check your information and try again.", Environment.NewLine), MultiLang.Translate("Password Mismatch"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If
    End Sub


End Class
