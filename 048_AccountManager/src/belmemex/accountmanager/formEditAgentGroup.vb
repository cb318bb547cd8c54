' Edits one agent group's name, description and group type in a tabbed dialog, and opens further
' dialogs for the group's sites, account assignments and rights. A caller sets setdsAgentGroup and
' then calls FormInitialize, which loads or reuses the stored group-on-site list, fills the
' description tags, and builds one radio button per group type while _isLoaded is False, so the
' change handlers do nothing yet. Each edit compares the current text and checked type with values
' kept in control Tag arrays, which sets two change flags; either flag, with a non-blank name,
' enables Apply. Apply, OK and tab switches first run the per-site name clash check, and a
' successful save reloads the group and clears the flags through FormReload.
Imports System.ComponentModel
Imports belmemex.util
Namespace belmemex.accountmanager
Partial Public Class formEditAgentGroup
    Inherits clsAccountManagerUtil

    ''' <summary>
    ''' Index of the tab last accepted; the tab handler compares the new index with it, and switches
    ''' back to it when the name clash check fails.
    ''' </summary>
    Private _selectedTab As Integer
    Private _isGroupInfoValid As Boolean
    ''' <summary>
    ''' Set by accountchanged, and the type flag below by AccountTypeChanged; with a non-blank name
    ''' either flag enables Apply, and FormReload clears both after a save.
    ''' </summary>
    Private _isAccountInfoChanged As Boolean
    Private _isAccountTypeChanged As Boolean
    ''' <summary>
    ''' False until FormInitialize finishes, so the CheckedChanged and TextChanged handlers ignore
    ''' changes made while the controls are being filled.
    ''' </summary>
    Private _isLoaded As Boolean
    ''' <summary>
    ''' One button per group type row; each Tag holds the description, the type's DataRow and the
    ''' group's saved type id, in that order.
    ''' </summary>
    Private _rdoGroupTypes() As RadioButton
    ''' <summary>
    ''' Row 0 of q_belmemex_agent_group_list is the group being edited; the whole data set is
    ''' replaced by a freshly fetched one after each save.
    ''' </summary>
    Private _dsAgentGroup As DataSet
    Private _dsBelmeMexAgentGroupOnSitesList As DataSet
    ''' <summary>
    ''' Copied from row 0 by LoadPanelDetails and used in every on-site filter and when opening the
    ''' child dialogs.
    ''' </summary>
    Private _groupID As String
    ''' <summary>
    ''' Public so the open-form list can be searched by group id; setdsAgentGroup fills it.
    ''' </summary>
    Public formid As New clsFormId

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler txtBoxDisplayName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblGroupName.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler txtBoxDescription.MouseEnter, AddressOf MouseEnter_showdescription
        AddHandler lblDescription.MouseEnter, AddressOf MouseEnter_showdescription

        AddHandler txtBoxDisplayName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblGroupName.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler txtBoxDescription.MouseLeave, AddressOf mouseLeave_cleardescription
        AddHandler lblDescription.MouseLeave, AddressOf mouseLeave_cleardescription

        AddHandler btnOK.Click, AddressOf btnok_click
        AddHandler btnApply.Click, AddressOf btnapply_click
        AddHandler btnCancel.Click, AddressOf btncancel_click
        ' GroupInfo_Changed is attached before agentInfo_Changed, so a name edit first recomputes
        ' Apply with the old flags and then again once accountchanged has updated them; only the
        ' second handler waits for _isLoaded.
        AddHandler txtBoxDisplayName.TextChanged, AddressOf GroupInfo_Changed

        AddHandler btnEditSites.Click, AddressOf AddGroupToSites_click
        AddHandler btnEditAccountAssignments.Click, AddressOf AddUserToGroups_click
        AddHandler btnEditGroup.Click, AddressOf EditGroupRights_click

        AddHandler txtBoxDisplayName.TextChanged, AddressOf agentInfo_Changed
        AddHandler txtBoxDescription.TextChanged, AddressOf agentInfo_Changed

        AddHandler TabControl1.SelectedIndexChanged, AddressOf tabcontrol_SelectedIndexchanged

    End Sub

    Public WriteOnly Property setdsAgentGroup() As DataSet
        Set(ByVal value As DataSet)
            _dsAgentGroup = value
            ' The data set must hold at least one row in q_belmemex_agent_group_list. Set this
            ' before FormInitialize, because the load methods read row 0, and the Closing handler
            ' finds this form by formid.groupid.
            formid.groupid = _dsAgentGroup.Tables("q_belmemex_agent_group_list").Rows(0).Item("agent_group_id")
        End Set
    End Property

    ''' <summary>
    ''' Called after setdsAgentGroup. LoadDescriptions runs before InitPanels because it creates the
    ''' two-slot Tag arrays that LoadPanelDetails writes the loaded values into. Any exception is
    ''' swallowed and leaves _isLoaded False, so the change handlers stay inactive.
    ''' </summary>
    Public Sub FormInitialize()
        Try
            _isLoaded = False
            ' The group-on-site list is fetched only when ASI holds none, and is then stored
            ' there; otherwise the stored list is reused until a save or a site edit replaces it.
            If (ASI.dsAgentGroupOnSiteList Is Nothing) Then
                _dsBelmeMexAgentGroupOnSitesList = pdo.getAgentGroupOnSiteList
                ASI.dsAgentGroupOnSiteList = _dsBelmeMexAgentGroupOnSitesList
            Else
                _dsBelmeMexAgentGroupOnSitesList = ASI.dsAgentGroupOnSiteList
            End If

            LoadDescriptions()
            InitPanels()
            _isLoaded = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Called after a successful save. Reloading checks the buttons while _isLoaded is True, which
    ''' runs the CheckedChanged handler, so the flags are cleared only afterwards, and
    ''' setButtonProperties then leaves Apply disabled until the next edit.
    ''' </summary>
    Private Sub FormReload()
        LoadPanelDetails()
        LoadPanelGroupTypes()
        _isAccountTypeChanged = False
        _isAccountInfoChanged = False
        setButtonProperties()
    End Sub

    'This initializes the panel details for the first time
    Private Sub InitPanels()
        Try
            LoadPanelDetails()
            LoadPanelGroupTypes()
            _selectedTab = 0
            ' Nothing has been edited yet, so Apply starts disabled.
            btnApply.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

#Region "Load Panel Details"

    Private Sub LoadPanelDetails()
        Try
            Dim dt As DataTable = _dsAgentGroup.Tables("q_belmemex_agent_group_list")
            _groupID = getRowString(dt.Rows(0), "agent_group_id")
            txtBoxDisplayName.Text = getRowString(dt.Rows(0), "name")
            ' Tag(1) keeps the loaded value that accountchanged compares the current text with;
            ' the label sees the same array, since only the array reference was copied to its Tag.
            txtBoxDisplayName.Tag(1) = txtBoxDisplayName.Text

            txtBoxDescription.Text = getRowString(dt.Rows(0), "group_description")
            txtBoxDescription.Tag(1) = txtBoxDescription.Text
            dt = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadPanelGroupTypes()
        Try
            LoadGroupRoleTypes()
            Dim dr As DataRow = _dsAgentGroup.Tables("q_belmemex_agent_group_list").Rows(0)
            For Each rdo As RadioButton In _rdoGroupTypes
                ' Every button stores the group's saved type id in Tag(2), so AccountTypeChanged
                ' can compare it with whichever button is checked; only the button whose row id
                ' matches is checked here.
                rdo.Tag(2) = dr.Item("belmemex_agent_group_type_id")
                If dr.Item("belmemex_agent_group_type_id") = rdo.Tag(1)("belmemex_agent_group_type_id") Then
                    rdo.Checked = True
                Else
                    rdo.Checked = False
                End If
            Next rdo
            dr = Nothing
        Catch ex As Exception

        End Try
    End Sub

    'THis function dynmaically creates radio buttons for all account group types

    Private Sub LoadGroupTypes()
        Try
            For i As Integer = 0 To 1
                Dim rdo As New RadioButton
                Dim str As String = ""
                If i = 0 Then
                    str = MultiLang.Translate("Global group initially adds this group to all sites.  You can remove this group from any site you wish on a site by site basis")
                    rdo.Text = MultiLang.Translate("Global Group")
                ElseIf i = 1 Then
                    str = MultiLang.Translate("Local group initially adds this group to the selected site.  You can add or remove this group from any site you wish on a site by site basis")
                    rdo.Text = MultiLang.Translate("Local Group")
                End If

                ' Tag(0) holds the text shown on hover, the second slot the loop index.
                rdo.Tag = New Object() {str, i}

                PanelGroupTypes.Controls.Add(rdo)
                rdo.Left = 55
                rdo.Top = 60 + (i * rdo.Height)
                _rdoGroupTypes(i) = rdo
            Next i

            For i As Integer = 0 To _rdoGroupTypes.GetUpperBound(0)
                AddHandler _rdoGroupTypes(i).CheckedChanged, AddressOf rdoButton_GroupTypes_checkedChanged
                AddHandler _rdoGroupTypes(i).MouseLeave, AddressOf mouseLeave_cleardescription
                AddHandler _rdoGroupTypes(i).MouseEnter, AddressOf MouseEnter_showdescription
            Next i
        Catch ex As Exception

        End Try
    End Sub

#End Region

    Private Sub LoadDescriptions()
        Try
            Dim tagArray(1) As Object
            txtBoxDisplayName.Text = ""
            tagArray(0) = tempSubUntilItGetsIntoResourceFile("DisplayName")
            txtBoxDisplayName.Tag = tagArray
            lblGroupName.Tag = txtBoxDisplayName.Tag

            txtBoxDescription.Text = ""
            tagArray = New Object(1) {}
            tagArray(0) = tempSubUntilItGetsIntoResourceFile("Description")
            txtBoxDescription.Tag = tagArray
            lblDescription.Tag = txtBoxDescription.Tag

            txtBoxItemDescription.Text = ""
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the radio buttons from the current type list. The earlier buttons are disposed
    ''' first, which also takes them off the panel, so a reload does not stack duplicates.
    ''' </summary>
    Private Sub LoadGroupRoleTypes()

        Try
            If Not _rdoGroupTypes Is Nothing Then
                For Each rdoButton As RadioButton In _rdoGroupTypes
                    rdoButton.Dispose()
                Next rdoButton
            End If

            Dim dset As DataSet = pdo.getAgentGroupTypeList
            ' An empty filter selects every row. With no rows the upper bound is -1, so the array
            ' becomes empty and both loops below do nothing.
            Dim dtRow() As DataRow = dset.Tables("q_belmemex_agent_group_type_list").Select("")

            ReDim _rdoGroupTypes(dtRow.GetUpperBound(0))

            For i As Short = 0 To dtRow.GetUpperBound(0)

                Dim rdo As New RadioButton
                rdo.Text = CStr(dtRow(i).Item("agent_group_type_name"))
                Dim tagArray(2) As Object
                ' The type id, as a string, is the key for the description lookup; Tag(2) is
                ' filled later by LoadPanelGroupTypes.
                tagArray(0) = tempSubUntilItGetsIntoResourceFile(CStr(dtRow(i).Item("belmemex_agent_group_type_id")))
                tagArray(1) = dtRow(i)
                rdo.Tag = tagArray

                PanelGroupTypes.Controls.Add(rdo)
                rdo.Left = 55
                ' Buttons stack downward from 60 by their own height; with a height of 24 the
                ' third button (i = 2) sits at 60 + 48 = 108.
                rdo.Top = 60 + (i * rdo.Height)
                _rdoGroupTypes(i) = rdo
            Next i

            For i As Short = 0 To _rdoGroupTypes.GetUpperBound(0)
                AddHandler _rdoGroupTypes(i).CheckedChanged, AddressOf rdoButton_GroupTypes_checkedChanged
                AddHandler _rdoGroupTypes(i).MouseLeave, AddressOf mouseLeave_cleardescription
                AddHandler _rdoGroupTypes(i).MouseEnter, AddressOf MouseEnter_showdescription
            Next i
        Catch ex As Exception

        End Try

    End Sub


    'THis is a temporary sub until I put the comments into the MultLang resource file.

    Private Function tempSubUntilItGetsIntoResourceFile(ByVal item As String) As String
        Dim tempString As String = ""
        ' Only the keys listed here get a description; LoadDescriptions passes DisplayName and
        ' Description, and the group type buttons pass their type id.
        Select Case (item)
            Case "LogonID"
                tempString = MultiLang.Translate("The Logon Id must be unique and be at least 6 characters long")
            Case "DisplayName"
                tempString = MultiLang.Translate("Appears wherever the account information is displayed. (e.g. Data history, Notes, Reports, etc)")
            Case "Password"
                tempString = MultiLang.Translate("Must be at least 6 characters long")
            Case "PasswordConfirm"
                tempString = MultiLang.Translate("Type the password to confirm")
            Case "Title"
                tempString = MultiLang.Translate("The account's company title or position with the company")
            Case "FirstName"
                tempString = MultiLang.Translate("The account's first name")
            Case "LastName"
                tempString = MultiLang.Translate("The account's last name")
            Case "Email"
                tempString = MultiLang.Translate("The account's email address")
            Case "Description"
                tempString = MultiLang.Translate("A general description of the new account's.")
            Case "AgentType0"
                tempString = MultiLang.Translate("The Global Administrator account by default administrates over all sites.")
                tempString &= vbNewLine & MultiLang.Translate("Creation of a Global Administrator will restrict access of Administrators to their assigned sites.")
            Case "AgentType1"
                tempString = MultiLang.Translate("With an Administrator account, access is granted to the Account Manager and MCEGold rights of any group this account is assigned to")
            Case "AgentType2"
                tempString = MultiLang.Translate("With a User account, no access is given to Account Manager")
                tempString &= vbNewLine & MultiLang.Translate("and is granted MCEGold rights of any group this account is assigned to")
            Case "AgentType3"
                tempString = MultiLang.Translate("With a Guest account, no access is given to Account Manager")
                tempString &= vbNewLine & MultiLang.Translate("The Guest account is typically used to perform limited application tasks by outside individuals")
                tempString &= vbNewLine & MultiLang.Translate("The Guest rights are usually greatly limited ")

        End Select
        Return MultiLang.Translate(tempString)
    End Function

#Region "Format Panels"

    Private Sub activatepanel()
        Try
            'Next set the format for the selected tag
            txtBoxItemDescription.Text = ""
            ' Tab 0 starts with an empty description box, tab 1 shows the checked group type's
            ' description, and tab 2 hides the description panel.
            Select Case _selectedTab
                Case 0
                    PanelItemDescriptions.Visible = True
                Case 1
                    PanelItemDescriptions.Visible = True
                    For i As Integer = 0 To _rdoGroupTypes.GetUpperBound(0)
                        If _rdoGroupTypes(i).Checked Then
                            txtBoxItemDescription.Text = _rdoGroupTypes(i).Tag(0)
                        End If
                    Next

                Case 2
                    PanelItemDescriptions.Visible = False
            End Select
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Button and Mouse Events"

    'Shows the tooltip.  In this case we show the descriptions of the item that the mouse is currently hovering over
    Private Sub MouseEnter_showdescription(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Tag(0) is read late-bound; a sender whose Tag is not an array throws here, the error
            ' is swallowed, and the previous text stays.
            txtBoxItemDescription.Text = sender.tag(0)
        Catch ex As Exception

        End Try
    End Sub

    'Reset description of current active panel
    Private Sub mouseLeave_cleardescription(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            txtBoxItemDescription.Text = ""
            ' On the group type tab, leaving a control restores the checked type's description
            ' instead of leaving the box empty.
            If _selectedTab <> 1 Then
                Return
            End If
            For i As Short = 0 To _rdoGroupTypes.GetUpperBound(0)

                If _rdoGroupTypes(i).Checked Then
                    txtBoxItemDescription.Text = _rdoGroupTypes(i).Tag(0)
                End If
            Next i

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnok_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' OK saves only when Apply is enabled, meaning something changed and the name is not
            ' blank. The form stays open when the name clashes; otherwise it closes whether or not
            ' the save ran.
            If btnApply.Enabled Then
                If checkForDuplicateLogonID() Then
                    EditAgentGroup()
                Else
                    Return
                End If
            End If

            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnapply_click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Apply can be clicked only after setButtonProperties has enabled it, so the click
            ' needs just the name clash check before saving.
            If checkForDuplicateLogonID() Then
                EditAgentGroup()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the form values into row 0 and passes the whole data set for saving with the active
    ''' site code. Spaces are trimmed from the name but not from the description. When the save
    ''' returns False nothing reloads and Apply stays enabled; exceptions are shown to the user.
    ''' </summary>
    Private Sub EditAgentGroup()
        Try
            Dim DRow As DataRow = _dsAgentGroup.Tables("q_belmemex_agent_group_list").Rows(0)
            DRow.Item("name") = txtBoxDisplayName.Text.Trim(" "c)
            DRow.Item("group_Description") = txtBoxDescription.Text

            If pdo.editAgentGroup(_dsAgentGroup, ui.activeSelection.site.site_code) = True Then

                ' After a save, the stored site list, the group data set and the panels are all
                ' reloaded, and then the account manager is asked to refresh its agent view for
                ' this group.
                ASI.dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList

                ' DRow still points into the old data set, which is why the id can still be read
                ' from it after _dsAgentGroup is replaced.
                _dsAgentGroup = pdo.getAgentGroupList(DRow.Item("agent_group_id"))
                FormReload()
                Dim cAgentInterfaceObject As New accountInterfaceObject
                cAgentInterfaceObject.refreshInterfaceName = "agent"

                cAgentInterfaceObject.agentGroupID = DRow.Item("agent_group_id")
                Dim theAccountManager As New AccountManager
                theAccountManager.internalMethodInterface("refresh", cAgentInterfaceObject)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub btncancel_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub setButtonProperties()
        Try
            ' Example: the description is edited, so _isAccountInfoChanged is True and a non-blank
            ' name enables Apply; a name of three spaces trims to length 0 and disables Apply
            ' whatever the flags. Only spaces are trimmed, so a tab character counts as content.
            If ((_isAccountTypeChanged Or _isAccountInfoChanged) And txtBoxDisplayName.Text.Trim(" "c).Length > 0) Then
                btnApply.Enabled = True
            Else
                btnApply.Enabled = False
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

    Private Sub GroupInfo_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ValidateGroupInfo()
        setButtonProperties()
    End Sub

    ''' <summary>
    ''' Stores in _isGroupInfoValid whether the name holds anything other than spaces.
    ''' </summary>
    Private Sub ValidateGroupInfo()
        Try
            Dim validGroupInfo As Boolean = True
            If (txtBoxDisplayName.Text.Trim(" "c).Length = 0) Then
                validGroupInfo = False
            End If

            _isGroupInfoValid = validGroupInfo
        Catch ex As Exception

        End Try
    End Sub

    Private Sub rdoButton_GroupTypes_checkedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Ignored during load, including the Checked changes that LoadPanelGroupTypes makes
            ' inside FormInitialize.
            If _isLoaded Then
                AccountTypeChanged()
                setButtonProperties()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Function checkForDuplicateLogonID() As Boolean
        Try

            ' This takes the site of the first row listing this group. A group on no site has no
            ' name clash to check.
            Dim siteRows() As DataRow = _dsBelmeMexAgentGroupOnSitesList.Tables("q_belmemex_agent_group_on_site").Select("agent_group_id='" & _groupID & "'")
            If siteRows.Length = 0 Then
                Return True
            End If
            Dim site_code As String = siteRows(0).Item("site_code")
            ' Single quotes in the name are doubled for the DataTable filter syntax, and the
            ' group's own row is left out by id, so keeping the same name is not a clash. Example:
            ' renaming to O'Neil filters on 'O''Neil'.
            Dim DRow() As DataRow = _dsBelmeMexAgentGroupOnSitesList.Tables("q_belmemex_agent_group_on_site").Select("agent_group_name='" & txtBoxDisplayName.Text.Trim(" "c).Replace("'", "''") & "' AND site_code='" & site_code & "' AND agent_group_id<>'" & _groupID & "'")
            If DRow.Length > 0 Then
                MessageBox.Show(MultiLang.TranslateFormat("Sorry, the group name that you have chosen is already in use.{0}Click OK to choose another name.", StringUtil.NewLine(2)), "", MessageBoxButtons.OK)
                Return False
            End If
            Return True

        Catch ex As Exception
            ' Any filter or lookup error is reported and counts as a clash, so callers neither
            ' save nor switch tabs.
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK)
            Return False
        End Try

    End Function

#Region "Users Buttons Onbject Events"

    Private Sub AddGroupToSites_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim cAgentInterfaceObject As New accountInterfaceObject
            cAgentInterfaceObject.interfaceDataSet = _dsAgentGroup
            Dim theAccountManager As New AccountManager
            theAccountManager.internalMethodInterface("editgroup_sites", cAgentInterfaceObject)

            ' The site list is reloaded, and the rights button is enabled when this group is on at
            ' least one site.
            _dsBelmeMexAgentGroupOnSitesList = pdo.getAgentGroupOnSiteList
            ' Storing the new list in ASI puts the next FormInitialize and the clash check on the
            ' updated site membership.
            ASI.dsAgentGroupOnSiteList = _dsBelmeMexAgentGroupOnSitesList
            If _dsBelmeMexAgentGroupOnSitesList.Tables("q_belmemex_agent_group_on_site").Select("agent_group_id='" & _groupID & "'").Length > 0 Then
                btnEditGroup.Enabled = True
                lblEditGroups.Enabled = True
            Else
                btnEditGroup.Enabled = False
                lblEditGroups.Enabled = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub AddUserToGroups_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Using disposes the modal dialog once it closes; the group id is passed before its
            ' FormInitialize runs.
            Using theForm As New FormAgentOnGroupfromgroup
                theForm.setGroupID = _groupID
                theForm.FormInitialize(True)
                theForm.StartPosition = FormStartPosition.CenterScreen
                theForm.ShowDialog()
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' AddGroupToSites_click enables or disables this button according to whether the group is on
    ''' any site.
    ''' </summary>
    Private Sub EditGroupRights_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Using theFormGroupRights As New FormGroupRights
                theFormGroupRights.SetGroupID = _groupID
                theFormGroupRights.FormInitialize(Nothing, True)
                theFormGroupRights.StartPosition = FormStartPosition.CenterScreen
                theFormGroupRights.ShowDialog()
            End Using
        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "Methods for closing the form"

    ''' <summary>
    ''' Matched by group id; only the first matching entry in clsFormRef.frmEditGroup is removed.
    ''' </summary>
    Private Sub formEditAgentGroup_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim frm As formEditAgentGroup
        For Each frm In clsFormRef.frmEditGroup
            If frm.formid.groupid = formid.groupid Then
                clsFormRef.frmEditGroup.Remove(frm)
                Exit For
            End If
        Next frm
    End Sub
#End Region

#Region "Handles when the userwants to change from one tab to the next"

    Private Sub tabcontrol_SelectedIndexchanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Setting SelectedIndex back below raises this event again; this equality check ends
            ' that second call.
            If _selectedTab = TabControl1.SelectedIndex Then
                Return
            End If

            ' On a name clash the user is kept on the current tab with the name selected, and
            ' Apply stays disabled until the next edit recomputes it.
            If checkForDuplicateLogonID() = False Then
                txtBoxDisplayName.Select()
                txtBoxDisplayName.SelectAll()
                btnApply.Enabled = False
                TabControl1.SelectedIndex = _selectedTab
                Return
            End If

            ' Runs before _selectedTab is updated, so it checks the tab being left.
            checkforchanges()
            'Next change the value of the global variable selected tab
            _selectedTab = TabControl1.SelectedIndex
            'Next activate the panel
            activatepanel()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Determine if anything changed for the agent and access right"

    ''' <summary>
    ''' Both text boxes feed this handler; after load each edit checks the name, compares both texts
    ''' with their loaded values and updates Apply.
    ''' </summary>
    Private Sub agentInfo_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _isLoaded Then
            ValidateAgentGroupInfo()
            accountchanged()
            setButtonProperties()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the flag that belongs to the tab being left. On tab 0 a blank name skips
    ''' accountchanged and leaves the old flag, but setButtonProperties then disables Apply anyway
    ''' because of the blank name.
    ''' </summary>
    Private Function checkforchanges() As Boolean
        Select Case _selectedTab
            Case 0
                If ValidateAgentGroupInfo() Then
                    accountchanged()
                End If
                setButtonProperties()
            Case 1
                AccountTypeChanged()
                setButtonProperties()
            Case 2
                'No work to do here.  No changes permitted.  Button to add and remove is disabled
        End Select

    End Function

    ''' <summary>
    ''' Returns True and sets _isGroupInfoValid when the name has content beyond spaces; an
    ''' exception falls through to the default False.
    ''' </summary>
    Private Function ValidateAgentGroupInfo() As Boolean
        Try
            _isGroupInfoValid = False
            If (txtBoxDisplayName.Text.Trim(" "c).Length = 0) Then
                Return False
            End If
            _isGroupInfoValid = True
            Return True
        Catch ex As Exception

        End Try
    End Function

    Private Function accountchanged() As Boolean
        Try
            _isAccountInfoChanged = False

            ' The description is checked before the name, and either one differing from its loaded
            ' Tag(1) value marks the info as changed. Example: loaded "Night shift", now "Night
            ' shift 2" gives True; typing a change and then undoing it gives False again.
            If Not (txtBoxDescription.Tag(1) = txtBoxDescription.Text) Then
                _isAccountInfoChanged = True
                Return _isAccountInfoChanged
            End If


            If Not (txtBoxDisplayName.Tag(1) = txtBoxDisplayName.Text) Then
                _isAccountInfoChanged = True
                Return _isAccountInfoChanged
            End If

            Return _isAccountInfoChanged
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Only the checked button counts: the group's saved type id in Tag(2) is compared with that
    ''' button's row id. Example: saved id 1 and the user checks the button whose row id is 2, so
    ''' the result is True. With no button checked the flag stays False.
    ''' </summary>
    Private Function AccountTypeChanged() As Boolean
        Try
            _isAccountTypeChanged = False
            For Each rdoButton As RadioButton In _rdoGroupTypes
                If rdoButton.Checked Then
                    If Not (rdoButton.Tag(2) = rdoButton.Tag(1)("belmemex_agent_group_type_id")) Then
                        _isAccountTypeChanged = True
                    End If
                    Return _isAccountTypeChanged
                End If
            Next rdoButton
        Catch ex As Exception

        End Try
    End Function

#End Region

    ''' <summary>
    ''' Holds the group id that the Closing handler uses to find this form in
    ''' clsFormRef.frmEditGroup.
    ''' </summary>
    Public Class clsFormId
        Public groupid As String
    End Class
End Class
End Namespace
