' Shows agents, sites or enterprise groups in one list box, chosen by the type string passed to
' FormInitialize, with a sidebar of action links for the selected rows. Data moves from
' caller-supplied DataSets and pdo lookups into a bound display table with DisplayName and ID
' columns. When a link is clicked, the selected IDs are matched back to the source table and
' copied into a selection DataSet. That DataSet is then passed to
' AccountManager.internalMethodInterface or to a child dialog. The matching data setter must be
' called before FormInitialize, which loads the list, then builds the links and attaches handlers.
' Every step runs inside a Try with an empty catch, so a failure leaves the form partly filled and
' shows no message.
Imports belmemex.util

Namespace belmemex.accountmanager
Public Class FormSelectFromList
    Inherits clsAccountManagerUtil
    ''' <summary>
    ''' Set to True by a load routine when exactly one candidate row is found, and nothing here sets
    ''' it back to False. While True, the list box is single-select and disabled.
    ''' </summary>
    Private _isSingleItemEdit As Boolean
    ''' <summary>
    ''' Recomputed on every selection change and True only when exactly one list item is selected.
    ''' The Change...LinkEnableProperty routines read it to enable or disable links.
    ''' </summary>
    Private _isSingleItemSelected As Boolean

    ''' <summary>
    ''' Source rows for the agent list. A selection is looked up here again by agent_uuid when a
    ''' link is clicked, so this set must still hold those rows at that time.
    ''' </summary>
    Private _dsAgentList As DataSet
    ''' <summary>
    ''' Like the other selection DataSets, it is rebuilt from the current list selection by its
    ''' get...Selection function each time an action link needs it, and is then passed on to the
    ''' next screen.
    ''' </summary>
    Private _dsAgentListSelection As DataSet
    Private _dsGroupList As DataSet
    Private _dsGroupListSelection As DataSet
    ''' <summary>
    ''' Used only for the group list. It is reused from ASI when a copy is cached there; otherwise
    ''' it is fetched once and then cached.
    ''' </summary>
    Private _dsAgentGroupOnSiteList As DataSet
    Private _dsSiteList As DataSet
    Private _dsSiteListSelection As DataSet

    ''' <summary>
    ''' Holds the type passed to FormInitialize. The selection-changed handler lowercases it to
    ''' choose which link-enabling routine runs.
    ''' </summary>
    Private _selectionType As String
    ''' <summary>
    ''' Sidebar links for the current list type. Slot 0 is the designer's Linklabel0, later slots
    ''' are created at run time, and handlers are attached by index.
    ''' </summary>
    Private _linklabelArraySidebar() As LinkLabel

    Public formid As New clsFormId

    Public Class clsFormId
        Public NoIdentification As Byte
    End Class

    ''' <summary>
    ''' Must be set before FormInitialize("agent"); the load reads the q_belmemex_belmemex_agent table
    ''' from it.
    ''' </summary>
    Public WriteOnly Property setdsAgentList() As DataSet
        Set(ByVal value As DataSet)
            _dsAgentList = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before FormInitialize("group"); the load reads the q_belmemex_agent_group_list
    ''' table from it.
    ''' </summary>
    Public WriteOnly Property setdsGroupList() As DataSet
        Set(ByVal value As DataSet)
            _dsGroupList = value
        End Set
    End Property

    ''' <summary>
    ''' Read by FormInitialize("site") through its "site" table. For "group", FormInitialize
    ''' replaces this value with a fresh pdo.getSitesList result.
    ''' </summary>
    Public WriteOnly Property setdsSiteList() As DataSet
        Set(ByVal value As DataSet)
            _dsSiteList = value
        End Set
    End Property

    ''' <summary>
    ''' The match on list_type is case-sensitive, so only exactly "agent", "site" or "group" loads
    ''' anything. Any other value still becomes _selectionType but leaves the list empty and
    ''' attaches no handlers. Each case loads the list before the AddEventHandlers step, which
    ''' creates the links and then wires them. A second call would attach every handler again.
    ''' </summary>
    Public Sub FormInitialize(ByVal list_type As String)
        Try
            _selectionType = list_type
            Select Case list_type
                Case "agent"
                    Me.Text = MultiLang.Translate("Edit Accounts")
                    agent_LoadList()
                    agent_AddEventHandlers()
                Case "site"
                    Me.Text = MultiLang.Translate("Edit Site")
                    site_LoadList()
                    site_AddEventHandlers()
                Case "group"
                    Me.Text = MultiLang.Translate("Edit Enterprise Groups")
                    ' The group on-site list is fetched from pdo only when ASI has none cached. It
                    ' is then stored in ASI, so group_LoadList and later group forms take it from
                    ' there.
                    If ASI.dsAgentGroupOnSiteList Is Nothing Then
                        _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList
                        ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList
                    Else
                        _dsAgentGroupOnSiteList = ASI.dsAgentGroupOnSiteList
                    End If
                    ' This replaces any DataSet given through setdsSiteList with a newly fetched
                    ' site list.
                    _dsSiteList = pdo.getSitesList
                    group_LoadList()
                    group_AddEventHandlers()
            End Select
        Catch ex As Exception

        End Try
    End Sub

    '--------------------------------------------------------------------------------------------------------------------------
    'Agent Member Functions
    '--------------------------------------------------------------------------------------------------------------------------
    Private Sub agent_LoadList()
        ' The bound table has a display column, a key column and a DataSet column for each row.
        ' Only DisplayName and ID are bound to the list box.
        Dim listTable As New DataTable

        Try
            'define columns
            listTable.Columns.Add("DisplayName", GetType(String))
            listTable.Columns.Add("ID", GetType(String))
            listTable.Columns.Add("agentOnSitList", GetType(DataSet))

            'load table
            'get all agents on site

            Dim rowNew As DataRow
            Dim recCount As Integer
            Dim agentRows() As DataRow

            ' SYSTEM accounts are removed by name before counting, so single-item mode depends on
            ' this filtered count and not on how many rows pass the role check below.
            agentRows = _dsAgentList.Tables("q_belmemex_belmemex_agent").Select("first_name<>'SYSTEM' AND last_name<>'SYSTEM'")

            ' Exactly one non-SYSTEM agent turns on single-item mode. With zero or several agents
            ' the flag keeps its current value.
            If agentRows.Length = 1 Then
                _isSingleItemEdit = True
            End If

            ListBoxItemList.Items.Clear()

            ' Single-item mode allows one selected row. Otherwise MultiExtended allows range and
            ' Ctrl selection, so the agent links can act on several rows at once.
            If _isSingleItemEdit Then
                ListBoxItemList.SelectionMode = SelectionMode.One
            Else
                ListBoxItemList.SelectionMode = SelectionMode.MultiExtended
            End If

            ListBoxItemList.DisplayMember = "DisplayName"
            ListBoxItemList.ValueMember = "ID"

            ' When agentRows is empty, GetUpperBound(0) is -1, so the loop body never runs and an
            ' empty table is bound.
            For recCount = 0 To agentRows.GetUpperBound(0)
                ' One role lookup is made per agent, and Rows(0) is taken as that agent's role. An
                ' empty result throws, which ends the whole load in the catch before the table is
                ' bound.
                Dim ds1 As DataSet = pdo.getAgentRoleList("", agentRows(recCount)("agent_uuid").ToString)
                Dim dr1 As DataRow = ds1.Tables("q_belmemex_agent_role_list").Rows(0)

                ' Compares the listed agent's ag_role_type_code with the active selection's code,
                ' and VB And/Or evaluate every operand. With an active code of 2, a user without
                ' global admin sees agents whose code is 2 or higher. A global admin sees only
                ' agents whose code is above 2. With an active code of 0, every agent is listed.
                If (Not ASI.hasGlobalAdmin And dr1("ag_role_type_code") >= ui.activeselection.agent.agent_role_type_code) Or (dr1("ag_role_type_code") > ui.activeselection.agent.agent_role_type_code) Or (ui.activeselection.agent.agent_role_type_code = 0) Then
                    rowNew = listTable.NewRow
                    rowNew.Item("DisplayName") = agentRows(recCount)("first_name") & " " & agentRows(recCount)("last_name")
                    rowNew.Item("ID") = agentRows(recCount)("agent_uuid").ToString
                    ' Each listed agent also carries its own on-site DataSet, which costs one pdo
                    ' call per row.
                    rowNew.Item("agentOnSitList") = pdo.getAgentOnSiteList(,, agentRows(recCount)("agent_uuid").ToString)


                    listTable.Rows.Add(rowNew)
                End If

            Next

            'populate combobox
            ListBoxItemList.DataSource = listTable
            ' In single-item mode the list is disabled after binding, so the user cannot change
            ' its selection.
            If _isSingleItemEdit Then
                ListBoxItemList.Enabled = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub agent_createLinks()
        Try
            Dim linknames() = {MultiLang.Translate("Edit Account"), MultiLang.Translate("Change site assignments"), MultiLang.Translate("Change group assignments"), MultiLang.Translate("Change account's status")}
            ' ReDim with linknames.Length makes slots 0 to Length, which is one more slot than
            ' there are names. Only the first Length slots are filled, and the last one stays
            ' Nothing.
            ReDim _linklabelArraySidebar(linknames.Length)

            Linklabel0.Text = linknames(0)
            _linklabelArraySidebar(0) = Linklabel0

            Dim i As Int16
            For i = 1 To linknames.GetUpperBound(0)
                Dim link1 As New LinkLabel

                link1.Font = Linklabel0.Font
                link1.ActiveLinkColor = Linklabel0.ActiveLinkColor
                link1.LinkColor = Linklabel0.LinkColor
                link1.DisabledLinkColor = Linklabel0.DisabledLinkColor
                link1.AutoSize = True
                link1.Text = linknames(i)
                bodySC.Panel2.Controls.Add(link1)
                link1.Left = Linklabel0.Left
                ' Each new link sits 1 pixel below the one before it. With Linklabel0 at Top 10
                ' and Height 17, link 1 gets Top 28. If link 1 is also 17 high, link 2 gets Top
                ' 46.
                link1.Top = (_linklabelArraySidebar(i - 1).Top + _linklabelArraySidebar(i - 1).Height) + 1
                _linklabelArraySidebar(i) = link1
            Next i
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The links must exist before handlers are attached by index, so createLinks runs first. The
    ''' index order here follows the order of the linknames array.
    ''' </summary>
    Private Sub agent_AddEventHandlers()
        Try
            agent_createLinks()
            AddHandler ListBoxItemList.SelectedIndexChanged, AddressOf ListBoxItemList_SelectionChanged
            AddHandler _linklabelArraySidebar(0).Click, AddressOf agent_EditAccount_Click
            AddHandler _linklabelArraySidebar(1).Click, AddressOf agent_EditSites_Click
            AddHandler _linklabelArraySidebar(2).Click, AddressOf agent_EditGroups_Click
            AddHandler _linklabelArraySidebar(3).Click, AddressOf agent_EditAccountStatus_Click
            AddHandler ButtonClose.Click, AddressOf buttonClose_Click
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' For agents, only the Edit Account link requires exactly one selected row. The other agent
    ''' links stay enabled with several rows selected and receive all of them.
    ''' </summary>
    Private Sub ChangeAgentLinkEnableProperty()
        Try
            If _isSingleItemSelected Then
                _linklabelArraySidebar(0).Enabled = True

            Else
                _linklabelArraySidebar(0).Enabled = False

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ChangeSiteLinkEnableProperty()
        Try
            If _isSingleItemSelected Then
                _linklabelArraySidebar(0).Enabled = True
                _linklabelArraySidebar(0).Enabled = True
                _linklabelArraySidebar(0).Enabled = True
            Else
                _linklabelArraySidebar(0).Enabled = False
                _linklabelArraySidebar(0).Enabled = False
                _linklabelArraySidebar(0).Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hands every selected agent row to AccountManager under the "editpdmaagent_sites" key. The
    ''' other agent click handlers below follow the same pattern with different keys.
    ''' </summary>
    Private Sub agent_EditSites_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If agent_getdsAgentListSelection() = True Then
                Dim ao As New accountInterfaceObject
                ao.interfaceDataSet = _dsAgentListSelection
                Dim am As New AccountManager
                am.internalMethodInterface("editpdmaagent_sites", ao)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The same hand-off with the "editpdmaagent" key. ChangeAgentLinkEnableProperty enables this
    ''' link only while exactly one agent is selected.
    ''' </summary>
    Private Sub agent_EditAccount_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If agent_getdsAgentListSelection() = True Then
                Dim ao As New accountInterfaceObject
                ao.interfaceDataSet = _dsAgentListSelection
                Dim am As New AccountManager
                am.internalMethodInterface("editpdmaagent", ao)

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub agent_EditGroups_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If agent_getdsAgentListSelection() = True Then
                Dim ao As New accountInterfaceObject
                ao.interfaceDataSet = _dsAgentListSelection
                Dim am As New AccountManager
                am.internalMethodInterface("editpdmaagent_groups", ao)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub agent_EditAccountStatus_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If agent_getdsAgentListSelection() = True Then
                Dim ao As New accountInterfaceObject
                ao.interfaceDataSet = _dsAgentListSelection
                Dim am As New AccountManager
                am.internalMethodInterface("editpdmaagent_status", ao)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected agents' source rows into a new DataSet holding one table with the source
    ''' schema. It returns True whenever no exception occurs, even with nothing selected. In that
    ''' case _dsAgentListSelection keeps its previous value, which is Nothing before the first
    ''' selection. After an exception it returns the Boolean default, False.
    ''' </summary>
    Private Function agent_getdsAgentListSelection() As Boolean
        Try
            If ListBoxItemList.SelectedItems.Count > 0 Then
                _dsAgentListSelection = New DataSet
                Dim table As DataTable
                Dim dr() As DataRow
                table = _dsAgentList.Tables("q_belmemex_belmemex_agent").Clone

                For Each item As Object In ListBoxItemList.SelectedItems
                    ' The list is bound to a DataTable, so each selected item is a DataRowView and
                    ' item("ID") reads the agent_uuid stored at load. Only the first matching
                    ' source row is imported.
                    dr = _dsAgentList.Tables("q_belmemex_belmemex_agent").Select("agent_uuid='" & item("ID").ToString & "'")
                    If dr.Length > 0 Then
                        table.ImportRow(dr(0))
                    End If
                Next
                _dsAgentListSelection.Tables.Add(table)
            End If
            Return True

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Single-item mode is judged on every row of the group table. The list itself shows only rows
    ''' of group type 1, sorted by name.
    ''' </summary>
    Private Sub group_LoadList()
        Dim listTable As New DataTable
        Try
            'define columns
            listTable.Columns.Add("DisplayName", GetType(String))
            listTable.Columns.Add("ID", GetType(String))
            listTable.Columns.Add("AgentGroupOnSiteList", GetType(DataSet))


            'load table
            Dim rowNew As DataRow
            Dim recCount As Integer
            Dim groupRows() As DataRow

            ' With exactly one group row in the table, the list becomes single-select and
            ' disabled, even if that row is not type 1 and so is not listed.
            If _dsGroupList.Tables("q_belmemex_agent_group_list").Rows.Count = 1 Then
                _isSingleItemEdit = True
            End If

            ListBoxItemList.Items.Clear()

            If _isSingleItemEdit Then
                ListBoxItemList.SelectionMode = SelectionMode.One
            Else
                ListBoxItemList.SelectionMode = SelectionMode.MultiExtended
            End If

            ListBoxItemList.DisplayMember = "DisplayName"
            ListBoxItemList.ValueMember = "ID"

            groupRows = _dsGroupList.Tables("q_belmemex_agent_group_list").Select("belmemex_agent_group_type_id=1", "name asc")
            For recCount = 0 To groupRows.Length - 1
                With groupRows(recCount)
                    rowNew = listTable.NewRow
                    rowNew.Item("DisplayName") = .Item("name")
                    rowNew.Item("ID") = .Item("agent_group_id")

                    ' When the ASI cache exists, every row receives the same whole on-site
                    ' DataSet. Otherwise a list for that group alone is fetched from pdo.
                    If ASI.dsAgentGroupOnSiteList Is Nothing Then
                        rowNew.Item("AgentGroupOnSiteList") = pdo.getAgentGroupOnSiteList(, .Item("agent_group_id"))
                    Else
                        rowNew.Item("AgentGroupOnSiteList") = ASI.dsAgentGroupOnSiteList
                    End If

                    listTable.Rows.Add(rowNew)

                End With
            Next

            'populate combobox
            ListBoxItemList.DataSource = listTable
            If _isSingleItemEdit Then
                ListBoxItemList.Enabled = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub group_createLinks()
        Try
            Dim linkNames() = {MultiLang.Translate("Edit This Group"), MultiLang.Translate("Account assignments"), MultiLang.Translate("Remove")}
            ' Three names produce four slots here, and slot 3 stays Nothing.
            ReDim _linklabelArraySidebar(linkNames.Length)

            Linklabel0.Text = linkNames(0)
            _linklabelArraySidebar(0) = Linklabel0

            Dim i As Int16
            For i = 1 To linkNames.GetUpperBound(0)
                Dim link1 As New LinkLabel

                link1.Font = Linklabel0.Font
                link1.ActiveLinkColor = Linklabel0.ActiveLinkColor
                link1.LinkColor = Linklabel0.LinkColor
                link1.DisabledLinkColor = Linklabel0.DisabledLinkColor
                link1.AutoSize = True
                link1.Text = linkNames(i)
                bodySC.Panel2.Controls.Add(link1)
                link1.Left = Linklabel0.Left
                link1.Top = (_linklabelArraySidebar(i - 1).Top + _linklabelArraySidebar(i - 1).Height) + 1
                _linklabelArraySidebar(i) = link1
            Next i


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Link 0 edits the group details, link 1 opens account assignments and link 2 removes the
    ''' group.
    ''' </summary>
    Private Sub group_AddEventHandlers()
        Try
            group_createLinks()
            AddHandler ListBoxItemList.SelectedIndexChanged, AddressOf ListBoxItemList_SelectionChanged
            AddHandler _linklabelArraySidebar(0).Click, AddressOf group_EditDetails_Click
            AddHandler _linklabelArraySidebar(1).Click, AddressOf group_EditAccounts_Click
            AddHandler _linklabelArraySidebar(2).Click, AddressOf group_RemoveGroup_Click
            AddHandler ButtonClose.Click, AddressOf buttonClose_Click
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ChangeGroupLinkEnableProperty()
        Try
            If _isSingleItemSelected Then
                _linklabelArraySidebar(0).Enabled = True
                _linklabelArraySidebar(2).Enabled = True
                _linklabelArraySidebar(3).Enabled = True
            Else
                _linklabelArraySidebar(0).Enabled = False
                _linklabelArraySidebar(2).Enabled = False
                _linklabelArraySidebar(3).Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub group_EditSites_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If group_getdsGroupListSelection() = True Then
                Dim ao As New accountInterfaceObject
                ao.interfaceDataSet = _dsGroupListSelection
                Dim am As New AccountManager
                am.internalMethodInterface("editgroup_sites", ao)

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub group_EditDetails_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If group_getdsGroupListSelection() = True Then
                Dim ao As New accountInterfaceObject
                ao.interfaceDataSet = _dsGroupListSelection
                Dim am As New AccountManager
                am.internalMethodInterface("editenterprisegroup_details", ao)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the agent-on-group dialog modally for the first selected group only, passing its id
    ''' and group type. Editing is allowed only when the logged-in agent's role code is 0.
    ''' </summary>
    Private Sub group_EditAccounts_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If group_getdsGroupListSelection() = True Then

                Dim frmgroups As New FormAgentOnGroupfromgroup
                frmgroups.setGroupID = _dsGroupListSelection.Tables("q_belmemex_agent_group_list").Rows(0)("agent_group_id")
                frmgroups.setGroupTypeID = _dsGroupListSelection.Tables("q_belmemex_agent_group_list").Rows(0)("belmemex_agent_group_type_id")

                Dim canedit As Boolean = True

                'account owner and admin trumps all
                If Not (ASI.loggedInAgent.agent_role_type_code = 0) Then
                    canedit = False
                End If

                frmgroups.FormInitialize(canedit)
                frmgroups.StartPosition = FormStartPosition.CenterScreen
                frmgroups.ShowDialog()

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub group_RemoveGroup_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' AndAlso makes RemoveGroup run only after the selection has been built, and the
            ' success message appears only when RemoveGroup returns True. The list is not reloaded
            ' here.
            If group_getdsGroupListSelection() = True AndAlso RemoveGroup(_dsGroupListSelection) = True Then
                MessageBox.Show(MultiLang.Translate("Group removed successfully"), MultiLang.Translate("Remove Status"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Works like the agent version but matches rows on agent_group_id, and returns the same values
    ''' in the same cases.
    ''' </summary>
    Private Function group_getdsGroupListSelection() As Boolean
        Try
            If ListBoxItemList.SelectedItems.Count > 0 Then
                _dsGroupListSelection = New DataSet
                Dim table As DataTable
                Dim dr() As DataRow
                table = _dsGroupList.Tables("q_belmemex_agent_group_list").Clone

                For Each item As Object In ListBoxItemList.SelectedItems
                    dr = _dsGroupList.Tables("q_belmemex_agent_group_list").Select("agent_group_id='" & item("ID") & "'")
                    If dr.Length > 0 Then
                        table.ImportRow(dr(0))
                    End If
                Next
                _dsGroupListSelection.Tables.Add(table)
            End If
            Return True

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Site rows are limited to rstat_type_code 1 and ordered by user_tag_ident. Single-item mode
    ''' is decided on that count, before the lc_virtual_sg filter below removes any rows.
    ''' </summary>
    Private Sub site_LoadList()
        Dim listTable As New DataTable
        Try
            'define columns
            listTable.Columns.Add("DisplayName", GetType(String))
            listTable.Columns.Add("ID", GetType(String))
            listTable.Columns.Add("SiteList", GetType(DataSet))

            'load table
            Dim rowNew As DataRow
            Dim recCount As Integer
            Dim siteRows() As DataRow

            siteRows = _dsSiteList.Tables("site").Select("rstat_type_code = 1", "user_tag_ident asc")

            If siteRows.Length = 1 Then
                _isSingleItemEdit = True
            End If

            ListBoxItemList.Items.Clear()

            If _isSingleItemEdit Then
                ListBoxItemList.SelectionMode = SelectionMode.One
            Else
                ListBoxItemList.SelectionMode = SelectionMode.MultiExtended
            End If

            ListBoxItemList.DisplayMember = "DisplayName"
            ListBoxItemList.ValueMember = "ID"

            For recCount = 0 To siteRows.GetUpperBound(0)

                ' Rows whose lc_virtual_sg text equals DBNull's text, which is what a null column
                ' gives, are left out. Only the remaining rows are listed.
                If (siteRows(recCount)("lc_virtual_sg").ToString = System.DBNull.Value.ToString) Then
                Else
                    rowNew = listTable.NewRow
                    rowNew.Item("DisplayName") = siteRows(recCount)("user_tag_ident")
                    rowNew.Item("ID") = siteRows(recCount)("site_code")
                    ' Each listed site stores its own pdo.getSitesList result, fetched with one
                    ' call per row.
                    rowNew.Item("SiteList") = pdo.getSitesList(siteRows(recCount)("site_code"))

                    listTable.Rows.Add(rowNew)
                End If
            Next

            'populate combobox
            ListBoxItemList.DataSource = listTable
            If _isSingleItemEdit Then
                ListBoxItemList.Enabled = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub site_createLinks()
        Try
            Dim linkNames() = {MultiLang.Translate("Edit this site"), MultiLang.Translate("Create group for this site"), MultiLang.Translate("Account assignments"), MultiLang.Translate("Remove")}
            ReDim _linklabelArraySidebar(linkNames.Length)

            Linklabel0.Text = linkNames(0)
            _linklabelArraySidebar(0) = Linklabel0

            Dim i As Int16
            For i = 1 To linkNames.GetUpperBound(0)
                Dim link1 As New LinkLabel

                link1.Font = Linklabel0.Font
                link1.ActiveLinkColor = Linklabel0.ActiveLinkColor
                link1.LinkColor = Linklabel0.LinkColor
                link1.DisabledLinkColor = Linklabel0.DisabledLinkColor
                link1.AutoSize = True
                link1.Text = linkNames(i)
                bodySC.Panel2.Controls.Add(link1)
                link1.Left = Linklabel0.Left
                link1.Top = (_linklabelArraySidebar(i - 1).Top + _linklabelArraySidebar(i - 1).Height) + 1
                _linklabelArraySidebar(i) = link1
            Next i


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Link 0 edits the site, link 1 creates a group, link 2 opens account assignments and link 3
    ''' removes the site.
    ''' </summary>
    Private Sub site_AddEventHandlers()
        Try
            site_createLinks()
            AddHandler ListBoxItemList.SelectedIndexChanged, AddressOf ListBoxItemList_SelectionChanged
            AddHandler _linklabelArraySidebar(0).Click, AddressOf site_EditSite_Click
            AddHandler _linklabelArraySidebar(1).Click, AddressOf site_CreatGroup_Click
            AddHandler _linklabelArraySidebar(2).Click, AddressOf site_AgentOnSite_Click
            AddHandler _linklabelArraySidebar(3).Click, AddressOf site_RemoveSite_Click
            AddHandler ButtonClose.Click, AddressOf buttonClose_Click
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads the ID from the first selected item directly, without building a selection DataSet.
    ''' With nothing selected, SelectedItem is Nothing, the access throws and the empty catch
    ''' swallows the error. The sidebar is collapsed in that state anyway.
    ''' </summary>
    Private Sub site_EditSite_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim ao As New accountInterfaceObject
            ao.siteCode = ListBoxItemList.SelectedItem.Row.item("ID")
            Dim am As New AccountManager
            am.internalMethodInterface("editsite", ao)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds _dsSiteListSelection, but passes the wizard only the site code of the first selected
    ''' item. The wizard is then shown modally after FormInitialize(False).
    ''' </summary>
    Private Sub site_CreatGroup_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If site_getdssiteListSelection() = True Then
                Dim frmcreategroup As New frmCreateGroupWizard

                frmcreategroup.siteCode = ListBoxItemList.SelectedItem.row.item("ID")
                frmcreategroup.FormInitialize(False)
                frmcreategroup.StartPosition = FormStartPosition.CenterScreen
                frmcreategroup.ShowDialog()

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the agent-on-site dialog for the first selected site only, in the same way as the
    ''' group wizard.
    ''' </summary>
    Private Sub site_AgentOnSite_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If site_getdssiteListSelection() = True Then
                Dim frmaccount As New FormAgentOnSiteFromSite

                frmaccount.siteCode = ListBoxItemList.SelectedItem.row.item("ID")
                frmaccount.FormInitialize(False)
                frmaccount.StartPosition = FormStartPosition.CenterScreen
                frmaccount.ShowDialog()

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes the first selected item and then asks AccountManager to refresh the "site"
    ''' interface. The refresh runs whatever Removesite returns, unless Removesite throws.
    ''' </summary>
    Private Sub site_RemoveSite_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Removesite(ListBoxItemList.SelectedItem)
            Dim ao As New accountInterfaceObject
            ao.refreshInterfaceName = "site"
            Dim am As New AccountManager
            am.internalMethodInterface("refresh", ao)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Works like the agent version but matches rows in the "site" table by site_code, and returns
    ''' the same values in the same cases.
    ''' </summary>
    Private Function site_getdssiteListSelection() As Boolean
        Try
            If ListBoxItemList.SelectedItems.Count > 0 Then
                _dsSiteListSelection = New DataSet
                Dim table As DataTable
                Dim dr() As DataRow
                table = _dsSiteList.Tables("site").Clone 'get table schema only

                For Each item As Object In ListBoxItemList.SelectedItems
                    dr = _dsSiteList.Tables("site").Select("site_code='" & item("ID") & "'")
                    If dr.Length > 0 Then
                        table.ImportRow(dr(0))
                    End If
                Next
                _dsSiteListSelection.Tables.Add(table)
            End If
            Return True

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The AddEventHandlers routines attach this handler only after DataSource has been set, so the
    ''' binding during load never reaches it. The sidebar panel is shown only while at least one
    ''' item is selected.
    ''' </summary>
    Private Sub ListBoxItemList_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        If ListBoxItemList.SelectedItems.Count > 0 Then
            bodySC.Panel2Collapsed = False
        Else
            bodySC.Panel2Collapsed = True
        End If

        If ListBoxItemList.SelectedItems.Count = 1 Then
            _isSingleItemSelected = True
        Else
            _isSingleItemSelected = False
        End If

        ' By this point the sidebar links have been created, so the type-specific routine can
        ' enable or disable them by index.
        Select Case _selectionType.ToLower
            Case "agent"
                ChangeAgentLinkEnableProperty()
            Case "group"
                ChangeGroupLinkEnableProperty()
            Case "site"
                ChangeSiteLinkEnableProperty()
        End Select

    End Sub

    Private Sub buttonClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

End Class
End Namespace
