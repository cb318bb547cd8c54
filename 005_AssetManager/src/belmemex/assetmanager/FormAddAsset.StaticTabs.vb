Imports belmemex.util

Namespace belmemex.assetmanager
    ''' <summary>
    ''' This handles the form to create template driven assets and their installation in the database
    ''' Normally, it is opened from the tree and that is where the technology context is setup including
    ''' 1) segment and org where the new asset will be installed
    ''' 2) the major technology assigned to the organization linking to the product code and description
    ''' 
    ''' Older code grew according to the types of assets being developed, creating the need to
    ''' programmatically add controls on tab pages
    ''' </summary>
    Partial Public Class FormAddAsset
        Inherits BelmemexForm
#Region "Class Variables"

        'this is set at the asset level

        'objects are entered into a collection
        'and then enabled or disabled on the checkbox state 

#End Region

#Region "Methods Used for Static and Dynamic Assets"
        ''' <summary>
        ''' Each asset is a member of a ref_asset_class
        ''' This banner combobox shows the class of the selected asset type
        ''' It cannot be changed since it is derived from the selected asset type
        ''' In the case where you are copying an existing asset, you get the selectedIndex
        ''' from the class already defined for the asset and copied into the _driveOnSegmentDS dataset
        ''' </summary>
        Private Sub initCboAssetClass()
            cboAssetClass.Items.Clear()
            cboAssetClass.DisplayMember = "Text"
            cboAssetClass.Enabled = True

            Dim selected_index As Integer = -1
            Dim used_class_id As String = ""

            ' A non-null _driveOnSegmentDS locks the class to the one stored in its first row.
            ' That table must have at least one row, or Rows(0) throws.
            If _driveOnSegmentDS IsNot Nothing Then
                used_class_id = _driveOnSegmentDS.Tables(0).Rows(0)("belmemex_as_class_id").ToString.Trim

                cboAssetClass.Enabled = False
            End If

            Dim dsAssetClass As DataSet = PdO.getAssetClassList
            ' Classes with id 2 are never offered. A used class id of 2 therefore leaves nothing
            ' selected.
            Dim dataRowAssClass() As DataRow = dsAssetClass.Tables("asset_class_list").Select("belmemex_as_class_id <> 2")

            For x As Integer = 0 To dataRowAssClass.Length - 1
                ' Each item is a ComboBox used only as a holder. DisplayMember "Text" shows its
                ' Text, and Tag carries the class id.
                Dim cb As New Windows.Forms.ComboBox
                cb.Text = dataRowAssClass(x)("belmemex_as_class_name")
                cb.Tag = dataRowAssClass(x)("belmemex_as_class_id")
                cboAssetClass.Items.Add(cb)

                If used_class_id = dataRowAssClass(x)("belmemex_as_class_id").ToString.Trim Then
                    ' The index matches Items because items are added in the same order as the
                    ' filtered rows.
                    selected_index = x
                End If
            Next

            ' If nothing matches, SelectedIndex stays at its cleared value of -1.
            If selected_index > -1 Then
                cboAssetClass.SelectedIndex = selected_index
            End If
        End Sub

        ''' <summary>
        ''' Fields on the asset table are loaded on the identification or manufacturer tabs depending
        ''' on the field.
        ''' </summary>
        Private Sub initializeStaticTabs()
            _tabPageIdentification = New TabPage(MultiLang.Translate("Identification"))
            _tabPageManufacturer = New TabPage(MultiLang.Translate("Manufacturer"))
            Dim text_box_value As String

            'this is so that you can capture the user_tag_ident value that is entered on
            'added asset form. You must add it to the asset template dataset
            Dim new_row As DataRow = _dsAssetTemplate.Tables("asset").NewRow
            AddStaticData(new_row)
            _dsAssetTemplate.Tables("asset").Rows.Add(new_row)

            'add identification tab fields
            Dim data_row_ident() As DataRow
            ' Each Select assumes the field exists in _dataDef. If it does not, indexing (0)
            ' throws and the form is not built.
            data_row_ident = _dataDef.Tables("asset").Select("name='user_tag_ident'")
            text_box_value = ""
            ' Rows are 30 pixels apart on each tab: 30, 60, 90, 120, 150.
            addControlsToStaticTabs(_tabPageIdentification, data_row_ident(0)("isupdateable"), data_row_ident(0)("required"), "user_tag_ident", MultiLang.Translate("Asset Name"), text_box_value, 30, CInt(1), CInt(2), "user_tag_ident", _dsAssetTemplate.Tables("asset").Select()(0))

            Dim data_rowLoc() As DataRow
            data_rowLoc = _dataDef.Tables("asset").Select("name='asset_org_site'")
            ' A segment UUID of "0" means no segment was chosen, so Location starts blank.
            If Not _segmentUUID = "0" Then
                text_box_value = _segmentName
            Else
                text_box_value = ""
            End If
            addControlsToStaticTabs(_tabPageIdentification, data_rowLoc(0)("isupdateable"), data_rowLoc(0)("required"), "asset_org_site", MultiLang.Translate("Location"), text_box_value, 60, CInt(1), CInt(3), "asset_org_site", _dsAssetTemplate.Tables("asset").Select()(0))

            Dim data_row_lc_user_as_tag() As DataRow
            data_row_lc_user_as_tag = _dataDef.Tables("asset").Select("name='lc_user_as_tag'")
            text_box_value = ""
            addControlsToStaticTabs(_tabPageIdentification, data_row_lc_user_as_tag(0)("isupdateable"), data_row_lc_user_as_tag(0)("required"), "lc_user_as_tag", MultiLang.Translate("User Asset ID"), text_box_value, 90, CInt(1), CInt(4), "lc_user_as_tag", _dsAssetTemplate.Tables("asset").Select()(0))

            Dim data_row_criticality() As DataRow
            data_row_criticality = _dataDef.Tables("asset").Select("name='criticality'")
            text_box_value = ""
            ' The definition is looked up as 'criticality', while the control writes to the field
            ' 'lc_criticality'.
            addControlsToStaticTabs(_tabPageIdentification, data_row_criticality(0)("isupdateable"), data_row_criticality(0)("required"), "lc_criticality", MultiLang.Translate("Criticality"), text_box_value, 120, CInt(1), CInt(4), "lc_criticality", _dsAssetTemplate.Tables("asset").Select()(0))

            Dim data_rowCir() As DataRow
            data_rowCir = _dataDef.Tables("asset").Select("name='circuit'")
            text_box_value = ""
            addControlsToStaticTabs(_tabPageIdentification, data_rowCir(0)("isupdateable"), data_rowCir(0)("required"), "lc_circuit", MultiLang.Translate("Circuit"), text_box_value, 150, CInt(1), CInt(5), "lc_circuit", _dsAssetTemplate.Tables("asset").Select()(0))

            'the asset form has no default destination location in a "normal" configuration
            If UI.RunningInSimplified = False Then addLocationRadialsToStaticTabs(_tabPageIdentification, 180)

            ' The location panel starts at 180 and is 67 high, so it ends at 247. Copy rows start
            ' below it at 260 and 290.
            If _isCopy Then
                'see how to copy an asset
                '1.  pass the information between FormCopyAsset and this form in three datasets
                '- dsAssetTemplate - pre defined template
                '- dsCopyAsset - Qry of the asset to be copied including asset region
                '- dsAssetSite - Qry of the site and the owning segment of the asset for display
                '2.  take all non-driven data and assign information in in load procedure from dsCopyAsset to the _dsAssetTemplate
                '3.a  Use the GetAssetFieldValue sub to get a default value from the _dsAssetTemplate and
                'pass it when you instantiate the ControlsToStaticTabs routines
                '3.b  Use the existing GetAssetFieldValue sub to get a default value from the _dsCopyAsset information
                text_box_value = GetAssetFieldValue("user_tag_ident")
                'then instantiate the ControlsToStaticTabs routines with that default value

                addCopyToStaticTabs(_tabPageIdentification, MultiLang.Translate("Copied Asset"), text_box_value, 260, CInt(1), CInt(5), "user_tag_ident")
                ' The copied asset's location shows the current segment name, not a value read
                ' from _dsCopyAsset.
                text_box_value = _segmentName
                addCopyToStaticTabs(_tabPageIdentification, MultiLang.Translate("Copied Asset Location"), text_box_value, 290, CInt(1), CInt(6), "asset_org_site")
            End If
            'Begin of New Manufacturer Tab
            addManuControlsToStaticTabs(_tabPageManufacturer, "lc_manu_id", MultiLang.Translate("Manufacturer Name"), 30, CInt(2), CInt(1), "lc_manu_id", _dsAssetTemplate.Tables("asset").Select()(0))

            Dim data_rowMod() As DataRow
            data_rowMod = _dataDef.Tables("asset").Select("name='model_number'")
            text_box_value = GetAssetFieldValue("model_number")
            addControlsToStaticTabs(_tabPageManufacturer, data_rowMod(0)("isupdateable"), data_rowMod(0)("required"), "model_number", MultiLang.Translate("Model Number"), text_box_value, 60, CInt(2), CInt(2), "model_number", _dsAssetTemplate.Tables("asset").Select()(0))

            Dim data_rowRevNum() As DataRow
            data_rowRevNum = _dataDef.Tables("asset").Select("name='revision_number'")
            'no special action if this is a copy.  Revision number must be reentered
            text_box_value = GetAssetFieldValue("revision_number")
            addControlsToStaticTabs(_tabPageManufacturer, data_rowRevNum(0)("isupdateable"), data_rowRevNum(0)("required"), "revision_number", MultiLang.Translate("Revision Number"), text_box_value, 90, CInt(2), CInt(3), "revision_number", _dsAssetTemplate.Tables("asset").Select()(0))

            Dim data_rowSerNum() As DataRow
            data_rowSerNum = _dataDef.Tables("asset").Select("name='serial_number'")
            'if this is a copy, pre-populate serial number textbox
            'the serial number is not automatically incremented
            text_box_value = GetAssetFieldValue("serial_number")
            addControlsToStaticTabs(_tabPageManufacturer, data_rowSerNum(0)("isupdateable"), data_rowSerNum(0)("required"), "serial_number", MultiLang.Translate("Serial Number"), text_box_value, 120, CInt(2), CInt(4), "serial_number", _dsAssetTemplate.Tables("asset").Select()(0))

            Dim data_row_gmt_receiving() As DataRow
            data_row_gmt_receiving = _dataDef.Tables("asset").Select("name='lc_gmt_receiving'")
            text_box_value = ""
            ' The received date always starts blank, even for a copy.
            addGMTReceivingToStaticTabs(_tabPageManufacturer, data_row_gmt_receiving(0)("isupdateable"), data_row_gmt_receiving(0)("required"), "lc_gmt_receiving", MultiLang.Translate("Asset Recieved Date"), text_box_value, 150, CInt(2), CInt(5), "lc_gmt_receiving", _dsAssetTemplate.Tables("asset").Select()(0))

            'add folder for drive
            If _dsAssetTemplate.Tables("ref_asset_type_options").Rows(0)("drive") = 1 Then
                'add the asset row
                Try
                    Dim group_name As String = "Drive"
                    Dim stop_flag As Boolean = False
                    ' A drive_on_asset row is added only when the type's drive option is 1. In
                    ' copy mode, every column the two tables share is copied except asset_uuid. If
                    ' the copied asset has no drive row, the new row keeps its defaults. Any
                    ' exception is shown to the user and leaves the template without a drive row.
                    Dim new_drive_row As DataRow = _dsAssetTemplate.Tables("drive_on_asset").NewRow
                    'if this is a copy, utilize the existing data to populate a new row
                    If _isCopy Then
                        'data will not exist for this table if no drive is present
                        If _dsCopyAsset.Tables("drive_on_asset").Rows.Count > 0 Then
                            'note that the drive on asset record does not have an asset_uuid field as a pk
                            'but the query data set does.  Copying this value will result in a SQL violation
                            'the table name must be present in the mapping maintained in FormCopyAsset
                            For Each dc As DataColumn In _dsAssetTemplate.Tables("drive_on_asset").Columns
                                ' The column name comparison is case-insensitive. And evaluates
                                ' both sides.
                                If _dsCopyAsset.Tables("drive_on_asset").Columns.Contains(dc.ColumnName) And Not dc.ColumnName.ToLower = "asset_uuid" Then new_drive_row(dc.ColumnName) = _dsCopyAsset.Tables("drive_on_asset").Rows(0)(dc.ColumnName)
                            Next
                        End If
                    End If
                    ' The row is added after it is filled, so a copy failure above skips the add.
                    _dsAssetTemplate.Tables("drive_on_asset").Rows.Add(new_drive_row)
                Catch ex As Exception
                    MessageBox.Show(MultiLang.Translate("The drive data could not be added to the asset.") & " " & ex.Message)
                End Try
            End If


            ' The tabs are attached only after every control exists, including the drive row.
            TabControl1.Controls.AddRange(New Control() {_tabPageIdentification, _tabPageManufacturer})
        End Sub

        ''' <summary>
        ''' Returns "" when the table, the row or the column is missing, or when the value is
        ''' DBNull. Only the first row is read.
        ''' </summary>
        Private Function getDriveonAssetValue(ByVal incoming_dataset As DataSet, ByVal column_name As String) As String
            Dim return_string As String = ""
            Try
                If incoming_dataset.Tables("drive_on_asset").Rows.Count > 0 Then
                    If Not incoming_dataset.Tables("drive_on_asset").Rows(0)(column_name) Is DBNull.Value Then return_string = incoming_dataset.Tables("drive_on_asset").Rows(0)(column_name).ToString
                End If
            Catch ex As Exception
                return_string = ""
            End Try
            Return return_string
        End Function

        ''' <summary>
        ''' Enables the controls attached to the drive checkbox when it is checked
        ''' and the controls attached to its unchecked state when it is unchecked.
        ''' </summary>
        Private Sub driveCB_CheckedChanged(sender As Object, e As EventArgs)
            'set whether a control list is shown or marked as "hold a place"
            'these controls are those "enabled" when the checkbox is checked
            Dim control_object As Object
            ' Enabled is set through late binding on Object. Entries that hold a place and have no
            ' Enabled property throw, and they are skipped.
            For Each control_object In _cbEnabledOnCheckList
                Try
                    control_object.enabled = sender.Checked
                Catch ex As Exception
                    'uses for "hold a place" where a control is not checked
                End Try
            Next
            'these controls are those "enabled" when the checkbox is "un"checked
            For Each control_object In _cbEnabledOnUnCheckList
                Try
                    control_object.enabled = Not sender.Checked
                Catch ex As Exception
                    'uses for "hold a place" where a control is not checked
                End Try
            Next
            'change the mode for whether the used location is assigned to the asset
            Dim new_mode As Integer = 0
            ' Mode 1 when checked, 0 when unchecked.
            If sender.Checked Then
                new_mode = 1
            End If
            setTestLocationNotAssigned(new_mode)
            setDriveTabControlsRequired()
        End Sub

        ''' <summary>
        ''' The template, test and test location ids all take the asset type id. Health level starts
        ''' at 0.
        ''' </summary>
        Private Sub AddStaticData(ByVal incoming_row As DataRow)
            incoming_row("as_type_code") = _asTypeCode
            incoming_row("as_db_site") = _asDBSite
            incoming_row("as_db_id") = _asDBID

            incoming_row("lc_aa_tmp_id") = _belmemexAssetTypeID
            incoming_row("lc_aa_local_as") = 1

            incoming_row("lc_health_level_id") = 0

            incoming_row("lc_ts_tmp_id") = _belmemexAssetTypeID
            incoming_row("lc_ts_local_as") = 1
            incoming_row("lc_test_loc_id") = _belmemexAssetTypeID

            'indicated that this is a pending asset
            If UI.activeSelection.appMode = AppMode.LifeCycle Then incoming_row("lc_ispending") = 1 Else incoming_row("lc_ispending") = 0

        End Sub

        ''' <summary>
        ''' In copy mode this also writes the copied value into the template's first asset row, so
        ''' calling it changes what gets saved, not only what is shown. Any failure gives "": no
        ''' rows, a missing column, or a DBNull value that cannot convert to String. In those cases
        ''' the template row is left unchanged.
        ''' </summary>
        Private Function GetAssetFieldValue(ByVal field_name As String) As String
            Dim return_string As String
            Try
                If _isCopy Then
                    return_string = _dsCopyAsset.Tables("asset").Select()(0)(field_name)
                    _dsAssetTemplate.Tables("asset").Select()(0)(field_name) = return_string
                Else
                    return_string = _dsAssetTemplate.Tables("asset").Select()(0)(field_name)
                End If
            Catch ex As Exception
                return_string = ""
            End Try
            Return return_string
        End Function

        ''' <summary>
        ''' Tag False means keep the current location and True means change it. Unassigned starts
        ''' checked.
        ''' </summary>
        Private Sub addLocationRadialsToStaticTabs(ByVal tab_page As TabPage, ByVal row_position As Integer)
            'create a panel and compound radio buttons
            Dim new_panel As New Panel
            Dim new_radial_unassigned As New RadioButton
            Dim new_radial_assigned As New RadioButton
            new_radial_unassigned.Checked = True
            new_radial_assigned.Checked = False

            new_panel.Location = New System.Drawing.Point(30, row_position)
            'radio button
            new_radial_unassigned.Location = New System.Drawing.Point(5, 5)
            new_radial_assigned.Location = New System.Drawing.Point(5, 35)
            new_panel.Size = New System.Drawing.Size(310, 67)
            new_radial_unassigned.Size = New System.Drawing.Size(300, 16)
            new_radial_assigned.Size = New System.Drawing.Size(300, 16)
            new_radial_unassigned.Text = MultiLang.Translate("Click to keep current destination location")
            new_radial_assigned.Text = MultiLang.Translate("Click to change destination location")
            new_panel.BorderStyle = BorderStyle.Fixed3D
            new_radial_unassigned.Tag = False
            new_radial_assigned.Tag = True


            ' In LifeCycle mode both buttons are disabled, so the unassigned choice cannot be
            ' changed.
            If UI.activeSelection.appMode = AppMode.LifeCycle Then
                new_radial_unassigned.Enabled = False
                new_radial_assigned.Enabled = False
            Else
                new_radial_unassigned.Enabled = True
                new_radial_assigned.Enabled = True
            End If
            ' Click, not CheckedChanged, is handled. Setting Checked in code raises nothing here;
            ' only user clicks do.
            AddHandler new_radial_unassigned.Click, AddressOf RadioButton_SelectedChanged
            AddHandler new_radial_assigned.Click, AddressOf RadioButton_SelectedChanged
            new_panel.Controls.Add(new_radial_unassigned)
            new_panel.Controls.Add(new_radial_assigned)
            tab_page.Controls.Add(new_panel)
        End Sub

        Private Sub addGroupBoxToStaticTabs(ByVal tab_page As TabPage, ByVal row_position As Integer, ByVal group_name As String, ByVal header_label As String)
            Dim new_group_box As New GroupBox
            new_group_box.Text = header_label
            new_group_box.Location = New System.Drawing.Point(20, row_position)
            new_group_box.Size = New System.Drawing.Size(360, 30)
            ' The name is what later controls match through parent_control_name.
            new_group_box.Name = group_name
            tab_page.Controls.Add(new_group_box)
        End Sub
        'a panel with a header label, so that the folder background is obvious
        Private Sub addPanelToStaticTabs(ByVal tab_page As TabPage, ByVal row_position As Integer, ByVal group_name As String, ByVal header_label As String)
            Dim new_panel As New Panel
            ' A Panel does not paint its Text, so the header is shown by the label below.
            new_panel.Text = header_label
            new_panel.Location = New System.Drawing.Point(20, row_position)
            new_panel.Size = New System.Drawing.Size(380, 30) 'this has a different size than the textbox or group control to provide an alteration of width for better looks
            new_panel.Name = group_name
            new_panel.BorderStyle = BorderStyle.Fixed3D
            Dim new_label As New Windows.Forms.Label
            new_label.Text = header_label
            new_label.Location = New System.Drawing.Point(10, 10) 'location 
            new_label.Size = New System.Drawing.Size(165, 45) 'size
            new_label.Font = New Font("Microsoft Sans Serif", 14, System.Drawing.FontStyle.Bold)
            new_panel.Controls.Add(new_label)
            tab_page.Controls.Add(new_panel)
        End Sub

        ''' <summary>
        ''' Drive assets need more room to make them aesthetically pleasing
        ''' </summary>
        Private Sub addDriveCheckBoxToStaticTabs(ByVal tab_page As TabPage, ByVal row_position As Integer, ByVal label_name As String, Optional ByVal parent_control_name As String = "", Optional ByVal is_updateable As Boolean = True)
            Dim rec_con As Control = Nothing
            'This routine adds controls to static tabs
            'the input parameter tab_page requires the property stating which folder we are adding controls to Identification or Manufacturer tab
            'the input parameter row_position is set manually to stack the controls on top of each other.  This will put spacing in between to give extra room for controls that are too wide to fit side by side
            Dim left_position As Integer = 30 'standard left distance from upper left corner of tab page 

            'see if the parent_control is a panel already
            If Not parent_control_name = "" Then
                ' Only direct children of the tab page are searched. If no control has that name,
                ' rec_con stays Nothing and the checkbox goes on the tab page at the given
                ' row_position with a left offset of 30.
                For Each tab_control As Control In tab_page.Controls
                    If tab_control.Name = parent_control_name Then
                        rec_con = tab_control
                        rec_con.Height += 30
                        left_position = 10
                        ' Only Label children count toward the position. A checkbox adds none, so
                        ' it does not push later controls down. Example: one label already in the
                        ' panel puts this checkbox at 60.
                        Dim number_of_controls As Integer = 30
                        For Each rec_con_child As Control In rec_con.Controls
                            If rec_con_child.GetType Is GetType(System.Windows.Forms.Label) Then
                                number_of_controls += 30
                            End If
                        Next

                        row_position = number_of_controls
                        Exit For
                    End If
                Next
            End If

            ' This field is replaced on every call. Only the last checkbox created stays reachable
            ' through _driverCB.
            _driverCB = New CheckBox
            _driverCB.Location = New System.Drawing.Point(left_position, row_position) 'location

            _driverCB.Size = New System.Drawing.Size(165, 16) 'size
            _driverCB.Text = label_name
            'this is all the enabled/disabled fields and what occurs with the base data in the driveCB checked 
            'or unchecked routine
            ''both the label and box may need tag info to set not required field for the drive when the driver control is turned on
            _driverCB.Tag = New NamePlateTag
            ' Tag is late-bound as NamePlateTag. The checkbox itself is never required.
            _driverCB.Tag.required = False
            _driverCB.Tag.updateable = True
            _driverCB.TabStop = True
            _driverCB.Enabled = is_updateable 'usually set to true for integer field, not for extended set
            'realize if the parent is null, you are not adding this to any frame
            If rec_con Is Nothing Then
                AddHandler _driverCB.CheckedChanged, AddressOf driveCB_CheckedChanged
                tab_page.Controls.Add(_driverCB)

            Else
                AddHandler _driverCB.CheckedChanged, AddressOf driveCB_CheckedChanged
                rec_con.Controls.Add(_driverCB)
            End If
        End Sub


        ''' <summary>
        ''' Based on a provided definition, this function attaches one or two controls
        ''' to the ADDED asset tab pages (not the Update Asset form).
        ''' At creation, it attaches the information to the tag property.
        ''' It provides the developer with which text field represents which property of the asset.
        ''' This routine works whether you are creating a brand new asset from scratch, starting from a
        ''' standard asset template data structure pre-populated into relevant fields or copies 
        ''' a current asset's field to new fields and manually altering the up front data.
        ''' </summary>
        ''' <param name="tab_page">The tab page on which the controls are applied</param>
        ''' <param name="control_updateable">Read only or editable field (by class, not user security)</param>
        '''<remarks>Specifies a two or one control property</remarks>
        Private Sub addControlsToStaticTabs(ByRef tab_page As TabPage, ByVal control_updateable As String, ByVal is_required As String, ByVal asset_field_name As String, ByVal text_label_value As String, ByVal text_box_value As String, ByVal row_position As Integer, ByVal group_id As String, ByVal ordering_seq As String, ByVal record_name As String, ByVal data_row As DataRow, Optional ByVal is_drive_dependent As Boolean = False, Optional ByVal state_of_cb_that_enables_control As Integer = 1, Optional ByVal is_text_box_type_character As Boolean = True, Optional ByVal parent_control_name As String = "", Optional ByVal measuring_unit As String = "")

            Dim rec_con As Control = Nothing
            'This routine adds controls to static tabs
            'the input parameter tab_page requires the property stating which folder we are adding controls to Identification or Manufacturer tab
            'the input parameter row_position is set manually to stack the controls on top of each other.  This will put spacing in between to give extra room for controls that are too wide to fit side by side
            Dim left_position As Integer = 30 'standard left distance from upper left corner of tab page 

            'see if the parent_control is a panel already
            If Not parent_control_name = "" Then
                For Each tab_control As Control In tab_page.Controls
                    If tab_control.Name = parent_control_name Then
                        rec_con = tab_control
                        ' A parent panel grows by 40 pixels for each field but by only 30 for each
                        ' drive checkbox. The next row inside it is 30 plus 30 for every Label
                        ' already there. For example, two fields already in the panel put the
                        ' third at 90. A field with a measuring unit adds two labels, so the field
                        ' after it moves down by 60.
                        rec_con.Height += 40
                        left_position = 10
                        Dim number_of_controls As Integer = 30
                        For Each rec_con_child As Control In rec_con.Controls
                            If rec_con_child.GetType Is GetType(System.Windows.Forms.Label) Then
                                number_of_controls += 30
                            End If
                        Next

                        row_position = number_of_controls
                        Exit For
                    End If
                Next
            End If

            Dim new_label As New System.Windows.Forms.Label
            new_label.Text = text_label_value
            new_label.Location = New System.Drawing.Point(left_position, row_position) 'location
            new_label.Size = New System.Drawing.Size(165, 16) 'size

            Dim new_text As New System.Windows.Forms.TextBox
            ' The text box sits 10 pixels right of the label. On the tab page the label spans 30
            ' to 195, so the box starts at 205. Inside a panel it starts at 185.
            new_text.Location = New System.Drawing.Point(new_label.Right + 10, row_position) '10 pixels spacing
            new_text.Text = text_box_value
            new_text.Size = New System.Drawing.Size(165, 16) 'size


            'TxtBoxProvider is an error provider dependency object
            'this should happen AFTER user_tag_ident created on the asset form

            If record_name = "user_tag_ident" Then
                ' SetError with a non-empty message shows the provider icon as soon as the box is
                ' created. It acts as a standing hint about forbidden characters, not as a
                ' validation result.
                TxtBoxProvider.SetError(new_text, MultiLang.Translate("Invalid characters: ' "" < > | "))
            End If

            If record_name = "asset_org_site" Then
                ' A new ToolTip is created for each location field. The path is set only when a
                ' segment was chosen. 32767 ms is the largest AutoPopDelay allowed, about 33
                ' seconds.
                _tooltip1 = New ToolTip()
                'ONLY SET IF YOU ARE NOT SETTING THE LOCATION WHEN YOU ADD THE ASSET FROM THE ADD FORM
                ' However, this is necessary to keep the textbox from being interpreted as nothing
                If Not _segmentUUID = "0" Then _tooltip1.SetToolTip(new_text, Global.belmemex.util.General.GetDisplayPathIncludingSegment(PdO, _segmentSite, _segmentUUID, ""))
                _tooltip1.AutoPopDelay = 32767
            End If
            ''both the label and box may need tag info to set not required field for the drive when the driver control is turned on
            new_text.Tag = New NamePlateTag
            new_text.Tag.row = data_row
            new_text.Tag.field = record_name

            'Use new_text.Tag when you save any altered data or insert the new record in the database
            If is_required.ToLower = "true" Then
                new_text.Tag.required = True
            Else
                new_text.Tag.required = False
            End If

            'Control updateable measures whether the control is READONLY SELECTABLE or NOT and can be altered by the user
            If control_updateable.ToLower = "true" Then
                new_text.Tag.updateable = True
                ' Only editable required fields are coloured. Read-only required fields keep the
                ' default colour.
                If is_required.ToLower = "true" Then new_text.BackColor = Drawing.Color.Salmon
            Else 'when control_updateable = "False"
                new_text.Tag.updateable = False
                ' Read-only boxes are also left out of the tab order.
                new_text.ReadOnly = True
                new_text.TabStop = False


            End If

            If rec_con Is Nothing Then
                tab_page.Controls.Add(new_label)
            Else
                rec_con.Controls.Add(new_label)
            End If


            ' Character fields and numeric fields get separate key and focus handlers. A field
            ' never gets both sets.
            If is_text_box_type_character = True Then
                'this is putting both the load string filter and the text_box_width filter
                AddHandler new_text.KeyUp, AddressOf TextBoxAsset_KeyUp
                AddHandler new_text.LostFocus, AddressOf TextBoxAsset_LostFocus
                AddHandler new_text.KeyPress, AddressOf TextBoxAsset_KeyPress
            Else
                'this is putting both the load string filter and the text_box_width filter
                AddHandler new_text.KeyPress, AddressOf StaticTextBoxNumData_KeyPress
                AddHandler new_text.LostFocus, AddressOf StaticTextBoxNumData_LostFocus
                AddHandler new_text.KeyUp, AddressOf StaticTextBoxNumData_KeyUp
            End If

            'These controls 
            '1) create the criteria with the textbox embedded in a bindingsource
            '2) add a delegate event for a lookup
            '3) add the text to the textbox
            '4) add the binding source information to the controls tag object
            addControlsToDriveDependentComboBox(is_drive_dependent, state_of_cb_that_enables_control, new_text, _belmemexAssetTypeHasDriveOption)


            If rec_con Is Nothing Then
                tab_page.Controls.Add(new_text)
            Else
                rec_con.Controls.Add(new_text)
            End If

            If Not measuring_unit = "" Then
                Dim measuring_unit_label As New System.Windows.Forms.Label

                ' The unit label sits 5 pixels right of the box. For example, 205 + 165 + 5 = 375
                ' on the tab page.
                measuring_unit_label.Location = New System.Drawing.Point(new_text.Right + 5, row_position) 'location
                measuring_unit_label.Size = New System.Drawing.Size(150, 16) 'size
                measuring_unit_label.Text = measuring_unit

                If rec_con Is Nothing Then
                    tab_page.Controls.Add(measuring_unit_label)
                Else
                    rec_con.Controls.Add(measuring_unit_label)
                End If
            End If

        End Sub

#End Region

    End Class
End Namespace
