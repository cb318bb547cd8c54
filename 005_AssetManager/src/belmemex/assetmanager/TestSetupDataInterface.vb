' Holds one asset's test setup DataSet and answers lookups and edits against its tables in memory.
' Each constructor first stores the ui object and gets its "pdl" component, which is needed to
' fetch the dataset. The dataset is either passed in or fetched by org site and UUID, taken from
' the ui's active selection when none is given. Every other method filters a named table with
' DataTable.Select, so all of them need that dataset to be loaded.
Namespace belmemex.assetmanager
  Public Class TestSetupDataInterface

    Private ui As Object
    Private pdo As Object
    Private dsTestSetup As DataSet

    ''' <summary>
    ''' A Nothing dataset makes the constructor read the asset from ui.activeselection and fetch the
    ''' dataset through the "pdl" component.
    ''' </summary>
    Public Sub New(ByRef uiRef As Object, Optional ByRef testSetupDataset As DataSet = Nothing)
      SetUiAndPdoRef(uiRef)
      If testSetupDataset IsNot Nothing Then
        dsTestSetup = testSetupDataset
      Else
        Dim assetOrgsite As String = ui.activeselection.assetorgsite
        Dim assetUUID As String = ui.activeselection.assetUUID
        dsTestSetup = GetTestSetupDataset(assetOrgsite, assetUUID)
      End If
    End Sub

    Public Sub New(ByRef uiRef As Object, assetOrgSite As String, assetUUID As String)
      SetUiAndPdoRef(uiRef)
      dsTestSetup = GetTestSetupDataset(assetOrgSite, assetUUID)
    End Sub

    ''' <summary>
    ''' Must run before GetTestSetupDataset, because that call goes through pdo.
    ''' </summary>
    Private Sub SetUiAndPdoRef(ByRef uiRef As Object)
      If uiRef IsNot Nothing Then
        ui = uiRef
      Else
        Throw New ArgumentNullException("UI is Null")
      End If
      pdo = ui.getcomponentref("pdl")
      If pdo Is Nothing Then
        Throw New Exception("Could not find the PDO when attempting to retrieve it from within TestSetupDataInterface")
      End If
    End Sub

    Public Function GetAmbientTemperature() As Single
      ' Reads the first row whose eu_type_code is '41', converted implicitly to Single; with no
      ' matching row, indexing (0) throws.
      Return dsTestSetup.Tables("q_belmemex_ts_num_data_by_asset").Select("eu_type_code='41'")(0).Item("data_value")
    End Function

    ''' <summary>
    ''' The two filters skip on different tests: sectionID 0 still filters on section, while
    ''' techTypeID 0 is treated like -1 and skipped.
    ''' </summary>
    Public Function GetTestLocationsForThisAsset(Optional sectionID As Integer = -1, Optional techTypeID As Integer = -1, Optional hasDrive As Integer = 0) As List(Of String())
      Dim testLocationsAL As New List(Of String())

      Dim criteria As String = ""
      If sectionID > -1 Then
        criteria &= "belmemex_as_sect_id=" & sectionID
      End If
      If techTypeID > 0 Then
        If criteria <> "" Then criteria &= " and "
        criteria &= "belmemex_tech_class_id=" & techTypeID
      End If
      ' has_drive is always filtered on. For example, sectionID=3, techTypeID=-1 and hasDrive=0
      ' give "belmemex_as_sect_id=3 and has_drive=0".
      If criteria <> "" Then criteria &= " and "
      criteria &= "has_drive=" & hasDrive

      Dim testLocations = dsTestSetup.Tables("q_belmemex_test_locations_by_asset_id").Select(criteria)
      ' Only the first matching location is used, and if nothing matches, the index throws.
      Dim testLocationId As Integer = testLocations(0).Item("test_loc_id")
      ' Only items with display=1 are kept, sorted by ordering_seq ascending.
      Dim locationItems = dsTestSetup.Tables("q_belmemex_test_loc_items_by_location").Select("test_loc_id=" & testLocationId & " and display=1", "ordering_seq asc")

      Dim itemDescription As String
      Dim itemPK As String
      Dim itemOrdering As Integer
      For Each row In locationItems
        itemDescription = row("name")
        itemPK = row("test_loc_item_id")
        itemOrdering = row("ordering_seq")
        ' Each entry is {label, test_loc_item_id}; ordering_seq 2 with name "Inlet" gives "2 -
        ' Inlet", while a negative ordering_seq shows the name alone.
        If itemOrdering > -1 Then
          testLocationsAL.Add({itemOrdering & " - " & itemDescription, itemPK})
        Else
          testLocationsAL.Add({itemDescription, itemPK})
        End If
      Next

      Return testLocationsAL
    End Function

    ''' <summary>
    ''' Any failure, including no matching row, is caught and reported as -1.
    ''' </summary>
    Public Function GetCurrentTestLocItemID(assetSectionId As Integer, testTypeId As Integer) As Integer
      Try
        Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & testTypeId & "' and belmemex_as_sect_id = '" & assetSectionId & "'")
        Dim locationID As Integer = rows(0).Item("test_loc_item_id")
        Return locationID
      Catch ex As Exception
        'No current location id
        Return -1
      End Try
    End Function


    ''' <summary>
    ''' Same lookup as GetCurrentTestLocItemID but returns the row's "ordering" column, again -1 on
    ''' no match or error.
    ''' </summary>
    Public Function GetCurrentTestLocIndex(assetSectionID As Integer, testTypeID As Integer) As Integer
      Try
        Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & testTypeID & "' and belmemex_as_sect_id = '" & assetSectionID & "'")
        Dim locationIndex As Integer = rows(0).Item("ordering")
        Return locationIndex
      Catch ex As Exception
        'No current location id
        Return -1
      End Try
    End Function

    Public Sub SaveTestLocation(testLocItemId As String, assetSectionID As Integer, testTypeId As Integer)
      Try
        Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & testTypeId & "' and belmemex_as_sect_id = '" & assetSectionID & "'")
        ' Zero or several matching rows leave the data unchanged without an error.
        If rows.Length = 1 Then
          rows(0).Item("test_loc_item_id") = testLocItemId
        End If
        ' AcceptChanges marks every pending change in the whole dataset as unchanged, not just
        ' this row.
        dsTestSetup.AcceptChanges()
      Catch ex As Exception
        ' Any failure is replaced by a translated message, and the original exception is not
        ' attached.
        Throw New Exception(Global.belmemex.util.MultiLang.Translate("Failed to save the selected test location"))
      End Try
    End Sub

    Public Sub SaveAmbientTemperature(ambientTemp As Single, testTypeId As Integer)
      Dim rows = dsTestSetup.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id = '" & testTypeId & "' and ts_nc_id='16'")
      ' Only the first matching row is updated, and no match does nothing; unlike
      ' SaveTestLocation, this does not call AcceptChanges.
      If rows.Length > 0 Then rows(0).Item("data_value") = ambientTemp
    End Sub

    Private Function GetTestSetupDataset(assetOrgSite As String, assetUUID As String) As DataSet
      Try
        ' pdo is late-bound, so this call is resolved at run time, and any failure is rethrown as
        ' a translated message.
        Dim dataset As DataSet = pdo.getTestSetupDatasetByAsset(assetOrgSite, assetUUID)
        Return dataset
      Catch e As Exception
        Throw New Exception(Global.belmemex.util.MultiLang.Translate("There was an error when attempting to retrieve the asset's setup dataset"))
      End Try
    End Function

    Public Function GetTestLocationRow(testLocItemID As Integer) As DataRow
      Dim rows = dsTestSetup.Tables("q_belmemex_test_loc_items_by_location").Select("test_loc_item_id='" & testLocItemID & "'")
      ' Returns Nothing when no item has that id.
      If rows.Length > 0 Then Return rows(0)
      Return Nothing
    End Function

    Public ReadOnly Property TestSetupDataset As DataSet
      Get
        ' Returns the same DataSet instance, so callers' edits are seen by every lookup here.
        Return dsTestSetup
      End Get
    End Property

  End Class
End Namespace
