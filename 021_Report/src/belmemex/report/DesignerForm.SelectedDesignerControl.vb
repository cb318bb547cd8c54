' Keeps the designer's selector combo boxes (section, test, object type, available object, date)
' in step with the data key stored on the selected picture, and turns the current combo choices
' back into a key for opening or inserting data. InitDataComboboxes reads a key from the picture's
' Tag or from _lastSelectedARCKeyObject and hands its fields to the setComboBox helpers in a fixed
' order. Each helper reports through a ByRef flag, and True ends the chain. buildRefKey goes the
' other way: it reads the combos, the asset selection and the test event dataset to fill a
' BelmemexRefType. The insert link stores that key and sets SaveOnClose, which OnClosing then
' checks before offering to save. Combo entries are ComboBox objects whose Tag is either a DataRow
' or a plain value.
Imports System.ComponentModel
Imports GrapeCity.ActiveReports.SectionReportModel

Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form

#Region " Selected Designer Control"
#End Region

    ''' <summary>
    ''' Selects combo entries to match the key behind the selected picture; set_to_object_data True
    ''' means the key is read from the picture's Tag. All errors are swallowed, so a failure leaves
    ''' the combos as far as the chain got.
    ''' </summary>
    Private Sub InitDataComboboxes(set_to_object_data As Boolean)
        Try
            If _selectedARCPicture IsNot Nothing Then
                'GET this data
                Dim test_key As Global.belmemex.util.methodInterfaceObjects.BelmemexRefType
                Dim bool_setting_exit_break As Boolean
                If _selectedARCPicture.Tag Is Nothing Or set_to_object_data = False Then
                    If set_to_object_data = True And _lastSelectedARCKeyObject IsNot Nothing And _selectedARCPicture.Tag IsNot Nothing Then
                        test_key = _lastSelectedARCKeyObject
                    Else
                        Me.ComboBoxTest.SelectedIndex = 0
                        Exit Sub
                    End If
                Else
                    ' A Tag whose text is "system.byte[]" is a raw byte array and has no
                    ' keyObject, so the test combo falls back to its first entry. Tag is Object,
                    ' so keyObject is resolved late-bound at run time.
                    If Not _selectedARCPicture.Tag.ToString.ToLower = "system.byte[]" Then
                        test_key = _selectedARCPicture.Tag.keyObject
                        _lastSelectedARCKeyObject = _selectedARCPicture.Tag.keyObject
                    Else
                        Me.ComboBoxTest.SelectedIndex = 0
                        Exit Sub
                    End If
                End If
                ' Section, test, type and available are set in this order, and the flag is checked
                ' after each one. The flag starts False, and setComboBoxTestValue and
                ' setComboBoxAvailableValue leave it unchanged when nothing matches, so the chain
                ' goes on with index 0 selected.
                setComboBoxSectionValue(test_key.SectionID, bool_setting_exit_break)
                If bool_setting_exit_break Then Exit Sub
                setComboBoxTestValue(test_key.TestTypeID, bool_setting_exit_break)
                If bool_setting_exit_break Then Exit Sub
                setComboBoxTypeValue(test_key.ObjectType, test_key.ObjectID, bool_setting_exit_break)
                If bool_setting_exit_break Then Exit Sub
                setComboBoxAvailableValue(test_key.ObjectID, bool_setting_exit_break)
                If bool_setting_exit_break Then Exit Sub
                ' Only a DisplayEventType of 2 is matched against a specific event time. Any other
                ' value selects by position, offset by one: for example 0 selects index 1 and 1
                ' selects index 2.
                If test_key.DisplayEventType = 2 Then
                    setComboBoxDateValue(test_key.GMTEvent, bool_setting_exit_break)
                    If bool_setting_exit_break Then Exit Sub
                Else
                    If Me.ComboBoxDate.Items.Count = 0 Or Me.ComboBoxDate.Items.Count = 1 Then
                        LoadComboBoxDate()
                    End If
                    Me.ComboBoxDate.SelectedIndex = test_key.DisplayEventType + 1
                End If
                Me.ComboBoxTest.Enabled = True
                Me.ComboBoxType.Enabled = True
                ' For test type "5" the available and date combos keep their current enabled
                ' state.
                If Not test_key.TestTypeID = "5" Then
                    Me.ComboBoxAvailable.Enabled = True
                    Me.ComboBoxDate.Enabled = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps an object type and id to a fixed position in the type combo, reloading the combo first
    ''' when it holds at most one entry. For example "chart" with id "1314" gives index 3, "chart"
    ''' with any other id gives 1, "spread" with "-1" gives 0, and other spread ids give 2. Types
    ''' other than chart, none and spread leave the selection alone and clear the flag.
    ''' </summary>
    Private Sub setComboBoxTypeValue(ByVal object_type As String, ByVal object_id As String, ByRef return_exit_setup As Boolean)
        Try
            If ComboBoxType.Items.Count = 0 Or ComboBoxType.Items.Count = 1 Then LoadComboBoxType()
            Select Case object_type.ToString
                Case "chart", "none"
                    If object_id = "1314" Then
                        ComboBoxType.SelectedIndex = 3
                    Else
                        ComboBoxType.SelectedIndex = 1
                    End If
                Case CStr("spread")
                    If object_id = "NP01" Then
                        ComboBoxType.SelectedIndex = 0
                        ' A spread with id "NP01" sets the flag, so InitDataComboboxes stops
                        ' before the available and date combos are set.
                        return_exit_setup = True
                        Exit Sub
                    ElseIf object_id = "-1" Then
                        ComboBoxType.SelectedIndex = 0
                    Else
                        ComboBoxType.SelectedIndex = 2
                    End If
            End Select
            return_exit_setup = False

        Catch ex As Exception
            return_exit_setup = True
        End Try
    End Sub

    Private Sub setComboBoxSectionValue(ByVal belmemex_as_sect_id As String, ByRef return_exit_setup As Boolean)
        Try
            Dim selected_belmemex_template_id As DataRow()
            ' The section id is mapped to its ref_belmemex_as_sect_id, and the combo item is
            ' matched on that reference, so section ids sharing one reference select the same
            ' item. No row or no match sets the flag to True, which stops the caller's chain.
            selected_belmemex_template_id = _dsSectionTypes.Tables("section_by_asset_type").Select("belmemex_as_sect_id='" + belmemex_as_sect_id + "'")
            If selected_belmemex_template_id.Length > 0 Then
                Dim selected_template_ref_id As String = selected_belmemex_template_id(0)("ref_belmemex_as_sect_id")

                For Each defined_combobox As ComboBox In ComboBoxSection.Items
                    If defined_combobox.Tag.GetType().ToString() = GetType(DataRow).ToString() Then
                        If defined_combobox.Tag("ref_belmemex_as_sect_id").ToString = selected_template_ref_id Then
                            ComboBoxSection.SelectedItem = defined_combobox
                            return_exit_setup = False
                            Exit Sub
                        End If
                    End If
                Next
            End If
            return_exit_setup = True
            Exit Sub
        Catch ex As Exception
            return_exit_setup = True
        End Try
    End Sub

    ''' <summary>
    ''' Finds the test entry whose DataRow test_type_id equals the key's value and skips entries
    ''' whose Tag is not a DataRow. With no match it selects index 0 and leaves the flag as it was;
    ''' only an exception sets it.
    ''' </summary>
    Private Sub setComboBoxTestValue(ByVal test_type_id As String, ByRef return_exit_setup As Boolean)
        Try
            With ComboBoxTest
                For Each defined_combobox As ComboBox In .Items
                    If defined_combobox.Tag.GetType().ToString() = GetType(DataRow).ToString() Then
                        If defined_combobox.Tag("test_type_id").ToString = test_type_id Then
                            .SelectedItem = defined_combobox
                            return_exit_setup = False
                            Exit Sub
                        End If
                    End If
                Next
                .SelectedIndex = 0
            End With
        Catch ex As Exception
            return_exit_setup = True
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the available-object list when it has at most one entry, then matches the DataRow
    ''' object_id column. No match selects index 0 and does not touch the flag.
    ''' </summary>
    Private Sub setComboBoxAvailableValue(ByVal object_id As String, ByRef return_exit_setup As Boolean)
        Try
            With ComboBoxAvailable
                If .Items.Count = 0 Or .Items.Count = 1 Then
                    LoadComboBoxAvailable()
                End If
                For Each defined_combobox As ComboBox In .Items
                    If defined_combobox.Tag.GetType().ToString() = GetType(DataRow).ToString() Then
                        If defined_combobox.Tag("object_id").ToString = object_id Then
                            .SelectedItem = defined_combobox
                            return_exit_setup = False
                            Exit Sub
                        End If
                    End If
                Next
                .SelectedIndex = 0
            End With
        Catch ex As Exception
            return_exit_setup = True
        End Try
    End Sub
    ''' <summary>
    ''' DataRow entries are compared after both times are converted for local display. Two stored
    ''' values therefore match when they show the same local date and time, even if their raw text
    ''' differs. Entries with a plain Tag are compared by exact text.
    ''' </summary>
    Private Sub setComboBoxDateValue(ByVal gmt_event As String, ByRef exit_setup As Boolean)
        Try
            With ComboBoxDate
                For Each defined_combobox As ComboBox In .Items
                    If defined_combobox.Tag.GetType().ToString() = GetType(DataRow).ToString() Then
                        If Global.belmemex.util.BelmemexTimeZoneInformation.DisplayDTForGMT_Event_UseLocal(_uiRef, defined_combobox.Tag("gmt_event").ToString) = Global.belmemex.util.BelmemexTimeZoneInformation.DisplayDTForGMT_Event_UseLocal(_uiRef, gmt_event) Then
                            .SelectedItem = defined_combobox
                            exit_setup = False
                            Exit Sub
                        End If
                    ElseIf defined_combobox.Tag.ToString = gmt_event Then
                        .SelectedItem = defined_combobox
                        exit_setup = False
                        Exit Sub
                    End If
                Next
                .SelectedIndex = 0
            End With
        Catch ex As Exception
            exit_setup = True
        End Try

    End Sub


    ''' <summary>
    ''' The designer opens the data only when a complete key can be built from the current combos
    ''' and asset selection.
    ''' </summary>
    Private Sub LinkLabelOpenObject_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim ref_type As New Global.belmemex.util.methodInterfaceObjects.BelmemexRefType
        If buildRefKey(Nothing, ref_type) Then
            CurrentDesigner.OpenData(ref_type)
        End If
    End Sub

    ''' <summary>
    ''' Loads data into the selected picture and rich text box and remembers the key for later combo
    ''' re-selection. It then refreshes the designer for the selected shape and sets SaveOnClose so
    ''' that closing the form offers to save the layout.
    ''' </summary>
    Private Sub LinkLabelInsertObject_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Try
            'need to load the designer data
            Dim ref_type As New Global.belmemex.util.methodInterfaceObjects.BelmemexRefType
            If buildRefKey(Nothing, ref_type) Then
                CurrentDesigner.LoadData(_selectedARCPicture, _selectedARCRtf, ref_type)
                _lastSelectedARCKeyObject = ref_type
                UpdateDesigner(_selectedARCShape)
                CurrentDesigner.SaveOnClose = True
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when every step finishes, and only then writes the finished key to the
    ''' ByRef argument. On False the argument is left unchanged, and key_array is never used. It
    ''' fails when no single asset or batch selection exists (a message is shown), when the chosen
    ''' section has no row, or when any step throws.
    ''' </summary>
    Private Function buildRefKey(Optional ByRef key_array As String() = Nothing, Optional ByRef return_belmemex_ref_type_object As Global.belmemex.util.methodInterfaceObjects.BelmemexRefType = Nothing) As Boolean
        'get valid object_id and test_type_id and section(template_key) to use as parameters in selecting the images
        'select each of the combo box options.
        buildRefKey = False
        Dim return_value As New Global.belmemex.util.methodInterfaceObjects.BelmemexRefType
        Try
            With Me
                Dim asset_org_site As String = ""
                Dim asset_uuid As String = ""
                If ValidateAndGetSingleAssetSelection(True, asset_org_site, asset_uuid) Then
                    ' The With target may be Nothing; its members are only read after the null
                    ' check, and an empty selection gives ObjectID "-1". A column lookup by name
                    ' in a DataRow ignores case, so "Object_ID" finds object_id.
                    With CType(.ComboBoxAvailable.SelectedItem, ComboBox)
                        If Not Me.ComboBoxAvailable.SelectedItem Is Nothing Then
                            If .Tag.GetType().ToString() = GetType(DataRow).ToString() Then
                                return_value.ObjectID = .Tag("Object_ID").ToString
                            Else
                                return_value.ObjectID = .Tag.ToString
                            End If
                        Else
                            return_value.ObjectID = "-1"
                        End If
                    End With
                    ' A batch report passes validation without ids. If the UI is in single-select
                    ' mode, the ids are then taken from the live selection.
                    If asset_org_site = "" And asset_uuid = "" And Not _reportDetails.isSingleMotor And _uiRef.activeselection.isSingleSelectMode Then
                        _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)
                        asset_org_site = _currentSelection.s_assetOrgSite
                        asset_uuid = _currentSelection.s_assetUUID
                    End If
                    return_value.SiteID = asset_org_site
                    return_value.AssetUUID = asset_uuid

                    ' Entries without a DataRow Tag, such as the placeholder, leave TestTypeID and
                    ' ComponentID unset, and these feed the event filters below.
                    With CType(.ComboBoxTest.SelectedItem, ComboBox)
                        If .Tag.GetType().ToString() = GetType(DataRow).ToString() Then
                            return_value.TestTypeID = .Tag("test_type_id").ToString
                            return_value.ComponentID = .Tag("belmemex_tech_class_id").ToString
                        End If
                    End With

                    Dim selected_belmemex_template_id As DataRow()
                    With CType(.ComboBoxSection.SelectedItem, ComboBox)
                        If .Tag.GetType().ToString() = GetType(DataRow).ToString() Then
                            ' The lookup uses the entry's own id, so a found row returns that same
                            ' id. Its real job is to confirm that the section exists in
                            ' section_by_asset_type; if it does not, the method returns False.
                            selected_belmemex_template_id = _dsSectionTypes.Tables("section_by_asset_type").Select("belmemex_as_sect_id='" & .Tag("belmemex_as_sect_id") & "'")
                            If selected_belmemex_template_id.Length > 0 Then
                                return_value.SectionID = selected_belmemex_template_id(0)("belmemex_as_sect_id")
                            Else
                                Return False
                            End If
                        End If
                    End With

                    With CType(.ComboBoxDate.SelectedItem, ComboBox)
                        ' Plain tags stand for relative choices. Baseline picks the newest
                        ' baseline event for the test type, and current picks the newest event for
                        ' the test type and section, both sorted by gmt_event descending. Any
                        ' other tag, or no matching rows, leaves GMTEvent and DisplayEventType
                        ' unset. A DataRow tag names one exact event.
                        If Not .Tag.GetType().ToString() = GetType(DataRow).ToString() Then
                            Select Case .Tag.ToString
                                Case CStr(Global.belmemex.util.methodInterfaceObjects.belmemexTestEventType.baseline)
                                    Dim baseline_events As DataRow()
                                    baseline_events = _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" + return_value.TestTypeID + "' AND baseline='True'", "gmt_event DESC")
                                    If baseline_events.Length > 0 Then
                                        return_value.GMTEvent = baseline_events(0)("gmt_event")
                                        return_value.DisplayEventType = CStr(.Tag)
                                    End If
                                Case CStr(Global.belmemex.util.methodInterfaceObjects.belmemexTestEventType.current)
                                    Dim current_event_events As DataRow()
                                    current_event_events = _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" + return_value.TestTypeID + "' AND belmemex_as_sect_id='" + return_value.SectionID + "'", "gmt_event DESC")
                                    If current_event_events.Length > 0 Then
                                        return_value.GMTEvent = current_event_events(0)("gmt_event")
                                        return_value.DisplayEventType = CStr(.Tag)
                                    End If
                                Case Else : Exit Select
                            End Select
                            'Skip GMTEvent is Not Required for All Dates and recent
                        Else
                            return_value.GMTEvent = .Tag("gmt_event").ToString
                            return_value.DisplayEventType = Global.belmemex.util.methodInterfaceObjects.belmemexTestEventType.static_test
                        End If
                    End With

                    If Not Me.ComboBoxType Is Nothing Then
                        ' For type "2", a lower time bound is recorded only when more than five
                        ' events exist. With seven events sorted newest first, index 4 is the
                        ' fifth newest; with exactly five, minGMTEvent stays unset.
                        If Me.ComboBoxType.SelectedItem.tag = "2" Then
                            Dim all_test_events As DataRow()
                            all_test_events = _dsTestEventsByAssetList.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" + return_value.TestTypeID + "' AND belmemex_as_sect_id='" + return_value.SectionID + "'", "gmt_event DESC")
                            If all_test_events.Length > 5 Then
                                return_value.minGMTEvent = all_test_events(4)("gmt_event")
                            End If
                        End If
                    End If

                    If Not .ComboBoxType.SelectedItem Is Nothing Then
                        With CType(.ComboBoxType.SelectedItem, ComboBox)
                            Dim object_type As String = .Tag
                            ' A shape tagged TAG_MESSAGE keeps that marker as its object type,
                            ' whatever the combo shows.
                            If Me._selectedARCShape.Tag = TAG_MESSAGE Then
                                'someone has tried a reset on the comboboxes and has not selected a date.
                                return_value.ObjectType = TAG_MESSAGE
                            Else
                                ' Both chart kinds collapse to "chart" and spread becomes
                                ' "spread". These are the strings setComboBoxTypeValue matches
                                ' when the key is read back.
                                Select Case object_type
                                    Case CStr(Global.belmemex.util.methodInterfaceObjects.belmemexTestObject.chart)
                                        return_value.ObjectType = CStr("chart")
                                    Case CStr(Global.belmemex.util.methodInterfaceObjects.belmemexTestObject.spread)
                                        return_value.ObjectType = CStr("spread")
                                    Case CStr(Global.belmemex.util.methodInterfaceObjects.belmemexTestObject.multi_test_chart)
                                        return_value.ObjectType = CStr("chart")
                                    Case Else
                                        return_value.ObjectType = object_type
                                End Select
                            End If
                        End With
                    End If

                    ' The translated "Select One" placeholder is saved as an empty name rather
                    ' than as placeholder text.
                    If Not .ComboBoxTest.SelectedItem.text = Global.belmemex.util.MultiLang.Translate("Select One") Then
                        return_value.TestName = .ComboBoxTest.SelectedItem.text
                    Else
                        return_value.TestName = ""
                    End If
                    If Not .ComboBoxSection.SelectedItem.text = Global.belmemex.util.MultiLang.Translate("Select One") Then
                        return_value.SectionName = .ComboBoxSection.SelectedItem.text
                    Else
                        return_value.SectionName = ""
                    End If
                    return_belmemex_ref_type_object = return_value
                    buildRefKey = True
                End If
            End With
        Catch ex As Exception
            buildRefKey = False
        End Try
    End Function

    ''' <summary>
    ''' Returns True, and fills the ByRef ids when they are known, in three cases. A batch report
    ''' that is not single-motor passes with no ids. Other non-single-motor reports pass only when
    ''' the live selection is a single select. Single-motor reports use the asset stored in the
    ''' report details.
    ''' </summary>
    Private Function ValidateAndGetSingleAssetSelection(Optional ByVal show_message As Boolean = False, Optional ByRef asset_org_site As String = "", Optional ByRef asset_site_id As String = "") As Boolean
        Try
            If _reportDetails.isBatch And Not _reportDetails.isSingleMotor Then
                ValidateAndGetSingleAssetSelection = True
            ElseIf Not _reportDetails.isSingleMotor Then
                _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)
                If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                    asset_org_site = _currentSelection.s_assetOrgSite
                    asset_site_id = _currentSelection.s_assetUUID
                    ValidateAndGetSingleAssetSelection = True
                End If
            Else
                asset_org_site = _reportDetails.asset_org_site
                asset_site_id = _reportDetails.asset_UUID
                ValidateAndGetSingleAssetSelection = True
            End If
        Catch ex As Exception
        Finally
            ' Runs in Finally, so when show_message is set, a swallowed exception, which leaves
            ' the default False, also shows the message.
            If ValidateAndGetSingleAssetSelection = False And show_message = True Then MessageBox.Show("Please Select a single Asset or a Group.  Notice Batch Selections and Reports do not have this capability.")
        End Try
    End Function

    ''' <summary>
    ''' Only reports that are neither batch nor single-motor respond to asset changes.
    ''' </summary>
    Public Sub AssetSelectionNotification()
        Try
            'ensure that the list of test events is current
            If Not _reportDetails.isBatch And Not _reportDetails.isSingleMotor Then
                _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)
                If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.SingleSelect Then
                    ' The event list for the newly selected asset is replaced before the section
                    ' combo is rebuilt and the combos are re-selected from the picture's key.
                    _dsTestEventsByAssetList = _pdo.getTestEventsByAssetList(_currentSelection.s_assetOrgSite, _currentSelection.s_assetUUID)
                    buildComboSectionTypes()
                    InitDataComboboxes(True)
                Else
                    ' Without a single selection both datasets are cleared, so event lookups in
                    ' buildRefKey cannot use a previous asset.
                    _dsTestEventsByAssetList = Nothing
                    _dsDistinctSectionTypeIDs = Nothing
                End If
                ' The date combo and the current-selection text are reloaded in both cases.
                LoadComboBoxDate()
                LoadrtfCurrentSelection()
            End If
        Catch ex As Exception
            ' After a failure the datasets are cleared, not left half updated, and the message is
            ' shown.
            _dsTestEventsByAssetList = Nothing
            _dsDistinctSectionTypeIDs = Nothing
            System.Windows.Forms.MessageBox.Show(ex.Message)

        End Try
    End Sub

#Region " OnClosing"
    Protected Overrides Sub OnClosed(e As EventArgs)
        MyBase.OnClosed(e)
    End Sub

    ''' <summary>
    ''' Offers to save only when the report is editable and data was inserted. The form is
    ''' unregistered from clsFormRef after saving, or straight away when no save is needed.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        MyBase.OnClosing(e)
        Try
            If Not _reportDetails.isPrintOnly And CurrentDesigner.SaveOnClose Then
                If MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Would you like to save this report layout?"), Global.belmemex.util.MultiLang.Translate("Save Report"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                    Cursor.Current = Cursors.AppStarting
                    If Not _reportDetails.rptSaved Then
                        ' A report that was never saved needs save-as details first. If the user
                        ' does not supply them, the close is cancelled and the method returns
                        ' before unregistering, so the form stays open and registered.
                        If Not setSaveAsProperties() Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                    'save and exit
                    saveCurrentReportObject(False)
                End If
            End If
            ' A No answer skips the save, but the form is still unregistered. An exception thrown
            ' earlier skips this step and shows the message instead.
            clsFormRef.remove_DesignerForm(Me)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        Finally
            ' The cursor is reset here, so it is restored even after the early exit that cancels
            ' the close.
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Refreshes both rich text header blocks; any error is ignored, so one failed block can leave
    ''' the other unrefreshed.
    ''' </summary>
    Private Sub InitReportHeaderSection()
        Try
            LoadrtfReportDetails()
            LoadrtfCurrentSelection()
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
