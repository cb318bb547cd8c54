Namespace belmemex.util

    ''' <summary>
    ''' The password policy of the database (db_info.acm_data_value: a dataset with table
    ''' password_requirements, one row: min_length, require_upper, require_lower, require_number,
    ''' require_special, expiration_days (0 none), alert_user_before_expires, alert_days,
    ''' check_previous_password). Without a policy any non-empty password fits and none expires.
    ''' </summary>
    Public Class passwordRequirements

        Public Property min_length As Integer = 1
        Public Property require_upper As Boolean
        Public Property require_lower As Boolean
        Public Property require_number As Boolean
        Public Property require_special As Boolean
        Public Property expiration_days As Integer
        Public Property alert_user_before_password_expires As Boolean
        Public Property number_days_alert_user_of_expiration As Integer
        Public Property check_previous_password As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal policy As DataSet)
            If policy Is Nothing OrElse Not policy.Tables.Contains("password_requirements") OrElse policy.Tables("password_requirements").Rows.Count = 0 Then Exit Sub
            Dim row = policy.Tables("password_requirements").Rows(0)
            min_length = IntValue(row, "min_length", min_length)
            require_upper = IntValue(row, "require_upper", 0) = 1
            require_lower = IntValue(row, "require_lower", 0) = 1
            require_number = IntValue(row, "require_number", 0) = 1
            require_special = IntValue(row, "require_special", 0) = 1
            expiration_days = IntValue(row, "expiration_days", 0)
            alert_user_before_password_expires = IntValue(row, "alert_user_before_expires", 0) = 1
            number_days_alert_user_of_expiration = IntValue(row, "alert_days", 0)
            check_previous_password = IntValue(row, "check_previous_password", 0) = 1
        End Sub

        Private Shared Function IntValue(ByVal row As DataRow, ByVal column As String, ByVal default_value As Integer) As Integer
            If Not row.Table.Columns.Contains(column) OrElse row.IsNull(column) Then Return default_value
            Dim text = row(column).ToString.Trim.ToLower
            If text = "true" Then Return 1
            If text = "false" Then Return 0
            Dim value As Integer
            If Integer.TryParse(text, value) Then Return value
            Return default_value
        End Function

        ''' <summary>The policy as its dataset (the form stored in db_info.acm_data_value).</summary>
        Public Function generateDataset() As DataSet
            Dim ds As New DataSet("acm")
            Dim table = ds.Tables.Add("password_requirements")
            For Each name In {"min_length", "require_upper", "require_lower", "require_number", "require_special", "expiration_days", "alert_user_before_expires", "alert_days", "check_previous_password"}
                table.Columns.Add(name)
            Next
            table.Rows.Add(min_length, If(require_upper, 1, 0), If(require_lower, 1, 0), If(require_number, 1, 0), If(require_special, 1, 0),
                           expiration_days, If(alert_user_before_password_expires, 1, 0), number_days_alert_user_of_expiration, If(check_previous_password, 1, 0))
            Return ds
        End Function

        Public Function isPasswordExpirationSet() As Boolean
            Return expiration_days > 0
        End Function

        ''' <summary>Days left until a password set at password_date expires, counted from server_time.</summary>
        Public Function daysBeforePasswordExpires(ByVal password_date As String, ByVal server_time As String) As Integer
            Dim set_on = General.parseTestDateTime(password_date)
            Dim now = General.parseTestDateTime(server_time)
            Return CInt(Math.Floor((set_on.AddDays(expiration_days) - now).TotalDays))
        End Function

        ''' <summary>The rules as lines of text for the user.</summary>
        Public Function getPasswordReqList() As String
            Dim lines As New List(Of String)
            lines.Add(MultiLang.TranslateFormat("At least {0} characters", min_length))
            If require_upper Then lines.Add(MultiLang.Translate("At least one upper case letter"))
            If require_lower Then lines.Add(MultiLang.Translate("At least one lower case letter"))
            If require_number Then lines.Add(MultiLang.Translate("At least one number"))
            If require_special Then lines.Add(MultiLang.Translate("At least one special character"))
            If check_previous_password Then lines.Add(MultiLang.Translate("Different from the previous password"))
            Return String.Join(Environment.NewLine, lines)
        End Function

        ''' <summary>True when the password follows every rule; issue_text then is empty, else it names the broken rules.</summary>
        Public Function doesPasswordFitRequirements(ByVal password As String, ByRef issue_text As String) As Boolean
            Dim issues As New List(Of String)
            If password Is Nothing Then password = ""
            If password.Length < Math.Max(1, min_length) Then issues.Add(MultiLang.TranslateFormat("At least {0} characters", min_length))
            If require_upper AndAlso Not password.Any(AddressOf Char.IsUpper) Then issues.Add(MultiLang.Translate("At least one upper case letter"))
            If require_lower AndAlso Not password.Any(AddressOf Char.IsLower) Then issues.Add(MultiLang.Translate("At least one lower case letter"))
            If require_number AndAlso Not password.Any(AddressOf Char.IsDigit) Then issues.Add(MultiLang.Translate("At least one number"))
            If require_special AndAlso Not password.Any(Function(c) Not Char.IsLetterOrDigit(c)) Then issues.Add(MultiLang.Translate("At least one special character"))
            issue_text = String.Join(Environment.NewLine, issues)
            Return issues.Count = 0
        End Function

        ''' <summary>
        ''' As doesPasswordFitRequirements, and, when the policy says so, the password must differ
        ''' from the agent's current one (read through the data layer's getBelmeMexAgent).
        ''' </summary>
        Public Function doesPasswordFitRequirementsANDPrevPassword(ByVal password As String, ByRef issue_text As String, ByVal pdo As Object, ByVal agent_uuid As String) As Boolean
            If Not doesPasswordFitRequirements(password, issue_text) Then Return False
            If Not check_previous_password OrElse pdo Is Nothing Then Return True
            Try
                Dim agent As DataSet = pdo.getBelmeMexAgent(agent_uuid)
                If General.isValidDataset(agent) AndAlso agent.Tables(0).Columns.Contains("password") AndAlso agent.Tables(0).Rows(0)("password").ToString = password Then
                    issue_text = MultiLang.Translate("Different from the previous password")
                    Return False
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "doesPasswordFitRequirementsANDPrevPassword")
            End Try
            Return True
        End Function

    End Class

End Namespace
