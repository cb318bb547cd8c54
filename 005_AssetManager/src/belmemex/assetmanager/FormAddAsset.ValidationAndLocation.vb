' Validates the add-asset form's fields, moves focus to the first editable field, finds and
' updates name-plate textboxes, and sets the new asset's destination segment from the current tree
' selection. Every helper finds its controls by walking each TabPage in TabControl1 and reading
' the control's Tag late-bound, which Option Strict Off allows. UpdateLocation and
' UpdateLocationFromAsset fill the shared fields _segmentUUID, _segmentSite, _segmentTypeCode and
' _segmentName, then show the name in the textbox whose tag field is "asset_org_site".
' UpdateLocation also rebuilds the drive tab from that segment, and doing so sets the asset class
' and type combo boxes.
Option Strict Off
Imports AssetManager.belmemex.bll.Utility
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormAddAsset
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Returns True only when no tab page holds a failing control. The first failure switches to
    ''' its tab, shows a message, focuses the control and returns False. A textbox fails when
    ''' required and empty. A combo box fails when required, with no selected item (Nothing or
    ''' DBNull) and no typed text. A required checkbox fails when it is checked.
    ''' </summary>
    Private Function CheckRequired() As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Tabs and their controls are visited in Controls collection order, so that order
            ' decides which failing field is reported first.
            For Each newTab As TabPage In TabControl1.Controls
                For Each ctl As Object In newTab.Controls
                    If TypeOf ctl Is TextBox Then
                        ' Tag is read late-bound, so a control whose Tag lacks a required member
                        ' throws; the Catch reports it and returns False.
                        If ctl.Tag.required = True And ctl.Text = "" Then
                            TabControl1.SelectedTab = newTab
                            ' The cursor is reset before the modal message box so it does not show
                            ' a wait cursor; Finally resets it again on every exit path.
                            Cursor.Current = Cursors.Default
                            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please fill out all required fields."), Global.belmemex.util.MultiLang.Translate("Required Field"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ctl.Focus()
                            Return False
                        End If
                    ElseIf TypeOf ctl Is ComboBox Then
                        ' A combo box still passes with nothing selected if the user typed text
                        ' into it.
                        If ctl.Tag.required = True And (ctl.SelectedItem Is DBNull.Value Or ctl.SelectedItem Is Nothing) Then
                            If ctl.Text = "" Then
                                TabControl1.SelectedTab = newTab
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please fill out all required fields."), Global.belmemex.util.MultiLang.Translate("Required Field"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ctl.Focus()
                                Return False
                            End If
                        End If
                    ElseIf TypeOf ctl Is CheckBox Then
                        If ctl.Tag.required = True Then
                            ' For a required checkbox, being checked is the failing state, and it
                            ' gets its own destination message.
                            If ctl.Checked Then
                                TabControl1.SelectedTab = newTab
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please make final selection on destination."), Global.belmemex.util.MultiLang.Translate("Location"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ctl.Focus()
                                Return False
                            End If
                        End If
                    End If
                Next ctl
            Next newTab
            Return True
        Catch ex As Exception
            DisplayError(ex, "")
            Return False
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Focuses the first control on the selected tab whose tag marks it updateable; textboxes also
    ''' get their text selected. It does nothing until _tabsInitialized is set.
    ''' </summary>
    Private Sub HighlightFirstEditable()
        ' in this sub we need to:
        '= set focus to the first editable field on the active tabpage
        If Not _tabsInitialized Then Return

        Dim tab As TabPage
        tab = TabControl1.SelectedTab
        If Not tab Is Nothing Then
            For Each ctl As Object In tab.Controls
                If TypeOf ctl Is TextBox Then
                    If ctl.Tag.updateable = True Then
                        ctl.Focus()
                        ctl.SelectAll()
                        Exit For
                    End If
                ElseIf TypeOf ctl Is ComboBox Then
                    If ctl.Tag.updateable = True Then
                        ctl.Focus()
                        Exit For
                    End If
                End If
            Next ctl
        End If
    End Sub
    ''' <summary>
    ''' Returns the textbox whose NamePlateTag row comes from table "asset_num_tmp" and matches all
    ''' three key columns, or Nothing if none matches or an error occurs.
    ''' </summary>
    Private Function FindNumTextBox(ByVal an_db_site As String, ByVal an_db_id As Integer, ByVal an_type_code As Integer) As TextBox
        Try
            For Each newTab As TabPage In TabControl1.Controls
                For Each ctl As Object In newTab.Controls
                    If TypeOf ctl Is TextBox Then
                        Dim id_tag As NamePlateTag
                        ' A textbox Tag of any other type makes this conversion throw, which ends
                        ' the whole search with Nothing.
                        id_tag = ctl.tag
                        If id_tag.row IsNot Nothing Then
                            If id_tag.row.Table.TableName = "asset_num_tmp" Then
                                If id_tag.row.item("an_db_site") = an_db_site And id_tag.row.item("an_db_id") = an_db_id And id_tag.row.item("an_type_code") = an_type_code Then
                                    Return ctl
                                End If
                            End If
                        End If
                    End If
                Next ctl
            Next newTab
            Return Nothing
        Catch ex As Exception
            DisplayError(ex, "")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Rounds the value to the row's decimal_point digits and writes it to both the row column and
    ''' the textbox only when it falls within min_value..max_value inclusive. Out-of-range values
    ''' change nothing and raise no message.
    ''' </summary>
    Private Sub UpdateCalculatedNamePlateField(ByVal control_ptr As TextBox, ByVal new_val As Single)
        Dim id_tag As NamePlateTag
        Dim field As String
        Dim decimal_point As Integer
        Dim min_val As Single
        Dim max_val As Single

        If control_ptr Is Nothing Then Return

        id_tag = control_ptr.Tag
        field = id_tag.field

        ' There is no Try here, so a missing column or a decimal_point outside 0 to 15, which
        ' Math.Round rejects, throws to the caller.
        decimal_point = id_tag.row.item("decimal_point")
        min_val = id_tag.row.item("min_value")
        max_val = id_tag.row.item("max_value")

        ' Math.Round defaults to banker's rounding, rounding ties to the even digit. For example,
        ' 12.3456 with decimal_point 2 becomes 12.35, and 2.5 with decimal_point 0 becomes 2. With
        ' min 0 and max 10, the value 12.35 would then be dropped at the range check.
        Dim rounded_val As Single = CSng(System.Math.Round(CDbl(new_val), decimal_point))

        If rounded_val >= min_val And rounded_val <= max_val Then
            id_tag.row.Item(field) = rounded_val
            ' Under Option Strict Off the Single becomes text through an implicit,
            ' culture-dependent conversion.
            control_ptr.Text = rounded_val
        End If

    End Sub

    ''' <summary>
    ''' Checks the create-asset right first. Then, only when _slctNewLoc is set, it takes the
    ''' segment from the selected tree node, updates the location textbox and its tooltip, and
    ''' refreshes drive data. Node types other than segment, asset and site leave the segment fields
    ''' as they were.
    ''' </summary>
    Public Sub UpdateLocation()
        Try
            If UI.ActiveSelection.agentrights.checkRights(agentRightsEnum.CreateAsset) = False Then
                InformUser.ProgramError("Not authorized to create new assets for this site.", MultiLang.Translate("Not Authorized"))
                Return
            End If
            If _slctNewLoc Then
                Select Case UI.ActiveSelection.nodetype.ToString
                    Case "segment"
                        _segmentTypeCode = UI.ActiveSelection.segment.sg_type_code
                        _segmentName = UI.ActiveSelection.segment.name
                        _segmentUUID = UI.ActiveSelection.segment.segment_uuid
                        _segmentSite = UI.ActiveSelection.segment.segment_site
                    Case "asset"
                        ' This branch does not change _segmentName, so the textbox keeps the name
                        ' set earlier.
                        _segmentUUID = ActiveAsset.asset_segment_uuid
                        _segmentSite = ActiveAsset.asset_segmentsite
                        _segmentTypeCode = GetSegmentTypeCode(_segmentSite, _segmentUUID)
                    Case "site"
                        _segmentSite = References.ActiveSelection.site.site_code
                        Dim topLevelSegSegUUID As String = getSiteVirtualSegment(PdO, _segmentSite)
                        Dim ds As DataSet = PdO.getSiteAssetAndSegment()
                        ' Only child rows of type 'S' under the site's virtual top-level segment
                        ' match. The first match is used.
                        Dim foundRows As DataRow() = ds.Tables("as_and_sg_child").Select("type='S' and parent_uuid='" & topLevelSegSegUUID & "'")
                        If (foundRows.Length > 0) Then
                            _segmentName = CStr(foundRows(0).Item("user_tag_ident"))
                            _segmentUUID = CStr(foundRows(0).Item("child_id"))
                            ' Both site branches set the type code to 1.
                            _segmentTypeCode = 1
                        Else
                            ' If the site has no child segment yet, one is created from the
                            ' segment template. The three FillOut helpers run before
                            ' createSegment, and the new key is read from the "keys" table that
                            ' createSegment fills.
                            Dim keysDs As DataSet = New DataSet
                            Dim segTemplate As DataSet = PdO.getSegmentTemplate
                            FillOutSegment(segTemplate)
                            FillOutSegmentChild(segTemplate, topLevelSegSegUUID)
                            FillOutSegmentOnSite(segTemplate)
                            Dim segmentCreated As Boolean = PdO.createSegment(segTemplate, keysDs, UI.activeSelection.site.site_code)

                            _segmentName = "Local Assets"
                            _segmentUUID = keysDs.Tables("keys").Rows(0).Item("value")
                            _segmentTypeCode = 1
                        End If

                End Select

                Dim tab As TabPage
                Dim ctl As Object
                ' Only the first textbox bound to "asset_org_site" is updated. The GoTo leaves
                ' both loops, so drive info is refreshed only if that textbox exists.
                For Each tab In TabControl1.Controls
                    For Each ctl In tab.Controls
                        If TypeOf ctl Is TextBox Then
                            If ctl.Tag.field = "asset_org_site" Then
                                ' RemoveAll clears every tooltip held by _tooltip1, not only this
                                ' textbox's tooltip.
                                _tooltip1.RemoveAll()
                                If UI.RunningInSimplified Then
                                    _tooltip1.SetToolTip(ctl, Global.belmemex.util.General.GetDisplayNewAssetsSegmentPath(PdO, _segmentSite, _segmentUUID, _segmentName, _newAssetSegmentUUID, _isNewFolderNeeded, 200))
                                Else
                                    _tooltip1.SetToolTip(ctl, Global.belmemex.util.General.GetDisplayPathIncludingSegment(PdO, _segmentSite, _segmentUUID, _segmentName))
                                End If
                                ctl.Text = _segmentName
                                updateDriveInfoBasedOnSegmentLocation()
                                GoTo exit_for
                            End If
                        End If
                    Next ctl
                Next tab
exit_for:
            End If

        Catch ex As Exception
            DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error Updating Location"), MultiLang.Translate("Add Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless the asset type supports drives. It reloads drive-on-segment data for
    ''' _segmentUUID, clears the drive tab and syncs the class and type combos. It then rebuilds the
    ''' drive tab from the segment's drive row when that row's type id equals the form's asset type,
    ''' checking _driverCB; otherwise it uses the template's "drive_on_asset" table.
    ''' </summary>
    Private Sub updateDriveInfoBasedOnSegmentLocation()
        Try
            If Not _belmemexAssetTypeHasDriveOption Then Return
            Dim useDriveOnSegmentDataFlag As Boolean = False
            setDriveOnSegmentDataSet(_segmentUUID)
            clearDriveTabContent()
            setAssetClassAndTypeComboBoxBasedOnSegmentLocation()
            If _driveOnSegmentDS IsNot Nothing Then
                ' Only the first row is read; an empty table throws, which is reported below as a
                ' location error.
                With _driveOnSegmentDS.Tables(0).Rows(0)
                    If Me._belmemexAssetTypeID = .Item("belmemex_as_type_id").ToString() Then
                        useDriveOnSegmentDataFlag = True
                    End If
                End With
            End If
            If useDriveOnSegmentDataFlag Then
                AddDriveTab(_driveOnSegmentDS.Tables(0), False, Me._belmemexAssetTypeID)
                _driverCB.Checked = True
            Else
                AddDriveTab(Me._dsAssetTemplate.Tables("drive_on_asset"), True, Me._belmemexAssetTypeID)
            End If
        Catch ex As Exception
            DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error Updating Location"), MultiLang.Translate("Add Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Both combos start enabled. When segment drive data exists, they are locked to the class and
    ''' type named in its first row. If no item matches, the current selection stays but the combos
    ''' remain disabled.
    ''' </summary>
    Private Sub setAssetClassAndTypeComboBoxBasedOnSegmentLocation()
        cboAssetClass.Enabled = True
        cboAssetType.Enabled = True
        If _driveOnSegmentDS IsNot Nothing Then
            With _driveOnSegmentDS.Tables(0).Rows(0)
                cboAssetClass.Enabled = False
                cboAssetType.Enabled = False
                For i As Integer = 0 To cboAssetClass.Items.Count - 1
                    Dim class_ID As String = CStr(cboAssetClass.Items(i).Tag)
                    If class_ID = .Item("belmemex_as_class_id").ToString().Trim() Then
                        cboAssetClass.SelectedIndex = i
                        Exit For
                    End If
                Next
                For j As Integer = 0 To cboAssetType.Items.Count - 1
                    Dim belmemex_as_type As AsType = cboAssetType.Items(j).Tag
                    If belmemex_as_type.belmemex_as_type_id = .Item("belmemex_as_type_id").ToString().Trim() Then
                        cboAssetType.SelectedIndex = j
                        Exit For
                    End If
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' Sets the segment from ActiveAsset with no rights check and no drive refresh, then updates
    ''' the location textbox and its tooltip. The tooltip path is computed once, before the search.
    ''' </summary>
    Public Sub UpdateLocationFromAsset()
        Try
            If _slctNewLoc Then
                _segmentUUID = ActiveAsset.asset_segment_uuid
                _segmentSite = ActiveAsset.asset_segmentsite
                _segmentTypeCode = GetSegmentTypeCode(_segmentSite, _segmentUUID)

                Dim tempName As String
                ' _segmentName is not set here, so both the path and the textbox use the name held
                ' before this call.
                tempName = General.GetDisplayPathIncludingSegment(PdO, _segmentSite, _segmentUUID, _segmentName)

                Dim tab As TabPage
                Dim ctl As Object
                For Each tab In TabControl1.Controls
                    For Each ctl In tab.Controls
                        If TypeOf ctl Is TextBox Then
                            If ctl.Tag.field = "asset_org_site" Then
                                ctl.Text = _segmentName
                                _tooltip1.RemoveAll()
                                _tooltip1.SetToolTip(ctl, tempName)
                                GoTo reset_tbox
                            End If
                        End If
                    Next ctl
                Next tab
reset_tbox:
            End If
        Catch ex As Exception
            DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error Updating Location"), MultiLang.Translate("Add Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the segment by UUID alone and returns sg_type_code from the first row of the
    ''' "segment" table. No rows throws to the caller's Catch.
    ''' </summary>
    Private Function GetSegmentTypeCode(ByVal segment_site As String, ByVal segment_uuid As String) As Integer
        Dim ds As DataSet = PdO.getSegment(segment_uuid)
        Return CInt(ds.Tables("segment").Rows(0).Item("sg_type_code"))
    End Function

End Class
End Namespace
