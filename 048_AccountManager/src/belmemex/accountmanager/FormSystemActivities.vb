' Shows a window listing the agents who are currently logged on, in a FarPoint Spread grid.
' FormInitialize loads agent status, agent, enterprise and site data, and only the "agent"
' selection builds the grid, through agent_LoadFPS. Each logon row is joined to the agent list by
' agent_uuid, then to the site list and the enterprise list, and its duration is measured against
' the database server's clock. The grid is then laid out by FormSystemActivitiesResize, which
' FormInitialize also attaches to the Resize event. The edit handlers pass a selection DataSet,
' under a command string, to a new AccountManager; most methods catch and discard every exception,
' so a failure ends the current step silently.
Imports belmemex.util
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Namespace belmemex.accountmanager
Public Class FormSystemActivities
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Class clsFormId
        Public NoIdentification As Byte
    End Class
    ''' <summary>
    ''' Decides whether the sidebar links are enabled or disabled in the Change*LinkEnableProperty
    ''' methods.
    ''' </summary>
    Private _isSingleItemSelected As Boolean
    Private _dsAgentList As DataSet
    Private _dsAgentListSelection As DataSet
    Private _dsAgentInfo As DataSet
    Private _dsGroupList As DataSet
    Private _dsGroupListSelection As DataSet
    Private _dsSiteList As DataSet
    Private _dsEnterprise As DataSet
    ''' <summary>
    ''' Filled by site_createLinks. Slot 0 is always the designer's Linklabel0, and the later slots
    ''' are labels created at run time.
    ''' </summary>
    Private _linkLabelArray_sidebar As LinkLabel()
    Public formid As New clsFormId
    ''' <summary>
    ''' FormInitialize always reassigns _dsAgentList and _dsSiteList, so values set through
    ''' setdsAgentList or setdsSiteList before that call are replaced. The value from setdsGroupList
    ''' is kept.
    ''' </summary>
    Public WriteOnly Property setdsAgentList() As DataSet
        Set(ByVal Value As DataSet)
            _dsAgentList = Value
        End Set
    End Property
    Public WriteOnly Property setdsGroupList() As DataSet
        Set(ByVal Value As DataSet)
            _dsGroupList = Value
        End Set
    End Property
    Public WriteOnly Property setdsSiteList() As DataSet
        Set(ByVal Value As DataSet)
            _dsSiteList = Value
        End Set
    End Property
    ''' <summary>
    ''' Call this once after construction and before showing the form. Only "agent" fills the grid;
    ''' "site", "group" and any other value go straight to the layout steps. If one of the pdo loads
    ''' throws, everything after it is skipped, including attaching the Resize handler.
    ''' </summary>
    Public Sub FormInitialize(ByVal selection_type As String)
        Try
            _dsAgentInfo = pdo.getAgentInfoList
            _dsEnterprise = pdo.getEnterpriseList
            _dsAgentList = pdo.getAgentList
            ' Uses the site list cached on ASI when there is one, and otherwise fetches it from
            ' the database.
            If ASI.dsSiteList Is Nothing Then
                _dsSiteList = pdo.getSitesList
            Else
                _dsSiteList = ASI.dsSiteList
            End If

            Select Case selection_type
                Case "agent"
                    Me.Text = MultiLang.Translate("Current Agent Activity")
                    agent_LoadFPS()
                    agent_AddEventHandlers()
                    ' In agent mode the sidebar link and its label are hidden, and the panel that
                    ' holds them is collapsed below.
                    Linklabel0.Visible = False
                    Label1.Visible = False
                Case "site"
                Case "group"
            End Select
            Me.bodySC.Panel2Collapsed = True

            Me.CenterToScreen()
            ' Sizes the columns once right away, because the Resize event only fires on later size
            ' changes.
            FormSystemActivitiesResize(Me, EventArgs.Empty)
            AddHandler Me.Resize, AddressOf Me.FormSystemActivitiesResize
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds a DataTable whose six columns have the same order as the sheet headers. The render
    ''' loop copies cells by position, so the two orders must stay in step.
    ''' </summary>
    Private Sub agent_LoadFPS()
        Dim belmemex_user_info As DataTable
        Dim agent_status_rows As DataRow()

        Try

            belmemex_user_info = New DataTable
            belmemex_user_info.Columns.Add(MultiLang.Translate("User Name"), GetType(String))
            belmemex_user_info.Columns.Add(MultiLang.Translate("Login Mode"), GetType(String))
            belmemex_user_info.Columns.Add(MultiLang.Translate("Tester ID"), GetType(String))
            belmemex_user_info.Columns.Add(MultiLang.Translate("Company Name"), GetType(String))
            belmemex_user_info.Columns.Add(MultiLang.Translate("Login Time"), GetType(String))
            belmemex_user_info.Columns.Add(MultiLang.Translate("Duration"), GetType(String))

            ' Every logon whose logon_mode is not 8 becomes a candidate row.
            agent_status_rows = _dsAgentInfo.Tables("q_belmemex_agent_info_list").Select("logon_mode<>8")
            For Each agent_status_row As DataRow In agent_status_rows
                Dim agent_rows As DataRow()
                Dim ven_row As DataRow
                Dim login_time As DateTime
                Dim new_login_time As DateTime
                Dim duration As Integer()
                Dim duration_string, _enterpriseID As String
                Dim site_rows As DataRow()
                ' An agent is shown only when exactly one agent-list row matches its uuid. With no
                ' match, or with duplicates, the logon is skipped.
                agent_rows = _dsAgentList.Tables("q_belmemex_agent_list").Select("agent_uuid='" & agent_status_row("agent_uuid").ToString & "'")
                If agent_rows.Length = 1 Then
                    ven_row = belmemex_user_info.NewRow
                    ' gmt_logon is converted into the current time zone before it is shown and
                    ' before the duration is measured from it.
                    login_time = BelmemexTimeZoneInformation.convertDateTime(True, BelmemexTimeZoneInformation.CurrentTimeZone, agent_status_row("gmt_logon"))
                    new_login_time = getServerTime()
                    ' The server time goes in as the first argument, so the duration is server
                    ' time minus login time.
                    duration = getDuration(new_login_time, login_time)
                    duration_string = duration(0).ToString & "D " & duration(1).ToString & "H " & duration(2).ToString & "M"
                    ' Any difference from -59 to +59 seconds truncates to zero minutes, so a very
                    ' recent login is shown as one minute instead.
                    If duration_string = "0D 0H 0M" Then
                        duration_string = "0D 0H 1M"
                    End If
                    ven_row(MultiLang.Translate("User Name")) = agent_rows(0)("name")
                    ' A null site code or "0" means a Desktop login, "1" means Account Manager,
                    ' and any other code means a tester site. The first two take their enterprise
                    ' from the local licence.
                    If agent_status_row("site_code") Is DBNull.Value OrElse agent_status_row("site_code").trim(" ") = "0" Then
                        ven_row(MultiLang.Translate("Login Mode")) = MultiLang.Translate("Desktop")
                        ven_row(MultiLang.Translate("Tester ID")) = MultiLang.Translate("N/A")
                        _enterpriseID = ui.licensing.EnterpriseID
                    ElseIf agent_status_row("site_code").ToString.Trim = "1" Then
                        ven_row(MultiLang.Translate("Login Mode")) = MultiLang.Translate("Account Manager")
                        ven_row(MultiLang.Translate("Tester ID")) = MultiLang.Translate("N/A")
                        _enterpriseID = ui.licensing.EnterpriseID
                    Else
                        ven_row(MultiLang.Translate("Login Mode")) = MultiLang.Translate("Tester")
                        ' The Tester ID is filled only when exactly one site of type '1' has this
                        ' code; otherwise that cell stays empty.
                        site_rows = _dsSiteList.Tables("site").Select("site_code='" & agent_status_row("site_code") & "' AND st_type_code='1'")
                        If (site_rows.Length = 1) Then
                            ven_row(MultiLang.Translate("Tester ID")) = site_rows(0)("site_id").ToString
                        End If
                        ' Takes the first site with this code of any type. If there is none,
                        ' the Company Name field stays unset.
                        site_rows = _dsSiteList.Tables("site").Select("site_code='" & agent_status_row("site_code") & "'")
                        _enterpriseID = If(site_rows.Length > 0, site_rows(0)("enterprise_id").ToString, "")
                    End If
                    ' No enterprise id, or one missing from _dsEnterprise, leaves the Company Name field unset.
                    Dim enterprise_rows As DataRow() = If(_enterpriseID = "", New DataRow() {}, _dsEnterprise.Tables("enterprise").Select("enterprise_id='" & _enterpriseID & "'"))
                    If enterprise_rows.Length > 0 Then ven_row(MultiLang.Translate("Company Name")) = enterprise_rows(0)("user_tag_ident")
                    ven_row(MultiLang.Translate("Login Time")) = login_time
                    ven_row(MultiLang.Translate("Duration")) = duration_string
                    belmemex_user_info.Rows.Add(ven_row)
                End If
            Next


            ' A new SheetView replaces whatever sheet the spread held before, and clearing Sheets
            ' first leaves just this one.
            Me.FpSheet = New FarPoint.Win.Spread.SheetView
            FpSpread.Sheets.Clear()
            FpSheet.Rows.Count = 0
            FpSpread.Sheets.Add(FpSheet)
            Me.FpSheet.GrayAreaBackColor = Drawing.Color.White
            Me.FpSheet.ColumnHeaderVisible = True
            Me.FpSheet.RowHeaderVisible = False
            Dim line1 As FarPoint.Win.Spread.GridLine

            ' Grid lines are turned off. Rows are separated by the 1-pixel gray rows added below
            ' instead.
            line1 = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None, Drawing.Color.Transparent, Drawing.Color.Transparent, Drawing.Color.Transparent, 1)
            Me.FpSheet.VerticalGridLine = line1
            Me.FpSheet.HorizontalGridLine = line1

            FpSheet.ColumnCount = 6
            ' Falls back to Arial 9 so that the header font below has a font family and size to
            ' copy.
            If Me.FpSheet.DefaultStyle.Font Is Nothing Then
                FpSheet.DefaultStyle.Font = New Drawing.Font("Arial", 9)
            End If

            Dim sh_df_font As New Drawing.Font(FpSheet.DefaultStyle.Font.FontFamily, FpSheet.DefaultStyle.Font.Size)


            FpSheet.ColumnHeader.Visible = True
            FpSheet.ColumnHeader.RowCount = 1


            Dim headercell As New FarPoint.Win.Spread.CellType.TextCellType
            ' A lowered bevel around a raised bevel, 1 pixel each, gives the header cells a button
            ' look.
            Dim BCBorder As FarPoint.Win.CompoundBorder = CType(createCoumpoundButtonCellBorder(), FarPoint.Win.CompoundBorder)
            ' setCellText passes its text through MultiLang.Translate as well, so each header text
            ' is translated twice.
            setCellText(FpSheet.ColumnHeader.Cells(0, 0), MultiLang.Translate("User Name"), BCBorder, sh_df_font, headercell)
            setCellText(FpSheet.ColumnHeader.Cells(0, 1), MultiLang.Translate("Login Mode"), BCBorder, sh_df_font, headercell)
            setCellText(FpSheet.ColumnHeader.Cells(0, 2), MultiLang.Translate("Tester ID"), BCBorder, sh_df_font, headercell)
            setCellText(FpSheet.ColumnHeader.Cells(0, 3), MultiLang.Translate("Company Name"), BCBorder, sh_df_font, headercell)
            setCellText(FpSheet.ColumnHeader.Cells(0, 4), MultiLang.Translate("Login Time"), BCBorder, sh_df_font, headercell)
            setCellText(FpSheet.ColumnHeader.Cells(0, 5), MultiLang.Translate("Duration"), BCBorder, sh_df_font, headercell)

            ' Holds the sheet row index. Each agent takes two rows, a 1-pixel light-gray separator
            ' and then its data row; with three agents that is six rows, with data at rows 1, 3
            ' and 5.
            Dim col_no As Integer = 0

            For Each ven_row As DataRow In belmemex_user_info.Rows
                FpSheet.Rows.Add(col_no, 1)
                FpSheet.Rows(col_no).Height = 1
                FpSheet.Rows(col_no).BackColor = Color.LightGray
                col_no = col_no + 1
                FpSheet.Rows.Add(col_no, 1)
                For x As Integer = 0 To FpSheet.ColumnCount - 1
                    ' Copies column x of the DataTable row into sheet column x, which is why the
                    ' DataTable and header orders must match.
                    FpSheet.Cells(col_no, x).Text = ven_row(x).ToString
                Next

                col_no = col_no + 1
            Next
            For Each vendor_col As Column In FpSheet.Columns
                vendor_col.HorizontalAlignment = CellHorizontalAlignment.Left
            Next

            FpSpread.HorizontalScrollBarPolicy = ScrollBarPolicy.Always
            FpSpread.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Splits the spread's width, less a fixed 235, into quarters. For example, a width of 1035
    ''' with no scrollbar gives (1035-235)/4 = 200, so the columns are 200, 170, 170, 200 and 175.
    ''' The last column takes whatever is left of bodySC.Panel1. Before the sheet exists, the
    ''' exception is swallowed.
    ''' </summary>
    Public Sub FormSystemActivitiesResize(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim width_column As Integer
            ' Row 0's height is taken as the height of every row. In the agent layout row 0 is the
            ' 1-pixel separator, so the estimate comes to RowCount pixels.
            If FpSheet.RowCount = 0 OrElse FpSheet.RowCount * FpSheet.Rows(0).Height < FpSpread.Height Then
                ' Dividing with "/" gives a Double, which rounds to the nearest even integer when
                ' stored; 200.5 becomes 200.
                width_column = (FpSpread.Width - 235) / 4
            Else
                width_column = (FpSpread.Width - 235 - FpSpread.VerticalScrollBarWidth) / 4
            End If

            FpSheet.Columns(0).Width = width_column
            FpSheet.Columns(1).Width = width_column - 30
            FpSheet.Columns(2).Width = width_column - 30
            FpSheet.Columns(3).Width = width_column
            FpSheet.Columns(4).Width = width_column - 25
            ' Measured from Panel1 rather than the spread, and three columns are subtracted here,
            ' so this column takes up the remaining space.
            FpSheet.Columns(5).Width = bodySC.Panel1.Width - width_column * 3 - 235
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Translates the text and sets both alignments and a white background. The type, font and
    ''' border are applied only when they are given, so leaving them out keeps the cell's current
    ''' values.
    ''' </summary>
    Private Sub setCellText(ByVal cell_object As Cell,
                ByVal cell_text As String,
                Optional ByVal cell_border As Object = Nothing,
                Optional ByVal cell_font As Drawing.Font = Nothing,
                Optional ByVal cell_type As Object = Nothing,
                Optional ByVal horizontal_alignment As Object = CellHorizontalAlignment.General,
                Optional ByVal verticle_alignment As Object = CellVerticalAlignment.General)
        Try
            Dim fpcellobject As FarPoint.Win.Spread.Cell = cell_object
            With fpcellobject
                .Text = MultiLang.Translate(cell_text)
                .HorizontalAlignment = horizontal_alignment
                .VerticalAlignment = verticle_alignment

                .BackColor = System.Drawing.Color.White
                If cell_type IsNot Nothing Then
                    .CellType = cell_type
                End If
                If cell_font IsNot Nothing Then .Font = cell_font
                If cell_border IsNot Nothing Then .Border = cell_border
            End With
        Catch ex As Exception
        End Try
    End Sub
    Private Function createCoumpoundButtonCellBorder() As IBorder
        Dim OuterBorder As BevelBorder = New BevelBorder(BevelBorderType.Lowered, SystemColors.ControlLightLight, SystemColors.ControlDark, 1, True, True, True, True)
        Dim InnerBorder As BevelBorder = New BevelBorder(BevelBorderType.Raised, SystemColors.ControlLightLight, SystemColors.ControlDark, 1, True, True, True, True)
        Dim InnerToButtonBorder As CompoundBorder = New CompoundBorder(OuterBorder, InnerBorder)
        Return InnerToButtonBorder
    End Function
    ''' <summary>
    ''' Joins the first two elements with a space and parses the result with CDate, which follows
    ''' the current culture. The array needs at least two elements.
    ''' </summary>
    Private Function convertStringToDateTime(ByVal date_time_string As String()) As DateTime
        Return CDate(date_time_string(0) + " " + date_time_string(1))
    End Function
    ''' <summary>
    ''' Returns {days, hours, minutes} of the first time minus the second, with seconds dropped.
    ''' Logon 09:00:00 with server time 11:35:50 gives 9350 s, then 9300, then 155 min, which is 35
    ''' min, 2 h and 0 days. On an exception it returns Nothing, so a caller that indexes the result
    ''' throws.
    ''' </summary>
    Private Function getDuration(ByVal login_date_time As DateTime, ByVal refresh_date_time As DateTime) As Integer()
        Try
            Dim d_value As Integer
            d_value = DateDiff(DateInterval.Second, refresh_date_time, login_date_time)
            ' Mod keeps the sign of the number being divided, so a negative difference gives
            ' components that are zero or negative.
            d_value = d_value - (d_value Mod 60)
            d_value = d_value / 60
            Dim min As Integer = d_value Mod 60
            d_value = (d_value - min) / 60
            Dim hour As Integer = d_value Mod 24
            d_value = (d_value - hour) / 24
            Dim day As Integer = d_value
            Return {day, hour, min}
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' On any parse failure, returning Nothing from a DateTime function gives the default value,
    ''' midnight on the first day of year 1.
    ''' </summary>
    Private Function getServerTime() As DateTime
        Try
            Dim dbservertime As String
            ' Expects "date T time" or "date time", with the date as year-month-day and the time as
            ' hours:minutes:seconds. Trim only strips dots at either end. CInt rounds any
            ' fractional seconds left in the last part.
            dbservertime = pdo.getDBServerTimeAsString
            dbservertime = dbservertime.Trim(".")
            Dim dbservertime_a As String()
            ' Either separator splits the string. Two separators in a row leave an empty element
            ' at index 1, CInt then throws, and the default DateTime is returned.
            dbservertime_a = dbservertime.Split("T"c, " "c)
            Dim dbservertime_date As String()
            dbservertime_date = dbservertime_a(0).Split("-")
            Dim dbservertime_time As String()
            dbservertime_time = dbservertime_a(1).Split(":")
            Dim new_refresh_time As DateTime = New DateTime(CInt(dbservertime_date(0)), CInt(dbservertime_date(1)), CInt(dbservertime_date(2)), CInt(dbservertime_time(0)), CInt(dbservertime_time(1)), CInt(dbservertime_time(2)))
            Return new_refresh_time
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Moves back from the refresh time by the given number of seconds. The format shows 12-hour
    ''' hours and minutes, then a colon and the AM/PM mark, with no seconds, and the result goes
    ''' through Translate. An empty string is returned on failure.
    ''' </summary>
    Private Function getLogonTimeString(ByVal refresh_date_time As DateTime, ByVal duration_in_seconds As Integer) As String
        Try
            Dim logon_time As DateTime
            logon_time = refresh_date_time.AddSeconds(-duration_in_seconds)
            Dim logon_string As String
            logon_string = Format(logon_time, "MM/dd/yyyy hh:mm:tt")
            Return MultiLang.Translate(logon_string)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Each call adds one more Click subscription, so running FormInitialize twice makes a click
    ''' call Close twice.
    ''' </summary>
    Private Sub agent_AddEventHandlers()
        Try
            AddHandler ButtonClose.Click, AddressOf Me.buttonClose_Click
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works only after site_createLinks has built the array; before that the index throws and the
    ''' exception is discarded.
    ''' </summary>
    Private Sub ChangeAgentLinkEnableProperty()
        Try
            If _isSingleItemSelected Then
                _linkLabelArray_sidebar(0).Enabled = True
            Else
                _linkLabelArray_sidebar(0).Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ChangeSiteLinkEnableProperty()
        Try
            If _isSingleItemSelected Then
                _linkLabelArray_sidebar(0).Enabled = True
                _linkLabelArray_sidebar(0).Enabled = True
                _linkLabelArray_sidebar(0).Enabled = True
            Else
                _linkLabelArray_sidebar(0).Enabled = False
                _linkLabelArray_sidebar(0).Enabled = False
                _linkLabelArray_sidebar(0).Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Wraps the agent selection DataSet in an accountInterfaceObject and asks a new AccountManager
    ''' to run the named command. The three handlers below follow the same steps and differ only in
    ''' the command string.
    ''' </summary>
    Private Sub agent_EditSites_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim interface_data_object As accountInterfaceObject
            interface_data_object = New accountInterfaceObject
            interface_data_object.interfaceDataSet = _dsAgentListSelection

            Dim act_obj As AccountManager
            act_obj = New AccountManager
            act_obj.internalMethodInterface("editpdmaagent_sites", interface_data_object)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub agent_EditAccount_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim interface_data_object As accountInterfaceObject
            interface_data_object = New accountInterfaceObject
            interface_data_object.interfaceDataSet = _dsAgentListSelection
            Dim act_obj As AccountManager
            act_obj = New AccountManager
            act_obj.internalMethodInterface("editpdmaagent", interface_data_object)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub agent_EditGroups_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim interface_data_object As accountInterfaceObject
            interface_data_object = New accountInterfaceObject
            interface_data_object.interfaceDataSet = _dsAgentListSelection

            Dim act_obj As AccountManager
            act_obj = New AccountManager
            act_obj.internalMethodInterface("editpdmaagent_groups", interface_data_object)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub agent_EditAccountStatus_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim interface_data_object As accountInterfaceObject
            interface_data_object = New accountInterfaceObject
            interface_data_object.interfaceDataSet = _dsAgentListSelection

            Dim act_obj As AccountManager
            act_obj = New AccountManager
            act_obj.internalMethodInterface("editpdmaagent_status", interface_data_object)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Link 0 opens group details and link 2 opens account assignments, so the array must have at
    ''' least three slots.
    ''' </summary>
    Private Sub group_AddEventHandlers()
        Try
            AddHandler _linkLabelArray_sidebar(0).Click, AddressOf Me.group_EditDetails_Click
            AddHandler _linkLabelArray_sidebar(2).Click, AddressOf Me.group_EditAccounts_Click
            AddHandler ButtonClose.Click, AddressOf Me.buttonClose_Click

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Uses indexes up to 4, so the array needs at least five slots.
    ''' </summary>
    Private Sub ChangeGroupLinkEnableProperty()
        Try
            If _isSingleItemSelected Then
                _linkLabelArray_sidebar(0).Enabled = True
                _linkLabelArray_sidebar(1).Enabled = True
                _linkLabelArray_sidebar(3).Enabled = True
                _linkLabelArray_sidebar(4).Enabled = True
            Else
                _linkLabelArray_sidebar(0).Enabled = False
                _linkLabelArray_sidebar(1).Enabled = False
                _linkLabelArray_sidebar(3).Enabled = False
                _linkLabelArray_sidebar(4).Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Like the agent handlers, but it passes the group selection DataSet.
    ''' </summary>
    Private Sub group_EditSites_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim interface_data_object As accountInterfaceObject
            interface_data_object = New accountInterfaceObject
            interface_data_object.interfaceDataSet = _dsGroupListSelection

            Dim act_obj As AccountManager
            act_obj = New AccountManager
            act_obj.internalMethodInterface("editgroup_sites", interface_data_object)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub group_EditDetails_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim interface_data_object As accountInterfaceObject
            interface_data_object = New accountInterfaceObject
            interface_data_object.interfaceDataSet = _dsGroupListSelection

            Dim act_obj As AccountManager
            act_obj = New AccountManager
            act_obj.internalMethodInterface("editgroup_details", interface_data_object)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Takes the group id from the first row of the group selection and shows the group-accounts
    ''' form modally. If that table is empty, the exception is swallowed and nothing opens.
    ''' </summary>
    Private Sub group_EditAccounts_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim act_obj As FormAgentOnGroupfromgroup
            act_obj = New FormAgentOnGroupfromgroup
            act_obj.setGroupID = _dsGroupListSelection.Tables("q_belmemex_agent_group_list").Rows(0).Item("agent_group_id")
            act_obj.FormInitialize(True)
            act_obj.StartPosition = FormStartPosition.CenterScreen
            act_obj.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub site_LoadList()
        Try

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the sidebar links with Linklabel0 as the first one. Each new label copies its font
    ''' and colours and is placed 1 pixel below the previous label. ReDim to Length gives Length+1
    ''' slots, and the loop fills slots 0 to Length-1; with four names there are five slots and
    ''' labels in 0 to 3.
    ''' </summary>
    Private Sub site_createLinks()
        Try
            Dim linkNameArray As String() = {MultiLang.Translate("Edit this site"),
                                             MultiLang.Translate("Create group for this site"),
                                             MultiLang.Translate("Account assignments"),
                                             MultiLang.Translate("Remove")}

            ReDim _linkLabelArray_sidebar(linkNameArray.Length)
            Dim i As Short
            Linklabel0.Text = linkNameArray(0)
            _linkLabelArray_sidebar(0) = Linklabel0
            For i = 1 To CShort(linkNameArray.GetUpperBound(0))
                Dim link_label As New LinkLabel()
                link_label.Font = Linklabel0.Font
                link_label.ActiveLinkColor = Linklabel0.ActiveLinkColor
                link_label.LinkColor = Linklabel0.LinkColor
                link_label.DisabledLinkColor = Linklabel0.DisabledLinkColor
                link_label.AutoSize = True
                link_label.Text = linkNameArray(i)
                Me.bodySC.Panel2.Controls.Add(link_label)
                link_label.Left = Linklabel0.Left
                ' Reads the previous label's Height, which AutoSize has already fitted to its
                ' text.
                link_label.Top = _linkLabelArray_sidebar(i - 1).Top + _linkLabelArray_sidebar(i - 1).Height + 1

                _linkLabelArray_sidebar(i) = link_label
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The links must be created before anything reads the array. Only Close gets a handler here;
    ''' the site links get no Click handlers.
    ''' </summary>
    Private Sub site_AddEventHandlers()
        Try
            site_createLinks()
            AddHandler ButtonClose.Click, AddressOf Me.buttonClose_Click
        Catch ex As Exception
        End Try
    End Sub
    Private Sub buttonClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
End Class
End Namespace
