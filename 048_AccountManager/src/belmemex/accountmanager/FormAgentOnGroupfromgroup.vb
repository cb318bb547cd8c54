' Lets the user choose which agents belong to one agent group through a list of check boxes, and
' saves the changes. FormInitialize loads agents, groups and memberships, lays out the header, and
' builds one check box per agent the current user may manage. Each box's Tag records the
' membership state last saved. Apply or OK compares each box with that state, queues new
' memberships in a template dataset and dropped ones in a removal dataset, and sends both through
' pdo. It then reloads the memberships, resets the saved states and asks the account manager to
' refresh. For groups of type "1", newly added agents are also put on each site the group is on.
Imports belmemex.util

Namespace belmemex.accountmanager
Public Class FormAgentOnGroupfromgroup
    Inherits clsAccountManagerUtil


    ''' <summary>
    ''' One box per listed agent, in display order; filled by LoadAgentsList and read by
    ''' UpdateCheckBoxSite and applychanges.
    ''' </summary>
    Private _checkBoxesSite() As CheckBox
    ''' <summary>
    ''' Set when the group list has at most one row; only then does getPanelLabel build the label
    ''' panel.
    ''' </summary>
    Private _isSingleAgentGroupEdit As Boolean

    Private _dsAgentList As DataSet
    Private _dsAgentGroupList As DataSet
    Private _dsAgentOnGroupList As DataSet
    Private _dsAgentGroupOnSiteList As DataSet
    ''' <summary>
    ''' Pending removals: rows copied in by datasetEditOrInsert and sent to removeAgentOnGroup on
    ''' apply.
    ''' </summary>
    Private _dsRemoveAgentOnGroupList As DataSet
    ''' <summary>
    ''' Pending inserts: new membership rows built by datasetEditOrInsert and sent to
    ''' createAgentOnGroup on apply.
    ''' </summary>
    Private _dsAgentOnGroupTemplate As DataSet
    Private _groupID As String
    ''' <summary>
    ''' Compared with "1" in applychanges and getCreateAgentOnSiteList; the empty default matches no
    ''' type, so site rows are skipped.
    ''' </summary>
    Private _groupTypeID As String = ""

    Public WriteOnly Property setGroupID() As String
        Set(ByVal value As String)
            _groupID = value
        End Set
    End Property

    Public WriteOnly Property setGroupTypeID() As String
        Set(ByVal value As String)
            _groupTypeID = value
        End Set
    End Property

    Public Class clsFormId
        Public NoIdentification As Byte
    End Class

    Public formid As New clsFormId

    Public Sub New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property setdsAgentGroupList As DataSet
        Set(ByVal ds As DataSet)
            _dsAgentGroupList = ds
        End Set
    End Property

    ''' <summary>
    ''' Call after setGroupID and setGroupTypeID, because the loads below filter by _groupID. A list
    ''' passed through setdsAgentGroupList is replaced here. On a failed load the error is shown and
    ''' only Cancel stays usable.
    ''' </summary>
    Public Sub FormInitialize(Optional enable_interface As Boolean = True)
        Try

            ' The group-on-site list is loaded once and kept in the shared ASI cache for later
            ' forms.
            If ASI.dsAgentGroupOnSiteList Is Nothing Then
                _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
                ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList
            Else
                _dsAgentGroupOnSiteList = ASI.dsAgentGroupOnSiteList
            End If

            _dsAgentList = pdo.getAgentList
            _dsAgentList = filterDeletedAgents(_dsAgentList)
            _dsAgentGroupList = pdo.getAgentGroupList
            ' A cached membership list is reused if present, but a freshly loaded one is not
            ' stored back here; applychanges stores its reload.
            If ASI.dsAgentOnGroupList Is Nothing Then
                _dsAgentOnGroupList = pdo.getProcessAgentOnGroupList
            Else
                _dsAgentOnGroupList = ASI.dsAgentOnGroupList
            End If
            ' With no account in a group yet the list comes back without its table: the template gives it.
            If Not _dsAgentOnGroupList.Tables.Contains("q_belmemex_agent_on_group") Then _dsAgentOnGroupList = pdo.getAgentOnGroupTemplate
            _dsRemoveAgentOnGroupList = _dsAgentOnGroupList.Clone
            _dsAgentOnGroupTemplate = pdo.getAgentOnGroupTemplate

            If _dsAgentGroupList.Tables("q_belmemex_agent_group_list").Rows.Count <= 1 Then
                _isSingleAgentGroupEdit = True
            End If

            getPanelLabel()
            _dsRemoveAgentOnGroupList = _dsAgentOnGroupList.Clone


            LoadAgentsList()


            AddEventHandlers()

            UpdateCheckBoxSite()

            ' Passing False shows the list read-only, with only Cancel working.
            ButtonApply.Enabled = enable_interface
            ButtonOK.Enabled = enable_interface

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ButtonApply.Enabled = False
            ButtonOK.Enabled = False
        End Try
    End Sub

    'private functions

    Private Sub getPanelLabel()
        Try
            ' Space in the top panel beyond the description and the label, kept when the label
            ' height changes. For example, top 200, description 50, label 30 gives 120; a 40-high
            ' label panel then makes the top 50 + 40 + 120 = 210.
            Dim panelAvailableHeight As Integer = Me.PanelTop.Height - Me.PanelTopDescription.Height - Me.PanelLabel.Height
            Dim panelTopDescriptionHeight = Me.PanelTopDescription.Height
            Dim ct_Panel As Panel = Nothing
            If _isSingleAgentGroupEdit = True Then
                ct_Panel = BuildAgentGroupLabelPanel(_dsAgentGroupList, Me.LabelTopMessage)
            End If

            If (Not ct_Panel Is Nothing) Then
                Me.PanelLabel.Height = ct_Panel.Height
                Me.PanelTop.Height = panelTopDescriptionHeight + ct_Panel.Height + panelAvailableHeight
                Me.PanelLabel.Controls.Add(ct_Panel)
                ct_Panel.Dock = DockStyle.Fill
            Else
                Me.PanelLabel.Height = 0
                ' Without a label panel the top keeps the description height plus that
                ' extra space.
                Me.PanelTop.Height = panelTopDescriptionHeight + panelAvailableHeight
            End If

            ' The bar is added after the label panel and docked to the bottom of the top panel.
            Dim bar As Panel = Me.BuildBarPanel
            Me.PanelTop.Controls.Add(bar)
            bar.Dock = DockStyle.Bottom
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LoadAgentsList()
        Try

            Dim pb_Text As New CheckBox

            '   Retrieve Agents
            Dim arr_row() As DataRow = Me._dsAgentList.Tables("q_belmemex_agent_list").Select("agent_uuid<>'" & System.Guid.Empty.ToString & "'", "name ASC")

            'retrieve current assignment
            Dim arr_row_current_assignments() As DataRow = _dsAgentOnGroupList.Tables("q_belmemex_agent_on_group").Select("agent_group_id='" & _groupID & "'")

            ' The measuring surface comes from a throwaway check box and is released after the
            ' loop.
            Dim g As Graphics = pb_Text.CreateGraphics

            Dim i As Integer


            'Build checkbox for each agent
            Dim arr_chbox As New ArrayList
            Dim index_error As Integer = 0
            For index = 0 To arr_row.GetUpperBound(0)
                ' One role query per agent; only the first role row is compared, and an agent with
                ' no role rows gets no box.
                Dim ds_R As DataSet = pdo.getAgentRoleList("", arr_row(index).Item("agent_uuid").ToString)
                If ds_R.Tables("q_belmemex_agent_role_list").Rows.Count > 0 Then
                    Dim dr_ar As DataRow = ds_R.Tables("q_belmemex_agent_role_list").Rows(0)
                    ' An agent is listed when its role code is above the user's, or equal to it
                    ' and ASI.hasGlobalAdmin is false, or when the user's code is 0. With a user
                    ' code of 2, an agent coded 3 is always listed, an agent coded 2 only without
                    ' global admin, and an agent coded 1 never.
                    If (((Not ASI.hasGlobalAdmin) And dr_ar("ag_role_type_code") >= ui.activeselection.agent.agent_role_type_code) _
                                 Or dr_ar("ag_role_type_code") > ui.activeselection.agent.agent_role_type_code) _
                                 Or ui.activeselection.agent.agent_role_type_code = 0 Then

                        pb_Text = New CheckBox
                        pb_Text.ThreeState = False
                        pb_Text.CheckState = CheckState.Unchecked
                        ' The initial tick from the current assignments is overwritten by
                        ' UpdateCheckBoxSite, which also sets the saved state.
                        For Each rcheck As DataRow In arr_row_current_assignments
                            If rcheck("agent_uuid").ToString = arr_row(index).Item("agent_uuid").ToString Then
                                pb_Text.Checked = True
                            End If
                        Next
                        pb_Text.Text = arr_row(index).Item("name")
                        Dim sizeText As Size = Global.belmemex.util.General.MeasureDisplayStringWidth(g, pb_Text.Text, pb_Text.Font)

                        ' Adds 25 pixels for the box glyph plus 5% slack on the text; text 100
                        ' wide gives 130.
                        pb_Text.Width = 25 + sizeText.Width + (sizeText.Width * 0.05)
                        pb_Text.Height = 5 + sizeText.Height
                        ' Slot 0 holds the agent row and slot 1 the saved state (1 in the group, 0
                        ' not), filled in later by UpdateCheckBoxSite.
                        pb_Text.Tag = New Object() {arr_row(index), Nothing}
                        Me.PanelGroupsList.Controls.Add(pb_Text)

                        pb_Text.Left = 10
                        ' Subtracting the skipped count keeps the boxes packed. If agent 1 of
                        ' agents 0 to 2 is skipped, agent 2 sits at 1 × height.
                        pb_Text.Top = (index - index_error) * pb_Text.Height

                        arr_chbox.Add(pb_Text)
                    Else
                        index_error = index_error + 1
                    End If
                Else
                    index_error = index_error + 1
                End If
            Next
            g.Dispose()
            ' With no agents listed this gives an empty array, because ReDim to -1 yields zero
            ' elements.
            ReDim Me._checkBoxesSite(arr_chbox.Count - 1)
            For i = 0 To Me._checkBoxesSite.Length - 1
                Me._checkBoxesSite(i) = arr_chbox(i)
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub AddEventHandlers()
        Try
            AddHandler ButtonApply.Click, AddressOf Me.buttonApply_Click
            AddHandler ButtonOK.Click, AddressOf Me.buttonOK_Click
            AddHandler ButtonCancel.Click, AddressOf Me.buttonCancel_Click
        Catch ex As Exception

        End Try

    End Sub
    Private Sub UpdateCheckBoxSite()
        Try
            Dim checbox As CheckBox
            ' If LoadAgentsList stopped before filling the array, this loop throws and the empty
            ' Catch hides it.
            For Each checbox In Me._checkBoxesSite
                ' This reads the agent row's column at position 1, not by name, so column order in
                ' q_belmemex_agent_list decides what is matched.
                Dim arr_row() As DataRow = _dsAgentOnGroupList.Tables("q_belmemex_agent_on_group").Select("agent_group_id ='" & _groupID & "' AND agent_uuid ='" & checbox.Tag(0)(1).ToString & "'")
                If arr_row.Length > 0 Then
                    checbox.CheckState = CheckState.Checked
                    ' Records the saved state that applychanges compares against, so only boxes
                    ' the user toggled are sent.
                    checbox.Tag(1) = 1
                Else
                    checbox.CheckState = CheckState.Unchecked
                    checbox.Tag(1) = 0
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    'Event Handlers
    Private Sub buttonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.applychanges()
    End Sub


    'Buttons
    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Closes only after applychanges returns; an exception from it leaves the form open.
        If Me.applychanges = True Then
            Me.Close()
        End If
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Function applychanges() As Boolean
        'save information and reload all forms.

        Dim debuginfo As String = ""
        Dim check As CheckBox

        For Each check In Me._checkBoxesSite
            ' Only boxes whose state differs from the saved state in Tag(1) queue a change.
            If (check.CheckState = CheckState.Checked And check.Tag(1) <> 1) Or (check.CheckState = CheckState.Unchecked And check.Tag(1) <> 0) Then
                Select Case check.CheckState
                    Case CheckState.Unchecked
                        datasetEditOrInsert(check.Tag(0), 0)
                    Case CheckState.Checked
                        datasetEditOrInsert(check.Tag(0), 1)
                End Select
            End If
        Next
        ' New membership rows exist only for boxes ticked here, so creation runs only when
        ' something was added.
        If _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").Rows.Count > 0 Then
            pdo.createAgentOnGroup(_dsAgentOnGroupTemplate, ui.activeSelection.site.site_code)
            'populate the workspace list 
            If _groupTypeID = "1" Then
                ' Site rows are built from the new membership rows before they are replaced with a
                ' blank template below.
                Dim aos_ds As DataSet = getCreateAgentOnSiteList()
                If Not aos_ds Is Nothing Then
                    If aos_ds.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
                        pdo.createAgentOnSite(aos_ds, ui.activeSelection.site.site_code)
                    End If
                End If
            End If
        End If

        'UI can select agents to delete in this process
        
        If Me._dsRemoveAgentOnGroupList.Tables("q_belmemex_agent_on_group").Rows.Count > 0 Then
            pdo.removeAgentOnGroup(_dsRemoveAgentOnGroupList)
        End If
        ' When nothing was queued, nothing is reloaded or refreshed.
        If _dsRemoveAgentOnGroupList.Tables("q_belmemex_agent_on_group").Rows.Count = 0 And _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").Rows.Count = 0 Then
            Return True
        End If

        ' Saved changes are cleared by loading a fresh template and membership list and re-cloning
        ' the removal set. UpdateCheckBoxSite then takes the new saved states, so a second Apply
        ' sends only later changes.
        Me._dsAgentOnGroupTemplate = pdo.getAgentOnGroupTemplate
        ASI.dsAgentOnGroupList = pdo.getAgentOnGroupList()
        Me._dsAgentOnGroupList = ASI.dsAgentOnGroupList
        _dsRemoveAgentOnGroupList = _dsAgentOnGroupList.Clone

        UpdateCheckBoxSite()
        Dim dpcomp As New accountInterfaceObject
        dpcomp.refreshInterfaceName = "group"
        dpcomp.agentGroupID = _groupID

        'refresh data tree view
        Dim accountManagerForm As New AccountManager
        ' Asks a new AccountManager instance to refresh its "group" view for this group id.
        accountManagerForm.internalMethodInterface("refresh", dpcomp)

        Return True

    End Function

    ' Get a dataset containing a list of sites that a bunch of agents ( agent on the agent group i am updating) 
    ' need to be added to. This will enable the agents to see processing work on other sites that might be 
    ' added to the workspace
    Private Function getCreateAgentOnSiteList() As DataSet
        ' The agent-on-site list is fetched fresh from pdo on each call rather than from a cache.
        Dim dsAgentOnSiteList As DataSet = pdo.getAgentOnSiteList
        Dim aos_ds As DataSet = pdo.getAgentOnSiteTemplate
        Dim dsAgentGroupOnSiteList As DataSet = _dsAgentGroupOnSiteList
        ' check whether the agents are in the workspace list
        ' if not, contruct a template ds 
        Dim gw_rows() As DataRow = dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select("agent_group_id='" & _groupID & "'")
        Dim dr As DataRow

        For Each dr In _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group").Rows
            Dim uuid As String = dr("agent_uuid").ToString
            ' Each new site row takes its org_agent_site from the membership row built by
            ' datasetEditOrInsert.
            Dim org_agent_site As String = dr("org_agent_site")
            Dim gw_row As DataRow
            For Each gw_row In gw_rows
                Dim site_code As String = gw_row("site_code")
                ' A row is added only when the agent is not already on that site, so existing
                ' links are not created twice.
                If dsAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Select("agent_uuid='" + uuid + "' AND site_code='" + site_code + "'").Length = 0 Then
                    Dim aos_dt As DataTable = aos_ds.Tables("q_belmemex_agent_on_site_list")
                    Dim aos_dr As DataRow = aos_dt.NewRow
                    aos_dr("org_agent_site") = org_agent_site
                    aos_dr("agent_uuid") = uuid
                    aos_dr("site_code") = site_code
                    aos_dt.Rows.Add(aos_dr)
                End If
                ' applychanges calls this only for type "1", so there every site of the group is
                ' checked; any other type would stop after the first site.
                If _groupTypeID <> "1" Then Exit For
            Next
        Next
        Return aos_ds
    End Function

    ''' <summary>
    ''' Queues one change for one agent row: a removal if the membership exists and is_insert is 0,
    ''' an insert if it does not exist and is_insert is 1; other pairs do nothing.
    ''' </summary>
    Private Sub datasetEditOrInsert(ByVal combo_box_tag_datarow As DataRow, ByVal is_insert As Int16)
        'Edit or insert the data in the group
        Try
            Dim strID As String = "agent_group_id='" & _groupID & "'"
            Dim arr_row_group() As DataRow = _dsAgentGroupList.Tables("q_belmemex_agent_group_list").Select(strID)
            Dim arr_row_agent_on_group() As DataRow = _dsAgentOnGroupList.Tables("q_belmemex_agent_on_group").Select(strID & " AND agent_uuid='" & combo_box_tag_datarow("agent_uuid").ToString & "'")
            Dim arr_row_agent() As DataRow = _dsAgentList.Tables("q_belmemex_agent_list").Select("agent_uuid = '" & combo_box_tag_datarow.Item("agent_uuid").ToString & "'")

            If arr_row_agent_on_group.Length > 0 Then 'if exist
                If is_insert = 0 Then
                    ' ImportRow copies the existing membership row, keeping its values for
                    ' removeAgentOnGroup.
                    _dsRemoveAgentOnGroupList.Tables("q_belmemex_agent_on_group").ImportRow(arr_row_agent_on_group(0))
                End If
            Else
                If is_insert = 1 Then
                    Dim dtAOGT As DataTable = _dsAgentOnGroupTemplate.Tables("q_belmemex_agent_on_group")
                    Dim dr As DataRow = dtAOGT.NewRow
                    ' Group fields come from the first matching group row. If the group id is not
                    ' in the group list, indexing row 0 throws and the Catch shows the error
                    ' without queuing the insert.
                    dr.Item("agent_group_id") = arr_row_group(0).Item("agent_group_id")
                    dr.Item("agent_group_name") = arr_row_group(0).Item("name")
                    dr.Item("group_description") = arr_row_group(0).Item("group_description")
                    dr.Item("rights") = arr_row_group(0).Item("rights")
                    dr.Item("agent_uuid") = combo_box_tag_datarow.Item("agent_uuid").ToString
                    dr.Item("org_agent_site") = arr_row_agent(0).Item("org_agent_site")
                    dtAOGT.Rows.Add(dr)
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

End Class
End Namespace
