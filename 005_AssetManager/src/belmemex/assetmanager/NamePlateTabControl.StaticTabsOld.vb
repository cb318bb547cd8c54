' Builds the two fixed tab pages, Identification and Manufacturer, for the asset name plate tab
' control. Each row is a labeled field whose value comes from the asset dataset and whose required
' and updateable flags come from the data definition dataset. initializeStaticTabs_old picks one
' of two layouts: when isPending is "0" and _modifyRight is false, every updateable flag is
' "false", drive fields start blank and Apply and OK are disabled; otherwise the flags come from
' the definition rows. Rows stack 30 pixels apart per page, and a drive checkbox plus five drive
' rows are added when the asset's drive column is 1. The two helpers place a header panel and the
' drive checkbox, the checkbox optionally inside a named panel that it grows.
Imports belmemex.util
Imports belmemex.zenrolin

Namespace belmemex.assetmanager
Partial Public Class NamePlateTabControl
    Inherits System.Windows.Forms.TabControl

    'do initialization for static elements
    Private Sub initializeStaticTabs_old()
        Dim aRows() As DataRow
        Dim aValue As String, isPending As String
        ' The flag is read as a string and compared against the text "0", not a number.
        isPending = Me.GetAssetFieldValue("lc_IsPending")
        _tabPageIdentification = New System.Windows.Forms.TabPage(MultiLang.Translate("Identification"))
        _tabPageManufacturer = New System.Windows.Forms.TabPage(MultiLang.Translate("Manufacturer"))
        ' Both conditions must hold: not pending-"0" or holding modify right sends control to the
        ' second layout, where definition flags apply.
        Dim is_newAsset = (isPending = "0") And Not _modifyRight
        ' This layout passes "false" in the position where the other layout passes the
        ' definition's isupdateable, so every field here is added with updateable off while
        ' required still follows the definition.
        If is_newAsset Then
            ' aRows(0) expects the definition table to hold a row with this name; an empty Select
            ' result makes the index throw before any control is added.
            aRows = _dataDefDS.Tables("asset").Select("name='as_type_name'")
            ' The displayed value is read from belmemex_as_type_name, while the control is bound to
            ' the as_type_name column.
            aValue = Me.GetAssetFieldValue("belmemex_as_type_name")
            ' Select() with no filter returns every asset row, so (0) binds the control to the
            ' first one. The two numbers before the column name are 1 on this page and 2 on the
            ' Manufacturer page, with the second counting up per row.
            addControlsToStaticTabs(_tabPageIdentification, "false", aRows(0)("required"), "as_type_name", MultiLang.Translate("Asset Type"), aValue, 30, 1, 1, "as_type_name", _assetDS.Tables("asset").Select()(0))

            aRows = _dataDefDS.Tables("asset").Select("name='user_tag_ident'")
            aValue = Me.GetAssetFieldValue("user_tag_ident")

            addControlsToStaticTabs(_tabPageIdentification, "false", aRows(0)("required"), "user_tag_ident", MultiLang.Translate("Asset Name"), aValue, 60, 1, 2, "user_tag_ident", _assetDS.Tables("asset").Select()(0))
            aRows = _dataDefDS.Tables("asset").Select("name='asset_org_site'")
            ' Location is not read from the asset row but built from the segment fields, and both
            ' flags are hard-coded "false" in each layout.
            aValue = Me.GetSegmentName(_segmentSite, _segmentUUID)
            addControlsToStaticTabs(_tabPageIdentification, "false", "false", "asset_org_site", MultiLang.Translate("Location"), aValue, 90, 1, 3, "asset_org_site", _assetDS.Tables("asset").Select()(0))

            aRows = _dataDefDS.Tables("asset").Select("name='lc_user_as_tag'")
            aValue = Me.GetAssetFieldValue("lc_user_as_tag")

            addControlsToStaticTabs(_tabPageIdentification, "false", aRows(0)("required"), "lc_user_as_tag", MultiLang.Translate("User Asset ID"), aValue, 120, 1, 4, "lc_user_as_tag", _assetDS.Tables("asset").Select()(0))
            aRows = _dataDefDS.Tables("asset").Select("name='criticality'")
            aValue = Me.GetAssetFieldValue("criticality")
            addControlsToStaticTabs(_tabPageIdentification, "false", aRows(0)("required"), "criticality", MultiLang.Translate("Criticality"), aValue, 150, 1, 4, "criticality", _assetDS.Tables("asset").Select()(0))
            aRows = _dataDefDS.Tables("asset").Select("name='circuit'")
            aValue = Me.GetAssetFieldValue("circuit")
            addControlsToStaticTabs(_tabPageIdentification, "false", aRows(0)("required"), "circuit", MultiLang.Translate("Circuit"), aValue, 180, 1, 5, "circuit", _assetDS.Tables("asset").Select()(0))
            ' The six rows above sit at y = 30 through 180, so the next free row is 210.
            Dim iPos As Integer = 210
            If _modelCreated Then
                ' Only the first model row is used; with no model rows or a Nothing result the row
                ' is skipped.
                Dim ds As DataSet = _pdo.getModelListByAsset(_assetDS)
                If ds IsNot Nothing Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        ' The empty column name and empty trailing arguments leave this row
                        ' unbound to any data column.
                        addControlsToStaticTabs(_tabPageIdentification, "false", "false", "", MultiLang.Translate("Created From Model"), ds.Tables(0).Rows(0)("user_tag_ident"), iPos, "", "", "")
                        ' The MTap row moves down when the model row is shown: 210 becomes 240;
                        ' without it MTap stays at 210.
                        iPos = iPos + 30
                    End If
                End If
            End If
            aValue = Me.GetAssetFieldValue("lc_mtap_id")
            ' MTap ID gets "false" for both flags in each layout, so it never follows the
            ' definition table.
            addControlsToStaticTabs(_tabPageIdentification, "false", "false", "lc_mtap_id", MultiLang.Translate("MTap ID"), aValue, iPos, 1, 6, "lc_mtap_id", _assetDS.Tables("asset").Select()(0))
            ''''''''''''''''''''''''''Manufacturer manual building
            ''''''''''''''''''''''''''manufacturer_id
            addManuControlsToStaticTabs(_tabPageManufacturer, "lc_manu_id", MultiLang.Translate("Manufacturer Name"), 30, 2, 1, "lc_manu_id", _assetDS.Tables("asset").Select()(0))
            ''''''''''''''''''''''''''manufacturer_model_number
            aRows = _dataDefDS.Tables("asset").Select("name='model_number'")
            aValue = Me.GetAssetFieldValue("model_number")
            ' Manufacturer page rows start at 30 with the manufacturer name and continue at 60,
            ' 90, 120 and 150.
            addControlsToStaticTabs(_tabPageManufacturer, "false", aRows(0)("required"), "model_number", MultiLang.Translate("Manufacturer Model Number"), aValue, 60, 2, 2, "model_number", _assetDS.Tables("asset").Select()(0))

            ''''''''''''''''''''''''''revision_number
            aRows = _dataDefDS.Tables("asset").Select("name='revision_number'")
            aValue = Me.GetAssetFieldValue("revision_number")
            addControlsToStaticTabs(_tabPageManufacturer, "false", aRows(0)("required"), "revision_number", MultiLang.Translate("Revision Number"), aValue, 90, 2, 3, "revision_number", _assetDS.Tables("asset").Select()(0))

            ''''''''''''''''''''''''''serial_number
            aRows = _dataDefDS.Tables("asset").Select("name='serial_number'")
            aValue = Me.GetAssetFieldValue("serial_number")
            addControlsToStaticTabs(_tabPageManufacturer, "false", aRows(0)("required"), "serial_number", MultiLang.Translate("Serial Number"), aValue, 120, 2, 4, "serial_number", _assetDS.Tables("asset").Select()(0))

            ''''''''''''''''''''''''''Asset Received Date
            aRows = _dataDefDS.Tables("asset").Select("name='lc_gmt_receiving'")
            ' The received date is read through GetGMTAssetFieldValue and placed by its own add
            ' method rather than the generic one.
            aValue = Me.GetGMTAssetFieldValue("lc_gmt_receiving")
            addGMTReceivingToStaticTabs(_tabPageManufacturer, "false", aRows(0)("required"), "lc_gmt_receiving", MultiLang.Translate("Asset Recieved Date"), aValue, 150, 2, 5, "lc_gmt_receiving", _assetDS.Tables("asset").Select()(0))
            ' Add Drive Info
            If _assetDS.Tables("asset").Rows(0)("drive") = 1 Then
                ' Any exception in the drive block is caught and ignored, so a missing
                ' drive_on_asset table or definition row ends the drive rows early while controls
                ' already added remain.
                Try
                    ' With no drive row, an empty one is added so Rows(0) and Select()(0) below
                    ' have a row to bind to; _intHasDrive is set only when a row already existed.
                    If _assetDS.Tables("drive_on_asset").Rows.Count = 0 Then
                        _assetDS.Tables("drive_on_asset").Rows.Add(_assetDS.Tables("drive_on_asset").NewRow)
                    Else
                        _intHasDrive = True
                    End If
                    Dim driveRow As DataRow
                    driveRow = _assetDS.Tables("drive_on_asset").Rows(0)
                    ' The checkbox goes at 180, right after the date row, and is added disabled in
                    ' this layout.
                    addDriveCheckBoxToStaticTabs(_tabpageManufacturer, 180, MultiLang.Translate("Drive"), False)
                    Dim aDriveRows() As DataRow
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='manufacturer'")

                    ' Drive values start empty here instead of being read from the drive row.
                    aValue = ""

                    ' Drive fields bind to the first drive_on_asset row and pass an extra True
                    ' that the asset rows do not pass.
                    addControlsToStaticTabs(_tabpageManufacturer, "false", aDriveRows(0)("required"), "manufacturer", MultiLang.Translate("Manufacturer"), aValue, 210, 2, 6, "manufacturer", _assetDS.Tables("drive_on_asset").Select()(0), True)
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='model'")

                    aValue = ""

                    addControlsToStaticTabs(_tabpageManufacturer, "false", aDriveRows(0)("required"), "model", MultiLang.Translate("Model"), aValue, 240, 2, 7, "model", _assetDS.Tables("drive_on_asset").Select()(0), True)
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='serial'")

                    aValue = ""

                    addControlsToStaticTabs(_tabpageManufacturer, "false", aDriveRows(0)("required"), "serial", MultiLang.Translate("Serial"), aValue, 270, 2, 8, "serial", _assetDS.Tables("drive_on_asset").Select()(0), True)
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='asset_identification'")

                    aValue = ""

                    addControlsToStaticTabs(_tabpageManufacturer, "false", aDriveRows(0)("required"), "asset_identification", MultiLang.Translate("Asset Identification"), aValue, 300, 2, 9, "asset_identification", _assetDS.Tables("drive_on_asset").Select()(0), True)
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='voltage'")

                    aValue = ""

                    ' Only the voltage row passes the further arguments 1, False and "V".
                    addControlsToStaticTabs(_tabpageManufacturer, "false", aDriveRows(0)("required"), "voltage", MultiLang.Translate("Voltage"), aValue, 330, 2, 10, "voltage", _assetDS.Tables("drive_on_asset").Select()(0), True, 1, False, "V")
                Catch ex As Exception

                End Try
            End If
            ' The pages are attached to the tab control only after being filled, Identification
            ' first.
            Me.Controls.AddRange(New System.Windows.Forms.Control() {_tabPageIdentification, _tabPageManufacturer})
            ' Apply and OK are disabled only in this layout; the other layout leaves their state
            ' unchanged.
            _buttonApply.Enabled = False
            _buttonOK.Enabled = False
        Else

            ' Same rows, positions and bindings as the first layout, but the updateable flag comes
            ' from each definition row.
            aRows = _dataDefDS.Tables("asset").Select("name='as_type_name'")
            aValue = Me.GetAssetFieldValue("belmemex_as_type_name")
            addControlsToStaticTabs(_tabPageIdentification, aRows(0)("isupdateable"), aRows(0)("required"), "as_type_name", MultiLang.Translate("Asset Type"), aValue, 30, 1, 1, "as_type_name", _assetDS.Tables("asset").Select()(0))

            aRows = _dataDefDS.Tables("asset").Select("name='user_tag_ident'")
            aValue = Me.GetAssetFieldValue("user_tag_ident")

            addControlsToStaticTabs(_tabPageIdentification, aRows(0)("isupdateable"), aRows(0)("required"), "user_tag_ident", MultiLang.Translate("Asset Name"), aValue, 60, 1, 2, "user_tag_ident", _assetDS.Tables("asset").Select()(0))

            aRows = _dataDefDS.Tables("asset").Select("name='asset_org_site'")

            ' As in the first layout, location ignores the definition flags.
            aValue = Me.GetSegmentName(_segmentSite, _segmentUUID)
            addControlsToStaticTabs(_tabPageIdentification, "false", "false", "asset_org_site", MultiLang.Translate("Location"), aValue, 90, 1, 3, "asset_org_site", _assetDS.Tables("asset").Select()(0))

            aRows = _dataDefDS.Tables("asset").Select("name='lc_user_as_tag'")
            aValue = Me.GetAssetFieldValue("lc_user_as_tag")

            addControlsToStaticTabs(_tabPageIdentification, aRows(0)("isupdateable"), aRows(0)("required"), "lc_user_as_tag", MultiLang.Translate("User Asset ID"), aValue, 120, 1, 4, "lc_user_as_tag", _assetDS.Tables("asset").Select()(0))
            aRows = _dataDefDS.Tables("asset").Select("name='criticality'")
            aValue = Me.GetAssetFieldValue("criticality")
            addControlsToStaticTabs(_tabPageIdentification, aRows(0)("isupdateable"), aRows(0)("required"), "criticality", MultiLang.Translate("Criticality"), aValue, 150, 1, 4, "criticality", _assetDS.Tables("asset").Select()(0))
            aRows = _dataDefDS.Tables("asset").Select("name='circuit'")
            aValue = Me.GetAssetFieldValue("circuit")
            addControlsToStaticTabs(_tabPageIdentification, aRows(0)("isupdateable"), aRows(0)("required"), "circuit", MultiLang.Translate("Circuit"), aValue, 180, 1, 5, "circuit", _assetDS.Tables("asset").Select()(0))

            Dim iPos As Integer = 210

            If _modelCreated Then
                Dim ds As DataSet = _pdo.getModelListByAsset(_assetDS)
                If ds IsNot Nothing Then
                    If ds.Tables(0).Rows.Count > 0 Then
                        ' The model row stays non-updateable here too, regardless of definition
                        ' flags.
                        addControlsToStaticTabs(_tabPageIdentification, "false", "false", "", MultiLang.Translate("Created From Model"), ds.Tables(0).Rows(0)("user_tag_ident"), iPos, "", "", "")
                        iPos = iPos + 30
                    End If
                End If
            End If
            aValue = Me.GetAssetFieldValue("lc_mtap_id")
            ' MTap ID stays non-updateable here too, unlike the neighboring rows.
            addControlsToStaticTabs(_tabPageIdentification, "false", "false", "lc_mtap_id", MultiLang.Translate("MTap ID"), aValue, iPos, 1, 6, "lc_mtap_id", _assetDS.Tables("asset").Select()(0))
            ''''''''''''''''''''''''''Manufacturer manual building
            ''''''''''''''''''''''''''manufacturer_id
            addManuControlsToStaticTabs(_tabPageManufacturer, "lc_manu_id", MultiLang.Translate("Manufacturer Name"), 30, 2, 1, "lc_manu_id", _assetDS.Tables("asset").Select()(0))
            ''''''''''''''''''''''''''manufacturer_model_number
            aRows = _dataDefDS.Tables("asset").Select("name='model_number'")
            aValue = Me.GetAssetFieldValue("model_number")
            addControlsToStaticTabs(_tabPageManufacturer, aRows(0)("isupdateable"), aRows(0)("required"), "model_number", MultiLang.Translate("Manufacturer Model Number"), aValue, 60, 2, 2, "model_number", _assetDS.Tables("asset").Select()(0))

            ''''''''''''''''''''''''''revision_number
            aRows = _dataDefDS.Tables("asset").Select("name='revision_number'")
            aValue = Me.GetAssetFieldValue("revision_number")
            addControlsToStaticTabs(_tabPageManufacturer, aRows(0)("isupdateable"), aRows(0)("required"), "revision_number", MultiLang.Translate("Revision Number"), aValue, 90, 2, 3, "revision_number", _assetDS.Tables("asset").Select()(0))

            ''''''''''''''''''''''''''serial_number
            aRows = _dataDefDS.Tables("asset").Select("name='serial_number'")
            aValue = Me.GetAssetFieldValue("serial_number")
            addControlsToStaticTabs(_tabPageManufacturer, aRows(0)("isupdateable"), aRows(0)("required"), "serial_number", MultiLang.Translate("Serial Number"), aValue, 120, 2, 4, "serial_number", _assetDS.Tables("asset").Select()(0))

            ''''''''''''''''''''''''''Asset Received Date
            aRows = _dataDefDS.Tables("asset").Select("name='lc_gmt_receiving'")
            aValue = Me.GetGMTAssetFieldValue("lc_gmt_receiving")
            addGMTReceivingToStaticTabs(_tabPageManufacturer, aRows(0)("isupdateable"), aRows(0)("required"), "lc_gmt_receiving", MultiLang.Translate("Asset Recieved Date"), aValue, 150, 2, 5, "lc_gmt_receiving", _assetDS.Tables("asset").Select()(0))

            ' Add Drive Info
            If _assetDS.Tables("asset").Rows(0)("drive") = 1 Then
                Try
                    ' Same empty-row insertion as above, so a new drive row exists for binding
                    ' when none was loaded.
                    If _assetDS.Tables("drive_on_asset").Rows.Count = 0 Then
                        _assetDS.Tables("drive_on_asset").Rows.Add(_assetDS.Tables("drive_on_asset").NewRow)
                    Else
                        _intHasDrive = True
                    End If
                    Dim driveRow As DataRow
                    driveRow = _assetDS.Tables("drive_on_asset").Rows(0)
                    ' Here the drive checkbox is created enabled.
                    addDriveCheckBoxToStaticTabs(_tabpageManufacturer, 180, MultiLang.Translate("Drive"), True)
                    Dim aDriveRows() As DataRow
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='manufacturer'")

                    ' Drive values are read from the existing or newly added drive row rather than
                    ' left blank.
                    aValue = Me.GetDriveOnAssetFieldValue("manufacturer")

                    addControlsToStaticTabs(_tabpageManufacturer, aDriveRows(0)("isupdateable"), aDriveRows(0)("required"), "manufacturer", MultiLang.Translate("Manufacturer"), aValue, 210, 2, 6, "manufacturer", _assetDS.Tables("drive_on_asset").Select()(0), True)
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='model'")

                    aValue = Me.GetDriveOnAssetFieldValue("model")

                    addControlsToStaticTabs(_tabpageManufacturer, aDriveRows(0)("isupdateable"), aDriveRows(0)("required"), "model", MultiLang.Translate("Model"), aValue, 240, 2, 7, "model", _assetDS.Tables("drive_on_asset").Select()(0), True)
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='serial'")
                    aValue = Me.GetDriveOnAssetFieldValue("serial")
                    addControlsToStaticTabs(_tabpageManufacturer, aDriveRows(0)("isupdateable"), aDriveRows(0)("required"), "serial", MultiLang.Translate("Serial"), aValue, 270, 2, 8, "serial", _assetDS.Tables("drive_on_asset").Select()(0), True)
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='asset_identification'")
                    aValue = Me.GetDriveOnAssetFieldValue("asset_identification")
                    addControlsToStaticTabs(_tabpageManufacturer, aDriveRows(0)("isupdateable"), aDriveRows(0)("required"), "asset_identification", MultiLang.Translate("Asset Identification"), aValue, 300, 2, 9, "asset_identification", _assetDS.Tables("drive_on_asset").Select()(0), True)
                    aDriveRows = _dataDefDS.Tables("drive_on_asset").Select("name='voltage'")
                    aValue = Me.GetDriveOnAssetFieldValue("voltage")
                    addControlsToStaticTabs(_tabpageManufacturer, aDriveRows(0)("isupdateable"), aDriveRows(0)("required"), "voltage", MultiLang.Translate("Voltage"), aValue, 330, 2, 10, "voltage", _assetDS.Tables("drive_on_asset").Select()(0), True, 1, False, "V")
                Catch ex As Exception

                End Try
            End If

            ' Pages are attached as in the first layout; the buttons are not touched.
            Me.Controls.AddRange(New System.Windows.Forms.Control() {_tabPageIdentification, _tabPageManufacturer})
        End If
    End Sub

    ' add panel
    Private Sub addPanelToStaticTabs(ByVal tab_page As System.Windows.Forms.TabPage, ByVal row_position As Integer, ByVal group_name As String, ByVal header_label As String)
        ' Builds a fixed-size header panel at x = 10 on the given row; its Name is the group name,
        ' which is how addDriveCheckBoxToStaticTabs finds it as a parent.
        Dim aPanel As New Windows.Forms.Panel()
        aPanel.Text = header_label
        aPanel.Location = New System.Drawing.Point(10, row_position)
        ' The panel starts one row high (30 pixels); adding the drive checkbox into it grows it by
        ' another 30.
        aPanel.Size = New System.Drawing.Size(390, 30)
        aPanel.Name = group_name
        aPanel.BorderStyle = BorderStyle.Fixed3D
        Dim aLabel As System.Windows.Forms.Label = New Windows.Forms.Label()
        aLabel.Text = header_label
        aLabel.Location = New System.Drawing.Point(10, 10)
        ' The label is 45 pixels tall inside a 30-pixel panel, so the panel clips it until the
        ' panel is grown.
        aLabel.Size = New System.Drawing.Size(165, 45)
        aLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14, System.Drawing.FontStyle.Bold)
        aPanel.Controls.Add(aLabel)
        tab_page.Controls.Add(aPanel)
    End Sub
    ''' <summary>
    ''' Places the drive checkbox either on the tab page at (10, row_position) or, when a matching
    ''' panel name is given, inside that panel at a row computed from its label count.
    ''' </summary>
    Private Sub addDriveCheckBoxToStaticTabs(ByVal tab_page As System.Windows.Forms.TabPage, ByVal row_position As Integer, ByVal label_name As String, ByVal is_editable As Boolean, Optional ByVal parent_control_name As String = "")
        Dim aParentControl As Control = Nothing
        Dim aRowPosition As Integer = 30
        If parent_control_name <> "" Then
            ' Only direct children of the tab page are searched; if no name matches, the checkbox
            ' lands on the page at the caller's row_position.
            For Each tmp_control As Control In tab_page.Controls
                If tmp_control.Name = parent_control_name Then
                    aParentControl = tmp_control
                    ' The panel grows by one 30-pixel row to make room for the checkbox.
                    aParentControl.Height = aParentControl.Height + 30
                    aRowPosition = 10

                    ' Inside a panel, the given row_position is replaced by 30 for each
                    ' Label child. For example, a panel holding only its header label puts the
                    ' checkbox at y=30.
                    Dim aRowLabelCount As Integer = 0
                    For Each tmp_childcontrol As Control In aParentControl.Controls
                        ' The exact-type test counts plain Label children only; controls of a
                        ' Label-derived type are not counted.
                        If tmp_childcontrol.GetType Is GetType(Windows.Forms.Label) Then
                            aRowLabelCount = aRowLabelCount + 30
                        End If
                    Next
                    row_position = aRowLabelCount
                    ' The first control with the matching name wins.
                    Exit For
                End If
            Next
        End If
        ' The field holds only the latest checkbox; each call replaces it with a new instance.
        _driverCB = New System.Windows.Forms.CheckBox
        _driverCB.Location = New System.Drawing.Point(10, row_position)
        _driverCB.Size = New System.Drawing.Size(165, 16)
        _driverCB.Text = label_name
        ' is_editable sets Enabled, which is how the two layouts above make the checkbox read-only
        ' or editable.
        _driverCB.Enabled = is_editable

        If aParentControl Is Nothing Then
            ' The same change handler is attached whichever container receives the checkbox.
            AddHandler _driverCB.CheckedChanged, AddressOf driveCB_CheckedChanged
            tab_page.Controls.Add(_driverCB)
        Else
            AddHandler _driverCB.CheckedChanged, AddressOf driveCB_CheckedChanged
            aParentControl.Controls.Add(_driverCB)
        End If
    End Sub
End Class
End Namespace
