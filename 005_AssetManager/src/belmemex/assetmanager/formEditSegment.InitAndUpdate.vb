' Loads a segment into the edit form and saves it back. init reads the segment, its site, its
' EAM/EAC links and its drive flag from the active selection into form fields. It then loads the
' segment dataset, merges real-time config data into it when that is allowed, and builds the tabs.
' UpdateSegment validates and saves that shared _dsSegment, copies drive data to the asset on the
' segment, updates the EAM link, and reports the result in a message box. init must run first,
' because UpdateSegment relies on the fields it sets.
Imports AssetManager.belmemex.util
Imports belmemex.ui
Imports System.Configuration
Imports belmemex.util
Imports BELMEMEXLogger

Namespace belmemex.assetmanager
Partial Public Class FormEditSegment
    Inherits Global.belmemex.util.BelmemexForm

#Region "Variable Definitions"

#End Region

#Region "Form and Control functions"
    Public Sub init()
        Try
            ' The flag is cleared only at the end of a run with no errors; if an exception occurs,
            ' it stays True.
            _initializing = True
            _txtBoxProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
            _txtBoxProvider.Icon = My.Resources.InfoCircle
            _nameChange = False
            _dataChanged = False
            _charting = UI.getComponentRef("Charting")
            _segmentUUID = UI.activeselection.segment.segment_uuid
            _formHeight = Me.Size.Height
            ' The site comes from the asset's segment site first, then the segment's own site, and
            ' finally the selected site's code.
            If UI.ActiveSelection.asset.asset_segmentsite IsNot Nothing Then
                _segmentSite = UI.ActiveSelection.asset.asset_segmentsite
            ElseIf UI.ActiveSelection.segment.segment_site IsNot Nothing Then
                _segmentSite = UI.ActiveSelection.segment.segment_site
            Else
                _segmentSite = UI.ActiveSelection.site.site_code
            End If
            _segmentHasEAMAttached = UI.activeselection.segment.hasEAMAttached
            _segmentEAMUUID = UI.activeselection.segment.eamUUID
            _segmentHasDrive = UI.activeselection.segment.isDriveSegment
            _isSegment = UI.activeselection.segment.isSegment
            If _isSegment = True Then Me.Text = MultiLang.Translate("Edit Segment")
            Dim ds As DataSet
            ' With an EAM attached, the EAC list comes from that EAM; otherwise it comes from the
            ' site. Only the first row's eac_UUID is kept, and an empty result leaves
            ' _segmentEACUUID unchanged.
            If _segmentHasEAMAttached = True Then
                ds = PdO.getEAMOnEACList(_segmentEAMUUID.ToString)
            Else
                ds = PdO.getEACOnSiteList(, _segmentSite)
            End If
            If ds.Tables(0).Rows.Count > 0 Then _segmentEACUUID = Guid.Parse(ds.Tables(0).Rows(0)("eac_UUID").ToString.Trim)
            _dsSegment = PdO.getSegment(_segmentUUID)

            setSegmentMeasLocationDataset()

            ' The stored has_drive value can only set the drive flag to True; it never clears a
            ' True taken from the selection.
            If _dsSegment.Tables(0).Rows(0)("has_drive").ToString = "1" Then
                _segmentHasDrive = True
            End If
            setAssetOnSegmentGlobalVariables()
            If _allowJCCRTCode Then
                Dim ds_rt_config As DataSet = PdO.getSegmentRTConfigs(_segmentSite, _segmentUUID)
                ' When no RT config row exists, an empty row is added and accepted, so the merged
                ' table holds at least one row that is not marked as a pending insert.
                If ds_rt_config.Tables("segment_rt_configs").Rows.Count = 0 Then
                    Dim tmpRow = ds_rt_config.Tables("segment_rt_configs").NewRow
                    ds_rt_config.Tables("segment_rt_configs").Rows.Add(tmpRow)
                    ds_rt_config.AcceptChanges()
                End If
                _dsSegment.Merge(ds_rt_config)
                Dim ds_rtdv As DataSet = getSegmentRTDVDataset()
                _dsSegment.Merge(ds_rtdv)
            End If
            AddStaticTabs()
            ' The drive tab is added only when the drive asset list exists, and it uses the tag of
            ' that list's selected item.
            If _segmentHasDrive = True Then
                If Not _driveAssetCBL Is Nothing Then
                    Dim cmbx As dynamicCBItem = _driveAssetCBL.SelectedItem
                    AddDriveTab(cmbx._itemTag)
                End If
            End If
            _initializing = False
        Catch ex As Exception
            Debug.DisplayError(ex, "editing segment")
            ' Disabling OK and Apply stops a partly loaded dataset from being saved.
            btnOk.Enabled = False
            btnApply.Enabled = False
            MessageBox.Show(MultiLang.Translate("Error setting up edit segment"), MultiLang.Translate("Edit Segment"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Function UpdateSegment() As Boolean
        ' When nothing has changed, the call counts as a success, with no save and no message.
        If _dataChanged = False Then Return True
        If CheckRequired() = False Then Return False
        If compareFrequencyBoxRange() = False Then Return False
        ' The compatibility check runs only when drive, asset and segment flags are all set. Exit
        ' Function then returns the default False without showing a message box.
        If _segmentHasDrive And _segmentHasAsset And _isSegment Then
            Dim dsSigVal As DataSet = PdO.getSegmentConnectionInfo(_segmentUUID, , , False)
            Dim _assetUUID As String = dsSigVal.Tables(0).Rows(0)("asset_uuid").ToString
            Dim _segDriveBelmemexAsType As String = dsSigVal.Tables(0).Rows(0)("segment_drive_belmemex_as_type_id").ToString
            Dim isCompatible As Boolean = checkIfSegmentDriveFieldsAreCompatibleWithAssetFields(PdO, _segDriveBelmemexAsType, _assetUUID, _segmentUUID, _dsSegment)
            If Not isCompatible Then
                Exit Function
            End If

        End If
        Try
            ' The name in the first segment row is validated before anything is written.
            Dim val As String = _dsSegment.Tables("segment").Rows(0).Item("user_tag_ident")
            If Not stringSanitizer.IsValidString(val) Then
                MessageBox.Show(MultiLang.Translate("Name entry is invalid"), MultiLang.Translate("Invalid entry"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            ' The save uses the active selection's site code, not _segmentSite.
            Dim _updateOK As Boolean = PdO.editSegment(_dsSegment, UI.activeSelection.site.site_code)
            If Not _updateOK Then
                UpdateSegment = False
            Else
                ' Only the drive copy result decides success; the outcome of updateEAMOnSegment is
                ' not checked. The dirty flag and the Apply button are reset only when the drive
                ' copy succeeds.
                Dim _driveOK As Boolean = updateAssetOnSegmentWithSegmentDriveInfo()
                updateEAMOnSegment()
                UpdateSegment = _driveOK
                If _driveOK Then
                    _dataChanged = False
                    btnApply.Enabled = False
                End If
            End If
        Catch ex As Exception
            ' Any exception becomes False, which the error message below then reports.
            UpdateSegment = False
        End Try

        Dim msgText = ""
        Dim msgIcon = MessageBoxIcon.Error
        If UpdateSegment Then
            ' Update was successful
            msgText = MultiLang.Translate("Segment Information has been Updated")
            msgIcon = MessageBoxIcon.Information
            ' The tree node and navigator are refreshed only after a name change. Errors there are
            ' swallowed, so the success message still appears.
            If _nameChange Then
                Try
                    _assetInterface.UpdateTreeNode("segment", _segmentUUID, _segmentSite, "", "", "")
                    If clsFormRef.FormSiteNavigator IsNot Nothing Then
                        clsFormRef.FormSiteNavigator.ReloadFolderAndDisplaySegment(_segmentSite, _segmentUUID, _parentSegmentUUID)
                    End If
                Catch ex As Exception

                End Try
                _nameChange = False
            End If
        Else
            msgText = MultiLang.Translate("An Error occurred while updating the Segment Data")
        End If
        MessageBox.Show(msgText,
                        MultiLang.Translate("Edit Segment"),
                        MessageBoxButtons.OK,
                        msgIcon)
        Return UpdateSegment
    End Function
    ''' <summary>
    ''' Copies segment drive data onto the first asset on the segment, if any. Returns False only on
    ''' an exception.
    ''' </summary>
    Private Function updateAssetOnSegmentWithSegmentDriveInfo() As Boolean
        ' Starts as True, so a segment with no asset rows also counts as success.
        updateAssetOnSegmentWithSegmentDriveInfo = True
        Try
            If _segmentHasAsset And _isSegment Then
                Dim dsSigVal As New DataSet
                dsSigVal = PdO.getAssetOnSegmentTableList(_segmentSite, _segmentUUID)
                If dsSigVal.Tables(0).Rows.Count > 0 Then
                    Dim _assetUUID As String = dsSigVal.Tables(0).Rows(0)("asset_UUID").ToString
                    PdO.copySegmentDriveToAssetDrive(_segmentUUID, _assetUUID)
                End If
            End If
        Catch ex As Exception
            updateAssetOnSegmentWithSegmentDriveInfo = False
        End Try
    End Function

#End Region

End Class
End Namespace
