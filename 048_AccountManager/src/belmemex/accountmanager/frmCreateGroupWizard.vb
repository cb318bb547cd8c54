' Runs a three-step wizard that creates an agent group: step 0 takes a name and description, step
' 1 picks the enterprise or local type, and step 2 (sites and accounts) is shown once the group
' exists. FormInitialize must run first: it loads the templates, the group-on-site list (cached on
' ASI) and the site list, then builds the panels. cloneGroup may follow to prefill from an
' existing group and switch to clone mode. _selectedPanel is the only step index; every navigation
' handler changes it and calls activatepanel, which calls setButtonProperties, whose visibility
' changes trigger moveButtons. btnCreate_click checks the name against the site, writes one
' template row, creates the group through pdo, then attaches it to one site, to every active site,
' or to the sites chosen in a dialog when cloning, and reloads the shared list.
Option Explicit On

Imports belmemex.util

Namespace belmemex.accountmanager
Public Class frmCreateGroupWizard
    Inherits clsAccountManagerUtil

    ''' <summary>
    ''' Panels indexed by step: 0 group information, 1 group type, 2 assign sites; the upper bound
    ''' (2) marks the last step for setButtonProperties.
    ''' </summary>
    Private _panelArray(2) As Panel

    ''' <summary>
    ''' Current wizard step, 0 to 2; the handlers only change this value and then call activatepanel
    ''' to show the matching panel.
    ''' </summary>
    Private _selectedPanel As Integer
    ''' <summary>
    ''' Set by ValidateGroupInfo whenever the name text changes; gates Next on panel 0 and Create on
    ''' panel 1.
    ''' </summary>
    Private _isGroupInfoValid As Boolean
    ''' <summary>
    ''' Becomes true on the first CheckedChanged of a type button and is never set back to false
    ''' here, so once any type has been clicked Create can appear on panel 1.
    ''' </summary>
    Private _isGroupTypeValid As Boolean

    ''' <summary>
    ''' Set only by cloneGroup; it moves Create to panel 0, makes the local button start checked
    ''' when the buttons are rebuilt, and sends createAgentGroupOnSite through the site dialog.
    ''' </summary>
    Private _isClone As Boolean
    ''' <summary>
    ''' Mirrors the enterprise button's Checked state; it picks type id "1" or "0" in
    ''' fillAgentGroupTemplate and decides between one site and all active sites in
    ''' createAgentGroupOnSite.
    ''' </summary>
    Private _isEnterprise As Boolean
    ''' <summary>
    ''' When true, reaching panel 2 closes the form instead of showing the sites panel.
    ''' </summary>
    Private _isMultiGroup As Boolean = False

    ''' <summary>
    ''' Type buttons built at run time; after LoadGroupTypes index 0 is the enterprise button and
    ''' index 1 the local button.
    ''' </summary>
    Private _rdoGroupTypes() As RadioButton

    ''' <summary>
    ''' Site list, reused from ASI when cached; only its active rows are read, and only when an
    ''' enterprise group is created.
    ''' </summary>
    Private _dsSiteList As DataSet

    ''' <summary>
    ''' Group-on-site rows shared with ASI; checkForDuplicateLogonID searches them, and
    ''' createAgentGroupOnSite reloads them after each create so a later check sees the new name.
    ''' </summary>
    Private _dsAgentGroupOnSiteList As DataSet
    Private _dsAgentGroupID As New DataSet
    ''' <summary>
    ''' Template for the group row; btnCreate_click reloads it before fillAgentGroupTemplate so it
    ''' holds exactly one row, which later code reads as Rows(0).
    ''' </summary>
    Private _dsAgentGroupTemplate As DataSet
    Private _dsAgentGroupTypeList As DataSet
    ''' <summary>
    ''' Used only for its shape: createAgentGroupOnSite clones it to get an empty table for the rows
    ''' it inserts.
    ''' </summary>
    Private _dsAgentGroupOnSiteTemplate As DataSet

    ''' <summary>
    ''' Group being copied; the first row of its first table supplies name, description, id and,
    ''' when that column exists, rights.
    ''' </summary>
    Private _dsGroupToClone As DataSet = Nothing
    ''' <summary>
    ''' Holds the source group's id while cloning, then is overwritten with the new group's id from
    ''' the keys table; the add-accounts and edit-rights dialogs use whatever it holds at the time.
    ''' </summary>
    Private _agentGroupID As String

    ''' <summary>
    ''' Site against which names are checked and to which a local group is attached; FormInitialize
    ''' falls back to ASI.sSiteCode when it is empty.
    ''' </summary>
    Private _siteCode As String = ""
    ''' <summary>
    ''' Rights XML written into the new group's rights column; when cloning with this empty,
    ''' btnCreate_click copies it from the source group.
    ''' </summary>
    Private _rightsXMLStr As String = ""

    Public formid As New clsFormId

    Public Property siteCode() As String
        Get
            Return _siteCode
        End Get
        Set(ByVal Value As String)
            _siteCode = Value
        End Set
    End Property

    Public Property rights() As String
        Get
            Return _rightsXMLStr
        End Get
        Set(ByVal Value As String)
            _rightsXMLStr = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as String but stored as Boolean: the getter turns the flag into text and the setter
    ''' runs CBool, so "True" or "1" sets it and text that is neither throws; FormInitialize resets
    ''' it to False, so a value set before that call is lost.
    ''' </summary>
    Public Property isGlobal() As String
        Get
            Return _isEnterprise
        End Get
        Set(ByVal Value As String)
            _isEnterprise = CBool(Value)
        End Set
    End Property

    Public Property isMultiGroup() As Boolean
        Get
            Return _isMultiGroup
        End Get
        Set(ByVal value As Boolean)
            _isMultiGroup = value
        End Set
    End Property

    ''' <summary>
    ''' Wires the shared handlers: hover help on the name and description fields and their labels,
    ''' the four command buttons, name validation, and re-layout when any command button's
    ''' visibility changes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' The label and its textbox share one Tag (set in InitPanels), so hovering either shows
        ' the same help text.
        AddHandler txtBoxDisplayName.MouseEnter, AddressOf MouseEnter_showdescription 'SCR#604, display Help when in txtboxes

        AddHandler lblGroupName.MouseEnter, AddressOf MouseEnter_showdescription 'SCR#597, display Help when in txtboxes

        AddHandler txtBoxDescription.MouseEnter, AddressOf MouseEnter_showdescription 'SCR#604, display Help when in txtboxes

        AddHandler lblDescription.MouseEnter, AddressOf MouseEnter_showdescription 'SCR#604, display Help when in txtboxes

        AddHandler txtBoxDisplayName.MouseLeave, AddressOf mouseLeave_cleardescription 'SCR#604, clear help when mouse out
        AddHandler lblGroupName.MouseLeave, AddressOf mouseLeave_cleardescription    'SCR#597, clear help when mouse out
        AddHandler txtBoxDescription.MouseLeave, AddressOf mouseLeave_cleardescription 'SCR#604, clear help when mouse out
        AddHandler lblDescription.MouseLeave, AddressOf mouseLeave_cleardescription 'SCR#604, clear help when mouse out

        AddHandler btnBack.Click, AddressOf btnback_click
        AddHandler btnNext.Click, AddressOf btnnext_click
        AddHandler btnCancel.Click, AddressOf btncancel_click
        AddHandler btnCreate.Click, AddressOf btnCreate_click

        ' Only the name is validated; edits to the description do not change button state.
        AddHandler txtBoxDisplayName.TextChanged, AddressOf GroupInfo_Changed

        ' Each visibility change made by setButtonProperties triggers moveButtons, keeping the
        ' visible buttons packed against the right edge.
        AddHandler btnBack.VisibleChanged, AddressOf btnCommands_VisibleChanged
        AddHandler btnNext.VisibleChanged, AddressOf btnCommands_VisibleChanged
        AddHandler btnCreate.VisibleChanged, AddressOf btnCommands_VisibleChanged
        AddHandler btnCancel.VisibleChanged, AddressOf btnCommands_VisibleChanged

    End Sub

    ''' <summary>
    ''' Must run before the form is used; disable_local_groups forces the enterprise type by
    ''' checking its button and disabling the local one. Any error is shown in a message box and
    ''' leaves the form partly set up.
    ''' </summary>
    Public Sub FormInitialize(Optional ByVal disable_local_groups As Boolean = False)

        Try

            _isEnterprise = False
            _isClone = False

            ' A code given through siteCode before this call is kept; otherwise the current site
            ' code on ASI is used.
            If _siteCode = "" Or IsNothing(_siteCode) Then _siteCode = ASI.sSiteCode

            _dsAgentGroupTemplate = pdo.getAgentGroupTemplate
            _dsAgentGroupOnSiteTemplate = pdo.getAgentGroupOnSiteTemplate

            ' Reuses the list cached on ASI when present; otherwise it loads the list and stores
            ' it back so later callers share it.
            If Not ASI.dsAgentGroupOnSiteList Is Nothing Then

                _dsAgentGroupOnSiteList = ASI.dsAgentGroupOnSiteList

            Else

                _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
                ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList

            End If

            ' Unlike the group-on-site list, a freshly loaded site list is not stored back on ASI.
            If ASI.dsSiteList Is Nothing Then

                _dsSiteList = pdo.getSitesList()

            Else

                _dsSiteList = ASI.dsSiteList

            End If

            InitPanels(disable_local_groups)

            With Me
                .TopLevel = True
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Create Group"), MessageBoxButtons.OK)

        End Try

    End Sub

    ''' <summary>
    ''' Order matters: panels are registered and hidden, help tags are set, type buttons are built,
    ''' and only then does activatepanel show panel 0 and set the buttons. Errors are caught and
    ''' ignored.
    ''' </summary>
    Private Sub InitPanels(ByVal disable_local_groups As Boolean)

        Try
            _panelArray(0) = PanelGroupInformation
            _panelArray(1) = PanelGroupTypes
            _panelArray(2) = PanelAssignSites

            _selectedPanel = 0

            Dim idx As Int16
            For idx = 0 To _panelArray.GetUpperBound(0)
                _panelArray(idx).Visible = False
            Next

            'SCR#146

            Dim MyTag(0) As Object

            ' A Tag here is an Object array whose element 0 is the help text;
            ' MouseEnter_showdescription reads sender.tag(0) from any control wired to it.
            txtBoxDisplayName.Text = ""
            MyTag(0) = tempSubUntilItGetsIntoResourceFile("DisplayName")
            txtBoxDisplayName.Tag = MyTag
            lblGroupName.Tag = txtBoxDisplayName.Tag 'SCR#597

            txtBoxDescription.Text = ""
            ' ReDim makes a new array, so the description's Tag does not share the name field's
            ' array.
            ReDim MyTag(0)
            MyTag(0) = tempSubUntilItGetsIntoResourceFile("Description")
            txtBoxDescription.Tag = MyTag
            lblDescription.Tag = txtBoxDescription.Tag

            'SCR#146

            txtBoxItemDescription.Text = ""

            LoadGroupTypes(disable_local_groups)

            btnAddAccounts.Enabled = True
            lblAddUserToGroup.Enabled = True
            activatepanel()

        Catch ex As Exception

        End Try

    End Sub

    'identifies the two single radio buttons "enterprise" and "local"
    Private Sub LoadGroupTypes(ByVal disable_local_groups As Boolean)

        Try
            ' cloneGroup runs this again after InitPanels, so buttons from the earlier call are
            ' removed from the panel and disposed before a new pair is built.
            If _rdoGroupTypes IsNot Nothing Then
                For Each oldRdo As RadioButton In _rdoGroupTypes
                    If oldRdo IsNot Nothing Then
                        PanelGroupTypes.Controls.Remove(oldRdo)
                        oldRdo.Dispose()
                    End If
                Next
            End If
            ReDim _rdoGroupTypes(1)
            'Create Enterprise and Local Radio Buttons SCR#146

            For index As Int32 = 0 To 1 'SCR#146
                Dim rdo As New RadioButton
                Dim temp_description As String = ""

                ' Button 0 is the enterprise type; with local groups disabled it starts checked
                ' while button 1 is disabled.
                If index = 0 Then
                    temp_description = MultiLang.Translate("Enterprise group initially adds this group to all sites.  You can remove" & _
                                                        " this group from any site you wish on a site by site basis")
                    rdo.Text = MultiLang.Translate("Enterprise Group")
                    If disable_local_groups Then
                        rdo.Checked = True
                    End If
                ElseIf index = 1 Then
                    temp_description = MultiLang.Translate("Local group creates this group for the selected site.")
                    rdo.Text = MultiLang.Translate("Local Group")
                    If disable_local_groups Then
                        rdo.Enabled = False
                    Else
                        ' _isClone is still false during FormInitialize, so the local button
                        ' starts checked only when cloneGroup rebuilds the buttons.
                        If _isClone Then
                            rdo.Checked = True
                        End If
                    End If
                End If

                ' Element 0 is the hover help text and element 1 the button's index.
                Dim MyTag() As Object = New Object(1) {}
                MyTag(0) = temp_description        'SCR#146
                MyTag(1) = index
                rdo.Tag = MyTag
                PanelGroupTypes.Controls.Add(rdo)
                rdo.Left = 55 'SCR#146
                ' Stacks the buttons one row apart: with a height of 24, index 0 sits at 60 and
                ' index 1 at 84.
                rdo.Top = 60 + (index * rdo.Height)
                rdo.AutoSize = True
                _rdoGroupTypes(index) = rdo

            Next

            ' Handlers are attached after the Checked values above are set, so those first checks
            ' do not raise rdoButton_GroupTypes_checkedChanged.
            For count As Int32 = 0 To _rdoGroupTypes.GetUpperBound(0)
                AddHandler _rdoGroupTypes(count).CheckedChanged, AddressOf rdoButton_GroupTypes_checkedChanged
                AddHandler _rdoGroupTypes(count).MouseLeave, AddressOf mouseLeave_cleardescription
                AddHandler _rdoGroupTypes(count).MouseEnter, AddressOf MouseEnter_showdescription
            Next

            ' Since the forced check raised no event, the handler is called directly to set
            ' _isEnterprise and _isGroupTypeValid.
            If disable_local_groups Then
                rdoButton_GroupTypes_checkedChanged(_rdoGroupTypes(0), New System.EventArgs)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub LoadGroupRoleTypes()

        Try

            _dsAgentGroupTypeList = pdo.getAgentGroupTypeList
            Dim drTypes As DataRow() = _dsAgentGroupTypeList.Tables("q_belmemex_agent_group_type_list").Select("")

            ReDim _rdoGroupTypes(drTypes.GetUpperBound(0))

            For idx As Int16 = 0 To drTypes.GetUpperBound(0)
                Dim rdo As New RadioButton
                rdo.Text = drTypes(idx)("agent_group_type_name")
                Dim MyTag(1) As Object                              'SCR#146
                MyTag(0) = tempSubUntilItGetsIntoResourceFile(drTypes(idx)("belmemex_agent_group_type_id"))   'SCR#146
                MyTag(1) = drTypes(idx)                           'SCR#146
                rdo.Tag = MyTag 'SCR#146

                PanelGroupTypes.Controls.Add(rdo)
                rdo.Left = 55
                rdo.Top = 60 + (idx * rdo.Height)
                _rdoGroupTypes(idx) = rdo
            Next

            For count As Int16 = 0 To _rdoGroupTypes.GetUpperBound(0)
                AddHandler _rdoGroupTypes(count).CheckedChanged, AddressOf rdoButton_GroupTypes_checkedChanged
                AddHandler _rdoGroupTypes(count).MouseLeave, AddressOf mouseLeave_cleardescription  'SCR#146
                AddHandler _rdoGroupTypes(count).MouseEnter, AddressOf MouseEnter_showdescription   'SCR#146 
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Maps a help key to translated help text; a key with no case leaves temp_description empty,
    ''' and the result is passed through Translate a second time before it is returned.
    ''' </summary>
    Private Function tempSubUntilItGetsIntoResourceFile(ByVal item_name As String) As String

        Dim temp_description As String = ""

        Select Case item_name

            Case "LogonID"
                temp_description = MultiLang.Translate("The Logon Id must be unique and be at least 6 characters long")

                'SCR#146 
            Case "DisplayName"
                temp_description = MultiLang.Translate("Name for this group.")

            Case "Password"
                temp_description = MultiLang.Translate("Must be at least 6 characters long")

            Case "PasswordConfirm"
                temp_description = MultiLang.Translate("Type the password to confirm")

            Case "Title"
                temp_description = MultiLang.Translate("The account's company title or position with the company")

            Case "FirstName"
                temp_description = MultiLang.Translate("The account's first name")

            Case "LastName"
                temp_description = MultiLang.Translate("The account's last name")

            Case "Email"
                temp_description = MultiLang.Translate("The users email address")

            Case "Description"
                temp_description = MultiLang.Translate("A general description of the new group.")

            Case "AgentType0" 'Global Admin
                temp_description = MultiLang.Translate("The Global Administrator account by default administrates over all sites.")
                temp_description &= vbCrLf & MultiLang.Translate("Creation of a Global Administrator will restrict access of ")
                temp_description &= vbCrLf & MultiLang.Translate("Administrators to their assigned sites.")
            Case "AgentType1" 'Administrator
                temp_description = MultiLang.Translate("With an Administrator account, access is granted to the Account Manager")
                temp_description &= vbCrLf & MultiLang.Translate("and MCEGold rights of any group this account is assigned to")
            Case "AgentType2" 'User
                temp_description = MultiLang.Translate("With a User account, no access is given to Account Manager")
                temp_description &= vbCrLf & MultiLang.Translate("and is granted MCEGold rights of any group this account is assigned to")
            Case "AgentType3" 'Guest
                temp_description = MultiLang.Translate("With a Guest account, no access is given to Account Manager")
                temp_description &= vbCrLf & MultiLang.Translate("The Guest account is typically used to perform limited application tasks by outside individuals")
                temp_description &= vbCrLf & MultiLang.Translate("The Guest rights are usually greatly limited ")

                'SCR#146

        End Select
        Return MultiLang.Translate(temp_description)
    End Function

    ''' <summary>
    ''' Shows only the panel at _selectedPanel, docked to fill the form, then sets the help box for
    ''' that step: panel 1 shows the checked type's help and panel 2 hides the box. Every navigation
    ''' path ends here.
    ''' </summary>
    Private Sub activatepanel()

        Dim idx As Int16

        Try
            For idx = 0 To _panelArray.GetUpperBound(0)
                If idx = _selectedPanel Then
                    _panelArray(idx).Visible = True : _panelArray(idx).Dock = DockStyle.Fill : _panelArray(idx).BringToFront()
                Else
                    _panelArray(idx).Visible = False
                End If
            Next

            txtBoxItemDescription.Text = ""
            Select Case _selectedPanel
                Case 0

                Case 1
                    For idx = 0 To _rdoGroupTypes.GetUpperBound(0)
                        If _rdoGroupTypes(idx).Checked = True Then txtBoxItemDescription.Text = _rdoGroupTypes(idx).Tag(0)                     'SCR#146
                    Next
                Case 2
                    ' Nothing in this form makes the help box visible again after it is hidden
                    ' here.
                    txtBoxItemDescription.Visible = False
                    For idx = 0 To _rdoGroupTypes.GetUpperBound(0) 'SCR#260
                        ' Closes the wizard instead of showing the last page when the checked
                        ' button's text is the translated "Enterprise Group" or the form is in multi-group mode.
                        If (_rdoGroupTypes(idx).Checked = True And _rdoGroupTypes(idx).Text = MultiLang.Translate("Enterprise Group")) Or _isMultiGroup Then
                            Me.Close()
                        End If
                    Next
            End Select

            ' Button visibility depends on the step just shown, so it is refreshed last.
            setButtonProperties()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub MouseEnter_showdescription(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Late bound: any sender whose Tag is an array with help text at index 0 works; for
            ' other senders the error is caught and the text stays as it was.
            txtBoxItemDescription.Text = sender.tag(0)
        Catch ex As Exception

        End Try


    End Sub

    Private Sub mouseLeave_cleardescription(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim idx As Int16
        Try

            'SCR#146
            txtBoxItemDescription.Text = ""
            ' On the type step, moving off a control restores the checked type's help instead of
            ' leaving the box empty.
            If _selectedPanel = 1 Then
                For idx = 0 To _rdoGroupTypes.GetUpperBound(0)
                    If _rdoGroupTypes(idx).Checked = True Then txtBoxItemDescription.Text = _rdoGroupTypes(idx).Tag(0) 'SCR#146
                Next
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' On panel 0 a name already used on the site keeps the user there with the name selected and
    ''' Create hidden; otherwise the step goes up by one and the panel is redrawn.
    ''' </summary>
    Private Sub btnnext_click(ByVal sender As Object, ByVal e As System.EventArgs)


        Try
            If buttonValid(MultiLang.Translate("next")) Then
                If _selectedPanel = 0 Then
                    If checkForDuplicateLogonID() = False Then
                        txtBoxDisplayName.Select()
                        txtBoxDisplayName.SelectAll()
                        btnCreate.Visible = False
                        Return
                    ElseIf _isClone Then
                    End If

                End If

                ' There is no upper-bound check here; setButtonProperties shows Next only on panel
                ' 0, so through the UI this only moves from 0 to 1.
                _selectedPanel = _selectedPanel + 1

            End If

            activatepanel()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnback_click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Traced in clone mode from panel 2: this line lowers the step to 1 and the next line
            ' to 0, so the type step is skipped.
            If _isClone And _selectedPanel = 2 Then _selectedPanel = _selectedPanel - 1
            If buttonValid(MultiLang.Translate("back")) Then _selectedPanel = _selectedPanel - 1

            activatepanel()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btncancel_click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' Cancel and Finish share this handler; on panel 2 the button reads Finish but still
            ' only closes, since the group is already saved.
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Function buttonValid(ByVal item As String) As Boolean

        Dim valid As Boolean

        Try
            Select Case item
                Case MultiLang.Translate("next")

                Case MultiLang.Translate("back")

            End Select

            valid = True

        Catch ex As Exception

        End Try

        Return valid

    End Function

    Private Sub setButtonProperties()

        Try
            ' And binds tighter than Or, so this reads: last panel, or (panel 0 with an invalid
            ' name), or panel 1, or panel 2; Next shows only on panel 0 with a valid name.
            If _selectedPanel = _panelArray.GetUpperBound(0) Or _selectedPanel = 0 And _isGroupInfoValid = False Or _selectedPanel = 1 Or _selectedPanel = 2 Then
                btnNext.Visible = False
            Else
                btnNext.Visible = True
            End If

            ' Back appears only on panel 1.
            If _selectedPanel = 0 Or _selectedPanel = 2 Then
                btnBack.Visible = False
            Else
                btnBack.Visible = True
            End If

            ' Create appears only on panel 1 with a valid name and a type that has been clicked.
            If _isGroupInfoValid = False Or _isGroupTypeValid = False Or _selectedPanel <> 1 Then 'SCR#146
                btnCreate.Visible = False
            Else
                btnCreate.Visible = True
            End If

            ' Clone mode override: Create shows on panel 0 even with an empty name, and Next is
            ' hidden, so a clone never reaches the type step through Next.
            If _selectedPanel = 0 And _isClone Then 'SCR#146
                btnNext.Visible = False
                btnCreate.Visible = True
            End If

            ' On the last step Cancel is relabeled Finish, since the group already exists by then.
            If _selectedPanel = 2 Then 'SCR#146
                btnCancel.Text = MultiLang.Translate("Finish")
            Else
                btnCancel.Text = MultiLang.Translate("Cancel")
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds one new row with the name, description, rights and type id ("1" for enterprise, "0" for
    ''' local); it relies on a freshly loaded template, because later code reads the group as
    ''' Rows(0).
    ''' </summary>
    Private Sub fillAgentGroupTemplate()

        Try
            Dim rdoGroupType As String = "0"
            If _isEnterprise Then rdoGroupType = "1"

            Dim dr As DataRow = _dsAgentGroupTemplate.Tables("q_belmemex_agent_group_list").NewRow
            dr("name") = txtBoxDisplayName.Text
            dr("group_description") = txtBoxDescription.Text
            dr("belmemex_agent_group_type_id") = rdoGroupType
            dr("rights") = _rightsXMLStr
            _dsAgentGroupTemplate.Tables("q_belmemex_agent_group_list").Rows.Add(dr)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Creates the group (the data layer returns its id in the keys table), with the rights of the group cloned where it
    ''' is a copy; puts it on the site (or, for an enterprise group, on every site); then shows the last panel (sites and
    ''' accounts) and refreshes the navigator's group list.
    ''' </summary>
    Private Sub btnCreate_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Repeats the name check, since Create can be pressed on panel 1 or, when cloning, on
            ' panel 0 without going through Next.
            If checkForDuplicateLogonID() = False Then Exit Sub
            ' Source rights are copied only when none were supplied through the rights property
            ' and the source table has a rights column.
            If _isClone AndAlso _rightsXMLStr = "" AndAlso _dsGroupToClone IsNot Nothing AndAlso _dsGroupToClone.Tables(0).Columns.Contains("rights") Then
                _rightsXMLStr = _dsGroupToClone.Tables(0).Rows(0)("rights").ToString
            End If
            ' Reloading discards any row left by an earlier attempt, so Rows(0) below is this
            ' group's row.
            _dsAgentGroupTemplate = pdo.getAgentGroupTemplate
            fillAgentGroupTemplate()
            Dim keys_dataset As New DataSet
            ' On failure nothing else changes and the wizard stays on its current step.
            If pdo.createAgentGroup(_dsAgentGroupTemplate, keys_dataset, ui.activeSelection.site.site_code) = False Then
                MessageBox.Show(MultiLang.Translate("The group could not be created."), MultiLang.Translate("Group Status"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' The new id comes from the first row of the keys table; it is written back into the
            ' template row so createAgentGroupOnSite, and its removal on a cancelled clone, see
            ' it.
            _agentGroupID = keys_dataset.Tables("keys").Rows(0).Item("value").ToString
            _dsAgentGroupTemplate.Tables("q_belmemex_agent_group_list").Rows(0)("agent_group_id") = _agentGroupID
            createAgentGroupOnSite()
            ' createAgentGroupOnSite closes the form when a clone's site dialog is cancelled;
            ' stopping here avoids touching disposed controls.
            If Me.IsDisposed Then Exit Sub

            ' Jumps straight to panel 2 from panel 0 or 1; for an enterprise or multi-group wizard
            ' activatepanel closes the form at this point.
            _selectedPanel = 2
            activatepanel()

            ' Refreshes the shared group list and tells the account manager to refresh its group
            ' view for the new id.
            UpdateListManagerDataSetList(ListTypes.AgentGroup)
            Dim refresh_object As New accountInterfaceObject
            refresh_object.refreshInterfaceName = "group"
            refresh_object.agentGroupID = _agentGroupID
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
    ''' Lays the visible buttons out right to left in the order Cancel, Create, Next, Back, each 20
    ''' pixels left of the previous one. With a panel width of 500 and buttons 75 wide, Cancel's
    ''' left edge is 405 and the next visible button's is 310; hidden buttons keep their old
    ''' positions.
    ''' </summary>
    Private Sub moveButtons()

        Dim buttons(3) As Button

        buttons(0) = btnCancel
        buttons(1) = btnCreate
        buttons(2) = btnNext
        buttons(3) = btnBack

        Dim startpos As Integer
        startpos = PanelButtons.Width

        For idx As Int16 = 0 To 3
            If buttons(idx).Visible = True Then
                buttons(idx).Left = startpos - 20 - buttons(idx).Width
                buttons(idx).Anchor = AnchorStyles.Right
                startpos = buttons(idx).Left
            End If
        Next

    End Sub

    ''' <summary>
    ''' Runs on every keystroke in the name box, so the buttons track the name as it is typed.
    ''' </summary>
    Private Sub GroupInfo_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        ValidateGroupInfo()
        setButtonProperties()

    End Sub
    Private Sub ValidateGroupInfo()

        Try
            Dim valid As Boolean = True
            ' Trim removes only space characters: "   " gives length 0 and is invalid, while "A "
            ' is valid.
            If txtBoxDisplayName.Text.Trim(" "c).Length = 0 Then
                valid = False
            End If

            _isGroupInfoValid = valid

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Raised both for the button being unchecked and for the one being checked; reading button 0
    ''' directly gives the same result either way.
    ''' </summary>
    Private Sub rdoButton_GroupTypes_checkedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            _isGroupTypeValid = True
            ' Button 0 is the enterprise type: the group is saved as its checked type.
            _isEnterprise = _rdoGroupTypes(0).Checked
            setButtonProperties()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub email_Leave(ByVal sender As Object, ByVal e As System.EventArgs)


        If sender.text.length > 0 Then
            If Not StringUtil.testexpression_noOptions(sender.text, StringUtil.RegEx_EmailAddress) Then
                Dim msg As String = MultiLang.TranslateFormat("The email address entered '{0}' is invalid.{1}Click OK to correct, Cancel to delete",
                        sender.text, Environment.NewLine)
                If MessageBox.Show(msg, MultiLang.Translate("Invalid Email"), MessageBoxButtons.OKCancel) _
                                                        = DialogResult.OK Then

                    sender.select()
                Else
                    sender.text = ""

                End If
            End If
        End If

    End Sub

    Private Sub logonID_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim returnText() As String = Nothing

        If Not StringUtil.text_NoSpecialChars(sender.text, 6, 0, returnText) Then
            Dim msg As String = MultiLang.Translate("The Logon ID entered '") & sender.text & MultiLang.Translate("' is invalid. ") &
                StringUtil.NewLine(2) & returnText(0) & StringUtil.NewLine(1) & returnText(1) & StringUtil.NewLine(2) & MultiLang.Translate("Click OK to correct, Cancel to delete")
            If MessageBox.Show(msg, MultiLang.Translate("Invalid Logon ID"), MessageBoxButtons.OKCancel) _
                                  = DialogResult.OK Then  'SCR#307

                sender.select()
            Else
                sender.text = ""

            End If
        End If

    End Sub

    ''' <summary>
    ''' Despite its name it checks group names: it returns False after a message when any
    ''' group-on-site row for _siteCode has exactly the entered name, and True otherwise.
    ''' </summary>
    Private Function checkForDuplicateLogonID() As Boolean

        Try

            ' Quotes are doubled so a code such as a'b still forms a valid filter literal, 'a''b'.
            Dim drs As DataRow() = _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select("site_code='" & Replace(_siteCode, "'", "''") & "'")

            For Each dr As DataRow In drs

                If dr("agent_group_name") = txtBoxDisplayName.Text.ToString Then

                    Dim msg As String = MultiLang.Translate("Sorry, the group name that you have chosen is already in use on this site. ") & _
                        StringUtil.NewLine(2) & MultiLang.Translate("Click OK to choose another name.")
                    MessageBox.Show(msg, MultiLang.Translate("Group Name Error"), MessageBoxButtons.OK) 'SCR#307

                    Return False

                End If

            Next

            Return True

        Catch ex As Exception
            ' After the message the function ends without a Return, giving the Boolean default
            ' False, so a lookup error blocks Next and Create.
            MessageBox.Show(ex.Message, MultiLang.Translate("Group Name Error"), MessageBoxButtons.OK)

        End Try

    End Function

    ''' <summary>
    ''' Attaches the new group to sites in one of three ways, clone, local or enterprise, then
    ''' reloads the group-on-site list into both ASI and this form. Errors are shown in a message
    ''' box.
    ''' </summary>
    Private Sub createAgentGroupOnSite()

        Try

            ' Clone: the site dialog receives the new group's row; if it is cancelled, every group
            ' in the template (only the new one) is removed and the wizard closes.
            If _isClone Then
                Dim dr As DataRow = _dsAgentGroupTemplate.Tables("q_belmemex_agent_group_list").Rows(0)
                Dim frm As New FormSiteOnGroup
                frm.groupWizardRef = Me
                frm.FormInitialize(True, dr)
                frm.StartPosition = FormStartPosition.CenterScreen
                Dim siteForm As DialogResult = frm.ShowDialog
                frm.Dispose()

                If siteForm = DialogResult.Cancel Then

                    For Each drGroup As DataRow In _dsAgentGroupTemplate.Tables("q_belmemex_agent_group_list").Rows
                        pdo.removeAgentGroup(drGroup("agent_group_id"))
                    Next

                    Me.Close()

                End If

            Else

                ' Clone copies the table structure only, so the dataset starts empty.
                Dim dsAgentOnGroup As DataSet = _dsAgentGroupOnSiteTemplate.Clone

                ' Local: one row for _siteCode carrying the new id, name and description.
                If Not _isEnterprise Then
                    Dim drAgentOnGroup As DataRow = dsAgentOnGroup.Tables("q_belmemex_agent_group_on_site").NewRow
                    Dim dr As DataRow = _dsAgentGroupTemplate.Tables("q_belmemex_agent_group_list").Rows(0)
                    drAgentOnGroup("agent_group_id") = _agentGroupID
                    drAgentOnGroup("agent_group_name") = dr("name")
                    drAgentOnGroup("group_description") = dr("group_description")
                    drAgentOnGroup("site_code") = _siteCode
                    dsAgentOnGroup.Tables("q_belmemex_agent_group_on_site").Rows.Add(drAgentOnGroup)

                Else

                    ' Enterprise: one row per site with rstat_type_code '1' whose lc_virtual_sg,
                    ' read as text, is not empty; a null value reads as empty text and is skipped.
                    Dim drSites As Data.DataRow() = _dsSiteList.Tables("site").Select("rstat_type_code ='1'")
                    For sitecount As Integer = 0 To drSites.Length - 1
                        Dim dr As Data.DataRow = drSites(sitecount)
                        If dr("lc_virtual_sg").ToString <> DBNull.Value.ToString Then

                            Dim drAgentOnGroup As DataRow = dsAgentOnGroup.Tables("q_belmemex_agent_group_on_site").NewRow
                            Dim drAgent As Data.DataRow = _dsAgentGroupTemplate.Tables("q_belmemex_agent_group_list").Rows(0)
                            drAgentOnGroup("agent_group_id") = _agentGroupID
                            drAgentOnGroup("agent_group_name") = drAgent("name")
                            drAgentOnGroup("group_description") = drAgent("group_description")
                            drAgentOnGroup("site_code") = dr("site_code")
                            dsAgentOnGroup.Tables("q_belmemex_agent_group_on_site").Rows.Add(drAgentOnGroup)

                        End If

                    Next

                End If

                ' All rows go to pdo in a single call; its result is not checked.
                pdo.createAgentGroupOnSite(dsAgentOnGroup, ui.activeSelection.site.site_code)

            End If

            ' Reloading keeps checkForDuplicateLogonID current for any further group created in
            ' this session.
            ASI.dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
            _dsAgentGroupOnSiteList = ASI.dsAgentGroupOnSiteList

        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Create Group"), MessageBoxButtons.OK)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the add-accounts dialog for _agentGroupID, which holds the new group's id once Create
    ''' has succeeded.
    ''' </summary>
    Private Sub AddUserToGroups_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddAccounts.Click

        Try
            Dim m_formpoint As New FormAgentOnGroupfromgroup
            m_formpoint.setGroupID = _agentGroupID
            m_formpoint.FormInitialize(True)
            m_formpoint.StartPosition = FormStartPosition.CenterScreen
            m_formpoint.ShowDialog()
            m_formpoint.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the rights editor for _agentGroupID, the same id that the add-accounts dialog uses.
    ''' </summary>
    Private Sub EditGroupRights_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditGroup.Click

        Try
            Dim m_formpoint As New FormGroupRights
            m_formpoint.SetGroupID = _agentGroupID
            m_formpoint.FormInitialize(Nothing, True)
            m_formpoint.StartPosition = FormStartPosition.CenterScreen
            m_formpoint.ShowDialog()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Call after FormInitialize: sets clone mode, takes the source group from the row's third
    ''' column or from group_dataset, rebuilds the type buttons so the local button starts checked,
    ''' copies name and description, and refreshes the buttons. With neither argument given, the
    ''' copy fails silently and the fields stay as they were.
    ''' </summary>
    Public Sub cloneGroup(Optional ByVal data_row_view As DataRowView = Nothing, Optional ByVal group_dataset As DataSet = Nothing)
        'we really just need the group name
        'you can just pass a dataset already filled with with the group or DRV
        Try
            _isClone = True

            If data_row_view IsNot Nothing Then
                ' The third column's value is stored in a DataSet field, so that column must hold
                ' a DataSet containing the group.
                _dsGroupToClone = data_row_view.Row(2)
                _agentGroupID = _dsGroupToClone.Tables(0).Rows(0)("agent_group_id")
            ElseIf group_dataset IsNot Nothing Then
                _dsGroupToClone = group_dataset
                _agentGroupID = _dsGroupToClone.Tables(0).Rows(0)("agent_group_id")
            End If

            LoadGroupTypes(False)
            LoadPanelDetails()
            setButtonProperties()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Setting the name fires GroupInfo_Changed, so _isGroupInfoValid follows the copied name;
    ''' errors, such as no source group set, are ignored.
    ''' </summary>
    Private Sub LoadPanelDetails()

        Try
            txtBoxDisplayName.Text = _dsGroupToClone.Tables(0).Rows(0)("name")
            txtBoxDescription.Text = _dsGroupToClone.Tables(0).Rows(0)("group_description")
        Catch ex As Exception

        End Try

    End Sub

    Public Class clsFormId
        Public NoIdentification As Byte
    End Class

End Class
End Namespace
