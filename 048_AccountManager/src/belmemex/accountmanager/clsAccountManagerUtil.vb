' Helpers for an account-management form: they refresh cached agent, site and group lists, change
' account and group status, remove agents, groups and sites after asking the user to confirm, and
' build small label panels that describe a selected record. Data comes from the late-bound shared
' pdo object, and the shared ui object supplies the current site code used when posting edits, so
' both must be assigned before these methods run. Lists and cached datasets live in shared fields
' on ASI and clsListManagerInformation, so every instance sees the same state. Most routines act
' only on the first row of the table they are given. Failures are handled in different ways: some
' methods show a message box and return False, the status changes rethrow, and the group removals
' catch the error and return False without a message.
Imports System.Data.SqlClient
Imports belmemex.util.dataAccess.clsDBIO
Imports belmemex.util

Namespace belmemex.accountmanager
Public Class clsAccountManagerUtil
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set once from AccountInterface.GetInstance when the class is first used, and shared by all
    ''' instances.
    ''' </summary>
    Public Shared assetInterface As AccountInterface = AccountInterface.GetInstance

    ''' <summary>
    ''' Typed as Object, so every member call on ui and pdo is late-bound and resolved only at run
    ''' time. A member that does not exist fails only when that line executes.
    ''' </summary>
    Public Shared ui As Object
    Public Shared pdo As Object
    Public Shared assemblyLocation As String

    Public Shared report As Object
    ''' <summary>
    ''' Shared holder for the cached datasets (dsAgentGroupOnSiteList, dsAgentOnGroupList), the
    ''' fallback site code and the logged-in agent that the methods below read and write.
    ''' </summary>
    Public Shared ASI As New ActiveSelection

    ''' <summary>
    ''' ALL makes UpdateListManagerDataSetList re-query all three lists in one call.
    ''' </summary>
    Public Enum ListTypes
        BelmeMexAgent = 0
        AgentGroup = 1
        Site = 2
        ALL = 3
    End Enum

    ''' <summary>
    ''' Re-queries pdo for the chosen list or lists and stores each dataset with a refresh
    ''' timestamp. Errors are shown in a message box and not rethrown. In the ALL case, lists
    ''' assigned before the failing query keep their new values and later ones keep their old
    ''' values.
    ''' </summary>
    Friend Sub UpdateListManagerDataSetList(ByVal list_type As ListTypes)
        Try
            ' Now is converted implicitly to a culture-formatted string. The same string is
            ' stamped on every list refreshed in this call.
            Dim sDSNow As String = Now()

            Select Case list_type
                Case ListTypes.ALL
                    With ASI.ListManagerInfo
                        ' The agent list goes through filterDeletedBELMEMEXAgents, which queries
                        ' pdo.getAgentList again, so refreshing agents costs two queries.
                        clsListManagerInformation.BelmeMexAgentList_DataSet = filterDeletedBELMEMEXAgents(pdo.getBelmeMexAgentList())
                        clsListManagerInformation.BelmeMexAgentList_DataSetUpdated = sDSNow
                        clsListManagerInformation.SiteList_DataSet = pdo.getSitesList()
                        clsListManagerInformation.SiteList_DatasetUpdated = sDSNow
                        clsListManagerInformation.AgentGroupList_DataSet = pdo.getAgentGroupList()
                        clsListManagerInformation.AgentGroupList_DataSetUpdated = sDSNow
                    End With
                Case ListTypes.BelmeMexAgent
                    With ASI.ListManagerInfo
                        clsListManagerInformation.BelmeMexAgentList_DataSet = filterDeletedBELMEMEXAgents(pdo.getBelmeMexAgentList())
                        clsListManagerInformation.BelmeMexAgentList_DataSetUpdated = sDSNow
                    End With
                Case ListTypes.AgentGroup
                    With ASI.ListManagerInfo
                        clsListManagerInformation.AgentGroupList_DataSet = pdo.getAgentGroupList()
                        clsListManagerInformation.AgentGroupList_DataSetUpdated = sDSNow
                    End With
                Case ListTypes.Site
                    With ASI.ListManagerInfo
                        clsListManagerInformation.SiteList_DataSet = pdo.getSitesList()
                        clsListManagerInformation.SiteList_DatasetUpdated = sDSNow
                    End With
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a copy of the dataset with every q_belmemex_agent_list row whose rstat_type_code is
    ''' not '1' taken out, so the caller's dataset keeps all its rows.
    ''' </summary>
    Friend Function filterDeletedAgents(ByVal belmemex_agent_dataset As DataSet) As DataSet
        'dereference the incoming dataset
        filterDeletedAgents = belmemex_agent_dataset.Copy
        ' Select returns a fixed array before any removal, so removing rows inside the loop does
        ' not disturb the iteration. Rows.Remove detaches each row entirely rather than marking it
        ' Deleted.
        Dim arow() As DataRow = filterDeletedAgents.Tables("q_belmemex_agent_list").Select("rstat_type_code<>'1'")
        For Each row In arow
            filterDeletedAgents.Tables("q_belmemex_agent_list").Rows.Remove(row)
        Next
    End Function

    ''' <summary>
    ''' Works on a copy, so the caller's dataset is not changed. Rows in the q_belmemex_belmemex_agent
    ''' table are dropped when pdo.getAgentList shows the same agent_uuid with rstat_type_code other
    ''' than '1'.
    ''' </summary>
    Friend Function filterDeletedBELMEMEXAgents(ByVal belmemex_agent_dataset As DataSet) As DataSet
        filterDeletedBELMEMEXAgents = belmemex_agent_dataset.Copy
        'adjustment for detected belmemex_agent entered but are still going to be removed. this makes sure we do not see them with this query 
        Dim ds_agents As DataSet = pdo.getAgentList
        ' Matching agents are found in a separately fetched agent list, not in the dataset being
        ' filtered.
        Dim arowDEL() As DataRow = ds_agents.Tables("q_belmemex_agent_list").Select("rstat_type_code<>'1'")
        For Each rowDEL In arowDEL

            Dim arowAgent() As DataRow = filterDeletedBELMEMEXAgents.Tables("q_belmemex_belmemex_agent").Select("agent_uuid='" & rowDEL("agent_uuid").ToString & "'")
            ' A row is removed only when exactly one row matches the uuid. If there are no matches
            ' or duplicate matches, the rows stay in the copy.
            If arowAgent.Length = 1 Then
                filterDeletedBELMEMEXAgents.Tables("q_belmemex_belmemex_agent").Rows.Remove(arowAgent(0))
            End If
        Next
    End Function

    ''' <summary>
    ''' Sets status to 1 when activating or 0 otherwise on every row of the caller's dataset, in
    ''' place, then posts all rows in one editBelmeMexAgent call with the current site code. An
    ''' empty table posts nothing.
    ''' </summary>
    Friend Sub changeBelmeMexAgentAccountStatus(ByVal belmemex_agent_dataset As DataSet, ByVal set_as_active As Boolean)

        Try
            Dim status As Short = 0

            If set_as_active Then status = 1
            If belmemex_agent_dataset.Tables("q_belmemex_belmemex_agent").Rows.Count > 0 Then
                For Each row As DataRow In belmemex_agent_dataset.Tables("q_belmemex_belmemex_agent").Rows
                    row.Item("status") = status
                Next
                ' A False result is turned into an exception carrying a translated message, so the
                ' caller sees a rejected edit the same way as a thrown error.
                If Not pdo.editBelmeMexAgent(belmemex_agent_dataset, , ui.activeSelection.site.site_code) Then
                    Throw New Exception(MultiLang.Translate("Account information could not be updated"))
                End If
            End If
        Catch ex As Exception
            ' A bare Throw keeps the original stack trace and leaves the user message to the
            ' caller.
            Throw
        End Try

    End Sub

    Friend Sub changeAgentOnSiteAccountStatus(ByVal agent_list_dataset As DataSet, ByVal site_list_dataset As DataSet, ByVal set_as_active As Boolean)
        MessageBox.Show(MultiLang.Translate("This feature is not yet available."), MultiLang.Translate("Feature"), MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Works like changeBelmeMexAgentAccountStatus for groups, then reloads
    ''' ASI.dsAgentGroupOnSiteList so the site counts shown by RemoveGroup reflect the new state.
    ''' </summary>
    Friend Sub changeAgentGroupStatus(ByVal agent_dataset As DataSet, ByVal set_as_active As Boolean)
        Try
            Dim status As Short = 0

            If set_as_active Then status = 1
            If agent_dataset.Tables("q_belmemex_agent_group_list").Rows.Count > 0 Then
                For Each row As DataRow In agent_dataset.Tables("q_belmemex_agent_group_list").Rows
                    row.Item("status") = status
                Next
                If Not pdo.editAgentGroup(agent_dataset, ui.activeSelection.site.site_code) Then
                    Throw New Exception(MultiLang.Translate("The group could not be saved."))
                End If
                ASI.dsAgentGroupOnSiteList = pdo.getAgentGroupOnSiteList
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Friend Sub changeAgentGroupOnSiteStatus(ByVal agent_list_dataset As DataSet, ByVal site_list_dataset As DataSet, ByVal set_as_active As Boolean)
        MessageBox.Show(MultiLang.Translate("This feature is not yet available."), MultiLang.Translate("Feature"), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' DBNull becomes an empty string. Any other value is converted to text with trailing spaces
    ''' trimmed, so a padded "abc  " returns "abc" while leading spaces stay. A column name that is
    ''' not in the row throws from the DataRow indexer.
    ''' </summary>
    Friend Function getRowString(ByVal incoming_datarow As DataRow, ByVal field_name As String) As String
        If incoming_datarow(field_name) Is DBNull.Value Then
            Return ""
        Else
            Return incoming_datarow(field_name).ToString.TrimEnd(" ")
        End If
    End Function

    ''' <summary>
    ''' Only the first row of q_belmemex_belmemex_agent is acted on. An empty table returns False
    ''' without asking.
    ''' </summary>
    Public Function RemoveAgent(ByVal belmemex_agent_dataset As DataSet) As Boolean

        Try
            With belmemex_agent_dataset.Tables("q_belmemex_belmemex_agent")
                If .Rows.Count = 0 Then Return False
                Dim sDialogedCaption As String = MultiLang.Translate("Remove Account")
                Dim sDialogedMessage As String = MultiLang.Translate("You are about to permanently remove the following account.")
                sDialogedMessage &= StringUtil.NewLine(2)
                sDialogedMessage &= MultiLang.TranslateFormat("Login Name: {0}", .Rows(0).Item("logon")) & vbCrLf
                sDialogedMessage &= MultiLang.TranslateFormat("Name: {0} {1}", .Rows(0).Item("first_name"), .Rows(0).Item("last_name")) & vbCrLf
                sDialogedMessage &= MultiLang.TranslateFormat("Display Name: {0}", .Rows(0).Item("alias")) & vbCrLf
                sDialogedMessage &= vbCrLf
                sDialogedMessage &= MultiLang.Translate("Are you sure you want to continue?")

                ' Answering No returns False before anything is read or changed.
                If MessageBox.Show(sDialogedMessage, sDialogedCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Return False

                'are there watchlists associated with this user
                Dim ds_watchlists As DataSet = pdo.getWatchList(, .Rows(0).Item("agent_uuid").ToString)
                Dim Deletedate As String
                ' Removal happens only in this local dataset, leaving just the rows with
                ' rstat_type_code 1 to be counted and marked.
                For Each row In ds_watchlists.Tables("q_belmemex_watch_list").Select("rstat_type_code <> 1")
                    ds_watchlists.Tables("q_belmemex_watch_list").Rows.Remove(row)
                Next
                ' Commits the local removals so the dataset posted below carries only the
                ' rstat_type_code edits as pending changes.
                ds_watchlists.Tables("q_belmemex_watch_list").AcceptChanges()
                If ds_watchlists.Tables("q_belmemex_watch_list").Rows.Count > 0 Then
                    ' Yes marks every remaining watchlist with rstat_type_code 3 and posts the
                    ' change. No continues the agent removal and leaves the watchlists alone.
                    ' Cancel returns False before the agent is touched.
                    Dim rsp = MessageBox.Show(MultiLang.Translate("This user has watchlists possibly in use by other users.  Do you wish to delete these?"), MultiLang.Translate("WatchList Delete Confirmation"), MessageBoxButtons.YesNoCancel)
                    If rsp = System.Windows.Forms.DialogResult.Yes Then
                        For Each row As DataRow In ds_watchlists.Tables("q_belmemex_watch_list").Rows
                            row.Item("rstat_type_code") = 3
                        Next
                        pdo.PostWatchListChanges(ds_watchlists, ui.activeSelection.site.site_code)
                    Else
                        If rsp = System.Windows.Forms.DialogResult.Cancel Then Return False
                    End If
                End If

                '  do the agent with test-events exist check
                Deletedate = "0"
                ' Deletedate starts as "0" and is read back after the call. A value above zero
                ' selects the status-only update, and anything else selects the full removal. A
                ' non-numeric value makes CInt throw, which the outer handler reports. Watchlist
                ' changes already posted stay in place.
                pdo.getBelmeMexTestEventByAgent("", .Rows(0).Item("agent_uuid").ToString, False, True, Deletedate)
                If CInt(Deletedate) > 0 Then
                    'not do remove agent but set agent status is deleted and set record create date is null    (2017-02-22)
                    Dim temp_dataset = belmemex_agent_dataset.Copy
                    temp_dataset.Tables("q_belmemex_belmemex_agent").Rows(0).Item("status") = "0"
                    temp_dataset.Tables("q_belmemex_belmemex_agent").Rows(0).Item("lc_isPending") = "0"
                    temp_dataset.Tables("q_belmemex_belmemex_agent").Rows(0).Item("rstat_type_code") = "2" '2017-08-04
                    pdo.editBelmeMexAgent(temp_dataset)
                Else
                    '  do the agent removal
                    pdo.removeagent(.Rows(0).Item("agent_uuid").ToString, ui.activeSelection.site.site_code)
                End If

                'remove any message related to the account
                Dim ds_msg As DataSet = pdo.getMsgList(, , , .Rows(0).Item("agent_uuid").ToString)
                ' Messages are looked up by agent uuid and removed after either path. Only the
                ' first table of the result is checked.
                If ds_msg.Tables(0).Rows.Count > 0 Then
                    pdo.removeMsg(ds_msg)
                End If

            End With

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' o may be Nothing or an empty string, in which case ASI.sSiteCode is used. A non-empty string
    ''' is used as the site code itself. Any other object is read late-bound through
    ''' o.row.item("ID"). The type check compares type names as text.
    ''' </summary>
    Friend Sub Removesite(ByVal o)

        Try
            Dim sSiteCode As String = ""
            Dim sCurSiteCode As String = ui.activeSelection.site.site_code
            Dim sCurSiteCode_Node As String = ui.activeSelection.site.site_name
            Dim sCurNodeType As String = ui.activeSelection.nodeType

            If Not o Is Nothing Then
                If Not o.GetType.ToString = sSiteCode.GetType.ToString Then
                    sSiteCode = CStr(o.row.item("ID"))
                Else
                    If o = "" Then
                        sSiteCode = ASI.sSiteCode
                    Else
                        sSiteCode = CStr(o)
                    End If
                End If
            Else
                sSiteCode = ASI.sSiteCode
            End If

            ' The site is fetched only to get its display name. An empty result makes Rows(0)
            ' throw, and the outer handler reports that error.
            Dim dsSite As DataSet = pdo.getSitesList(sSiteCode)

            ' The ui selection is pointed at the target site so that executeMethod acts on it.
            ' Finally restores the previous code, name and node type even if the removal throws.
            Try
                ui.activeSelection.site.site_code = sSiteCode
                ui.activeSelection.site.site_name = dsSite.Tables("site").Rows(0).Item("user_tag_ident")
                ui.activeSelection.nodeType = "site"

                ui.executeMethod("pdmaremovesite", "DataSync")
            Finally
                ui.activeSelection.site.site_code = sCurSiteCode
                ui.activeSelection.site.site_name = sCurSiteCode_Node
                ui.activeSelection.nodeType = sCurNodeType
            End Try

            'new reset
            Dim refresh_object As New accountInterfaceObject
            refresh_object.refreshInterfaceName = "site"
            Dim am As New AccountManager
            am.internalMethodInterface("refresh", refresh_object)
        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Only the first group row is used. Returns True only when the user confirms and both pdo
    ''' calls return without throwing. Any exception is swallowed and False is returned with no
    ''' message.
    ''' </summary>
    Public Function RemoveAgentGroupFromSite(ByVal agent_group_list_dataset As DataSet, ByVal site_data_row As DataRow) As Boolean
        Dim result As Boolean = False
        Try
            If agent_group_list_dataset.Tables("q_belmemex_agent_group_list").Rows.Count > 0 Then
                Dim row As DataRow = agent_group_list_dataset.Tables("q_belmemex_agent_group_list").Rows(0)
                Dim sDialogedCaption As String = MultiLang.Translate("Remove Group")
                Dim sDialogedMessage As String = MultiLang.Translate("You are about to remove this Enterprise group from this site.")
                sDialogedMessage &= StringUtil.NewLine(2)
                sDialogedMessage &= MultiLang.TranslateFormat("Group Name: {0}", row.Item("name")) & vbCrLf
                sDialogedMessage &= MultiLang.TranslateFormat("Site Name: {0}", site_data_row.Item("user_tag_ident")) & vbCrLf
                sDialogedMessage &= StringUtil.NewLine(2)
                sDialogedMessage &= MultiLang.Translate("Are you sure you want to continue?")

                If MessageBox.Show(sDialogedMessage, sDialogedCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    result = False
                Else
                    'get a dataset for this agent group on site combination.
                    'two datasets needed because it is too difficult to create a single dataset to this information 
                    '   id, and the fields in the q_belmemex_agent_on_group record are .ReadOnly = TRUE.
                    Dim ds_agent_group_on_site As DataSet = pdo.getAgentGroupOnSiteList(site_data_row.Item("site_code"), row.Item("agent_group_id"))
                    pdo.removeAgentGroupOnSite(ds_agent_group_on_site)
                    result = True
                End If
                row = Nothing
            End If
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Only the first group row is used. The permission check, the assignment counts and the
    ''' confirmation all run before removeAgentGroup, and a refusal at any step returns False with
    ''' nothing removed.
    ''' </summary>
    Public Function RemoveGroup(ByVal agent_group_list_dataset As DataSet) As Boolean
        Dim result As Boolean = False
        Try
            If agent_group_list_dataset.Tables("q_belmemex_agent_group_list").Rows.Count > 0 Then
                Dim row As DataRow = agent_group_list_dataset.Tables("q_belmemex_agent_group_list").Rows(0)
                Dim sCaption As String = MultiLang.Translate("Remove Group")

                'if agent group type = enterprise (1) and logged in agent is not a global admin (0)
                If (row.Item("belmemex_agent_group_type_id").ToString = "1" And ASI.loggedInAgent.agent_role_type_code <> 0) Then
                    MessageBox.Show(MultiLang.TranslateFormat("You do not have the rights to remove an Enterprise Group.{0}Please try again with a Global Administrator Account", Environment.NewLine), sCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If

                'accommodate for if the ActivieSelection dataset is populated as of this writing (2017-02-08)
                Dim ds_agent_group_assignment As DataSet
                ' A cached ASI.dsAgentOnGroupList may hold assignments for many groups, so the
                ' count below filters by agent_group_id whichever source is used.
                If ASI.dsAgentOnGroupList Is Nothing Then
                    ds_agent_group_assignment = pdo.getAgentOnGroupList(, , , row.Item("agent_group_id"), , , )
                Else
                    ds_agent_group_assignment = ASI.dsAgentOnGroupList
                End If
                'warn about accounts assigned to this site and the containing group

                Dim ds_agent_group_on_site As DataSet
                ' When no cache exists, every group-on-site row is fetched and cached for later
                ' calls. changeAgentGroupStatus reloads this same cache.
                If ASI.dsAgentGroupOnSiteList Is Nothing Then
                    ds_agent_group_on_site = pdo.getAgentGroupOnSiteList
                    ASI.dsAgentGroupOnSiteList = ds_agent_group_on_site
                Else
                    ds_agent_group_on_site = ASI.dsAgentGroupOnSiteList
                End If

                Dim accounts_in_this_group As DataRow() = ds_agent_group_assignment.Tables("q_belmemex_agent_on_group").Select("agent_group_id='" & row.Item("agent_group_id") & "'")
                Dim sDialogedMessage As String = MultiLang.Translate("You are about to permanently remove the following group.")
                sDialogedMessage &= StringUtil.NewLine(2)
                sDialogedMessage &= MultiLang.TranslateFormat("Group Name: {0}", row.Item("name")) & vbCrLf
                sDialogedMessage &= MultiLang.TranslateFormat("Number of Accounts in this group: {0}", accounts_in_this_group.Length) & vbCrLf
                ' Counts rows in the first table whose agent_group_id matches, which is the number
                ' of sites the group is linked to.
                sDialogedMessage &= MultiLang.TranslateFormat("Number of sites this group belongs to: {0}", ds_agent_group_on_site.Tables(0).Select("agent_group_id='" & row.Item("agent_group_id") & "'").Length) & vbCrLf
                If accounts_in_this_group.Length > 0 Then
                    sDialogedMessage &= StringUtil.NewLine(2)
                    sDialogedMessage &= MultiLang.Translate("WARNING : Any accounts assigned to the group may have read only privileges until assigned to a new group.")
                End If
                sDialogedMessage &= StringUtil.NewLine(2)
                sDialogedMessage &= MultiLang.Translate("Are you sure you want to continue?")

                If MessageBox.Show(sDialogedMessage, sCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    result = False
                Else
                    ' The group is removed by id only. The ASI caches read above are not refreshed
                    ' here.
                    pdo.removeAgentGroup(row.Item("agent_group_id"))
                    result = True
                End If
                row = Nothing
            End If
        Catch ex As Exception
            result = False
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Returns Nothing for an empty table, otherwise a panel with three labels 18 px apart starting
    ''' at 5. Their tops are 5, 23 and 41, and the panel height is 3 * 18 + 10 = 64.
    ''' </summary>
    Friend Function BuildAgentLabelPanel(ByVal belmemex_agent_dataset As DataSet, Optional ByVal default_label As Label = Nothing) As Panel
        If belmemex_agent_dataset.Tables("q_belmemex_belmemex_agent").Rows.Count = 0 Then Return Nothing
        Dim row As DataRow = belmemex_agent_dataset.Tables("q_belmemex_belmemex_agent").Rows(0)

        Dim lines(2) As String
        lines(0) = MultiLang.Translate("Logon: ") & row.Item("logon")
        lines(1) = MultiLang.Translate("Name: ") & row.Item("first_name") & " " & row.Item("last_name")
        lines(2) = MultiLang.Translate("Display Name: ") & row.Item("alias")

        Dim default_font As Font = Nothing
        ' When a label is supplied, a new Font is built from its font and style and shared by
        ' every label in the panel. Otherwise the labels inherit the panel's default font.
        If Not default_label Is Nothing Then default_font = New Font(default_label.Font, default_label.Font.Style)

        Dim default_panel As New Panel
        For Each line As String In lines
            Dim temp_label As New Label
            temp_label.AutoSize = True
            If Not default_font Is Nothing Then temp_label.Font = default_font
            temp_label.Text = line
            temp_label.Left = 10
            temp_label.Top = (default_panel.Controls.Count * 18) + 5
            default_panel.Controls.Add(temp_label)
        Next

        default_panel.Height = default_panel.Controls.Count * 18 + 10

        Return default_panel
    End Function

    ''' <summary>
    ''' Uses the same layout as the agent panel with a single line, so the label sits at top 5 and
    ''' the panel is 1 * 18 + 10 = 28 px tall. Returns Nothing for an empty table.
    ''' </summary>
    Friend Function BuildAgentGroupLabelPanel(ByVal agent_group_dataset As DataSet, Optional ByVal default_label As Label = Nothing) As Panel
        If agent_group_dataset.Tables("q_belmemex_agent_group_list").Rows.Count = 0 Then Return Nothing
        Dim row As DataRow = agent_group_dataset.Tables("q_belmemex_agent_group_list").Rows(0)

        Dim lines(0) As String
        lines(0) = MultiLang.Translate("Name: ") & row.Item("name")

        Dim default_font As Font = Nothing
        If Not default_label Is Nothing Then default_font = New Font(default_label.Font, default_label.Font.Style)

        Dim default_panel As New Panel
        For Each line As String In lines
            Dim temp_label As New Label
            temp_label.AutoSize = True
            If Not default_font Is Nothing Then temp_label.Font = default_font
            temp_label.Text = line
            temp_label.Left = 10
            temp_label.Top = (default_panel.Controls.Count * 18) + 5
            default_panel.Controls.Add(temp_label)
        Next

        default_panel.Height = default_panel.Controls.Count * 18 + 10

        Return default_panel
    End Function

    ''' <summary>
    ''' Reads the site_list table and its site_name column, unlike the site table used by
    ''' Removesite. Uses the same single-line layout, giving a height of 28.
    ''' </summary>
    Friend Function BuildSiteLabelPanel(ByVal site_list_dataset As DataSet, Optional ByVal default_label As Label = Nothing) As Panel
        If site_list_dataset.Tables("site_list").Rows.Count = 0 Then Return Nothing
        Dim row As DataRow = site_list_dataset.Tables("site_list").Rows(0)

        Dim lines(0) As String
        lines(0) = MultiLang.Translate("Name: ") & row.Item("site_name")

        Dim default_font As Font = Nothing
        If Not default_label Is Nothing Then default_font = New Font(default_label.Font, default_label.Font.Style)

        Dim default_panel As New Panel
        For Each line As String In lines
            Dim temp_label As New Label
            temp_label.AutoSize = True
            If Not default_font Is Nothing Then temp_label.Font = default_font
            temp_label.Text = line
            temp_label.Left = 10
            temp_label.Top = (default_panel.Controls.Count * 18) + 5
            default_panel.Controls.Add(temp_label)
        Next

        default_panel.Height = default_panel.Controls.Count * 18 + 10

        Return default_panel
    End Function

    ''' <summary>
    ''' Returns a 4 px high sunken separator. The caller sets its width and position.
    ''' </summary>
    Friend Function BuildBarPanel() As Panel
        'create a default panel for a separator bar
        Dim default_panel As New Panel
        default_panel.BackColor = System.Drawing.SystemColors.ControlLight
        default_panel.BorderStyle = BorderStyle.Fixed3D
        default_panel.Height = 4
        Return default_panel
    End Function
End Class
End Namespace
