' Holds a password policy that is stored as XML dataset text in the database, checks passwords
' against it and writes it back as a dataset. getPasswordRequirements reads that text, through pdo
' when no db info dataset is given, parses it with ReadXml and builds the policy from the first
' password_requirements row. IntValue turns each stored value into an integer or falls back to a
' default. ruleIssues both lists the rules and checks a password.
' doesPasswordFitRequirementsANDPrevPassword adds a comparison with the agent's stored password. A
' failure while reading the policy yields the default policy.
Namespace belmemex.util

    ''' <summary>
    ''' The password policy of the database (db_info.acm_data_value: a dataset with table
    ''' password_requirements, one row whose columns are named as the members below). The account
    ''' manager's server settings edit it; the log-in and the password forms check passwords against it.
    ''' Without a policy the defaults hold: at least the absolute minimum length, nothing else, no expiry.
    ''' </summary>
    Public Class passwordRequirements

        ''' <summary>
        ''' Fixed limits that cannot be set from the stored policy; ruleIssues caps every password
        ''' at absolute_maximum_length.
        ''' </summary>
        Public ReadOnly Property absolute_minimum_length As Integer = 4
        Public ReadOnly Property absolute_maximum_length As Integer = 32
        Public ReadOnly Property absolute_minimum_expiration_days As Integer = 1
        Public ReadOnly Property absolute_minimum_expirationReminder_days As Integer = 1

        ''' <summary>
        ''' Defaults to 4 and keeps that value when the stored row lacks the column or holds an
        ''' unreadable value, because the constructor passes the current value as IntValue's
        ''' default.
        ''' </summary>
        Public Property minimum_length As Integer = 4
        Public Property minimum_number_of_letters As Integer
        Public Property minimum_upper_case As Integer
        Public Property minimum_numbers As Integer
        Public Property enable_special_characters As Boolean
        Public Property minimum_special_characters As Integer
        ''' <summary>0: the password never expires.</summary>
        Public Property expiration_in_days As Integer
        Public Property alert_user_before_password_expires As Boolean
        Public Property number_days_alert_user_of_expiration As Integer
        Public Property number_of_old_passwords_that_cannot_be_used As Integer

        Private Shared ReadOnly _columns As String() = {"minimum_length", "minimum_number_of_letters", "minimum_upper_case", "minimum_numbers",
            "enable_special_characters", "minimum_special_characters", "expiration_in_days", "alert_user_before_password_expires",
            "number_days_alert_user_of_expiration", "number_of_old_passwords_that_cannot_be_used"}

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Without the table or without a row, every member keeps its initializer (minimum length
        ''' 4, counts 0, flags False). Only row 0 is read.
        ''' </summary>
        Public Sub New(ByVal policy As DataSet)
            If policy Is Nothing OrElse Not policy.Tables.Contains("password_requirements") OrElse policy.Tables("password_requirements").Rows.Count = 0 Then Exit Sub
            Dim row = policy.Tables("password_requirements").Rows(0)
            minimum_length = IntValue(row, "minimum_length", minimum_length)
            minimum_number_of_letters = IntValue(row, "minimum_number_of_letters", 0)
            minimum_upper_case = IntValue(row, "minimum_upper_case", 0)
            minimum_numbers = IntValue(row, "minimum_numbers", 0)
            ' Flags are stored as 1 or 0. IntValue also maps "true" and "false", so either form
            ' works, and any other number gives False.
            enable_special_characters = IntValue(row, "enable_special_characters", 0) = 1
            minimum_special_characters = IntValue(row, "minimum_special_characters", 0)
            expiration_in_days = IntValue(row, "expiration_in_days", 0)
            alert_user_before_password_expires = IntValue(row, "alert_user_before_password_expires", 0) = 1
            number_days_alert_user_of_expiration = IntValue(row, "number_days_alert_user_of_expiration", 0)
            number_of_old_passwords_that_cannot_be_used = IntValue(row, "number_of_old_passwords_that_cannot_be_used", 0)
        End Sub

        ''' <summary>The policy the database holds (db_info.acm_data_value of db_info_dataset, read through pdo when it is Nothing).</summary>
        Public Function getPasswordRequirements(ByVal pdo As Object, Optional ByVal db_info_dataset As DataSet = Nothing) As passwordRequirements
            Try
                ' pdo is typed Object, so getdbInfo is bound at run time; any failure there lands
                ' in the Catch and returns the default policy.
                If db_info_dataset Is Nothing Then db_info_dataset = pdo.getdbInfo()
                Dim acm_text As String = ""
                If General.isValidDataset(db_info_dataset) AndAlso db_info_dataset.Tables(0).Columns.Contains("acm_data_value") Then
                    acm_text = db_info_dataset.Tables(0).Rows(0).Item("acm_data_value").ToString
                End If
                ' Empty or whitespace text means no policy has been stored, so the defaults hold.
                If acm_text.Trim() = "" Then Return New passwordRequirements
                Dim acm_dataset As New DataSet
                acm_dataset.ReadXml(New IO.StringReader(acm_text))
                Return New passwordRequirements(acm_dataset)
            Catch ex As Exception
                Debug.DisplayError(ex, "getPasswordRequirements")
                Return New passwordRequirements
            End Try
        End Function

        Private Shared Function IntValue(ByVal row As DataRow, ByVal column As String, ByVal default_value As Integer) As Integer
            ' A missing column or a DBNull value gives the default; for example, a row without
            ' "minimum_numbers" yields 0.
            If Not row.Table.Columns.Contains(column) OrElse row.IsNull(column) Then Return default_value
            ' Example: " True " becomes "true" and returns 1, "7" returns 7, and "abc" returns
            ' default_value.
            Dim text = row(column).ToString.Trim.ToLower
            If text = "true" Then Return 1
            If text = "false" Then Return 0
            Dim value As Integer
            If Integer.TryParse(text, value) Then Return value
            Return default_value
        End Function

        ''' <summary>The policy as its dataset (the form stored in db_info.acm_data_value).</summary>
        Public Function generateDataset() As DataSet
            ' The columns are added untyped, in _columns order, and Rows.Add fills them by
            ' position, so the argument order below must match _columns. Flags are written as 1 or
            ' 0, the form the constructor reads back.
            Dim ds As New DataSet("acm")
            Dim table = ds.Tables.Add("password_requirements")
            For Each name In _columns
                table.Columns.Add(name)
            Next
            table.Rows.Add(minimum_length, minimum_number_of_letters, minimum_upper_case, minimum_numbers, If(enable_special_characters, 1, 0),
                           minimum_special_characters, expiration_in_days, If(alert_user_before_password_expires, 1, 0),
                           number_days_alert_user_of_expiration, number_of_old_passwords_that_cannot_be_used)
            Return ds
        End Function

        Public Function isPasswordExpirationSet() As Boolean
            ' Zero or a negative number of days means passwords do not expire.
            Return expiration_in_days > 0
        End Function

        ''' <summary>Days left until a password set at password_date expires, counted from server_time.</summary>
        Public Function daysBeforePasswordExpires(ByVal password_date As String, ByVal server_time As String) As Integer
            Dim set_on = General.parseTestDateTime(password_date)
            Dim now = General.parseTestDateTime(server_time)
            ' Floor rounds part days down, so a negative result means the password has already
            ' expired. Example: with 90 days, a password set 100.5 days before server_time gives
            ' Floor(-10.5) = -11; one set 30 days before gives 60.
            Return CInt(Math.Floor((set_on.AddDays(expiration_in_days) - now).TotalDays))
        End Function

        ''' <summary>The rules as lines of text for the user.</summary>
        Public Function getPasswordReqList() As String
            ' Passing Nothing puts ruleIssues in listing mode, so it returns every active rule
            ' instead of checking a password.
            Return String.Join(Environment.NewLine, ruleIssues(Nothing))
        End Function

        ''' <summary>True when the password follows every rule; issue_text then is empty, else it names the broken rules.</summary>
        Public Function doesPasswordFitRequirements(ByVal password As String, ByRef issue_text As String) As Boolean
            ' A Nothing password becomes empty so that it is checked, and fails the length rule,
            ' rather than triggering listing mode.
            If password Is Nothing Then password = ""
            Dim issues = ruleIssues(password)
            issue_text = String.Join(Environment.NewLine, issues)
            Return issues.Count = 0
        End Function

        ''' <summary>The rules (password Nothing), or the rules the password breaks.</summary>
        Private Function ruleIssues(ByVal password As String) As List(Of String)
            Dim issues As New List(Of String)
            Dim all As Boolean = password Is Nothing
            ' Any character that is neither a letter nor a digit counts as special, spaces and
            ' punctuation included.
            Dim special_count As Integer = If(all, 0, password.Count(Function(c) Not Char.IsLetterOrDigit(c)))
            ' The check uses at least 1 even when minimum_length is 0, so an empty password always
            ' fails; the message still shows minimum_length.
            If all OrElse password.Length < Math.Max(1, minimum_length) Then issues.Add(MultiLang.TranslateFormat("At least {0} characters", minimum_length))
            ' In listing mode both length lines always appear; each later rule appears only when
            ' its minimum is above zero.
            If all OrElse password.Length > absolute_maximum_length Then issues.Add(MultiLang.TranslateFormat("At most {0} characters", absolute_maximum_length))
            If minimum_number_of_letters > 0 AndAlso (all OrElse password.Count(AddressOf Char.IsLetter) < minimum_number_of_letters) Then issues.Add(MultiLang.TranslateFormat("At least {0} letters", minimum_number_of_letters))
            If minimum_upper_case > 0 AndAlso (all OrElse password.Count(AddressOf Char.IsUpper) < minimum_upper_case) Then issues.Add(MultiLang.TranslateFormat("At least {0} upper case letters", minimum_upper_case))
            If minimum_numbers > 0 AndAlso (all OrElse password.Count(AddressOf Char.IsDigit) < minimum_numbers) Then issues.Add(MultiLang.TranslateFormat("At least {0} numbers", minimum_numbers))
            ' Special characters are required only when they are enabled and a positive minimum is
            ' set.
            If enable_special_characters AndAlso minimum_special_characters > 0 AndAlso (all OrElse special_count < minimum_special_characters) Then issues.Add(MultiLang.TranslateFormat("At least {0} special characters", minimum_special_characters))
            ' The previous-password rule is only listed here, never checked;
            ' doesPasswordFitRequirementsANDPrevPassword checks it.
            If all AndAlso number_of_old_passwords_that_cannot_be_used > 0 Then issues.Add(MultiLang.Translate("Different from the previous password"))
            Return issues
        End Function

        ''' <summary>
        ''' As doesPasswordFitRequirements, and, when the policy says so, the password must differ
        ''' from the agent's current one (read through the data layer's getBelmeMexAgent).
        ''' </summary>
        Public Function doesPasswordFitRequirementsANDPrevPassword(ByVal password As String, ByRef issue_text As String, ByVal pdo As Object, ByVal agent_uuid As String) As Boolean
            If Not doesPasswordFitRequirements(password, issue_text) Then Return False
            ' A policy without password history, or a missing data layer, skips the comparison.
            ' When it runs, only the agent's one current password is compared, whatever count is
            ' set.
            If number_of_old_passwords_that_cannot_be_used = 0 OrElse pdo Is Nothing Then Return True
            Try
                Dim agent As DataSet = pdo.getBelmeMexAgent(agent_uuid)
                ' Only the first row's password column is compared, by exact, case-sensitive
                ' string equality.
                If General.isValidDataset(agent) AndAlso agent.Tables(0).Columns.Contains("password") AndAlso agent.Tables(0).Rows(0)("password").ToString = password Then
                    issue_text = MultiLang.Translate("Different from the previous password")
                    Return False
                End If
            Catch ex As Exception
                ' A read error is reported and the password is then accepted.
                Debug.DisplayError(ex, "doesPasswordFitRequirementsANDPrevPassword")
            End Try
            Return True
        End Function

    End Class

End Namespace
