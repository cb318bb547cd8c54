' Builds and runs the EAM link section of the segment editing form: a link checkbox, an asset type
' combo, an EAM combo and an asset assignment combo, stacked 30 pixels apart on a tab page.
' setupEAMSection reads the segment's connection info to choose the preselected asset type and
' decide whether it is locked. It then fills the EAM combo through buildEamCBItems and, when an
' EAM is already attached, the assignment combo through buildChannelAssetAssignmentsCB. Choosing
' an asset type refills the EAM list, and choosing a different EAM refills the assignment list.
' The methods share form fields such as _segmentUUID, _segmentHasEAMAttached,
' _selectedEAMBelmeMexAssetTypeID and the combo references, and user changes set _dataChanged
' unless _initializing is true.
Imports AssetManager.UserInterface
Imports AssetManager.belmemexInterface
Imports ScottPlot.Statistics
Imports System.Math
Imports Newtonsoft.Json
Imports System.Runtime.CompilerServices
Imports AssetManager.belmemex.assetmanager

Namespace belmemex.assetmanager
Partial Public Class FormEditSegment
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Adds the section's controls starting at row_position and wires their handlers. Each section
    ''' sits in its own Try with an empty Catch, so a failure in one section still lets the later
    ''' ones be added.
    ''' </summary>
    Private Sub setupEAMSection(ByRef tab_page As TabPage, ByVal row_position As Integer)
        Dim eamDS As New DataSet
        Dim assetTypeDS As New DataSet
        Dim eamCBL As New ComboBox
        Dim assetTypeCBL As New ComboBox
        Dim assetAssignmentCBL As New ComboBox
        Dim assetTypeRow As DataRow()
        ' Row index in the asset type list whose id equals asID, or -1 when nothing matches.
        Dim selectedIndex As Integer = -1
        ' Default assignment value, kept unless the channel row supplies one.
        Dim selectedAssetAssignment = "1"
        Dim asID As String = ""
        ' Set whenever the asset type is decided by the schedule, the drive or the asset; it
        ' disables the asset type combo.
        Dim fixedValue As Boolean = False
        'setup eam on segment surface
        Try
            eamDS = PdO.getSegmentConnectionInfo(_segmentUUID, , , False)
            ' With several connection rows and a first row whose multi_mode is not "3", the loop
            ' only logs differing schedules, and the method then returns before any control is
            ' built, whether or not the schedules differ.
            If eamDS.Tables(0).Rows.Count > 1 Then
                If Not eamDS.Tables(0).Rows(0).Item("multi_mode").ToString = "3" Then
                    ' look for duplicated entries to avoid segments being connected to multiple schdules
                    Dim scheduleUUID As String = ""
                    For Each row As DataRow In eamDS.Tables(0).Rows
                        If scheduleUUID = "" Then
                            scheduleUUID = row.Item("sched_config_uuid").ToString
                        ElseIf scheduleUUID <> row.Item("sched_config_uuid").ToString Then
                            Debug.WriteLine("Segment has multiple Schedules")
                            Exit For
                        End If
                    Next
                    ' We do not process the records any further
                    Exit Sub
                End If
            End If
            If eamDS.Tables(0).Rows.Count > 0 Then
                ' The asset type id is resolved in order of precedence: channel, then schedule
                ' segment, then segment drive, then asset. For example, a channel type "A" with a
                ' drive type "B" ends as "B" and locked.
                If Not eamDS.Tables(0).Rows(0).Item("channel_belmemex_as_type_id") Is DBNull.Value Then
                    If Not String.IsNullOrEmpty(eamDS.Tables(0).Rows(0).Item("channel_belmemex_as_type_id").ToString) Then
                        asID = eamDS.Tables(0).Rows(0).Item("channel_belmemex_as_type_id").ToString()
                        _selectedEAMBelmeMexAssetTypeID = asID
                        selectedAssetAssignment = eamDS.Tables(0).Rows(0).Item("channel_on_seg_asset_assignment").ToString()
                        ' get channel UUID
                        _channelUUID = eamDS.Tables(0).Rows(0).Item("channel_UUID").ToString
                    End If
                End If
                If Not eamDS.Tables(0).Rows(0).Item("eam_sched_seg_belmemex_as_type_id") Is DBNull.Value Then
                    If Not String.IsNullOrEmpty(eamDS.Tables(0).Rows(0).Item("eam_sched_seg_belmemex_as_type_id").ToString) Then
                        'test the status of the multimode attribute
                        Select Case eamDS.Tables(0).Rows(0).Item("eam_sched_segment_multi_mode").ToString
                            ' Multi mode "1" replaces the channel's type with the schedule
                            ' segment's type and locks it.
                            Case "1"
                                asID = eamDS.Tables(0).Rows(0).Item("eam_sched_seg_belmemex_as_type_id").ToString()
                                _selectedEAMBelmeMexAssetTypeID = asID
                                fixedValue = True
                            Case "3"
                                ' for multi mode we use the Asset Type on the segment.
                                If Not asID = "" Then  ' If it is in drive assume that nothing can be changed on the segment
                                    fixedValue = True
                                End If
                        End Select
                    End If
                End If
                If Not eamDS.Tables(0).Rows(0).Item("segment_drive_belmemex_as_type_id") Is DBNull.Value Then
                    If Not String.IsNullOrEmpty(eamDS.Tables(0).Rows(0).Item("segment_drive_belmemex_as_type_id").ToString) Then
                        asID = eamDS.Tables(0).Rows(0).Item("segment_drive_belmemex_as_type_id").ToString()
                        _selectedEAMBelmeMexAssetTypeID = asID
                        fixedValue = True
                    End If
                End If
                ' The asset's own type is a fallback, used only when no earlier source gave an id.
                If asID = "" Then
                    If Not eamDS.Tables(0).Rows(0).Item("asset_belmemex_as_type_id") Is DBNull.Value Then
                        If Not String.IsNullOrEmpty(eamDS.Tables(0).Rows(0).Item("asset_belmemex_as_type_id").ToString) Then
                            asID = eamDS.Tables(0).Rows(0).Item("asset_belmemex_as_type_id").ToString()
                            _selectedEAMBelmeMexAssetTypeID = asID
                            fixedValue = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        ' Configure the Eam Availability checkbox
        Dim cb As New CheckBox
        cb.Text = Global.belmemex.util.MultiLang.Translate("Link Segment to PdMAEYE")
        cb.Location = New Point(30, row_position)
        cb.Size = New Size(180, 16)
        cb.Checked = False
        ' Reads _segmentHasEAMAttached as it stood before this method; buildEamCBItems refreshes
        ' it further down.
        If _segmentHasEAMAttached Then
            cb.Checked = True
        End If
        AddHandler cb.CheckedChanged, AddressOf eamCheckBox_CheckedChanged
        _eamCheckBox = cb
        tab_page.Controls.Add(cb)

        ' Each later row sits 30 pixels below the one before.
        Dim rowPos As Integer = row_position + 30

        ' setup selection of possible EAM's
        Try
            Dim lbl As New Label()
            lbl.Text = Global.belmemex.util.MultiLang.Translate("Select PdMAEYE Asset Type : ")
            lbl.Location = New Point(30, rowPos)
            lbl.Size = New Size(180, 16)
            tab_page.Controls.Add(lbl)
            ' Passed as "1" or "0" so the asset type query can tell drive segments from others.
            Dim isDrive As String = "0"
            If _segmentHasDrive Then
                isDrive = "1"
            End If
            assetTypeDS = PdO.getAvailableChannelConfigAssetTypes(True, isDrive)
            selectedIndex = -1
            assetTypeCBL.DropDownStyle = ComboBoxStyle.DropDownList
            For i = 0 To assetTypeDS.Tables(0).Rows.Count - 1
                Dim item As New assetTypeCBItem(assetTypeDS.Tables(0).Rows(i).Item("name").ToString, assetTypeDS.Tables(0).Rows(i).Item("belmemex_as_type_id").ToString)
                assetTypeCBL.Items.Add(item)
                If asID = assetTypeDS.Tables(0).Rows(i).Item("belmemex_as_type_id").ToString.Trim Then
                    selectedIndex = i
                End If
            Next
            ' Any match with the resolved id locks the combo, even when no earlier source set
            ' fixedValue.
            If selectedIndex > -1 Then
                assetTypeCBL.SelectedIndex = selectedIndex
                fixedValue = True  ' Prevent user from changing AssetTypeId if drive is attached
            End If
            assetTypeCBL.Enabled = Not fixedValue  ' If is not drive yet we are free to change asset Type ID
            assetTypeCBL.Name = "assetTypeCB"
            assetTypeCBL.Location = New Point(lbl.Right + 10, rowPos)
            assetTypeCBL.Size = New Size(180, 16)
            ' The NamePlateTag with required set marks this combo as mandatory for the form's
            ' validation of tagged controls.
            assetTypeCBL.Tag = New NamePlateTag
            assetTypeCBL.Tag.required = True
            _belmemexAssetTypeCBL = assetTypeCBL
            ' The handler is attached after SelectedIndex is set, so the preselection does not
            ' trigger a reload of the EAM list.
            AddHandler assetTypeCBL.SelectedIndexChanged, AddressOf availableAssetTypeCB_SelectedIndexChanged

            tab_page.Controls.Add(assetTypeCBL)
            rowPos = rowPos + 30
        Catch exc As Exception

        End Try

        ' setup selection EAM
        Try
            Dim lbl As New Label()
            lbl.Text = Global.belmemex.util.MultiLang.Translate("Select the PdMAEYE : ")
            lbl.Location = New Point(30, rowPos)
            lbl.Size = New Size(180, 16)
            tab_page.Controls.Add(lbl)
            eamCBL.Name = "eamCB"
            eamCBL.Location = New Point(lbl.Right + 10, rowPos)
            eamCBL.Size = New Size(180, 16)
            eamCBL.Tag = New NamePlateTag
            eamCBL.Tag.required = True
            eamCBL.DropDownStyle = ComboBoxStyle.DropDownList
            _eamCBL = eamCBL

            ' Must run before the check below, because buildEamCBItems sets _segmentHasEAMAttached
            ' from the current database state.
            Call buildEamCBItems(asID)
            ' add handler just before adding it to the tab_page
            If _segmentHasEAMAttached Then
                ' An attached EAM stays fixed; without a handler, the combo never refills the
                ' assignment list.
                _eamCBL.Enabled = False
            Else
                AddHandler eamCBL.SelectedIndexChanged, AddressOf availableEAMCB_SelectedIndexChanged
            End If
            tab_page.Controls.Add(eamCBL)
            rowPos = rowPos + 30
        Catch exc As Exception

        End Try

        ' Setup Asset Assignments 
        Try
            Dim lbl As New Label()
            lbl.Text = Global.belmemex.util.MultiLang.Translate("Set PdMAEYE Asset Assignment : ")
            lbl.Location = New Point(30, rowPos)
            lbl.Size = New Size(180, 16)
            tab_page.Controls.Add(lbl)
            assetAssignmentCBL.DropDownStyle = ComboBoxStyle.DropDownList
            assetAssignmentCBL.Name = "eamAssetAssignmentCB"
            assetAssignmentCBL.Location = New Point(lbl.Right + 10, rowPos)
            assetAssignmentCBL.Size = New Size(180, 16)
            assetAssignmentCBL.Tag = New NamePlateTag
            assetAssignmentCBL.Tag.required = True
            ' Starts disabled; buildChannelAssetAssignmentsCB enables it once an EAM is known.
            assetAssignmentCBL.Enabled = False  ' When eam is not selected it makes no sense to enable this combo
            _eamAssetAssignmentCBL = assetAssignmentCBL
            If _segmentHasEAMAttached Then
                ' Only an attached EAM gets an assignment list here; otherwise the list stays
                ' empty until the user picks an EAM.
                Call buildChannelAssetAssignmentsCB(_segmentEAMUUID.ToString, asID, selectedAssetAssignment)
                _eamAssetAssignmentCBL.Enabled = False ' make it read only since we have a drive attached
            End If
            AddHandler assetAssignmentCBL.SelectedIndexChanged, AddressOf EAMAssetAssignmentCB_SelectedIndexChanged
            tab_page.Controls.Add(assetAssignmentCBL)
            rowPos = rowPos + 30
        Catch exc As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills the assignment combo with the numbers 1 to the EAM's multi_mode, drops numbers that
    ''' other segments already use, and preselects this segment's own number when asked.
    ''' </summary>
    Private Sub buildChannelAssetAssignmentsCB(eam_uuid As String, belmemex_as_type_id As String, Optional selected_asset_assignment As String = "-1")
        Dim selectedIndex As Integer = 0
        Dim eamDS As DataSet
        Dim valueList As List(Of String)
        Dim dRows As DataRow()
        ' multi_mode comes from the first assignment row; an empty result throws and leaves the
        ' combo cleared.
        Dim multimode As String = "1"

        Try
            _eamAssetAssignmentCBL.Enabled = True  'Enable it since we have at least 1 EAM connected
            _eamAssetAssignmentCBL.Items.Clear()
            belmemex_as_type_id = belmemex_as_type_id.Trim
            eamDS = PdO.getEAMAssignments(eam_uuid)
            valueList = New List(Of String)
            multimode = eamDS.Tables(0).Rows(0).Item("multi_mode").ToString
            ' The string is converted to a number for the loop bound. For example, "3" yields
            ' "1","2","3".
            For i As Integer = 0 To multimode - 1
                valueList.Add(CStr(i + 1))
            Next
            ' Now remove the assetAssignment already assigned
            dRows = eamDS.Tables(0).Select("segment_uuid <> '" & _segmentUUID & "'")
            If dRows.Length > 0 Then
                For i = 0 To dRows.Length - 1
                    Dim value As String = dRows(i)("channel_on_seg_asset_assignment").ToString
                    If valueList.Contains(value) Then
                        valueList.Remove(value)
                    End If
                Next
            End If
            ' process channels attached
            dRows = eamDS.Tables(0).Select("segment_uuid = '" & _segmentUUID & "'")
            If dRows.Length > 0 Then
                ' Only whether selected_asset_assignment differs from "-1" matters; the number
                ' itself comes from this segment's own row.
                If selected_asset_assignment <> "-1" Then
                    selectedIndex = CInt(dRows(0).Item("channel_on_seg_asset_assignment").ToString)
                End If
            End If


            ' Turns the assignment number into a list position. With the list "1","3" and own
            ' number 3, the match at j=1 gives index 1. Without an own number, selectedIndex stays
            ' 0 and the first item is chosen.
            For j = 0 To valueList.Count - 1
                _eamAssetAssignmentCBL.Items.Add(valueList(j))
                If CDbl(valueList(j)) = selectedIndex Then
                    selectedIndex = j
                End If
            Next


            If _eamAssetAssignmentCBL.Items.Count > 0 Then
                _eamAssetAssignmentCBL.SelectedIndex = selectedIndex
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Warns only once per form, and only when an attached EAM is being unchecked; _informedUser
    ''' suppresses later warnings.
    ''' </summary>
    Private Sub eamCheckBox_CheckedChanged(sender As Object, e As EventArgs)
        If _segmentHasEAMAttached Then
            Dim cb As CheckBox = sender
            If Not cb.Checked And Not _informedUser Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Unchecking this will unlink the PdMAEYE from this Segment"), Global.belmemex.util.MultiLang.Translate("PdMAEYE unlink"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                _informedUser = True
            End If
        End If

        If Not _initializing Then
            _dataChanged = True
        End If
    End Sub

    ''' <summary>
    ''' The new type replaces _selectedEAMBelmeMexAssetTypeID, which later assignment builds also
    ''' use; the assignment combo itself is not refreshed here.
    ''' </summary>
    Private Sub availableAssetTypeCB_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            Dim cb As ComboBox = sender
            Dim atCBItem As assetTypeCBItem
            Dim valueList As List(Of String)

            atCBItem = cb.SelectedItem
            _selectedEAMBelmeMexAssetTypeID = atCBItem._belmemexAsTypeID
            ' Now update CB
            Call buildEamCBItems(_selectedEAMBelmeMexAssetTypeID)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the EAM combo from the site list. When the segment already has an EAM, only that
    ''' EAM is listed and it is locked. Otherwise EAMs are filtered by asset type, mapping mode and
    ''' free capacity.
    ''' </summary>
    Private Sub buildEamCBItems(belmemex_as_type_id As String)
        Dim selectedIndex As Integer = -1
        Dim eamMode As String = ""
        Dim eamDS As New DataSet
        Try
            _eamCBL.Items.Clear()

            eamDS = PdO.getEAMOnSegment(_segmentUUID)
            _eamOnSiteDS = PdO.getEAMOnSiteListWithAttachedCount(, _segmentSite)
            _channepMappingDS = PdO.getTableDataList("ref_belmemex_channel_mapping")
            Dim rows As DataRow()
            If eamDS.Tables(0).Rows.Count > 0 Then
                ' These flags are written to the form and to the shared UI selection, so other
                ' code sees the refreshed attachment state.
                _segmentHasEAMAttached = True
                _segmentEAMUUID = Guid.Parse(eamDS.Tables(0).Rows(0).Item("eam_UUID").ToString)
                UI.activeselection.segment.hasEAMAttached = True
                UI.activeselection.segment.eamUUID = _segmentEAMUUID
                rows = _eamOnSiteDS.Tables(0).Select("UUID='" & _segmentEAMUUID.ToString & "'", "user_tag_ident asc")

            Else
                _segmentHasEAMAttached = False
                UI.activeselection.segment.hasEAMAttached = False
                UI.activeselection.segment.eamUUID = Guid.Empty
                ' Rows with serial_count above "1" or a nonzero status are removed from
                ' _eamOnSiteDS itself unless their status is "9", so the following Select works on
                ' the reduced table.
                rows = _eamOnSiteDS.Tables(0).Select("serial_count >'1' or eam_status<>'0'", "user_tag_ident asc")
                For Each row As DataRow In rows
                    System.Windows.Forms.Application.DoEvents()
                    If row("eam_status") <> "9" Then
                        _eamOnSiteDS.Tables(0).Rows.Remove(row)
                    End If
                    Application.DoEvents()
                Next
                ' Proceed to filter EAM that have been already attached
                Dim criteria As String = "channel_belmemex_as_type_id='" + belmemex_as_type_id + "' or "
                If belmemex_as_type_id = "" Then
                    criteria = ""
                End If
                If belmemex_as_type_id <> "" Then
                    ' A multi_mode 3 mapping enabled for this type lets multi mode EAMs be listed
                    ' even when attached elsewhere.
                    rows = _channepMappingDS.Tables(0).Select("multi_mode=3 and enable_mapping=1 and belmemex_as_type_id='" + belmemex_as_type_id + "'")
                    If rows.Length > 0 Then
                        criteria = criteria + "multi_mode=3 or "
                    Else
                        criteria = criteria + "multi_mode=1 and "
                    End If
                Else
                    criteria = criteria + "multi_mode=3 or "
                End If
                rows = _eamOnSiteDS.Tables(0).Select(criteria + "segment_uuid is null", "user_tag_ident asc")
            End If
            Dim valueList As New List(Of String)
            For i = 0 To rows.Length - 1
                Dim row As DataRow = rows(i)
                Dim add As Boolean = False
                ' A row is added when the attached-segment count text compares below multi_mode,
                ' or when it is unattached, or when it is attached to this segment.
                If row("number_of_attached_segments").ToString() < row("multi_mode").ToString Then
                    add = True
                Else
                    If Not row("segment_uuid") Is DBNull.Value Then
                        If _segmentUUID = row("segment_uuid").ToString Then
                            add = True
                        End If
                    Else
                        add = True
                    End If
                End If
                If add Then
                    ' Duplicate serials from join rows are listed once; the first row in
                    ' user_tag_ident order wins.
                    If Not valueList.Contains(row("serial").ToString.Trim) Then
                        valueList.Add(row("serial").ToString.Trim)
                        Dim item As New eamCBItem(row("eac_UUID").ToString, row("UUID").ToString, row("user_tag_ident").ToString, row("multi_mode").ToString())
                        _eamCBL.Items.Add(item)
                        If _segmentHasEAMAttached Then
                            ' The attached EAM is selected and the combo made read only.
                            If CType(row("UUID"), Guid) = _segmentEAMUUID Then
                                selectedIndex = _eamCBL.Items.Count - 1
                                _eamCBL.Enabled = False ' make it read only since we have a eam attached
                            End If
                        End If
                    End If
                End If
                row = Nothing
            Next
            ' Setting SelectedIndex here may fire availableEAMCB_SelectedIndexChanged if that
            ' handler is already attached.
            If selectedIndex > -1 Then
                _eamCBL.SelectedIndex = selectedIndex
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Records the chosen EAM's id and multi mode. When the choice differs from the attached EAM
    ''' outside initialization, it marks the form changed and rebuilds assignments with no
    ''' preselection, so the first free number is chosen.
    ''' </summary>
    Private Sub availableEAMCB_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            Dim cb As ComboBox = sender
            Dim eamCBItem As eamCBItem
            Dim valueList As List(Of String)

            eamCBItem = cb.SelectedItem
            _selectedEAMUUID = Guid.Parse(eamCBItem._eamUUID.ToString)
            _selectedEAMMultiMode = eamCBItem._multiMode
            If Not _initializing And Not _segmentEAMUUID = _selectedEAMUUID Then
                _dataChanged = True
                buildChannelAssetAssignmentsCB(_selectedEAMUUID.ToString, _selectedEAMBelmeMexAssetTypeID)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads the segment's measurement locations into _segmentMeasLocationDS; on an exception the
    ''' field keeps its previous value.
    ''' </summary>
    Private Sub setSegmentMeasLocationDataset()
        Try

            _segmentMeasLocationDS = PdO.getSegmentMeasLocation(_segmentUUID)
        Catch ex As Exception

        End Try
    End Sub

End Class
End Namespace
