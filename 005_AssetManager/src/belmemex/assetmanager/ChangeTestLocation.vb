Imports AssetManager.belmemex.assetmanager.belmemexTestSetupEnum

Namespace belmemex.assetmanager
    ''' <summary>
    ''' The change test location tools's purpose is to gather up the information necessary to change the name on the displayed test.
    ''' This object controls the series of events necessary to get the information together and display the FormChangeTestLocation form
    ''' </summary>
    Public Class ChangeTestLocation
        ''' <summary>
        ''' Late-bound reference to the main UI. Its members are resolved only at run time, so a
        ''' misspelled member fails only when that line executes.
        ''' </summary>
        Private ui As Object

        'Objects Needed for the functions of this class
        Private _formChangeTestLocation As FormChangeTestLocation
        Private _setupDS As DataSet
        Private _assetSectionId As String
        Private _belmeMexTechTypeID As String
        Private _testTypeId As Integer
        Private _testSetupInterface As TestSetupDataInterface
        Private _testData As DataSet
        Private _gmtEvent As String
        Private _assetOrgSite As String
        Private _assetUUID As String
        Private _testLocationsList As List(Of String())
        Private _disableButtons As Boolean

        ' Active Instance of this class
        Public Sub New(ByRef ui_ref As Object, asset_test_data_dataset As DataSet, gmt_event_time_string As String)

            ' Checked before the Try so the caller gets ArgumentNullException rather than the
            ' generic exception below.
            If Not ui_ref Is Nothing Then
                Me.ui = ui_ref 'set the UI the reference to the main UI
            Else
                Throw New System.ArgumentNullException("UI is Null")
            End If

            _testData = asset_test_data_dataset
            _gmtEvent = gmt_event_time_string

            ' A missing table, an empty table or no row matching gmt_event all end in the single
            ' generic exception below. The cause is not kept as an inner exception.
            Try
                _testTypeId = CInt(_testData.Tables("q_belmemex_test_event_num_data").Rows(0).Item("test_type_id"))
                _assetSectionId = CStr(_testData.Tables("q_belmemex_test_event_num_data").Rows(0).Item("belmemex_as_sect_id"))
                _assetOrgSite = CStr(_testData.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("asset_org_site"))
                _assetUUID = _testData.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("asset_UUID").ToString
                ' gmt_event is compared as text, so the time string must match the stored value
                ' exactly.
                _belmeMexTechTypeID = CStr(_testData.Tables("q_belmemex_test_event_by_asset").Select("gmt_event='" + gmt_event_time_string + "'")(0).Item("belmemex_tech_class_id"))

                _testSetupInterface = New TestSetupDataInterface(ui, _assetOrgSite, _assetUUID)
                _setupDS = _testSetupInterface.TestSetupDataset()

                ' Users without the writeasset right still see the form, but its buttons are
                ' disabled.
                If (ui.activeselection.agentrights.checkrights(agentRightsEnum.writeasset) = False) Then
                    _disableButtons = True
                End If
            Catch e As Exception
                'Broad catch all, this guy will error if one of the expected values is unavailable
                Throw New Exception("Could not retrieve necessary data to change the test location")
            End Try
        End Sub


        Private Function GetOriginalTestLocationName(gmt_event_time_string As String) As String
            Dim row As DataRow = _testData.Tables("q_belmemex_test_event_by_asset").Select("gmt_event='" + gmt_event_time_string + "'")(0)
            Return CStr(row("Test_loc_name"))
        End Function

        ''' <summary>
        ''' Throws IndexOutOfRangeException when no event row matches the time string.
        ''' </summary>
        Private Function GetOriginalTestLocationID(gmt_event_time_string As String) As String
            Dim row As DataRow = _testData.Tables("q_belmemex_test_event_by_asset").Select("gmt_event='" + gmt_event_time_string + "'")(0)
            Return CStr(row("test_loc_item_id"))
        End Function

        ''' <summary>
        ''' This function is an event in it's default UI-less state and is triggered by FormChangeTestLocation.vb
        ''' It makes the test location form appear with the various location available
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub OpenTestLocationsForm()
            ' Hide the ChangeTestLocationForm while the selectTestLocationForm is active
            '========================================================
            _formChangeTestLocation.WindowState = FormWindowState.Minimized

            ' The change form is minimized while this picker is open and restored after ShowDialog
            ' returns.
            Dim formSelectTestLocation As New FormTestLocSelection

            ' get the drive_on_asset value
            '========================================================
            Dim drv_on_asset As Integer = ui.activeselection.asset.drive_on_asset

            ' get the excitation type of the asset
            '========================================================
            Dim excite_type As Integer = ui.activeselection.asset.excite_type
            Dim testLocations As FormChangeTestLocation.cboBoxItemTestLocation

            ' Needs a selected item. Its location id is passed to the picker as the current
            ' location.
            testLocations = CType(_formChangeTestLocation.testLocations.SelectedItem, Global.AssetManager.FormChangeTestLocation.cboBoxItemTestLocation)
            ' Set data and display the form
            '========================================================
            Call formSelectTestLocation.formInitialize(_setupDS, _testTypeId, CInt(_assetSectionId), CInt(_belmeMexTechTypeID), CInt(drv_on_asset), CInt(excite_type), False, testLocations.getTestLocItemID, False)
            formSelectTestLocation.ShowDialog()
            _formChangeTestLocation.WindowState = FormWindowState.Normal
            ' The index is stored as text and later parsed to index _testLocationsList. It is only
            ' meaningful if the picker lists locations in the same order.
            _formChangeTestLocation.TestLocationIndex = CStr(formSelectTestLocation.cboTestLocation.SelectedIndex)
        End Sub

        Public Sub OpenChangeForm()
            ' The id comes back as a string and is converted here to Integer.
            Dim original_test_location_id As Integer
            ' Query the facility to get the list of possible locaions
            _testLocationsList = _testSetupInterface.GetTestLocationsForThisAsset(CInt(_assetSectionId), CInt(_belmeMexTechTypeID), 0)

            ' Get the original test location id 
            original_test_location_id = GetOriginalTestLocationID(_gmtEvent)

            ' Create the form and pass in the necessesary parameters. The form will handle the initialization and UI effects but will query to UI object for the initial form parameters and return object 
            ' depending on what form is displayed, the form can give access to other form functionalities as needed
            _formChangeTestLocation = New FormChangeTestLocation(_testLocationsList, original_test_location_id)
            ' Must happen before ShowDialog, which blocks until the dialog closes.
            If _disableButtons Then
                _formChangeTestLocation.DisableButtons()
            End If
            ' Link the event that will be called when this event is called in the lower form
            AddHandler Me._formChangeTestLocation.ShowTestLocations, AddressOf OpenTestLocationsForm

            ' Show the form
            If (_formChangeTestLocation.ShowDialog() = DialogResult.OK) Then
                ' Element (1) of the chosen location entry is taken as its test_loc_item_id.
                ' Nothing is saved unless the dialog returns OK.
                SaveNewTestLocation(CInt(_testLocationsList(CInt(_formChangeTestLocation.TestLocationIndex))(1)), _testData, _gmtEvent)
            End If
        End Sub


        ''' <summary>
        ''' Writes the new location into the event row and posts it, then refreshes the test
        ''' history. Nothing is saved when the location is unchanged or the new location row is not
        ''' found.
        ''' </summary>
        Public Sub SaveNewTestLocation(new_test_loc_item_id As Integer, scalar_data_dataset As DataSet, gmt_event_time_string As String)
            Dim original_test_loc_item_id As String
            Dim new_test_location_row As DataRow
            Dim test_location_event As DataRow

            Try
                ' Get the original test location id name
                original_test_loc_item_id = GetOriginalTestLocationID(gmt_event_time_string)

                ' Check if the location has changed
                If Not (CDbl(original_test_loc_item_id) = new_test_loc_item_id) Then
                    ' Retrieive the new test location information (probably from the shared facility)
                    new_test_location_row = _testSetupInterface.GetTestLocationRow(new_test_loc_item_id)

                    If Not (new_test_location_row Is Nothing) Then
                        ' Get the original datarow
                        test_location_event = _testData.Tables("q_belmemex_test_event_by_asset").Select("gmt_event='" + gmt_event_time_string + "'")(0)

                        ' Copy the new info to the old datarow
                        test_location_event("test_loc_item_id") = new_test_location_row("test_loc_item_id")
                        ' The new location's name fills both the type name and the location name
                        ' of the event.
                        test_location_event("test_loc_type_id") = new_test_location_row("test_loc_type_id")
                        test_location_event("test_loc_type_name") = new_test_location_row("name")
                        test_location_event("Test_Loc_name") = new_test_location_row("name")

                        'Save the data
                        ui.getcomponentref("pdl").postTestChanges(_testData, , , ui.activeSelection.site.site_code)

                        'Refresh
                        AssetInterface.GetInstance().RefreshTestHistory(_assetUUID)
                    End If
                Else
                    ' Do Nothing as the original location equals the new location that was passed in
                End If
            Catch e As Exception
                ' Any failure is rethrown with a translated prefix and the original message. The
                ' original exception is not kept as an inner exception.
                Throw New Exception(Global.belmemex.util.MultiLang.Translate("Failed to save the new test location: ") + e.Message())
            End Try
        End Sub

    End Class
End Namespace
