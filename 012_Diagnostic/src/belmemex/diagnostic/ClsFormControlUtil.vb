' Supplies shared helpers for diagnostic forms. They build health-level and baseline menus whose
' clicks write through References.UI and PdO, queue a baseline sync task, and turn FarPoint grids
' and C1 charts into print-ready form. They also map severity ids to colors and ask the
' AssetManager component to open test history or raw data. The menu builders wire their items to
' this instance's Overridable click handlers, so a derived form that calls them receives the
' clicks and supplies the late-bound members those handlers read. Setting a baseline on a saved
' test updates PdO first and then adds an EAC task row carrying the asset id as a JSON message.
' Much of the form and component access is late-bound through Object, so a missing member fails
' only at run time.
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
Imports System.ComponentModel
Imports FarPoint.Win.Spread
Imports C1.Win.C1Chart

Namespace belmemex.diagnostic
''' <summary>
''' Holds shared form helpers. It inherits BelmemexForm so its instance members can reach References,
''' UI and PdO.
''' </summary>
Public Class ClsFormControlUtil
    Inherits BelmemexForm

    ''' <summary>
    ''' Scans the FormList table of the given active test data and brings to the front the first
    ''' form whose name matches sender_name, ignoring case. Returns True whether or not a match was
    ''' found. Any exception, such as a null name in a row that has a form, is rethrown to the
    ''' caller.
    ''' </summary>
    Public Shared Function SendFormToFront(incoming_atd As Object, sender_name As String) As Boolean
        Try
            ' Column 1 of each row holds the form object and column 3 holds its name; no other
            ' column is read here.
            Dim form_list(,) As Object = incoming_atd.com.FormList
            Dim x As Short

            ' GetUpperBound(0) is -1 when the first dimension is empty, so an empty list runs no
            ' iterations and still returns True.
            For x = 0 To form_list.GetUpperBound(0)
                ' Rows without a form are skipped before their name is read, so a null name in
                ' such a row does no harm.
                If form_list(x, 1) IsNot Nothing Then
                    If form_list(x, 3).ToLower() = sender_name.ToLower Then
                        form_list(x, 1).BringToFront()
                        Exit For
                    End If
                End If
            Next

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds the icon path as assemblyLocation, then Icons, then file_name, taking
    ''' assemblyLocation late-bound from the given component object. For example,
    ''' "condition_normal.ico" resolves to &lt;assemblyLocation&gt;\Icons\condition_normal.ico.
    ''' </summary>
    Private Function FullPathLocation(file_name As String, component_obj As Object) As String
        Return IO.Path.Combine(component_obj.assemblyLocation, "Icons", file_name)
    End Function

#Region "HEALTH LEVELS"
    ''' <summary>
    ''' creates the health level  menus
    ''' </summary>
    ''' <param name="incoming_object"></param>
    ''' <remarks></remarks>
    Friend Sub CreateHealthLevelMenu(incoming_object As Object)
        ' Each item's click goes to formHealthLevelButton_Click on this instance, not on
        ' incoming_object. Because that handler is Overridable, a derived form's override is the
        ' one that runs. The captions are translated here and translated again in the handler to
        ' map them back to codes, so the two sets of keys must stay identical.
        Dim formHealthLevelUnknownToolStripMenuItem As New ToolStripMenuItem(MultiLang.Translate("Un-Assigned"), Nothing, AddressOf formHealthLevelButton_Click)

        With formHealthLevelUnknownToolStripMenuItem
            ' Image.FromFile throws if the icon file is missing, and there is no Try here, so the
            ' exception reaches the caller. Items are added only after all five images have
            ' loaded, so in that case the menu is left unchanged.
            .Image = Image.FromFile(FullPathLocation("condition_unassigned.ico", incoming_object))
        End With

        Dim formHealthLevelNormalToolStripMenuItem As New ToolStripMenuItem(MultiLang.Translate("Normal"), Nothing, AddressOf formHealthLevelButton_Click)

        With formHealthLevelNormalToolStripMenuItem
            .Image = Image.FromFile(FullPathLocation("condition_normal.ico", incoming_object))
        End With

        Dim formHealthLevelObserveToolStripMenuItem As New ToolStripMenuItem(MultiLang.Translate("Observe"), Nothing, AddressOf formHealthLevelButton_Click)

        With formHealthLevelObserveToolStripMenuItem
            .Image = Image.FromFile(FullPathLocation("condition_observe.ico", incoming_object))
        End With

        Dim formHealthLevelCautionToolStripMenuItem As New ToolStripMenuItem(MultiLang.Translate("Caution"), Nothing, AddressOf formHealthLevelButton_Click)

        With formHealthLevelCautionToolStripMenuItem
            .Image = Image.FromFile(FullPathLocation("condition_warning.ico", incoming_object))
        End With

        Dim formHealthLevelSevereToolStripMenuItem As New ToolStripMenuItem(MultiLang.Translate("Severe"), Nothing, AddressOf formHealthLevelButton_Click)

        With formHealthLevelSevereToolStripMenuItem
            .Image = Image.FromFile(FullPathLocation("condition_severe.ico", incoming_object))
        End With

        ' The items are added in this order, so the dropdown lists Un-Assigned, Normal, Observe,
        ' Caution and Severe from top to bottom. HealthLevelMenu is reached late-bound and must
        ' expose dropdownitems.
        With incoming_object.HealthLevelMenu.dropdownitems
            .Add(formHealthLevelUnknownToolStripMenuItem)
            .Add(formHealthLevelNormalToolStripMenuItem)
            .Add(formHealthLevelObserveToolStripMenuItem)
            .Add(formHealthLevelCautionToolStripMenuItem)
            .Add(formHealthLevelSevereToolStripMenuItem)
        End With
    End Sub

    ''' <summary>
    ''' This method is used to process and save the new health level selected by the user.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Overridable Sub formHealthLevelButton_Click(sender As Object, e As EventArgs)

        Try
            ' Holding Me as Object makes the later reads of AssetUUID, AssetOrgSite, healthName
            ' and HealthLevel late-bound. They therefore resolve against the runtime form that
            ' derives from this class.
            Dim form_object As Object = Me
            With Me.References.UI
                'check to see to see if the user has rights to change the health level.
                If .activeSelection.agentrights.checkRights(agentRightsEnum.agentAssetUpdate) Then
                    Dim healthTextString As String = sender.text
                    Dim healthLevelCode As Integer
                    Dim pdo_object As Object = Me.References.Pdo

                    ' The clicked caption is matched against freshly translated keys: Normal gives
                    ' 5, Observe 4, Caution 3, Severe 2 and Un-Assigned 0. For example, clicking
                    ' Caution passes 3 to UpdateAssetHealthLevel. A caption that matches no case
                    ' leaves healthLevelCode at its Integer default of 0.
                    Select Case healthTextString
                        Case MultiLang.Translate("Un-Assigned")
                            healthLevelCode = 0
                        Case MultiLang.Translate("Normal")
                            healthLevelCode = 5
                        Case MultiLang.Translate("Observe")
                            healthLevelCode = 4
                        Case MultiLang.Translate("Caution")
                            healthLevelCode = 3
                        Case MultiLang.Translate("Severe")
                            healthLevelCode = 2
                    End Select
                    'updates the health level in the asset table
                    .UpdateAssetHealthLevel(form_object.AssetUUID, form_object.AssetOrgSite, healthLevelCode, form_object.healthName, form_object.HealthLevel, pdo_object)
                Else
                    MessageBox.Show(MultiLang.Translate("Not authorized to change health levels"), MultiLang.Translate("Diagnostics"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With
        Catch ex As Exception
            ' Errors, including those from the late-bound form members or from the update, are
            ' shown to the user rather than rethrown, unlike in the baseline handler.
            MessageBox.Show(ex.Message, MultiLang.Translate("Diagnostics"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "BASELINE"
    Friend Sub CreateSetBaseLineMenu(container_object As Object, incoming_atd As Object)
        ' Adds a single Set As Baseline item to BaselineMenu.Items; its click runs
        ' formControlSetAsBaseline_Click on this instance.
        Dim formControlSetBaselineContextMenuItem As New ToolStripMenuItem(MultiLang.Translate("Set As Baseline"), Nothing, AddressOf formControlSetAsBaseline_Click)
        With container_object.BaselineMenu.Items
            .Add(formControlSetBaselineContextMenuItem)
        End With
    End Sub

    ''' <summary>
    ''' Acts on References.UI.activeTestData and not on anything in sender. A saved test is marked
    ''' as baseline in PdO at once and then queued for sync. An unsaved test only gets m_isBaseline
    ''' set to 1 on its com object, and nothing is written to PdO here. Exceptions are rethrown to
    ''' the event's caller.
    ''' </summary>
    Overridable Sub formControlSetAsBaseline_Click(sender As Object, e As EventArgs)
        Try
            Dim atd As Object = Me.References.UI.activeTestData

            'If the test is saved, set it as baseline now; otherwise mark ActiveTestData
            If atd.com.m_IsTestSaved = True Then
                ' The final True argument marks as baseline the test identified by test type,
                ' site, asset, section and GMT test time.
                Me.References.Pdo.editTestBaseline(atd.com.m_TestTypeId, atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, atd.com.m_BelmemexAssetSectionId, atd.com.m_GMTTestDateTime, True)
                ' Queuing runs only after the PdO update returns, so a failed update throws before
                ' any sync task is created.
                Me.addToBaselineEACTaskQueue(atd.com.m_AssetUUID)
            Else
                atd.com.m_isBaseline = 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' if the control is a 'frmanalog'that needs to synchronized
    ''' then collect and store the asset_uuid.
    ''' </summary>
    ''' <param name="asset_uuid"></param>
    ''' <remarks></remarks>
    Private Sub addToBaselineEACTaskQueue(asset_uuid As String)
        ' Looks up the segment's first EAM and that EAM's first EAC, then writes one new EAC task
        ' row asking for the asset's baselines to be down-synced.
        Dim eam_uuid As String = ""
        Dim eac_uuid As String = ""
        Dim task_uuid As String = ""
        Dim ds As New DataSet
        Dim eam_ds As New DataSet
        Dim timestamp As String = ""
        Dim baselineJsonMessage As String = ""
        Dim asset_baseline_uuid As String = ""
        ' The task id is generated once per call, so each call queues a distinct task, even for
        ' the same asset.
        Dim task_uuid_guid As Guid = Guid.NewGuid()

        Try

            ' Both gmt_request_time and gmt_last_updated receive this one UTC value, formatted by
            ' General.convertTestDateTimeStandardFormat.
            Dim UTCTimeNow As Date = DateTime.Now.ToUniversalTime
            timestamp = General.convertTestDateTimeStandardFormat(UTCTimeNow.ToString(), 0)

            'First we need an EAM_UUID
            eam_ds = Me.PdO.getEAMOnSegment(Me.UI.activeSelection.Segment.segment_uuid)
            ' A segment with no EAM queues nothing. An EAC list with no rows throws at Rows(0),
            ' and the handler below reports it, so again nothing is queued.
            If eam_ds.Tables(0).Rows.Count > 0 Then
                ' Only the first EAM row is used when the segment returns several.
                eam_uuid = eam_ds.Tables(0).Rows(0).Item("eam_uuid").ToString()
                eam_ds = New DataSet

                'Now we need an EAC_UUID
                eam_ds = Me.PdO.getEAMOnEACList(eam_uuid)
                ' Likewise, only the first EAC row of that EAM is used.
                eac_uuid = eam_ds.Tables(0).Rows(0).Item("eac_UUID").ToString()

                ' Apart from spacing, an asset_uuid of A1 gives
                ' {"downsyncAssetBaselines":{"dataArea":{"downsync":{},"AssetBaselines":{"asset_uuid":"A1"}}}},
                ' which is stored as the task's data_value.
                baselineJsonMessage = "{  ""downsyncAssetBaselines"": {""dataArea"": {""downsync"": { },""AssetBaselines"": { ""asset_uuid"": """ + asset_uuid + """ } } } }"

                ' The task queue is fetched with only its tenth argument set to True and is used
                ' here for its table layout. Its rows are discarded, and the new row is built from
                ' the table's schema.
                ds = MyBase.PdO.getEACTaskQueue(, , , , , , , , , True, )

                'clear all data from the table
                ds.Tables(0).Rows.Clear()
                ' AcceptChanges commits the cleared table, so the row added below is the set's
                ' only row and its only pending change.
                ds.AcceptChanges()

                'Create a new row.
                Dim r As DataRow = ds.Tables(0).NewRow

                'Add the row to the table.
                r("task_uuid") = task_uuid_guid.ToString()
                ' The EAC and EAM ids come from the lookups above. The site and agent columns come
                ' from UI.activeSelection at the time of the click, not from the test data.
                r("eac_uuid") = eac_uuid
                r("eam_uuid") = eam_uuid
                r("gmt_request_time") = timestamp
                r("org_agent_site") = Me.UI.activeSelection.Agent.agent_org_site
                r("agent_uuid") = Me.UI.activeSelection.Agent.agent_uuid
                ' priority, completed, last_upd_db_id, rstat_type_code, lc_isPending and
                ' eam_action_type are written as fixed strings, the same for every baseline task
                ' this method queues.
                r("priority") = "1"
                r("completed") = "0"
                r("gmt_last_updated") = timestamp
                r("last_upd_db_site") = Me.UI.activeSelection.Segment.segment_site
                r("last_upd_db_id") = "1"
                r("rstat_type_code") = "1"
                r("lc_isPending") = "1"
                r("eam_action_type") = "1"
                r("data_value") = baselineJsonMessage

                ds.Tables(0).Rows.Add(r)

                ' The one-row set is handed to PdO.transferEACTaskQueue before
                ' sendBusSyncTaskMessage runs.
                Me.PdO.transferEACTaskQueue(ds)
                sendBusSyncTaskMessage()

            End If

        Catch ex As Exception
            ' Errors are shown as a warning and not rethrown. A baseline already set in PdO by the
            ' caller therefore stays set, with no task queued.
            MessageBox.Show(ex.Message, MultiLang.Translate("Diagnostics"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Sub sendBusSyncTaskMessage()
    End Sub

#End Region


    ''' <summary>
    ''' Removes the chart's border in place and returns the same instance, so the caller's chart on
    ''' screen also loses its border.
    ''' </summary>
    Public Function getChartForPrint(ByRef c1_chart As C1.Win.C1Chart.C1Chart) As C1.Win.C1Chart.C1Chart
        c1_chart.Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.None

        Return c1_chart
    End Function
    ''' <summary>
    ''' Builds a new FpSpread that holds a copy of only the source's active sheet, with spread
    ''' headers hidden, grid lines removed and optional header styling, for printing. Returns
    ''' Nothing if any step throws. The source grid is only read.
    ''' </summary>
    Shared Function getGridForPrint(ByRef fp_spread_source As FpSpread, has_row_header As Boolean, has_col_header As Boolean,
                                          Optional ByVal auto_resize_column_array() As Integer = Nothing) As FpSpread
        Dim fp_spreadsheet_source As SheetView = fp_spread_source.ActiveSheet
        Dim fp_spread_to As FpSpread = New FpSpread
        Dim defaultFont As Font = Nothing

        Try
            Dim row_index, col_index As Integer

            With fp_spread_to
                ' For example, a source named grdData yields a copy named pgrdData.
                .Name = "p" & fp_spread_source.Name

                Dim fp_spreadsheet_to As SheetView = New SheetView
                .Sheets.Add(fp_spreadsheet_to)
                .TabIndex = 0

                fp_spreadsheet_to.RowCount = fp_spreadsheet_source.RowCount
                fp_spreadsheet_to.ColumnCount = fp_spreadsheet_source.ColumnCount

                For row_index = 0 To fp_spreadsheet_to.RowCount - 1
                    ' DoEvents processes pending window messages between rows and cells, which
                    ' keeps the UI responsive during a long copy. It also means other event
                    ' handlers may run while the copy is only partly built.
                    Application.DoEvents()

                    For col_index = 0 To fp_spreadsheet_to.ColumnCount - 1
                        Application.DoEvents()

                        ' Column settings are copied once, during the pass over the first row, so
                        ' columns are formatted only when the sheet has at least one row.
                        If row_index = 0 Then
                            fp_spreadsheet_to.Columns(col_index).VerticalAlignment = fp_spreadsheet_source.Columns(col_index).VerticalAlignment
                            fp_spreadsheet_to.Columns(col_index).HorizontalAlignment = fp_spreadsheet_source.Columns(col_index).HorizontalAlignment
                            fp_spreadsheet_to.Columns(col_index).Visible = fp_spreadsheet_source.Columns(col_index).Visible
                            fp_spreadsheet_to.Columns(col_index).Width = fp_spreadsheet_source.Columns(col_index).Width
                        End If

                        fp_spreadsheet_to.Cells(row_index, col_index).CellType = fp_spreadsheet_source.Cells(row_index, col_index).CellType
                        fp_spreadsheet_to.Cells(row_index, col_index).ColumnSpan = fp_spreadsheet_source.Cells(row_index, col_index).ColumnSpan
                        fp_spreadsheet_to.Cells(row_index, col_index).RowSpan = fp_spreadsheet_source.Cells(row_index, col_index).RowSpan
                        fp_spreadsheet_to.Cells(row_index, col_index).BackColor = fp_spreadsheet_source.Cells(row_index, col_index).BackColor
                        fp_spreadsheet_to.Cells(row_index, col_index).Border = fp_spreadsheet_source.Cells(row_index, col_index).Border

                        'UCTEXTBOXES STORE INFORMATION DIFFERENTLY (WORK AROUND)
                        If fp_spreadsheet_source.Cells(row_index, col_index).Font IsNot Nothing Then
                            defaultFont = fp_spreadsheet_source.Cells(row_index, col_index).Font
                        ElseIf fp_spreadsheet_source.DefaultStyle.Font IsNot Nothing Then
                            defaultFont = fp_spreadsheet_source.DefaultStyle.Font
                        ElseIf Control.DefaultFont IsNot Nothing Then
                            defaultFont = Control.DefaultFont
                        End If

                        If defaultFont IsNot Nothing Then
                            fp_spreadsheet_to.Cells(row_index, col_index).Font = New Font(defaultFont.FontFamily, defaultFont.Size, defaultFont.Style)
                        End If

                        fp_spreadsheet_to.Cells(row_index, col_index).ForeColor = fp_spreadsheet_source.Cells(row_index, col_index).ForeColor
                        fp_spreadsheet_to.Cells(row_index, col_index).Tag = fp_spreadsheet_source.Cells(row_index, col_index).Tag
                        fp_spreadsheet_to.Cells(row_index, col_index).Text = fp_spreadsheet_source.Cells(row_index, col_index).Text
                        fp_spreadsheet_to.Cells(row_index, col_index).Value = fp_spreadsheet_source.Cells(row_index, col_index).Value
                        fp_spreadsheet_to.Cells(row_index, col_index).ColumnSpan = fp_spreadsheet_source.Cells(row_index, col_index).ColumnSpan
                        fp_spreadsheet_to.Cells(row_index, col_index).Value = fp_spreadsheet_source.Cells(row_index, col_index).Value
                        fp_spreadsheet_to.Cells(row_index, col_index).HorizontalAlignment = fp_spreadsheet_source.Cells(row_index, col_index).HorizontalAlignment
                        fp_spreadsheet_to.Cells(row_index, col_index).VerticalAlignment = fp_spreadsheet_source.Cells(row_index, col_index).VerticalAlignment

                        Application.DoEvents()
                    Next col_index

                    ' Row alignment, visibility and height are applied after all of that row's
                    ' cells have been copied.
                    fp_spreadsheet_to.Rows(row_index).VerticalAlignment = fp_spreadsheet_source.Rows(row_index).VerticalAlignment
                    fp_spreadsheet_to.Rows(row_index).HorizontalAlignment = fp_spreadsheet_source.Rows(row_index).HorizontalAlignment
                    fp_spreadsheet_to.Rows(row_index).Visible = fp_spreadsheet_source.Rows(row_index).Visible
                    fp_spreadsheet_to.Rows(row_index).Height = fp_spreadsheet_source.Rows(row_index).Height
                    Application.DoEvents()
                Next row_index

                ' Each listed column is set to its preferred width after all content is copied, so
                ' the width reflects the copied text. An index that fails, such as one past the
                ' last column, is skipped silently.
                If auto_resize_column_array IsNot Nothing Then
                    For Each auto_resize_col_index As Integer In auto_resize_column_array
                        Try
                            fp_spreadsheet_to.Columns(auto_resize_col_index).Width = fp_spreadsheet_to.Columns(auto_resize_col_index).GetPreferredWidth
                        Catch ex As Exception

                        End Try
                        Application.DoEvents()
                    Next auto_resize_col_index
                End If

                ' The spread's own headers are hidden; the flags below can instead style the first
                ' data column or row as a plain header.
                fp_spreadsheet_to.RowHeader.Visible = False
                fp_spreadsheet_to.ColumnHeader.Visible = False

                ' With has_row_header, every cell in column 0 loses its border and gets a white
                ' background, overriding what was copied above.
                If has_row_header Then
                    fp_spreadsheet_to.Cells(0, 0, fp_spreadsheet_to.RowCount - 1, 0).Border = New FarPoint.Win.EmptyBorder
                    fp_spreadsheet_to.Cells(0, 0, fp_spreadsheet_to.RowCount - 1, 0).BackColor = Color.White
                End If

                ' With has_col_header, row 0 gets the same treatment plus black text. When both
                ' flags are set, cell (0,0) receives both.
                If has_col_header Then
                    fp_spreadsheet_to.Cells(0, 0, 0, fp_spreadsheet_to.ColumnCount - 1).Border = New FarPoint.Win.EmptyBorder
                    fp_spreadsheet_to.Cells(0, 0, 0, fp_spreadsheet_to.ColumnCount - 1).BackColor = Color.White
                    fp_spreadsheet_to.Cells(0, 0, 0, fp_spreadsheet_to.ColumnCount - 1).ForeColor = Color.Black
                End If

                ' The copy gets a new skin that matches the source's skin except that grid lines
                ' are off.
                .ActiveSheet.ActiveSkin = GetNewSheetSkin(fp_spreadsheet_source.ActiveSkin)
                .BorderStyle = System.Windows.Forms.BorderStyle.None

                getGridForPrint = fp_spread_to
            End With
        Catch ex As Exception
            ' Any exception returns Nothing, so callers must check the result before printing.
            getGridForPrint = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the skin with every property taken from sheet_skin except grid lines, which are
    ''' forced to None. The skin passed in is not modified.
    ''' </summary>
    Private Shared Function GetNewSheetSkin(sheet_skin As SheetSkin) As SheetSkin
        Dim new_skin As SheetSkin = New SheetSkin(sheet_skin.Name, sheet_skin.BackColor, sheet_skin.CellBackColor, sheet_skin.CellForeColor, sheet_skin.GridLineColor,
                                   FarPoint.Win.Spread.GridLines.None, sheet_skin.HeaderBackColor, sheet_skin.HeaderForeColor, sheet_skin.SelectionBackColor,
                                   sheet_skin.SelectionForeColor, sheet_skin.EvenRowBackColor, sheet_skin.OddRowBackColor, sheet_skin.FlatColumnHeader,
                                   sheet_skin.FlatRowHeader, sheet_skin.HeaderFontBold, sheet_skin.ShowColumnHeader, sheet_skin.ShowRowHeader)
        Return new_skin
    End Function
    ''' <summary>
    ''' Maps a severity id to a comma-separated red,green,blue string. Ids -1, 0, 1, 5 and 10 each
    ''' have a triple; for example, 5 gives "255,255,0". Ids 2, 3 and 4, and any other id, keep the
    ''' initial empty result.
    ''' </summary>
    Public Function GetConditionCodeRGBColor(severity_id As Integer) As String
        GetConditionCodeRGBColor = ""

        Select Case severity_id
            Case Is = -1
                GetConditionCodeRGBColor = "255,255,255"
            Case Is = 0
                GetConditionCodeRGBColor = "0,255,0"
            Case Is = 1
                GetConditionCodeRGBColor = "0,128,255"
            Case Is = 5
                GetConditionCodeRGBColor = "255,255,0"
            Case Is = 10
                GetConditionCodeRGBColor = "255,0,0"
            Case Is = 2
            Case Is = 3
            Case Is = 4
        End Select
    End Function

    ''' <summary>
    ''' Uses the same mapping as GetConditionCodeRGBColor, but passes each triple through
    ''' General.convertRGBStringToInteger and returns the result as an Integer. For ids 2, 3, 4 and
    ''' any unlisted id, RGBString stays Nothing, which CInt turns into 0.
    ''' </summary>
    Public Function GetConditionCodeINTColor(severity_id As Integer) As Integer
        Dim RGBString As String

        Select Case severity_id
            Case Is = -1
                RGBString = General.convertRGBStringToInteger("255,255,255")
            Case Is = 0
                RGBString = General.convertRGBStringToInteger("0,255,0")
            Case Is = 1
                RGBString = General.convertRGBStringToInteger("0,128,255")
            Case Is = 5
                RGBString = General.convertRGBStringToInteger("255,255,0")
            Case Is = 10
                RGBString = General.convertRGBStringToInteger("255,0,0")
            Case Is = 2
            Case Is = 3
            Case Is = 4
        End Select
        Return CInt(RGBString)
    End Function
    ''' <summary>
    ''' Copies the selected row's asset, section, test type and tech class columns into a
    ''' showTestHistoryByTestTypeAndSectionInterface object. It then passes that object by name to
    ''' the AssetManager component's methodinterface. The row must contain every column read here; a
    ''' missing column or a failing call ends in the Raw Data not available message.
    ''' </summary>
    Public Sub showTestSelectionTestHistory(incoming_datarow As DataRow)
        Try
            Dim obect_ref As Object

            obect_ref = Me.UI.getComponentRef("AssetManager")
            Dim showTestHistoryByTestTypeAndSection As New showTestHistoryByTestTypeAndSectionInterface

            showTestHistoryByTestTypeAndSection.AssetOrgSite = incoming_datarow.Item("Asset_Org_Site")
            showTestHistoryByTestTypeAndSection.as_db_site = incoming_datarow.Item("as_db_site")
            showTestHistoryByTestTypeAndSection.as_db_id = incoming_datarow.Item("as_db_id")
            showTestHistoryByTestTypeAndSection.as_Type_Code = incoming_datarow.Item("as_type_code")
            showTestHistoryByTestTypeAndSection.AssetName = incoming_datarow.Item("Asset_Name")
            showTestHistoryByTestTypeAndSection.techTypeId = incoming_datarow.Item("belmemex_tech_class_id")
            showTestHistoryByTestTypeAndSection.test_type_id = incoming_datarow.Item("test_type_id")
            showTestHistoryByTestTypeAndSection.belmemex_as_sect_id = incoming_datarow.Item("belmemex_as_sect_id")
            ' asset_UUID is converted with ToString, while the other columns are assigned as they
            ' come from the row.
            showTestHistoryByTestTypeAndSection.AssetUUID = incoming_datarow.Item("asset_UUID").ToString

            obect_ref.methodinterface("showTestHistoryByTestTypeAndSectionInterface", showTestHistoryByTestTypeAndSection)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Raw Data not available"),
                          MultiLang.Translate("Component Selected"),
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Information)

            ' The full exception text is shown only when UI.isDiagnosticMode converts to True.
            If CBool(Me.UI.isDiagnosticMode) Then
                MessageBox.Show(ex.ToString,
                          MultiLang.Translate("Component Selected"),
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Error)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Follows the same flow as showTestSelectionTestHistory, but for raw data. It also resolves
    ''' the component keyed by the row's tech class id, which supplies the data method name for the
    ''' test type.
    ''' </summary>
    Public Sub showTestSelectionRawData(incoming_datarow As DataRow)
        Try
            Dim obect_ref, dia_object As Object

            obect_ref = Me.UI.getComponentRef("AssetManager")

            ' The component is looked up by the tech class id value itself, so that value must be
            ' a key getComponentRef accepts.
            dia_object = Me.UI.getComponentRef(incoming_datarow.Item("belmemex_tech_class_id"))

            ' Configuration is loaded on that component before getMethodName is asked for the
            ' "Data" method of the row's test type.
            dia_object.loadConfigEmaxXml()

            Dim showTestRawDataAT As New TestHistoryActiveSelection()

            showTestRawDataAT.AssetOrgSite = incoming_datarow.Item("Asset_Org_Site")
            showTestRawDataAT.AssetUUID = incoming_datarow.Item("asset_UUID").ToString
            showTestRawDataAT.as_db_site = incoming_datarow.Item("as_db_site")
            showTestRawDataAT.as_db_id = incoming_datarow.Item("as_db_id")
            showTestRawDataAT.as_Type_Code = incoming_datarow.Item("as_type_code")
            ' The test time comes from the row's MaxOfgmt_event column.
            showTestRawDataAT.date_time = incoming_datarow.Item("MaxOfgmt_event")
            showTestRawDataAT.belmemex_as_sect_id = incoming_datarow.Item("belmemex_as_sect_id")
            showTestRawDataAT.belmemex_as_sect_name = incoming_datarow.Item("belmemex_as_sect_name")
            showTestRawDataAT.belmemex_class_name = incoming_datarow.Item("belmemex_class_name")
            showTestRawDataAT.test_name = incoming_datarow.Item("test_name")
            showTestRawDataAT.test_type_id = incoming_datarow.Item("test_type_id")
            showTestRawDataAT.techTypeId = incoming_datarow.Item("belmemex_tech_class_id")
            showTestRawDataAT.dataMethodCall = dia_object.getMethodName("Data", incoming_datarow.Item("test_type_id"))

            obect_ref.methodinterface("showTestRawData", showTestRawDataAT)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Raw Data not available"),
                          MultiLang.Translate("Component Selected"),
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Information)

            If CBool(Me.UI.isDiagnosticMode) Then
                MessageBox.Show(ex.ToString,
                          MultiLang.Translate("Component Selected"),
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Error)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Passes the references and the tracking option straight to BelmemexForm.
    ''' </summary>
    Public Sub New(ByRef ref_objects As ReferenceObjects,
                   Optional use_form_tracking As Boolean = True)
        ' use_form_tracking defaults to True when the caller omits it.
        MyBase.New(ref_objects, use_form_tracking)
    End Sub
End Class
End Namespace
