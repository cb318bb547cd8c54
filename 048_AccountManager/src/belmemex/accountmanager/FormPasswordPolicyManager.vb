' A Windows Forms dialog that loads the stored password policy, shows it for editing, validates
' it, and writes it back along with the server login mode. The caller must pass the data object
' with setPDORef before calling Initialize, because every database read and write goes through
' that late-bound _PDO. Initialize builds a passwordRequirements from the XML in the
' "acm_data_value" column of the db info row, or from defaults, and copies it into the controls.
' applyBtn_Click reverses this: it validates, copies the controls into _passwordReq, serializes
' it, and stamps each eligible agent. The change handlers keep the expiration and alert fields
' consistent.
Imports AccountManager.belmemex.accountmanager
Imports belmemex.util
Namespace belmemex.accountmanager
Public Class FormPasswordPolicyManager
    Inherits clsAccountManagerUtil

    ''' <summary>
    ''' Late-bound data object supplied by setPDORef, so its methods are resolved only at run time;
    ''' it is Nothing until set, and Initialize fails without it.
    ''' </summary>
    Private _PDO As Object
    Private _assemblyLocation As String
    ''' <summary>
    ''' Policy shared by all members: built with defaults in the constructor, replaced in
    ''' Initialize, and filled from the controls and serialized in applyBtn_Click. Validation also
    ''' reads its absolute limits.
    ''' </summary>
    Private _passwordReq As Global.belmemex.util.passwordRequirements

    Private _bIconSet As Boolean = False
    ''' <summary>
    ''' Role code of the first agent row loaded in Initialize, used only to decide whether the apply
    ''' button stays enabled.
    ''' </summary>
    Private _currentRoleID As Integer
    ''' <summary>
    ''' Agent rows loaded in Initialize and kept so applyBtn_Click can stamp their "data_value" XML
    ''' and save the same DataSet back.
    ''' </summary>
    Private _belmemexAgentDS As New DataSet

    ''' <summary>
    ''' Used to show informational hints beside text boxes rather than errors, which is why it gets
    ''' a non-blinking info icon.
    ''' </summary>
    Private WithEvents TxtBoxProvider As New ErrorProvider()


    Public Sub setPDORef(ByRef PDO As Object)
        Me._PDO = PDO
    End Sub
    Public WriteOnly Property setAssemblyLocation() As String
        Set(ByVal value As String)
            Me._assemblyLocation = value
        End Set
    End Property

    Public Sub New()

        ' The flag is an instance field that starts False, so this setup runs once for each new
        ' form, before the designer creates the controls.
        If Not _bIconSet Then
            TxtBoxProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
            TxtBoxProvider.Icon = My.Resources.InfoCircle
            _bIconSet = True
        End If

        ' This call is required by the designer.
        InitializeComponent()

        _passwordReq = New Global.belmemex.util.passwordRequirements()
        ' Initialize has not run yet, so the maximum shown here comes from a default
        ' passwordRequirements.
        TxtBoxProvider.SetError(minLengthTB, MultiLang.TranslateFormat("Maximum password length: {0}", New Object() {_passwordReq.absolute_maximum_length}))

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub Initialize()
        ' Loads the agent list for the active agent. If the table below has no rows, Row(0) throws
        ' and Initialize stops.
        _belmemexAgentDS = _PDO.getBelmeMexAgentList(ui.activeselection.agent.agent_uuid, , True)

        _currentRoleID = _belmemexAgentDS.Tables("q_belmemex_belmemex_agent").Rows(0).Item("ag_role_type_code")
        ' When ASI.hasGlobalAdmin is true and the current role code is not 0, the policy can be
        ' viewed but not applied.
        If ASI.hasGlobalAdmin And _currentRoleID <> 0 Then
            applyBtn.Enabled = False
        End If

        'database information
        Dim db_info_ds As New DataSet
        Dim password_req_db_info_ds As New DataSet
        Dim password_req_info_loaded As Boolean = False

        Me.CenterToParent()

        ' Only keystrokes are filtered, so text that arrives another way still reaches validation,
        ' where Integer.Parse rejects it inside a Try.
        AddHandler minLengthTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler minSpecialCharTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler minUpperTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler minNumbersTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler expirationTB.KeyPress, AddressOf numericTextboxOnly_KeyPress
        AddHandler daysToAlertUserTB.KeyPress, AddressOf numericTextboxOnly_KeyPress

        allowOldPasswordCB.Items.Clear()
        ' Items are added in "No", "Yes" order so that SelectedIndex 0/1 maps to False/True when
        ' loading and applying.
        allowOldPasswordCB.Items.Add("No")
        allowOldPasswordCB.Items.Add("Yes")

        alertUserExpirationCB.Items.Clear()
        alertUserExpirationCB.Items.Add("No")
        alertUserExpirationCB.Items.Add("Yes")

        lastPasswordPreventionCB.Items.Clear()
        ' Items run "0" to "12" so that the index equals the number. A stored count outside 0–12
        ' would throw when assigned to SelectedIndex below.
        lastPasswordPreventionCB.Items.Add("0")
        lastPasswordPreventionCB.Items.Add("1")
        lastPasswordPreventionCB.Items.Add("2")
        lastPasswordPreventionCB.Items.Add("3")
        lastPasswordPreventionCB.Items.Add("4")
        lastPasswordPreventionCB.Items.Add("5")
        lastPasswordPreventionCB.Items.Add("6")
        lastPasswordPreventionCB.Items.Add("7")
        lastPasswordPreventionCB.Items.Add("8")
        lastPasswordPreventionCB.Items.Add("9")
        lastPasswordPreventionCB.Items.Add("10")
        lastPasswordPreventionCB.Items.Add("11")
        lastPasswordPreventionCB.Items.Add("12")

        db_info_ds = _PDO.getdbInfo

        ' Without the "acm_data_value" column nothing can be saved, so apply is disabled and the
        ' defaults below are shown instead.
        If db_info_ds.Tables(0).Columns.Contains("acm_data_value") Then

            With db_info_ds.Tables(0).Rows(0)
                If Not IsDBNull(.Item("acm_data_value")) Then
                    ' Parsing is attempted only for a non-null, non-empty value, so a blank column
                    ' falls through to the default requirements.
                    If .Item("acm_data_value") <> "" Then
                        password_req_db_info_ds.ReadXml(New System.IO.StringReader(.Item("acm_data_value")))
                        password_req_info_loaded = True
                    End If
                End If
            End With
        Else
            applyBtn.Enabled = False
        End If

        If password_req_info_loaded Then
            _passwordReq = New Global.belmemex.util.passwordRequirements(password_req_db_info_ds)
        Else
            _passwordReq = New Global.belmemex.util.passwordRequirements()
        End If

        minLengthTB.Text = _passwordReq.minimum_length
        minLettersTB.Text = _passwordReq.minimum_number_of_letters
        minUpperTB.Text = _passwordReq.minimum_upper_case
        minNumbersTB.Text = _passwordReq.minimum_numbers
        ' Assigning the text fires expirationTB_TextChanged, which may rewrite daysToAlertUserTB.
        ' The stored day count is therefore assigned again further down.
        expirationTB.Text = _passwordReq.expiration_in_days
        specialCharactersCB.Checked = _passwordReq.enable_special_characters
        minSpecialCharTB.Text = _passwordReq.minimum_special_characters
        ' Changing the index fires alertUserExpirationCB_SelectedIndexChanged, which seeds
        ' daysToAlertUserTB with the minimum reminder days or clears it. The next assignment of
        ' daysToAlertUserTB restores the stored value, so this order matters.
        If (_passwordReq.alert_user_before_password_expires) Then
            alertUserExpirationCB.SelectedIndex = 1
        Else
            alertUserExpirationCB.SelectedIndex = 0
        End If
        daysToAlertUserTB.Text = _passwordReq.number_days_alert_user_of_expiration
        ' When this changes the box's state, cbNoExpiration_CheckedChanged runs. Checking blanks
        ' the expiration and alert fields, and unchecking overwrites expirationTB with
        ' absolute_minimum_expiration_days and selects Yes.
        If expirationTB.Text = "" Or expirationTB.Text = "0" Then
            cbNoExpiration.Checked = True
        Else
            cbNoExpiration.Checked = False
        End If
        ' The index doubles as the count, because the items are "0" to "12" in order.
        lastPasswordPreventionCB.SelectedIndex = _passwordReq.number_of_old_passwords_that_cannot_be_used


        ' The login mode lives in a different column of the same db info row ("data_value", not
        ' "acm_data_value").
        setupServerAuthticationRoutine(db_info_ds)
    End Sub

    Private Sub setupServerAuthticationRoutine(ByVal incoming_db_info_dataset As DataSet)
        loadServerAuthenticationComboBox()
        ' The mode number is used directly as the list index. A stored value other than 0 or 1
        ' would throw here, outside any Try.
        Me.srverAuthenticationModeCB.SelectedIndex = getAuthenticationMode(incoming_db_info_dataset)
    End Sub
    Private Sub loadServerAuthenticationComboBox()
        Me.srverAuthenticationModeCB.Items.Clear()
        ' The position in the list, not M_VALUE, is what gets stored, so these two items must stay
        ' in this order.
        Me.srverAuthenticationModeCB.Items.Add(New serverAuthenticaionCBItem("MCEGold", 0))
        Me.srverAuthenticationModeCB.Items.Add(New serverAuthenticaionCBItem("Windows", 1))
    End Sub
    ''' <summary>
    ''' The db info row is changed in place; the caller saves it afterwards with editdbInfo.
    ''' </summary>
    Private Sub setAuthenticationMode(ByRef incoming_db_info_dataset As DataSet, ByVal authentication_mode As Integer)
        Dim data_value_ds As New DataSet
        Dim isNewDS As Boolean = False
        Try
            ' A null value fails the String conversion and a malformed one fails ReadXml. Either
            ' way the Catch starts from an empty "data_info" DataSet, so anything the old XML held
            ' is not carried over.
            data_value_ds.ReadXml(New System.IO.StringReader(incoming_db_info_dataset.Tables(0).Rows(0).Item("data_value")))
            ' XML that parses but has no "login_method" table keeps its other tables, and the
            ' table is added alongside them.
            If data_value_ds.Tables.Contains("login_method") = False Then
                isNewDS = True
            End If
        Catch ex As Exception
            data_value_ds = New DataSet("data_info")
            isNewDS = True
        End Try

        'no login_method has been set up
        '--create from scratch
        If isNewDS Then
            Dim login_DT As New DataTable("login_method")
            ' The column is untyped, so the mode is written as text, e.g. 1 becomes "1".
            login_DT.Columns.Add("authentication_mode")
            data_value_ds.Tables.Add(login_DT)
            data_value_ds.AcceptChanges()
        End If


        'change the value
        If data_value_ds.Tables("login_method").Rows.Count > 0 Then
            data_value_ds.Tables("login_method").Rows(0)("authentication_mode") = authentication_mode
        Else
            'add the row
            Dim inc_row As DataRow = data_value_ds.Tables("login_method").NewRow
            inc_row("authentication_mode") = authentication_mode
            data_value_ds.Tables("login_method").Rows.Add(inc_row)

        End If

        data_value_ds.AcceptChanges()

        'set to the dataset
        incoming_db_info_dataset.Tables(0).Rows(0).Item("data_value") = data_value_ds.GetXml

    End Sub
    ''' <summary>
    ''' Returns 0 whenever the XML is null, unparsable, or has no login_method row, so the first
    ''' combo item is selected.
    ''' </summary>
    Private Function getAuthenticationMode(ByVal incoming_db_info_dataset As DataSet) As Integer
        Dim return_value As Integer = 0
        Try
            Dim data_value_ds As New DataSet
            data_value_ds.ReadXml(New System.IO.StringReader(incoming_db_info_dataset.Tables(0).Rows(0).Item("data_value")))

            'if table exist
            If data_value_ds.Tables.Contains("login_method") = True Then
                If data_value_ds.Tables("login_method").Rows.Count > 0 Then
                    ' The stored text is converted implicitly. Non-numeric text throws into the
                    ' empty Catch and 0 is returned.
                    return_value = data_value_ds.Tables("login_method").Rows(0)("authentication_mode")
                End If
            End If

        Catch ex As Exception

        End Try

        'return 0 if no valid data was found
        Return return_value
    End Function


    Private Sub applyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles applyBtn.Click

        ' areRequirmentsValid appends one line per failed rule to this header through its ByRef
        ' parameter.
        Dim return_message As String = MultiLang.Translate("The password requirements have some configuration issues.") & Environment.NewLine

        'Check pw requirements
        If Not areRequirmentsValid(return_message) Then
            MessageBox.Show(return_message, MultiLang.Translate("Password Requirements"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            Exit Sub
        End If


        Dim db_info_ds As New DataSet
        Dim password_req_info_ds As New DataSet

        Try
            ' The db info row is fetched again, so the new XML is written onto current data rather
            ' than the copy read in Initialize.
            db_info_ds = _PDO.getdbInfo

            _passwordReq.minimum_length = CInt(minLengthTB.Text)
            ' The special-character count is saved even when specialCharactersCB is unchecked,
            ' because that box only toggles whether the field is enabled.
            _passwordReq.minimum_special_characters = CInt(minSpecialCharTB.Text)
            _passwordReq.minimum_upper_case = CInt(minUpperTB.Text)
            _passwordReq.minimum_numbers = CInt(minNumbersTB.Text)
            ' expirationTB is disabled exactly when "no expiration" is checked, and 0 is what
            ' Initialize reads back as no expiration.
            If expirationTB.Enabled Then
                _passwordReq.expiration_in_days = CInt(expirationTB.Text)
            Else
                _passwordReq.expiration_in_days = 0 'no expiration
            End If


            _passwordReq.minimum_number_of_letters = CInt(minLettersTB.Text)
            ' The combo's text is the count itself, e.g. "5" becomes 5.
            _passwordReq.number_of_old_passwords_that_cannot_be_used = CInt(lastPasswordPreventionCB.Text)


            If alertUserExpirationCB.Enabled And alertUserExpirationCB.SelectedIndex = 1 Then
                _passwordReq.alert_user_before_password_expires = True
            Else
                _passwordReq.alert_user_before_password_expires = False
            End If

            ' A disabled box means alerts are off or there is no expiration, so 0 is stored
            ' whatever text it holds.
            If daysToAlertUserTB.Enabled Then
                _passwordReq.number_days_alert_user_of_expiration = CInt(daysToAlertUserTB.Text)
            Else
                _passwordReq.number_days_alert_user_of_expiration = 0
            End If


            ' The whole policy is serialized to XML and replaces "acm_data_value" in the db info
            ' row.
            password_req_info_ds = _passwordReq.generateDataset

            With db_info_ds.Tables(0).Rows(0)
                .Item("acm_data_value") = password_req_info_ds.GetXml
            End With

            'set last update time
            For belmemex_agent As Integer = 0 To _belmemexAgentDS.Tables(0).Rows.Count - 1
                With _belmemexAgentDS.Tables(0).Rows(belmemex_agent)
                    ' Rows whose role code is null or "1" are skipped. For example, role 0 is
                    ' stamped and role 1 is left alone. The server time is fetched again for each
                    ' stamped row.
                    If Not .Item("ag_role_type_code") Is DBNull.Value Then
                        If .Item("ag_role_type_code") <> "1" Then
                            setBelmemexAgentExpirationDate(_belmemexAgentDS.Tables(0).Rows(belmemex_agent), _PDO.getDBServerTimeAsString) 'set all users to the password issue date - doesn't matter who is logged in
                        End If
                    End If
                End With
            Next

            ' Agents are saved before the db info row, so if editdbInfo fails later the new stamps
            ' are already stored.
            _PDO.editBelmeMexAgent(_belmemexAgentDS)

            'set authenticaion mode
            Dim all_accounts_ds As DataSet = _PDO.getAgentAccountSettingsList(, , , , "0", "1,2")
            ' Windows mode (index 1) is kept only when the account query returns at least one row.
            ' Otherwise the user is told and the mode falls back to index 0 before saving.
            If all_accounts_ds.Tables(0).Rows.Count > 0 Or srverAuthenticationModeCB.SelectedIndex <> 1 Then
                'keep the selected mode
            Else
                'turning off
                MessageBox.Show("NO VALID ACCOUNTS FOR SSO", MultiLang.Translate("Update Status"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                srverAuthenticationModeCB.SelectedIndex = 0
            End If

            setAuthenticationMode(db_info_ds, srverAuthenticationModeCB.SelectedIndex)

            Dim statusMessage As String = MultiLang.Translate("Password requirements updated successfully")

            ' A False result shows the failure text. Exceptions from any step go to the Catch
            ' instead.
            If _PDO.editdbInfo(db_info_ds) = False Then
                statusMessage = MultiLang.Translate("Password requirements failed to update")
            End If

            MessageBox.Show(statusMessage, MultiLang.Translate("Password Status"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to update the password requirements - ") & Environment.NewLine & ex.Message, MultiLang.Translate("Password Error"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        End Try


    End Sub

    ''' <summary>
    ''' Same pattern as setAuthenticationMode, applied to an agent row's "data_value" XML and its
    ''' password_info.last_updated_gmt. The row is changed in place and saved later by
    ''' editBelmeMexAgent.
    ''' </summary>
    Private Sub setBelmemexAgentExpirationDate(ByRef belmemex_agent_datarow As DataRow, ByVal current_gmt_time As String)
        Dim data_value_ds As New DataSet
        Dim isNewDS As Boolean = False
        Try
            ' A null or malformed value makes the conversion or ReadXml throw, and the Catch
            ' starts a fresh "data_info" DataSet.
            data_value_ds.ReadXml(New System.IO.StringReader(belmemex_agent_datarow.Item("data_value")))
            If data_value_ds.Tables.Contains("password_info") = False Then
                isNewDS = True
            End If
        Catch ex As Exception
            ' Starting fresh means any other tables the old XML held are not written back.
            data_value_ds = New DataSet("data_info")
            isNewDS = True
        End Try

        'no password_info has been set up
        '--create from scratch
        If isNewDS Then
            Dim password_info As New DataTable("password_info")
            password_info.Columns.Add("last_updated_gmt")
            data_value_ds.Tables.Add(password_info)
            data_value_ds.AcceptChanges()
        End If


        'change the value
        If data_value_ds.Tables("password_info").Rows.Count > 0 Then
            ' Only the first password_info row carries the timestamp.
            data_value_ds.Tables("password_info").Rows(0)("last_updated_gmt") = current_gmt_time
        Else
            'add the row
            Dim inc_row As DataRow = data_value_ds.Tables("password_info").NewRow
            inc_row("last_updated_gmt") = current_gmt_time
            data_value_ds.Tables("password_info").Rows.Add(inc_row)

        End If

        data_value_ds.AcceptChanges()

        'set to the dataset
        belmemex_agent_datarow("data_value") = data_value_ds.GetXml

    End Sub


    Private Sub cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Allows backspace (8) and the digits '0' to '9' (48 to 57). Setting Handled swallows every
    ''' other key.
    ''' </summary>
    Private Sub numericTextboxOnly_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        If Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub expirationTB_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles expirationTB.GotFocus
        formToolTip.Show(Global.belmemex.util.MultiLang.Translate("Set to 0 if no expiration date is needed"), expirationTB)
    End Sub

    ''' <summary>
    ''' Empty-field checks run first; the numeric checks run only if no field is empty, since
    ''' parsing an empty box would throw. Parse errors, including an empty but enabled
    ''' daysToAlertUserTB, are caught and reported as an ERROR line.
    ''' </summary>
    Private Function areRequirmentsValid(ByRef return_message As String) As Boolean
        Dim totalMinumReqLength As Integer
        Dim ret_val As Boolean = True

        Try
            'Check empty values
            If minLengthTB.Text.Trim.Length = 0 Or minSpecialCharTB.Text.Trim.Length = 0 Or minUpperTB.Text.Trim.Length = 0 Or minNumbersTB.Text.Trim.Length = 0 Or (expirationTB.Enabled AndAlso expirationTB.Text.Trim.Length = 0) Or minLettersTB.Text.Trim.Length = 0 Then
                ret_val = False
                return_message &= Global.belmemex.util.MultiLang.Translate(" - One or more fields are empty. All fields are required") & Environment.NewLine
            End If
            'Interdependent checks
            If ret_val Then
                ' The sum includes the special-character count even when that option is unchecked.
                ' Example: letters 2, special 1, upper 1, numbers 1 give a total of 5.
                totalMinumReqLength = Integer.Parse(minLettersTB.Text) + Integer.Parse(minSpecialCharTB.Text) + Integer.Parse(minUpperTB.Text) + Integer.Parse(minNumbersTB.Text)
                'maximum password length
                If Integer.Parse(minLengthTB.Text) < _passwordReq.absolute_minimum_length Or Integer.Parse(minLengthTB.Text) > _passwordReq.absolute_maximum_length Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.TranslateFormat(" - Minimum password length has to be between {0} and {1}", New Object() {_passwordReq.absolute_minimum_length, _passwordReq.absolute_maximum_length}) & Environment.NewLine
                End If
                'maximum letters length
                If Integer.Parse(minLettersTB.Text) > _passwordReq.absolute_maximum_length Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.Translate(" - Minimum amount of letters length cannot be greater than ") & _passwordReq.absolute_maximum_length & Environment.NewLine
                End If
                'maximum special character length
                If Integer.Parse(minSpecialCharTB.Text) > _passwordReq.absolute_maximum_length Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.Translate(" - Minimum amount of special character cannot be greater than ") & _passwordReq.absolute_maximum_length & Environment.NewLine
                End If
                'maximum UpperCase length
                If Integer.Parse(minUpperTB.Text) > _passwordReq.absolute_maximum_length Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.Translate(" - Minimum amount of upper characters cannot be greater than ") & _passwordReq.absolute_maximum_length & Environment.NewLine
                End If
                'maximum number length
                If Integer.Parse(minNumbersTB.Text) > _passwordReq.absolute_maximum_length Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.Translate(" - Minimum amount of numbers cannot be greater than ") & _passwordReq.absolute_maximum_length & Environment.NewLine
                End If

                'number of days to alert user of expiration
                If daysToAlertUserTB.Enabled AndAlso expirationTB.Enabled AndAlso Integer.Parse(daysToAlertUserTB.Text) > Integer.Parse(expirationTB.Text) Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.Translate(" - Number of days to alert the user of expiration cannot be greater than actual expiration period") & Environment.NewLine
                End If
                'sum of all length
                If totalMinumReqLength > _passwordReq.absolute_maximum_length And ret_val Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.TranslateFormat(" - All minimum amount of characters length cannot exceed {0} in length", _passwordReq.absolute_maximum_length) & Environment.NewLine
                End If
                'minimum length is less than sum of lengths
                If Integer.Parse(minLengthTB.Text) < totalMinumReqLength And ret_val Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.Translate(" - Password minumum password length should not be less than total amount of all minumum characters")
                End If
                'expiration in days (disabled when no expiration date is checked)
                If expirationTB.Enabled AndAlso Integer.Parse(expirationTB.Text) < _passwordReq.absolute_minimum_expiration_days Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.Translate(" - Minimum amount of expiration days is: ") & _passwordReq.absolute_minimum_expiration_days & Environment.NewLine
                End If
                'days to user to alert user of expiration (number of days before expiration date) (disabled when no expiration date is checked or don't alert is selected)
                If alertUserExpirationCB.Enabled AndAlso alertUserExpirationCB.SelectedIndex = 1 AndAlso Integer.Parse(daysToAlertUserTB.Text) < _passwordReq.absolute_minimum_expirationReminder_days Then
                    ret_val = False
                    return_message &= Global.belmemex.util.MultiLang.Translate(" - Minimum amount of days to alert user is: ") & _passwordReq.absolute_minimum_expirationReminder_days & Environment.NewLine
                End If
            End If

        Catch ex As Exception
            ret_val = False
            return_message &= " - ERROR -  " & ex.Message & Environment.NewLine
        End Try

        Return ret_val
    End Function
    'Sets days of expirations
    Private Sub expirationTB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles expirationTB.TextChanged
        'Don't alert and set to 0 if no expiration is checked or if no expiration is set to 0
        If sender.Text = "0" Or cbNoExpiration.Checked Then
            ' With no expiration, alerts make no sense, so the alert choice is disabled and the
            ' day count is forced to "0".
            alertUserExpirationCB.Enabled = False
            daysToAlertUserTB.Text = "0"
        Else
            alertUserExpirationCB.Enabled = True
            If alertUserExpirationCB.SelectedIndex = 1 Then
                ' Val treats empty text as 0. Example: expiration 30, alert Yes, days 45 clamps
                ' days to "30".
                If Val(daysToAlertUserTB.Text) > Val(sender.Text) Then
                    daysToAlertUserTB.Text = sender.Text
                End If
            Else
                ' With alerts off the day box is disabled, so this mirrored value is never saved;
                ' apply stores 0 instead.
                daysToAlertUserTB.Text = sender.Text
            End If
        End If
    End Sub

    Private Sub alertUserExpirationCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles alertUserExpirationCB.SelectedIndexChanged
        ' Choosing No clears and disables the day box. Choosing Yes enables it and overwrites any
        ' typed value with the minimum reminder days, with a hint showing that minimum.
        If alertUserExpirationCB.SelectedIndex = 0 Then
            daysToAlertUserTB.Enabled = False
            daysToAlertUserTB.Text = ""
            TxtBoxProvider.SetError(daysToAlertUserTB, "")
        Else
            daysToAlertUserTB.Enabled = True
            daysToAlertUserTB.Text = _passwordReq.absolute_minimum_expirationReminder_days
            TxtBoxProvider.SetError(daysToAlertUserTB, MultiLang.TranslateFormat("Minimum days to alert user: {0}", New Object() {_passwordReq.absolute_minimum_expirationReminder_days}))
        End If

    End Sub

    Private Sub specialCharactersCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles specialCharactersCB.CheckedChanged
        ' Only the field's enabled state changes; its value is kept and still validated and saved.
        minSpecialCharTB.Enabled = specialCharactersCB.Checked
    End Sub

    Private Sub cbNoExpiration_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNoExpiration.CheckedChanged
        ' Each assignment below can fire other handlers. Clearing expirationTB runs
        ' expirationTB_TextChanged, which sets the days to "0", and selecting No runs the alert
        ' handler. The days box is blanked last so it ends up empty.
        If cbNoExpiration.Checked Then
            'Disable and reset all fields if checked
            expirationTB.Enabled = False
            allowOldPasswordCB.Enabled = False
            alertUserExpirationCB.Enabled = False
            daysToAlertUserTB.Enabled = False

            expirationTB.Text = ""
            allowOldPasswordCB.SelectedIndex = 0
            alertUserExpirationCB.SelectedIndex = 0
            daysToAlertUserTB.Text = ""
            TxtBoxProvider.SetError(expirationTB, "")
        ElseIf Not cbNoExpiration.Checked Then
            'Reset fields to default if unchecked
            expirationTB.Enabled = True
            ' Selecting Yes below runs the alert handler, which re-enables and seeds
            ' daysToAlertUserTB. Setting expirationTB then runs TextChanged, which clamps the days
            ' to the expiration if larger, e.g. 10 reminder days against 5 expiration days becomes
            ' 5.
            allowOldPasswordCB.Enabled = True
            alertUserExpirationCB.Enabled = True

            alertUserExpirationCB.SelectedIndex = 1
            expirationTB.Text = _passwordReq.absolute_minimum_expiration_days
            TxtBoxProvider.SetError(expirationTB, MultiLang.TranslateFormat("Minimum days for expiration: {0}", New Object() {_passwordReq.absolute_minimum_expiration_days}))
        End If
    End Sub

    ''' <summary>
    ''' List item for the login mode combo: toString supplies the displayed name. M_VALUE holds the
    ''' number as text but is not read here, since the form uses SelectedIndex.
    ''' </summary>
    Private Class serverAuthenticaionCBItem
        Public M_NAME As String
        Public M_VALUE As String

        Public Sub New(ByVal name As String, ByVal value As Integer)
            Me.M_NAME = name
            Me.M_VALUE = value
        End Sub

        Public Overrides Function toString() As String
            Return Me.M_NAME
        End Function
    End Class
End Class
End Namespace
