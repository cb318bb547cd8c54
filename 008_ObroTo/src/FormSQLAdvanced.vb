' Collects SQL Server install options in a dialog and rewrites an install string supplied by the
' caller. formInitialize must run first, because it sets the starting control states and stores
' that string. On OK, the default-password marker in the string is replaced by the chosen
' password, and then "NT AUTHORITY" is replaced by a localized name for the selected language. The
' caller reads _cancelled, _newPassword, _installStr and _installedLanguage after the form closes.
Imports System.Text.RegularExpressions

Public Class FormSQLAdvanced
    Public _cancelled As Boolean
    ''' <summary>
    ''' The install string is searched for this marker text, and it is also the password used when
    ''' the default-password box stays checked.
    ''' </summary>
    Dim _defaultPassword As String = "DEFAULT_SQL_PASSWORD"
    Public _newPassword As String = ""
    Public _installStr As String = ""
    ''' <summary>
    ''' Set in okBtn_Click: 0 for the default option, or 1, 2 or 3 for the other three language
    ''' buttons.
    ''' </summary>
    Public _installedLanguage As Integer = 0 'Default
    Public _sqlVersion As Integer

    Public Sub formInitialize(installStr As String, Optional sqlVersion As Integer = 2008)

        Text = "SQL Server Advanced Options"

        Me.passwordTB.UseSystemPasswordChar = True

        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        sqlTT.Active = True
        defaultRB.Checked = True
        defPasswordCB.Checked = True
        ' The password box stays disabled until the default-password box is cleared, which matches
        ' defPasswordCB_CheckedChanged.
        passwordTB.Enabled = False
        _sqlVersion = sqlVersion
        CenterToParent()

        _installStr = installStr
    End Sub

    Private Function isValidPassword(password As String) As Boolean

        Dim minLength As Integer = 9
        Dim minCriteriaCount As Integer = 3

        ' Each flag ends up as 0 or 1, because CInt(True) is -1 in Visual Basic and Math.Abs turns
        ' a match into 1.
        Dim foundUpperCase As Integer
        Dim foundLowerCase As Integer
        Dim foundNumeric As Integer
        Dim foundSpecial As Integer
        Dim rx As Regex
        Try
            Dim success As Boolean = False
            ' (0): instantiate the regex object and search for numeric characters
            rx = New Regex("[0-9]")
            ' (1): check if any numeric were found
            foundNumeric = Math.Abs(CInt(rx.IsMatch(password)))

            ' (0): instantiate the regex object and search for uppercase letters
            rx = New Regex("[A-Z]")
            ' (1): check if any uppercase were found
            foundUpperCase = Math.Abs(CInt(rx.IsMatch(password)))


            ' (2): instantiate the regex object and search for lowercase letters
            rx = New Regex("[a-z]")
            ' (1): check if any lowercase were found
            foundLowerCase = Math.Abs(CInt(rx.IsMatch(password)))
            ' (1): instantiate the regex object and search for special characters
            rx = New Regex("[][!\""#$%&'()*+,./:;<=>?@\^_`{|}~-]")
            ' (1): check if any special were found
            foundSpecial = Math.Abs(CInt(rx.IsMatch(password)))


            ' Example: "Abcdefgh1" has uppercase, lowercase and numeric characters, giving a sum
            ' of 3 and a length of 9, so it passes. "abcdefgh12" sums to 2 and fails despite its
            ' length.
            If (foundUpperCase + foundLowerCase + foundNumeric + foundSpecial) >= minCriteriaCount Then
                If password.Length >= minLength Then
                    success = True

                End If
            End If

            Return success

        Catch ex As Exception
            ' Any exception counts as an invalid password.
            Return False
        End Try

    End Function


    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        _cancelled = True
        Me.Close()
    End Sub

    Private Sub defPasswordCB_CheckedChanged(sender As Object, e As EventArgs) Handles defPasswordCB.CheckedChanged
        passwordTB.Enabled = Not defPasswordCB.Checked
    End Sub

    ''' <summary>
    ''' This runs on KeyPress despite its name. Setting Handled to True drops a typed space, tab or
    ''' line-break character before it reaches the box.
    ''' </summary>
    Private Sub passwordTB_TextChanged(sender As Object, e As KeyPressEventArgs) Handles passwordTB.KeyPress
        Dim rx As New Regex("[ \t\r\n\v\f]") ' (1): instantiate the regex object and search for whitespace using the regular expression
        If rx.IsMatch(e.KeyChar.ToString) Then
            e.Handled = True
            MessageBox.Show("Whitespace characters are not allowed", "Invalid Character", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub okBtn_Click(sender As Object, e As EventArgs) Handles okBtn.Click
        Dim ntAuthority As String = "NT AUTHORITY"
        Dim serious As String
        If defPasswordCB.Checked Then
            _newPassword = _defaultPassword
        Else
            ' Validation and storage both use the trimmed text, so leading or trailing spaces
            ' never become part of the password.
            If Not isValidPassword(passwordTB.Text.Trim) Then

                serious = "A strong password must be more than 8 characters in length and satisfy at least three of the" _
                    & "following four criteria:" & Environment.NewLine
                serious &= "• It must contain uppercase letters." & Environment.NewLine
                serious &= "• It must contain lowercase letters." & Environment.NewLine
                serious &= "• It must contain numbers." & Environment.NewLine
                serious &= "• It must contain non-alphanumeric characters; for example, #, %, or ^."
                MessageBox.Show(serious, "Password Requirements not met", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ' Returning here keeps the dialog open so the user can try again, and _installStr
                ' is left untouched.
                Return
            End If
            _newPassword = passwordTB.Text.Trim
        End If

        ' With the default box checked, this replaces the marker with itself and leaves the string
        ' unchanged.
        _installStr = _installStr.Replace(_defaultPassword, _newPassword)

        If defaultRB.Checked Then
            _installedLanguage = 0
        ElseIf germanRB.Checked Then
            _installStr = _installStr.Replace(ntAuthority, "NT-AUTORITÄT")

            _installedLanguage = 1
        ElseIf frenchRB.Checked Then
            _installStr = _installStr.Replace(ntAuthority, "AUTORITE NT")
            _installedLanguage = 2
        Else
            _installStr = _installStr.Replace(ntAuthority, "NT INSTANS")
            _installedLanguage = 3
        End If

        ' Set explicitly so the caller sees False after a successful OK.
        _cancelled = False
        Me.Close()
    End Sub


End Class
