' Builds the two fixed tabs of the name-plate tab control (identification and manufacturer) and
' writes edits from their manufacturer combo box and date pickers back into the asset data. Each
' editor's Tag carries the target DataRow and field name, which the handlers use to store the new
' value. On every write they set lc_IsPending to 2 in EDIT mode or 0 otherwise, and they set
' _dataChanged. initializeStaticTabs reads each field's definition from _dataDefDS to decide
' whether it can be edited, and it stacks the controls 30 pixels apart. The Apply and OK buttons
' take the same enabled flag that gates editing.
Imports ScottPlot
Imports util = belmemex.util
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Newtonsoft.Json

Namespace belmemex.assetmanager
Partial Public Class NamePlateTabControl
    Inherits System.Windows.Forms.TabControl

    Private Sub ManuComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The selected item's Tag is a DataRow from the manufacturer list, and the combo's own Tag
        ' names the asset row and field. The value is copied between columns of the same name, so
        ' the source row must have a column called sField.
        Dim row As DataRow = sender.SelectedItem.Tag
        Dim rowOfDT As DataRow = sender.tag.row
        Dim sField As String = sender.tag.field
        rowOfDT(sField) = row(sField)
        ' EDIT mode marks the asset row pending with 2, and any other mode resets the flag to 0.
        ' Every handler in this file applies the same rule.
        If (_ui.activeSelection.appMode = Global.belmemex.util.AppMode.EDIT) Then
            rowOfDT("lc_IsPending") = 2
        Else
            rowOfDT("lc_IsPending") = 0
        End If

        ' Nothing here compares against the old value, so any selection change marks the control
        ' dirty.
        _dataChanged = True
    End Sub
    Private Sub onClick_ctxMenuClear(ByVal sender As Object, ByVal e As System.EventArgs)
        ' DBNull is the cleared state of this picker, and DateTimePicker_ValueChanged handles it
        ' by writing DBNull into the bound field.
        _dtpGMTReceiving.Value = DBNull.Value
    End Sub
    Private Sub DateTimePicker_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _value As Object = sender.Value

        ' The sender is late-bound. Its Tag must expose a row and a field name, as set up by
        ' addGMTReceivingToStaticTabs.
        Dim rowOfDT As DataRow = sender.Tag.row()
        Dim sField As String = sender.Tag.field
        Dim strOriginalValue As String

        If Not IsDBNull(rowOfDT.Item(sField)) Then
            strOriginalValue = rowOfDT.Item(sField)
        Else
            strOriginalValue = ""
        End If

        If (_value Is DBNull.Value) Then
            ' The write, pending flag and dirty flag are skipped when the field is already null,
            ' so clearing an empty date changes nothing.
            If Not (rowOfDT(sField) Is DBNull.Value) Then
                rowOfDT(sField) = DBNull.Value
                If (_ui.activeSelection.appMode = Global.belmemex.util.AppMode.EDIT) Then
                    rowOfDT("lc_IsPending") = 2
                Else
                    rowOfDT("lc_IsPending") = 0
                End If
                _dataChanged = True
            End If
        Else
            ' The picker shows wall-clock time, and the row stores UTC. The conversion uses either
            ' the machine's local zone or the zone the user picked by name.
            If _ui.TimeZone.UseLocal Then
                _value = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertDateTimeToUtc(_value)
            Else
                'if not local use the selected time zone
                Dim tz As TimeZoneInfo
                tz = Global.belmemex.util.BelmemexTimeZoneInformation.GetTimeZoneByName(_ui.TimeZone.tzName)
                _value = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertDateTimeToUtc(_value, tz)
            End If

            _value = Global.belmemex.util.General.convertTestDateTime(_value)
            ' Unlike the clear branch, this branch writes and marks the row dirty even when the
            ' converted value equals the stored one.
            rowOfDT(sField) = _value
            If (_ui.activeSelection.appMode = Global.belmemex.util.AppMode.EDIT) Then
                rowOfDT("lc_IsPending") = 2
            Else
                rowOfDT("lc_IsPending") = 0
            End If
            _dataChanged = True
        End If

    End Sub
    ''' <summary>
    ''' Fields are built in fixed order: identification fields at y = 30 to 180, then optional model
    ''' and MTap rows, then manufacturer fields at y = 30 to 150. The tabs are added to the control
    ''' only after they are filled.
    ''' </summary>
    Private Sub initializeStaticTabs()

        Dim elementValue As String
        Dim agPending As String = GetAssetFieldValue("lc_IsPending")
        Dim blnEnabled = True
        Dim isUpdateable As String = "true"
        Dim rows() As DataRow

        Me._tabPageIdentification = New TabPage(Global.belmemex.util.MultiLang.Translate("Identification"))
        Me._tabPageManufacturer = New System.Windows.Forms.TabPage(Global.belmemex.util.MultiLang.Translate("Manufacturer"))

        ' Editing is disabled only when the asset is not pending ("0") and the user lacks modify
        ' rights. Any other pending value, or having the right, keeps the fields enabled.
        If agPending = "0" And Not _modifyRight Then
            blnEnabled = False
        End If

        'add asset type
        rows = _dataDefDS.Tables("asset").Select("name='as_type_name'")
        elementValue = GetAssetFieldValue("belmemex_as_type_name")
        ' The field starts read-only and takes the definition's isupdateable value only when
        ' editing is enabled. For example, with blnEnabled False, a field defined as updateable
        ' still gets "false".
        isUpdateable = "false"
        If blnEnabled Then isUpdateable = rows(0)("isupdateable")
        addControlsToStaticTabs(_tabPageIdentification, isUpdateable, rows(0)("required"), "as_type_name",
                                Global.belmemex.util.MultiLang.Translate("Asset Type"), elementValue, 30, 1, 1, "as_type_name",
                                _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")
        'asset name
        rows = _dataDefDS.Tables("asset").Select("name='user_tag_ident'")
        elementValue = GetAssetFieldValue("user_tag_ident")
        isUpdateable = "false"
        If blnEnabled Then isUpdateable = rows(0)("isupdateable")
        addControlsToStaticTabs(_tabPageIdentification, isUpdateable, rows(0)("required"), "user_tag_ident",
                                Global.belmemex.util.MultiLang.Translate("Asset Name"), elementValue, 60, 1, 2, "user_tag_ident",
                                _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")
        'asset location
        rows = _dataDefDS.Tables("asset").Select("name='asset_org_site'")
        ' Location comes from the site segment rather than an asset column. It is passed as
        ' read-only and not required, whatever blnEnabled is.
        elementValue = GetSegmentName(_segmentSite, _segmentUUID)
        addControlsToStaticTabs(_tabPageIdentification, "false", "false", "asset_org_site",
                                Global.belmemex.util.MultiLang.Translate("Location"), elementValue, 90, 1, 3, "asset_org_site",
                                _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")
        'user asset id
        rows = _dataDefDS.Tables("asset").Select("name='lc_user_as_tag'")
        elementValue = GetAssetFieldValue("lc_user_as_tag")
        isUpdateable = "false"
        If blnEnabled Then isUpdateable = rows(0)("isupdateable")
        addControlsToStaticTabs(_tabPageIdentification, isUpdateable, rows(0)("required"), "lc_user_as_tag",
                                Global.belmemex.util.MultiLang.Translate("User Asset ID"), elementValue, 120, 1, 4, "lc_user_as_tag",
                                _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")
        'criticality
        rows = _dataDefDS.Tables("asset").Select("name='criticality'")
        elementValue = GetAssetFieldValue("criticality")
        isUpdateable = "false"
        If blnEnabled Then isUpdateable = rows(0)("isupdateable")
        addControlsToStaticTabs(_tabPageIdentification, isUpdateable, rows(0)("required"), "criticality",
                                Global.belmemex.util.MultiLang.Translate("Criticality"), elementValue, 150, 1, 4, "criticality",
                                _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")

        'circuit
        rows = _dataDefDS.Tables("asset").Select("name='circuit'")
        elementValue = GetAssetFieldValue("circuit")
        isUpdateable = "false"
        If blnEnabled Then isUpdateable = rows(0)("isupdateable")
        addControlsToStaticTabs(_tabPageIdentification, isUpdateable, rows(0)("required"), "circuit",
                                Global.belmemex.util.MultiLang.Translate("Circuit"), elementValue, 180, 1, 5, "circuit",
                                _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")

        ' Circuit sits at 180, so the next free slot is 210. If the model row is added, MTap moves
        ' from 210 to 240.
        Dim yValue As Integer
        yValue = 210
        'has created from model
        If _modelCreated Then

            ' Only the first model returned is shown. Its control has no field name and no bound
            ' row, so it is display-only.
            Dim dsM As DataSet = _pdo.getModelListByAsset(_assetDS)
            If dsM IsNot Nothing Then
                If dsM.Tables(0).Rows.Count > 0 Then
                    addControlsToStaticTabs(_tabPageIdentification, "false", "false", "",
                                            Global.belmemex.util.MultiLang.Translate("Created From Model"), dsM.Tables(0).Rows(0).Item("user_tag_ident"), yValue, "", "", "", Nothing, False, 1, True, "", "")
                    yValue += 30
                End If
            End If
        End If

        'lc_mtap_id
        elementValue = GetAssetFieldValue("lc_mtap_id")
        ' MTap ID is always read-only, whatever the definitions or rights say.
        addControlsToStaticTabs(_tabPageIdentification, "false", "false", "lc_mtap_id",
                                Global.belmemex.util.MultiLang.Translate("MTap ID"), elementValue, yValue, 1, 6, "lc_mtap_id",
                                _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")


        'manufacturer name
        addManuControlsToStaticTabs(_tabPageManufacturer, "lc_manu_id", Global.belmemex.util.MultiLang.Translate("Manufacturer Name"), 30, 2, 1, "lc_manu_id",
                                _assetDS.Tables("asset").Select()(0))


        'model number
        rows = _dataDefDS.Tables("asset").Select("name='model_number'")
        elementValue = GetAssetFieldValue("model_number")
        isUpdateable = "false"
        If blnEnabled Then isUpdateable = rows(0)("isupdateable")
        addControlsToStaticTabs(_tabPageManufacturer, isUpdateable, rows(0)("required"), "model_number",
                                Global.belmemex.util.MultiLang.Translate("Manufacturer Model Number"), elementValue, 60, 2, 2, "model_number",
                                _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")

        'revision number
        rows = _dataDefDS.Tables("asset").Select("name='revision_number'")
        elementValue = GetAssetFieldValue("revision_number")
        isUpdateable = "false"
        If blnEnabled Then isUpdateable = rows(0)("isupdateable")
        addControlsToStaticTabs(_tabPageManufacturer, isUpdateable, rows(0)("required"), "revision_number",
                            Global.belmemex.util.MultiLang.Translate("Revision Number"), elementValue, 90, 2, 3, "revision_number",
                            _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")

        'serial number
        rows = _dataDefDS.Tables("asset").Select("name='serial_number'")
        elementValue = GetAssetFieldValue("serial_number")
        isUpdateable = "false"
        If blnEnabled Then isUpdateable = rows(0)("isupdateable")
        addControlsToStaticTabs(_tabPageManufacturer, isUpdateable, rows(0)("required"), "serial_number",
                            Global.belmemex.util.MultiLang.Translate("Serial Number"), elementValue, 120, 2, 4, "serial_number",
                            _assetDS.Tables("asset").Select()(0), False, 1, True, "", "")

        'date received
        rows = _dataDefDS.Tables("asset").Select("name='lc_gmt_receiving'")
        ' The receiving date is read through the GMT helper. Later edits are converted back to UTC
        ' in DateTimePicker_ValueChanged.
        elementValue = GetGMTAssetFieldValue("lc_gmt_receiving")
        isUpdateable = "false"
        If blnEnabled Then isUpdateable = rows(0)("isupdateable")
        addGMTReceivingToStaticTabs(_tabPageManufacturer, isUpdateable, rows(0)("required"), "lc_gmt_receiving", Global.belmemex.util.MultiLang.Translate("Asset Recieved Date"), elementValue, 150, 2, 5, "lc_gmt_receiving",
                            _assetDS.Tables("asset").Select()(0))

        ' A drive value of 1 means the asset has a drive. If drive_on_asset is empty, a blank row
        ' is added so there is a row to bind to. If rows already exist, _intHasDrive is set
        ' instead.
        If _assetDS.Tables("asset").Rows(0).Item("drive") = 1 Then

            Try
                'drive
                Dim toolTipV As String
                toolTipV = "Drive"
                Dim isC As Boolean
                isC = blnEnabled
                If _assetDS.Tables("drive_on_asset").Rows.Count = 0 Then
                    _assetDS.Tables("drive_on_asset").Rows.Add(_assetDS.Tables("drive_on_asset").NewRow())
                Else
                    _intHasDrive = True
                End If
            Catch ex As Exception

                'do nothing
            End Try

        End If

        ' Identification is added first, so it is the first tab shown.
        Me.Controls.AddRange(New System.Windows.Forms.Control() {_tabPageIdentification, _tabPageManufacturer})

        ' The save buttons follow the same flag as the fields, so a read-only asset cannot be
        ' applied or confirmed.
        _buttonApply.Enabled = blnEnabled
        _buttonOK.Enabled = blnEnabled

    End Sub

End Class
End Namespace
