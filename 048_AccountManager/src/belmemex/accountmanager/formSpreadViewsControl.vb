' Fills a single FarPoint grid, FpSpread1, with read-only views of agent accounts, groups and
' sites: summaries, single-record panes, assignment grids and two-level master/detail lists. Each
' Friend or Public get... entry point stores the chosen rows in _rowBelmeMexAgent, _rowGroup or
' _rowSite, then calls a private Load... method that rebuilds the active sheet from datasets
' fetched through pdo. Some of those datasets are cached on ASI and reused on later calls. Every
' loader calls ResizeFPSpreadParentContainer, which sizes the columns and sets the parent
' container's height through GetContainerHeightSum, and re-attaches its event handlers with
' RemoveHandler before AddHandler so repeated loads don't stack them. Nested views bind a
' two-table DataSet joined by a relation, and each child sheet gets its layout only when its row
' is first expanded.
Imports System.ComponentModel

Imports System.Windows
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util
Namespace belmemex.accountmanager
''' <summary>
''' The agent views need the constructor that takes the agent list. With the parameterless one,
''' _dsBelmemexAgentList stays Nothing, so getAgentSelectedFromBelmemexAgentList throws and the
''' agent get... methods end in their empty Catch with the grid unchanged.
''' </summary>
Public Class formSpreadViewsControl

    ''' <summary>
    ''' Rows of the private agent list whose agent_uuid matches the selected tree node. Every agent
    ''' loader reads only element 0, so an empty match makes the loader throw into its Catch and
    ''' leaves the sheet partly built.
    ''' </summary>
    Private _rowBelmeMexAgent() As DataRow
    ''' <summary>
    ''' Group rows chosen by agent_group_id in the group get... methods. LoadGroupDetails,
    ''' LoadEnterpriseGroupDetails and LoadGroupInformation read only element 0.
    ''' </summary>
    Private _rowGroup() As DataRow
    ''' <summary>
    ''' Site rows handed in as they are by getSiteInformation and getSiteDetails. Only element 0 is
    ''' read, for its site_code and user_tag_ident.
    ''' </summary>
    Private _rowSite() As DataRow
    ''' <summary>
    ''' Schema templates for new agent-on-group and agent-on-site records. Each is fetched from pdo
    ''' on the first assignment click that needs it and kept for the life of the form.
    ''' </summary>
    Private _dsAgentOnGroupTemplate As DataSet
    Private _dsAgentOnSiteTemplate As DataSet
    ''' <summary>
    ''' Group list that LoadAgentDetails uses to turn an agent_group_id into a display name. It must
    ''' be set through the property before that loader runs, or the lookup throws into its Catch.
    ''' </summary>
    Private _dsAgentGroup As DataSet
    ''' <summary>
    ''' Private copy of the agent list passed to the second constructor. Because of Copy, later
    ''' edits to the caller's DataSet are not seen here.
    ''' </summary>
    Private _dsBelmemexAgentList As DataSet
    ''' <summary>
    ''' Check-mark bitmap shared by every assignment cell. It is loaded once and then reused across
    ''' reloads.
    ''' </summary>
    Private _checkImage As Image
    Public Property dsAgentGroup() As DataSet
        Set(ByVal value As DataSet)
            _dsAgentGroup = value
        End Set
        Get
            Return _dsAgentGroup
        End Get
    End Property

    ''' <summary>
    ''' Passed to getAgentRoleTypeList when role names are resolved for the account summary.
    ''' LoadSiteSummaryInformation filters on the same value written as a literal, so changing this
    ''' field does not change that filter.
    ''' </summary>
    Private BELMEMEX_SITE_CODE As String = "000003F0066FD34F"

    ''' <summary>
    ''' Leaves the agent list Nothing. Only the group, site and summary views work after this
    ''' constructor.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Passes OperationMode.ReadOnly to the shared grid setup before any loader touches the
        ' sheet. Both constructors do this the same way.
        Spreads.defaultGridSetup(FpSpread1, OperationMode.ReadOnly)
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal belmemex_agent_list_dataset As DataSet)

        ' This call is required by the designer.
        InitializeComponent()
        Spreads.defaultGridSetup(FpSpread1, OperationMode.ReadOnly)
        ' Copy duplicates both schema and rows, so getAgentSelectedFromBelmemexAgentList searches
        ' a snapshot taken at construction time.
        _dsBelmemexAgentList = belmemex_agent_list_dataset.Copy
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Account summary pane. agent_role_list_dataset's first table must hold a row for the node's
    ''' agent_uuid with an ag_role_type_code column, or LoadAgentInformation stops after writing the
    ''' headers.
    ''' </summary>
    Friend Sub getAgentInformation(ByVal node_xml_info As NodeXMLInfo, ByVal agent_role_list_dataset As DataSet)
        Try
            _rowBelmeMexAgent = getAgentSelectedFromBelmemexAgentList(node_xml_info.DataRow("agent_uuid").ToString)
            LoadAgentInformation(agent_role_list_dataset)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub getAgentDetails(ByVal node_xml_info As NodeXMLInfo)
        Try
            _rowBelmeMexAgent = getAgentSelectedFromBelmemexAgentList(node_xml_info.DataRow("agent_uuid").ToString)
            LoadAgentsDetails()
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub getAgentStatus(ByVal node_xml_info As NodeXMLInfo)
        Try
            _rowBelmeMexAgent = getAgentSelectedFromBelmemexAgentList(node_xml_info.DataRow("agent_uuid").ToString)
            LoadAgentStatus()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns every row whose agent_uuid equals the text given, or an empty array when none match.
    ''' The value is quoted into the filter expression as it stands, and the table name must exist
    ''' in the stored copy.
    ''' </summary>
    Public Function getAgentSelectedFromBelmemexAgentList(ByVal agent_uuid As String) As DataRow()
        Dim row_AgentList() As DataRow = _dsBelmemexAgentList.Tables("q_belmemex_belmemex_agent").Select("agent_uuid='" & agent_uuid & "'")

        getAgentSelectedFromBelmemexAgentList = row_AgentList

    End Function

    ''' <summary>
    ''' Builds the assignment grid: site, a site check, group and a group check, plus hidden site_id
    ''' and group_id columns 4 and 5. Example: site A with groups G1 and G2, then site B with none,
    ''' gives row 0 A/G1, row 1 G2 with a blank site cell, row 2 a separator, row 3 B/"No assigned
    ''' groups" and row 4 a separator. The two starting rows are pushed below these.
    ''' </summary>
    Private Sub LoadAgentsDetails()
        Dim loading_form As New loadingSplashScreen()

        loading_form.Show()
        ' Lets the splash screen paint before the pdo call and grid building, which run on the UI
        ' thread.
        Application.DoEvents()
        Try


            Dim agent_uuid As String

            Dim belmemex_sites_answer As New GeneralCellType

            agent_uuid = _rowBelmeMexAgent(0).Item("agent_uuid").ToString

            Dim ds_agent_on_site_list As DataSet = pdo.getAgentAssignedSitesAndGroups(agent_uuid)

            Dim current_row As Integer = 0
            Dim sv As SheetView = FpSpread1.ActiveSheet
            Dim active_flag As Boolean = False
            ' With dataOnly False this clears both the contents and the formatting of columns 0 to
            ' 3 in the existing rows. The row count is then reset to 2, and each site inserts its
            ' rows ahead of those two.
            sv.ClearRange(0, 0, sv.Rows.Count, 4, False)
            sv.DefaultStyle.Font = New Font("Sans-Serif", 9)
            sv.ColumnHeader.Visible = True
            sv.ColumnHeader.RowCount = 2
            sv.RowCount() = 2
            sv.ColumnCount = 6
            sv.Columns(0).Resizable = True
            sv.Columns(1).Resizable = True
            sv.Columns(2).Resizable = True
            sv.Columns(3).Resizable = True
            sv.Columns(0).Width = 80
            sv.Columns(1).Width = 55
            sv.Columns(2).Width = 80
            sv.Columns(3).Width = 55
            'this will stay hidden
            sv.Columns(4).Visible = False
            sv.Columns(5).Visible = False
            ' Index -1 addresses every column, so sorting is enabled on all six, including the
            ' hidden ones.
            sv.Columns(-1).AllowAutoSort = True
            Dim site_id As String

            Dim gdl As New GridLine(GridLineType.Flat, ColorTranslator.FromHtml("#a9c6c9"), Color.LightGray, Color.LightGray, 1)
            sv.VerticalGridLine = gdl
            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
            Dim activecell As New FarPoint.Win.Spread.CellType.GeneralCellType()
            ' The check image is read once from the Req folder next to the assembly. If the file is
            ' missing this throws, the rest of the grid is not built, and only the splash is
            ' closed.
            If _checkImage Is Nothing Then
                Using img As Image = Image.FromFile(IO.Path.Combine(assemblyLocation, "Req", "check.PNG"))
                    _checkImage = New Bitmap(img)
                End Using
            End If
            ' Cells given this type show the check image centred as their background. Columns 1
            ' and 3 use it to mark an assignment.
            activecell.BackgroundImage = New FarPoint.Win.Picture(_checkImage)
            activecell.BackgroundImage.AlignHorz = FarPoint.Win.HorizontalAlignment.Center
            Dim deactivecell As New FarPoint.Win.Spread.CellType.GeneralCellType()
            deactivecell.BackgroundImage = New FarPoint.Win.Picture()
            deactivecell.BackgroundImage.AlignHorz = FarPoint.Win.HorizontalAlignment.Center
            tct.WordWrap = False
            Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()

            ' The title font is the sheet's default family at 4 points larger and bold. With the
            ' 9-point default set above, that is 13-point bold.
            Dim font_site_group As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)
            Dim font_column_header As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size, FontStyle.Bold)

            setCellText(sv.ColumnHeader.Cells(0, 0), MultiLang.Translate("Site and Groups"), , font_site_group, tct, CellHorizontalAlignment.Left)
            ' Spans header row 0 across all six columns so the title reads as one banner above the
            ' column captions in header row 1.
            sv.AddColumnHeaderSpanCell(0, 0, 1, sv.ColumnCount)

            setCellText(sv.ColumnHeader.Cells(1, 0), MultiLang.Translate("Site"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 1), MultiLang.Translate("Assigned"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 2), MultiLang.Translate("Group"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 3), MultiLang.Translate("Assigned"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 4), "site_id", acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 5), "group_id", acb, font_column_header, tct)
            sv.Cells(1, 0).HorizontalAlignment = CellHorizontalAlignment.General

            ' An empty filter keeps all rows, and the sort string orders the sites by their
            ' displayed name.
            For Each site_row As DataRow In ds_agent_on_site_list.Tables("q_belmemex_agent_on_site_list").Select("", "user_tag_ident ASC")
                sv.Rows(current_row).BackColor = ColorTranslator.FromHtml("#FFFFFF")
                ' Inserts a new row at current_row, pushing later rows down. The site name is
                ' written only into this first row of the site's block.
                sv.Rows.Add(current_row, 1)
                sv.Cells(current_row, 0).Font = New Font("Sans-Serif", 9)
                sv.Cells(current_row, 0).Text = site_row("user_tag_ident")
                sv.Cells(current_row, 0).HorizontalAlignment = CellHorizontalAlignment.General
                sv.Cells(current_row, 0).CellType = tct
                sv.Cells(current_row, 1).CellType = activecell

                ' Groups are matched to the site by site_code. The value is quoted into the filter
                ' as text.
                Dim ds_agent_on_group_list As DataRow() = ds_agent_on_site_list.Tables("q_belmemex_agent_on_group").Select("site_code='" & site_row("site_code") & "'")

                If ds_agent_on_group_list.Length = 0 Then
                    sv.Cells(current_row, 2).Text = MultiLang.Translate("No assigned groups")
                    sv.Cells(current_row, 2).HorizontalAlignment = CellHorizontalAlignment.General
                    sv.Cells(current_row, 2).CellType = tct

                    'deactive row color for account selected
                    sv.Rows(current_row).BackColor = ColorTranslator.FromHtml("#FFFFFF")
                    current_row = current_row + 1
                    sv.Rows.Add(current_row, 1)
                Else
                    For Each group_row As DataRow In ds_agent_on_group_list
                        sv.Cells(current_row, 2).Text = group_row("agent_group_name")
                        ' Groups with type id 1 get a trailing asterisk. That is the same type
                        ' that LoadEnterpriseGroupDetails filters on and that LoadSiteDetails
                        ' deduplicates.
                        If group_row("belmemex_agent_group_type_id") = "1" Then
                            sv.Cells(current_row, 2).Text &= " *"
                        End If
                        sv.Cells(current_row, 2).HorizontalAlignment = CellHorizontalAlignment.General
                        sv.Cells(current_row, 2).CellType = tct
                        sv.Cells(current_row, 3).CellType = activecell
                        'deactive row color for account selected
                        sv.Rows(current_row).BackColor = ColorTranslator.FromHtml("#FFFFFF")
                        ' Advancing current_row and inserting a row after each group keeps the
                        ' next group, or the separator, on a fresh row.
                        current_row = current_row + 1
                        sv.Rows.Add(current_row, 1)
                    Next
                End If
                ' A 1-pixel row with the header colour marks the end of each site's block. Its
                ' index is then skipped, so the next site starts below it.
                sv.Rows(current_row).Height = 1
                sv.Rows(current_row).BackColor = ColorTranslator.FromHtml("#e7eff5")
                current_row = current_row + 1
            Next


            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            ' is_init True lets the resize step set each column's width from its preferred width.
            ' Columns 4 and 5 are hidden but still go through that loop.
            ResizeFPSpreadParentContainer(FpSpread1, True)
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = belmemex_sites_answer
            FpSpread1.ActiveSheet.ColumnHeader.HorizontalGridLine = gdl
            FpSpread1.ActiveSheet.ColumnHeader.VerticalGridLine = gdl
            Dim sinfo As StyleInfo = New StyleInfo
            sinfo.BackColor = ColorTranslator.FromHtml("#e7eff5")
            sinfo.ForeColor = ColorTranslator.FromHtml("#333333")
            FpSpread1.ActiveSheet.ColumnHeader.DefaultStyle = sinfo

            FpSpread1.ActiveSheet.RowHeader.Visible = False
            ' Removing before adding keeps a single subscription when this view is loaded many
            ' times. A sort changes the row order and can change heights, so the container is
            ' re-measured.
            RemoveHandler FpSpread1.AutoSortingColumn, AddressOf FpSpread_AutoSortingColumn
            AddHandler FpSpread1.AutoSortingColumn, AddressOf FpSpread_AutoSortingColumn

            MultiLang.TranslateSpreadSheet(FpSpread1)

        Catch ex As Exception

        End Try
        ' Runs even when building failed, because the Catch above swallows every exception. The
        ' splash is closed and disposed on both paths.
        loading_form.Close()
        loading_form.Dispose()
    End Sub
    ''' <summary>
    ''' Toggles a cell in column 1 or 3 between 0 and 1, then stores the change. Cells whose Value
    ''' is Nothing are ignored. Example: a click on a cell holding 0 sets it to 1 and creates the
    ''' assignment; a second click sets it to 0 and removes it.
    ''' </summary>
    Private Sub cellClicked(ByVal sender As Object, ByVal e As CellClickEventArgs)
        Try
            If e.Column = 1 Or e.Column = 3 Then
                Dim clicked_cell As Cell = FpSpread1.ActiveSheet.Cells(e.Row, e.Column)
                If Not clicked_cell.Value Is Nothing Then
                    If clicked_cell.Value = 0 Then
                        clicked_cell.Value = 1
                    Else
                        clicked_cell.Value = 0
                    End If
                    ' The toggle happens first, so updateAssignmentsFromCell sees the new value.
                    ' On failure it flips the value back.
                    updateAssignmentsFromCell(clicked_cell)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads the site code from hidden column 4 and, for group clicks, the group id from hidden
    ''' column 5 of the same row. A value of 1 inserts a single-row record built from a cloned
    ''' template; 0 looks up the matching records through pdo and removes them.
    ''' </summary>
    Private Sub updateAssignmentsFromCell(ByRef clicked_cell As Cell)
        Dim agent_uuid As String
        Dim selected_site_code As String = ""
        ' Never reassigned below. The empty string is what goes into org_agent_site and into the
        ' site and group list lookups.
        Dim selected_agent_uuid As String = ""

        Try


            agent_uuid = _rowBelmeMexAgent(0).Item("agent_uuid").ToString


            selected_site_code = FpSpread1.ActiveSheet.Cells(clicked_cell.Row.Index, 4).Value
            If clicked_cell.Column.Index = 1 Then


                If clicked_cell.Value = 1 Then
                    If _dsAgentOnSiteTemplate Is Nothing Then
                        _dsAgentOnSiteTemplate = pdo.getAgentOnSiteTemplate()
                    End If
                    Dim ds_agent_on_site As DataSet
                    ' Clone copies only the schema, with no rows. The DataSet sent to
                    ' createAgentOnSite therefore holds exactly the one row added below.
                    ds_agent_on_site = _dsAgentOnSiteTemplate.Clone


                    Dim row_AgentOnSite As DataRow
                    row_AgentOnSite = ds_agent_on_site.Tables("q_belmemex_agent_on_site_list").NewRow
                    row_AgentOnSite("agent_uuid") = _rowBelmeMexAgent(0).Item("agent_uuid").ToString
                    row_AgentOnSite("first_name") = _rowBelmeMexAgent(0).Item("first_name")
                    row_AgentOnSite("last_name") = _rowBelmeMexAgent(0).Item("last_name")
                    row_AgentOnSite("logon") = _rowBelmeMexAgent(0).Item("logon")
                    row_AgentOnSite("org_agent_site") = selected_agent_uuid
                    row_AgentOnSite("site_code") = selected_site_code
                    ' LoadAgentDetails shows lc_status 0 as Inactive and any other value as
                    ' Active. A new assignment is written as "1" and so shows as Active.
                    row_AgentOnSite("lc_status") = "1"
                    ds_agent_on_site.Tables("q_belmemex_agent_on_site_list").Rows.Add(row_AgentOnSite)

                    pdo.createAgentOnSite(ds_agent_on_site, ui.activeSelection.site.site_code)

                Else
                    ' On un-check, the matching agent-on-site rows are fetched with the site code,
                    ' the empty org value and the agent's uuid, and the whole result is passed to
                    ' removeAgentOnSite.
                    Dim ds_agent_on_site_list As DataSet = pdo.getAgentOnSiteList(selected_site_code, selected_agent_uuid, agent_uuid)
                    pdo.removeAgentOnSite(ds_agent_on_site_list)
                End If

            ElseIf clicked_cell.Column.Index = 3 Then
                Dim group_id As String = FpSpread1.ActiveSheet.Cells(clicked_cell.Row.Index, 5).Value
                If clicked_cell.Value = 1 Then
                    If _dsAgentOnGroupTemplate Is Nothing Then
                        _dsAgentOnGroupTemplate = pdo.getAgentOnGroupTemplate()
                    End If

                    Dim ds_agent_on_group As DataSet
                    ' A fresh clone for every click, so a failed insert leaves no row behind in
                    ' the cached template.
                    ds_agent_on_group = _dsAgentOnGroupTemplate.Clone


                    Dim row_AgentOnGroup As DataRow
                    row_AgentOnGroup = ds_agent_on_group.Tables("q_belmemex_agent_on_group").NewRow
                    row_AgentOnGroup("agent_group_id") = group_id
                    row_AgentOnGroup("agent_uuid") = agent_uuid
                    row_AgentOnGroup("org_agent_site") = selected_agent_uuid

                    ds_agent_on_group.Tables("q_belmemex_agent_on_group").Rows.Add(row_AgentOnGroup)

                    pdo.createAgentOnGroup(ds_agent_on_group, ui.activeSelection.site.site_code)

                Else
                    Dim ds_agent_on_group_list As DataSet = pdo.getAgentOnGroupList(selected_site_code, selected_agent_uuid, agent_uuid, group_id)
                    pdo.removeAgentOnGroup(ds_agent_on_group_list)
                End If
                ' Refreshes the cached group-assignment list after any group change.
                ' LoadAgentDetails prefers this cache over a new query, so without the refresh it
                ' would show the old groups. Site changes do not touch the cache.
                ASI.dsAgentOnGroupList = pdo.getAgentOnGroupList
            End If

        Catch ex As Exception
            ' The message is shown before the value is reverted. Reverting keeps the check in line
            ' with the stored state when the create or remove call throws.
            MessageBox.Show(MultiLang.Translate("Error updating agent, please try again."), MultiLang.Translate("Update Error"), MessageBoxButtons.OK)
            If clicked_cell.Value = 1 Then
                clicked_cell.Value = 0
            Else
                clicked_cell.Value = 1

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Three-column view of the agent's sites, one group name per site and each site's lc_status.
    ''' The site list always comes fresh from pdo. The group list comes from ASI.dsAgentOnGroupList
    ''' when that cache is set.
    ''' </summary>
    Private Sub LoadAgentDetails()

        Try


            Dim agent_uuid As String

            agent_uuid = _rowBelmeMexAgent(0).Item("agent_uuid").ToString
            Dim ds_agent_on_site_list As DataSet = pdo.getAgentOnSiteList(, , agent_uuid)


            Dim ds_agent_on_group_list As DataSet
            If ASI.dsAgentOnGroupList Is Nothing Then
                ds_agent_on_group_list = pdo.getAgentOnGroupList(, , agent_uuid)

            Else
                ds_agent_on_group_list = ASI.dsAgentOnGroupList
            End If

            ' cnt bounds the loop below. It counts the same rows that the sorted Select returns,
            ' because the Select filter is empty.
            Dim cnt As Integer = ds_agent_on_site_list.Tables("q_belmemex_agent_on_site_list").Rows.Count
            Dim Row_agent_on_site_list() As DataRow = ds_agent_on_site_list.Tables("q_belmemex_agent_on_site_list").Select("", "user_tag_ident Asc")
            Dim sv As SheetView = FpSpread1.ActiveSheet

            ' Keeps an existing default font and sets Arial 9 only when none is present. The
            ' header fonts below are derived from it, so it must not be Nothing.
            If sv.DefaultStyle.Font Is Nothing Then
                sv.DefaultStyle.Font = New Font("Arial", 9)
            End If
            sv.ColumnHeader.Visible = True
            sv.ColumnHeader.RowCount = 2
            ' Clears all data rows. The header rows are kept and rewritten below.
            sv.RowCount() = 0
            sv.ColumnCount = 3

            sv.Columns(0).Resizable = True
            sv.Columns(1).Resizable = True
            sv.Columns(2).Resizable = True

            sv.Columns(-1).AllowAutoSort = True
            Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
            sv.VerticalGridLine = gdl
            sv.HorizontalGridLine = gdl

            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
            tct.WordWrap = False
            Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()
            Dim font_site_group As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)
            Dim font_column_header As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size, FontStyle.Bold)

            setCellText(sv.ColumnHeader.Cells(0, 0), MultiLang.Translate("Site and Groups"), , font_site_group, tct, CellHorizontalAlignment.Left)
            sv.AddColumnHeaderSpanCell(0, 0, 1, sv.ColumnCount)

            setCellText(sv.ColumnHeader.Cells(1, 0), MultiLang.Translate("Site"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 1), MultiLang.Translate("Group"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 2), MultiLang.Translate("Site Status"), acb, font_column_header, tct)

            Dim row_idx_start As Short = 0


            ' With no site rows, a single message row spanning every column replaces the table
            ' body.
            If cnt = 0 Then
                sv.Rows.Add(0, 1)
                sv.Cells(0, 0).Text = MultiLang.Translate("Not assigned to site and group")
                sv.Cells(0, 0).ColumnSpan = sv.Columns.Count()
                sv.Cells(0, 0).CellType = tct
                sv.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.General
                sv.Cells(0, 0).CellType = tct
            Else
                For row_idx As Short = 0 To cnt - 1
                    sv.Rows.Add(row_idx + row_idx_start, 1)
                    sv.Cells(row_idx + row_idx_start, 0).Text = Row_agent_on_site_list(row_idx).Item("user_tag_ident")

                    sv.Cells(row_idx + row_idx_start, 0).HorizontalAlignment = CellHorizontalAlignment.General
                    sv.Cells(row_idx + row_idx_start, 0).CellType = tct
                    ' Selects the agent's group rows by agent_uuid alone and takes the first one.
                    ' Its agent_group_id is then mapped to a name through dsAgentGroup. If the id
                    ' is not found, no text is written; if the agent has no group rows, " N/A" is
                    ' written.
                    Dim ds_agent_on_group_row As DataRow() = ds_agent_on_group_list.Tables("q_belmemex_agent_on_group").Select("agent_uuid='" & agent_uuid & "'")
                    If ds_agent_on_group_row.Length > 0 Then

                        Dim agent_group_id As Integer = ds_agent_on_group_row(0).Item("agent_group_id")
                        Dim ds_agent_group_row As DataRow() = _dsAgentGroup.Tables("q_belmemex_agent_group_list").Select("agent_group_id =" & agent_group_id)
                        If ds_agent_group_row.Length() > 0 Then
                            sv.Cells(row_idx + row_idx_start, 1).Text = ds_agent_group_row(0).Item("name")
                        End If
                    Else
                        sv.Cells(row_idx + row_idx_start, 1).Text = MultiLang.Translate(" N/A")
                    End If
                    sv.Cells(row_idx + row_idx_start, 1).HorizontalAlignment = CellHorizontalAlignment.General
                    sv.Cells(row_idx + row_idx_start, 1).CellType = tct
                    ' Status is read from the site row. A value of 0 shows Inactive and anything
                    ' else shows Active, which matches the "1" written when a site is assigned.
                    If Row_agent_on_site_list(row_idx)("lc_status") = 0 Then
                        sv.Cells(row_idx + row_idx_start, 2).Text = MultiLang.Translate("Inactive")
                    Else
                        sv.Cells(row_idx + row_idx_start, 2).Text = MultiLang.Translate("Active")
                    End If
                    sv.Cells(row_idx + row_idx_start, 2).HorizontalAlignment = CellHorizontalAlignment.General
                    sv.Cells(row_idx + row_idx_start, 2).CellType = tct
                Next
            End If

            ' Sorts ascending on column 0 and turns on its sort indicator. In
            ' ResizeFPSpreadParentContainer that indicator adds 30 pixels to the column and raises
            ' its width cap from 150 to 180.
            sv.AutoSortColumn(0, True, True)
            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()


            ResizeFPSpreadParentContainer(FpSpread1, True)
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize

            RemoveHandler FpSpread1.AutoSortingColumn, AddressOf FpSpread_AutoSortingColumn
            AddHandler FpSpread1.AutoSortingColumn, AddressOf FpSpread_AutoSortingColumn

            MultiLang.TranslateSpreadSheet(FpSpread1)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Two-row label/value sheet showing the account status and a fixed agent-activity text. The
    ''' title sits in header row 1, spanning both columns, and header row 0 stays empty.
    ''' </summary>
    Private Sub LoadAgentStatus()
        Try
            Dim row_agents As DataRow = _rowBelmeMexAgent(0)

            Dim sv As SheetView = FpSpread1.ActiveSheet
            Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()

            tct.WordWrap = False

            sv.ColumnHeader.Visible = True
            sv.ColumnHeader.RowCount = 2
            sv.RowCount() = 0
            sv.ColumnCount = 2
            sv.Columns(0).Resizable = True
            sv.Columns(1).Resizable = True
            sv.Columns(-1).AllowAutoSort = False
            sv.VerticalGridLine = gdl
            sv.HorizontalGridLine = gdl
            sv.DefaultStyle.Font = New Font("Sans-Serif", 9)
            Dim font_column_header As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)

            setCellText(sv.ColumnHeader.Cells(1, 0), MultiLang.Translate("Status"), , font_column_header, tct, CellHorizontalAlignment.Left)
            sv.AddColumnHeaderSpanCell(1, 0, 1, sv.ColumnCount)
            Dim active_value As String

            active_value = MultiLang.Translate("Active")
            ' DBNull.Value.ToString is an empty string, so a null or empty status shows Active.
            ' Example: null gives Active, 0 gives Inactive, and 1 or 5 keep the default Active.
            If row_agents.Item("status").ToString = DBNull.Value.ToString Then
                active_value = MultiLang.Translate("Active")
            Else
                If row_agents.Item("status") = 0 Then
                    active_value = MultiLang.Translate("Inactive")
                End If
            End If

            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Account"), active_value)
            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Agent Activity"), MultiLang.Translate("Check and see if logged in"))

            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            ResizeFPSpreadParentContainer(FpSpread1, True)
            ' Set after the resize because the resize, with is_init True, overwrites every column
            ' width. This keeps the value column at 250 pixels instead of the 150 cap.
            sv.Columns(1).Width = 250
            FpSpread1.BackColor = ColorTranslator.FromHtml("#e7eff5")
            FpSpread1.ActiveSheet.RowHeader.Visible = False
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            MultiLang.TranslateSpreadSheet(FpSpread1)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the account summary as label/value rows, in call order: role, logon, title, names,
    ''' alias, email, description and creation origin. The role name is found by mapping the agent's
    ''' ag_role_type_code from agent_role_list_dataset into the role type list for
    ''' BELMEMEX_SITE_CODE.
    ''' </summary>
    Private Sub LoadAgentInformation(ByVal agent_role_list_dataset As DataSet)
        Try
            Dim sv As SheetView = FpSpread1.ActiveSheet
            Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()

            tct.WordWrap = False

            sv.ColumnHeader.Visible = True
            sv.ColumnHeader.RowCount = 2
            sv.RowCount() = 0
            sv.ColumnCount = 2
            sv.Columns(0).Resizable = True
            sv.Columns(1).Resizable = True
            sv.Columns(-1).AllowAutoSort = False
            sv.VerticalGridLine = gdl
            sv.HorizontalGridLine = gdl
            sv.DefaultStyle.Font = New Font("Sans-Serif", 9)
            Dim font_column_header As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)

            setCellText(sv.ColumnHeader.Cells(1, 0), MultiLang.Translate("Account Summary"), , font_column_header, tct, CellHorizontalAlignment.Left)

            sv.AddColumnHeaderSpanCell(1, 0, 1, sv.ColumnCount)

            Dim role_name As String = ""
            Dim ds_agent_role_type_list As DataSet = pdo.getAgentRoleTypeList(BELMEMEX_SITE_CODE, "0")
            ' The sentinel -1 stays in place when the agent has no role code. It then matches no
            ' role row, and the Account Type value stays empty.
            Dim agent_role As Integer = -1
            Dim ds_agent_list As DataSet = pdo.getAgentList(, , _rowBelmeMexAgent(0).Item("agent_uuid").ToString)

            ' Indexing (0) below throws when the uuid is not in the role list. The Catch then
            ' leaves only the headers on the sheet.
            Dim agent_selected As DataRow() = agent_role_list_dataset.Tables(0).Select("agent_uuid='" & _rowBelmeMexAgent(0).Item("agent_uuid").ToString.Trim & "'")

            ' Compares against an empty string, so both DBNull and "" keep the -1 default. Any
            ' other text is converted to Integer by the assignment below.
            If agent_selected(0).Item("ag_role_type_code").ToString <> DBNull.Value.ToString Then
                agent_role = agent_selected(0).Item("ag_role_type_code").ToString
            End If
            Dim role_row As DataRow() = ds_agent_role_type_list.Tables("q_belmemex_agent_role_type_list").Select("ag_role_type_code='" & agent_role & "'")
            If role_row.Length() > 0 Then
                role_name = MultiLang.Translate(role_row(0).Item("role_name"))

            End If
            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Account Type"), role_name)
            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Logon ID: "), getRowString(_rowBelmeMexAgent(0), "logon"))
            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Title: "), getRowString(_rowBelmeMexAgent(0), "title"))
            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("First Name: "), getRowString(_rowBelmeMexAgent(0), "first_name"))
            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Last Name: "), getRowString(_rowBelmeMexAgent(0), "last_name"))
            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Displayed Name: "), getRowString(_rowBelmeMexAgent(0), "alias"))

            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Email: "), getRowString(_rowBelmeMexAgent(0), "email"))
            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Description: "), getRowString(_rowBelmeMexAgent(0), "description"))
            ' The default label is used unless agent_creation_orig is "1" or "2". A missing column
            ' throws inside the inner Try and also keeps the default, without aborting the rest of
            ' the sheet.
            Dim user_creation_orig As String = MultiLang.Translate("MCEGold Created")
            Try
                Select Case _rowBelmeMexAgent(0).Item("agent_creation_orig").ToString
                    Case "1"
                        user_creation_orig = MultiLang.Translate("Windows Imported")
                    Case "2"
                        user_creation_orig = MultiLang.Translate("Windows Linked")
                End Select
            Catch ex As Exception

            End Try
            addNewFieldToAccountSummarySheet(sv, MultiLang.Translate("Account Creation: "), user_creation_orig)

            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            ResizeFPSpreadParentContainer(FpSpread1, True)


            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()
            FpSpread1.BackColor = ColorTranslator.FromHtml("#e7eff5")
            FpSpread1.ActiveSheet.RowHeader.Visible = False
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            MultiLang.TranslateSpreadSheet(FpSpread1)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Appends one row at the current end of the sheet and writes the label in column 0 and the
    ''' value in column 1. Rows therefore appear in the order of the calls.
    ''' </summary>
    Private Sub addNewFieldToAccountSummarySheet(ByRef sheet_view As SheetView, ByVal title_name As String, ByVal title_value As String)
        Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
        tct.WordWrap = False

        ' Inserting at index RowCount appends, so RowCount - 1 below addresses the new row.
        ' Example: with 2 rows, the row is added at 2 and written at 2.
        sheet_view.Rows.Add(sheet_view.RowCount, 1)
        sheet_view.Cells(sheet_view.RowCount - 1, 0).Text = title_name
        sheet_view.Cells(sheet_view.RowCount - 1, 0).HorizontalAlignment = CellHorizontalAlignment.General
        sheet_view.Cells(sheet_view.RowCount - 1, 0).CellType = tct
        sheet_view.Cells(sheet_view.RowCount - 1, 1).Text = title_value
        sheet_view.Cells(sheet_view.RowCount - 1, 1).HorizontalAlignment = CellHorizontalAlignment.General
        sheet_view.Cells(sheet_view.RowCount - 1, 1).CellType = tct
    End Sub

    Friend Sub getAgentsSummary(ByVal belmemex_agent_list_dataset As DataSet, ByVal agent_role_list_dataset As DataSet)
        Try
            LoadAgentSummaryInformation(belmemex_agent_list_dataset, agent_role_list_dataset)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lists accounts sorted by last name with their role name and status. Rows with a null first
    ''' or last name, or named SYSTEM, are skipped. Every listed agent must also exist in the pdo
    ''' agent list and in the role list, because both lookups index (0).
    ''' </summary>
    Private Sub LoadAgentSummaryInformation(ByVal belmemex_agent_list_dataset As DataSet, ByVal agent_role_list_dataset As DataSet)
        Try
            ' Full agent list from pdo, used only to find each agent's row by uuid. The role
            ' lookup then uses that row's agent_uuid.
            Dim belmemex_agent_list_table As DataSet = pdo.getAgentList()

            Dim cnt As Integer = belmemex_agent_list_dataset.Tables("q_belmemex_belmemex_agent").Rows.Count
            Dim Row_belmemex_agent_list() As DataRow = belmemex_agent_list_dataset.Tables("q_belmemex_belmemex_agent").Select("", "last_name Asc")


            Dim row_idx As Short
            Dim sv As SheetView = FpSpread1.ActiveSheet

            If sv.DefaultStyle.Font Is Nothing Then
                sv.DefaultStyle.Font = New Font("Arial", 9)
            End If
            sv.ColumnHeader.Visible = True
            sv.ColumnHeader.RowCount = 2
            sv.RowCount() = 0
            sv.ColumnCount = 3
            sv.Columns(0).Resizable = True
            sv.Columns(1).Resizable = True
            sv.Columns(2).Resizable = True
            sv.Columns(0).Width = 200
            sv.Columns(1).Width = 100
            sv.Columns(2).Width = 100
            sv.Columns(-1).AllowAutoSort = True
            Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
            sv.VerticalGridLine = gdl
            sv.HorizontalGridLine = gdl
            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
            tct.WordWrap = False
            Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()

            Dim font_column_header_top As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)
            Dim font_column_header As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size, FontStyle.Bold)

            setCellText(sv.ColumnHeader.Cells(0, 0), MultiLang.Translate("Summary of Accounts"), , font_column_header_top, tct, CellHorizontalAlignment.Left)
            sv.AddColumnHeaderSpanCell(0, 0, 1, sv.ColumnCount)

            setCellText(sv.ColumnHeader.Cells(1, 0), MultiLang.Translate("Name"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 1), MultiLang.Translate("Type"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 2), MultiLang.Translate("Status"), acb, font_column_header, tct)


            Dim row_idx_start As Short = 0
            If cnt = 0 Then
                sv.Rows.Add(3, 1)
                sv.Cells(3, 0).Text = MultiLang.Translate("No Accounts Found")
                sv.Cells(3, 0).ColumnSpan = sv.Columns.Count()
                sv.Cells(0, 0).CellType = tct
                sv.Cells(3, 0).HorizontalAlignment = CellHorizontalAlignment.General
            Else

                ' A separate counter keeps the grid free of gaps for skipped rows. Example: sorted
                ' rows Adams, SYSTEM, Baker fill grid rows 0 and 1 with Adams and Baker.
                Dim agent_row_idx As Integer = 0
                For row_idx = 0 To cnt - 1
                    If Not Row_belmemex_agent_list(row_idx)("first_name") Is DBNull.Value And Not Row_belmemex_agent_list(row_idx)("last_name") Is DBNull.Value Then

                        ' An exact, case-sensitive match on "SYSTEM" in either name drops the row.
                        If (Not Row_belmemex_agent_list(row_idx)("first_name") = "SYSTEM" And Not Row_belmemex_agent_list(row_idx)("last_name") = "SYSTEM") Then
                            ' Throws when the uuid is missing from the pdo list. That ends the
                            ' whole load in the Catch below, which, unlike the other loaders,
                            ' reports the error.
                            Dim row_belmemex_agent As DataRow = belmemex_agent_list_table.Tables("q_belmemex_agent_list").Select("agent_uuid='" & Row_belmemex_agent_list(row_idx)("agent_uuid").ToString & "'")(0)
                            Dim row_agent_role_row As DataRow = CType(agent_role_list_dataset.Tables("q_belmemex_agent_role_list").Select("agent_uuid='" & row_belmemex_agent("agent_uuid").ToString & "'")(0), DataRow)
                            sv.Rows.Add(agent_row_idx + row_idx_start, 1)
                            sv.Cells(agent_row_idx + row_idx_start, 0).Text = Row_belmemex_agent_list(row_idx)("last_name") & ", " & Row_belmemex_agent_list(row_idx)("first_name")

                            sv.Cells(agent_row_idx + row_idx_start, 0).HorizontalAlignment = CellHorizontalAlignment.General

                            ' A null role code shows "Not assigned". Otherwise the role row's own
                            ' name column is shown, not a translated role type name.
                            If row_agent_role_row("ag_role_type_code") Is DBNull.Value Then
                                sv.Cells(agent_row_idx + row_idx_start, 1).Text = MultiLang.Translate("Not assigned")
                                sv.Cells(agent_row_idx + row_idx_start, 1).HorizontalAlignment = CellHorizontalAlignment.General
                            Else
                                sv.Cells(agent_row_idx + row_idx_start, 1).Text = row_agent_role_row("name")
                                sv.Cells(agent_row_idx + row_idx_start, 1).HorizontalAlignment = CellHorizontalAlignment.General

                            End If

                            ' A null status shows "Not Assigned". A value of 0 shows Inactive and
                            ' any other value shows Active.
                            If Not Row_belmemex_agent_list(row_idx)("status") Is DBNull.Value Then
                                If Row_belmemex_agent_list(row_idx)("status") = 0 Then
                                    sv.Cells(agent_row_idx + row_idx_start, 2).Text = MultiLang.Translate("Inactive")
                                Else
                                    sv.Cells(agent_row_idx + row_idx_start, 2).Text = MultiLang.Translate("Active")
                                End If
                                sv.Cells(agent_row_idx + row_idx_start, 2).HorizontalAlignment = CellHorizontalAlignment.General
                            Else
                                sv.Cells(agent_row_idx + row_idx_start, 2).Text = MultiLang.Translate("Not Assigned")
                            End If

                            agent_row_idx += 1
                        End If
                    End If

                    ' Pumps messages once per source row, including skipped ones, so the window
                    ' keeps repainting during long lists.
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If

            sv.AutoSortColumn(0, True, True)
            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never

            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()

            ResizeFPSpreadParentContainer(FpSpread1, True)
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            MultiLang.TranslateSpreadSheet(FpSpread1)
        Catch ex As Exception
            Debug.DisplayError(ex, "Loading Agents")

        End Try

    End Sub

#Region "Group Details"
    ''' <summary>
    ''' The group id is appended without quotes, so the filter compares it as a number against the
    ''' first table's agent_group_id.
    ''' </summary>
    Friend Sub getGroupInformation(ByVal node_xml_info As NodeXMLInfo, ByVal agent_group_list_dataset As DataSet)
        Try
            _rowGroup = agent_group_list_dataset.Tables(0).Select("agent_group_id=" & node_xml_info.DataRow("agent_group_id"))

            LoadGroupInformation()
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub getGroupDetails(ByVal node_xml_info As NodeXMLInfo, ByVal agent_group_list_dataset As DataSet, ByVal agent_on_group_list_dataset As DataSet)
        Try
            _rowGroup = agent_group_list_dataset.Tables(0).Select("agent_group_id=" & node_xml_info.DataRow("agent_group_id"))

            LoadGroupDetails(agent_on_group_list_dataset)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a parent "Sites" table with each site the group is on and its account count, and a
    ''' child "Accounts" table. The two are linked by the relation between Site ID and Group Site,
    ''' then bound as the grid's DataSource, which lets each site row expand into its accounts.
    ''' </summary>
    Private Sub LoadGroupDetails(ByVal agent_on_group_dataset As DataSet)
        Dim dsAgentOnSite As DataSet
        Dim row_site() As DataRow


        Dim drrow_accounts() As DataRow
        Dim num_sites As Integer
        Dim sv As SheetView

        Dim ds_sites_and_accounts As New DataSet
        Dim dt_ParentTable As DataTable
        Dim dt_ChildTable As DataTable
        Dim loading_form As New loadingSplashScreen()
        Try
            loading_form.Show()
            Application.DoEvents()

            ' The group-on-site list is fetched once and stored on ASI. LoadGroupDetails,
            ' LoadEnterpriseGroupDetails and LoadSiteDetails all read that stored copy afterwards
            ' and do not refresh it here.
            If ASI.dsAgentGroupOnSiteList Is Nothing Then
                dsAgentOnSite = pdo.getAgentGroupOnSiteList
                ASI.dsAgentGroupOnSiteList = dsAgentOnSite
            Else
                dsAgentOnSite = ASI.dsAgentGroupOnSiteList
            End If

            row_site = dsAgentOnSite.Tables("q_belmemex_agent_group_on_site").Select("agent_group_id='" & _rowGroup(0).Item("agent_group_id") & "'", "agent_group_name Asc")
            num_sites = row_site.Length()

            sv = FpSpread1.ActiveSheet

            dt_ParentTable = ds_sites_and_accounts.Tables.Add("Sites")
            ' Three text columns. "Site ID" is the relation key, and LoadGroupDetailsTable later
            ' shows only the first two columns by setting ColumnCount to 2.
            dt_ParentTable.Columns.AddRange(New DataColumn() {New DataColumn("Sites", Type.GetType("System.String")), New DataColumn("Accounts", Type.GetType("System.String")), New DataColumn("Site ID", Type.GetType("System.String"))}) 'Columns 
            dt_ChildTable = ds_sites_and_accounts.Tables.Add("Accounts")
            dt_ChildTable.Columns.AddRange(New DataColumn() {New DataColumn("Accounts", Type.GetType("System.String")), New DataColumn("Agent Site", Type.GetType("System.String")), New DataColumn("Agent ID", Type.GetType("System.String")), New DataColumn("Group Site", Type.GetType("System.String"))}) 'Columns 
            Dim row_idx_start As Short = 0

            If num_sites = 0 And num_sites = 0 Then
                ' Placeholder rows put 0 in the key columns. Both sides of the relation then hold
                ' "0", so the "No Accounts" child sits under the "No Sites" parent.
                dt_ParentTable.Rows.Add(New Object() {" " & MultiLang.Translate("No Sites"), 0, 0})
                dt_ChildTable.Rows.Add(New Object() {" " & MultiLang.Translate("No Accounts"), 0, 0})
            Else
                For Each site_row As DataRow In row_site

                    ' Accounts are selected by agent_group_id alone. Example: a group on sites S1
                    ' and S2 with accounts A and B gives parent rows S1 (2) and S2 (2), each with
                    ' child rows A and B tagged with its own site code.
                    drrow_accounts = agent_on_group_dataset.Tables("q_belmemex_agent_on_group").Select("agent_group_id='" & site_row("agent_group_id") & "'", "last_name Asc")
                    dt_ParentTable.Rows.Add(New Object() {site_row("user_tag_ident"), drrow_accounts.Length, site_row("site_code")})
                    If drrow_accounts.Length > 0 Then
                        For Each account_row As DataRow In drrow_accounts
                            dt_ChildTable.Rows.Add(New Object() {account_row("last_name") & ", " & account_row("first_name"), account_row("org_agent_site"), account_row("agent_uuid").ToString, site_row("site_code")})
                            System.Windows.Forms.Application.DoEvents()
                        Next
                    Else
                        ' The placeholder child carries the parent's site_code in Group Site, so
                        ' it still appears under that site through the relation.
                        dt_ChildTable.Rows.Add(New Object() {" " & MultiLang.Translate("No Accounts"), site_row("site_code"), 0, site_row("site_code")})
                    End If
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If

            ' The relation name "Sites" is what LoadGroupDetailsTable matches through
            ' ParentRelationName when it formats a child sheet, so both must change together.
            ds_sites_and_accounts.Relations.Add("Sites", dt_ParentTable.Columns("Site ID"), dt_ChildTable.Columns("Group Site"))
            FpSpread1.DataSource = ds_sites_and_accounts
            ' Formats only the top sheet now. Child sheets are formatted when a row is first
            ' expanded, through FpSpreadExpandOrCollapse and GetContainerHeightSum.
            LoadGroupDetailsTable(sv)
            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()
            FpSpread1.BackColor = ColorTranslator.FromHtml("#e7eff5")
            ResizeFPSpreadParentContainer(FpSpread1, True)
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            RemoveHandler FpSpread1.Expand, AddressOf FpSpreadExpandOrCollapse
            AddHandler FpSpread1.Expand, AddressOf FpSpreadExpandOrCollapse
            MultiLang.TranslateSpreadSheet(FpSpread1)


        Catch ex As Exception

        Finally
            ' Finally closes the splash whether building succeeded or failed.
            loading_form.Close()
            loading_form.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Loads Group Details and changes the headers for the views
    ''' </summary>
    ''' <param name="agent_on_group_list_dataset">The accounts on Group</param>
    ''' <remarks>Enterprise Groups only load accounts</remarks>
    Friend Sub getEnterpriseGroupDetails(ByVal node_xml_info As NodeXMLInfo, ByVal agent_group_list_dataset As DataSet, ByVal agent_on_group_list_dataset As DataSet)
        Try
            _rowGroup = agent_group_list_dataset.Tables(0).Select("agent_group_id=" & node_xml_info.DataRow("agent_group_id"))

            LoadEnterpriseGroupDetails(agent_on_group_list_dataset)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Loads Group Details and changes the headers for the views
    ''' </summary>
    ''' <param name="agent_on_group_dataset"></param>
    ''' <remarks>agent_on_group_dataset is used tp just load Accounts Only</remarks>
    Private Sub LoadEnterpriseGroupDetails(ByVal agent_on_group_dataset As DataSet)
        Dim dsAgentOnSite As DataSet
        Dim row_site(), row_accounts() As DataRow
        Dim num_sites As Integer
        Dim sv As SheetView
        Dim ds_sites_and_accounts As New DataSet
        Dim dt_ChildTable As DataTable
        Dim loading_form As New loadingSplashScreen()
        Try
            loading_form.Show()
            Application.DoEvents()

            If ASI.dsAgentGroupOnSiteList Is Nothing Then
                dsAgentOnSite = pdo.getAgentGroupOnSiteList
                ASI.dsAgentGroupOnSiteList = dsAgentOnSite
            Else
                dsAgentOnSite = ASI.dsAgentGroupOnSiteList
            End If

            ' Keeps only site rows where belmemex_agent_group_type_id is 1, sorted by site name.
            row_site = dsAgentOnSite.Tables("q_belmemex_agent_group_on_site").Select("agent_group_id='" & _rowGroup(0).Item("agent_group_id") & "' and belmemex_agent_group_type_id=1", "user_tag_ident Asc")
            num_sites = row_site.Length()

            sv = FpSpread1.ActiveSheet

            dt_ChildTable = ds_sites_and_accounts.Tables.Add("Accounts")
            dt_ChildTable.Columns.AddRange(New DataColumn() {New DataColumn("Accounts", Type.GetType("System.String")), New DataColumn("Agent Site", Type.GetType("System.String")), New DataColumn("Agent ID", Type.GetType("System.String"))}) 'Columns 
            Dim row_idx_start As Short = 0

            If num_sites = 0 And num_sites = 0 Then

                dt_ChildTable.Rows.Add(New Object() {" " & MultiLang.Translate("No Accounts"), 0, 0})
            Else
                ' Seen-uuid list shared across all sites. Example: A on sites S1 and S2 plus B on
                ' S2 gives child rows A and B, not A, A, B.
                Dim accounts_grid As New List(Of String)
                For Each site_row As DataRow In row_site


                    row_accounts = agent_on_group_dataset.Tables("q_belmemex_agent_on_group").Select("agent_group_id='" & site_row("agent_group_id") & "'", "last_name Asc")
                    If row_accounts.Length > 0 Then
                        Dim cortect As String = ""


                        For Each account_row As DataRow In row_accounts
                            If Not accounts_grid.Contains(account_row("agent_uuid").ToString.Trim()) Then
                                accounts_grid.Add(account_row("agent_uuid").ToString.Trim())
                                dt_ChildTable.Rows.Add(New Object() {account_row("last_name") & ", " & account_row("first_name"), account_row("org_agent_site"), account_row("agent_uuid").ToString})
                            End If
                            System.Windows.Forms.Application.DoEvents()
                        Next

                    Else
                        ' A site with no accounts adds a placeholder row carrying the site name in
                        ' the Agent Site column.
                        dt_ChildTable.Rows.Add(New Object() {" " & MultiLang.Translate("No Accounts"), site_row("user_tag_ident"), 0})
                    End If

                    System.Windows.Forms.Application.DoEvents()
                Next
            End If


            FpSpread1.DataSource = ds_sites_and_accounts
            ' Override 1 applies the child-sheet layout to the top sheet, because this view has no
            ' parent table and so no relation name to detect.
            LoadGroupDetailsTable(sv, 1)
            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()
            FpSpread1.BackColor = ColorTranslator.FromHtml("#e7eff5")
            ResizeFPSpreadParentContainer(FpSpread1, True)
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            RemoveHandler FpSpread1.Expand, AddressOf FpSpreadExpandOrCollapse
            AddHandler FpSpread1.Expand, AddressOf FpSpreadExpandOrCollapse
            MultiLang.TranslateSpreadSheet(FpSpread1)

        Catch ex As Exception

        Finally
            loading_form.Close()
            loading_form.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Chooses a layout by sheet role. A sheet with no parent relation gets the top layout (0), a
    ''' child of the "Sites" relation gets the accounts layout (1), and an override other than -1
    ''' forces the value given. Any other relation name keeps the default 0, the top layout.
    ''' </summary>
    Private Sub LoadGroupDetailsTable(ByVal sheet_view As SheetView, Optional ByVal sheet_setup_override As Integer = -1)
        Try
            Dim type_of_sheet As Integer = 0

            If sheet_setup_override = -1 Then
                Select Case sheet_view.ParentRelationName
                    Case Nothing
                        type_of_sheet = 0
                    Case "Sites"
                        type_of_sheet = 1
                End Select
            Else
                type_of_sheet = sheet_setup_override
            End If
            Select Case type_of_sheet
                Case 0
                    sheet_view.ColumnHeader.Visible = True
                    sheet_view.AllowTableCorner = False
                    sheet_view.ColumnHeader.RowCount = 2
                    ' Setting ColumnCount to 2 hides the bound "Site ID" key column, leaving site
                    ' name and account count.
                    sheet_view.ColumnCount = 2
                    sheet_view.Columns(0).Resizable = True
                    sheet_view.Columns(1).Resizable = True
                    sheet_view.Columns(-1).AllowAutoSort = True
                    Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
                    sheet_view.VerticalGridLine = gdl
                    sheet_view.HorizontalGridLine = gdl
                    Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
                    tct.WordWrap = False
                    Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()
                    sheet_view.DefaultStyle.Font = New Font("Sans-Serif", 9)
                    Dim font_site_group As New Font(sheet_view.DefaultStyle.Font.FontFamily, sheet_view.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)
                    Dim font_column_header As New Font(sheet_view.DefaultStyle.Font.FontFamily, sheet_view.DefaultStyle.Font.Size, FontStyle.Bold)
                    setCellText(sheet_view.ColumnHeader.Cells(0, 0), MultiLang.Translate("Sites and Accounts"), , font_site_group, tct, CellHorizontalAlignment.Left)
                    sheet_view.AddColumnHeaderSpanCell(0, 0, 1, sheet_view.ColumnCount)

                    setCellText(sheet_view.ColumnHeader.Cells(1, 0), MultiLang.Translate("Sites"), acb, font_column_header, tct)
                    setCellText(sheet_view.ColumnHeader.Cells(1, 1), MultiLang.Translate("Account Count"), acb, font_column_header, tct)

                    ' GetContainerHeightSum matches the name "groups" to route the child sheets of
                    ' this sheet back here when they are expanded.
                    sheet_view.SheetName = "groups"
                    sheet_view.Columns(1).HorizontalAlignment = CellHorizontalAlignment.Right
                    sheet_view.AutoSortColumn(0, True, True)

                Case 1
                    sheet_view.ColumnHeader.Visible = True
                    sheet_view.ColumnHeader.RowCount = 1

                    sheet_view.Columns(0).Resizable = True
                    sheet_view.Columns(-1).AllowAutoSort = True


                    Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
                    tct.WordWrap = False
                    Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()
                    ' Regular-weight header font taken from sheet 0, so the child caption follows
                    ' the parent's default font.
                    Dim font_column_header As New Font(FpSpread1.Sheets(0).DefaultStyle.Font.FontFamily, FpSpread1.Sheets(0).DefaultStyle.Font.Size)
                    setCellText(sheet_view.ColumnHeader.Cells(0, 0), MultiLang.Translate("Accounts"), acb, font_column_header, tct, CellHorizontalAlignment.Left)
                    ' Setting a SheetName also marks the child as formatted. GetContainerHeightSum
                    ' formats only children whose SheetName is still empty.
                    sheet_view.SheetName = "accounts"
                    sheet_view.ActiveSkin = FpSpread1.Sheets(0).ActiveSkin
                    sheet_view.RowHeaderAutoText = HeaderAutoText.Blank
                    sheet_view.RestrictColumns = True
                    sheet_view.RestrictRows = True
                    sheet_view.SelectionStyle = SelectionStyles.SelectionColors
                    sheet_view.AutoSortColumn(0, True, True)

            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Three label/value rows for the selected group: its type name from the group type list, its
    ''' name and its description. Each row is appended at the end before its two cells are written.
    ''' </summary>
    Private Sub LoadGroupInformation()
        Try
            Dim sv As SheetView = FpSpread1.ActiveSheet
            sv.ColumnHeader.Visible = True
            sv.ColumnHeader.RowCount = 2
            sv.RowCount() = 0
            sv.ColumnCount = 2
            sv.Columns(0).Resizable = True
            sv.Columns(1).Resizable = True
            Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
            sv.VerticalGridLine = gdl
            sv.HorizontalGridLine = gdl
            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
            tct.WordWrap = False
            Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()
            If sv.DefaultStyle.Font Is Nothing Then
                sv.DefaultStyle.Font = New Font("Arial", 9)
            End If
            Dim font_group_summary As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)
            Dim font_column_header As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size, FontStyle.Bold)
            setCellText(sv.ColumnHeader.Cells(1, 0), MultiLang.Translate("Group Summary"), , font_group_summary, tct, CellHorizontalAlignment.Left)
            sv.AddColumnHeaderSpanCell(1, 0, 1, sv.ColumnCount)

            sv.Rows.Add(sv.RowCount, 1)
            setCellText(sv.Cells(sv.RowCount - 1, 0), MultiLang.Translate("Type"), , , tct, CellHorizontalAlignment.General)

            Dim ds_agent_group_type_list As DataSet = pdo.getAgentGroupTypeList

            ' The type id is quoted into the filter. When no type row matches, the value cell is
            ' set to an empty string.
            Dim row_agent_group_type_list As DataRow() = ds_agent_group_type_list.Tables("q_belmemex_agent_group_type_list").Select("belmemex_agent_group_type_id='" & _rowGroup(0).Item("belmemex_agent_group_type_id") & "'")
            If row_agent_group_type_list.Length > 0 Then
                setCellText(sv.Cells(sv.RowCount - 1, 1), getRowString(row_agent_group_type_list(0), "agent_group_type_name"), , , tct, CellHorizontalAlignment.General)

            Else
                setCellText(sv.Cells(sv.RowCount - 1, 1), "", , , tct, CellHorizontalAlignment.General)
            End If

            sv.Rows.Add(sv.RowCount, 1)
            setCellText(sv.Cells(sv.RowCount - 1, 0), MultiLang.Translate("Name: "), , , tct, CellHorizontalAlignment.General)
            setCellText(sv.Cells(sv.RowCount - 1, 1), getRowString(_rowGroup(0), "name"), , , tct, CellHorizontalAlignment.General)

            sv.Rows.Add(sv.RowCount, 1)
            setCellText(sv.Cells(sv.RowCount - 1, 0), MultiLang.Translate("Description: "), , , tct, CellHorizontalAlignment.General)
            setCellText(sv.Cells(sv.RowCount - 1, 1), getRowString(_rowGroup(0), "group_description"), , , tct, CellHorizontalAlignment.General)

            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()
            FpSpread1.BackColor = ColorTranslator.FromHtml("#e7eff5")
            FpSpread1.ActiveSheet.RowHeader.Visible = False
            ResizeFPSpreadParentContainer(FpSpread1, True)
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            MultiLang.TranslateSpreadSheet(FpSpread1)

        Catch ex As Exception

        End Try
    End Sub

    Friend Sub getGroupsSummary()
        Try
            LoadGroupSummaryInformation()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lists every group sorted by name, with its type name found through the group type list
    ''' fetched once before the loop.
    ''' </summary>
    Private Sub LoadGroupSummaryInformation()
        Try
            Dim belmemex_agent_group_list As DataSet = pdo.getAgentGroupList()
            Dim cnt As Integer = belmemex_agent_group_list.Tables("q_belmemex_agent_group_list").Rows.Count
            Dim row_belmemex_agent_group_list() As DataRow = belmemex_agent_group_list.Tables("q_belmemex_agent_group_list").Select("", "name Asc")
            Dim row_idx As Short
            Dim sv As SheetView = FpSpread1.ActiveSheet
            sv.ColumnHeader.Visible = True
            sv.ColumnHeader.RowCount = 2
            sv.RowCount() = 0
            sv.ColumnCount = 2
            sv.Columns(0).Resizable = True
            sv.Columns(1).Resizable = True
            sv.Columns(-1).AllowAutoSort = True
            Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
            sv.VerticalGridLine = gdl
            sv.HorizontalGridLine = gdl
            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
            tct.WordWrap = False
            Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()
            If sv.DefaultStyle.Font Is Nothing Then
                sv.DefaultStyle.Font = New Font("Arial", 9)
            End If
            Dim font_group_summary As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)
            Dim font_column_header As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size, FontStyle.Bold)

            setCellText(sv.ColumnHeader.Cells(0, 0), MultiLang.Translate("Groups Summary"), , font_group_summary, tct, CellHorizontalAlignment.Left)
            sv.AddColumnHeaderSpanCell(0, 0, 1, sv.ColumnCount)

            setCellText(sv.ColumnHeader.Cells(1, 0), MultiLang.Translate("Name"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 1), MultiLang.Translate("Type"), acb, font_column_header, tct)

            Dim row_idx_start As Short = 0
            If cnt = 0 Then
                sv.Rows.Add(3, 1)
                sv.Cells(3, 0).Text = MultiLang.Translate("No Accounts Found")
                sv.Cells(3, 0).ColumnSpan = sv.Columns.Count()
                sv.Cells(0, 0).CellType = tct
                sv.Cells(3, 0).HorizontalAlignment = CellHorizontalAlignment.General
            Else

                Dim ds_agent_group_type_list As DataSet = pdo.getAgentGroupTypeList
                For row_idx = 0 To cnt - 1
                    sv.Rows.Add(row_idx + row_idx_start, 1)
                    sv.Cells(row_idx + row_idx_start, 0).Text = getRowString(row_belmemex_agent_group_list(row_idx), "name")
                    sv.Cells(row_idx + row_idx_start, 0).HorizontalAlignment = CellHorizontalAlignment.General

                    Dim row_agent_group_type_list As DataRow() = ds_agent_group_type_list.Tables("q_belmemex_agent_group_type_list").Select("belmemex_agent_group_type_id='" & row_belmemex_agent_group_list(row_idx).Item("belmemex_agent_group_type_id") & "'")
                    If row_agent_group_type_list.Length > 0 Then
                        ' RowCount - 1 addresses the row just appended, which equals row_idx
                        ' because the sheet started empty. Example: on the third pass, RowCount is
                        ' 3 and the text goes to row 2.
                        sv.Cells(sv.RowCount - 1, 1).Text = getRowString(row_agent_group_type_list(0), "agent_group_type_name")
                    End If
                    sv.Cells(row_idx + row_idx_start, 1).HorizontalAlignment = CellHorizontalAlignment.General
                Next

            End If

            sv.AutoSortColumn(0, True, True)
            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            ResizeFPSpreadParentContainer(FpSpread1, True)
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            MultiLang.TranslateSpreadSheet(FpSpread1)
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Site Details"
    ''' <summary>
    ''' The caller supplies the site rows directly; element 0 must exist for LoadSiteInformation to
    ''' write the name.
    ''' </summary>
    Friend Sub getSiteInformation(ByVal site_list_datarow As DataRow())
        Try
            _rowSite = site_list_datarow
            LoadSiteInformation()
        Catch ex As Exception

        End Try
    End Sub
    Friend Sub getSiteDetails(ByVal site_list_datarow As DataRow(), ByVal agent_on_group_list_dataset As DataSet)
        Try
            _rowSite = site_list_datarow

            LoadSiteDetails(agent_on_group_list_dataset)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadSiteInformation()
        Try
            Dim sv As SheetView = FpSpread1.ActiveSheet
            sv.ColumnHeader.Visible = True
            sv.ColumnHeader.RowCount = 2
            sv.RowCount() = 0
            sv.ColumnCount = 2
            sv.Columns(0).Resizable = True
            sv.Columns(1).Resizable = True
            sv.Columns(-1).AllowAutoSort = False
            Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
            sv.VerticalGridLine = gdl
            sv.HorizontalGridLine = gdl
            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
            tct.WordWrap = False
            Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()
            sv.DefaultStyle.Font = New Font("Sans-Serif", 9)
            Dim font_site_summary As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)
            Dim font_column_header As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size, FontStyle.Bold)
            setCellText(sv.ColumnHeader.Cells(1, 0), MultiLang.Translate("Site Summary"), , font_site_summary, tct, CellHorizontalAlignment.Left)
            sv.AddColumnHeaderSpanCell(1, 0, 1, sv.ColumnCount)

            sv.Rows.Add(sv.RowCount, 1)
            sv.Cells(sv.RowCount - 1, 0).Text = MultiLang.Translate("Site Name: ")
            sv.Cells(sv.RowCount - 1, 0).HorizontalAlignment = CellHorizontalAlignment.General
            sv.Cells(sv.RowCount - 1, 0).CellType = tct
            sv.Cells(sv.RowCount - 1, 1).Text = getRowString(_rowSite(0), "user_tag_ident")
            sv.Cells(sv.RowCount - 1, 1).HorizontalAlignment = CellHorizontalAlignment.General
            sv.Cells(sv.RowCount - 1, 1).CellType = tct

            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.BackColor = ColorTranslator.FromHtml("#e7eff5")
            FpSpread1.ActiveSheet.RowHeader.Visible = False
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()
            ResizeFPSpreadParentContainer(FpSpread1, True)
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            MultiLang.TranslateSpreadSheet(FpSpread1)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a "Groups" parent table with each group on the site and its account count, and an
    ''' "Accounts" child table. Agents on the site who appear in none of those groups are then
    ''' listed under a " No Group Assignment" parent with Group ID 0.
    ''' </summary>
    Private Overloads Sub LoadSiteDetails(ByVal incoming_agent_on_group_dataset As DataSet)
        Try


            ' result_ds holds the agents on this site. Rows are removed from it as agents are
            ' found in a group, so what remains after the loop are the agents without a group.
            Dim result_ds As DataSet = pdo.getAgentOnSiteList(_rowSite(0).Item("site_code"))
            Dim row_sites() As DataRow = result_ds.Tables("q_belmemex_agent_on_site_list").Select("site_code='" & _rowSite(0).Item("site_code") & "'", "user_tag_ident Asc")
            Dim num_sites As Integer = row_sites.Length()
            Dim row_groups() As DataRow
            Dim dsAgentGroupOnSite As DataSet
            If ASI.dsAgentGroupOnSiteList Is Nothing Then
                dsAgentGroupOnSite = pdo.getAgentGroupOnSiteList
                ASI.dsAgentGroupOnSiteList = dsAgentGroupOnSite
            Else
                dsAgentGroupOnSite = ASI.dsAgentGroupOnSiteList
            End If


            row_groups = dsAgentGroupOnSite.Tables("q_belmemex_agent_group_on_site").Select("site_code='" & _rowSite(0).Item("site_code") & "'", "agent_group_name Asc")
            Dim num_groups As Integer = row_groups.Length()
            Dim num_of_groups As Integer = row_groups.Length()

            Dim sv As SheetView = FpSpread1.ActiveSheet
            Dim ds_sites_and_groups As New DataSet
            Dim dt_ParentTable As DataTable = ds_sites_and_groups.Tables.Add("Groups")
            dt_ParentTable.Columns.AddRange(New DataColumn() {New DataColumn("Groups", Type.GetType("System.String")), New DataColumn("Accounts", Type.GetType("System.String")), New DataColumn("Group ID", Type.GetType("System.String"))}) 'Columns 
            Dim dt_ChildTable As DataTable = ds_sites_and_groups.Tables.Add("Accounts")
            dt_ChildTable.Columns.AddRange(New DataColumn() {New DataColumn("Accounts", Type.GetType("System.String")), New DataColumn("Group ID", Type.GetType("System.String")), New DataColumn("Agent ID", Type.GetType("System.String"))}) 'Columns 

            Dim row_agents() As DataRow
            ' The placeholder pair appears only when the site has neither agents nor groups.
            ' Agents without any groups skip the loop and all land under " No Group Assignment".
            If num_sites = 0 And num_groups = 0 Then
                dt_ParentTable.Rows.Add(New Object() {" " & MultiLang.Translate("No Groups"), 0, 0})
                dt_ChildTable.Rows.Add(New Object() {" " & MultiLang.Translate("No Accounts"), 0, 0})
            Else
                For Each group_row As DataRow In row_groups

                    System.Windows.Forms.Application.DoEvents()
                    ' Only rows with rstat_type_code 1 are shown, sorted by last name.
                    row_agents = incoming_agent_on_group_dataset.Tables("q_belmemex_agent_on_group").Select("agent_group_id='" & group_row.Item("agent_group_id") & "' and rstat_type_code='1'", "last_name Asc")
                    If row_agents.Length > 0 Then

                        ' Per-group seen list. A repeated uuid is dropped only when its row has
                        ' type id 1. Example: a type-2 group with rows A, A, B shows A, A, B with
                        ' count 2; a type-1 group shows A, B with count 2.
                        Dim accounts_grid As New List(Of String)
                        For Each agent_row As DataRow In row_agents

                            System.Windows.Forms.Application.DoEvents()
                            Dim is_agent_group_assigned As Boolean = True
                            If Not accounts_grid.Contains(agent_row("agent_uuid").ToString) Then
                                accounts_grid.Add(agent_row("agent_uuid").ToString)
                            Else
                                If agent_row("belmemex_agent_group_type_id") = "1" Then
                                    is_agent_group_assigned = False
                                End If

                            End If
                            If is_agent_group_assigned Then
                                dt_ChildTable.Rows.Add(New Object() {agent_row("last_name") & ", " & agent_row("first_name"), group_row.Item("agent_group_id"), agent_row("agent_uuid").ToString})
                                ' Removes only the first matching site row for the agent, so an
                                ' agent with several site rows can still appear under " No Group
                                ' Assignment".
                                Dim deletedArray() As DataRow = result_ds.Tables("q_belmemex_agent_on_site_list").Select("agent_uuid='" & agent_row("agent_uuid").ToString & "'")
                                If deletedArray.Length > 0 Then
                                    result_ds.Tables("q_belmemex_agent_on_site_list").Rows.Remove(deletedArray(0))
                                End If
                            End If
                            System.Windows.Forms.Application.DoEvents()
                        Next
                        ' The count is the number of distinct uuids seen, not the number of child
                        ' rows added.
                        dt_ParentTable.Rows.Add(New Object() {group_row.Item("agent_group_name"), accounts_grid.Count, group_row("agent_group_id")})
                    Else
                        dt_ParentTable.Rows.Add(New Object() {group_row.Item("agent_group_name"), row_agents.Length, group_row("agent_group_id")})
                        dt_ChildTable.Rows.Add(New Object() {" " & MultiLang.Translate("No Accounts"), group_row.Item("agent_group_id"), 0})
                    End If
                    System.Windows.Forms.Application.DoEvents()
                Next
                row_sites = result_ds.Tables("q_belmemex_agent_on_site_list").Select("site_code='" & _rowSite(0).Item("site_code") & "'", "last_name Asc")
                If row_sites.Length > 0 Then
                    ' Parent key 0 matches the 0 written into each leftover child's Group ID, so
                    ' those children hang under this row.
                    dt_ParentTable.Rows.Add(New Object() {MultiLang.Translate(" No Group Assignment"), row_sites.Length, 0})
                    For Each agent_row As DataRow In row_sites

                        System.Windows.Forms.Application.DoEvents()
                        dt_ChildTable.Rows.Add(New Object() {agent_row("last_name") & ", " & agent_row("first_name"), 0, agent_row("agent_uuid").ToString})
                        System.Windows.Forms.Application.DoEvents()
                    Next
                End If
            End If

            ' Column names are looked up case-insensitively, so "Group id" resolves to "Group ID".
            ' The relation name "Groups" is what LoadSiteDetailsTable matches for child sheets.
            ds_sites_and_groups.Relations.Add("Groups", dt_ParentTable.Columns("Group id"), dt_ChildTable.Columns("Group id"))
            FpSpread1.DataSource = ds_sites_and_groups
            LoadSiteDetailsTable(sv)

            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()

            FpSpread1.BackColor = ColorTranslator.FromHtml("#e7eff5")
            ResizeFPSpreadParentContainer(FpSpread1, True)
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            RemoveHandler FpSpread1.Expand, AddressOf FpSpreadExpandOrCollapse
            AddHandler FpSpread1.Expand, AddressOf FpSpreadExpandOrCollapse
            MultiLang.TranslateSpreadSheet(FpSpread1)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Top sheet (no parent relation) gets the group and account-count layout named "sites". A
    ''' child of the "Groups" relation gets the accounts layout with the Group ID and Agent ID
    ''' columns hidden. Any other relation name leaves the sheet as it is.
    ''' </summary>
    Private Sub LoadSiteDetailsTable(ByVal sheet_view As SheetView)
        Try
            Select Case sheet_view.ParentRelationName
                Case Nothing
                    sheet_view.ColumnHeader.Visible = True
                    sheet_view.ColumnHeader.RowCount = 2
                    sheet_view.ColumnCount = 2
                    sheet_view.Columns(0).Resizable = True
                    sheet_view.Columns(1).Resizable = True
                    sheet_view.Columns(-1).AllowAutoSort = True
                    Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
                    sheet_view.VerticalGridLine = gdl
                    sheet_view.HorizontalGridLine = gdl
                    Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
                    tct.WordWrap = False
                    Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()
                    sheet_view.DefaultStyle.Font = New Font("Sans-Serif", 9)
                    Dim font_group_account As New Font(sheet_view.DefaultStyle.Font.FontFamily, sheet_view.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)
                    Dim font_column_header As New Font(sheet_view.DefaultStyle.Font.FontFamily, sheet_view.DefaultStyle.Font.Size, FontStyle.Bold)

                    setCellText(sheet_view.ColumnHeader.Cells(0, 0), MultiLang.Translate("Groups and Accounts"), , font_group_account, tct, CellHorizontalAlignment.Left)
                    sheet_view.AddColumnHeaderSpanCell(0, 0, 1, sheet_view.ColumnCount)

                    setCellText(sheet_view.ColumnHeader.Cells(1, 0), MultiLang.Translate("Groups"), acb, font_column_header, tct)
                    setCellText(sheet_view.ColumnHeader.Cells(1, 1), MultiLang.Translate("Account Count"), acb, font_column_header, tct)

                    ' GetContainerHeightSum matches the name "sites" to send this sheet's expanded
                    ' children back to this method.
                    sheet_view.SheetName = "sites"
                    sheet_view.Columns(1).HorizontalAlignment = CellHorizontalAlignment.Right
                    sheet_view.AutoSortColumn(0, True, True)
                    Dim sinfo As StyleInfo = New StyleInfo
                    sinfo.BackColor = ColorTranslator.FromHtml("#e7eff5")
                    sinfo.ForeColor = ColorTranslator.FromHtml("#333333")
                    sheet_view.ColumnHeader.DefaultStyle = sinfo

                Case "Groups"
                    sheet_view.ColumnHeader.Visible = True
                    sheet_view.ColumnHeader.RowCount = 1
                    sheet_view.Columns(0).Resizable = True
                    sheet_view.Columns(-1).AllowAutoSort = True


                    Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
                    tct.WordWrap = False
                    Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()

                    If sheet_view.DefaultStyle.Font Is Nothing Then
                        sheet_view.DefaultStyle.Font = New Font("Arial", 9)
                    End If
                    Dim font_column_header As New Font(FpSpread1.Sheets(0).DefaultStyle.Font.FontFamily, FpSpread1.Sheets(0).DefaultStyle.Font.Size)
                    setCellText(sheet_view.ColumnHeader.Cells(0, 0), MultiLang.Translate("Accounts"), acb, font_column_header, tct, CellHorizontalAlignment.Left)
                    sheet_view.SheetName = "accounts"
                    sheet_view.ActiveSkin = FpSpread1.Sheets(0).ActiveSkin
                    sheet_view.Columns(1).Visible = False
                    sheet_view.Columns(2).Visible = False
                    sheet_view.RowHeaderAutoText = HeaderAutoText.Blank
                    sheet_view.RestrictColumns = True
                    sheet_view.RestrictRows = True
                    sheet_view.SelectionStyle = SelectionStyles.SelectionColors
                    sheet_view.AutoSortColumn(0, True, True)
            End Select
        Catch ex As Exception

        End Try
    End Sub

    Public Sub getSitesSummary()
        Try
            LoadSiteSummaryInformation()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lists sites with their group and user counts. The two site codes in the filter are left out,
    ''' and the first of them is BELMEMEX_SITE_CODE.
    ''' </summary>
    Private Sub LoadSiteSummaryInformation()
        Try
            Dim belmemex_site_list As DataSet = pdo.getAgentsAndGroupsCountOnSite()
            ' Changing BELMEMEX_SITE_CODE does not change the first code here, because it is
            ' written as a literal.
            Dim row_belmemex_sites() As DataRow = belmemex_site_list.Tables("q_belmemex_agents_and_groups_on_site").Select("site_code<>'000003F0066FD34F' and site_code<>'0000000000000000'", "user_tag_ident ASC")
            Dim sv As SheetView = FpSpread1.ActiveSheet
            If sv.DefaultStyle.Font Is Nothing Then
                sv.DefaultStyle.Font = New Font("Arial", 9)
            End If
            sv.ColumnHeader.Visible = True
            sv.ColumnHeader.RowCount = 2

            sv.RowCount() = 0
            sv.ColumnCount = 3
            sv.Columns(0).Resizable = True
            sv.Columns(1).Resizable = True
            sv.Columns(2).Resizable = True
            sv.Columns(-1).AllowAutoSort = True
            Dim gdl As New GridLine(GridLineType.None, Color.Transparent, Color.Transparent, Color.Transparent, 1)
            sv.VerticalGridLine = gdl
            sv.HorizontalGridLine = gdl
            Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
            tct.WordWrap = False
            Dim acb As FarPoint.Win.CompoundBorder = createCoumpoundButtonCellBorder()

            Dim font_site_summary As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size + 4.0F, FontStyle.Bold)
            Dim font_column_header As New Font(sv.DefaultStyle.Font.FontFamily, sv.DefaultStyle.Font.Size, FontStyle.Bold)

            setCellText(sv.ColumnHeader.Cells(0, 0), MultiLang.Translate("Site summary"), , font_site_summary, tct, CellHorizontalAlignment.Left)
            sv.AddColumnHeaderSpanCell(0, 0, 1, sv.ColumnCount)

            setCellText(sv.ColumnHeader.Cells(1, 0), MultiLang.Translate("Name"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 1), MultiLang.Translate("Groups"), acb, font_column_header, tct)
            setCellText(sv.ColumnHeader.Cells(1, 2), MultiLang.Translate("Users"), acb, font_column_header, tct)

            Dim row_idx As Integer = 0
            If row_belmemex_sites.Length = 0 Then
                sv.Rows.Add(2, 1)
                sv.Cells(2, 0).Text = MultiLang.Translate("No Sites Found")
                sv.Cells(2, 0).ColumnSpan = sv.Columns.Count()
                sv.Cells(0, 0).CellType = tct
                sv.Cells(2, 0).HorizontalAlignment = CellHorizontalAlignment.General
            Else
                For Each site_row As DataRow In row_belmemex_sites

                    sv.Rows.Add(row_idx, 1)
                    sv.Cells(row_idx, 0).Text = site_row("user_tag_ident")
                    sv.Cells(row_idx, 0).HorizontalAlignment = CellHorizontalAlignment.General
                    ' ToString turns a DBNull count into an empty cell instead of throwing. Counts
                    ' are right-aligned like numbers but stored as text.
                    sv.Cells(row_idx, 1).Text = site_row("groups").ToString
                    sv.Cells(row_idx, 1).HorizontalAlignment = CellHorizontalAlignment.Right
                    sv.Cells(row_idx, 2).Text = site_row("users").ToString
                    sv.Cells(row_idx, 2).HorizontalAlignment = CellHorizontalAlignment.Right
                    row_idx += 1
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If
            sv.AutoSortColumn(0, True, True)
            FpSpread1.MoveActiveOnFocus = True
            FpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = New GeneralCellType()
            ResizeFPSpreadParentContainer(FpSpread1, True)
            RemoveHandler FpSpread1.Resize, AddressOf FpSpreadResize
            AddHandler FpSpread1.Resize, AddressOf FpSpreadResize
            MultiLang.TranslateSpreadSheet(FpSpread1)
        Catch ex As Exception

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Always sets the text and both alignments. The cell type, font and border are applied only
    ''' when given, so leaving them out keeps the cell's current settings. Any error is swallowed
    ''' and the cell may be partly set.
    ''' </summary>
    Private Sub setCellText(ByVal cell_object As Cell, ByVal cell_text As String, Optional ByVal cell_border As Object = Nothing, Optional ByVal cell_font As Font = Nothing, Optional ByVal cell_cell_type As Object = Nothing, Optional ByVal horizontal_alignment As Object = CellHorizontalAlignment.General, Optional ByVal verticle_alignment As Object = CellVerticalAlignment.General)
        Try
            With cell_object
                .Text = cell_text
                .HorizontalAlignment = horizontal_alignment
                .VerticalAlignment = verticle_alignment
                If Not cell_cell_type Is Nothing Then
                    .CellType = cell_cell_type
                End If
                If Not cell_font Is Nothing Then
                    .Font = cell_font
                End If
                If Not cell_border Is Nothing Then
                    .Border = cell_border
                End If
            End With

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Calls the resize with is_init False, so column widths stay as they are and only the
    ''' container height is measured again.
    ''' </summary>
    Public Sub FpSpreadResize(ByVal sender As Object, ByVal e As EventArgs)
        ResizeFPSpreadParentContainer(sender, False)
    End Sub
    ''' <summary>
    ''' Passes the expanded row and the direction so GetContainerHeightSum can record the row's
    ''' state and format a child sheet on first display.
    ''' </summary>
    Public Sub FpSpreadExpandOrCollapse(ByVal sender As Object, ByVal e As ExpandEventArgs)
        ResizeFPSpreadParentContainer(sender, False, e.Row, e.Expand)
    End Sub

    Public Sub FpSpread_AutoSortingColumn(ByVal sender As Object, ByVal e As AutoSortingColumnEventArgs)
        ResizeFPSpreadParentContainer(sender, False)
    End Sub

    ''' <summary>
    ''' For each column, takes the preferred width plus 30 when a sort indicator shows, capped at
    ''' 150, or at 180 with the indicator. Widths are applied only when is_init is True. Example:
    ''' preferred 170 with the indicator gives 200, capped to 180; without it, 170 is capped to 150.
    ''' </summary>
    Public Sub ResizeFPSpreadParentContainer(ByVal fp_spread As FpSpread, Optional ByVal is_init As Boolean = False, Optional ByVal expand_row As String = Nothing, Optional ByVal is_expand As Boolean = False)
        Try
            Dim sv As SheetView = fp_spread.ActiveSheet
            Dim i As Short

            Dim col_count As Integer
            Dim col_width As Integer
            Dim preferred_width As Integer
            Dim row_height_limit As Integer = 2
            If sv.HorizontalGridLine.Type() = GridLineType.None Then
                row_height_limit = 0
            End If
            col_count = fp_spread.ActiveSheet.Columns.Count
            Dim spread_width As Integer = fp_spread.Width

            For i = 0 To sv.RowHeader.ColumnCount - 1
                spread_width = spread_width - sv.RowHeader.Columns(i).Width
            Next

            For i = 0 To col_count - 1
                preferred_width = 150
                col_width = sv.Columns(i).GetPreferredWidth
                If sv.Columns(i).ShowSortIndicator Then

                    sv.ColumnHeader.Cells(sv.ColumnHeaderRowCount - 1, i).CellType = Nothing
                    col_width = col_width + 30
                    preferred_width = 180
                End If

                If col_width > preferred_width Then col_width = preferred_width
                If is_init Then sv.Columns(i).Width = col_width
                spread_width = spread_width - col_width

            Next

            ' Height is always measured from sheet 0 of FpSpread1, whatever grid was passed in.
            ' Width is then fixed at 605 pixels.
            fp_spread.Parent.Height = GetContainerHeightSum(FpSpread1.Sheets(0), expand_row, is_expand)
            fp_spread.Width = 605

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sums the header row heights and each data row's height after fitting it to its preferred
    ''' height. It adds the height of the child sheet under each expanded row by recursion, plus 25
    ''' per sheet. Example: 2 header rows of 20 and 3 rows of 20 give 125; an expanded child of 1
    ''' header and 2 rows of 20 adds 85, for 210.
    ''' </summary>
    Private Function GetContainerHeightSum(ByVal sheet_view As SheetView, Optional ByVal expand_row As String = Nothing, Optional ByVal is_expand As Boolean = False) As Integer
        Try
            Dim rowHeightSum As Integer
            Dim r As Row


            For Each r In sheet_view.ColumnHeader.Rows
                rowHeightSum += r.Height
            Next

            Dim r_index As Integer

            For Each r In sheet_view.Rows
                Try
                    ' Fits the row to its content when a preferred height is reported. Errors here
                    ' are ignored so one bad row does not stop the sum.
                    If r.GetPreferredHeight > 0 Then
                        r.Height = r.GetPreferredHeight
                    End If
                Catch ex As Exception

                End Try
                rowHeightSum += r.Height
                ' For a String, "= Nothing" is also True for an empty string, so both mean that no
                ' expand event is in progress.
                If expand_row = Nothing Then
                    ' The expanded state lives in the row Tag as "IsRowExpanded=True" or
                    ' "IsRowExpanded=False", written during expand events further down.
                    If sheet_view.Rows(r.Index).Tag = "IsRowExpanded=True" Then
                        Dim chidSheet As SheetView = sheet_view.GetChildView(r.Index, 0)
                        If Not chidSheet Is Nothing Then
                            rowHeightSum += GetContainerHeightSum(chidSheet)
                        End If
                    End If

                Else
                    ' expand_row arrives as the row index converted to text and is compared with
                    ' the integer index through late binding.
                    If expand_row = r.Index Then
                        If is_expand Then
                            Dim chidSheet As SheetView = sheet_view.GetChildView(r.Index, 0)
                            chidSheet.OperationMode = OperationMode.ReadOnly
                            If Not chidSheet Is Nothing Then
                                ' An empty SheetName means the child has not been formatted yet.
                                ' The parent's name picks the formatter, and the formatter then
                                ' names the child, so this runs once per child.
                                If chidSheet.SheetName = "" Then
                                    Select Case sheet_view.SheetName.ToLower
                                        Case "sites"
                                            LoadSiteDetailsTable(chidSheet)
                                        Case "groups"
                                            LoadGroupDetailsTable(chidSheet)
                                    End Select
                                End If
                                rowHeightSum += GetContainerHeightSum(chidSheet)
                            End If
                            sheet_view.Rows(r.Index).Tag = "IsRowExpanded=True"
                        Else
                            ' A collapsed row adds no child height, and its Tag keeps it excluded
                            ' from later measurements.
                            sheet_view.Rows(r.Index).Tag = "IsRowExpanded=False"
                        End If
                    Else
                        If sheet_view.Rows(r.Index).Tag = "IsRowExpanded=True" Then
                            Dim chidSheet As SheetView = sheet_view.GetChildView(r.Index, 0)
                            If Not chidSheet Is Nothing Then
                                rowHeightSum += GetContainerHeightSum(chidSheet)
                            End If
                        End If
                    End If
                End If

            Next
            Dim sheetCorner As New GeneralCellType()
            FpSpread1.ActiveSheet.SheetCornerStyle.CellType = sheetCorner
            ' Adds 25 pixels for each sheet measured, the top sheet and every expanded child
            ' alike.
            rowHeightSum += 25

            ' When anything above throws, the empty Catch makes the function return 0, which then
            ' becomes the parent container's height.
            Return rowHeightSum
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' A lowered outer bevel around a raised inner bevel, each 1 pixel wide on all four sides, so
    ''' column header captions look like buttons. Callers store the result in CompoundBorder
    ''' variables.
    ''' </summary>
    Private Function createCoumpoundButtonCellBorder() As FarPoint.Win.IBorder
        Dim outerButton As New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Lowered, SystemColors.ControlLightLight, SystemColors.ControlDark, 1, True, True, True, True)
        Dim innerButton As New FarPoint.Win.BevelBorder(FarPoint.Win.BevelBorderType.Raised, SystemColors.ControlLightLight, SystemColors.ControlDark, 1, True, True, True, True)
        Dim button As New FarPoint.Win.CompoundBorder(outerButton, innerButton)

        Return button

    End Function

End Class
End Namespace
