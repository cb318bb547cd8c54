' Lets the user assign agent groups to sites through a column of check boxes, one per active site
' of the licensed enterprise, and saves only what changed. FormInitialize loads the group-on-site
' assignments, reusing the shared ASI cache when it is filled, builds the boxes, and then
' UpdateCheckBoxSite marks each box from the saved assignments and records that state in the box's
' Tag. On Apply or OK, applychanges compares each enabled box with its recorded state. Through
' datasetEditOrInsert it collects inserts in a template dataset and removals in an empty copy of
' the assignment list, sends both through pdo, reloads the cache and refreshes the group view. In
' non-clone mode the group list must be set through setdsAgentGroupList before FormInitialize,
' since its rows and its first group id drive the lookups.
Imports belmemex.util
Namespace belmemex.accountmanager
Partial Public Class FormSiteOnGroup
    Inherits clsAccountManagerUtil

    ''' <summary>
    ''' One box per listed site, in display order; each Tag is an Object array holding the site
    ''' DataRow at index 0 and the saved state at index 1 (1 assigned, 0 not assigned), which
    ''' applychanges compares against the current CheckState.
    ''' </summary>
    Private _checkBoxesSite() As CheckBox
    Private _isSingleAgentGroupEdit As Boolean
    Private _isClone As Boolean
    Private _dsAgentGroupList As DataSet
    Private _dsAgentGroupOnSiteList As DataSet
    ''' <summary>
    ''' Assignment rows queued for removal; it has the schema of the assignment list but starts
    ''' empty, and is rebuilt empty after every save.
    ''' </summary>
    Private _dsRemoveAgentGroupOnSiteList As DataSet
    ''' <summary>
    ''' Assignment rows queued for insertion; a fresh template is fetched at the start of each
    ''' applychanges call, so rows never carry over between saves.
    ''' </summary>
    Private _dsAgentGroupOnSiteTemplate As DataSet
    ''' <summary>
    ''' Row of the group being cloned; it is read only in clone mode, for its name, id, description
    ''' and type.
    ''' </summary>
    Private _groupDataDR As DataRow
    ''' <summary>
    ''' Group id that UpdateCheckBoxSite matches assignments against; it stays empty until a group
    ''' list with at least one row is set.
    ''' </summary>
    Private _agentGroupID As String = ""
    Public groupWizardRef As frmCreateGroupWizard
    Public formid As New clsFormId


    Class clsFormId
        Public NoIdentification As Byte
    End Class

    Public WriteOnly Property setdsAgentGroupList() As DataSet
        Set(ByVal ds_agent_group_list As DataSet)
            _dsAgentGroupList = ds_agent_group_list
            If _dsAgentGroupList.Tables(0).Rows.Count > 0 Then
                ' Only the first group's id is kept, so with several groups the saved check state
                ' reflects that group alone; an empty table leaves the previous id in place.
                _agentGroupID = _dsAgentGroupList.Tables(0).Rows(0).Item("agent_group_id")
            End If
        End Set
    End Property

    Public Sub FormInitialize()
        FormInitialize(False, Nothing)
    End Sub

    Public Sub FormInitialize(ByVal is_cloned As Boolean, ByVal group_data_datarow As DataRow)
        Try
            ' Clears any result left from an earlier showing, so reusing the form does not close
            ' it straight away.
            Me.DialogResult = Windows.Forms.DialogResult.None
            _isClone = is_cloned
            _groupDataDR = group_data_datarow

            If ASI.dsAgentGroupOnSiteList Is Nothing Then
                _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
                ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList
            Else
                _dsAgentGroupOnSiteList = ASI.dsAgentGroupOnSiteList
            End If

            ' Clone copies only the table structure, which gives an empty removal list with
            ' matching columns for ImportRow.
            _dsRemoveAgentGroupOnSiteList = _dsAgentGroupOnSiteList.Clone

            ' Boxes from an earlier initialization are taken out of the panel and disposed before
            ' the new set is built, so the lists do not stack.
            If _checkBoxesSite IsNot Nothing Then
                For Each old_box As CheckBox In _checkBoxesSite
                    If old_box IsNot Nothing Then
                        PanelSitesList.Controls.Remove(old_box)
                        old_box.Dispose()
                    End If
                Next
            End If

            getPanelLabel()
            If _isClone Then
                LoadCloneSitesList()
            Else
                LoadSitesList()
            End If

            ' UpdateCheckBoxSite must run after the boxes exist, because LoadSitesList leaves the
            ' saved state in Tag(1) unset. The button handlers stay attached only once, however
            ' often FormInitialize runs.
            AddEventHandlers()
            UpdateCheckBoxSite()

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

    End Sub

    Private Sub getPanelLabel()
        Try
            ' Height of the top panel that belongs to neither the description nor the label; it is
            ' kept unchanged so only the label part grows or shrinks.
            Dim remainingLabelPanelHt As Integer = PanelTop.Height - PanelTopDescription.Height - PanelLabel.Height
            Dim mainLabelHt As Integer = PanelTopDescription.Height

            Dim pnlAgentGroupLabel As Panel = Nothing

            'GET AGENT GROUP LABEL
            If _isSingleAgentGroupEdit Then
                pnlAgentGroupLabel = BuildAgentGroupLabelPanel(_dsAgentGroupList, LabelTopMessage)
            End If

            'ADJUST THE PANEL LABEL
            If pnlAgentGroupLabel IsNot Nothing Then

                PanelLabel.Height = pnlAgentGroupLabel.Height
                ' Example: top 120, description 40 and label 30 leave 50; with a 60-high group
                ' label the top becomes 40 + 60 + 50 = 150.
                PanelTop.Height = mainLabelHt + pnlAgentGroupLabel.Height + remainingLabelPanelHt
                PanelLabel.Controls.Add(pnlAgentGroupLabel)
                pnlAgentGroupLabel.Dock = DockStyle.Fill

            Else
                ' With no group label, the label area collapses and the top panel keeps just the
                ' description and the remaining part.
                PanelLabel.Height = 0
                PanelTop.Height = mainLabelHt + remainingLabelPanelHt
            End If

            'GET THE BAR AND ADD IT TO THE TOP PANEL
            Dim bar_panel As Panel = BuildBarPanel()
            PanelTop.Controls.Add(bar_panel)
            bar_panel.Dock = DockStyle.Bottom

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds the site boxes for clone mode; a site that already has a group with the cloned
    ''' group's name is shown checked and disabled, so it can be neither changed nor sent again.
    ''' </summary>
    Private Sub LoadCloneSitesList()

        Dim ds_site_list As DataSet
        Dim site_list_datarowarray() As DataRow
        Dim cbox As New CheckBox

        Try

            If ASI.dsSiteList Is Nothing Then
                ds_site_list = pdo.getSitesList()
            Else
                ds_site_list = ASI.dsSiteList
            End If

            ' Only sites with rstat_type_code 1, st_type_code 2 and the licensed enterprise id are
            ' listed, sorted by their display name; with no match GetUpperBound gives -1 and the
            ' ReDim leaves an empty array.
            site_list_datarowarray = ds_site_list.Tables("site").Select("rstat_type_code='1' AND st_type_code='2' AND enterprise_id='" & ui.licensing.EnterpriseID & "'", "user_tag_ident ASC")
            ReDim _checkBoxesSite(site_list_datarowarray.GetUpperBound(0))

            ' A graphics context from a throwaway check box is used only to measure each label's
            ' text, and it is disposed after the loop.
            Dim g As Drawing.Graphics = cbox.CreateGraphics
            Dim i As Integer
            Dim group_name As String = _groupDataDR.Item("name")
            For i = 0 To site_list_datarowarray.GetUpperBound(0)
                cbox = New CheckBox
                cbox.CheckState = CheckState.Unchecked

                cbox.Text = site_list_datarowarray(i).Item("user_tag_ident")

                Dim sz As Drawing.Size = General.MeasureDisplayStringWidth(g, cbox.Text, cbox.Font)
                ' Width adds 25 for the check glyph plus the text width with 5% spare; a 100-wide
                ' text gives 25 + 100 + 5 = 130. The boxes are stacked by multiplying the index by
                ' the height.
                cbox.Width = 25 + sz.Width + (sz.Width * 0.05)
                cbox.Height = 5 + sz.Height
                cbox.Tag = New Object() {site_list_datarowarray(i), Nothing}

                PanelSitesList.Controls.Add(cbox)
                cbox.Left = 10
                cbox.Top = i * cbox.Height

                ' Matches by group name rather than id, doubling apostrophes so a name such as
                ' O'Neil does not break the Select filter.
                If _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select("site_code='" & site_list_datarowarray(i)("site_code") & "' AND agent_group_name='" & group_name.Replace("'", "''") & "'").Length > 0 Then

                    cbox.CheckState = CheckState.Checked
                    cbox.Tag(1) = 1
                    cbox.Enabled = False
                Else
                    cbox.CheckState = CheckState.Unchecked
                    cbox.Tag(1) = 0
                End If
                _checkBoxesSite(i) = cbox
            Next
            g.Dispose()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the boxes for the normal mode with no saved state; UpdateCheckBoxSite fills Tag(1)
    ''' and the check marks afterwards.
    ''' </summary>
    Private Sub LoadSitesList()

        Dim ds_site_list As DataSet
        Dim site_list_datarowarray() As DataRow
        Dim cbox As New CheckBox

        Try

            If ASI.dsSiteList Is Nothing Then
                ds_site_list = pdo.getSitesList()
            Else
                ds_site_list = ASI.dsSiteList
            End If

            site_list_datarowarray = ds_site_list.Tables("site").Select("rstat_type_code='1' AND st_type_code='2' AND enterprise_id='" & ui.licensing.EnterpriseID & "'", "user_tag_ident ASC")
            ReDim _checkBoxesSite(site_list_datarowarray.GetUpperBound(0))

            Dim g As Drawing.Graphics = cbox.CreateGraphics
            Dim i As Integer
            For i = 0 To site_list_datarowarray.GetUpperBound(0)
                cbox = New CheckBox
                cbox.CheckState = CheckState.Unchecked

                cbox.Text = site_list_datarowarray(i).Item("user_tag_ident")


                Dim sz As Drawing.Size = General.MeasureDisplayStringWidth(g, cbox.Text, cbox.Font)
                cbox.Width = 25 + sz.Width + (sz.Width * 0.05)
                cbox.Height = 5 + sz.Height
                cbox.Tag = New Object() {site_list_datarowarray(i), Nothing}
                PanelSitesList.Controls.Add(cbox)
                cbox.Left = 10
                cbox.Top = i * cbox.Height


                _checkBoxesSite(i) = cbox
            Next
            g.Dispose()


        Catch ex As Exception

        End Try

    End Sub

    Private Sub AddEventHandlers()
        Try
            Dim i As Int16
            For i = 0 To _checkBoxesSite.GetUpperBound(0)
                ' Each new box gets the click handler here; boxes from earlier runs were disposed,
                ' so no box carries the handler twice.
                AddHandler _checkBoxesSite(i).Click, AddressOf CheckBoxesSite_Clicked
            Next

            RemoveHandler ButtonApply.Click, AddressOf buttonApply_Click
            RemoveHandler ButtonOK.Click, AddressOf buttonOK_Click
            RemoveHandler ButtonCancel.Click, AddressOf buttonCancel_Click
            AddHandler ButtonApply.Click, AddressOf buttonApply_Click
            AddHandler ButtonOK.Click, AddressOf buttonOK_Click
            AddHandler ButtonCancel.Click, AddressOf buttonCancel_Click

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resets every box to the saved assignments: an enabled box is checked only if its site has an
    ''' assignment for _agentGroupID, while a disabled box is always checked; Tag(1) is set to
    ''' match, so right after this call no box counts as changed.
    ''' </summary>
    Private Sub UpdateCheckBoxSite()

        Try
            Dim check_box1 As CheckBox
            Dim is_site_check As Boolean
            Dim is_new_site_check As Boolean

            Dim site_code As String
            Dim group_on_site As DataRow()
            For Each check_box1 In _checkBoxesSite
                If check_box1.Enabled Then
                    is_site_check = False
                    is_new_site_check = False

                    site_code = check_box1.Tag(0).Item("Site_code")
                    group_on_site = _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select("site_code='" & site_code & "' AND agent_group_id='" & _agentGroupID & "'")
                    If group_on_site.Length > 0 Then
                        is_site_check = True
                    Else
                        is_new_site_check = True
                    End If

                    If is_site_check Then
                        check_box1.CheckState = CheckState.Checked
                        check_box1.Tag(1) = 1
                    Else
                        check_box1.CheckState = CheckState.Unchecked
                        check_box1.Tag(1) = 0
                    End If
                Else
                    check_box1.CheckState = CheckState.Checked
                    check_box1.Tag(1) = 1
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Whatever the click did, an enabled box is left checked, so clicking a box can add its site
    ''' but not clear it; disabled boxes are left alone.
    ''' </summary>
    Private Sub CheckBoxesSite_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If _checkBoxesSite.Length = 0 Then
                Exit Sub
            End If

            If sender.enabled = True Then
                sender.checked = True
            End If

        Catch ex As Exception

        End Try
    End Sub


    Private Sub buttonApply_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        applychanges()
    End Sub

    Private Sub buttonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Create SubGroup in Wizard
        'Create a dataset for agent_group_on_site -for each check box and a new dataset 
        'Make function call for create Group On Site
        'make a function call refresh Group
        If applychanges() Then
            ' Yes is set only when the save succeeds, so a failed save keeps the dialog open.
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        End If
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Saves the changed boxes and returns True; on any error it shows the message, reloads the
    ''' assignments, resets the boxes to them and returns False.
    ''' </summary>
    Private Function applychanges() As Boolean
        Try
            'Create SubGroup in Wizard
            'Create a dataset for agent_group_on_site -for each check box and a new dataset 
            'Make function call for create Group On Site
            'make a function call refresh Group

            'CREATE A NEW TEMPLATE
            _dsAgentGroupOnSiteTemplate = pdo.getAgentGroupOnSiteTemplate()
            Dim new_agent_group_id As String = ""

            Dim cbox As CheckBox
            For Each cbox In _checkBoxesSite
                ' A box counts as changed only when it is enabled and its CheckState differs from
                ' Tag(1): checked with saved 0 queues an insert, and unchecked with saved 1 queues
                ' a removal.
                If (cbox.CheckState = CheckState.Checked And cbox.Tag(1) <> 1 And cbox.Enabled) Or (cbox.CheckState = CheckState.Unchecked And cbox.Tag(1) <> 0 And cbox.Enabled) Then
                    Select Case cbox.CheckState
                        Case CheckState.Unchecked
                            datasetEditOrInsert(cbox.Tag(0), 0)
                        Case CheckState.Checked
                            datasetEditOrInsert(cbox.Tag(0), 1)
                    End Select
                End If

            Next


            'CONDITION: AVOID EXCEPTION FOR BLANK ROW
            If _dsAgentGroupOnSiteTemplate.Tables("q_belmemex_agent_group_on_site").Rows.Count > 0 Then

                'CONDITION: IF GROUP HAS MULTIPLE SITES
                If _dsAgentGroupOnSiteTemplate.Tables("q_belmemex_agent_group_on_site").Rows.Count > 1 Then
                    ' With more than one site row, checkMultiGroup swaps the id of every row after
                    ' the first for a newly created per-site group before the rows are stored.
                    groupWizardRef.isMultiGroup = True
                    checkMultiGroup(_dsAgentGroupOnSiteTemplate)
                End If

                ' The id used for the refresh is taken from the first insert row; if there are
                ' also removals, the removal row's id below replaces it, and with no changes it
                ' stays empty.
                new_agent_group_id = _dsAgentGroupOnSiteTemplate.Tables("q_belmemex_agent_group_on_site").Rows(0).Item("agent_group_id")
                pdo.createAgentGroupOnSite(_dsAgentGroupOnSiteTemplate, ui.activeSelection.site.site_code)

            End If

            'CONDITION: IF SITE IS REMOVED
            If _dsRemoveAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Rows.Count > 0 Then
                new_agent_group_id = _dsRemoveAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Rows(0).Item("agent_group_id")
                pdo.removeAgentGroupOnSite(_dsRemoveAgentGroupOnSiteList)
            End If

            ' After storing, the template, the assignment list, the shared cache and the empty
            ' removal list are all rebuilt, so the next Apply starts from the server state.
            _dsAgentGroupOnSiteTemplate = pdo.getAgentGroupOnSiteTemplate()
            _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
            ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList
            _dsRemoveAgentGroupOnSiteList = _dsAgentGroupOnSiteList.Clone

            UpdateCheckBoxSite()

            Dim ai_obj As New accountInterfaceObject()
            ai_obj.refreshInterfaceName = "group"
            ai_obj.agentGroupID = new_agent_group_id
            Dim account_manager As New AccountManager
            account_manager.internalMethodInterface("refresh", ai_obj)

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ' Resyncing after a failure keeps Tag(1) in line with what was actually stored; an
            ' error at this stage is ignored so the first message is the only one shown.
            Try
                _dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList()
                ASI.dsAgentGroupOnSiteList = _dsAgentGroupOnSiteList
                _dsRemoveAgentGroupOnSiteList = _dsAgentGroupOnSiteList.Clone
                UpdateCheckBoxSite()
            Catch
            End Try
            Return False
        End Try

    End Function

    ''' <summary>
    ''' For each template row after the first, creates a group on that site with the row's name,
    ''' description and type id "0", unless the site already has a group with that name. It gives
    ''' the new group the rights of the first row's group, and writes the new id into the row so the
    ''' later insert links the site to it. Errors are rethrown to applychanges.
    ''' </summary>
    Private Sub checkMultiGroup(ByVal agent_roup_on_site_template_dataset As DataSet)

        Dim ds As DataSet
        Dim skipFirstSubGroup As Boolean = True

        Try
            If ASI.dsAgentGroupOnSiteList Is Nothing Then
                ds = pdo.getAgentGroupOnSiteList()
                ASI.dsAgentGroupOnSiteList = ds
            Else
                ds = ASI.dsAgentGroupOnSiteList
            End If

            ' Source of the rights copied to each new group: the group list for the first row's
            ' id, of which only the first row's rights are read.
            Dim ds_prv As DataSet = pdo.getAgentGroupList(agent_roup_on_site_template_dataset.Tables("q_belmemex_agent_group_on_site").Rows(0).Item("agent_group_id"))

            Dim dr As DataRow
            For Each dr In agent_roup_on_site_template_dataset.Tables("q_belmemex_agent_group_on_site").Rows
                If skipFirstSubGroup Then
                    skipFirstSubGroup = False 'to skip first "dr" (subgroup/each site specific group)
                Else

                    If ds.Tables("q_belmemex_agent_group_on_site").Select("site_code='" & dr("site_code") & "' AND agent_group_name='" & dr("agent_group_name").ToString.Replace("'", "''") & "'").Length = 0 Then
                        Dim ds_group As DataSet
                        Dim ds_temp2 As New DataSet

                        ds_group = pdo.getAgentGroupTemplate()

                        Dim dr_group As DataRow = ds_group.Tables("q_belmemex_agent_group_list").NewRow
                        dr_group("name") = dr("agent_group_name")
                        dr_group("group_description") = dr("group_description")
                        dr_group("belmemex_agent_group_type_id") = "0"
                        ds_group.Tables("q_belmemex_agent_group_list").Rows.Add(dr_group)
                        dr_group.AcceptChanges()

                        ' createAgentGroup fills ds_temp2; the first row of its "keys" table
                        ' carries the new group id, which is then used both for the edit that sets
                        ' the rights and for the template row.
                        pdo.createAgentGroup(ds_group, ds_temp2, ui.activeSelection.site.site_code)
                        dr_group("rights") = ds_prv.Tables("q_belmemex_agent_group_list").Rows(0).Item("rights")
                        dr_group("agent_group_id") = ds_temp2.Tables("keys").Rows(0).Item("value")
                        pdo.editAgentGroup(ds_group, ui.activeSelection.site.site_code)


                        dr("agent_group_id") = ds_temp2.Tables("keys").Rows(0).Item("value")

                    End If
                End If
            Next dr
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Queues one site change: is_insert 1 adds a template row for each group not yet on the site,
    ''' and is_insert 0 copies each existing assignment into the removal list. Clone mode acts on
    ''' the cloned group only, while the normal mode does this for every group in the group list.
    ''' </summary>
    Private Sub datasetEditOrInsert(ByVal cbox_tag_datarow As DataRow, ByVal is_insert As Int16)

        Dim dr As DataRow
        Dim condition As String
        Dim group_on_site As DataRow()

        Try
            If _isClone Then
                ' The filter is built from the site code and the cloned group's id; an existing
                ' row means the site is already assigned, so only a removal can apply.
                condition = "site_code='" & cbox_tag_datarow.Item("Site_code") & "' AND agent_group_id='" & _groupDataDR.Item("agent_group_id") & "'"
                group_on_site = _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select(condition)
                If group_on_site.Length > 0 Then
                    'remove if already exist
                    If is_insert = 0 Then
                        _dsRemoveAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").ImportRow(group_on_site(0))
                    End If
                Else
                    If is_insert = 1 Then
                        'add if not exist
                        Dim table As DataTable
                        Dim row As DataRow

                        Dim dsAgentGroupTypeList As DataSet
                        Dim datarowarraysub() As DataRow


                        table = _dsAgentGroupOnSiteTemplate.Tables("q_belmemex_agent_group_on_site")

                        row = table.NewRow
                        row.Item("agent_group_id") = _groupDataDR.Item("agent_group_id")
                        row.Item("agent_group_name") = _groupDataDR.Item("name")
                        row.Item("group_description") = _groupDataDR.Item("group_description")

                        row.Item("site_code") = cbox_tag_datarow.Item("site_code")
                        row.Item("user_tag_ident") = cbox_tag_datarow.Item("user_tag_ident")

                        ' New group must have the same group type as the parent group
                        dsAgentGroupTypeList = pdo.getAgentGroupTypeList()
                        ' The type name is not on the group row, so it is looked up in the type
                        ' list by the group's type id and copied into the new row.
                        datarowarraysub = dsAgentGroupTypeList.Tables("q_belmemex_agent_group_type_list").Select("belmemex_agent_group_type_id='" & _groupDataDR.Item("belmemex_agent_group_type_id") & "'")

                        row.Item("belmemex_agent_group_type_id") = _groupDataDR.Item("belmemex_agent_group_type_id")
                        row.Item("agent_group_type_name") = datarowarraysub(0).Item("agent_group_type_name")

                        table.Rows.Add(row)


                    End If
                End If

            Else
                ' Each group in the list is checked on its own, so one click can queue inserts for
                ' some groups and removals for others on the same site.
                For Each dr In _dsAgentGroupList.Tables("q_belmemex_agent_group_list").Rows
                    condition = "site_code='" & cbox_tag_datarow.Item("Site_code") & "' AND agent_group_id='" & dr.Item("agent_group_id") & "'"
                    group_on_site = _dsAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").Select(condition)
                    If group_on_site.Length > 0 Then
                        'remove if already exist
                        If is_insert = 0 Then
                            _dsRemoveAgentGroupOnSiteList.Tables("q_belmemex_agent_group_on_site").ImportRow(group_on_site(0))
                        End If
                    Else
                        If is_insert = 1 Then
                            'add if not exist
                            Dim table As DataTable
                            Dim row As DataRow

                            Dim dsAgentGroupTypeList As DataSet
                            Dim datarowarraysub() As DataRow

                            table = _dsAgentGroupOnSiteTemplate.Tables("q_belmemex_agent_group_on_site")
                            row = table.NewRow
                            row.Item("agent_group_id") = dr.Item("agent_group_id")
                            row.Item("agent_group_name") = dr.Item("name")
                            row.Item("group_description") = dr.Item("group_description")

                            row.Item("site_code") = cbox_tag_datarow.Item("site_code")
                            row.Item("user_tag_ident") = cbox_tag_datarow.Item("user_tag_ident")

                            ' New group must have the same group type as the parent group
                            dsAgentGroupTypeList = pdo.getAgentGroupTypeList()
                            datarowarraysub = dsAgentGroupTypeList.Tables("q_belmemex_agent_group_type_list").Select("belmemex_agent_group_type_id='" & dr.Item("belmemex_agent_group_type_id") & "'")

                            row.Item("belmemex_agent_group_type_id") = dr.Item("belmemex_agent_group_type_id")
                            row.Item("agent_group_type_name") = datarowarraysub(0).Item("agent_group_type_name")
                            table.Rows.Add(row)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
End Namespace
