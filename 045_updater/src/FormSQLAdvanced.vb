Imports System.Text.RegularExpressions
''' <summary>
''' The caller reads the results from the public fields after the form closes: _installStr,
''' _filePath, _newPassword and _installedLanguage.
''' </summary>
Public Class FormSQLAdvanced
    Public _useDefaults As Boolean
    Private _defaultPassword As String = "<DEFAULT_SQL_PASSWORD>"
    Public _newPassword As String = String.Empty
    Public _installStr As String = String.Empty
    Public _installedLanguage As Int32 = 0 '0 : default, 1 : German, 2 : French, 3 : Swedish
    Public _sqlVersion As Int32 'will be set on the form initialize
    Public _compDT As DataTable
    Public _filePath As String

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must run before the form is shown, because _compDT is used by constructSQLInstallStr and a
    ''' Nothing table throws there.
    ''' </summary>
    Public Sub formInitialize(ByVal compDT As DataTable, Optional ByVal sqlVersion As Int32 = 0)

        Me.Text = "SQL Server Advanced Options"

        Me.passwordTB.UseSystemPasswordChar() = True
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        Me.sqlTT.Active = True
        Me.defaultRB.Checked = True
        defPasswordCB.Checked = True
        passwordTB.Enabled = False

        _sqlVersion = sqlVersion
        _compDT = compDT

        Me.CenterToParent()
    End Sub

    Private Sub defPasswordCB_CheckedChanged(sender As Object, e As EventArgs) Handles defPasswordCB.CheckedChanged
        passwordTB.Enabled = Not defPasswordCB.Checked
    End Sub

    Private Sub useDefaultsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles useDefaultsBtn.Click
        _useDefaults = True
        _newPassword = _defaultPassword
        ' Passing False keeps the password text already in the command, and the language is
        ' whatever _installedLanguage holds because setLanguageType is not called here.
        constructSQLInstallStr(_installStr, _compDT, _filePath, _installedLanguage, Not _useDefaults, _newPassword)
        Me.Close()
    End Sub

    ''' <summary>
    ''' KeyPress fires for typed characters only; setting Handled drops the whitespace character
    ''' before it reaches the box.
    ''' </summary>
    Private Sub passwordTB_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles passwordTB.KeyPress
        Dim regex As Regex = New Regex("[ \t\r\n\v\f]")
        ' Checks whether Tab, Line Feed or other white space characters is pressed, if yes it will not be accept the character
        If regex.IsMatch(e.KeyChar.ToString()) Then
            e.Handled = True
            MsgBox("Whitespace characters are not allowed", MsgBoxStyle.OkOnly, "Invalid Character")
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub okBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okBtn.Click
        If defPasswordCB.Checked Then
            _newPassword = _defaultPassword
        Else
            ' The check and the stored value both use the trimmed text.
            If (Not isValidPassword(passwordTB.Text.Trim())) Then
                Dim msgStr As String = "A strong password must be more than 8 characters in length and satisfy at least three of the " + _
                                       "following four criteria:" + System.Environment.NewLine + "• It must contain uppercase letters." + _
                                       System.Environment.NewLine + "• It must contain lowercase letters." + System.Environment.NewLine + _
                                       "• It must contain numbers." + System.Environment.NewLine + _
                                       "• It must contain non-alphanumeric characters; for example, #, %, or ^."
                MsgBox(msgStr, MsgBoxStyle.OkOnly, "Password requirements not met")
                Exit Sub
            Else
                _newPassword = passwordTB.Text.Trim()
            End If
        End If

        _useDefaults = False
        setLanguageType()
        ' _filePath is passed ByRef, so the chosen installer location is written back into it.
        constructSQLInstallStr(_installStr, _compDT, _filePath, _installedLanguage, Not _useDefaults, _newPassword)
        Me.Close()
    End Sub

    Public Sub setLanguageType()

        If defaultRB.Checked Then
            _installedLanguage = 0
        ElseIf germanRB.Checked Then
            _installedLanguage = 1
        ElseIf frenchRB.Checked Then
            _installedLanguage = 2
        Else
            ' Every state other than Default, German or French maps to 3, so Sweden needs no
            ' branch of its own.
            _installedLanguage = 3
        End If

    End Sub

    Public Sub constructSQLInstallStr(ByRef installCmd As String, ByRef compDT As DataTable, _
                                      ByRef location As String, ByVal sqlLanguage As Integer, ByVal changePassword As Boolean, _
                                      Optional ByVal newPassword As String = "")

        Dim searchStr As String = "NT AUTHORITY"

        'allow the user to set a custom password (used in online update where the user also uses the SQL server for their own database)
        If changePassword Then
            ' When the default password is chosen, newPassword equals the searched text, so the
            ' command does not change.
            installCmd = installCmd.Replace("<DEFAULT_SQL_PASSWORD>", newPassword)
        End If

        ' Values outside 0 to 3 leave the account name unchanged, the same as 0.
        Select Case sqlLanguage
            Case 0 'English
            Case 1 'German
                installCmd = installCmd.Replace(searchStr, "NT-AUTORITÄT")
            Case 2  'French
                installCmd = installCmd.Replace(searchStr, "AUTORITE NT")
            Case 3 'Swedish
                installCmd = installCmd.Replace(searchStr, "NT INSTANS")
        End Select

        ' When no row matches, location keeps the value it came in with.
        Dim SQLSetup As DataRow() = compDT.Select("id='3'")
        For i As Integer = 0 To SQLSetup.Length - 1
            ' This is a substring test against _sqlVersion rather than a parameter: version 12
            ' matches any location containing "12", and 0 matches any location containing "0".
            If (SQLSetup(i)("location").ToString.Contains(CStr(_sqlVersion))) Then
                location = CStr(SQLSetup(i)("location"))
                Exit For
            End If
        Next

    End Sub

    'Valid password is at least 9 characters long and contains at least three of:
    'capital letters, lowercase, numbers and special characters
    Private Function isValidPassword(ByVal password As String) As Boolean

        Dim intScore As Integer = 0
        Dim intScoreCriterion As Integer = 3
        Dim minimumLength = 9

        Try
            'Assume false
            Dim bAsserted As Boolean = False

            ' Criteria 1: Contains 1 character that is a number
            Dim lowerCase As New Regex("[0-9]")
            ' CInt(True) is -1 in VB, so Math.Abs turns each match into 1.
            intScore = Math.Abs(CInt(lowerCase.IsMatch(password)))

            ' Criteria 2: Contains 1 character that is an uppercase
            lowerCase = New Regex("[A-Z]")
            intScore += Math.Abs(CInt(lowerCase.IsMatch(password)))

            ' Criteria 3: Contains 1 character that is lowercase
            lowerCase = New Regex("[a-z]")
            intScore += Math.Abs(CInt(lowerCase.IsMatch(password)))

            ' Criteria 4: Contains 1 character that is a special character
            ' (this is any char that matches criteria in [] or "[^\p{L}\p{Nd}]" match all
            ' with the exception of a UNICode character in category L (letters),
            ' or a Unicode decimal digit (Nd)))
            lowerCase = New Regex("[][!\""#$%&'()*+,./:;<=>?@\^_`{|}~-]")  'this is specific for password complexity
            intScore += Math.Abs(CInt(lowerCase.IsMatch(password)))

            ' Both rules are needed: "Abcdefg1" has three classes but only 8 characters and fails,
            ' while "Abcdefgh1" passes.
            If intScore >= intScoreCriterion Then
                If password.Length >= minimumLength Then
                    bAsserted = True
                End If
            End If
            ' Return assertion as true or false
            Return bAsserted

        Catch
            Return False
        End Try
    End Function
End Class
