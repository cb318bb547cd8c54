' Lets a user assign one or more selected accounts to sites through a column of site check boxes.
' The caller supplies the selected accounts through setdsBelmeMexAgentList and then calls
' FormInitialize, which loads on-site data from pdo, builds one check box per active site and sets
' each box to match where the accounts currently are. Apply and OK call applychanges, which
' compares each box with the starting state stored in its Tag. It queues additions into template
' datasets and removals into a cloned list, sends them through pdo, then reloads the data and
' resets the boxes as the new baseline. Most methods swallow exceptions, so a failure leaves the
' form partly built or the change partly sent instead of raising.
Imports belmemex.util.MultiLang
Imports belmemex.util.General

Namespace belmemex.accountmanager
Partial Public Class FormAgentOnSite
    Inherits clsAccountManagerUtil

    Public Class clsFormId
        Public NoIdentification As Byte
    End Class

    ''' <summary>
    ''' One box per listed site, in display order; each Tag is a two-slot array holding the site
    ''' DataRow and, after UpdateCheckBoxSite, the box's starting state as 0, 1 or 2.
    ''' </summary>
    Private _checkBoxesSite() As CheckBox
    ''' <summary>
    ''' True when one or no account is being edited; it is only ever set to True, and it selects
    ''' two-state boxes, the account label panel and the singular wording.
    ''' </summary>
    Private _isSingleAgentEdit As Boolean
    Private _isSingleSiteSelect As Boolean
    Private _dsAgentList As DataSet
    Private _dsBelmeMexAgentList As DataSet
    Private _dsAgentOnSiteList As DataSet
    ''' <summary>
    ''' Same schema as _dsAgentOnSiteList but starts empty; existing on-site rows are imported here
    ''' when their site is unchecked, and the whole set is passed to removeAgentOnSite.
    ''' </summary>
    Private _dsRemoveAgentOnSiteList As DataSet
    ''' <summary>
    ''' Receives new on-site rows for sites that were checked; it is sent to createAgentOnSite and
    ''' fetched again from pdo after each apply.
    ''' </summary>
    Private _dsAgentOnSiteTemplate As DataSet
    ''' <summary>
    ''' Receives rows for accounts found in neither the master list nor this template, which
    ''' createAgent creates before their on-site rows are sent.
    ''' </summary>
    Private _dsAgentTemplate As DataSet
    ''' <summary>
    ''' Original site of the account currently being added, worked out again for each account in
    ''' datasetEditOrInsert.
    ''' </summary>
    Private _orgSite As String

    Public formid As New clsFormId

    Public totalNumberOfAdminAgents As Integer

    ''' <summary>
    ''' Holds the selected accounts and must be set before FormInitialize; if it is Nothing,
    ''' FormInitialize fails at its first check and the exception is swallowed, leaving the form
    ''' empty.
    ''' </summary>
    Public WriteOnly Property setdsBelmeMexAgentList() As DataSet
        Set(value As DataSet)
            _dsBelmeMexAgentList = value
        End Set
    End Property

    ''' <summary>
    ''' This method is called for initializing one form.
    ''' </summary>
    Public Sub FormInitialize(Optional single_site_select As Boolean = False)
        Try
            ' Initialize form parameters
            _isSingleSiteSelect = single_site_select
            Me.DialogResult = System.Windows.Forms.DialogResult.None

            ' The account table may arrive under either name; the first name is preferred, in the
            ' same way as getBelmeMexAgentTable.
            If _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent") IsNot Nothing Then
                If _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent").Rows.Count <= 1 Then
                    _isSingleAgentEdit = True
                End If
            ElseIf _dsBelmeMexAgentList.Tables("q_belmemex_agent_list") IsNot Nothing Then
                If _dsBelmeMexAgentList.Tables("q_belmemex_agent_list").Rows.Count <= 1 Then
                    _isSingleAgentEdit = True
                End If
            End If

            ' In single-site mode Cancel and Apply are disabled, leaving OK as the only button
            ' that commits and closes.
            If _isSingleSiteSelect Then
                ButtonCancel.Enabled = False
                ButtonApply.Enabled = False
            End If

            ' Initialize label messages
            getPanelLabel()

            ' populate datasets with on site data
            _dsAgentOnSiteList = pdo.getAgentOnSiteList
            ' Clone copies the tables' structure without their rows, giving an empty removal list
            ' with the on-site schema.
            _dsRemoveAgentOnSiteList = _dsAgentOnSiteList.Clone
            _dsAgentOnSiteTemplate = pdo.getAgentOnSiteTemplate
            _dsAgentTemplate = pdo.getAgentTemplate
            _dsAgentList = pdo.getAgentList
            ' These datasets must be filled before LoadSitesList and UpdateCheckBoxSite run,
            ' because setting the boxes reads the on-site list.
            _dsAgentList = filterDeletedAgents(_dsAgentList)

            ' Add the Site left Tree under the panel
            LoadSitesList()

            ' Add Event handlers
            AddEventHandlers()

            ' Select the site which agent is on, and disabled unavailable sites
            UpdateCheckBoxSite()

            Me.TopLevel = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Picks the singular or plural instruction from _isSingleAgentEdit, so it gives the right
    ''' wording only after FormInitialize has set that flag.
    ''' </summary>
    Private Sub setLabelsAndMessages()
        Try
            If _isSingleAgentEdit Then
                LabelTopMessage.Text = Translate("Assign the account to available site(s).")
            Else
                LabelTopMessage.Text = Translate("Assign the accounts to available site(s).")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resizes the top area to fit an optional account panel while keeping the spare margin below
    ''' the description and label; with PanelTop 120, description 40 and label 30 the margin is 50,
    ''' so a 60-high account panel makes PanelTop 40 + 60 + 50 = 150.
    ''' </summary>
    Private Sub getPanelLabel()
        Dim panelLabelHM As Integer
        Dim formLabelHM As Integer
        Dim tmppanel As Panel
        Dim tmppanel2 As Panel

        Try
            panelLabelHM = PanelTop.Height - PanelTopDescription.Height - PanelLabel.Height
            formLabelHM = PanelTopDescription.Height

            tmppanel = Nothing

            ' The account panel is built only for a single account; with several accounts tmppanel
            ' stays Nothing and the else branch runs.
            If _isSingleAgentEdit Then
                tmppanel = BuildAgentLabelPanel(_dsBelmeMexAgentList, LabelTopMessage)
            End If

            If tmppanel IsNot Nothing Then
                PanelLabel.Height = tmppanel.Height
                PanelTop.Height = formLabelHM + tmppanel.Height + panelLabelHM
                PanelLabel.Controls.Add(tmppanel)
                tmppanel.Dock = DockStyle.Fill
            Else
                ' With no account panel, the top keeps the description height plus the spare
                ' margin.
                PanelLabel.Height = 0
                PanelTop.Height = formLabelHM + panelLabelHM
            End If

            ' The bar panel is added in both cases and docked to the bottom of the top area.
            tmppanel2 = BuildBarPanel()
            PanelTop.Controls.Add(tmppanel2)
            tmppanel2.Dock = DockStyle.Bottom

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds one check box per site whose rstat_type_code is '1' and whose lc_virtual_sg is set,
    ''' sorted by user_tag_ident, and stacks them in PanelSitesList.
    ''' </summary>
    Private Sub LoadSitesList()
        Dim dsSiteList As DataSet
        Dim sitesRows() As DataRow
        Dim tmpcb As New CheckBox
        Dim measureCb As CheckBox = tmpcb
        Dim gr As Graphics = Nothing
        Dim nextTopPlacement As Integer

        Try

            ' A site list already held by ASI is reused; otherwise it is fetched from pdo.
            If ASI.dsSiteList Is Nothing Then
                dsSiteList = pdo.getSitesList(, True)
            Else
                dsSiteList = ASI.dsSiteList
            End If

            sitesRows = dsSiteList.Tables(0).Select("rstat_type_code='1'and (lc_virtual_sg is not null)", "user_tag_ident asc")
            ' Sized to the row count; with no matching sites, ReDim to -1 gives an empty array and
            ' no boxes are built.
            ReDim _checkBoxesSite(sitesRows.Length - 1)

            ' The first check box is used only to get a Graphics for measuring text; measureCb
            ' keeps a reference to it so Finally can dispose of it after tmpcb is reassigned.
            gr = tmpcb.CreateGraphics

            ' add site list to the GUI
            For Each row As DataRow In sitesRows
                tmpcb = New CheckBox
                tmpcb.CheckState = CheckState.Unchecked
                If Not _isSingleAgentEdit Then
                    ' Several accounts allow the Indeterminate state, which is shown where only
                    ' some of them are on the site.
                    tmpcb.ThreeState = True
                End If
                tmpcb.Text = row("user_tag_ident")
                Dim sizeRowWidth As Size = MeasureDisplayStringWidth(gr, tmpcb.Text, tmpcb.Font)
                ' Leaves 25 pixels for the box plus 5% slack on the text; a text 100 wide gives 25
                ' + 100 + 5 = 130.
                tmpcb.Width = CInt(25 + sizeRowWidth.Width + sizeRowWidth.Width * 0.05)
                tmpcb.Height = 5 + sizeRowWidth.Height

                ' Slot 1 is filled later by UpdateCheckBoxSite with the starting state that
                ' applychanges compares against.
                Dim tagValues(1) As Object
                tagValues(0) = row
                tmpcb.Tag = tagValues
                PanelSitesList.Controls.Add(tmpcb)

                tmpcb.Left = CInt(10)
                ' Boxes stack by index, so each one sits one box height below the previous one.
                tmpcb.Top = CInt(nextTopPlacement * tmpcb.Height)

                _checkBoxesSite(nextTopPlacement) = tmpcb

                nextTopPlacement += 1
                ' Lets the window repaint while a long site list is being built.
                Application.DoEvents()
            Next
        Catch ex As Exception

        Finally
            If gr IsNot Nothing Then gr.Dispose()
            measureCb.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected accounts' table under whichever name is present, preferring the first,
    ''' or Nothing if neither exists.
    ''' </summary>
    Private Function getBelmeMexAgentTable() As DataTable
        If _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent") IsNot Nothing Then
            Return _dsBelmeMexAgentList.Tables("q_belmemex_belmemex_agent")
        End If
        Return _dsBelmeMexAgentList.Tables("q_belmemex_agent_list")
    End Function

    ''' <summary>
    ''' Returns the listed sites the first selected account is on; when that account has role code
    ''' "0" and ASI.hasGlobalAdmin is set, or when anything fails, it returns all listed sites
    ''' instead.
    ''' </summary>
    Private Function getSitesAgentIsOn() As DataRow()
        Dim dsSiteList As DataSet
        Dim dsOnSitesList As DataSet
        Dim sitesRows() As DataRow
        Dim filter As String = "rstat_type_code='1'and (lc_virtual_sg is not null) "
        Dim finalFilter As String = filter
        Dim uuid As String = ""
        Dim siteList As String = ""

        dsOnSitesList = New DataSet
        If ASI.dsSiteList Is Nothing Then
            dsSiteList = pdo.getSitesList
        Else
            dsSiteList = ASI.dsSiteList
        End If

        Try
            uuid = _dsBelmeMexAgentList.Tables(0).Rows(0)("agent_uuid").ToString
            dsOnSitesList = pdo.getAgentOnSiteList(, , uuid)

            If dsOnSitesList IsNot Nothing Then
                ' Builds an IN list of quoted site codes, so on-site rows for A and B give
                ' ('A','B').
                siteList = "("
                For rowIndex As Integer = 0 To dsOnSitesList.Tables(0).Rows.Count - 1
                    Dim dsrow As DataRow = dsOnSitesList.Tables(0).Rows(rowIndex)
                    siteList &= "'" & dsrow("site_code") & "'"
                    If rowIndex < dsOnSitesList.Tables(0).Rows.Count - 1 Then
                        siteList += ","
                    End If
                    System.Windows.Forms.Application.DoEvents()
                Next
                siteList += ")"
            End If

            If _dsBelmeMexAgentList.Tables(0).Rows(0)("ag_role_type_code").ToString = "0" And ASI.hasGlobalAdmin Then

            Else
                finalFilter &= " and site_code in " & siteList
            End If

        Catch ex As Exception
            ' Any failure falls back to the unrestricted site filter.
            finalFilter = filter
        Finally
            ' Runs in Finally, so the select always uses whichever filter was reached.
            sitesRows = dsSiteList.Tables("site").Select(finalFilter, "user_tag_ident ASC")
        End Try

        Return sitesRows
    End Function

    Private Sub AddEventHandlers()
        Try
            AddHandler ButtonApply.Click, AddressOf buttonApply_Click
            AddHandler ButtonOK.Click, AddressOf buttonOK_Click
            AddHandler ButtonCancel.Click, AddressOf buttonCancel_Click
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets each site box from the current on-site list and records the result in Tag(1) as 0, 1 or
    ''' 2, which are the numeric values of CheckState Unchecked, Checked and Indeterminate, so
    ''' applychanges can compare Tag(1) with CheckState directly.
    ''' </summary>
    Private Sub UpdateCheckBoxSite()
        Dim hasAgentOnSite As Boolean = False
        Dim hasNoAgentOnSite As Boolean = False
        Dim cb As CheckBox

        Dim pdmDataRow As DataRow
        Dim rowCount As Int16
        Dim filter As String
        Dim row() As DataRow
        Dim siteCode As String

        Try
            For Each cb In _checkBoxesSite
                ' reset flags
                hasAgentOnSite = False
                hasNoAgentOnSite = False

                ' Tag(0) is the site DataRow stored by LoadSitesList.
                siteCode = cb.Tag(0)("Site_code")

                ' Each selected account sets one of the two flags, so both are set only when the
                ' accounts differ on this site.
                For Each pdmDataRow In getBelmeMexAgentTable().Rows
                    rowCount += 1

                    ' Find if agent is on site
                    filter = "site_code='" & siteCode & "' AND agent_uuid='" & pdmDataRow("agent_uuid").ToString & "'"
                    row = _dsAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Select(filter)

                    If row.Length > 0 Then
                        ' agent is on site
                        hasAgentOnSite = True
                    Else
                        ' agent is not on site
                        hasNoAgentOnSite = True
                    End If
                Next

                If rowCount < 2 Then
                    ' if only one agent is selected
                    If hasAgentOnSite Then
                        cb.CheckState = CheckState.Checked
                        cb.Tag(1) = 1 ' checked
                    Else
                        cb.CheckState = CheckState.Unchecked
                        cb.Tag(1) = 0 ' unchecked
                    End If
                Else
                    ' if multiple agent is selected
                    If hasAgentOnSite And hasNoAgentOnSite Then
                        cb.CheckState = CheckState.Indeterminate
                        cb.Tag(1) = 2 ' indeterminate
                    ElseIf hasAgentOnSite And Not hasNoAgentOnSite Then
                        cb.CheckState = CheckState.Checked
                        cb.Tag(1) = 1 ' checked
                    Else
                        cb.CheckState = CheckState.Unchecked
                        cb.Tag(1) = 0 ' unchecked
                    End If
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub buttonApply_Click(ByVal sender As Object, ByVal e As EventArgs)
        applychanges()
    End Sub

    Private Sub buttonOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        If applychanges() Then
            Me.Close()
        End If
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Queues changes box by box, sends the additions (creating new accounts before their on-site
    ''' rows), then the removals, then reloads. It returns True when the changes were sent or the
    ''' last-Administrator check stopped the removal, and False after an exception, which keeps the
    ''' form open on OK.
    ''' </summary>
    Private Function applychanges() As Boolean
        Try
            Dim cb As CheckBox
            Dim numberOfSelectedSites As Integer = 0

            ' Only boxes now Checked or Unchecked that differ from their starting state are
            ' queued; an Indeterminate box is never queued, so those accounts keep their current
            ' on-site rows.
            For Each cb In _checkBoxesSite

                ' check if checkbox status has changed
                If (cb.CheckState = CheckState.Checked And cb.Tag(1) <> CheckState.Checked) _
                    Or (cb.CheckState = CheckState.Unchecked And cb.Tag(1) <> CheckState.Unchecked) Then

                    ' get initial state and if changed
                    Select Case cb.CheckState
                        Case CheckState.Unchecked
                            ' if CheckState = Unchecked AND Tag(1) <> Unchecked, add to the old list
                            datasetEditOrInsert(cb.Tag(0), 0)
                        Case CheckState.Checked
                            ' if CheckState = Checked AND Tag(1) <> Checked, add to the new list
                            datasetEditOrInsert(cb.Tag(0), 1)
                    End Select
                End If

                ' Checked and Indeterminate sites both count, since accounts remain on them.
                If cb.CheckState <> CheckState.Unchecked Then
                    numberOfSelectedSites += 1
                End If

            Next

            ' check if there is anything to add
            If _dsAgentTemplate.Tables("q_belmemex_agent_list").Rows.Count > 0 Then
                ' add agent that is not on site yet

                ' create agent on the site
                If pdo.createAgent(_dsAgentTemplate, , , ui.activeSelection.site.site_code) Then
                    ' agent on new / edited site

                    ' create agent on new / edited site
                    pdo.createAgentOnSite(_dsAgentOnSiteTemplate, ui.activeSelection.site.site_code)
                End If

            ElseIf _dsAgentOnSiteTemplate.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
                ' add agent on site
                pdo.createAgentOnSite(_dsAgentOnSiteTemplate, ui.activeSelection.site.site_code)
            End If

            ' check if there is anything to remove
            If _dsRemoveAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then
                Dim dsAgentOnSiteList() As DataRow = _dsAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Select("")
                Dim row As DataRow
                Dim dsAgentAdmin As DataSet
                Dim agentAdminDataRow() As DataRow
                Dim agentAdminOnSite As DataRow()
                Dim isAgentAdminOnSite As Boolean
                Dim numberOfAdminsOnSite As Integer
                Dim isEditedAgentAdmin As Boolean = False

                ' get the list of agent admins
                dsAgentAdmin = pdo.getAgentRoleList("", "")

                numberOfAdminsOnSite = 0

                ' find the number of admins on site
                agentAdminDataRow = dsAgentAdmin.Tables("q_belmemex_agent_role_list").Select("name='Administrator'")
                ' An administrator counts as on a site if it has any on-site row, so
                ' numberOfAdminsOnSite counts administrators on at least one site, and
                ' isEditedAgentAdmin is set if any selected account is an administrator.
                For Each row In agentAdminDataRow
                    If getBelmeMexAgentTable().Select("agent_uuid='" & row("agent_uuid").ToString & "'").Length > 0 Then
                        isEditedAgentAdmin = True
                    End If
                    ' check how many is on  the site
                    agentAdminOnSite = _dsAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Select("agent_uuid='" & row("agent_uuid").ToString & "'")
                    isAgentAdminOnSite = agentAdminOnSite.Length > 0
                    If isAgentAdminOnSite Then
                        numberOfAdminsOnSite += 1
                    End If
                Next

                ' check if user is trying to remove an agent admin from all sites
                If isEditedAgentAdmin And numberOfAdminsOnSite = 1 And numberOfSelectedSites = 0 Then
                    ' Stops the removal when a selected account is an administrator, only one
                    ' administrator is on any site and no box is left checked; additions were
                    ' already sent, and returning True lets OK close the form.
                    MessageBox.Show(Translate("Operation incomplete. Cannot delete all sites from last Administrator."))
                    Return True
                End If

                ' remove agent on site
                pdo.removeAgentOnSite(_dsRemoveAgentOnSiteList)
            End If

            ' reset datasets with on site and master list data
            _dsAgentOnSiteTemplate = pdo.getAgentOnSiteTemplate
            ' Fetching again gives the new baseline: the templates come back from pdo, and cloning
            ' again empties the removal list, so a later Apply does not resend the same changes.
            _dsAgentOnSiteList = pdo.getAgentOnSiteList
            _dsRemoveAgentOnSiteList = _dsAgentOnSiteList.Clone
            _dsAgentTemplate = pdo.getAgentTemplate
            ' Accounts created above are in the master list now, so they are not created again.
            _dsAgentList = filterDeletedAgents(pdo.getAgentList)

            ' Writes the new starting states into each Tag(1), so later edits are compared against
            ' what was just saved.
            UpdateCheckBoxSite()

            ' refresh agents list and user interface
            Dim tmpAccountInterfaceObject As New accountInterfaceObject
            tmpAccountInterfaceObject.refreshInterfaceName = "agent"
            ' The refresh is keyed on the first selected account only.
            tmpAccountInterfaceObject.agentID = getBelmeMexAgentTable().Rows(0).Item("agent_uuid").ToString
            Dim am As New AccountManager
            am.internalMethodInterface("refresh", tmpAccountInterfaceObject)

            Return True

        Catch ex As Exception

        End Try

        ' Reached only after an exception inside the Try block.
        Return False

    End Function

    ''' <summary>
    ''' Queues one site's change for every selected account: with is_insert 0 each existing on-site
    ''' row is imported into the removal list, and with 1 an on-site row is added to the template
    ''' for each account not yet on the site; any other combination does nothing.
    ''' </summary>
    Private Sub datasetEditOrInsert(ByVal belmemex_agent_datarow As DataRow, ByVal is_insert As Int16)
        Try
            Dim dsRows() As DataRow
            Dim filter As String
            Dim org_agent_site_dsRows() As DataRow
            Dim org_agent_site_dsRowsFilter As String
            Dim dataTableQBelmemexAgentOnSiteList As DataTable
            Dim newDataRowQBelmemexAgentOnSiteList As DataRow

            For Each row As DataRow In getBelmeMexAgentTable().Rows
                filter = "site_code='" & belmemex_agent_datarow("Site_code") & "' AND agent_uuid='" & row("agent_uuid").ToString & "'"
                dsRows = _dsAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").Select(filter)

                If dsRows.Length > 0 Then
                    If is_insert = 0 Then
                        _dsRemoveAgentOnSiteList.Tables("q_belmemex_agent_on_site_list").ImportRow(dsRows(0))
                    End If
                Else
                    If is_insert = 1 Then

                        ' _orgSite is worked out for each account that needs it, from the master
                        ' list or from an entry already queued for creation.
                        _orgSite = ""
                        If _orgSite = "" Then
                            ' The original site is looked up first in the master list, then among
                            ' account rows already queued in _dsAgentTemplate.
                            org_agent_site_dsRowsFilter = "agent_uuid='" & row("agent_uuid").ToString & "'"
                            org_agent_site_dsRows = _dsAgentList.Tables("q_belmemex_agent_list").Select(org_agent_site_dsRowsFilter)
                            If org_agent_site_dsRows.Length = 0 Then
                                org_agent_site_dsRows = _dsAgentTemplate.Tables("q_belmemex_agent_list").Select(org_agent_site_dsRowsFilter)
                            End If
                            If org_agent_site_dsRows.Length > 0 Then
                                _orgSite = org_agent_site_dsRows(0).Item("org_agent_site")
                            Else
                                ' If agent is not found on any site
                                _orgSite = belmemex_agent_datarow("Site_code")

                                ' Get the data table we are working in
                                Dim agentTable As DataTable = _dsAgentTemplate.Tables("q_belmemex_agent_list")
                                ' An account found in neither list is queued for creation with
                                ' this site as its original site; for a new account checked on
                                ' sites A and B, the call for A queues it with A, and the call for
                                ' B finds that row and also uses A.
                                Dim newDataRow As DataRow = agentTable.NewRow()

                                newDataRow("org_agent_site") = _orgSite
                                newDataRow("agent_uuid") = row("agent_uuid").ToString
                                newDataRow("agent_db_site") = "0000000000000000"
                                newDataRow("agent_db_id") = "1"
                                newDataRow("agent_type_code") = "3"
                                newDataRow("lc_status") = "1"
                                newDataRow("rstat_type_code") = "1"
                                newDataRow("agent_type_name") = row("alias")
                                newDataRow("name") = row("alias")

                                ' Add row to data table
                                agentTable.Rows.Add(newDataRow)

                            End If
                        End If

                        ' The new on-site row takes names and logon from the selected account and
                        ' the site fields from the site row, so the account table must have
                        ' first_name, last_name, logon and alias columns.
                        dataTableQBelmemexAgentOnSiteList = _dsAgentOnSiteTemplate.Tables("q_belmemex_agent_on_site_list")

                        newDataRowQBelmemexAgentOnSiteList = dataTableQBelmemexAgentOnSiteList.NewRow
                        newDataRowQBelmemexAgentOnSiteList("agent_uuid") = row("agent_uuid").ToString
                        newDataRowQBelmemexAgentOnSiteList("first_name") = row("first_name")
                        newDataRowQBelmemexAgentOnSiteList("last_name") = row("last_name")
                        newDataRowQBelmemexAgentOnSiteList("logon") = row("logon")
                        newDataRowQBelmemexAgentOnSiteList("org_agent_site") = _orgSite
                        newDataRowQBelmemexAgentOnSiteList("site_code") = belmemex_agent_datarow("site_code")
                        newDataRowQBelmemexAgentOnSiteList("user_tag_ident") = belmemex_agent_datarow("user_tag_ident")
                        newDataRowQBelmemexAgentOnSiteList("lc_status") = "1"

                        dataTableQBelmemexAgentOnSiteList.Rows.Add(newDataRowQBelmemexAgentOnSiteList)

                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets every site box to the state of checkAllCB; assigning Checked gives only Checked or
    ''' Unchecked, so any Indeterminate state is cleared, and nothing is queued until Apply or OK.
    ''' </summary>
    Private Sub checkAllCB_CheckedChanged(sender As Object, e As EventArgs) Handles checkAllCB.CheckedChanged
        Dim cb As CheckBox

        For Each cb In _checkBoxesSite
            If cb IsNot Nothing Then
                cb.Checked = checkAllCB.Checked
            End If
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub
End Class
End Namespace
