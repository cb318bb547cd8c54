' Prepares the add-asset form by working out which segment a new asset will be placed in, from the
' active tree selection and the app mode. When the site has no suitable segment, it creates a
' local-assets segment. With the segment known, formInitialize loads drive-on segment data, test
' location items and the channel-linked asset type, then fills the asset class combo. Helper
' routines fill template datasets: one set of rows describes a new segment, another holds the
' probes, test locations and numeric test setup data for the asset. initCboAssetTypes reads form
' fields that formInitialize sets (_driveOnSegmentDS, _belmemexAsTypeLinkedToChannel), so
' formInitialize has to run before it.
Imports AssetManager.belmemex.assetmanager.util
Imports belmemex.util
Imports belmemex.util.constants
Imports AssetManager.belmemex.util
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing
Imports AssetManager.belmemex.remoteOps.client
Imports ScottPlot.Drawing
Imports belmemex.layouts.builders.blocks.block
Imports belmemex.layouts.builders.grid
Imports belmemex.layouts.builders.report
Imports belmemex.layouts.viewers
Imports AssetManager.belmemex.assetmanager.forms.viewer
Imports belmemex.util.data.BelmeMexDataService
Imports belmemex.util.data.BelmemexFileContentService
Imports belmemex.des
Imports belmemex.util.misc.definitions

Namespace belmemex.assetmanager
Partial Public Class FormAddAsset
    Inherits Global.belmemex.util.BelmemexForm

#Region "Member Variables"
    ''' <summary>
    ''' Set from the "Messaging" component in formInitialize; it is typed Object, so any calls on it
    ''' are late bound.
    ''' </summary>
    Dim _msgCenter As Object

#End Region

#Region "Form Handlers"

    ''' <summary>
    ''' The segment fields (_segmentUUID, _segmentSite, _segmentTypeCode, _segmentName) must be
    ''' settled first, because the loading steps after the If block all key off _segmentUUID.
    ''' </summary>
    Public Sub formInitialize()
        Try
            _msgCenter = UI.getComponentRef("Messaging")
            _charting = UI.getComponentRef("Charting")

            ' These flags are cleared before initCboAssetClass runs further down, so combo
            ' handlers that read them start from a known state.
            _inAssetClassChange = False
            _inAssetTypeChange = False

            _isCopy = False
            _tabsInitialized = False

            _slctNewLoc = False

            ' In Asset_Select mode the first two branches are skipped whatever the node type, so
            ' the third branch handles it. A node type other than segment, asset or site outside
            ' that mode matches no branch and leaves the segment fields unchanged.
            If (UI.activeselection.nodetype = "segment") And (UI.activeSelection.appmode <> Global.belmemex.util.AppMode.Asset_Select) Then
                _segmentTypeCode = UI.ActiveSelection.segment.sg_type_code
                _segmentName = UI.ActiveSelection.segment.name
                _segmentUUID = UI.ActiveSelection.segment.segment_uuid
                _segmentSite = UI.ActiveSelection.segment.segment_site
            ElseIf (UI.activeselection.nodetype = "asset") And (UI.activeSelection.appmode <> Global.belmemex.util.AppMode.Asset_Select) Then 'keep segment same as of parent segment
                ' For an asset selection the new asset goes into the active asset's own segment,
                ' giving it the same parent.
                _segmentUUID = ActiveAsset.asset_segment_uuid
                _segmentSite = ActiveAsset.asset_segmentsite

                ' ActiveAsset supplies only the segment uuid and site, so the type code and name
                ' are looked up separately.
                _segmentTypeCode = getSegmentTypeCode(_segmentSite, _segmentUUID)
                _segmentName = GetSegmentName(_segmentSite, _segmentUUID)
            ElseIf (UI.activeselection.nodetype = "site") Or (UI.activeSelection.appmode = Global.belmemex.util.AppMode.Asset_Select) Then 'keep segment on site level or None 
                _segmentSite = UI.ActiveSelection.site.site_code
                ' Simplified mode gets the target segment from getDisplayNewAssetsSegmentPath,
                ' which is passed the segment fields and the new-folder flag.
                If UI.RunningInSimplified = True Then
                    'Need to create a new folder if needed.
                    getDisplayNewAssetsSegmentPath(Me.PdO, _segmentSite, _segmentUUID, _segmentName, _newAssetSegmentUUID, _isNewFolderNeeded, 200)

                    ' If the folder cannot be created, the user is told and the method returns
                    ' before the loading steps below, so the combos stay unfilled.
                    If (_isNewFolderNeeded = True) Then
                        If (createNewAssetsSegment = False) Then
                            MessageBox.Show(MultiLang.Translate("An error occurred while trying to add a new folder. Asset could not be created"), MultiLang.Translate("Could not create folder"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If
                        _isNewFolderNeeded = False
                        ' A newly created folder gets type code 1, the same code the
                        ' non-simplified branch uses for its segment.
                        _segmentTypeCode = 1
                    End If
                Else
                    ' Looks for an existing segment directly under the site's virtual segment; if
                    ' several match, the first row Select returns is reused.
                    Dim lcDS As DataSet = PdO.getSiteAssetAndSegment
                    Dim virtual_segment_uuid As String = getSiteVirtualSegment(PdO, _segmentSite)
                    Dim newds As New DataSet
                    Dim rows() As DataRow = lcDS.Tables("as_and_sg_child").Select("type='S' and parent_uuid='" & virtual_segment_uuid & "'")
                    If rows.Length > 0 Then
                        _segmentName = rows(0).Item("user_tag_ident")
                        _segmentUUID = rows(0).Item("child_id")
                        _segmentTypeCode = 1
                    Else
                        ' No segment exists yet, so a template dataset is filled with one segment
                        ' row, one child link to the virtual segment and one site link, then
                        ' passed to createSegment.
                        Dim lc_dataset As DataSet = PdO.getSegmentTemplate
                        fillOutSegment(lc_dataset)
                        fillOutSegmentChild(lc_dataset, virtual_segment_uuid)
                        fillOutSegmentOnSite(lc_dataset)

                        PdO.createSegment(lc_dataset, newds, UI.activeSelection.site.site_code)

                        ' This name matches the user_tag_ident written in FillOutSegment; the new
                        ' uuid is read from the first row of the returned "keys" table.
                        _segmentName = "Local Assets"
                        _segmentUUID = newds.Tables("keys").Rows(0).Item("value")
                        _segmentTypeCode = 1
                    End If
                End If
            End If

            setDriveOnSegmentDataSet(_segmentUUID)
            _pdmatestLocationItems = PdO.getTestLocationItemsList
            setBelmeMexAssetTypeLinkedToSegmentChannel()
            initCboAssetClass()

            ' In simplified mode, a button state built with False is applied to the control panel
            ' while this form is open.
            If UI.runningInSimplified Then
                UI.simplifiedmenucontroller.SetButtonEnabledState(New SimpleControlPanelButtonsState(False))
            End If
        Catch ex As Exception
            DisplayError(ex, "")
            ' On any initialization failure the class combo is disabled, so the user cannot start
            ' picking an asset type on a half-initialized form.
            Me.cboAssetClass.Enabled = False
            MessageBox.Show(MultiLang.Translate("Error Initializing Add Asset Form"), MultiLang.Translate("Add Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves _driveOnSegmentDS as Nothing both when the query returns no rows and when it throws;
    ''' initCboAssetTypes relies on that Nothing to tell whether the type combo should be locked.
    ''' </summary>
    Private Sub setDriveOnSegmentDataSet(segment_uuid As String)
        Try
            _driveOnSegmentDS = PdO.getDriveOnSegment(segment_uuid)
            If _driveOnSegmentDS.Tables(0).Rows.Count = 0 Then
                _driveOnSegmentDS = Nothing
            End If
        Catch ex As Exception
            _driveOnSegmentDS = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads the segment_uuid of the first row only; an empty result throws here, and the Try in
    ''' formInitialize catches it.
    ''' </summary>
    Private Function getSiteVirtualSegment(ByRef dest_pdo As Object, site_code As String) As String
        Dim ds As DataSet = dest_pdo.getSiteVirtualSegment(site_code)
        Return ds.Tables(0).Rows(0).Item("segment_uuid").ToString
    End Function

    ''' <summary>
    ''' Takes the asset type id from the first channel row; any error is swallowed, so the field
    ''' keeps whatever value it already held.
    ''' </summary>
    Private Sub setBelmeMexAssetTypeLinkedToSegmentChannel()
        Dim ds As New DataSet
        Try
            ds = PdO.getChannelInfoOnSegment(_segmentUUID)
            If ds.Tables(0).Rows.Count > 0 Then
                _belmemexAsTypeLinkedToChannel = ds.Tables(0).Rows(0).Item("belmemex_as_type_id")
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Replaces any template rows with one link row that makes the new segment a child of the
    ''' site's virtual segment, at ordering position 1.
    ''' </summary>
    Private Sub FillOutSegmentChild(ByRef new_segment_dataset As DataSet, site_virtual_uuid As String)
        new_segment_dataset.Tables("segment_children").Rows.Clear()
        Dim segment_Children As DataRow = new_segment_dataset.Tables("segment_children").NewRow
        segment_Children.Item("segment_uuid") = site_virtual_uuid
        segment_Children.Item("child_sg_site") = _segmentSite
        segment_Children.Item("ordering_seq") = 1
        segment_Children.Item("lc_top_sg") = 0
        segment_Children.Item("rstat_type_code") = 1
        segment_Children.Item("lc_ispending") = 0
        new_segment_dataset.Tables("segment_children").Rows.Add(segment_Children)
    End Sub
    ''' <summary>
    ''' Writes the single segment row for the new segment: internal name "New Assets", shown tag
    ''' "Local Assets", and segment type code 1.
    ''' </summary>
    Private Sub FillOutSegment(ByRef new_segment_dataset As DataSet)
        new_segment_dataset.Tables("q_belmemex_sg_tmp").Rows.Clear()
        Dim q_belmemex_sg_tmp As DataRow = new_segment_dataset.Tables("q_belmemex_sg_tmp").NewRow
        q_belmemex_sg_tmp.Item("sg_db_site") = BELMEMEX_SITE_CODE
        q_belmemex_sg_tmp.Item("sg_db_id") = 0
        q_belmemex_sg_tmp.Item("sg_type_code") = 1
        q_belmemex_sg_tmp.Item("segment_group_yn") = "N"
        q_belmemex_sg_tmp.Item("name") = "New Assets"
        q_belmemex_sg_tmp.Item("user_tag_ident") = "Local Assets"
        q_belmemex_sg_tmp.Item("rstat_type_code") = 1
        q_belmemex_sg_tmp.Item("severity_rank") = -1
        q_belmemex_sg_tmp.Item("lc_IsPending") = 0
        q_belmemex_sg_tmp.Item("is_virtual") = "0"
        new_segment_dataset.Tables("q_belmemex_sg_tmp").Rows.Add(q_belmemex_sg_tmp)
    End Sub
    ''' <summary>
    ''' Links the new segment to _segmentSite with one row, clearing any earlier rows first.
    ''' </summary>
    Private Sub FillOutSegmentOnSite(ByRef new_segment_dataset As DataSet)
        new_segment_dataset.Tables("q_belmemex_sg_on_site_tmp").Rows.Clear()
        Dim q_belmemex_sg_on_site_tmp As DataRow = new_segment_dataset.Tables("q_belmemex_sg_on_site_tmp").NewRow
        q_belmemex_sg_on_site_tmp.Item("site_code") = _segmentSite
        q_belmemex_sg_on_site_tmp.Item("lc_IsPending") = 0
        new_segment_dataset.Tables("q_belmemex_sg_on_site_tmp").Rows.Add(q_belmemex_sg_on_site_tmp)
    End Sub
    ''' <summary>
    ''' A uuid of "0" is treated as site level. In that case the name is the site's user_tag_ident
    ''' and the type code stays at the Integer default, so ("S1","0") sets _segmentTypeCode to 0.
    ''' Both fields are assigned only when the lookups succeed.
    ''' </summary>
    Private Sub SetSegmentTypeCodeAndName(segment_site As String, segment_uuid As String)
        Dim ds As DataSet
        Dim segmentTypeCode As Integer
        Dim segmentName As String

        Try

            If segment_uuid <> "0" Then
                ds = PdO.getSegment(segment_uuid)
                segmentName = ds.Tables("segment").Rows(0).Item("name")
                segmentTypeCode = ds.Tables("segment").Rows(0).Item("sg_type_code")
            Else
                ds = PdO.getSitesList(segment_site)
                segmentName = ds.Tables("site").Select("site_code ='" & segment_site & "'")(0).Item("user_tag_ident")
            End If
        Catch ex As Exception
            Throw ex
        End Try
        _segmentTypeCode = segmentTypeCode
        _segmentName = segmentName
    End Sub

    Private Sub FillOutTSProbes(ByVal tech_summary_dataset As DataSet)
        ' Only tech summary rows whose tech class id is '2' become probe rows; each new probe gets
        ' probe_id 0.
        Dim rows() As DataRow = tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_type").Select("belmemex_tech_class_id = '2'")
        For Each row As DataRow In rows
            Dim ts_probe As DataRow = _dsAssetTemplate.Tables("q_belmemex_ts_probe").NewRow
            ts_probe.Item("probe_id") = 0
            ts_probe.Item("test_type_id") = row.Item("test_type_id")
            ts_probe.Item("belmemex_as_sect_id") = row.Item("belmemex_as_sect_id")
            ts_probe.Item("belmemex_tech_class_id") = row.Item("belmemex_tech_class_id")
            ts_probe.Item("rstat_type_code") = 1

            ' Rows are flagged pending (1) only in DAQ_DataExplorer mode; the test location and
            ' numeric data routines follow the same rule.
            If UI.activeSelection.appMode = Global.belmemex.util.AppMode.DAQ_DataExplorer Then
                ts_probe.Item("lc_IsPending") = 1
            Else
                ts_probe.Item("lc_IsPending") = 0
            End If

            _dsAssetTemplate.Tables("q_belmemex_ts_probe").Rows.Add(ts_probe)
        Next
    End Sub

    Private Sub FillOutTestLocations(ByVal tech_summary_dataset As DataSet)
        ' Unlike FillOutTSProbes, every tech summary row is copied here, with no filter on tech
        ' class.
        For Each row As DataRow In tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_type").Rows
            Dim ts_test_loc_by_asset As DataRow = _dsAssetTemplate.Tables("q_belmemex_ts_test_locations_by_asset_id").NewRow
            ts_test_loc_by_asset.Item("test_type_id") = row.Item("test_type_id")
            ts_test_loc_by_asset.Item("belmemex_as_sect_id") = row.Item("belmemex_as_sect_id")
            ts_test_loc_by_asset.Item("belmemex_tech_class_id") = row.Item("belmemex_tech_class_id")
            If UI.activeSelection.appMode = Global.belmemex.util.AppMode.DAQ_DataExplorer Then
                ts_test_loc_by_asset.Item("lc_IsPending") = 1
            Else
                ts_test_loc_by_asset.Item("lc_IsPending") = 0
            End If
            _dsAssetTemplate.Tables("q_belmemex_ts_test_locations_by_asset_id").Rows.Add(ts_test_loc_by_asset)
        Next
        'Store them all as not assigned initially.
        Call setTestLocationNotAssigned(0)
    End Sub
    Private Sub FillOutTSNumData()
        ' Copies the global test setup values for the current _belmemexAssetTypeID into the asset
        ' template. The status and pending values are written as the strings "1"/"0", leaving
        ' conversion to the DataTable columns.
        Dim ds As DataSet = PdO.getTestSetupBelmeMexGlobal(_belmemexAssetTypeID)
        For Each row As DataRow In ds.Tables("q_belmemex_ts_data_by_belmemex_global").Rows
            Dim ts_num_data As DataRow = _dsAssetTemplate.Tables("q_belmemex_ts_num_data_by_asset").NewRow
            ts_num_data.Item("ts_id") = row.Item("ts_id")
            ts_num_data.Item("data_value") = row.Item("data_value")
            ts_num_data.Item("rstat_type_code") = 1.ToString
            If UI.activeSelection.appMode = Global.belmemex.util.AppMode.DAQ_DataExplorer Then
                ts_num_data.Item("lc_IsPending") = 1.ToString
            Else
                ts_num_data.Item("lc_IsPending") = 0.ToString
            End If

            _dsAssetTemplate.Tables("q_belmemex_ts_num_data_by_asset").Rows.Add(ts_num_data)
        Next
    End Sub

    ''' <summary>
    ''' An empty class id means no filter, because Select("") returns every row of the types table.
    ''' </summary>
    Private Sub initCboAssetTypes(Optional ByVal belmemex_as_class_id As String = "")
        Dim AsType As AsType

        cboAssetType.Items.Clear()
        cboAssetType.DisplayMember = "Text"

        Dim ds As DataSet = PdO.getBelmeMexAssetTypesList
        ' Looks up the display name of the channel-linked type, so it can be shown even when that
        ' type is filtered out of the list below.
        If _belmemexAsTypeLinkedToChannel <> "" Then
            Dim belmemexAsTypeLinkedToChannelRow() As DataRow = ds.Tables(0).Select("belmemex_as_type_id='" & _belmemexAsTypeLinkedToChannel & "'")
            If belmemexAsTypeLinkedToChannelRow.Length > 0 Then
                _belmemexAsTypeNameLinkedToChannel = belmemexAsTypeLinkedToChannelRow(0).Item("name").ToString
            End If
        End If
        cboAssettype.Enabled = True

        Dim sel_index As Integer = -1
        Dim selected_asset_type_id As String = ""
        Dim filter_str As String = ""

        ' A drive-on segment fixes the asset type: its type id is preselected and the combo is
        ' disabled. Because filter_str stays empty in that case, every type is listed whatever
        ' class was passed.
        If _driveOnSegmentDS IsNot Nothing Then
            selected_asset_type_id = _driveOnSegmentDS.Tables(0).Rows(0).Item("belmemex_as_type_id").ToString.Trim
            cboAssetType.Enabled = False
        Else
            If belmemex_as_class_id <> "" Then
                filter_str = "belmemex_as_class_id='" & belmemex_as_class_id & "'"
            End If
        End If

        Dim rows() As DataRow = ds.Tables(0).Select(filter_str)
    
        For idx As Integer = 0 To rows.Length - 1
            ' Each list entry is a ComboBox object used as a holder: DisplayMember "Text" shows
            ' its Text, and Tag carries the AsType fields taken from the row.
            Dim new_item As New ComboBox
            new_item.Text = rows(idx).Item("name")
            With AsType
                .belmemex_as_type_id = rows(idx).Item("belmemex_as_type_id")
                .As_Type_Code = rows(idx).Item("as_type_code")
                .as_db_id = rows(idx).Item("as_db_id")
                .as_db_site = rows(idx).Item("as_db_site")
            End With
            new_item.Tag = AsType
            cboAssetType.Items.Add(new_item)

            ' The item index equals idx, because items are added in row order. Without a drive-on
            ' segment, selected_asset_type_id is "", so normally nothing matches and no item is
            ' preselected.
            If selected_asset_type_id = rows(idx).Item("belmemex_as_type_id").ToString.Trim Then
                sel_index = idx
            End If
        Next
        If sel_index > -1 Then
            cboAssetType.SelectedIndex = sel_index
        End If
    End Sub
#End Region

End Class
End Namespace
