' Builds a settings dialog with three areas: password rules, server authentication mode with
' mobile services and a QR code, and server license information. setPDORef must run before
' Initialize, which loads the active agent list and the db info DataSet through the late-bound
' _PDO object and then fills each tab. The auth, mobile-services and server-info code all share
' _dbInfoDS: each parses its "data_value" XML column into a scratch DataSet, changes one table and
' writes the XML back. Password rules travel as XML in "acm_data_value" through
' passwordRequirements. A saved authentication change also queues a restart task for each
' controller and sends a bus sync message, and the form registers with the bus on Initialize and
' unregisters on closing.
Imports System.Text
Imports belmemex.util
Imports System.Reflection
Imports QRCodeHandler
Imports eacDefinitions

Namespace belmemex.accountmanager
Partial Public Class FormServerSettings
    Inherits clsAccountManagerUtil

    ''' <summary>
    ''' Data-access object held as Object, so every call on it is late-bound and resolved by name at
    ''' run time; Initialize and every save path need it set first.
    ''' </summary>
    Private _PDO As Object
    Private _assemblyLocation As String
    ''' <summary>
    ''' Holds the current password rules and also supplies the absolute bounds used by validation
    ''' and by the info hints; replaced in initializePasswordTab and filled from the controls just
    ''' before it is serialized on apply.
    ''' </summary>
    Private _passwordReq As passwordRequirements
    Private _bIconSet As Boolean = False
    ''' <summary>
    ''' Role code of the first row of the active agent's list; Initialize reads it only to decide
    ''' which controls to enable.
    ''' </summary>
    Private _currentRoleID As Integer
    ''' <summary>
    ''' Agent list loaded in Initialize; applyBtn_Click stamps new password times into its rows and
    ''' writes the whole set back.
    ''' </summary>
    Private _currentBelmemexAgentDS As DataSet = New DataSet()
    ''' <summary>
    ''' Authentication mode as stored when the tab loaded; compared with the combo selection to
    ''' detect a change away from mode 2.
    ''' </summary>
    Private _currentAuthType As Integer = 0
    ''' <summary>
    ''' Invariant day/month/year pattern used both when decodeServerKey writes subscription dates
    ''' and when they are parsed back, so changing it breaks reading dates already stored with the
    ''' old pattern.
    ''' </summary>
    Private _dateTimeFormat As String = "dd/MM/yyyy"
    ''' <summary>
    ''' Db info DataSet loaded once in Initialize; its first row's data_value XML carries
    ''' login_method, mobile_services, oauth_settings and license tables, and acm_data_value carries
    ''' the password rules.
    ''' </summary>
    Private _dbInfoDS As DataSet = New DataSet()
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Used with an info-circle icon and no blinking, so SetError shows an inline hint about
    ''' minimum and maximum values rather than an error mark.
    ''' </summary>
    Private WithEvents TxtBoxProvider As ErrorProvider
    ''' <summary>
    ''' Public so outside code can set it; form_Closing passes it to RemoveObjectFromParentList to
    ''' take this form off the bus list.
    ''' </summary>
    Public BUS_GUID_UUID As String

    ''' <summary>
    ''' Must be called before Initialize, because Initialize and every tab load call straight into
    ''' this object.
    ''' </summary>
    Public Sub setPDORef(ByRef PDO As Object)
        Me._PDO = PDO
    End Sub
    ''' <summary>
    ''' Write-only setter that stores the value in _assemblyLocation.
    ''' </summary>
    Public WriteOnly Property setAssemblyLocation As String
        Set(value As String)
            Me._assemblyLocation = value
        End Set
    End Property

    ''' <summary>
    ''' The error provider is built and styled before InitializeComponent; a default
    ''' passwordRequirements is then created only so the minLengthTB hint can show
    ''' absolute_maximum_length before Initialize loads the stored rules.
    ''' </summary>
    Public Sub New()

        Me.TxtBoxProvider = New ErrorProvider
        Me.BUS_GUID_UUID = ""

        ' _bIconSet starts False, so this block runs on every construction.
        If Not _bIconSet Then
            Me.TxtBoxProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
            Me.TxtBoxProvider.Icon = My.Resources.InfoCircle
            Me._bIconSet = True
        End If

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._passwordReq = New passwordRequirements()
        'this line should try to avoid changes in top Password Length
        Me.TxtBoxProvider.SetError(Me.minLengthTB, MultiLang.TranslateFormat("Maximum password length: {0}", _passwordReq.absolute_maximum_length))

    End Sub

    ''' <summary>
    ''' Order matters: references first, then the agent list and role, bus registration, enable
    ''' flags, and only after _dbInfoDS is loaded the three tabs, since each tab reads _dbInfoDS.
    ''' </summary>
    Public Sub Initialize(ByRef ref_objects As ReferenceObjects)
        Me._refs = ref_objects
        ' Loads the list for the active agent's uuid with the second optional argument skipped and
        ' True as the third; the next line reads Rows(0), so an empty result throws before any tab
        ' is filled.
        Me._currentBelmemexAgentDS = Me._PDO.getBelmeMexAgentList(ui.activeselection.agent.agent_uuid, , True)
        Me._currentRoleID = Me._currentBelmemexAgentDS.Tables("q_belmemex_belmemex_agent").Rows(0).Item("ag_role_type_code")

        ' Registration here is undone in form_Closing; when AzureBus is Nothing the form still
        ' works but never joins the bus list.
        If (Me._refs.AzureBus IsNot Nothing) Then

            Me._refs.AzureBus.AddObjectToParentList(Me)
        Else
            'If you get here, then you are probably calling this form directly from a test form
        End If

        ' Stays False unless ASI.hasGlobalAdmin is True and the role is 0; role 1 with that flag
        ' only disables the password apply button, and any other role leaves the designer states.
        Dim enable_interfaces As Boolean = False
        If (ASI.hasGlobalAdmin) Then
            Select Case Me._currentRoleID
                Case 0
                    enable_interfaces = True
                Case 1
                    Me.applyPasswordBtn.Enabled = False
            End Select
        End If

        'Set form to the center of the parent form
        Me.CenterToParent()
        ' Loaded before the tabs because the password, auth, mobile and server-info loads all read
        ' this DataSet.
        Me._dbInfoDS = Me._PDO.getdbInfo()

        'Password Tab
        Me.initializePasswordTab()

        'Authentication Tab
        Me.initializeServerAuthenticationTab(enable_interfaces)

        'Server Info Tab
        Me.initializeServerInfoTab()

    End Sub
    Private Sub closeBtn_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Lets through backspace (ASCII 8) and digits 48–57 and swallows every other key; for example
    ''' a minus sign (45) or a decimal point (46) is blocked, so typed values are non-negative
    ''' integers.
    ''' </summary>
    Private Sub numericTextboxOnly_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' only allow numbers and backspace key
        If Asc(e.KeyChar) = 8 Then
            'allow backspace key
        ElseIf Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
            e.Handled = True
        End If
    End Sub
#Region "Password Handling"
    ''' <summary>
    ''' Hooks the digit filter, fills the combo boxes, then loads the rules from acm_data_value when
    ''' present and non-empty, falling back to defaults, and finally copies them into the controls.
    ''' The combo item order is relied on elsewhere: index 0 means No and 1 means Yes, and
    ''' lastPasswordPreventionCB's index equals its number.
    ''' </summary>
    Private Sub initializePasswordTab()

        Dim password_requirements_ds As DataSet = New DataSet()
        Dim load_password_from_database As Boolean = False

        AddHandler Me.minLengthTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler Me.minSpecialCharTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler Me.minUpperTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler Me.minNumbersTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler Me.expirationTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler Me.daysToAlertUserTB.KeyPress, AddressOf numericTextboxOnly_KeyPress


        AddHandler Me.closePasswordBtn.Click, AddressOf closeBtn_Click

        'Comboboxes space to add options to
        Me.allowOldPasswordCB.Items.Clear()
        ' Index 0 "No" and index 1 "Yes" map to False and True both here and in applyBtn_Click.
        Me.allowOldPasswordCB.Items.Add("No")
        Me.allowOldPasswordCB.Items.Add("Yes")

        Me.alertUserExpirationCB.Items.Clear()
        Me.alertUserExpirationCB.Items.Add("No")
        Me.alertUserExpirationCB.Items.Add("Yes")

        'Dropdown that will hold past password numbers
        Me.lastPasswordPreventionCB.Items.Clear()
        ' Items 0 through 12 in order so the stored count can be used directly as SelectedIndex; a
        ' stored count outside 0–12 makes that assignment throw.
        Me.lastPasswordPreventionCB.Items.Add("0")
        Me.lastPasswordPreventionCB.Items.Add("1")
        Me.lastPasswordPreventionCB.Items.Add("2")
        Me.lastPasswordPreventionCB.Items.Add("3")
        Me.lastPasswordPreventionCB.Items.Add("4")
        Me.lastPasswordPreventionCB.Items.Add("5")
        Me.lastPasswordPreventionCB.Items.Add("6")
        Me.lastPasswordPreventionCB.Items.Add("7")
        Me.lastPasswordPreventionCB.Items.Add("8")
        Me.lastPasswordPreventionCB.Items.Add("9")
        Me.lastPasswordPreventionCB.Items.Add("10")
        Me.lastPasswordPreventionCB.Items.Add("11")
        Me.lastPasswordPreventionCB.Items.Add("12")


        ' A missing acm_data_value column disables apply and uses defaults; a present but null or
        ' empty value also uses defaults yet leaves apply enabled.
        If (Me._dbInfoDS.Tables(0).Columns.Contains("acm_data_value")) Then
            With Me._dbInfoDS.Tables(0).Rows(0)
                If (Not (IsDBNull(.Item("acm_data_value")))) Then
                    If (.Item("acm_data_value") <> "") Then
                        ' Parses the stored XML text into a DataSet for the passwordRequirements
                        ' constructor.
                        password_requirements_ds.ReadXml(New IO.StringReader(.Item("acm_data_value")))
                        load_password_from_database = True
                    End If
                End If
            End With
        Else
            'Disable the apply button
            Me.applyPasswordBtn.Enabled = False
        End If


        If (load_password_from_database) Then
            'Get the value from the database
            Me._passwordReq = New passwordRequirements(password_requirements_ds)
        Else
            'Load up here with the default values
            Me._passwordReq = New passwordRequirements
        End If


        'Load the textboxes and combo boxes with the password values
        Me.minLengthTB.Text = Me._passwordReq.minimum_length
        ' The numeric and boolean properties are assigned to Text and Checked through implicit
        ' conversion.
        Me.minLettersTB.Text = Me._passwordReq.minimum_number_of_letters
        Me.minUpperTB.Text = Me._passwordReq.minimum_upper_case
        Me.minNumbersTB.Text = Me._passwordReq.minimum_numbers
        ' Setting this Text fires expirationTB_TextChanged, which can rewrite daysToAlertUserTB
        ' and enable or disable alertUserExpirationCB before the stored alert values are applied
        ' below.
        Me.expirationTB.Text = Me._passwordReq.expiration_in_days
        Me.specialCharactersCB.Checked = Me._passwordReq.enable_special_characters
        Me.minSpecialCharTB.Text = Me._passwordReq.minimum_special_characters

        'Load the alert user combobox index
        If (Me._passwordReq.alert_user_before_password_expires = True) Then
            ' Changing SelectedIndex fires alertUserExpirationCB_SelectedIndexChanged, which
            ' blanks or seeds daysToAlertUserTB; this is why the stored days value is assigned
            ' after this block.
            Me.alertUserExpirationCB.SelectedIndex = 1
        Else
            Me.alertUserExpirationCB.SelectedIndex = 0
        End If

        'Load the time period to alert the user before expiration
        Me.daysToAlertUserTB.Text = Me._passwordReq.number_days_alert_user_of_expiration

        'Set the NoExpiration checkbox value
        If (Me.expirationTB.Text = "" Or Me.expirationTB.Text = "0") Then
            ' An expiration of "" or "0" checks cbNoExpiration, and if that changes the box its
            ' handler clears the expiration and days fields and resets the alert combo to index 0,
            ' overriding the values just loaded.
            Me.cbNoExpiration.Checked = True
        Else
            Me.cbNoExpiration.Checked = False
        End If

        'Index the number of previous passwords cannot reuse
        Me.lastPasswordPreventionCB.SelectedIndex = Me._passwordReq.number_of_old_passwords_that_cannot_be_used

    End Sub

    ''' <summary>
    ''' Validates first; on success takes a fresh db info copy, moves the control values into
    ''' _passwordReq, serializes them into acm_data_value, stamps a new password time on agents,
    ''' saves the agent list and only then saves the db info. If editdbInfo then fails, the agent
    ''' stamps are already written.
    ''' </summary>
    Private Sub applyBtn_Click(sender As Object, e As EventArgs) Handles applyPasswordBtn.Click

        Dim return_message_pass As String = MultiLang.Translate("The password requirements have some configuration issues.") + Environment.NewLine
        Dim invalid_pass As Boolean
        Dim passwordDataSet, passwords As DataSet

        ' The validator appends one line per failed rule to return_message_pass, so the box shows
        ' every reported problem under the heading line.
        invalid_pass = Not Me.arePasswordRequirmentsValid(return_message_pass)

        If invalid_pass = True Then
            MessageBox.Show(return_message_pass, MultiLang.Translate("Password Requirements"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            passwordDataSet = New DataSet()
            passwords = New DataSet()

            Try
                ' A fresh copy rather than _dbInfoDS, so only acm_data_value is changed by this
                ' save.
                passwordDataSet = Me._PDO.getdbInfo()
                'Translate the field values into the class variables
                Me._passwordReq.minimum_length = Me.minLengthTB.Text
                Me._passwordReq.minimum_special_characters = Me.minSpecialCharTB.Text
                Me._passwordReq.minimum_upper_case = Me.minUpperTB.Text
                Me._passwordReq.minimum_numbers = Me.minNumbersTB.Text
                'If no expiration date has been selected, force setting Expirtion days to 0
                If Me.expirationTB.Enabled Then
                    ' A disabled expiration box (no-expiration checked) is stored as 0 days
                    ' whatever it shows.
                    Me._passwordReq.expiration_in_days = Me.expirationTB.Text
                Else
                    Me._passwordReq.expiration_in_days = 0
                End If
                Me._passwordReq.minimum_number_of_letters = Me.minLettersTB.Text
                ' Takes the combo Text ("0"–"12") and converts it to the number of blocked old
                ' passwords.
                Me._passwordReq.number_of_old_passwords_that_cannot_be_used = Me.lastPasswordPreventionCB.Text

                'Have to translate the combo box text into a boolean value right here.
                If ((Not Me.alertUserExpirationCB.Enabled) Or Me.alertUserExpirationCB.SelectedIndex = 0) Then
                    'Double check to ensure 0 index is the same as no
                    Me._passwordReq.alert_user_before_password_expires = False
                Else
                    ' Reached only when the alert combo is enabled and set to index 1 ("Yes").
                    Me._passwordReq.alert_user_before_password_expires = True
                End If
                'Set the number of days to alert users if the parameter of what index user selected on Expiration Alert Combobox
                If Me.daysToAlertUserTB.Enabled Then
                    Me._passwordReq.number_days_alert_user_of_expiration = Me.daysToAlertUserTB.Text
                Else
                    Me._passwordReq.number_days_alert_user_of_expiration = 0
                End If

                'Build the password requirements dataset
                passwords = Me._passwordReq.generateDataset()

                'Assign the values to passwordDataSet
                With passwordDataSet.Tables(0).Rows(0)

                    'The column in the table must be set as binary type in the database
                    .Item("acm_data_value") = passwords.GetXml()

                End With

                'Before saving, we are going to reset the expiration date to current time for all users
                With Me._currentBelmemexAgentDS.Tables(0)
                    ' Every agent row whose ag_role_type_code is not null and not "1" gets a new
                    ' password timestamp from the database server; for roles 0, 1, null and 2 only
                    ' the first and last rows are stamped. The server time is fetched once per
                    ' stamped row.
                    For i As Integer = 0 To .Rows.Count - 1
                        Dim agent_DR As DataRow = .Rows(i)

                        If (Not (agent_DR.Item("ag_role_type_code") Is DBNull.Value)) Then
                            If (agent_DR.Item("ag_role_type_code") <> "1") Then
                                ' Rewrites that row's data_value XML in place; the change reaches
                                ' the database only through editBelmeMexAgent below.
                                Me.setBelmemexAgentExpirationDate(.Rows(i), Me._PDO.getDBServerTimeAsString)
                            End If

                        End If
                    Next
                End With
                ' Sends the whole agent DataSet back, including rows that were not stamped.
                Me._PDO.editBelmeMexAgent(Me._currentBelmemexAgentDS)

                Dim return_message As String
                return_message = MultiLang.Translate("Password requirements updated successfully")

                ' A False return replaces the success text; exceptions from either save land in
                ' the Catch instead.
                If Me._PDO.editdbInfo(passwordDataSet) = False Then
                    return_message = MultiLang.Translate("Password requirements failed to update")
                End If
                MessageBox.Show(return_message, MultiLang.Translate("Password Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("An error occurred while trying to update the password requirements - ") + Environment.NewLine + ex.Message, MultiLang.Translate("Password Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Parses the row's data_value XML; if parsing throws (null, empty or malformed) it starts a
    ''' new "data_info" DataSet. It then ensures a password_info table with last_updated_gmt, sets
    ''' row 0 or adds one, and writes the XML back into the row. setAuthenticationMode and
    ''' setMobileServicesStatus follow the same pattern.
    ''' </summary>
    Private Sub setBelmemexAgentExpirationDate(ByRef belmemex_agent_datarow As DataRow, ByVal current_gmt_time As String)
        Dim data_value_ds As DataSet = New DataSet()
        Dim need_to_create_password As Boolean = False

        Try
            ' A password_info table that exists but lacks last_updated_gmt is kept as is, and the
            ' assignment below then throws to the caller.
            data_value_ds.ReadXml(New IO.StringReader(belmemex_agent_datarow.Item("data_value")))
            If (Not (data_value_ds.Tables.Contains("password_info"))) Then
                need_to_create_password = True
            End If
        Catch ex As Exception
            data_value_ds = New DataSet("data_info")
            need_to_create_password = True
        End Try

        If (need_to_create_password = True) Then
            Dim password_info As DataTable = New DataTable("password_info")
            password_info.Columns.Add("last_updated_gmt")
            data_value_ds.Tables.Add(password_info)
            data_value_ds.AcceptChanges()

        End If

        If (data_value_ds.Tables("password_info").Rows.Count > 0) Then
            data_value_ds.Tables("password_info").Rows(0).Item("last_updated_gmt") = current_gmt_time
        Else
            Dim newRow As DataRow = data_value_ds.Tables("password_info").NewRow
            newRow.Item("last_updated_gmt") = current_gmt_time
            data_value_ds.Tables("password_info").Rows.Add(newRow)
        End If
        data_value_ds.AcceptChanges()
        ' GetXml writes data without a schema, so the next ReadXml infers every column as string.
        belmemex_agent_datarow.Item("data_value") = data_value_ds.GetXml()

    End Sub
    ''' <summary>
    ''' Shows the hint each time the box gains focus.
    ''' </summary>
    Private Sub expirationTB_GotFocus(sender As Object, e As EventArgs) Handles expirationTB.GotFocus
        formToolTip.Show(MultiLang.Translate("Set to 0 if no expiration date is needed"), Me.expirationTB)
    End Sub
    'Check to see if password requirements were set properly
    Private Function arePasswordRequirmentsValid(ByRef return_message As String) As Boolean
        ' do_not_proceed starts True and any failed rule sets it False, so the function returns
        ' True only when all rules pass. Empty fields are checked first; the numeric checks run
        ' only when nothing required was empty, and a parse failure, such as a value too large for
        ' Int32, is caught and appended as an error line.
        Dim total As Integer
        Dim do_not_proceed As Boolean = True

        Try
            ' The special-character count is required even when its box is disabled, and the
            ' expiration value only when its box is enabled.
            If (Me.minLengthTB.Text.Trim.Length = 0 Or
                Me.minSpecialCharTB.Text.Trim.Length = 0 Or
                Me.minUpperTB.Text.Trim.Length = 0 Or
                Me.minNumbersTB.Text.Trim.Length = 0 Or
                (Me.expirationTB.Enabled = True AndAlso Me.expirationTB.Text.Trim.Length = 0) Or
                Me.minLettersTB.Text.Trim.Length = 0) Then

                do_not_proceed = False
                return_message = return_message & MultiLang.Translate(" - One or more fields are empty. All fields are required") & Environment.NewLine

            End If

            If (do_not_proceed = True) Then
                ' Sum of the four per-class minimums, used by the two combined checks below; for
                ' letters 2, special 2, upper 2 and numbers 2 it is 8.
                total = Int32.Parse(minLettersTB.Text) + Int32.Parse(minSpecialCharTB.Text) + Int32.Parse(minUpperTB.Text) + Int32.Parse(minNumbersTB.Text)

                ' The minimum length must lie inside the absolute bounds held by _passwordReq.
                If (Int32.Parse(Me.minLengthTB.Text) < Me._passwordReq.absolute_minimum_length Or Int32.Parse(Me.minLengthTB.Text) > Me._passwordReq.absolute_maximum_length) Then
                    do_not_proceed = False
                    return_message = return_message & MultiLang.TranslateFormat(" - Minimum password length has to be between {0} and {1}", Me._passwordReq.absolute_minimum_length, Me._passwordReq.absolute_maximum_length) & Environment.NewLine

                End If

                ' Each per-class minimum is checked separately against the absolute maximum
                ' length.
                If (Int32.Parse(Me.minLettersTB.Text) > Me._passwordReq.absolute_maximum_length) Then
                    do_not_proceed = False
                    return_message = return_message & MultiLang.Translate(" - Minimum amount of letters length cannot be greater than ") & Me._passwordReq.absolute_maximum_length & Environment.NewLine
                End If

                If (Int32.Parse(Me.minSpecialCharTB.Text) > Me._passwordReq.absolute_maximum_length) Then
                    do_not_proceed = False
                    return_message = return_message & MultiLang.Translate(" - Minimum amount of special character cannot be greater than ") & Me._passwordReq.absolute_maximum_length & Environment.NewLine
                End If

                If (Int32.Parse(Me.minUpperTB.Text) > Me._passwordReq.absolute_maximum_length) Then
                    do_not_proceed = False
                    return_message = return_message & MultiLang.Translate(" - Minimum amount of upper characters cannot be greater than ") & Me._passwordReq.absolute_maximum_length & Environment.NewLine
                End If

                If (Int32.Parse(Me.minNumbersTB.Text) > Me._passwordReq.absolute_maximum_length) Then
                    do_not_proceed = False
                    return_message = return_message & MultiLang.Translate(" - Minimum amount of numbers cannot be greater than ") & Me._passwordReq.absolute_maximum_length & Environment.NewLine
                End If

                ' Checked only while both boxes are enabled; expiration 30 with 45 alert days
                ' fails, while 30 with 7 passes.
                If (Me.daysToAlertUserTB.Enabled AndAlso Me.expirationTB.Enabled AndAlso Int32.Parse(Me.daysToAlertUserTB.Text) > Int32.Parse(Me.expirationTB.Text)) Then
                    do_not_proceed = False
                    return_message = return_message & MultiLang.Translate(" - Number of days to alert the user of expiration cannot be greater than actual expiration period") & Environment.NewLine
                End If

                'Check to ensure that all the minimum require amounts does not total more than the absolute max length
                If ((total > Me._passwordReq.absolute_maximum_length) And do_not_proceed) Then
                    ' Runs only when no earlier check failed, so at most one of this and the next
                    ' combined message is reported.
                    do_not_proceed = False
                    return_message = return_message & MultiLang.TranslateFormat(" - All minimum amount of characters length cannot exceed {0} in length", Me._passwordReq.absolute_maximum_length) & Environment.NewLine
                End If

                ' With the total of 8 above and a minimum length of 6 this fails, because a
                ' password of the minimum length could not hold all required characters; it is
                ' skipped if any earlier check already failed.
                If (Int32.Parse(Me.minLengthTB.Text) < total And do_not_proceed) Then
                    do_not_proceed = False
                    return_message = return_message & MultiLang.Translate(" - Password minumum password length should not be less than total amount of all minumum characters")
                End If

                ' Skipped when the no-expiration box has disabled the expiration field.
                If (Me.expirationTB.Enabled = True AndAlso Int32.Parse(Me.expirationTB.Text) < Me._passwordReq.absolute_minimum_expiration_days) Then
                    do_not_proceed = False
                    return_message = return_message + MultiLang.Translate(" - Minimum amount of expiration days is: ") & Me._passwordReq.absolute_minimum_expiration_days & Environment.NewLine
                End If

                ' Applies only when the alert combo is enabled and set to "Yes"; an empty days box
                ' here makes Int32.Parse throw into the Catch.
                If (Me.alertUserExpirationCB.Enabled = True AndAlso
                    Me.alertUserExpirationCB.SelectedIndex = 1 AndAlso
                    Int32.Parse(Me.daysToAlertUserTB.Text) < Me._passwordReq.absolute_minimum_expirationReminder_days) Then
                    do_not_proceed = False
                    return_message = return_message & MultiLang.Translate(" - Minimum amount of days to alert user is: ") & Me._passwordReq.absolute_minimum_expirationReminder_days & Environment.NewLine
                End If
            End If
        Catch ex As Exception
            ' Any exception marks the rules invalid and adds the exception text to the message.
            do_not_proceed = False
            return_message = return_message & " - ERROR -  " & ex.Message & Environment.NewLine
        End Try

        Return do_not_proceed
    End Function
    ''' <summary>
    ''' "0" or a checked no-expiration box disables alerting and sets days to "0". Otherwise
    ''' alerting is enabled; with "Yes" selected the days are clamped down to the expiration, so 30
    ''' with days 45 becomes 30 while 7 stays, and with "No" the days simply copy the expiration.
    ''' Val treats non-numeric text as 0.
    ''' </summary>
    Private Sub expirationTB_TextChanged(sender As Object, e As EventArgs) Handles expirationTB.TextChanged

        If (sender.Text = "0" Or Me.cbNoExpiration.Checked = True) Then
            'Disable the expiration dropdowns
            Me.alertUserExpirationCB.Enabled = False
            Me.daysToAlertUserTB.Text = "0"
        Else
            'Enable expiration and update the number of days to warn user
            Me.alertUserExpirationCB.Enabled = True
            If (Me.alertUserExpirationCB.SelectedIndex = 1) Then
                If (Val(Me.daysToAlertUserTB.Text) > Val(sender.Text)) Then
                    Me.daysToAlertUserTB.Text = sender.Text
                End If
            Else
                Me.daysToAlertUserTB.Text = sender.Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' Index 0 disables and blanks the days box and clears its hint; index 1 enables it and
    ''' overwrites any typed value with the absolute minimum reminder days.
    ''' </summary>
    Private Sub alertUserExpirationCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles alertUserExpirationCB.SelectedIndexChanged 'Remove days if user does not wish to be alerted
        If (Me.alertUserExpirationCB.SelectedIndex = 0) Then
            'No alert was selected, so remove the DAYS minimim
            Me.daysToAlertUserTB.Enabled = False
            Me.daysToAlertUserTB.Text = ""
            TxtBoxProvider.SetError(Me.daysToAlertUserTB, "")
        Else
            Me.daysToAlertUserTB.Enabled = True
            Me.daysToAlertUserTB.Text = Me._passwordReq.absolute_minimum_expirationReminder_days
            TxtBoxProvider.SetError(Me.daysToAlertUserTB, MultiLang.TranslateFormat("Minimum days to alert user: {0}", Me._passwordReq.absolute_minimum_expirationReminder_days))
        End If
    End Sub

    ''' <summary>
    ''' The count box is only editable while special characters are enabled.
    ''' </summary>
    Private Sub specialCharactersCB_CheckedChanged(sender As Object, e As EventArgs) Handles specialCharactersCB.CheckedChanged
        'Enable Special Characters textbox if checkbox is selected.
        Me.minSpecialCharTB.Enabled = Me.specialCharactersCB.Checked
    End Sub
    'To set password requirements as they typically never expire
    Private Sub cbNoExpiration_CheckedChanged(sender As Object, e As EventArgs) Handles cbNoExpiration.CheckedChanged
        ' Checking clears and disables the expiration controls; the Text and SelectedIndex changes
        ' fire expirationTB_TextChanged and alertUserExpirationCB_SelectedIndexChanged on the way.
        ' Unchecking sets "Yes", which seeds the days with the minimum reminder, then sets the
        ' expiration to its absolute minimum, whose TextChanged clamps the days down if they
        ' exceed it.
        If (Me.cbNoExpiration.Checked = True) Then
            Me.expirationTB.Enabled = False
            Me.allowOldPasswordCB.Enabled = False
            Me.alertUserExpirationCB.Enabled = False
            Me.daysToAlertUserTB.Enabled = False
            Me.expirationTB.Text = ""
            Me.allowOldPasswordCB.SelectedIndex = 0
            'Reset Alert User Expiration Combobox to Default state
            Me.alertUserExpirationCB.SelectedIndex = 0
            'Remove any string on Days to Alert User Texbox
            Me.daysToAlertUserTB.Text = ""

            TxtBoxProvider.SetError(Me.expirationTB, "")
        ElseIf (Me.cbNoExpiration.Checked = False) Then
            Me.expirationTB.Enabled = True
            Me.allowOldPasswordCB.Enabled = True
            Me.alertUserExpirationCB.Enabled = True
            Me.alertUserExpirationCB.SelectedIndex = 1
            'Change the value to the absolute minimum expiration days
            Me.expirationTB.Text = Me._passwordReq.absolute_minimum_expiration_days
            TxtBoxProvider.SetError(Me.expirationTB, MultiLang.TranslateFormat("Minimum days for expiration: {0}", Me._passwordReq.absolute_minimum_expiration_days))

        End If
    End Sub


#End Region

#Region "Server Authentication Mode Handling"
    ''' <summary>
    ''' Fills the mode combo, selects the stored mode and enables it by the flag from Initialize;
    ''' the mobile services group is usable only when the connection uses web services, and then
    ''' shows the server address and its QR code.
    ''' </summary>
    Private Sub initializeServerAuthenticationTab(ByVal enable_interfaces As Boolean)
        AddHandler Me.closeAuthModeBtn.Click, AddressOf closeBtn_Click

        loadServerAuthenticationComboBox()

        Me._currentAuthType = getAuthenticationMode()
        ' The stored mode number is used directly as the combo index, so it must be 0, 1 or 2 or
        ' the assignment throws.
        Me.srverAuthenticationModeCB.SelectedIndex = Me._currentAuthType
        Me.srverAuthenticationModeCB.Enabled = enable_interfaces
        Me.applyAuthModeBtn.Enabled = enable_interfaces

        'Set up Mobile Services
        If (Me._PDO.connectToken.isWebServices) Then
            mobileServicesGB.Enabled = True
            mobileServicesTB.ReadOnly = True
            Me.buildMobileServicesCB()

            ' The connection's server string is both shown and used for the QR code; the QR code
            ' is only drawn when it contains "http" in any letter case.
            Dim full_url As String = Me._PDO.connectToken.Server
            mobileServicesTB.Text = full_url


            If (full_url.ToLower.Contains("http")) Then
                Me.generateQRCode(full_url)
            End If
            ' An empty or unreadable stored value gives 0, the "Disabled" entry.
            Me.mobileServicesCB.SelectedIndex = Me.getMobileServicesStatus
        Else
            mobileServicesGB.Enabled = False
            mobileServicesGB.Text = MultiLang.Translate("Mobile Services [Cloud Services Only]")
        End If
    End Sub
    Private Function getProcessLayerStringFromURL(ByVal incoming_url As String) As String
        Dim processLayer As String = incoming_url
        Dim index_of_colon As Int32 = incoming_url.IndexOf(":")
        If (index_of_colon > -1) Then
            index_of_colon += 3
            Dim separator As String = "."
            If (incoming_url.ToLower.Contains("https")) Then
                separator = "-"
            End If
            processLayer = incoming_url.Insert(index_of_colon, "processlayer" & separator)
        End If

        Return processLayer
    End Function
    ''' <summary>
    ''' Item order must match the stored mode numbers, because callers read and write SelectedIndex
    ''' rather than the item values.
    ''' </summary>
    Private Sub loadServerAuthenticationComboBox()
        Me.srverAuthenticationModeCB.Items.Clear()
        Me.srverAuthenticationModeCB.Items.Add(New serverAuthenticaionCBItem("MCEGold", 0))
        Me.srverAuthenticationModeCB.Items.Add(New serverAuthenticaionCBItem("Windows", 1))
        Me.srverAuthenticationModeCB.Items.Add(New serverAuthenticaionCBItem("OAuth", 2))
    End Sub
    ''' <summary>
    ''' Same parse-or-create pattern as setBelmemexAgentExpirationDate, working on the login_method
    ''' table of the db info row's data_value; the change stays in memory until editdbInfo is
    ''' called.
    ''' </summary>
    Private Sub setAuthenticationMode(ByRef incoming_db_info_dataset As DataSet, ByVal authentication_mode As Integer)
        Dim data_value_ds As DataSet = New DataSet()
        Dim need_to_create_method As Boolean = False

        Try
            data_value_ds.ReadXml(New IO.StringReader(incoming_db_info_dataset.Tables(0).Rows(0).Item("data_value")))
            If (Not (data_value_ds.Tables.Contains("login_method"))) Then
                need_to_create_method = True
            End If
        Catch ex As Exception
            data_value_ds = New DataSet("data_info")
            need_to_create_method = True
        End Try

        If (need_to_create_method = True) Then
            Dim authentication_info As DataTable = New DataTable("login_method")
            authentication_info.Columns.Add("authentication_mode")
            data_value_ds.Tables.Add(authentication_info)
            data_value_ds.AcceptChanges()

        End If

        If (data_value_ds.Tables("login_method").Rows.Count > 0) Then
            data_value_ds.Tables("login_method").Rows(0).Item("authentication_mode") = authentication_mode
        Else
            Dim newRow As DataRow = data_value_ds.Tables("login_method").NewRow
            newRow.Item("authentication_mode") = authentication_mode
            data_value_ds.Tables("login_method").Rows.Add(newRow)
        End If
        data_value_ds.AcceptChanges()
        incoming_db_info_dataset.Tables(0).Rows(0).Item("data_value") = data_value_ds.GetXml()
    End Sub
    ''' <summary>
    ''' Returns the stored mode from the login_method table; a missing or malformed XML, missing
    ''' table, empty table or non-numeric value is swallowed and gives 0.
    ''' </summary>
    Private Function getAuthenticationMode() As Integer
        Dim authentication_mode As Integer = 0
        Try
            Dim data_value_ds As DataSet = New DataSet()
            data_value_ds.ReadXml(New IO.StringReader(Me._dbInfoDS.Tables(0).Rows(0).Item("data_value")))
            If (data_value_ds.Tables.Contains("login_method")) Then
                If (data_value_ds.Tables("login_method").Rows.Count > 0) Then
                    authentication_mode = data_value_ds.Tables("login_method").Rows(0).Item("authentication_mode")
                End If
            End If
        Catch ex As Exception
        End Try

        Return authentication_mode

    End Function
    ''' <summary>
    ''' Requires at least one agent of type "0"; confirms when leaving mode 2; runs a per-mode check
    ''' on those agents, which may abort through closeOut; then writes the mode and mobile status
    ''' into _dbInfoDS, saves it and queues controller restarts only on success.
    ''' </summary>
    Private Sub applyAuthModeBtn_Click(sender As Object, e As EventArgs) Handles applyAuthModeBtn.Click
        Try
            ' The fetched list is reused by every mode check below, and the messages treat its
            ' rows as the global administrators.
            Dim cachedAgentDS As DataSet = Me._PDO.getBelmeMexAgentListByAgentType("0", True)
            Dim return_message As String
            If (cachedAgentDS.Tables(0).Rows.Count = 0) Then
                MessageBox.Show(MultiLang.TranslateFormat("There are no valid Global Administrators.{0}Please create a Global Administrator Account before proceeding.", Environment.NewLine), MultiLang.Translate("Missing Account"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Jumps to the label at the very end, leaving the Try without saving anything.
                GoTo closeOut
            End If

            'Validate that the AuthType was changed
            If (Me._currentAuthType <> Me.srverAuthenticationModeCB.SelectedIndex) Then
                'Validate that the AuthType was not OAUTH prior
                If (Me._currentAuthType = 2) Then
                    ' Asked only when the stored mode was 2 and the selection differs; any answer
                    ' other than Yes aborts.
                    If (MessageBox.Show(MultiLang.TranslateFormat("You are changing the Authentication Type From OAuth.{0}All Oauth information will be removed.{0}Are you sure you want to continue?", Environment.NewLine), MultiLang.Translate("Remove OAuth Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                    Else
                        GoTo closeOut
                    End If
                End If
            End If
            'Validate that the Selected Authtype is valid and usable
            Select Case Me.srverAuthenticationModeCB.SelectedIndex
                ' OAuth settings are removed from _dbInfoDS in memory before any prompt; the
                ' change reaches the database only through editdbInfo below.
                Case 0
                    'Validating that there is at least one Global Admin that has an official MCEGold Account
                    Me.removeOAuthSettings(Me._dbInfoDS)
                    ' Rows with agent_creation_orig 0 or 2 pass directly; only when none exist
                    ' does it look for any row with a non-null password, and only when that also
                    ' fails does it ask for confirmation.
                    Dim rows As DataRow() = cachedAgentDS.Tables(0).Select("agent_creation_orig =0 or agent_creation_orig =2")
                    If (rows.Length = 0) Then
                        Dim hasAtLeastOneValidAdmin As Boolean = False
                        For Each agent_DR As DataRow In cachedAgentDS.Tables(0).Rows
                            If (Not (agent_DR.Item("password") Is DBNull.Value)) Then
                                hasAtLeastOneValidAdmin = True
                                Exit For
                            End If
                        Next
                        If (Not (hasAtLeastOneValidAdmin)) Then
                            If (MessageBox.Show(MultiLang.TranslateFormat("The Global Administrator(s) has no official MCEGold Account linked.{0}Are you sure you want to continue?", Environment.NewLine), MultiLang.Translate("Non-linked Global Admin"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                            Else
                                GoTo closeOut
                            End If
                        End If
                    End If
                Case 1
                    Me.removeOAuthSettings(Me._dbInfoDS)
                    ' Rows with agent_creation_orig above 0 pass directly; otherwise each logon is
                    ' checked with activeDirectory.doesUserExist until one exists, and an
                    ' exception ends the search as not found, leading to the confirmation.
                    Dim rows As DataRow() = cachedAgentDS.Tables(0).Select("agent_creation_orig > 0")
                    If (rows.Length = 0) Then
                        Dim isValidADUser As Boolean = False
                        For Each agent_DR As DataRow In cachedAgentDS.Tables(0).Rows
                            Try
                                isValidADUser = activeDirectory.doesUserExist(agent_DR.Item("logon"))
                                If (isValidADUser) Then
                                    Exit For
                                End If
                            Catch ex As Exception
                                isValidADUser = False
                                Exit For
                            End Try
                        Next
                        If (Not (isValidADUser)) Then
                            If (MessageBox.Show(MultiLang.TranslateFormat("The Global Administrator(s) has no official Active Directory Account linked.{0}Are you sure you want to continue?", Environment.NewLine), MultiLang.Translate("Non-linked Global Admin"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                            Else
                                GoTo closeOut
                            End If
                        End If
                    End If
                ' Needs at least one row with a non-null, non-empty email, then asks
                ' Yes/No/Cancel; only Yes opens oAuthSettingsForm modally on _dbInfoDS, and a
                ' False VALID_CHANGES, No or Cancel aborts.
                Case 2
                    'Validating that there is at least one Global Admin that has a valid Email
                    Dim rows As DataRow() = cachedAgentDS.Tables(0).Select("email is not null and email <> ''")
                    If (rows.Length = 0) Then
                        MessageBox.Show(MultiLang.TranslateFormat("The Global Administrator(s) has no valid E-Mail.{0}Please ensure that at least one has a valid E-Mail", Environment.NewLine), MultiLang.Translate("Missing E-Mail"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        GoTo closeOut
                    Else
                        If (MessageBox.Show(MultiLang.TranslateFormat("You will have to configure the OAuth settings.{0}Please ensure that you have Internet Access to validate your settings.{0}Would you like to continue?", Environment.NewLine), MultiLang.Translate("Configure OAuth"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information) = DialogResult.Yes) Then
                            Dim oauthform As oAuthSettingsForm = New oAuthSettingsForm
                            oauthform.formInitialize(Me._dbInfoDS)
                            oauthform.ShowDialog()
                            If (Not (oauthform.VALID_CHANGES)) Then
                                MessageBox.Show(MultiLang.Translate("OAuth settings were not completed and could not be saved."), MultiLang.Translate("Invalid Settings"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                GoTo closeOut
                            End If
                        Else
                            GoTo closeOut
                        End If
                    End If
            End Select

            ' Both values go into the same in-memory DataSet and are saved together; when the
            ' mobile combo has no items its SelectedIndex is -1 and that is what gets stored.
            setAuthenticationMode(Me._dbInfoDS, Me.srverAuthenticationModeCB.SelectedIndex)
            setMobileServicesStatus(Me._dbInfoDS, Me.mobileServicesCB.SelectedIndex)
            return_message = MultiLang.Translate("Authentication Mode updated successfully")
            If (Me._PDO.editdbInfo(Me._dbInfoDS) = False) Then
                return_message = MultiLang.Translate("Authentication Mode failed to update")
            Else
                'Add Task to restart all connected Endpoints syncTasks
                Me.createEACRestartTask()
            End If
            MessageBox.Show(return_message, MultiLang.Translate("Update Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("An error occurred while trying to update the Authentication Mode - {0}{1}", Environment.NewLine, ex.Message), MultiLang.Translate("Update Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
' Every abort path lands here, after the Try block and its messages.
closeOut:
    End Sub
    ''' <summary>
    ''' Drops the oauth_settings table from the first row's data_value XML if present; the XML is
    ''' rewritten only when the table existed, and any error leaves the DataSet untouched.
    ''' </summary>
    Private Sub removeOAuthSettings(ByRef db_info As DataSet)
        Try
            Dim data_value_ds As DataSet = New DataSet()
            data_value_ds.ReadXml(New IO.StringReader(db_info.Tables(0).Rows(0).Item("data_value")))
            If (data_value_ds.Tables.Contains("oauth_settings")) Then
                data_value_ds.Tables.Remove("oauth_settings")
                data_value_ds.AcceptChanges()
                db_info.Tables(0).Rows(0).Item("data_value") = data_value_ds.GetXml()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' For each controller row: builds a "processStartupSequence" body carrying its UUID, queues it
    ''' as a task with action type "15", then sends a bus sync message to it. createEacTask and
    ''' sendBusSyncTaskMessage catch their own errors, so only a failure to load or read the list
    ''' reaches this Catch.
    ''' </summary>
    Private Sub createEACRestartTask()
        Try
            Dim cached_eacDS As DataSet = Me._PDO.getEACList
            For Each eac_DR As DataRow In cached_eacDS.Tables(0).Rows
                ' DoEvents keeps the dialog painting while many controllers are processed.
                Application.DoEvents()
                Dim uuid As String = eac_DR.Item("UUID").ToString
                ' The second argument is a JSON member fragment of the form "eac_uuid": "<uuid>",
                ' built by string concatenation.
                Dim body As bodInterface = New bodInterface("processStartupSequence", """eac_uuid"": """ & uuid & """")
                Me.createEacTask(uuid, body.getJsonString, "15")
                Me.sendBusSyncTaskMessage(uuid)
                Application.DoEvents()
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "Restart Task ERROR")
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to restart connected BelmeMexEye Controllers - ") & ex.Message, MultiLang.Translate("Restart Controller Error"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the task queue DataSet only to get its table layout, empties it, adds one row
    ''' describing the task and hands it to createEACTaskQueue. The request and last-updated times
    ''' are the same UTC value formatted by General.convertTestDateTimeStandardFormat.
    ''' </summary>
    Private Sub createEacTask(ByVal eac_uuid As String, ByVal data_value_json_format As String, Optional ByVal eam_action_type As String = "")
        Try
            Dim task_ds As DataSet = New DataSet
            Dim task_log_ds As DataSet = New DataSet
            Dim gmt_current_time As DateTime = Now().ToUniversalTime

            Dim gmt_request_time = General.convertTestDateTimeStandardFormat(gmt_current_time)


            Dim _task As DataRow
            task_ds = Me._PDO.getEACTaskQueue(, , , , , , , , , True, )
            ' Rows.Clear removes the fetched rows outright, so after AcceptChanges the single new
            ' row is the only one in the table.
            task_ds.Tables(0).Rows.Clear()
            task_ds.AcceptChanges()

            _task = task_ds.Tables(0).NewRow
            _task.Item("eac_uuid") = eac_uuid
            _task.Item("gmt_request_time") = gmt_request_time
            _task.Item("org_agent_site") = ui.activeselection.agent.agent_org_site
            _task.Item("agent_uuid") = ui.activeselection.agent.agent_uuid
            _task.Item("priority") = "10" 'medium
            _task.Item("completed") = "0" 'no
            _task.Item("gmt_last_updated") = gmt_request_time
            _task.Item("last_upd_db_site") = ""
            _task.Item("last_upd_db_id") = "1"
            _task.Item("rstat_type_code") = "1"
            _task.Item("lc_isPending") = "1"
            _task.Item("data_value") = data_value_json_format
            ' An empty action type leaves the column at its default instead of writing "".
            If (eam_action_type <> "") Then
                _task.Item("eam_action_type") = eam_action_type
            End If
            task_ds.Tables(0).Rows.Add(_task)
            Me._PDO.createEACTaskQueue(task_ds, task_log_ds)

        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("Controller TASK CREATION ERROR - {0}", ex.Message), MultiLang.Translate("Task Status"))
        End Try
    End Sub

    ''' <summary>
    ''' Signature matches receiveBusMessage so the call can be re-posted to the UI thread.
    ''' </summary>
    Public Delegate Sub receiveBusMessageDelegate(ByVal bus_message As String, ByRef response_message As String)
    ''' <summary>
    ''' Calls from other threads are re-posted through Invoke with the same arguments; on the UI
    ''' thread the message is parsed into a bodInterface and its sender ID and eam_action_type are
    ''' read. Any exception is swallowed.
    ''' </summary>
    Public Sub receiveBusMessage(ByVal bus_message As String, ByRef response_message As String)
        Try
            If (Me.InvokeRequired = True) Then
                Dim handler As receiveBusMessageDelegate = AddressOf Me.receiveBusMessage
                Dim args() As Object = New Object() {bus_message, response_message}
                Me.Invoke(handler, args)
            Else
                Dim bod_interface As bodInterface = New bodInterface(bus_message)
                Dim senderID As String = bod_interface.getSenderID
                Dim action_type As String = bod_interface.getPropertyValue("eam_action_type", False)

            End If
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Sends a "syncTasks" message from the active agent addressed to the controller UUID; nothing
    ''' is sent without a bus, and send errors are swallowed.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage(ByVal eac_uuid As String)
        Try
            If Me._refs.AzureBus IsNot Nothing Then

                Dim bod_interface As bodInterface = New bodInterface("syncTasks", "9.0", "1.0", ui.activeSelection.Agent.agent_uuid, "", eac_uuid, "", "", "", """message"" : ""sync status""")
                Me._refs.AzureBus.SendMessage(bod_interface.getJsonString)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Relies on Initialize having set _refs; it removes the form from the bus list by
    ''' BUS_GUID_UUID.
    ''' </summary>
    Private Sub form_Closing(sender As Object, e As EventArgs) Handles Me.FormClosing
        If (Me._refs.AzureBus IsNot Nothing) Then
            Me._refs.AzureBus.RemoveObjectFromParentList(Me.BUS_GUID_UUID)
        End If
    End Sub
#End Region

#Region "Server Information Handling"
    ''' <summary>
    ''' Keeps the apply button disabled, wires key filtering and auto-advance on the six key segment
    ''' boxes, then fills the license labels from the data_value XML. Any failure while reading
    ''' stops filling silently, leaving the remaining fields as they were.
    ''' </summary>
    Private Sub initializeServerInfoTab()
        Dim data_value_ds As DataSet = New DataSet
        applyServerInfoBtn.Enabled = False

        AddHandler Me.closeServerInfoBtn.Click, AddressOf closeBtn_Click

        AddHandler Me.textSeg1.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg2.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg3.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg4.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg5.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg6.KeyPress, AddressOf SegKeyPress


        AddHandler Me.textSeg1.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg2.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg3.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg4.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg5.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg6.KeyUp, AddressOf SegKeyUp


        Try
            ' getDSDataValue returns "" for any missing table, column or row, so absent license
            ' parts show as blank.
            data_value_ds.ReadXml(New IO.StringReader(Me._dbInfoDS.Tables(0).Rows(0).Item("data_value")))
            Me.enterpriseNameTB.Text = getDSDataValue(data_value_ds, "enterprise", "name")
            Me.noOfSeatsTB.Text = getDSDataValue(data_value_ds, "seats", "licensed")
            Me.noOfSitesTB.Text = getDSDataValue(data_value_ds, "sites", "licensed")
            Me.licenseTypeTB.Text = getDSDataValue(data_value_ds, "server_type", "name")

            'Date Handling for On Premise Servers
            Dim start_date_as_string As String = getDSDataValue(data_value_ds, "on_prem_subscription_date_range", "start_date")
            Dim end_date_as_string As String = getDSDataValue(data_value_ds, "on_prem_subscription_date_range", "end_date")

            ' Either date being present is enough; with a start but an empty end, the start is
            ' shown and parsing the end throws into the Catch, leaving the end blank.
            If (start_date_as_string <> "" Or end_date_as_string <> "") Then
                Me.onPremdatesGB.Text = MultiLang.TranslateFormat("On Prem Subscription [{0} - {1}]", ui.TimeZone.tzName, ui.datetimeformat.datepattern(belmemexDateTimeFormat.dateTimeType.PARSE_TYPE_2))
                ' Stored dates use the invariant day/month/year pattern; they are converted into
                ' the UI time zone and shown in the UI's PARSE_TYPE_2 date pattern.
                Dim incoming_start_date As DateTime = DateTime.ParseExact(start_date_as_string, Me._dateTimeFormat, Globalization.DateTimeFormatInfo.InvariantInfo)
                Dim local_start_date_time As DateTime = BelmemexTimeZoneInformation.convertDateTime(ui.TimeZone.UseLocal, ui.TimeZone.tzName, incoming_start_date)
                Me.onPremStartDayTB.Text = local_start_date_time.ToString(ui.datetimeformat.datepattern(belmemexDateTimeFormat.dateTimeType.PARSE_TYPE_2), System.Globalization.CultureInfo.InvariantCulture)
                incoming_start_date = DateTime.ParseExact(end_date_as_string, Me._dateTimeFormat, Globalization.DateTimeFormatInfo.InvariantInfo)
                local_start_date_time = BelmemexTimeZoneInformation.convertDateTime(ui.TimeZone.UseLocal, ui.TimeZone.tzName, incoming_start_date)
                Me.onPremEndDayTB.Text = local_start_date_time.ToString(ui.datetimeformat.datepattern(belmemexDateTimeFormat.dateTimeType.PARSE_TYPE_2), System.Globalization.CultureInfo.InvariantCulture)
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Reads row 0 of the named table and column as text; a missing table or column, an empty table
    ''' (the thrown error is caught) or a DBNull value all give "".
    ''' </summary>
    Private Function getDSDataValue(ByVal incoming_dataset As DataSet, ByVal table_name As String, ByVal column_name As String) As String
        Dim return_value As String = ""
        Try
            If (incoming_dataset.Tables.Contains(table_name)) Then
                If (incoming_dataset.Tables(table_name).Columns.Contains(column_name)) Then
                    return_value = incoming_dataset.Tables(table_name).Rows(0).Item(column_name).ToString
                End If
            End If
        Catch ex As Exception
            return_value = ""
        End Try
        Return return_value
    End Function
    ''' <summary>
    ''' Walks up from the startup folder, never testing the folder itself, until a parent contains a
    ''' "Utility" folder, prefers its "bin" subfolder when present, and appends Req\UserRight.def.
    ''' With startup A\B\App and A\B\Utility present, the result is A\B\Utility\Req\UserRight.def,
    ''' or A\B\Utility\bin\Req\UserRight.def when bin exists. With no match, walking past the root
    ''' throws and the last folder reached is returned, which the caller's File.Exists rejects.
    ''' </summary>
    Private Function getUtilityUserRigthsPath() As String
        Dim def_file_path As String = Application.StartupPath.ToString

        Try
            Do
                def_file_path = IO.Directory.GetParent(def_file_path).ToString
            Loop While Not (IO.Directory.Exists(IO.Path.Combine(def_file_path, "Utility")))
            def_file_path = IO.Path.Combine(def_file_path, "Utility")
            If (IO.Directory.Exists(IO.Path.Combine(def_file_path, "bin"))) Then
                def_file_path = IO.Path.Combine(def_file_path, "bin")
            End If
            def_file_path = IO.Path.Combine(def_file_path, "Req", "UserRight.def")
        Catch ex As Exception
        End Try

        Return def_file_path

    End Function
    ''' <summary>
    ''' Decodes the key, rejects a different enterprise ID, loads the definition file, updates the
    ''' displayed license fields, fills the license tables and saves. The stored data_value is
    ''' replaced by XML built from the definition file plus these tables; tables present only in the
    ''' previously stored XML are not carried over.
    ''' </summary>
    Private Sub submitServerInfoBtn_Click(sender As Object, e As EventArgs) Handles submitServerInfoBtn.Click
        Dim ent_id As String = ""
        Dim z8_number As String = ""
        Dim no_of_sites As String = ""
        Dim no_of_seats As String = ""
        Dim license_type_id As String = ""
        Dim return_contains_on_prem_subscription As Boolean = False
        Dim on_prem_start_day As String = ""
        Dim on_prem_end_day As String = ""

        ' The decoded values come back through the ByRef arguments; False means the key and
        ' company name did not decode.
        If (Me.decodeServerKey(ent_id, z8_number, no_of_sites, no_of_seats, license_type_id,
                               return_contains_on_prem_subscription, on_prem_start_day, on_prem_end_day)) Then
            'Check to see if the key's ent_id matches the current one.
            If Not ui.activeSelection.enterpriseID = ent_id Then
                ' The enterprise ID in the key must equal the active selection's ID, otherwise
                ' nothing is changed.
                MessageBox.Show(MultiLang.TranslateFormat("The Server License belongs to a different Enterprise than the one installed.{0}The key was not updated. Please check the Key and try again.{0}If this issue persists please contact BelmeMex Tech Support", Environment.NewLine), MultiLang.Translate("Mismatch Enterprise"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Debug.WriteLine("Mismatch Enterprise ID - Server Ky entID = " & ent_id)
                Exit Sub
            End If
            Dim datSet As DataSet = New DataSet
            Dim responseDataset As DataSet
            Dim license_type_name As String = ""

            ' An ID other than 0, 1 or 2 leaves the license name empty.
            Select Case license_type_id
                Case 0
                    license_type_name = "Basic"
                Case 1
                    license_type_name = "Professional"
                Case 2
                    license_type_name = "Enterprise"

            End Select

            Dim path_to_utility_based_user_right_def As String = getUtilityUserRigthsPath()

            ' Without the definition file nothing is saved and the fields keep their old values.
            If Not (IO.File.Exists(path_to_utility_based_user_right_def)) Then
                MessageBox.Show(MultiLang.TranslateFormat("The Server License was not updated.{0}Could not locate Definition File.", Environment.NewLine), MultiLang.Translate("Status"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                GoTo closeOut
            End If




            Dim debug_message = "user rights path - " & path_to_utility_based_user_right_def & Environment.NewLine
            ' The file is read into a DataSet whose tables are filled or created below.
            datSet = General.getEncodedXMLFileWithUnknownEncoding(path_to_utility_based_user_right_def)
            ' The displayed fields change here, before the tables are built and saved, so they
            ' show the new values even when a later step fails.
            Me.enterpriseNameTB.Text = Me.serverInfoCoNameTB.Text
            Me.noOfSeatsTB.Text = no_of_seats
            Me.noOfSitesTB.Text = no_of_sites
            Me.licenseTypeTB.Text = license_type_name
            If (return_contains_on_prem_subscription) Then
                Me.onPremdatesGB.Text = MultiLang.TranslateFormat("On Prem Subscription [{0} - {1}]", ui.TimeZone.tzName, ui.datetimeformat.datepattern(belmemexDateTimeFormat.dateTimeType.PARSE_TYPE_2))
            End If

            'Update the data values of the ds
            'Enterprise Object
            Dim temp_DateString As String
            ' The converted dates are only for display; the tables below store the key's
            ' day/month/year strings unchanged.
            Dim temp_Date As DateTime
            temp_DateString = ""
            If (return_contains_on_prem_subscription) Then
                If (on_prem_start_day <> "") Then
                    temp_Date = DateTime.ParseExact(on_prem_start_day, Me._dateTimeFormat, Globalization.DateTimeFormatInfo.InvariantInfo)
                    temp_DateString = BelmemexTimeZoneInformation.convertDateTime(ui.TimeZone.UseLocal, ui.TimeZone.tzName, temp_Date).ToString(ui.datetimeformat.datepattern(belmemexDateTimeFormat.dateTimeType.PARSE_TYPE_2), System.Globalization.CultureInfo.InvariantCulture)

                End If
            End If
            Me.onPremStartDayTB.Text = temp_DateString
            temp_DateString = ""
            If (return_contains_on_prem_subscription) Then
                If (on_prem_end_day <> "") Then
                    temp_Date = DateTime.ParseExact(on_prem_end_day, Me._dateTimeFormat, Globalization.DateTimeFormatInfo.InvariantInfo)
                    temp_DateString = BelmemexTimeZoneInformation.convertDateTime(ui.TimeZone.UseLocal, ui.TimeZone.tzName, temp_Date).ToString(ui.datetimeformat.datepattern(belmemexDateTimeFormat.dateTimeType.PARSE_TYPE_2), System.Globalization.CultureInfo.InvariantCulture)


                End If
            End If
            Me.onPremEndDayTB.Text = temp_DateString

            ' Each block creates its table with one empty row when missing and then sets row 0; a
            ' table that exists in the file but has no rows makes Rows(0) throw into the Catch,
            ' which reports failure and saves nothing.
            Try
                If Not (datSet.Tables.Contains("enterprise")) Then
                    Dim newTable As DataTable = New DataTable("enterprise")
                    newTable.Columns.Add("id")
                    newTable.Columns.Add("name")
                    Dim newRow As DataRow = newTable.NewRow
                    newTable.Rows.Add(newRow)
                    datSet.Tables.Add(newTable)
                End If
                datSet.Tables("enterprise").Rows(0).Item("id") = ent_id
                datSet.Tables("enterprise").Rows(0).Item("name") = Me.serverInfoCoNameTB.Text

                debug_message = debug_message & "seats" & Environment.NewLine
                'Seats Object
                If Not (datSet.Tables.Contains("seats")) Then
                    Dim newTable As DataTable = New DataTable("seats")
                    newTable.Columns.Add("licensed")
                    Dim newRow As DataRow = newTable.NewRow
                    newTable.Rows.Add(newRow)
                    datSet.Tables.Add(newTable)
                End If
                datSet.Tables("seats").Rows(0).Item("licensed") = no_of_seats

                'Site Object
                debug_message = debug_message & "sites" & Environment.NewLine
                If Not (datSet.Tables.Contains("sites")) Then
                    Dim newTable As DataTable = New DataTable("sites")
                    newTable.Columns.Add("licensed")
                    Dim newRow As DataRow = newTable.NewRow
                    newTable.Rows.Add(newRow)
                    datSet.Tables.Add(newTable)
                End If
                datSet.Tables("sites").Rows(0).Item("licensed") = no_of_sites

                'Server Type Object
                debug_message = debug_message & "server_type" & Environment.NewLine
                If Not (datSet.Tables.Contains("server_type")) Then
                    Dim newTable As DataTable = New DataTable("server_type")
                    newTable.Columns.Add("id")
                    newTable.Columns.Add("name")
                    Dim newRow As DataRow = newTable.NewRow
                    newTable.Rows.Add(newRow)
                    datSet.Tables.Add(newTable)
                End If
                datSet.Tables("server_type").Rows(0).Item("id") = license_type_id
                datSet.Tables("server_type").Rows(0).Item("name") = license_type_name

                'Database Type
                debug_message = debug_message & "database_type" & Environment.NewLine
                ' database_type and integration_info are only created when missing; their existing
                ' values are left as the file has them.
                If Not (datSet.Tables.Contains("database_type")) Then
                    Dim newTable As DataTable = New DataTable("database_type")
                    newTable.Columns.Add("id")
                    newTable.Columns.Add("name")
                    Dim newRow As DataRow = newTable.NewRow
                    newTable.Rows.Add(newRow)
                    datSet.Tables.Add(newTable)
                End If


                debug_message = debug_message & "integration_info" & Environment.NewLine
                If Not (datSet.Tables.Contains("integration_info")) Then
                    Dim newTable As DataTable = New DataTable("integration_info")
                    newTable.Columns.Add("alotted_accounts")
                    Dim newRow As DataRow = newTable.NewRow
                    newRow.Item("alotted_accounts") = "0"
                    newTable.Rows.Add(newRow)
                    datSet.Tables.Add(newTable)
                End If


                'Set the current login method
                debug_message = debug_message & "login_method" & Environment.NewLine
                If Not (datSet.Tables.Contains("login_method")) Then
                    Dim newTable As DataTable = New DataTable("login_method")
                    newTable.Columns.Add("authentication_mode")
                    Dim newRow As DataRow = newTable.NewRow
                    newTable.Rows.Add(newRow)
                    datSet.Tables.Add(newTable)
                End If
                ' Uses the combo's current selection, which may differ from the mode saved through
                ' the authentication apply button.
                datSet.Tables("login_method").Rows(0).Item("authentication_mode") = Me.srverAuthenticationModeCB.SelectedIndex

                'Set the mobile services option
                debug_message = debug_message & "mobile_services" & Environment.NewLine
                If Not (datSet.Tables.Contains("mobile_services")) Then
                    Dim newTable As DataTable = New DataTable("mobile_services")
                    newTable.Columns.Add("enabled")
                    Dim newRow As DataRow = newTable.NewRow
                    newTable.Rows.Add(newRow)
                    datSet.Tables.Add(newTable)
                End If
                ' Stores the mobile combo index, -1 when the combo has no items.
                datSet.Tables("mobile_services").Rows(0).Item("enabled") = Me.mobileServicesCB.SelectedIndex

                debug_message = debug_message & "doesKeyHavePremSubscription" & Environment.NewLine
                ' Without a subscription in the key, any date range already in the file is left as
                ' it is.
                If (return_contains_on_prem_subscription) Then
                    If Not (datSet.Tables.Contains("on_prem_subscription_date_range")) Then
                        Dim newTable As DataTable = New DataTable("on_prem_subscription_date_range")
                        newTable.Columns.Add("start_date")
                        newTable.Columns.Add("end_date")
                        Dim newRow As DataRow = newTable.NewRow
                        newTable.Rows.Add(newRow)
                        datSet.Tables.Add(newTable)
                    End If
                    datSet.Tables("on_prem_subscription_date_range").Rows(0).Item("start_date") = on_prem_start_day
                    datSet.Tables("on_prem_subscription_date_range").Rows(0).Item("end_date") = on_prem_end_day
                End If

            Catch ex As Exception
                MessageBox.Show(MultiLang.TranslateFormat("The Server License was not updated.{0}New Server Settings could not be set.", Environment.NewLine), MultiLang.Translate("Status"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try
            Try
                ' A fresh db info copy, so only data_value and possibly acm_data_value are changed
                ' by this save.
                responseDataset = Me._PDO.getdbInfo()
                If (responseDataset.Tables.Contains("acm_data_value")) Then
                    'check for token
                    If (responseDataset.Tables(0).Rows(0).Item("acm_data_value").ToString.Trim() = "") Then
                        ' Default rules are serialized and, only when General.WriteEncodedXMLFile
                        ' reports success, its bytes are stored as acm_data_value.
                        Dim pass_req As passwordRequirements = New passwordRequirements
                        Dim encrypted_bytes As Byte() = Nothing
                        Dim szxml As String = ""
                        szxml = pass_req.generateDataset.GetXml
                        If General.WriteEncodedXMLFile(szxml, encrypted_bytes) = True Then
                            responseDataset.Tables(0).Rows(0).Item("acm_data_value") = encrypted_bytes
                        End If


                    End If
                End If
                ' The whole data_value column is replaced with the XML of the rebuilt DataSet.
                responseDataset.Tables(0).Rows(0).Item("data_value") = datSet.GetXml

                ' Only a True return is reported; a False return shows no message.
                If Me._PDO.editdbInfo(responseDataset) = True Then
                    MessageBox.Show(MultiLang.Translate("Server License Updated"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Server License could not be updated"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

' Sits inside the successful-decode branch, so the missing-file jump skips the save without
' reaching the Else message.
closeOut:
        Else
            ' Shown only when decodeServerKey returned False.
            MessageBox.Show(MultiLang.Translate("Please check your License information and click the 'Submit' button again."), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Joins the six segment boxes with "-" and decodes the result together with the company name;
    ''' any decode error returns False and leaves the outputs as they were. All outputs are optional
    ''' ByRef, so it can also be used only to test whether a key is valid.
    ''' </summary>
    Public Function decodeServerKey(Optional ByRef ent_id As String = "",
                                    Optional ByRef z8_number As String = "",
                                    Optional ByRef no_of_sites As String = "",
                                    Optional ByRef no_of_seats As String = "",
                                    Optional ByRef license_type_id As String = "",
                                    Optional ByRef return_contains_on_prem_subscription As Boolean = False,
                                    Optional ByRef on_prem_start_day As String = "",
                                    Optional ByRef on_prem_end_day As String = "") As Boolean

        Dim return_bool As Boolean = False

        Dim evented_CompanyName As String
        Dim server_key As String
        evented_CompanyName = Me.serverInfoCoNameTB.Text
        server_key = Me.textSeg1.Text & "-" & Me.textSeg2.Text & "-" & Me.textSeg3.Text & "-" & Me.textSeg4.Text & "-" & Me.textSeg5.Text & "-" & Me.textSeg6.Text

        Try
            Dim key_info As KeyCommon.ServerKeyInfo = KeyDecoding.ServerKeyDecoder.DecodeKey(server_key, evented_CompanyName)


            ent_id = key_info.EnterpriseId
            no_of_seats = key_info.NumberOfSeats
            no_of_sites = key_info.NumberOfSites
            license_type_id = key_info.ServerLicenseType


            ' This value marks "no subscription"; Compare is exact, so a start date on that day
            ' with any nonzero time counts as a subscription.
            Dim default_empty_date As New DateTime(1970, 1, 1)

            If (DateTime.Compare(default_empty_date, key_info.ActivationStartDate) = 0) Then
                return_contains_on_prem_subscription = False
                on_prem_start_day = ""
                on_prem_end_day = ""
            Else
                return_contains_on_prem_subscription = True
                'I dont think I need to do the interim step, but I want time in the day
                on_prem_start_day = key_info.ActivationStartDate.ToString(Me._dateTimeFormat, System.Globalization.CultureInfo.InvariantCulture)
                on_prem_end_day = key_info.ActivationEndDate.ToString(Me._dateTimeFormat, System.Globalization.CultureInfo.InvariantCulture)
            End If

            return_bool = True
        Catch ex As Exception
            return_bool = False

        End Try

        Return return_bool
    End Function
    ''' <summary>
    ''' The key character is upper-cased before the ASCII check, so digits, letters and backspace
    ''' (8) pass and letters appear in upper case; ASCII encoding turns any non-ASCII character into
    ''' '?' (63), which is blocked.
    ''' </summary>
    Private Sub SegKeyPress(sender As Object, e As KeyPressEventArgs)
        Dim integerEncoding As Byte() = System.Text.Encoding.ASCII.GetBytes(UCase(e.KeyChar))

        If (integerEncoding(0) >= 48 And integerEncoding(0) <= 57) Or (integerEncoding(0) >= 65 And integerEncoding(0) <= 90) Or (integerEncoding(0) = 8) Then
            ' only letters, numbers and backspace allowed
            e.KeyChar = UCase(e.KeyChar)
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Once a box holds at least 5 characters and its Tag is 0, focus moves to the next segment by
    ''' TabIndex 61–65, and Tag is set to 1 so it only jumps once; a box with another TabIndex, such
    ''' as the last segment, gets Tag 1 but keeps focus.
    ''' </summary>
    Private Sub SegKeyUp(sender As Object, e As KeyEventArgs)
        If (sender.textlength >= 5 And sender.tag = 0) Then
            Select Case CByte(sender.tabindex)
                Case 61
                    textSeg2.Focus()
                Case 62
                    textSeg3.Focus()
                Case 63
                    textSeg4.Focus()
                Case 64
                    textSeg5.Focus()
                Case 65
                    textSeg6.Focus()
            End Select
            sender.tag = 1
        End If

    End Sub
#End Region

#Region "Mobile Services Handling"
    ''' <summary>
    ''' Same parse-or-create pattern as setAuthenticationMode, working on the mobile_services
    ''' table's enabled column.
    ''' </summary>
    Private Sub setMobileServicesStatus(ByRef incoming_db_info_dataset As DataSet, ByVal mobile_services_status As Integer)
        Dim data_value_ds As DataSet = New DataSet()
        Dim need_to_create_method As Boolean = False

        Try
            data_value_ds.ReadXml(New IO.StringReader(incoming_db_info_dataset.Tables(0).Rows(0).Item("data_value")))
            If (Not (data_value_ds.Tables.Contains("mobile_services"))) Then
                need_to_create_method = True
            End If
        Catch ex As Exception
            data_value_ds = New DataSet("data_info")
            need_to_create_method = True
        End Try

        If (need_to_create_method = True) Then
            Dim authentication_info As DataTable = New DataTable("mobile_services")
            authentication_info.Columns.Add("enabled")
            data_value_ds.Tables.Add(authentication_info)
            data_value_ds.AcceptChanges()

        End If

        If (data_value_ds.Tables("mobile_services").Rows.Count > 0) Then
            data_value_ds.Tables("mobile_services").Rows(0).Item("enabled") = mobile_services_status
        Else
            Dim newRow As DataRow = data_value_ds.Tables("mobile_services").NewRow
            newRow.Item("enabled") = mobile_services_status
            data_value_ds.Tables("mobile_services").Rows.Add(newRow)
        End If
        data_value_ds.AcceptChanges()
        incoming_db_info_dataset.Tables(0).Rows(0).Item("data_value") = data_value_ds.GetXml()

    End Sub
    ''' <summary>
    ''' Returns the stored enabled value; a missing XML, table or row, or a non-numeric value, gives
    ''' 0.
    ''' </summary>
    Private Function getMobileServicesStatus() As Integer
        Dim mobile_services_value As Integer = 0
        Try
            Dim data_value_ds As DataSet = New DataSet()
            data_value_ds.ReadXml(New IO.StringReader(Me._dbInfoDS.Tables(0).Rows(0).Item("data_value")))
            If (data_value_ds.Tables.Contains("mobile_services")) Then
                If (data_value_ds.Tables("mobile_services").Rows.Count > 0) Then
                    mobile_services_value = data_value_ds.Tables("mobile_services").Rows(0).Item("enabled")
                End If
            End If
        Catch ex As Exception
        End Try

        Return mobile_services_value
    End Function
    ''' <summary>
    ''' Index 0 "Disabled" and 1 "Enabled" match the stored enabled value, which is read and written
    ''' as SelectedIndex.
    ''' </summary>
    Private Sub buildMobileServicesCB()
        Me.mobileServicesCB.Items.Clear()
        Me.mobileServicesCB.Items.Add("Disabled")
        Me.mobileServicesCB.Items.Add("Enabled")
    End Sub
    ''' <summary>
    ''' Regenerates the code from whatever the read-only address box currently shows.
    ''' </summary>
    Private Sub generateQRCodeBtn_Click(sender As Object, e As EventArgs) Handles generateQRCodeBtn.Click
        Me.generateQRCode(Me.mobileServicesTB.Text)
    End Sub
    ''' <summary>
    ''' Encodes the address after getProcessLayerStringFromURL rewrites it, not the address itself;
    ''' the old image is disposed only after the new one is in place, so the box never holds a
    ''' disposed image.
    ''' </summary>
    Private Sub generateQRCode(ByVal url_address As String)
        Dim proc_Layer_kvp As String = Me.getProcessLayerStringFromURL(url_address)

        Dim qr As QRCode = New QRCode()
        Dim map As Bitmap = qr.GenerateCodeWithoutLogo(proc_Layer_kvp) ' returns the QR code bitmap

        Me.QRCodePB.SizeMode = PictureBoxSizeMode.StretchImage
        Dim old_image As System.Drawing.Image = Me.QRCodePB.Image
        Me.QRCodePB.Image = map
        If (old_image IsNot Nothing) Then
            old_image.Dispose()
        End If
    End Sub

#End Region

#Region "Server Authentication Mode Combobox"

    Private Sub srverAuthenticationModeCB_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub
#End Region

#Region "Supporting Class"
    ''' <summary>
    ''' Combo item that shows M_NAME through ToString; M_VALUE keeps the mode number converted to a
    ''' string, while the form itself uses the item's index as the mode.
    ''' </summary>
    Private Class serverAuthenticaionCBItem
        Public M_NAME As String
        Public M_VALUE As String
        Public Sub New(ByVal name As String, ByVal value As Int32)
            Me.M_NAME = name
            Me.M_VALUE = value
        End Sub
        Public Overrides Function ToString() As String
            Return M_NAME
        End Function
    End Class

#End Region

End Class
End Namespace
