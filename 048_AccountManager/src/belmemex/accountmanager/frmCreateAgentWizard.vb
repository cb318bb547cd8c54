' Runs a three-panel wizard that creates a new account, either empty or pre-filled from an account
' being copied. The caller may set setdsBelmeMexAgentToCopy and then calls FormInitialize, which
' loads the templates and role types, builds the panels and, in copy mode, fills the fields and
' fetches the copied account's sites and groups. Panel 0 collects the account details and
' revalidates them on every edit into _isAgentInfoValid; Next moves on only after the logon is
' unique and the password passes its checks, and checking a role radio button sets
' _isAgentTypeValid so Create appears. Create writes the records through pdo in a fixed order,
' keeps the returned uuid, adds site or group membership and moves to panel 2, where Cancel reads
' Finish. Hover handlers show each control's Tag(0) help text, and any change in button visibility
' lays the buttons out again from the right.
Imports belmemex.util

Namespace belmemex.accountmanager
Public Class frmCreateAgentWizard
    Inherits clsAccountManagerUtil

#Region "Constructors"
    ''' <summary>
    ''' Every field text box and its label share one show handler and one clear handler. The Tag
    ''' arrays those handlers read are only set in InitPanels, so hovering before FormInitialize
    ''' shows nothing. The later handlers cover navigation, revalidation on text change, checks on
    ''' leaving the logon and email boxes, and button relayout whenever a button is shown or hidden.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' Add Eventhandler to description textbox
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
        AddHandler txtBoxPWord.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblPassword.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler txtBoxConfPWord.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblConfirmPassword.MouseEnter, AddressOf MouseEnter_showdescription

        ' Add Eventhandler to description textbox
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
        AddHandler txtBoxPWord.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblPassword.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler txtBoxConfPWord.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblConfirmPassword.MouseLeave, AddressOf mouseLeave_cleardescription

        AddHandler btnBack.Click, AddressOf btnback_click
        AddHandler btnNext.Click, AddressOf btnnext_click
        AddHandler btnCancel.Click, AddressOf btncancel_click
        AddHandler btnCreate.Click, AddressOf btnCreate_click
        ' Only these six boxes trigger revalidation; title, email and description edits do not
        ' change _isAgentInfoValid.
        AddHandler txtBoxLogonID.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxDisplayName.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxPWord.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxConfPWord.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxLastName.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxFirstName.TextChanged, AddressOf agentInfo_Changed
        ' These checks run when focus leaves the box, separately from the keystroke validation
        ' above, and can clear the box's text.
        AddHandler txtBoxEmail.Leave, AddressOf email_Leave
        AddHandler txtBoxLogonID.Leave, AddressOf logonID_Leave
        ' setButtonProperties changes Visible on these four buttons, and each change calls
        ' moveButtons, so the layout always follows the current set of visible buttons.
        AddHandler btnBack.VisibleChanged, AddressOf btnCommands_VisibleChanged
        AddHandler btnNext.VisibleChanged, AddressOf btnCommands_VisibleChanged
        AddHandler btnCreate.VisibleChanged, AddressOf btnCommands_VisibleChanged
        AddHandler btnCancel.VisibleChanged, AddressOf btnCommands_VisibleChanged

    End Sub

#End Region

#Region "Data Declarations"
    ''' <summary>
    ''' Holds the three panels at indexes 0 to 2; _selectedPanel indexes into it, and
    ''' GetUpperBound(0) is 2.
    ''' </summary>
    Private _panelArray(2) As Panel
    ''' <summary>
    ''' Filled by LoadAgentRoleTypes with one radio button per role type row; each Tag is a
    ''' two-element array holding the help text and the role type DataRow.
    ''' </summary>
    Private _rdoAccountTypes() As RadioButton
    ''' <summary>
    ''' Set by ValidateAgentInfo on each edit; setButtonProperties needs it True to show Next on
    ''' panel 0 and Create on panel 1.
    ''' </summary>
    Private _isAgentInfoValid As Boolean
    ''' <summary>
    ''' Set True by the first CheckedChanged of any role radio button and never set back to False in
    ''' this class.
    ''' </summary>
    Private _isAgentTypeValid As Boolean
    ''' <summary>
    ''' True only when a copy dataset was supplied; btnCreate_click then copies sites and groups
    ''' instead of adding the account to the current site.
    ''' </summary>
    Private _isCopy As Boolean
    ''' <summary>
    ''' Both this field and _agentUUID receive the new account's uuid in btnCreate_click; the copy
    ''' routines read this one, the site and group dialogs read _agentUUID.
    ''' </summary>
    Private _strNewBelmeMexAgentUUID As String
    Private _agentUUID As String
    ''' <summary>
    ''' Passed to getAgentRoleTypeList and written as ag_role_db_site in the new role row.
    ''' </summary>
    Private BELMEMEX_SITE_CODE As String = "000003F0066FD34F"
    ''' <summary>
    ''' Written as agent_db_site in the agent row built by FillAgentTemplate.
    ''' </summary>
    Private MIMOSA_SITE_CODE As String = "0000000000000000"
    ''' <summary>
    ''' Becomes the status column of the new account; copy mode replaces it with the copied
    ''' account's status.
    ''' </summary>
    Private _defaultStatus As Short = 1
    ''' <summary>
    ''' Index of the visible panel, from 0 to 2.
    ''' </summary>
    Private _selectedPanel As Integer

    ' Agent Copy - An agent is being copied if non-null
    Private _dsBelmeMexAgentToCopy As DataSet

    ' Sites and groups to clone/create
    Private _dsAgentOnSitesListToCopy As New DataSet
    ''' <summary>
    ''' Built by CopySite from pdo's template, one row per site of the copied account.
    ''' </summary>
    Private _dsAgentOnSitesTemplate As DataSet

    Private _dsAgentOnGroupListToCopy As New DataSet
    ''' <summary>
    ''' Built by CopyGroup, one row per group membership of the copied account.
    ''' </summary>
    Private _dsAgentOnGroupTemplate As DataSet

    ' Agent Information
    Private _dsAgentToCopy As New DataSet '  Strictly information from the DB
    Private _dsAgentTemplate As DataSet ' the "agent" tables clone for assignment

    ' Role information
    Private _dsAgentRoleTemplate As DataSet

    ''' <summary>
    ''' Reloaded and filtered on every duplicate-logon check, so the check always uses a fresh list.
    ''' </summary>
    Private _dsBelmeMexAgentList As New DataSet 'is used to get a list of logon ids

    Private _dsBelmeMexAgentTemplate As New DataSet
    Private _dsBelmeMexAgentOnSitesList As New DataSet
    Private _dsAgentList As New DataSet
    ''' <summary>
    ''' Replaced with a new empty DataSet before each create call; pdo.createBelmeMexAgent fills a
    ''' "keys" table whose first row's "value" column is the new uuid.
    ''' </summary>
    Private _dsNewBelmeMexAgentID As New DataSet
    ''' <summary>
    ''' The new account's list, read after creation; the site dialog and AddNewAgentToSite both take
    ''' their row from it.
    ''' </summary>
    Private _dsBelmeMexAgentSelection As New DataSet
    Private _dsRoleTypeList As DataSet
    Private _dsAgentRoleList As DataSet
    ''' <summary>
    ''' Replaced by getPasswordRequirements on every checkPW call that has a non-empty password.
    ''' </summary>
    Private _passwordMinReq As New Global.belmemex.util.passwordRequirements
    ''' <summary>
    ''' Role code of the copied account; zero when not copying, which leaves every role radio button
    ''' enabled.
    ''' </summary>
    Private _currentRoleID As Integer
#End Region

#Region "Form Declarations"
    Public formid As New clsFormId
    Public Class clsFormId
        Public NoIdentification As Byte
    End Class

#End Region


    ''' <summary>
    ''' Must be set before FormInitialize, since FormInitialize reads it to choose copy mode.
    ''' </summary>
    Public WriteOnly Property setdsBelmeMexAgentToCopy() As DataSet
        Set(value As DataSet)
            _dsBelmeMexAgentToCopy = value
        End Set
    End Property

#Region "Form Methods"
    ''' <summary>
    ''' Order matters here: _currentRoleID must be known before InitPanels, because
    ''' LoadAgentRoleTypes uses it to disable role buttons. The copied details are loaded after
    ''' InitPanels, because InitPanels clears every text box and creates the radio buttons the copy
    ''' step checks.
    ''' </summary>
    Public Sub FormInitialize()
        Try
            _dsBelmeMexAgentTemplate = pdo.getBelmeMexAgentTemplate()
            _dsAgentList = pdo.getAgentlist()
            _dsAgentList = filterDeletedAgents(_dsAgentList)

            'Fill agent info panel with default values
            'and populate the agent group membership

            If _dsBelmeMexAgentToCopy IsNot Nothing Then
                ' Reads row 0 of the copied account; an empty table raises here and the displayed
                ' error ends initialisation before the panels are built.
                _currentRoleID = _dsBelmeMexAgentToCopy.Tables("q_belmemex_belmemex_agent").Rows(0).Item("ag_role_type_code")
            End If

            InitPanels()

            ' determine if the form is copy an agent
            If _dsBelmeMexAgentToCopy IsNot Nothing Then
                _isCopy = True
                getBelmeMexAgentCopiedInformation()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills panel 0 from the first row of the copied account, leaving the logon box empty so a new
    ''' logon must be typed. Setting each wired text box fires agentInfo_Changed, so validity is
    ''' recomputed as the fields fill. Any exception ends the method at that point, leaving the
    ''' later fields and lists unloaded.
    ''' </summary>
    Private Sub getBelmeMexAgentCopiedInformation()
        Dim r As DataRow
        Try
            r = _dsBelmeMexAgentToCopy.Tables("q_belmemex_belmemex_agent").Rows(0)

            ' The current user role ID, can only create agents of a lesser or equal role
            _currentRoleID = _dsBelmeMexAgentToCopy.Tables("q_belmemex_belmemex_agent").Rows(0).Item("ag_role_type_code")

            txtBoxFirstName.Text = getRowString(r, "first_name")
            txtBoxLastName.Text = getRowString(r, "last_name")

            ' Both password boxes receive the same value, so the confirmation check passes until
            ' the user edits one of them.
            txtBoxPWord.Text = getRowString(r, "password")
            txtBoxConfPWord.Text = getRowString(r, "password")
            txtBoxEmail.Text = getRowString(r, "email")
            txtBoxDescription.Text = getRowString(r, "description")
            txtBoxTitle.Text = getRowString(r, "title")
            txtBoxDisplayName.Text = getRowString(r, "alias")
            ' The status string is converted implicitly to Short; a non-numeric value raises and
            ' stops the remaining copy steps.
            _defaultStatus = getRowString(r, "status")
            Dim rdo As RadioButton
            ' Picks the radio button whose Tag(1) role row has the same ag_role_type_code as the
            ' copied account. Checking it fires rdoButton_AccountTypes_checkedChanged, which sets
            ' _isAgentTypeValid.
            For Each rdo In _rdoAccountTypes
                If r("ag_role_type_code") = rdo.Tag(1)("ag_role_type_code") Then
                    rdo.Checked = True
                    Exit For
                End If
            Next

            ' Grab the selected Agent information from the db
            ' Used to determine the type of account if any
            _dsAgentToCopy = pdo.getAgentList(, , r.Item("agent_uuid").ToString)

            _dsAgentOnSitesListToCopy = pdo.getAgentOnSiteList(, , r.Item("agent_uuid").ToString)

            '' use account info from Activeperson
            If ASI.dsAgentOnGroupList Is Nothing Then
                _dsAgentOnGroupListToCopy = pdo.getAgentOnGroupList(, , r.Item("agent_uuid").ToString)
            Else
                _dsAgentOnGroupListToCopy = ASI.dsAgentOnGroupList
            End If

            _dsAgentRoleList = pdo.getAgentRoleList("", r.Item("agent_uuid").ToString)

        Catch ex As Exception
        End Try
    End Sub

#Region "New Account Form initialization"
    ''' <summary>
    ''' Hides every panel and clears every field. Each text box and its label get the same
    ''' one-element Tag holding the help text. It then builds the role buttons and shows panel 0.
    ''' </summary>
    Private Sub InitPanels()
        Dim originalTag(0) As Object
        Try
            _panelArray(0) = PanelAgentInformation
            _panelArray(1) = PanelAccountTypes
            _panelArray(2) = PanelAssignSites
            _selectedPanel = 0
            Dim index As Short
            For index = 0 To _panelArray.GetUpperBound(0)
                _panelArray(index).Visible = False
            Next
            txtBoxLogonID.Text = String.Empty
            ' ReDim creates a fresh array each time; without it every control would share one
            ' array and all of them would show the last help text assigned.
            ReDim originalTag(0)
            originalTag(0) = tempSubUntilItGetsIntoResourceFile("LogonID")
            txtBoxLogonID.Tag = originalTag
            ' The label holds the same array object as its box, so hovering over either one shows
            ' the same text.
            lblLogonID.Tag = txtBoxLogonID.Tag

            txtBoxDisplayName.Text = String.Empty
            ReDim originalTag(0)
            originalTag(0) = tempSubUntilItGetsIntoResourceFile("DisplayName")
            txtBoxDisplayName.Tag = originalTag
            lblDisplayName.Tag = txtBoxDisplayName.Tag

            txtBoxPWord.Text = String.Empty
            ReDim originalTag(0)
            originalTag(0) = tempSubUntilItGetsIntoResourceFile("Password")
            txtBoxPWord.Tag = originalTag
            lblPassword.Tag = txtBoxPWord.Tag

            txtBoxConfPWord.Text = String.Empty
            ReDim originalTag(0)
            originalTag(0) = tempSubUntilItGetsIntoResourceFile("PasswordConfirm")
            txtBoxConfPWord.Tag = originalTag
            lblConfirmPassword.Tag = txtBoxConfPWord.Tag

            txtBoxTitle.Text = String.Empty
            ReDim originalTag(0)
            originalTag(0) = tempSubUntilItGetsIntoResourceFile("Title")
            txtBoxTitle.Tag = originalTag
            lblTitle.Tag = txtBoxTitle.Tag

            txtBoxFirstName.Text = String.Empty
            ReDim originalTag(0)
            originalTag(0) = tempSubUntilItGetsIntoResourceFile("FirstName")
            txtBoxFirstName.Tag = originalTag
            lblFirstName.Tag = txtBoxFirstName.Tag

            txtBoxLastName.Text = String.Empty
            ReDim originalTag(0)
            originalTag(0) = tempSubUntilItGetsIntoResourceFile("LastName")
            txtBoxLastName.Tag = originalTag
            lblLastName.Tag = txtBoxLastName.Tag

            txtBoxEmail.Text = String.Empty
            ReDim originalTag(0)
            originalTag(0) = tempSubUntilItGetsIntoResourceFile("Email")
            txtBoxEmail.Tag = originalTag
            lblEmail.Tag = txtBoxEmail.Tag

            txtBoxDescription.Text = String.Empty
            ReDim originalTag(0)
            originalTag(0) = tempSubUntilItGetsIntoResourceFile("Description")
            txtBoxDescription.Tag = originalTag
            lblDescription.Tag = txtBoxDescription.Tag

            txtBoxItemDescription.Text = String.Empty

            ' Must run before activatepanel, which loops over _rdoAccountTypes.
            LoadAgentRoleTypes()
            btnAddToGroup.Enabled = True
            lblAddToGroup.Enabled = True
            ' _selectedPanel was set to 0 above, so this shows the agent information panel and
            ' sets the buttons for it.
            activatepanel()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates one radio button per row of the role type list and stacks them vertically inside
    ''' PanelAccountTypes. Each button's Tag carries its help text and its source row, which the
    ''' role and agent row builders read later.
    ''' </summary>
    Private Sub LoadAgentRoleTypes()
        Dim i As Short
        Dim rdoButtonArray As New ArrayList()
        Try

            _dsRoleTypeList = pdo.getAgentRoleTypeList(BELMEMEX_SITE_CODE)

            For i = 0 To _dsRoleTypeList.Tables("q_belmemex_agent_role_type_list").Rows.Count - 1
                Dim row As DataRow
                row = _dsRoleTypeList.Tables("q_belmemex_agent_role_type_list").Rows.Item(i)
                Dim rdoAccountType As New RadioButton
                rdoAccountType.Width = 100
                rdoAccountType.Text = MultiLang.Translate(row.Item("role_name"))
                Dim originalTag(1) As Object
                ' The key is "AgentType" plus the role code; for example, code 2 gives
                ' "AgentType2". Codes outside 0 to 3 fall to Case Else and get no help text of
                ' their own.
                originalTag(0) = tempSubUntilItGetsIntoResourceFile("AgentType" & row.Item("ag_role_type_code"))
                originalTag(1) = _dsRoleTypeList.Tables("q_belmemex_agent_role_type_list").Rows(i)
                rdoAccountType.Tag = originalTag
                PanelAccountTypes.Controls.Add(rdoAccountType)
                rdoAccountType.Width = 200
                rdoAccountType.Left = 55
                ' Stacks the buttons by index; with a button height of 24, the third button (i =
                ' 2) sits at 60 + 2 * 24 = 108.
                rdoAccountType.Top = 60 + i * (rdoAccountType.Height)
                Dim _dsBELMEMEXMemberInfor As DataSet = pdo.getBelmeMexAgentList(ui.activeselection.agent.agent_uuid)
                AddHandler rdoAccountType.CheckedChanged, AddressOf rdoButton_AccountTypes_checkedChanged
                AddHandler rdoAccountType.MouseLeave, AddressOf mouseLeave_cleardescription
                AddHandler rdoAccountType.MouseEnter, AddressOf MouseEnter_showdescription
                rdoButtonArray.Add(rdoAccountType)

                ' Disable typing if global admin and rolecode is lesser
                Dim hideItems As Boolean = ASI.hasGlobalAdmin And _currentRoleID <> 0 And row.Item("ag_role_type_code") <= _currentRoleID
                If hideItems Then
                    rdoAccountType.Enabled = False
                End If

            Next
            ' With no role rows this ReDim gives an empty array, so the later loops over
            ' _rdoAccountTypes run zero times.
            ReDim _rdoAccountTypes(rdoButtonArray.Count - 1)
            For i = 0 To _rdoAccountTypes.Length - 1
                _rdoAccountTypes(i) = rdoButtonArray.Item(i)
            Next

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Maps a field or role key to its help text. Each line is translated separately, and the
    ''' joined text is passed through MultiLang.Translate once more before it is returned.
    ''' </summary>
    Private Function tempSubUntilItGetsIntoResourceFile(ByVal item_name As String) As String
        Dim item_description As String = ""

        Select Case item_name
            Case "LogonID"
                item_description = MultiLang.Translate("The Logon Id must be unique and be between 3 and 20 characters long")
            Case "DisplayName"
                item_description = MultiLang.Translate("Appears wherever the account information is displayed.") & StringUtil.NewLine(2) & vbTab & MultiLang.Translate("ie) Data history, Notes, Reports....")
            Case "Password"
                ' The minimum shown here matches the password minimum that ValidateAgentInfo
                ' enforces.
                item_description = MultiLang.Translate("Must be at least 5 characters long")
            Case "PasswordConfirm"
                item_description = MultiLang.Translate("Type the password to confirm")

            Case "Title"
                item_description = MultiLang.Translate("The account's company title or position with the company")
            Case "FirstName"
                item_description = MultiLang.Translate("The account's first name")
            Case "LastName"
                item_description = MultiLang.Translate("The account's last name")
            Case "Email"
                item_description = MultiLang.Translate("The account's email address")
            Case "Description"
                item_description = MultiLang.Translate("A general description of the new account.")

            Case "AgentType0"
                item_description = MultiLang.Translate("The Global Administrator account by default administrates over all sites.")
                item_description &= vbNewLine & MultiLang.Translate("Creation of a Global Administrator will restrict access of ")
                item_description &= vbNewLine & MultiLang.Translate("Administrators to their assigned sites.")

            Case "AgentType1"
                item_description = MultiLang.Translate("With an Administrator account, access is granted to the Account Manager")
                item_description &= vbNewLine & MultiLang.Translate("and MCEGold rights of any group this account is assigned to")

            Case "AgentType2"
                item_description = MultiLang.Translate("With a User account, no access is given to Account Manager")
                item_description &= vbNewLine & MultiLang.Translate("and is granted MCEGold rights of any group this account is assigned to")

            Case "AgentType3"
                item_description = MultiLang.Translate("With a Guest account, no access is given to Account Manager")
                item_description &= vbNewLine & MultiLang.Translate("The Guest account is typically used to perform limited application tasks by outside individuals")
                item_description &= vbNewLine & MultiLang.Translate("The Guest rights are usually greatly limited ")
            Case Else
                'nothing to do here
        End Select

        Return MultiLang.Translate(item_description)
    End Function

#End Region

    ''' <summary>
    ''' Shows only the selected panel, docked to fill, and keeps the description box in front of it.
    ''' On panel 1 the box shows the checked role's text, and on panel 2 the box is hidden. The
    ''' button state is refreshed last.
    ''' </summary>
    Private Sub activatepanel()
        Dim index As Short
        For index = 0 To _panelArray.GetUpperBound(0)
            If index = _selectedPanel Then
                _panelArray(index).Visible = True
                _panelArray(index).Dock = DockStyle.Fill
                _panelArray(index).BringToFront()
                txtBoxItemDescription.BringToFront()
            Else
                _panelArray(index).Visible = False
            End If
        Next
        Select Case _selectedPanel
            ' Panel 0 leaves the description box's visibility as the previous panel set it.
            Case 0
            Case 1
                txtBoxItemDescription.Visible = True
                For index = 0 To _rdoAccountTypes.GetUpperBound(0)
                    If _rdoAccountTypes(index).Checked Then
                        txtBoxItemDescription.Text = _rdoAccountTypes(index).Tag(0)
                    End If
                Next
            Case 2
                txtBoxItemDescription.Visible = False
        End Select
        setButtonProperties()
    End Sub

#Region "Eventhandlers for description"
    ''' <summary>
    ''' Controls whose Tag is not an indexable array raise here, and the description is left
    ''' unchanged.
    ''' </summary>
    Private Sub MouseEnter_showdescription(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            txtBoxItemDescription.Text = CStr(sender.tag(0))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' On the role panel the description falls back to the checked role's text instead of staying
    ''' empty.
    ''' </summary>
    Private Sub mouseLeave_cleardescription(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            txtBoxItemDescription.Text = ""
            If _selectedPanel = 1 Then
                Dim index As Short
                For index = 0 To _rdoAccountTypes.GetUpperBound(0)
                    If _rdoAccountTypes(index).Checked Then
                        txtBoxItemDescription.Text = _rdoAccountTypes(index).Tag(0)
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "create form methods"

    ''' <summary>
    ''' Only panel 0 can show Next, so only these checks gate the move to panel 1. The password is
    ''' checked only when the logon is free, and each check shows its own message box. On failure
    ''' the offending field is selected and Create is hidden.
    ''' </summary>
    Private Sub btnnext_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If _selectedPanel = 0 Then
                If checkForDuplicateLogonID() = False Then
                    txtBoxLogonID.Select()
                    txtBoxLogonID.SelectAll()
                    btnCreate.Visible = False
                    Exit Sub
                ElseIf checkPW() = False Then
                    txtBoxPWord.Select()
                    txtBoxPWord.SelectAll()
                    btnCreate.Visible = False
                    Exit Sub
                End If
            End If
            ' buttonValid returns True unless it raises, so the step forward depends only on the
            ' checks above.
            If buttonValid(MultiLang.Translate("next")) Then _selectedPanel = _selectedPanel + 1
            activatepanel()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Back is visible only on panel 1, so this returns from the role panel to the agent panel.
    ''' </summary>
    Private Sub btnback_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If buttonValid(MultiLang.Translate("back")) Then _selectedPanel = _selectedPanel - 1
            activatepanel()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the one role row for the new account. The role row takes its site from ASI.sSiteCode,
    ''' or from the copied agent row when exactly one exists, and otherwise uses an empty string.
    ''' Its uuid comes from the keys table, and its role code and name come from the checked radio
    ''' button's row.
    ''' </summary>
    Private Sub fillAgentRoleTemplate()
        Try
            _dsAgentRoleTemplate = pdo.getAgentRoleTemplate()
            If _dsAgentRoleTemplate Is Nothing Then Exit Sub
            Dim dt As DataTable = _dsAgentRoleTemplate.Tables("q_belmemex_agent_role_list")
            Dim dr As DataRow = dt.NewRow()
            Dim org_agent_site As String = ""
            ' may not need to put in the logic below, turns out if 
            ' the PDTMSelectionInfo.Agent.Site_code
            ' is set correctly you can just put it in without the 
            ' if statement below
            Try
                ' Precedence: ASI.sSiteCode wins; the copied agent's site is used only when
                ' sSiteCode is Nothing.
                If ASI.sSiteCode Is Nothing Then
                    If _dsAgentToCopy IsNot Nothing Then
                        If _dsAgentToCopy.Tables("q_belmemex_agent_list").Rows.Count = 1 Then
                            org_agent_site = CStr(_dsAgentToCopy.Tables("q_belmemex_agent_list").Rows(0).Item("org_agent_site"))
                        End If
                    End If
                Else
                    org_agent_site = ASI.sSiteCode
                End If
            Catch ex As Exception
                ' Any failure while reading the site, such as a DBNull cast, leaves an empty site
                ' code.
                org_agent_site = ""
            End Try
            dr("org_agent_site") = org_agent_site
            dr("agent_uuid") = _dsNewBelmeMexAgentID.Tables("keys").Rows(0).Item("value").ToString
            dr("ag_role_db_site") = BELMEMEX_SITE_CODE
            dr("ag_role_db_id") = "0"
            Dim rdo As RadioButton
            For Each rdo In _rdoAccountTypes
                If rdo.Checked Then
                    dr("ag_role_type_code") = rdo.Tag(1).item("ag_role_type_code")
                    ' The name is taken by column position, from the fourth column of the role
                    ' type row.
                    dr("name") = rdo.Tag(1).item(3)
                    Exit For
                End If
            Next
            dt.Rows.Add(dr)
            ' AcceptChanges leaves this added row in the Unchanged state before the template is
            ' handed to pdo.createAgentRole.
            _dsAgentRoleTemplate.AcceptChanges()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' In copy mode, gives the new account the copied account's sites and groups. Sites are created
    ''' first, then the new account's site list is re-read into _dsBelmeMexAgentOnSitesList. Groups
    ''' are copied whether or not the site copy succeeded.
    ''' </summary>
    Private Sub copySitesAndGroupsToNewAccount()
        Dim result As Boolean
        Try
            _dsAgentList = pdo.getAgentList()
            _dsAgentList = filterDeletedAgents(_dsAgentList)
            ' True when the filtered agent list has any row; this does not look at the copied
            ' account's sites, which CopySite checks itself.
            result = _dsAgentList.Tables("q_belmemex_agent_list").Rows.Count > 0

            ' only add copy the Site information if we have Site information from the copied account
            If result = True Then
                result = CopySite()
                If result = True Then ' if the Sites were copied and filled then copy over the template
                    pdo.createAgentOnSite(_dsAgentOnSitesTemplate, ui.activeSelection.site.site_code)
                    ' get information to use in copy group
                    _dsBelmeMexAgentOnSitesList = pdo.getAgentOnSiteList(, , _strNewBelmeMexAgentUUID)
                End If
                result = CopyGroup()
                If result = True Then
                    ' if the groups were copied and filled then copy over the template
                    pdo.createAgentOnGroup(_dsAgentOnGroupTemplate, ui.activeSelection.site.site_code)
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds an agent row from the copied account's values, using the new uuid and the trimmed
    ''' display name. It returns False when there is no template or no source row, and also when an
    ''' exception ends the Try.
    ''' </summary>
    Private Function copyAgent() As Boolean
        Try
            _dsAgentTemplate = pdo.getAgentTemplate()
            If _dsAgentTemplate Is Nothing Then Return False
            If _dsAgentToCopy.Tables("q_belmemex_agent_list").Rows.Count = 0 Then Return False

            Dim dr As DataRow
            dr = _dsAgentToCopy.Tables("q_belmemex_agent_list").Rows(0)

            Dim new_dr As DataRow
            new_dr = _dsAgentTemplate.Tables("q_belmemex_agent_list").NewRow()
            new_dr.Item("org_agent_site") = dr.Item("org_agent_site")
            new_dr.Item("agent_uuid") = _strNewBelmeMexAgentUUID
            new_dr.Item("agent_db_site") = dr.Item("agent_db_site")
            new_dr.Item("agent_db_id") = dr.Item("agent_db_id")
            new_dr.Item("agent_type_code") = dr.Item("agent_type_code")
            new_dr.Item("lc_status") = dr.Item("lc_status")
            new_dr.Item("rstat_type_code") = dr.Item("rstat_type_code")
            new_dr.Item("agent_type_name") = dr.Item("agent_type_name")
            ' agent information
            new_dr.Item("name") = txtBoxDisplayName.Text.Trim(" ")
            ' This replaces the agent_type_code copied above, so the row always carries "3", the
            ' same value FillAgentTemplate writes.
            new_dr.Item("agent_type_code") = "3"
            _dsAgentTemplate.Tables("q_belmemex_agent_list").Rows.Add(new_dr)

            If _dsAgentTemplate.Tables("q_belmemex_agent_list").Rows.Count > 0 Then
                Return True
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Adds one template row per group membership of the copied account. The personal fields come
    ''' from the text boxes, and the group fields come from the source row. For example, a copied
    ''' account in two groups yields two rows. It returns False when there is no template or no
    ''' source rows; errors are displayed and also return False.
    ''' </summary>
    Private Function CopyGroup() As Boolean
        Dim newDr As DataRow
        Dim dr As DataRow = Nothing

        Try
            _dsAgentOnGroupTemplate = pdo.getAgentOnGroupTemplate()
            If _dsAgentOnGroupTemplate Is Nothing Then
                Return False
            End If

            ' If the group list has no such table, as with the empty DataSet the field starts
            ' with, Tables returns Nothing and this line raises into the Catch.
            If _dsAgentOnGroupListToCopy.Tables("q_belmemex_agent_on_group").Rows.Count = 0 Then
                Return False
            End If
            For Each dr In _dsAgentOnGroupListToCopy.Tables("q_belmemex_agent_on_group").Rows
                newDr = _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").NewRow
                'sets the newdr attributes from the returned dr
                'setting the agent uuid to the new belmemex agent
                'uuid will not copy over the retrieved uuid
                newDr.Item("agent_uuid") = _strNewBelmeMexAgentUUID
                ' Trim(" ") strips only spaces, whereas the validation uses Trim(), which also
                ' removes tabs and other white space.
                newDr.Item("first_name") = txtBoxFirstName.Text.Trim(" ")
                newDr.Item("last_name") = txtBoxLastName.Text.Trim(" ")
                newDr.Item("logon") = txtBoxLogonID.Text.Trim(" ")
                newDr.Item("agent_group_id") = dr.Item("agent_group_id")
                newDr.Item("agent_group_name") = dr.Item("agent_group_name")
                newDr.Item("org_agent_site") = dr.Item("org_agent_site")
                newDr.Item("belmemex_agent_group_type_id") = dr.Item("belmemex_agent_group_type_id")
                newDr.Item("agent_group_type_name") = dr.Item("agent_group_type_name")
                newDr.Item("group_description") = dr.Item("group_description")
                newDr.Item("rights") = dr.Item("rights")
                _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").Rows.Add(newDr)
            Next
            If _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").Rows.Count > 0 Then
                Return True
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Mirrors CopyGroup for site membership: one template row per site of the copied account, with
    ''' the new uuid and the typed names and logon. It returns False when the template is missing,
    ''' when there are no source rows, or on error.
    ''' </summary>
    Private Function CopySite() As Boolean
        Dim newDr As DataRow
        Dim dr As DataRow
        Try
            _dsAgentOnSitesTemplate = pdo.getAgentOnSiteTemplate()
            If _dsAgentOnSitesTemplate Is Nothing Then
                Return False
            End If
            If _dsAgentOnSitesListToCopy.Tables("q_belmemex_agent_on_site_list").Rows.Count = 0 Then
                Return False
            End If
            For Each dr In _dsAgentOnSitesListToCopy.Tables("q_belmemex_agent_on_site_list").Rows
                newDr = _dsAgentOnSitesTemplate.Tables("q_belmemex_agent_on_site_list").NewRow
                'sets the newdr attributes from the returned dr
                'setting the agent uuid to the new belmemex agent
                'uuid will not copy over the retrieved uuid
                newDr.Item("agent_uuid") = _strNewBelmeMexAgentUUID
                newDr.Item("first_name") = txtBoxFirstName.Text.Trim(" ")
                newDr.Item("last_name") = txtBoxLastName.Text.Trim(" ")
                newDr.Item("logon") = txtBoxLogonID.Text.Trim(" ")
                newDr.Item("org_agent_site") = dr.Item("org_agent_site")
                newDr.Item("lc_status") = dr.Item("lc_status")
                newDr.Item("site_code") = dr.Item("site_code")
                newDr.Item("user_tag_ident") = dr.Item("user_tag_ident")
                _dsAgentOnSitesTemplate.Tables("q_belmemex_agent_on_site_list").Rows.Add(newDr)
            Next
            If _dsAgentOnSitesTemplate.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
                Return True
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Serves as both Cancel and, on panel 2, Finish, since setButtonProperties only changes the
    ''' caption.
    ''' </summary>
    Private Sub btncancel_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the site assignment dialog modally for the new account, then re-reads that account's
    ''' sites using the uuid in the keys table. The group controls are enabled when at least one
    ''' site exists. Before Create succeeds, the keys table is absent, so the re-read raises and the
    ''' handler ends after the dialog closes.
    ''' </summary>
    Private Sub AddSites_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddToSites.Click
        Dim dr() As DataRow
        Try
            Dim frmagntonste As New FormAgentOnSite
            frmagntonste.setdsBelmeMexAgentList = _dsBelmeMexAgentSelection
            frmagntonste.FormInitialize(False)
            frmagntonste.StartPosition = FormStartPosition.CenterScreen
            frmagntonste.TopMost = True
            frmagntonste.ShowDialog()
            frmagntonste = Nothing

            dr = _dsNewBelmeMexAgentID.Tables("keys").Select
            _dsBelmeMexAgentOnSitesList = pdo.getAgentOnSiteList(, , dr(0).Item("value"))
            If _dsBelmeMexAgentOnSitesList.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
                btnAddToGroup.Enabled = True
                lblAddToGroup.Enabled = True
            Else
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Passes _agentUUID, which is Nothing until Create has succeeded.
    ''' </summary>
    Private Sub AddGroups_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddToGroup.Click
        Try
            Dim agntInGroup As New FormAgentOnGroup
            agntInGroup.agentID = _agentUUID
            agntInGroup.FormInitialize()
            agntInGroup.StartPosition = FormStartPosition.CenterScreen
            agntInGroup.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Both cases are empty, so the function returns True for any name; it returns False only if an
    ''' exception occurs first. The cases compare against the same translated words the callers pass
    ''' in.
    ''' </summary>
    Private Function buttonValid(ByVal item_name As String) As Boolean
        'Used to check if the button click event can be performed
        Try
            Select Case item_name
                Case MultiLang.Translate("next")

                Case MultiLang.Translate("back")

            End Select
            Return True
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Next is visible only on panel 0 while the agent information is valid, and Back only on panel
    ''' 1. Create appears only on panel 1 once both validity flags are set. Example: panel 0 with
    ''' valid fields shows Next and Cancel; panel 2 shows only Cancel, captioned Finish.
    ''' </summary>
    Private Sub setButtonProperties()
        Try
            If _selectedPanel = _panelArray.GetUpperBound(0) Or (_selectedPanel = 0 And _isAgentInfoValid = False) Or _selectedPanel = 1 Or _selectedPanel = 2 Then
                btnNext.Visible = False
            Else
                btnNext.Visible = True
            End If
            If _selectedPanel = 0 Or _selectedPanel = 2 Then
                btnBack.Visible = False
            Else
                btnBack.Visible = True
            End If

            If _isAgentInfoValid = True And _isAgentTypeValid = True And _selectedPanel = 1 Then
                btnCreate.Visible = True
            Else
                btnCreate.Visible = False
            End If
            If _selectedPanel = 2 Then
                btnCancel.Text = MultiLang.Translate("Finish")
            Else
                btnCancel.Text = MultiLang.Translate("Cancel")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the new account to the currently selected site. It finds the account's row in
    ''' _dsBelmeMexAgentSelection by uuid and builds one site row from it, with ASI.sSiteCode as
    ''' both org and site code. If no row matches, dr(0) raises and no site row is created.
    ''' </summary>
    Private Sub AddNewAgentToSite()
        Try
            Dim dr() As DataRow
            Dim _dsNewAgentOnSiteList As DataSet
            Dim newSiteDr As DataRow

            dr = _dsBelmeMexAgentSelection.Tables("q_belmemex_belmemex_agent").Select("agent_uuid='" & _agentUUID & "'")

            _dsNewAgentOnSiteList = pdo.getAgentOnSiteTemplate()
            Dim dt As DataTable = _dsNewAgentOnSiteList.Tables("q_belmemex_agent_on_site_list")
            newSiteDr = dt.NewRow
            newSiteDr.Item("agent_uuid") = dr(0).Item("agent_uuid").ToString
            newSiteDr.Item("first_name") = dr(0).Item("first_name")
            newSiteDr.Item("last_name") = dr(0).Item("last_name")
            newSiteDr.Item("logon") = dr(0).Item("logon")
            newSiteDr.Item("org_agent_site") = ASI.sSiteCode
            newSiteDr.Item("site_code") = ASI.sSiteCode
            newSiteDr.Item("lc_status") = 1
            dt.Rows.Add(newSiteDr)
            pdo.createAgentOnSite(_dsNewAgentOnSiteList, ui.activeSelection.site.site_code)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the agent row for the new account. The name is the trimmed logon ID, while copyAgent
    ''' uses the display name. The uuid comes from the keys table, and the site uses the same
    ''' precedence as fillAgentRoleTemplate.
    ''' </summary>
    Private Sub FillAgentTemplate()
        Try
            _dsAgentTemplate = pdo.getAgentTemplate()
            If _dsAgentTemplate Is Nothing Then Exit Sub
            ' This passes once FillBELMEMEXAgentTemplate has added its row; with an empty table no
            ' agent row is built and createAgent receives an empty template.
            If _dsBelmeMexAgentTemplate.Tables("q_belmemex_belmemex_agent").Rows.Count = 0 Then Exit Sub
            Dim dr As DataRow = _dsBelmeMexAgentTemplate.Tables("q_belmemex_belmemex_agent").Rows(0)

            Dim new_dr As DataRow
            new_dr = _dsAgentTemplate.Tables("q_belmemex_agent_list").NewRow()

            ' may not need this below...
            Dim org_agent_site As String = ""
            Try
                If ASI.sSiteCode Is Nothing Then
                    If _dsAgentToCopy IsNot Nothing Then
                        If _dsAgentToCopy.Tables("q_belmemex_agent_list").Rows.Count = 1 Then
                            org_agent_site = CStr(_dsAgentToCopy.Tables("q_belmemex_agent_list").Rows(0).Item("org_agent_site"))
                        End If
                    End If
                Else
                    org_agent_site = ASI.sSiteCode
                End If
            Catch ex As Exception
                org_agent_site = ""
            End Try
            new_dr.Item("org_agent_site") = org_agent_site
            new_dr.Item("agent_uuid") = _dsNewBelmeMexAgentID.Tables("keys").Rows(0).Item("value").ToString
            new_dr.Item("agent_db_site") = MIMOSA_SITE_CODE
            new_dr.Item("agent_db_id") = "1"
            new_dr.Item("name") = txtBoxLogonID.Text.Trim(" ")
            new_dr.Item("rstat_type_code") = "1"
            new_dr.Item("lc_status") = "1"
            new_dr.Item("agent_type_code") = "3"
            _dsAgentTemplate.Tables("q_belmemex_agent_list").Rows.Add(new_dr)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the template and adds one row from the raw, untrimmed field text. The role code
    ''' comes from the checked radio button; if none is checked, the column is left unset. The
    ''' status column takes _defaultStatus.
    ''' </summary>
    Private Sub FillBELMEMEXAgentTemplate()
        Try
            _dsBelmeMexAgentTemplate = pdo.getBelmeMexAgentTemplate()
            Dim dt As DataTable = _dsBelmeMexAgentTemplate.Tables("q_belmemex_belmemex_agent")
            Dim dr As DataRow = dt.NewRow()

            dr("first_name") = Me.txtBoxFirstName.Text
            dr("last_name") = Me.txtBoxLastName.Text
            dr("logon") = Me.txtBoxLogonID.Text
            dr("password") = Me.txtBoxPWord.Text
            dr("email") = Me.txtBoxEmail.Text
            dr("description") = Me.txtBoxDescription.Text
            dr("title") = Me.txtBoxTitle.Text
            dr("alias") = Me.txtBoxDisplayName.Text
            dr("default_ag_role_db_site") = "107991887"
            dr("default_ag_role_db_id") = 0
            ' Stores the password history XML built from the database server time and the typed
            ' password.
            dr("data_value") = getBelmemexAgentDataValue(pdo.getDBServerTimeAsString(), txtBoxPWord.Text)
            Dim rdoAccountType As RadioButton

            For Each rdoAccountType In _rdoAccountTypes
                If rdoAccountType.Checked = True Then
                    dr("ag_role_type_code") = rdoAccountType.Tag(1)("ag_role_type_code")
                    Exit For
                End If
            Next
            dr("status") = _defaultStatus

            dt.Rows.Add(dr)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the XML of a DataSet named data_info holding two tables with one row each. With time
    ''' T and password P the result has the shape
    ''' &lt;data_info&gt;&lt;password&gt;&lt;last_update_date&gt;T&lt;/last_update_date&gt;&lt;/password&gt;&lt;password_history&gt;&lt;password&gt;P&lt;/password&gt;&lt;gmt_event&gt;T&lt;/gmt_event&gt;&lt;/password_history&gt;&lt;/data_info&gt;.
    ''' </summary>
    Private Function getBelmemexAgentDataValue(ByVal current_gmt_time As String, ByVal new_password As String) As String
        Dim dsPassworddata As New DataSet("data_info")
        Dim dt As New DataTable("password")
        dt.Columns.Add("last_update_date")
        dsPassworddata.Tables.Add(dt)
        Dim dr As DataRow = dsPassworddata.Tables("password").NewRow()
        dr("last_update_date") = current_gmt_time
        dsPassworddata.Tables("password").Rows.Add(dr)

        dt = New DataTable("password_history")
        dt.Columns.Add("password")
        dt.Columns.Add("gmt_event")
        dsPassworddata.Tables.Add(dt)
        dr = dsPassworddata.Tables("password_history").NewRow()
        dr("password") = new_password
        dr("gmt_event") = current_gmt_time
        dsPassworddata.Tables("password_history").Rows.Add(dr)

        dsPassworddata.AcceptChanges()
        Return dsPassworddata.GetXml
    End Function

    ''' <summary>
    ''' Creates the account: its BelmeMex agent row (the data layer returns its uuid in the keys table), its agent row
    ''' and its role; adds it to the selected site, or to the sites and groups of the account copied; then shows the
    ''' last panel (sites and groups) and refreshes the navigator's account list.
    ''' </summary>
    Private Sub btnCreate_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Both checks run again with their message boxes, because the logon list is re-read
            ' from pdo at click time and may have changed since Next.
            If checkForDuplicateLogonID() = False OrElse checkPW() = False Then Exit Sub
            FillBELMEMEXAgentTemplate()
            ' A fresh DataSet ensures the keys table read below comes from this create call only.
            _dsNewBelmeMexAgentID = New DataSet
            ' A failed create shows the message and stops before any dependent row is written.
            If pdo.createBelmeMexAgent(_dsBelmeMexAgentTemplate, _dsNewBelmeMexAgentID, , ui.activeSelection.site.site_code) = False Then
                MessageBox.Show(MultiLang.Translate("The account could not be created."), MultiLang.Translate("Account Status"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Row 0 of keys holds the new uuid; later steps read it from either field, and the
            ' role and agent builders read the keys table directly.
            _agentUUID = _dsNewBelmeMexAgentID.Tables("keys").Rows(0).Item("value").ToString
            _strNewBelmeMexAgentUUID = _agentUUID

            ' The agent row and the role row both need the keys table filled above, so they must
            ' follow the account create.
            FillAgentTemplate()
            pdo.createAgent(_dsAgentTemplate, , , ui.activeSelection.site.site_code)
            fillAgentRoleTemplate()
            pdo.createAgentRole(_dsAgentRoleTemplate, ui.activeSelection.site.site_code)

            ' Must be loaded before AddNewAgentToSite, which looks up the new account in this
            ' list.
            _dsBelmeMexAgentSelection = pdo.getBelmeMexAgentList(_agentUUID)
            If _isCopy Then
                copySitesAndGroupsToNewAccount()
            ElseIf ASI.sSiteCode IsNot Nothing AndAlso ASI.sSiteCode <> "" Then
                AddNewAgentToSite()
            End If

            ' Jumps straight to panel 2; there Back is hidden and Cancel reads Finish, so the
            ' created account cannot be edited from the wizard.
            _selectedPanel = 2
            activatepanel()

            UpdateListManagerDataSetList(ListTypes.BelmeMexAgent)
            Dim refresh_object As New accountInterfaceObject
            refresh_object.refreshInterfaceName = "agent"
            refresh_object.agentID = _agentUUID
            Dim account_manager As New AccountManager
            account_manager.internalMethodInterface("refresh", refresh_object)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub btnCommands_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        moveButtons()
    End Sub

    ''' <summary>
    ''' Places the visible buttons right to left in the order Cancel, Create, Next, Back, each 20
    ''' pixels left of the previous one. Example: with a 400-wide panel and 75-wide buttons, Cancel
    ''' lands at 305; if Create is hidden, Next lands at 305 - 20 - 75 = 210.
    ''' </summary>
    Private Sub moveButtons()
        Dim newPos As Integer
        Dim bts() As Button = {btnCancel, btnCreate, btnNext, btnBack}
        Dim index As Short
        Dim lastPos As Integer
        newPos = PanelButtons.Width
        For index = 0 To 3
            If bts(index).Visible = True Then
                bts(index).Left = newPos - 20 - bts(index).Width
                bts(index).Anchor = AnchorStyles.Right
                lastPos = bts(index).Left
                newPos = lastPos
            End If
        Next
    End Sub

    ''' <summary>
    ''' Revalidates all fields, then refreshes the buttons so Next and Create follow the new
    ''' validity.
    ''' </summary>
    Private Sub agentInfo_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        ValidateAgentInfo()
        setButtonProperties()
    End Sub

    ''' <summary>
    ''' Checks the trimmed text against the length bounds and, optionally, rejects Unicode. A later
    ''' error replaces an earlier one on the same box. Example: "ab" with a minimum of 3 gets
    ''' "Length cannot be less than 3."; a valid box has its error cleared.
    ''' </summary>
    Public Function ValidateTextboxAndAddError(ByRef text_box As TextBox, min_length As Integer, max_length As Integer, Optional allow_unicode As Boolean = True) As Boolean
        Dim text As String = text_box.Text.Trim
        Dim caption As String = ""
        Dim box_valid As Boolean = True

        If text.Length < min_length Then
            AccountErrorProvider.SetError(text_box, MultiLang.TranslateFormat("Length cannot be less than {0}.", min_length))
            box_valid = False
        End If
        If text.Length > max_length Then
            AccountErrorProvider.SetError(text_box, MultiLang.TranslateFormat("Length cannot be greater than {0}.", max_length))
            box_valid = False
        End If
        If allow_unicode = False Then
            If General.isUnicode(text) Then
                AccountErrorProvider.SetError(text_box, MultiLang.Translate("Unicode characters are not allowed"))
                box_valid = False
            End If
        End If

        If box_valid Then
            AccountErrorProvider.SetError(text_box, "")
        End If

        Return box_valid
    End Function

    ''' <summary>
    ''' Clears all error marks, then checks the fields: logon 3 to 25 characters, display name up to
    ''' 25, password 5 to 20 without Unicode, and first and last names 1 to 20. The confirmation
    ''' must match the password exactly. Every failing box gets its own error mark before the
    ''' overall flag is stored.
    ''' </summary>
    Private Sub ValidateAgentInfo()
        Dim form_is_valid As Boolean = True
        Try

            AccountErrorProvider.Clear()

            ' Validate each box, then to add validation seperately below
            If ValidateTextboxAndAddError(txtBoxLogonID, 3, 25) = False Then
                form_is_valid = False
            End If
            If ValidateTextboxAndAddError(txtBoxDisplayName, 0, 25) = False Then
                form_is_valid = False
            End If
            If ValidateTextboxAndAddError(txtBoxPWord, 5, 20, False) = False Then
                form_is_valid = False
            End If
            If ValidateTextboxAndAddError(txtBoxFirstName, 1, 20) = False Then
                form_is_valid = False
            End If
            If ValidateTextboxAndAddError(txtBoxLastName, 1, 20) = False Then
                form_is_valid = False
            End If
            ' This compares the raw text while the length checks use trimmed text; for example,
            ' "abcde " against "abcde" fails here.
            If Not txtBoxConfPWord.Text = txtBoxPWord.Text Then
                AccountErrorProvider.SetError(txtBoxConfPWord, MultiLang.Translate("Password confirmation does not match the password."))
                form_is_valid = False
            End If

            _isAgentInfoValid = form_is_valid
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fires for both the newly checked and the unchecked button, and either way marks the role
    ''' choice as made.
    ''' </summary>
    Private Sub rdoButton_AccountTypes_checkedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            _isAgentTypeValid = True

            setButtonProperties()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Non-empty text that fails the syntax check asks the user to choose: OK returns focus to the
    ''' box, and Cancel clears it.
    ''' </summary>
    Private Sub email_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.text.length > 0 Then
            If General.isEmailSyntaxValid(sender.text) = False Then
                Dim msg As String = MultiLang.TranslateFormat("The email address entered '{0}' is invalid.{1}Click OK to correct, Cancel to delete", sender.text, Environment.NewLine)
                If MessageBox.Show(msg, MultiLang.Translate("Invalid Email"), MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                    sender.select()
                Else
                    sender.text = ""
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the special-character check with arguments 3 and 0. The error message reads suberr(0)
    ''' and suberr(1), so on failure the check must return at least two entries. OK refocuses the
    ''' box, while Cancel clears it, which fires revalidation. A valid logon also fills an empty
    ''' display name.
    ''' </summary>
    Private Sub logonID_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim err As String
        Dim suberr() As String = Nothing
        If StringUtil.text_NoSpecialChars(sender.text, 3, 0, suberr) = False Then
            err = MultiLang.Translate("The Logon ID entered ") & sender.text & MultiLang.Translate(" is invalid. ") & StringUtil.NewLine(2) & suberr(0) & StringUtil.NewLine(1) & suberr(1) &
                StringUtil.NewLine(2) & MultiLang.Translate("Click OK to correct, Cancel to delete")
            If MessageBox.Show(err, MultiLang.Translate("Invalid Logon ID"), MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                sender.select()
            Else
                sender.text = ""
            End If
        Else
            ' If Display name is empty, user logon id is applied to display name
            If Me.txtBoxDisplayName.Text = "" Then
                Me.txtBoxDisplayName.Text = Me.txtBoxLogonID.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False with a message when the two boxes differ. A non-empty matching password is
    ''' tested against requirements reloaded from the database info. An empty password returns False
    ''' without any message.
    ''' </summary>
    Private Function checkPW() As Boolean
        Dim msg As String
        Dim err As String = ""
        Dim result As Boolean = True
        Dim dsDBInfo As New DataSet
        'connection password matching
        If txtBoxPWord.Text.ToString <> txtBoxConfPWord.Text.ToString Then
            msg = MultiLang.Translate("The Password entered is invalid. ") & StringUtil.NewLine(2) & MultiLang.Translate("Passwords Do Not Match") &
                StringUtil.NewLine(2) & MultiLang.Translate("Click OK to correct")
            MessageBox.Show(msg, "", MessageBoxButtons.OK)
            result = False
        ElseIf txtBoxPWord.Text.Length > 0 Then
            'password validation

            dsDBInfo = pdo.getDBInfo()
            ' The requirements are reloaded on every call, so changes in the database info apply
            ' at the next check.
            _passwordMinReq = _passwordMinReq.getPasswordRequirements(pdo, dsDBInfo)

            'loads the password requirments object
            If _passwordMinReq.doesPasswordFitRequirements(txtBoxPWord.Text, err) = False Then
                'password entered failed to match requirements
                MessageBox.Show(err, MultiLang.Translate("Invalid Password"), MessageBoxButtons.OK)
                result = False
            End If
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reloads and filters the account list, then looks for the typed logon. Single quotes are
    ''' doubled for the Select filter, so O'Neil becomes 'O''Neil'. A match shows a message and
    ''' returns False.
    ''' </summary>
    Private Function checkForDuplicateLogonID() As Boolean
        Dim Msg As String
        Dim result As Boolean
        Dim dr() As DataRow
        _dsBelmeMexAgentList = pdo.getBelmeMexAgentList()
        _dsBelmeMexAgentList = filterDeletedBELMEMEXAgents(_dsBelmeMexAgentList)
        dr = _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent").Select("logon='" & Me.txtBoxLogonID.Text.ToString.Replace("'", "''") & "'")
        If dr.Length > 0 Then
            Msg = MultiLang.Translate("Sorry, the logon ID that you have chosen is already in use. ") & StringUtil.NewLine(2) & MultiLang.Translate("Click OK to choose another ID.")
            MessageBox.Show(Msg, "", MessageBoxButtons.OK)
            result = False
        Else
            result = True
        End If

        Return result
    End Function

#End Region


#End Region

End Class
End Namespace
