' Edits an asset's nameplate data and saves it. Combo boxes are filled from reference lists, and
' text-box edits are written straight into the DataRow held in each control's Tag.
' setNamePlateData saves the asset and drive-on-asset tables, can update test locations, then
' queues an asset-configuration task and sends a bus sync message. _nameChanged, _dataChanged and
' _newName are shared with the key handlers, which set them. setNamePlateData clears _nameChanged
' once the tree node has been refreshed.
Option Strict Off
Option Explicit On

Imports belmemex.util
Imports eacDefinitions
Imports ZenroLin

Namespace belmemex.assetmanager
Partial Public Class NamePlateTabControl
    Inherits TabControl

    ''' <summary>
    ''' Each list entry is a throwaway ComboBox used only as a holder: Text is the shown value and
    ''' Tag is the source DataRow. If the reference data is missing or has no rows, the combo box
    ''' comes back untouched.
    ''' </summary>
    Private Function setupComboBox(belmemex_np_ref_id As Integer, combo_box As ComboBox, combo_type As String, is_required As Boolean, display_value As String, data_type As String) As ComboBox
        Dim record_count As Integer
        Dim dsCombo As DataSet = _pdo.getBelmeMexReferenceDataList(belmemex_np_ref_id, False, record_count)
        Dim drCombo As DataRow
        Dim cb As ComboBox

        If dsCombo Is Nothing Then Return combo_box
        If dsCombo.Tables("np_value_list").Rows.Count < 1 Then Return combo_box

        ' Only optional fields get a blank first entry with a Nothing Tag, and it is preselected,
        ' so "no value" can be chosen.
        If Not is_required Then
            cb = New ComboBox
            cb.Text = ""
            cb.Tag = Nothing
            combo_box.Items.Add(cb)
            combo_box.SelectedIndex = 0
        End If


        combo_box.DisplayMember = "Text"

        For Each drCombo In dsCombo.Tables("np_value_list").Rows
            cb = New ComboBox
            cb.Text = MultiLang.ParseNumberToInvariantCulture(drCombo("np_value")).ToString
            cb.Tag = drCombo
            combo_box.Items.Add(cb)

            ' For "chr" types values are compared as text. Other types are compared as Single, so
            ' a display_value of "1.50" selects the item "1.5". If several items match, the last
            ' one stays selected.
            If data_type = "chr" Then
                If display_value = drCombo("np_value") Then
                    combo_box.SelectedItem = cb
                End If
            Else
                ' The empty check comes first because CSng("") would throw.
                If Not display_value = "" Then
                    If CSng(display_value) = CSng(MultiLang.ParseNumberToInvariantCulture(drCombo("np_value"))) Then
                        combo_box.SelectedItem = cb
                    End If
                End If
            End If
        Next

        ' For the editable "combo" style the stored value is shown even when no list item matched
        ' it.
        If combo_type = "combo" Then
            combo_box.Text = display_value
        End If


        Return combo_box

    End Function

    Public Sub setNamePlateData(ByVal update_test_locations As Boolean)
        Dim asset_dict As DataSet

        ' This applies only in pending mode and only when there is exactly one asset row: any
        ' lc_IsPending other than "1" is forced to "0".
        If _ui.activeSelection.appMode = AppMode.pending Then
            If (Not _assetDS Is Nothing) Then
                If _assetDS.Tables.Contains("asset") Then
                    With _assetDS.Tables("asset")
                        If .Rows.Count = 1 Then
                            If Not .Rows(0)("lc_IsPending") = "1" Then .Rows(0)("lc_IsPending") = "0"
                        End If
                    End With
                End If
            End If
        End If

        ' This must run before the copy below, so that the copy carries the current drive-on-asset
        ' values.
        setDriveOnAssetFields()

        asset_dict = New DataSet
        ' The table is copied because a DataTable can belong to only one DataSet.
        asset_dict.Tables.Add(_assetDS.Tables("drive_on_asset").Copy)
        _pdo.editAsset(_assetDS, _ui.activeSelection.site.site_code)
        _pdo.editDriveOnAsset(_assetUUIDVal, asset_dict)
        If update_test_locations Then _pdo.updateAssetTestLocations(_assetOrgSiteVal, _assetUUIDVal)

        addToAssetAAEACTaskQueue(_assetUUIDVal)

        ' The tree node is refreshed only after user_tag_ident was edited. The flag is then
        ' cleared so the next save does not repeat the refresh.
        If _nameChanged Then
            _assetInterface.UpdateTreeNode("asset", _assetUUIDVal, _assetOrgSiteVal, _asDBSiteVal, _asDBIDVal, _asTypeCodeVal)
        End If

        _nameChanged = False
    End Sub

    Private Sub addToAssetAAEACTaskQueue(ByVal asset_uuid As String)
        Dim eam_uuid As String = ""
        Dim eac_uuid As String = ""
        Dim eac_uuid_xml As String = ""
        Dim eac_list_ds As New DataSet
        Dim eam_list_ds As New DataSet
        Dim eam_dependency_ds As New DataSet
        Dim eac_required_ds As New DataSet
        Dim data_val As String = ""
        Dim dataStr As String = ""
        Dim dt As Date
        Dim gmt_request_time As String = ""
        Dim taskID As Guid = Guid.NewGuid()

        ' An exception anywhere in this block ends it with no task. A message is shown to the user,
        ' and the caller is not told.
        Try
            dt = DateTime.Now.ToUniversalTime()
            gmt_request_time = General.convertTestDateTimeStandardFormat(dt.ToString, 0)


            ' If the active segment has no EAM, nothing is queued and no sync message is sent.
            eam_list_ds = _pdo.getEAMOnSegment(_ui.activeSelection.Segment.segment_uuid)
            If eam_list_ds.Tables(0).Rows.Count > 0 Then
                eam_uuid = eam_list_ds.Tables(0).Rows(0).Item("eam_uuid").ToString
                eam_list_ds = New DataSet
                eam_list_ds = _pdo.getEAMOnEACList(eam_uuid)
                ' The first EAC row is taken without a row check. An empty list throws, and the
                ' catch below reports it.
                eac_uuid = eam_list_ds.Tables(0).Rows(0).Item("eac_UUID").ToString

                data_val = "{  " +
                            """" + "updateAssetConfiguration" + """" + ": {" +
                                """" + "dataArea" + """" + ": {" +
                                     """" + "update" + """" + ": { }," +
                                     """" + "AssetConfiguration" + """" + ": { " + """" + "asset_uuid" + """" + ": " + """" + asset_uuid + """" + " } } } }"

                ' This query is used only to get an empty table with the task-queue schema. The
                ' rows are cleared and accepted, so only the new row below is transferred.
                eac_list_ds = _pdo.getEACTaskQueue(, , , , , , , , , True, )
                eac_list_ds.Tables(0).Rows.Clear()
                eac_list_ds.AcceptChanges()


                Dim nr As DataRow = eac_list_ds.Tables(0).NewRow
                nr("task_uuid") = taskID.ToString
                nr("eac_uuid") = eac_uuid
                nr("eam_uuid") = eam_uuid
                nr("gmt_request_time") = gmt_request_time
                nr("org_agent_site") = _ui.activeSelection.Agent.agent_org_site
                nr("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
                nr("priority") = "1"
                nr("completed") = "0"
                nr("gmt_last_updated") = gmt_request_time
                nr("last_upd_db_site") = _ui.activeSelection.Segment.segment_site
                nr("last_upd_db_id") = "1"
                nr("rstat_type_code") = "1"

                nr("lc_isPending") = "1"
                nr("eam_action_type") = "0"
                nr("data_value") = data_val

                eac_list_ds.Tables(0).Rows.Add(nr)

                _pdo.transferEACTaskQueue(eac_list_ds)

                sendBusSyncTaskMessage()

            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("The asset configuration task could not be queued: ") & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A failed send is ignored without notice, so queuing a task never fails because of the bus.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage()

        Dim bod_msg As New bodInterface(
        "syncTaskOnly", "9.0", "1.0", CStr(_ui.activeSelection.Agent.agent_uuid),
        "", "", "", "", "", """message"" : ""sync status""", False)
        Try

            _ui.references.AzureBus.SendMessage(bod_msg.getJsonString)

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Runs on every key release, so the row always holds the box's current text. Clearing the box
    ''' stores DBNull, and the row is marked pending (2) or not (0) according to the app mode.
    ''' </summary>
    Private Sub TextBoxAsset_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim new_val As String = CStr(sender.Text)
        Dim r As DataRow = sender.Tag.row
        Dim field_name As String = CStr(sender.Tag.field)
        Dim orig_val As String

        ' Read-only boxes stop here, before the row or the change flags are touched.
        If sender.ReadOnly Then Return
        If r(field_name) Is DBNull.Value Then
            orig_val = ""
        Else
            orig_val = CStr(r(field_name))
        End If

        If new_val = "" Then
            r(field_name) = DBNull.Value
        Else
            r(field_name) = new_val
        End If
        If _ui.activeSelection.appMode = AppMode.pending Then
            r("lc_IsPending") = 2
        Else
            r("lc_IsPending") = 0
        End If


        ' The name field sets a separate flag, so that saving can refresh the tree node.
        If field_name = "user_tag_ident" Then
            _nameChanged = True
            _newName = new_val
        Else
            _dataChanged = True
        End If
    End Sub

    Private Sub TextBoxAsset_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim tag As NamePlateTag = sender.tag

        ' Criticality stops accepting characters once the text is 4 long. Backspace is always let
        ' through.
        If tag.field.ToLower = "criticality" Then
            If (sender.text.length >= 4 And e.KeyChar <> ChrW(Keys.Back)) Then
                e.Handled = True
            End If
        End If

        If tag.field.ToLower = "revision_number" Then
            ' Revision number accepts only the digits 0-9 (codes 48-57), up to 9 characters, plus
            ' backspace.
            If (sender.text.length >= 9 Or Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) And e.KeyChar <> ChrW(Keys.Back) Then
                e.Handled = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only controls placed directly on each tab page are searched. A text box is returned when its
    ''' as_num_data row matches all three keys. A TextBox whose Tag is Nothing or has no row makes
    ''' the check throw, and the catch then ends the whole search with Nothing.
    ''' </summary>
    Private Function FindNumTextBox(ByVal an_db_site As String, ByVal an_db_id As Integer, ByVal an_type_code As Integer) As TextBox

        Try
            For Each k As TabPage In Me.Controls
                For Each c In k.Controls
                    If TypeOf c Is TextBox Then
                        Dim tag As NamePlateTag = c.tag
                        If tag.row.Table.TableName = "as_num_data" Then
                            If tag.row("an_db_site") = an_db_site And tag.row("an_db_id") = an_db_id And tag.row("an_type_code") = an_type_code Then
                                Return CType(c, TextBox)
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            Return Nothing
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The value is rounded to the row's decimal_point before the range check. For example, 12.346
    ''' with 2 decimals becomes 12.35, and is stored if min_value ≤ 12.35 ≤ max_value. Out-of-range
    ''' results are dropped without notice.
    ''' </summary>
    Private Sub UpdateCalculatedNamePlateField(ByVal control_ptr As TextBox, ByVal new_val As Single)
        Dim this_tag As NamePlateTag
        Dim min_val As Single
        Dim max_val As Single
        Dim decimal_pt As Integer
        Dim field As String
        Dim rounded_new_val As Single

        If control_ptr Is Nothing Then Return

        this_tag = control_ptr.Tag
        min_val = CSng(this_tag.row("min_value"))
        max_val = CSng(this_tag.row("max_value"))
        decimal_pt = CInt(this_tag.row("decimal_point"))
        field = this_tag.field

        rounded_new_val = Math.Round(new_val, decimal_pt)

        If rounded_new_val >= min_val And rounded_new_val <= max_val Then
            ' Row and box are both updated, so the shown text matches what will be saved.
            this_tag.row(field) = rounded_new_val.ToString
            control_ptr.Text = rounded_new_val.ToString
            If _ui.activeSelection.appMode = AppMode.pending Then
                this_tag.row("lc_IsPending") = 2
            Else
                this_tag.row("lc_IsPending") = 0
            End If
            _dataChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True whenever CDbl cannot parse the text. So "12a" and "" give True, while "1e3"
    ''' gives False.
    ''' </summary>
    Private Function isThereLetter(ByVal incoming_str As String) As Boolean
        Try
            Dim i As Double = CDbl(incoming_str)
        Catch ex As Exception
            Return True
        End Try
        Return False
    End Function

End Class
End Namespace
