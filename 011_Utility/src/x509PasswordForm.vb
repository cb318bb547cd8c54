' Lets the user test a password against a certificate file and keeps the outcome for the caller.
' formInitialize must run first, because testPassword reads the file path back from the read-only
' path box. testPassword stores the loaded certificate, and on full success also stores the
' password and sets the valid flag. The caller reads these through the read-only properties.
Imports belmemex.util

Public Class x509PasswordForm
    ''' <summary>
    ''' Set True only by a test that loads a certificate with a private key. No later test resets
    ''' it, so a failed retry leaves the earlier password and flag in place.
    ''' </summary>
    Dim _passwordIsValid As Boolean = False
    Dim _validCertificate As Security.Cryptography.X509Certificates.X509Certificate2

    Dim _newPassword As String = ""

    ReadOnly Property isPasswordValid As Boolean
        Get
            Return _passwordIsValid
        End Get
    End Property

    ReadOnly Property certificatePassword As String
        Get
            Return _newPassword
        End Get
    End Property

    ReadOnly Property getLocalCert As Security.Cryptography.X509Certificates.X509Certificate2
        Get
            Return _validCertificate
        End Get
    End Property

    Private _defaultCertificatePassword As String = "DEFAULT_CERTIFICATE_PASSWORD"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The path box is made read-only so the user can change only the password before testing.
    ''' </summary>
    Public Sub formInitialize(ByVal x509_full_path As String)
        Me.CenterToParent()
        x509PathTB.ReadOnly = True
        x509PathTB.Text = x509_full_path
    End Sub

    Public Function testPassword() As Boolean
        Dim cs As String = ""
        Dim tmp_password As String = ""
        Dim valid_result = False

        Try
            ' cs is read after the call: when no certificate comes back and cs is non-empty, its
            ' text is shown instead of the generic message.
            _validCertificate = belmemex.util.x509Encryption.GetX509CertificateFromFilePath(x509PathTB.Text, passwordTB.Text, cs)

            If _validCertificate Is Nothing Then
                If (cs.Length > 0) Then
                    tmp_password = cs
                Else
                    tmp_password = MultiLang.Translate("X509 Certificate could not be validated")
                End If
            Else
                ' Any loaded certificate returns True, so applyBtn closes the dialog even without
                ' a private key, while isPasswordValid stays False.
                valid_result = True
                If _validCertificate.HasPrivateKey = False Then
                    tmp_password = MultiLang.TranslateFormat("This X509 Certficate has no private key associated with it.{0}Please try another file", Environment.NewLine)
                Else
                    tmp_password = MultiLang.Translate("Password has been validated")
                    _passwordIsValid = True
                    _newPassword = passwordTB.Text
                End If
            End If
        Catch ex As Exception
            tmp_password = MultiLang.Translate("An error occurred while trying to test the password - ") + ex.Message
        End Try

        ' Each outcome, including exceptions, is shown here before returning.
        MessageBox.Show(tmp_password, MultiLang.Translate("x509 Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return valid_result
    End Function

    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        Me.Close()
    End Sub

    Private Sub applyBtn_Click(sender As Object, e As EventArgs) Handles applyBtn.Click
        If testPassword() = True Then
            Me.Close()
        End If
    End Sub

    Private Sub useDefaultPasswordCB_CheckedChanged(sender As Object, e As EventArgs) Handles useDefaultPasswordCB.CheckedChanged
        If useDefaultPasswordCB.Checked Then
            ' Unchecking the box leaves the filled-in default in place.
            passwordTB.Text = _defaultCertificatePassword
        End If
    End Sub
End Class
