' Edits one agent account in a tabbed dialog. The details tab holds names, logon, email,
' description and status, the account-type tab holds one radio button per role type, and the sites
' tab opens the site, group and password dialogs. The caller sets the agent dataset and then calls
' FormInitialize, which fills the controls while _isLoaded is off so that filling them does not
' count as an edit. Each input control's Tag is a two-slot array: slot 0 is the hover description
' and slot 1 is the last saved value, and the change handlers compare against slot 1 to set two
' flags that drive the Apply button. Apply or OK writes the controls into row 0 of the agent
' dataset, replaces the role if it changed, decodes the stored password and data_value once, saves
' through pdo, then reloads the agent and resets the baselines. The form's entry in
' clsFormRef.frmEditAgent is found by formid.agentid and removed on cancel and on closing.
Imports belmemex.util
Imports System.ComponentModel
Imports System.IO


Namespace belmemex.accountmanager
Partial Public Class formEditBelmeMexAgent
    Inherits clsAccountManagerUtil

    ''' <summary>
    ''' Holds the agent uuid that is used to find this form's entry in clsFormRef.frmEditAgent when
    ''' the form cancels or closes.
    ''' </summary>
    Public Class clsFormId
        Public agentid As String
    End Class

    ''' <summary>
    ''' Set by ValidateAgentInfo. It is True only when display, first and last name each hold more
    ''' than spaces.
    ''' </summary>
    Dim _isAgentInfoValid As Boolean
    Dim _isAgentTypeValid As Boolean
    Dim _dsBelmeMexAgentSelection As New System.Data.DataSet
    ''' <summary>
    ''' Agent uuid from row 0. It is used to fetch the on-site list and to open the group dialog.
    ''' </summary>
    Dim _agentUUID As String
    ''' <summary>
    ''' Index of the tab whose changes are checked when the user switches tabs.
    ''' tabcontrol_SelectedIndexchanged reads it before updating it, so it names the tab being left.
    ''' </summary>
    Dim _selectedTab As Integer
    ''' <summary>
    ''' Set by accountchanged when any detail field differs from its baseline in Tag(1), and by the
    ''' Windows link handler. Read by setButtonProperties and EditBelmeMexAgent.
    ''' </summary>
    Dim _isAccountInfoChanged As Boolean
    ''' <summary>
    ''' Set by AccountTypeChanged when the checked role differs from row 0 of _dsAgentRole in type
    ''' code or db id.
    ''' </summary>
    Dim _isAccountTypeChanged As Boolean
    ''' <summary>
    ''' Gate for the change handlers. It is False while code fills or resets controls, so those
    ''' programmatic changes do not mark the account as edited.
    ''' </summary>
    Dim _isLoaded As Boolean
    ''' <summary>
    ''' One radio button per role type, in the row order of the role type list. Each button's Tag(0)
    ''' holds its description and Tag(1) holds its role type DataRow.
    ''' </summary>
    Dim _rdoAccountTypes() As RadioButton
    ' Stores the associated dataset of BelmeMex agents
    Dim _dsBelmeMexAgent As New System.Data.DataSet
    ''' <summary>
    ''' Refreshed after the site dialog closes. Its row count decides whether groups can be edited.
    ''' </summary>
    Dim _dsBelmeMexAgentOnSitesList As New System.Data.DataSet
    Dim _dsAgent As System.Data.DataSet
    Dim _dsRoleTypeList As System.Data.DataSet
    ''' <summary>
    ''' The agent's role as last loaded from pdo. Row 0 is the baseline for AccountTypeChanged and
    ''' decides which radio starts checked.
    ''' </summary>
    Dim _dsAgentRole As System.Data.DataSet
    ''' <summary>
    ''' Role type code of the agent row. It is read in LoadPanelDetails and used in
    ''' LoadAgentRoleTypes to disable role types.
    ''' </summary>
    Dim _currentRoleID As Integer
    Dim _isBelmemexDSDecoded As Boolean = False 'flag for determining if the agent password and datavalue need to be decoded

    Public formid As New clsFormId


#Region "Initialize"

    ''' <summary>
    ''' Wires hover descriptions, buttons, change tracking and tab switching. Each label gets the
    ''' same hover handlers as its text box, and LoadDescriptions later gives both the same Tag
    ''' array, so hovering either one shows the same text. The handlers read Tag, which is not set
    ''' until FormInitialize runs.
    ''' </summary>
    Sub New()
        InitializeComponent()
        'add new eventhandlers for description changes
        AddHandler txtBoxLogonID.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblLogonID.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler txtBoxDisplayName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblDisplayName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler txtBoxTitle.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblTitle.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler txtBoxFirstName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblFirstName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler txtBoxLastName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblLastName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler txtBoxEmail.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblEmail.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler txtBoxDescription.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblDescription.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler LinklabelPassword.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblPassword.MouseEnter, AddressOf MouseEnter_showdescription


        ' Leaving a control clears the description, except on the account-type tab, where
        ' mouseLeave_cleardescription puts back the checked role's text.
        AddHandler txtBoxLogonID.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblLogonID.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler txtBoxDisplayName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblDisplayName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler txtBoxTitle.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblTitle.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler txtBoxFirstName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblFirstName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler txtBoxLastName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblLastName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler txtBoxEmail.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblEmail.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler txtBoxDescription.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblDescription.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler LinklabelPassword.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblPassword.MouseLeave, AddressOf mouseLeave_cleardescription


        AddHandler btnOK.Click, AddressOf btnOK_click
        AddHandler btnCancel.Click, AddressOf btncancel_click
        AddHandler btnApply.Click, AddressOf btnApply_click

        ' Every edit of a detail field or of the status box rechecks validity and changes.
        ' agentInfo_Changed ignores these events while _isLoaded is False.
        AddHandler txtBoxDisplayName.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxLastName.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxFirstName.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxTitle.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxLogonID.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxEmail.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxDescription.TextChanged, AddressOf agentInfo_Changed
        AddHandler CheckBoxStatus.CheckStateChanged, AddressOf agentInfo_Changed

        ' Email syntax is checked only when focus leaves the box, not on every keystroke.
        AddHandler txtBoxEmail.Leave, AddressOf email_Leave

        ' Showing or hiding any of the three buttons re-lays out the row, so the visible buttons
        ' stay packed to the right.
        AddHandler btnOK.VisibleChanged, AddressOf btnCommands_VisibleChanged
        AddHandler btnApply.VisibleChanged, AddressOf btnCommands_VisibleChanged
        AddHandler btnCancel.VisibleChanged, AddressOf btnCommands_VisibleChanged

        AddHandler btnAddSites.Click, AddressOf EditSites_click
        AddHandler btnAddGroups.Click, AddressOf EditGroups_click
        AddHandler LinklabelPassword.Click, AddressOf EditPassword_click

        AddHandler TabControl1.SelectedIndexChanged, AddressOf tabcontrol_SelectedIndexchanged
    End Sub

    ''' <summary>
    ''' Must be set before FormInitialize. The dataset needs table q_belmemex_belmemex_agent with at
    ''' least one row, or Rows(0) throws.
    ''' </summary>
    Public WriteOnly Property setdsBelmeMexAgent() As System.Data.DataSet
        Set(value As System.Data.DataSet)
            _dsBelmeMexAgent = value
            formid.agentid = _dsBelmeMexAgent.Tables("q_belmemex_belmemex_agent").Rows(0).Item("agent_uuid").ToString
        End Set

    End Property

    ''' <summary>
    ''' The order matters: LoadDescriptions creates the two-slot Tag arrays before InitPanels writes
    ''' baselines into slot 1, and writing slot 1 of an unset Tag would fail there. _isLoaded stays
    ''' False until both steps finish, so the TextChanged and CheckedChanged events raised while
    ''' filling controls are ignored. If either step throws, _isLoaded stays False and change
    ''' tracking remains off for this form.
    ''' </summary>
    Public Sub FormInitialize()


        Try
            _isLoaded = False

            LoadDescriptions()

            InitPanels()
            _isLoaded = True

        Catch ex As Exception
            DisplayError(ex, "")
        End Try
    End Sub


#End Region

#Region "Load"


    ''' <summary>
    ''' Details load before account types because LoadPanelDetails sets _currentRoleID, which
    ''' LoadAgentRoleTypes uses to disable radio buttons.
    ''' </summary>
    Private Sub InitPanels()
        Try
            LoadPanelDetails()
            LoadPanelAccountType()
            LoadPanelSites()
            ' Matches the first tab, so the first tab switch evaluates the details tab.
            _selectedTab = 0
            'default to no changes
            btnApply.Enabled = False

        Catch ex As Exception
            DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Copies row 0 of the agent table into the detail controls. Each value is also stored in
    ''' Tag(1) as the baseline that accountchanged and setButtonProperties compare against.
    ''' </summary>
    Private Sub LoadPanelDetails()
        Try
            Dim dtbl As DataTable
            dtbl = _dsBelmeMexAgent.Tables("q_belmemex_belmemex_agent")

            ' Assigned straight to an Integer, so a null ag_role_type_code throws here and the
            ' catch shows the load error.
            _currentRoleID = dtbl.Rows(0).Item("ag_role_type_code")

            _agentUUID = getRowString(dtbl.Rows(0), "agent_uuid").ToString

            txtBoxFirstName.Text = getRowString(dtbl.Rows(0), "first_name")
            txtBoxFirstName.Tag(1) = txtBoxFirstName.Text

            txtBoxLastName.Text = getRowString(dtbl.Rows(0), "last_name")
            txtBoxLastName.Tag(1) = txtBoxLastName.Text

            txtBoxLogonID.Text = getRowString(dtbl.Rows(0), "logon")
            txtBoxLogonID.Tag(1) = txtBoxLogonID.Text

            txtBoxEmail.Text = getRowString(dtbl.Rows(0), "email")
            txtBoxEmail.Tag(1) = txtBoxEmail.Text

            txtBoxDescription.Text = getRowString(dtbl.Rows(0), "description")
            txtBoxDescription.Tag(1) = txtBoxDescription.Text

            txtBoxTitle.Text = getRowString(dtbl.Rows(0), "title")
            txtBoxTitle.Tag(1) = txtBoxTitle.Text

            txtBoxDisplayName.Text = getRowString(dtbl.Rows(0), "Alias")
            txtBoxDisplayName.Tag(1) = txtBoxDisplayName.Text


            ' Only "1" counts as active. Any other value, including empty, loads unchecked with a
            ' baseline of "0".
            If getRowString(dtbl.Rows(0), "Status") = "1" Then
                CheckBoxStatus.Checked = True
                CheckBoxStatus.Tag(1) = "1"
            Else
                CheckBoxStatus.Checked = False
                CheckBoxStatus.Tag(1) = "0"
            End If


            'password link label and label control by default are visible
            LinklabelPassword.Visible = True
            lblPassword.Visible = True
            'check the agents authentication method 
            If ui.activeSelection.LOGIN_AUTHENTICATION_MODE = 1 Then
                LinklabelPassword.Visible = False
                lblPassword.Visible = False
            End If

            ' The link box is shown read-only. "0" in agent_creation_orig means unlinked, and any
            ' other value, such as the "2" set by the link handler, shows the box checked.
            accountLinkedtoWindowsAccountCB.Visible = True
            accountLinkedtoWindowsAccountCB.Enabled = False
            If getRowString(dtbl.Rows(0), "agent_creation_orig") = "0" Then
                accountLinkedtoWindowsAccountCB.Checked = False
            Else
                accountLinkedtoWindowsAccountCB.Checked = True
            End If

            dtbl = Nothing

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error has occurred while attempting load the details for this account."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LoadPanelAccountType()

        Call LoadAgentRoleTypes()

    End Sub

    ''' <summary>
    ''' Group editing starts enabled. EditSites_click later enables or disables it from the agent's
    ''' current site count.
    ''' </summary>
    Private Sub LoadPanelSites()
        btnAddGroups.Enabled = True
        lblAddToGroup.Enabled = True

    End Sub

    ''' <summary>
    ''' Gives each detail control and its label one shared two-slot Tag array. Slot 0 holds the
    ''' translated description from tempSubUntilItGetsIntoResourceFile, and slot 1 is filled later
    ''' with the baseline value. Text boxes are cleared here and filled again by LoadPanelDetails.
    ''' </summary>
    Private Sub LoadDescriptions()
        Try
            Dim temp() As Object = New Object(1) {}

            txtBoxLogonID.Text = ""
            temp = New Object(1) {}
            temp(0) = tempSubUntilItGetsIntoResourceFile("LogonID")
            txtBoxLogonID.Tag = temp
            ' The label gets the same array object, not a copy, so a later write to
            ' txtBoxLogonID.Tag(1) is also seen through lblLogonID.Tag.
            lblLogonID.Tag = txtBoxLogonID.Tag

            txtBoxDisplayName.Text = ""
            temp = New Object(1) {}
            temp(0) = tempSubUntilItGetsIntoResourceFile("DisplayName")
            txtBoxDisplayName.Tag = temp
            lblDisplayName.Tag = txtBoxDisplayName.Tag

            ' The password link has no text to track, so only slot 0 of its array is used.
            temp = New Object(1) {}
            temp(0) = tempSubUntilItGetsIntoResourceFile("Password")

            LinklabelPassword.Tag = temp
            lblPassword.Tag = LinklabelPassword.Tag

            txtBoxTitle.Text = ""
            temp = New Object(1) {}
            temp(0) = tempSubUntilItGetsIntoResourceFile("Title")
            txtBoxTitle.Tag = temp
            lblTitle.Tag = txtBoxTitle.Tag

            txtBoxFirstName.Text = ""
            temp = New Object(1) {}
            temp(0) = tempSubUntilItGetsIntoResourceFile("FirstName")
            txtBoxFirstName.Tag = temp
            lblFirstName.Tag = txtBoxFirstName.Tag

            txtBoxLastName.Text = ""
            temp = New Object(1) {}
            temp(0) = tempSubUntilItGetsIntoResourceFile("LastName")
            txtBoxLastName.Tag = temp
            lblLastName.Tag = txtBoxLastName.Tag

            txtBoxEmail.Text = ""
            temp = New Object(1) {}
            temp(0) = tempSubUntilItGetsIntoResourceFile("Email")
            txtBoxEmail.Tag = temp
            lblEmail.Tag = txtBoxEmail.Tag

            txtBoxDescription.Text = ""
            temp = New Object(1) {}
            temp(0) = tempSubUntilItGetsIntoResourceFile("Description")
            txtBoxDescription.Tag = temp
            lblDescription.Tag = txtBoxDescription.Tag

            txtBoxItemDescription.Text = ""
            temp = New Object(1) {}
            ' CheckBoxStatus gets its own array, and LoadPanelDetails puts "1" or "0" in its slot
            ' 1.
            temp(0) = tempSubUntilItGetsIntoResourceFile("Status")
            CheckBoxStatus.Tag = temp

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error has occurred while loading the descriptions."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the account-type radio buttons from the role type list and checks the one that
    ''' matches the agent's current role. The role type list is requested with a fixed id string,
    ''' and the agent and agent role lists are requested by the uuid in row 0. If the agent role
    ''' list has no rows, Rows(0) throws on the first iteration, the catch shows the error and
    ''' _rdoAccountTypes stays unset.
    ''' </summary>
    Private Sub LoadAgentRoleTypes()
        Dim intCount As Short
        Dim numofaccounttype As Short
        Dim added_rdo_types As New ArrayList

        Try
            _dsRoleTypeList = pdo.getAgentRoleTypeList("000003F0066FD34F")
            _dsAgent = pdo.getAgentList(, , _dsBelmeMexAgent.Tables("q_belmemex_belmemex_agent").Rows(0).Item("agent_uuid").ToString)
            _dsAgentRole = pdo.getAgentRoleList("", _dsBelmeMexAgent.Tables("q_belmemex_belmemex_agent").Rows(0).Item("agent_uuid").ToString)

            ' This is the upper index, so an empty role type list gives -1, the loop is skipped
            ' and the array ends up empty.
            numofaccounttype = _dsRoleTypeList.Tables("q_belmemex_agent_role_type_list").Rows.Count - 1

            For intCount = 0 To numofaccounttype
                Dim dRow As DataRow
                dRow = _dsRoleTypeList.Tables("q_belmemex_agent_role_type_list").Rows(intCount)
                Dim rdo As New RadioButton
                rdo.Width = 100
                rdo.Text = MultiLang.Translate(dRow.Item("role_name"))
                rdo.Tag = New Object(1) {}
                ' The description key is built from the role type code. For example, code 2 gives
                ' "AgentType2", and codes with no matching case get an empty description.
                rdo.Tag(0) = tempSubUntilItGetsIntoResourceFile("AgentType" & dRow.Item("ag_role_type_code"))
                rdo.Tag(1) = _dsRoleTypeList.Tables("q_belmemex_agent_role_type_list").Rows(intCount)
                PanelAccountTypes.Controls.Add(rdo)
                rdo.Width = 200
                rdo.Left = 55
                ' Stacks the buttons one below the other, starting 60 pixels down. With a height
                ' of 24, the third button (intCount 2) sits at 60 + 2 * 24 = 108.
                rdo.Top = 60 + intCount * rdo.Height
                AddHandler rdo.CheckedChanged, AddressOf rdoButton_AccountTypes_checkedChanged
                AddHandler rdo.MouseLeave, AddressOf mouseLeave_cleardescription
                AddHandler rdo.MouseEnter, AddressOf MouseEnter_showdescription
                added_rdo_types.Add(rdo)
                ' When ASI.hasGlobalAdmin is set and the agent's role code is nonzero, every role
                ' type with a code at or below that code is disabled. For example, with a current
                ' code of 2 and codes 0 to 3, codes 0, 1 and 2 are disabled and only 3 stays
                ' enabled. A current code of 0 disables none.
                If ASI.hasGlobalAdmin And (_currentRoleID <> 0 And dRow.Item("ag_role_type_code") <= _currentRoleID) Then
                    rdo.Enabled = False
                End If
                ' A radio is checked only when both the type code and the db id match row 0 of the
                ' agent's role list. Setting Checked here triggers no change tracking because
                ' _isLoaded is still False.
                If _dsAgentRole.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code") = dRow.Item("ag_role_type_code") And
                    _dsAgentRole.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_db_id") = dRow.Item("ag_role_db_id") Then
                    rdo.Checked = True
                End If
                dRow = Nothing
            Next intCount
            ' Copied into a fixed array once all buttons exist, so the other methods can index and
            ' loop over them.
            ReDim _rdoAccountTypes(added_rdo_types.Count - 1)
            For intCount = 0 To _rdoAccountTypes.Length - 1
                _rdoAccountTypes(intCount) = DirectCast(added_rdo_types.Item(intCount), Windows.Forms.RadioButton)
            Next

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error has occurred while attempting load the user's rights and permissions."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Maps a fixed item key to its translated hover text. Keys without a case return an empty
    ''' string, which leaves the description box blank on hover.
    ''' </summary>
    Private Function tempSubUntilItGetsIntoResourceFile(item_name As String) As String
        Dim temp As String
        temp = ""
        Select Case item_name
            Case "LogonID"
                temp = MultiLang.Translate("The Logon Id must be unique and be between 5 and 20 characters long")
            Case "DisplayName"
                temp = MultiLang.Translate("Appears wherever the account information is displayed.") & StringUtil.NewLine(2) & vbTab & MultiLang.Translate("ie) Data history, Notes, Reports....")
            Case "Password"
                temp = MultiLang.Translate("Must be at between 5 and 20 characters long")
            Case "Title"
                temp = MultiLang.Translate("The users company title or position with the company")
            Case "FirstName"
                temp = MultiLang.Translate("The users first name")
            Case "LastName"
                temp = MultiLang.Translate("The users last name")
            Case "Email"
                temp = MultiLang.Translate("The users email address")
            Case "Description"
                temp = MultiLang.Translate("A general description of the account.")
            Case "Status"
                temp = MultiLang.Translate("The current status of the account")
            Case "AgentType0"
                temp = MultiLang.Translate("The Global Administrator account by default administrates over all sites.")
                temp = temp & vbCrLf & MultiLang.Translate("Creation of a Global Administrator will restrict access of ")
                temp = temp & vbCrLf & MultiLang.Translate("Administrators to their assigned sites.")
            Case "AgentType1"
                temp = MultiLang.Translate("With an Administrator account, access is granted to the Account Manager")
                temp = temp & vbCrLf & MultiLang.Translate("and MCEGold rights of any group this account is assigned to")
            Case "AgentType2"
                temp = MultiLang.Translate("With a User account, no access is given to Account Manager")
                temp = temp & vbCrLf & MultiLang.Translate("and is granted MCEGold rights of any group this account is assigned to")
            Case "AgentType3"
                temp = MultiLang.Translate("With a Guest account, no access is given to Account Manager")
                temp = temp & vbCrLf & MultiLang.Translate("The Guest account is typically used to perform limited application tasks by outside individuals")
                temp = temp & vbCrLf & MultiLang.Translate("The Guest rights are usually greatly limited ")
            Case Else
                temp = ""
        End Select

        tempSubUntilItGetsIntoResourceFile = temp
    End Function

#End Region
#Region "Routine events"

    'when the mouse enters the control it will display the item descriptions depending on the selected tab
    Private Sub MouseEnter_showdescription(sender As Object, e As EventArgs)
        Try
            ' Late-bound read of slot 0 of the sender's Tag array. A control whose Tag is not set
            ' throws here, and the error goes to DisplayError.
            Me.txtBoxItemDescription.Text = sender.tag(0)
        Catch ex As Exception
            DisplayError(ex, "")
        End Try
    End Sub

    'when the mouse leaves the control the description is removed
    Private Sub mouseLeave_cleardescription(sender As Object, e As EventArgs)
        Try
            Me.txtBoxItemDescription.Text = ""
            ' On the account-type tab, the box keeps showing the checked role's description
            ' instead of going blank. If no radio is checked, it stays empty.
            If _selectedTab = 1 Then
                Dim rdono As Short
                For rdono = 0 To _rdoAccountTypes.GetUpperBound(0)
                    If _rdoAccountTypes(rdono).Checked Then Me.txtBoxItemDescription.Text = _rdoAccountTypes(rdono).Tag(0)
                Next
            End If
        Catch ex As Exception
            DisplayError(ex, "")
        End Try
    End Sub

#End Region

#Region "button events"

    ''' <summary>
    ''' Saves only when Apply is enabled, so OK with no pending edits just closes the form.
    ''' EditBelmeMexAgent reports its own errors and does not rethrow, so the form closes even when
    ''' the save fails.
    ''' </summary>
    Private Sub btnOK_click(sender As Object, e As EventArgs)
        Try
            'apply changes to the agent 
            If btnApply.Enabled Then EditBelmeMexAgent()
            Me.Close()

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error has occurred while attempting apply the changes to this user."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' editAgentRole works on local datasets that shadow the form's fields, so the _dsAgentRole
    ''' field is reloaded here. Without this reload, AccountTypeChanged would keep comparing against
    ''' the old role and report a change after the save.
    ''' </summary>
    Private Sub btnApply_click(sender As Object, e As EventArgs)
        Try
            'apply changes to the agent 
            EditBelmeMexAgent()

            'sync the _dsAgentRole with the database version of the dataset 
            _dsAgentRole = pdo.getAgentRoleList("", _dsBelmeMexAgent.Tables("q_belmemex_belmemex_agent").Rows(0).Item("agent_uuid").ToString)
            'set button to disabled
            btnApply.Enabled = False

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error has occurred while attempting to apply the changes to this user."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Removes this form's entry from clsFormRef.frmEditAgent by agent id. The loop stops right
    ''' after Remove, so it does not continue over the changed collection. Me.Close then raises the
    ''' Closing handler, which repeats the lookup and finds nothing left to remove.
    ''' </summary>
    Private Sub btncancel_click(sender As Object, e As EventArgs)
        Try
            Dim frmEdit As formEditBelmeMexAgent
            For Each frmEdit In clsFormRef.frmEditAgent
                If frmEdit.formid.agentid = formid.agentid Then
                    clsFormRef.frmEditAgent.Remove(frmEdit)
                    Exit For
                End If

            Next

            Me.Close()

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error has occurred while attempting to cancel."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the site dialog modally on the same agent dataset, then re-reads the agent's sites.
    ''' Groups can be edited only while the agent is on at least one site, so zero rows disable the
    ''' group button and its label.
    ''' </summary>
    Private Sub EditSites_click(sender As Object, e As EventArgs)
        Try
            Dim formOnSite As New FormAgentOnSite
            formOnSite.setdsBelmeMexAgentList = _dsBelmeMexAgent
            formOnSite.FormInitialize(False)
            formOnSite.ShowDialog()
            formOnSite.Dispose()
            formOnSite = Nothing
            _dsBelmeMexAgentOnSitesList = pdo.getAgentOnSiteList(, , _agentUUID)
            If _dsBelmeMexAgentOnSitesList.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
                btnAddGroups.Enabled = True
                lblAddToGroup.Enabled = True
            Else
                btnAddGroups.Enabled = False
                lblAddToGroup.Enabled = False
            End If

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error has occurred while attempting to edit the sites."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the group dialog modally for _agentUUID and disposes it on return. Nothing on this
    ''' form is reloaded afterwards.
    ''' </summary>
    Private Sub EditGroups_click(sender As Object, e As EventArgs)
        Try
            Dim formOnGroup As New FormAgentOnGroup
            formOnGroup.agentID = _agentUUID
            formOnGroup.FormInitialize()
            formOnGroup.StartPosition = FormStartPosition.CenterScreen
            formOnGroup.ShowDialog()
            formOnGroup.Dispose()
        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error has occurred while attempting to edit the groups."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the password dialog modally on the same agent dataset object. The error message
    ''' appends the exception text to the translated message.
    ''' </summary>
    Private Sub EditPassword_click(sender As Object, e As EventArgs)
        Try
            Dim formSetPassword As New frmSetPassword
            formSetPassword.setdsBelmeMexAgentList = _dsBelmeMexAgent
            formSetPassword.formInitialize()
            formSetPassword.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            formSetPassword.ShowDialog()
            formSetPassword.Dispose()
        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error has occurred while attempting to edit the user's password: " & ex.Message), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "update changes"

    ''' <summary>
    ''' Writes the controls into row 0 of the agent dataset, updates the role if it changed, and
    ''' saves only when a change flag is set. After a save, or when nothing needed saving, the agent
    ''' is reloaded from pdo, the decoded flag and the baselines are reset, and the account manager
    ''' is asked to refresh this agent.
    ''' </summary>
    Private Sub EditBelmeMexAgent()
        Try
            Dim dtblBelmemexAgent As DataTable
            dtblBelmemexAgent = _dsBelmeMexAgent.Tables("q_belmemex_belmemex_agent")
            Dim nDataRow As DataRow
            nDataRow = dtblBelmemexAgent.Rows(0)

            ' Fields are stored trimmed, and the status column gets 1 or 0.
            nDataRow.Item("title") = txtBoxTitle.Text.Trim
            nDataRow.Item("first_name") = txtBoxFirstName.Text.Trim
            nDataRow.Item("last_name") = txtBoxLastName.Text.Trim
            nDataRow.Item("Alias") = txtBoxDisplayName.Text.Trim
            nDataRow.Item("logon") = txtBoxLogonID.Text.Trim
            nDataRow.Item("email") = txtBoxEmail.Text.Trim
            nDataRow.Item("description") = txtBoxDescription.Text.Trim
            If CheckBoxStatus.Checked Then
                nDataRow.Item("status") = 1
            Else
                nDataRow.Item("status") = 0
            End If

            If _isAccountTypeChanged Then

                ' The role is edited before the save. It also writes default_ag_role_type_code
                ' into the agent row, so that value goes out with editBelmeMexAgent.
                editAgentRole(nDataRow)

            End If

            ' Decoding runs at most once per loaded dataset. The Windows link handler may already
            ' have decoded it, and the flag stops the decoded password from being decoded a second
            ' time.
            If _isAccountInfoChanged Or _isAccountTypeChanged Then

                Dim success As Boolean

                If Not _isBelmemexDSDecoded Then
                    decodeBelmemexAgentDataset()
                End If
                'apply account info changes 
                success = pdo.editBelmeMexAgent(_dsBelmeMexAgent, True, ui.activeSelection.site.site_code)
                ' On failure, the flags, the baselines and the Apply state are left as they were,
                ' so the same edits can be applied again.
                If success = False Then
                    MessageBox.Show(MultiLang.Translate("Account information could not be updated"), MultiLang.Translate("Account Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            ' nDataRow still belongs to the old dataset, but it is only read for agent_uuid, which
            ' the reload does not change.
            _dsBelmeMexAgent = pdo.getBelmeMexAgentList(nDataRow.Item("agent_uuid").ToString)
            _dsBelmeMexAgent = filterDeletedBELMEMEXAgents(_dsBelmeMexAgent)
            ' The reloaded dataset holds the stored (encoded) values again.
            _isBelmemexDSDecoded = False
            ' The saved values become the new baselines for detecting changes.
            txtBoxFirstName.Tag(1) = txtBoxFirstName.Text
            txtBoxLastName.Tag(1) = txtBoxLastName.Text
            txtBoxLogonID.Tag(1) = txtBoxLogonID.Text
            txtBoxEmail.Tag(1) = txtBoxEmail.Text
            txtBoxDescription.Tag(1) = txtBoxDescription.Text
            txtBoxTitle.Tag(1) = txtBoxTitle.Text
            txtBoxDisplayName.Tag(1) = txtBoxDisplayName.Text
            If CheckBoxStatus.Checked Then
                CheckBoxStatus.Tag(1) = "1"
            Else
                CheckBoxStatus.Tag(1) = "0"
            End If
            Dim thisinterface As New accountInterfaceObject
            thisinterface.refreshInterfaceName = "agent"
            thisinterface.agentID = nDataRow.Item("agent_uuid").ToString
            Dim act_man As New AccountManager
            Call act_man.internalMethodInterface("refresh", thisinterface)

            ' Reached only when every step above finished without an exception.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error occurred while refreshing this account's information."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the agent's role with the checked role type by removing the stored role and
    ''' creating the new one. It also writes the new code into default_ag_role_type_code of
    ''' agent_datarow. It acts only when pdo returns exactly one agent and exactly one role for the
    ''' uuid; otherwise it returns without changes. The local _dsAgent and _dsAgentRole shadow the
    ''' form's fields, so those fields are not updated here.
    ''' </summary>
    Private Sub editAgentRole(agent_datarow As System.Data.DataRow)
        Try
            Dim _dsAgent As System.Data.DataSet
            Dim _dsAgentRole As System.Data.DataSet
            Dim original_dsAgentRole As System.Data.DataSet
            Dim acceptedagentroletype As Boolean

            '------------get the latest list of agents-------------
            _dsAgent = pdo.getAgentList(, , agent_datarow("agent_uuid").ToString)

            If _dsAgent.Tables("q_belmemex_agent_list").Rows.Count = 1 Then
                _dsAgentRole = pdo.getAgentRoleList("", agent_datarow("agent_uuid").ToString)

                '------------run if agent account role is defined-------------
                If _dsAgentRole.Tables("q_belmemex_agent_role_list").Rows.Count = 1 Then
                    'make backup copy of the _dsAgentRole
                    original_dsAgentRole = _dsAgentRole.Copy

                    '-----------find the new agent account role----------
                    Dim RED_role As RadioButton
                    ' The first checked radio supplies the role type row from its Tag(1). If none
                    ' is checked, the role dataset is left as loaded, and the same role is removed
                    ' and then created again.
                    For Each RED_role In _rdoAccountTypes
                        If RED_role.Checked Then
                            '---------edit dataset to contain the current information------------
                            agent_datarow.Item("default_ag_role_type_code") = RED_role.Tag(1).item("ag_role_type_code")
                            _dsAgentRole.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code") = RED_role.Tag(1).item("ag_role_type_code")
                            ' Column index 3 of the role type row is used. This depends on the
                            ' column order of q_belmemex_agent_role_type_list.
                            _dsAgentRole.Tables("q_belmemex_agent_role_list").Rows(0).Item("name") = RED_role.Tag(1).item(3) 'item(name))
                            Exit For
                        End If
                    Next
                    ' Marks the edited role row as unchanged before it is passed to
                    ' createAgentRole.
                    _dsAgentRole.AcceptChanges()

                    ' The stored role is removed first and the new one created second. If the
                    ' create fails, the original role is created again, and the result of that
                    ' restore is not checked. For example, if the remove succeeds and the create
                    ' fails, the original role is put back, default_ag_role_type_code returns to
                    ' the original code and the error is shown.
                    acceptedagentroletype = pdo.removeAgentRole(original_dsAgentRole)
                    If acceptedagentroletype Then
                        acceptedagentroletype = pdo.createAgentRole(_dsAgentRole, ui.activeSelection.site.site_code)
                        If Not acceptedagentroletype Then
                            pdo.createAgentRole(original_dsAgentRole, ui.activeSelection.site.site_code)
                        End If
                    End If
                    ' Covers a failed remove as well as a failed create, so after either failure
                    ' the agent row gets back the original code before EditBelmeMexAgent saves it.
                    If Not acceptedagentroletype Then
                        agent_datarow.Item("default_ag_role_type_code") = original_dsAgentRole.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code")
                        MessageBox.Show(MultiLang.Translate("The user's role could not be updated."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If
        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error occurred while editing the user's role."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "resize the items on the panels"

    Private Sub btnCommands_VisibleChanged(sender As Object, e As EventArgs)
        moveButtons()
    End Sub

    ''' <summary>
    ''' Lays out the visible buttons from the right edge of PanelButtons in the order Cancel, Apply,
    ''' OK, with 20 pixels before each; hidden buttons take no space. For example, with a width of
    ''' 400 and 75-pixel buttons, Cancel goes to 305, Apply to 210 and OK to 115.
    ''' </summary>
    Private Sub moveButtons()
        Dim btnArray As Button() = {btnCancel, btnApply, btnOK}
        Dim currentLeft As Integer = PanelButtons.Width
        Dim counter As Short
        For counter = 0 To btnArray.GetUpperBound(0)
            If btnArray(counter).Visible Then
                btnArray(counter).Left = currentLeft - 20 - btnArray(counter).Width
                btnArray(counter).Anchor = AnchorStyles.Right
                currentLeft = btnArray(counter).Left
            End If
        Next
    End Sub

#End Region

#Region "change events on panel details"

    ''' <summary>
    ''' Runs on every detail edit once the form is loaded. The validity result is stored but does
    ''' not gate the flag here; setButtonProperties applies its own cleared-name rule.
    ''' </summary>
    Private Sub agentInfo_Changed(sender As Object, e As EventArgs)
        If _isLoaded Then
            ValidateAgentInfo()
            accountchanged()
            setButtonProperties()

        End If

    End Sub

    ''' <summary>
    ''' Returns False when the display, first or last name is empty after trimming spaces. Only
    ''' spaces are trimmed, so a name made only of tabs counts as filled. If an exception occurs,
    ''' the result is False.
    ''' </summary>
    Private Function ValidateAgentInfo() As Boolean
        Try
            Dim agent_temp As Boolean = True
            If txtBoxDisplayName.Text.Trim(" ").Length = 0 Then
                agent_temp = False
            End If
            If txtBoxFirstName.Text.Trim(" ").Length = 0 Then
                agent_temp = False
            End If
            If txtBoxLastName.Text.Trim(" ").Length = 0 Then
                agent_temp = False
            End If

            _isAgentInfoValid = agent_temp
            ValidateAgentInfo = agent_temp

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error occurred while validating this account's information."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

#End Region

#Region "change events on panel account types"

    ''' <summary>
    ''' Fires both for the button losing the check and for the one gaining it. Either way,
    ''' AccountTypeChanged re-evaluates from the checked button.
    ''' </summary>
    Private Sub rdoButton_AccountTypes_checkedChanged(sender As Object, e As EventArgs)
        Try
            If _isLoaded Then
                AccountTypeChanged()
                setButtonProperties()
            End If
        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error occurred while modifying this account type."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Late-bound on sender, so it reads whichever control raised the event. OK returns focus to
    ''' the box for correction, and Cancel empties it; that TextChanged goes through
    ''' agentInfo_Changed like any other edit. An empty box is not checked.
    ''' </summary>
    Private Sub email_Leave(sender As Object, e As EventArgs)
        If sender.text.length > 0 Then
            If General.isEmailSyntaxValid(sender.text) = False Then
                If MessageBox.Show(MultiLang.TranslateFormat("The email address entered '{0}' is invalid.{1}Click OK to correct, Cancel to delete", sender.text, Environment.NewLine), MultiLang.Translate("Invalid Email"), MessageBoxButtons.OKCancel) = DialogResult.OK Then
                    sender.select()
                Else
                    sender.text = ""
                End If
            End If
        End If
    End Sub

#End Region

#Region "closing of the form"
    ''' <summary>
    ''' Performs the same registry removal as the cancel button, so closing the form by any path
    ''' drops the entry for this agent id.
    ''' </summary>
    Private Sub formEditBelmeMexAgent_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Dim frmEdit As formEditBelmeMexAgent
        For Each frmEdit In clsFormRef.frmEditAgent
            If frmEdit.formid.agentid = formid.agentid Then
                clsFormRef.frmEditAgent.Remove(frmEdit)
                Exit For
            End If

        Next

    End Sub
#End Region

#Region "tab functionality"
    ''' <summary>
    ''' Changes on the tab being left are evaluated before _selectedTab moves to the new tab, and
    ''' then the new tab's description panel is set up.
    ''' </summary>
    Private Sub tabcontrol_SelectedIndexchanged(sender As Object, e As EventArgs)
        Try
            checkforchanges()
            _selectedTab = TabControl1.SelectedIndex
            activatepanel()

        Catch ex As Exception
            DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' On the details tab, the change flag is recomputed only when all three names are filled; with
    ''' an empty name, the previous flag stays. The sites tab has no tracked changes.
    ''' </summary>
    Private Function checkforchanges() As Boolean
        Select Case _selectedTab
            Case 0
                If ValidateAgentInfo() Then accountchanged()
                setButtonProperties()

            Case 1
                AccountTypeChanged()
                setButtonProperties()

            Case 2
                Exit Function

        End Select
    End Function

    ''' <summary>
    ''' Compares each field with its Tag(1) baseline and stops at the first difference. The status
    ''' box counts as changed when its checked state does not match a baseline of "1" or "0".
    ''' Returns the flag it sets.
    ''' </summary>
    Private Function accountchanged() As Boolean
        Try
            _isAccountInfoChanged = False
            If Not txtBoxLogonID.Tag(1) = txtBoxLogonID.Text Then
                _isAccountInfoChanged = True
                accountchanged = _isAccountInfoChanged
                Exit Function
            End If

            If Not txtBoxFirstName.Tag(1) = txtBoxFirstName.Text Then
                _isAccountInfoChanged = True
                accountchanged = _isAccountInfoChanged
                Exit Function
            End If

            If Not txtBoxLastName.Tag(1) = txtBoxLastName.Text Then
                _isAccountInfoChanged = True
                accountchanged = _isAccountInfoChanged
                Exit Function
            End If

            If Not txtBoxEmail.Tag(1) = txtBoxEmail.Text Then
                _isAccountInfoChanged = True
                accountchanged = _isAccountInfoChanged
                Exit Function
            End If

            If Not txtBoxDescription.Tag(1) = txtBoxDescription.Text Then
                _isAccountInfoChanged = True
                accountchanged = _isAccountInfoChanged
                Exit Function
            End If

            If Not txtBoxTitle.Tag(1) = txtBoxTitle.Text Then
                _isAccountInfoChanged = True
                accountchanged = _isAccountInfoChanged
                Exit Function
            End If

            If Not txtBoxDisplayName.Tag(1) = txtBoxDisplayName.Text Then
                _isAccountInfoChanged = True
                accountchanged = _isAccountInfoChanged
                Exit Function
            End If

            If Not ((CheckBoxStatus.Tag(1) = "1" And CheckBoxStatus.Checked = True) Or
                (CheckBoxStatus.Tag(1) = "0" And CheckBoxStatus.Checked = False)) Then
                _isAccountInfoChanged = True
                accountchanged = _isAccountInfoChanged
                Exit Function
            End If

            accountchanged = _isAccountInfoChanged

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error occurred while changing this account."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Compares the checked radio's role type row with row 0 of _dsAgentRole on both the type code
    ''' and the db id. A match in both leaves the flag reset, and with no radio checked the flag
    ''' also stays False.
    ''' </summary>
    Private Function AccountTypeChanged() As Boolean
        Try
            _isAccountTypeChanged = False

            Dim RED_role As RadioButton
            For Each RED_role In _rdoAccountTypes
                If RED_role.Checked Then
                    If Not (_dsAgentRole.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_type_code") = RED_role.Tag(1).item("ag_role_type_code") And
                    _dsAgentRole.Tables("q_belmemex_agent_role_list").Rows(0).Item("ag_role_db_id") = RED_role.Tag(1).item("ag_role_db_id")) Then
                        _isAccountTypeChanged = True
                    End If
                    AccountTypeChanged = _isAccountTypeChanged
                    Exit Function
                End If
            Next

        Catch ex As Exception
            DisplayError(ex, "")

            MessageBox.Show(MultiLang.Translate("An error occurred while changing this account's type."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Clears the description box. The details and account-type tabs show the description panel,
    ''' with the account-type tab showing the checked role's text at once, and the sites tab hides
    ''' the panel.
    ''' </summary>
    Private Sub activatepanel()
        Try
            txtBoxItemDescription.Text = ""
            Select Case _selectedTab
                Case 0
                    PanelItemDescriptions.Visible = True
                Case 1
                    PanelItemDescriptions.Visible = True
                    Dim rdono As Short
                    For rdono = 0 To _rdoAccountTypes.GetUpperBound(0)
                        If _rdoAccountTypes(rdono).Checked Then Me.txtBoxItemDescription.Text = _rdoAccountTypes(rdono).Tag(0)
                    Next
                Case 2
                    PanelItemDescriptions.Visible = False

            End Select

        Catch ex As Exception
            DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Apply is enabled when either change flag is set and no required name has been cleared. For
    ''' example, a stored display name "Ann" edited to "" sets isNameCleared and disables Apply,
    ''' while a last name stored empty and still empty does not block saving an email change.
    ''' </summary>
    Private Sub setButtonProperties()
        Try
            ' A required name (display, first or last) that the user has emptied is not saved; one
            ' that was stored empty does not block other edits.
            Dim isNameCleared As Boolean = False
            For Each box As TextBox In {txtBoxDisplayName, txtBoxFirstName, txtBoxLastName}
                If box.Text.Trim(" ").Length = 0 And CStr(box.Tag(1)).Trim(" ").Length > 0 Then isNameCleared = True
            Next
            If (_isAccountTypeChanged Or _isAccountInfoChanged) And Not isNameCleared Then
                btnApply.Enabled = True
            Else
                btnApply.Enabled = False
            End If
        Catch ex As Exception
            DisplayError(ex, "")

        End Try

    End Sub

#End Region

#Region "windowsaccountlinked Checkbox functionality"

    ''' <summary>
    ''' Links or unlinks the account to a Windows logon after a confirmation whose default button is
    ''' No. Linking looks up the stored logon through activeDirectory.findUser, stores a salted hash
    ''' of the returned user guid in data_value, sets agent_creation_orig to "2" and marks the
    ''' account changed. Unlinking sets agent_creation_orig to "0". Either change is saved only
    ''' through Apply or OK.
    ''' </summary>
    Private Sub windowsAccountLinkedCB_Changed(sender As Object, e As EventArgs)
        If _isLoaded Then
            If accountLinkedtoWindowsAccountCB.Checked Then
                Dim accountLinkMessage = MessageBox.Show(MultiLang.Translate("Are you sure you want to link this account to the windows logon?"), MultiLang.Translate("Link Account"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If accountLinkMessage = DialogResult.Yes Then
                    Dim user_guid As String = ""
                    ' Looks up the logon from row 0 of table 0 as stored, not the text in the
                    ' logon box.
                    If activeDirectory.findUser(_dsBelmeMexAgent.Tables(0).Rows(0).Item("logon").ToString, user_guid) Then
                        addAgentHashInfoToBelmemexAgentDataSet(user_guid)
                        _dsBelmeMexAgent.Tables("q_belmemex_belmemex_agent").Rows(0).Item("agent_creation_orig") = "2"

                        _isAccountInfoChanged = True
                        setButtonProperties()

                    Else
                        ' _isLoaded is dropped while the box is reset, so the CheckedChanged
                        ' raised by the reset does not run this handler's prompts again.
                        _isLoaded = False
                        accountLinkedtoWindowsAccountCB.Checked = False
                        _isLoaded = True
                        MessageBox.Show(MultiLang.TranslateFormat("There is no existing Windows User with username '{0}'.{1}Please try again using the Import Interface", (_dsBelmeMexAgent.Tables(0).Rows(0).Item("logon").ToString.Trim), Environment.NewLine), MultiLang.Translate("No Account Found"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    _isLoaded = False
                    accountLinkedtoWindowsAccountCB.Checked = False
                    _isLoaded = True

                End If
            Else
                Dim accountUnlinkMessage = MessageBox.Show(MultiLang.Translate("Are you sure you want to unlink this account from the windows logon?"), MultiLang.Translate("Unlink Account"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If accountUnlinkMessage = DialogResult.Yes Then
                    'set the _isAccountInfoChanged to true
                    _isAccountInfoChanged = True
                    setButtonProperties()

                    'mark the account as no longer linked to a windows user (agent_creation_orig = 0)
                    _dsBelmeMexAgent.Tables("q_belmemex_belmemex_agent").Rows(0).Item("agent_creation_orig") = "0"

                Else
                    _isLoaded = False
                    accountLinkedtoWindowsAccountCB.Checked = True
                    _isLoaded = True

                End If
            End If
        End If
    End Sub
#End Region
#Region "dataset decoding"
    ''' <summary>
    ''' Decodes the stored fields of every row of table 0 in place. The password is Base64 text: it
    ''' is turned into bytes and passed to General.getEncodedXMLFile, whose output string replaces
    ''' it. The data_value bytes go through the same call into a text column that then replaces
    ''' data_value. A row that fails is skipped silently and keeps its password.
    ''' </summary>
    Private Sub decodeBelmemexAgentDataset()
        Try
            If Not _isBelmemexDSDecoded Then
                If General.isValidDataset(_dsBelmeMexAgent) Then
                    If _dsBelmeMexAgent.Tables(0).Rows.Count > 0 Then
                        Dim data_value_info_temp As String = ""

                        ' A separate string column is added because the original data_value column
                        ' holds bytes. It is renamed to data_value once the original column is
                        ' removed.
                        If Not _dsBelmeMexAgent.Tables(0).Columns.Contains("data_value_temp") Then
                            _dsBelmeMexAgent.Tables(0).Columns.Add("data_value_temp")
                        End If

                        For Each dRow As DataRow In _dsBelmeMexAgent.Tables(0).Rows
                            Try
                                If Not dRow("password") Is DBNull.Value Then
                                    Dim StrTempSQL = dRow("password")
                                    Dim Base64EncodedValue As String
                                    If Not StrTempSQL = "" Then

                                        ' Decode from Base 64 encoded string
                                        Dim success As Boolean
                                        Dim base64EncodedBytes As Byte() = System.Convert.FromBase64String(StrTempSQL)

                                        success = General.getEncodedXMLFile(base64EncodedBytes, Base64EncodedValue)


                                        If success Then
                                            'set the valued to the new value

                                            dRow("password") = Base64EncodedValue
                                        End If

                                    End If
                                End If

                                'decode dt.rows(0)("data_value")  (bytes)
                                If Not dRow("data_value") Is DBNull.Value Then
                                    data_value_info_temp = ""
                                    Dim Base64EncodedValue As Byte() = dRow("data_value")
                                    Dim success As Boolean


                                    success = General.getEncodedXMLFile(Base64EncodedValue, data_value_info_temp)

                                    If success Then
                                        'set the valued to the new value
                                        dRow("data_value_temp") = data_value_info_temp
                                    End If
                                End If

                            Catch ex As Exception
                                'nothing to do...
                            End Try
                        Next

                        ' After the column swap, a row whose data_value was null or failed to
                        ' decode has a null data_value.
                        If _dsBelmeMexAgent.Tables(0).Columns.Contains("data_value") Then
                            _dsBelmeMexAgent.Tables(0).Columns.Remove("data_value")
                        End If
                        If _dsBelmeMexAgent.Tables(0).Columns.Contains("data_value_temp") Then
                            _dsBelmeMexAgent.Tables(0).Columns("data_value_temp").ColumnName = "data_value"
                        End If

                    End If
                End If
            End If
            ' Set even when the dataset was invalid or empty, so decoding does not run again until
            ' EditBelmeMexAgent reloads the agent and clears the flag.
            _isBelmemexDSDecoded = True
        Catch ex As Exception
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Stores the Windows link in the agent's data_value XML: a salt and a hash of the Windows user
    ''' guid go into table windows_user_info as index_s and index_h. The salt size, hash length and
    ''' iteration count come from getHashVariables for this agent's uuid. Any error is swallowed,
    ''' and the caller still marks the account as linked.
    ''' </summary>
    Private Sub addAgentHashInfoToBelmemexAgentDataSet(windows_agent_guid As String)
        Try

            Dim belmemex_guid As String
            belmemex_guid = _dsBelmeMexAgent.Tables(0).Rows(0).Item("agent_uuid").ToString.Trim
            Dim index_variables As Integer
            Dim index_len As Integer
            Dim index_iter_count As Integer

            intetgratedHash.getHashVariables(belmemex_guid, index_variables, index_len, index_iter_count)

            Dim s_hash_index As String = intetgratedHash.GenerateSalt(index_variables)

            Dim h_hash_index As String = intetgratedHash.HashPassword(windows_agent_guid, s_hash_index, index_len, index_iter_count)

            ' Decoding first turns data_value into XML text that can be parsed below. The decoded
            ' flag then stops EditBelmeMexAgent from decoding the rewritten value again.
            decodeBelmemexAgentDataset()
            Dim data_info As New DataSet
            Dim newwinguserinfotable As New DataTable
            Dim addWinTable As Boolean = False
            Try
                ' An empty or unparsable data_value lands in the catch, which starts a new
                ' data_info dataset.
                data_info.ReadXml(New StringReader(_dsBelmeMexAgent.Tables(0).Rows(0).Item("data_value").ToString.Trim))
                If Not data_info.Tables.Contains("windows_user_info") Then
                    addWinTable = True
                End If
            Catch ex As Exception
                data_info = New DataSet("data_info")
                addWinTable = True
            End Try
            If addWinTable Then
                newwinguserinfotable = New DataTable("windows_user_info")
                newwinguserinfotable.Columns.Add("index_s")
                newwinguserinfotable.Columns.Add("index_h")
                data_info.Tables.Add(newwinguserinfotable)
                data_info.AcceptChanges()
            End If
            ' An existing first row is overwritten, so relinking replaces the previous salt and
            ' hash instead of adding a second row.
            If data_info.Tables("windows_user_info").Rows.Count > 0 Then
                data_info.Tables("windows_user_info").Rows(0).Item("index_s") = s_hash_index
                data_info.Tables("windows_user_info").Rows(0).Item("index_h") = h_hash_index
            Else
                Dim newrow = data_info.Tables("windows_user_info").NewRow
                newrow.Item("index_s") = s_hash_index
                newrow.Item("index_h") = h_hash_index
                data_info.Tables("windows_user_info").Rows.Add(newrow)
            End If
            ' GetXml writes the whole data_info dataset back as text, replacing data_value.
            _dsBelmeMexAgent.Tables(0).Rows(0).Item("data_value") = data_info.GetXml
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

End Class
End Namespace
