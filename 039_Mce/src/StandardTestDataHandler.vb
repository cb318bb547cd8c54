' Wraps one test event's data, loaded once through pdo into a DataSet, and exposes reads and
' in-memory edits of ambient temperature and resistance rows picked by mloc type id. The
' constructor stores the references and the selection, loads the over-range list, then loads the
' test data, so every other member works against that single cached ds. Corrected-value updates go
' through UpdateValuesIncludingOverrange, which may replace the written value and status after an
' over-range check. SaveTestData posts the whole modified dataset, and the setup dataset is
' fetched lazily from the asset row.
Imports ZenroLin
Imports belmemex.util
Imports System.Data
Imports belmemex.bll
Public Class StandardTestDataHandler
    Implements ITestTemperatureDataHandler, IStandardTestDataHandler

    ''' <summary>
    ''' Filter values for belmemex_mloc_type_id; each MEASURED id is paired with its CORRECTED id in
    ''' the update methods below.
    ''' </summary>
    Const AMBIENT_TEMP_BELMEMEX_MLOC_TYPE_ID As Integer = 39
    Const CORRECTED_ResToGround_BELMEMEX_MLOC_TYPE_ID As Integer = 15
    Const MEASURED_ResToGround_BELMEMEX_MLOC_TYPE_ID As Integer = 50
    Const CORRECTED_Phase1ToPhase2_BELMEMEX_MLOC_TYPE_ID As Integer = 46
    Const MEASURED_Phase1ToPhase2_BELMEMEX_MLOC_TYPE_ID As Integer = 29

    ''' <summary>
    ''' ds is the one dataset every getter and updater reads and writes; dsOverRange is set once in
    ''' the constructor, dsTestSetup on first request.
    ''' </summary>
    Private ui As Object, pdo As Object, ds As DataSet, dsTestSetup As DataSet, dsOverRange As DataSet
    Private selectedData As TestDataIdentifierArgs

    Public Sub New(ByRef uiRef As Object, ByRef pdoRef As Object, dataArgs As TestDataIdentifierArgs)
        If uiRef IsNot Nothing Then
            ui = uiRef
        Else
            Throw New ArgumentNullException("UI ref cannot be null")
        End If

        If pdoRef IsNot Nothing Then
            pdo = pdoRef
        Else
            Throw New ArgumentNullException("PDO ref cannot be null")
        End If

        ' Must be stored before GetTestDataDataset runs, since that method reads it.
        selectedData = dataArgs

        'setup overrange list
        dsOverRange = pdo.getMlocOverRangeList

        ' ds is still Nothing here, so this call queries pdo rather than returning a cached set.
        ds = GetTestDataDataset()
    End Sub

    Public Function GetCurrentTemperature() As Single Implements ITestTemperatureDataHandler.GetCurrentTemperature
        ' Only the first matching row is used; with no match, indexing (0) throws
        ' IndexOutOfRangeException.
        Dim mlocRows = ds.Tables("q_belmemex_test_event_num_data").Select($"belmemex_mloc_type_id='{AMBIENT_TEMP_BELMEMEX_MLOC_TYPE_ID}'")
        Return mlocRows(0)("data_value")
    End Function

    Public Sub UpdateBaseAmbientTemperature(newAmbTemp As Single) Implements ITestTemperatureDataHandler.UpdateBaseAmbientTemperature
        Dim mlocRows = ds.Tables("q_belmemex_test_event_num_data").Select($"belmemex_mloc_type_id='{AMBIENT_TEMP_BELMEMEX_MLOC_TYPE_ID}'")
        ' Changes only the in-memory row; nothing is stored until SaveTestData.
        mlocRows(0)("data_value") = newAmbTemp
    End Sub

    Public Function GetMeasuredPhaseToGroundMOhms() As Single Implements ITestTemperatureDataHandler.GetMeasuredPhaseToGroundMOhms
        Dim mlocRows = ds.Tables("q_belmemex_test_scalar_data").Select($"belmemex_mloc_type_id='{MEASURED_ResToGround_BELMEMEX_MLOC_TYPE_ID}'")
        Return mlocRows(0)("data_value")
    End Function
    Public Function GetMeasuredPhase1ToPhase2Mohms() As Single Implements ITestTemperatureDataHandler.GetMeasuredPhase1ToPhase2Mohms
        Dim mlocRows = ds.Tables("q_belmemex_test_scalar_data").Select($"belmemex_mloc_type_id='{MEASURED_Phase1ToPhase2_BELMEMEX_MLOC_TYPE_ID}'")
        Return mlocRows(0)("data_value")
    End Function

    Public Sub UpdateResToGroundCorrectedMohms(mohmsCorrected As Single) Implements ITestTemperatureDataHandler.UpdateResToGroundCorrectedMohms
        ' The measured id gates the write through its lc_status; the corrected id is the row
        ' written.
        UpdateValuesIncludingOverrange(mohmsCorrected, MEASURED_ResToGround_BELMEMEX_MLOC_TYPE_ID, CORRECTED_ResToGround_BELMEMEX_MLOC_TYPE_ID)
    End Sub
    Public Sub UpdatePhase1ToPhase2CorrectedMohms(mohmscorrected As Single) Implements ITestTemperatureDataHandler.UpdatePhase1ToPhase2CorrectedMohms
        UpdateValuesIncludingOverrange(mohmscorrected, MEASURED_Phase1ToPhase2_BELMEMEX_MLOC_TYPE_ID, CORRECTED_Phase1ToPhase2_BELMEMEX_MLOC_TYPE_ID)
    End Sub


    ''' <summary>
    ''' Example: if the measured row's lc_status is 1, nothing changes; if 0, the corrected value is
    ''' written, then the status left after CheckForOverRange (starting at 0, sample -1) goes to
    ''' lc_status and, if nonzero, the sample replaces data_value.
    ''' </summary>
    Private Sub UpdateValuesIncludingOverrange(ByVal correctedMeasuredValue As Single, ByVal measuredMlocId As Integer, ByVal correctedMlocId As Integer)
        Try

            'check if measured value is over range, don't update corrected value if it is
            Dim mlocStatus As Integer = ds.Tables("q_belmemex_test_scalar_data").Select($"belmemex_mloc_type_id='{measuredMlocId}'")(0)("lc_status")
            If mlocStatus > 0 Then
                Return
            End If


            'Place the corrected data in the gui object
            Dim mlocRows = ds.Tables("q_belmemex_test_scalar_data").Select($"belmemex_mloc_type_id='{correctedMlocId}'")
            mlocRows(0)("data_value") = correctedMeasuredValue


            'Ensure that overranges regarding are considered
            Dim evtTypeId As Integer = ds.Tables("q_belmemex_test_event_num_data").Select($"belmemex_mloc_type_id='71'")(0)("data_value")
            ' Tech type is read from the corrected row itself, not the measured one.
            Dim iPmdaTechTypeId As Integer = CInt(ds.Tables("q_belmemex_test_scalar_data").Select(String.Format("belmemex_mloc_type_id='{0}'", correctedMlocId))(0).Item("belmemex_tech_type_id"))
            Dim stCurrentStatus As Integer = 0
            Dim stOverRangeSample As Integer = -1
            Dim stOverRangeResult As String = ""
            Dim OverRangeId As Integer = 0
            ClsUtil.CheckForOverRange(stOverRangeResult, OverRangeId, correctedMlocId, correctedMeasuredValue, dsOverRange, evtTypeId, iPmdaTechTypeId, stCurrentStatus, stOverRangeSample)

            mlocRows = ds.Tables("q_belmemex_test_scalar_data").Select($"belmemex_mloc_type_id='{correctedMlocId}'")
            mlocRows(0)("lc_status") = stCurrentStatus

            'Either way need to reset the sample because the very lowest overrange would not be overwritten otherwise
            If stCurrentStatus Then
                mlocRows = ds.Tables("q_belmemex_test_scalar_data").Select($"belmemex_mloc_type_id='{correctedMlocId}'")
                mlocRows(0)("data_value") = stOverRangeSample
            End If
        Catch ex As Exception
            ' Any failure, including a missing row, is shown and not rethrown; writes made before
            ' the failure stay in ds.
            Debug.DisplayError(ex)
        End Try
    End Sub

    Public ReadOnly Property ModifiedDataset As DataSet
        Get
            ' Returns the same instance the handler edits, so callers see all pending changes.
            Return ds
        End Get
    End Property

    Public Function GetTestDataDataset() As DataSet
        If ds Is Nothing Then
            ' The test date is normalized once, then converted twice: for the selection's TestType
            ' and for type 17; both go to the query.
            With selectedData

                'Handling of dates is a mess and hopefully code consolidates it is successful enough
                'to remove unnecessary garbage that makes it very difficult to parse out date handling logic
                Dim queryDateString = General.ConvertDateToStandardFormat(.TestDate)
                Dim testdateStandardized = General.convertTestDateTimeStandardFormat(queryDateString, .TestType)
                Dim firstBaseTemperatureTestDate = General.convertTestDateTimeStandardFormat(queryDateString, 17)

                ds = pdo.getBelmeMexTestDataDataSet(.Selection.AssetOrgSite, .Selection.AssetUUID, CInt(.SectionType), CInt(.TestType), testdateStandardized, firstBaseTemperatureTestDate, False)
            End With
        End If
        Return ds
    End Function

    Public Function SaveTestData() As ChangeResult Implements IStandardTestDataHandler.SaveTestData
        Dim changeResult As ChangeResult
        Try
            ' Any exception becomes Failure and is discarded; the site code is read late-bound
            ' from ui.
            pdo.postTestChanges(ds, , , ui.activeSelection.site.site_code)
            changeResult = ChangeResult.Success
        Catch ex As Exception
            changeResult = ChangeResult.Failure
        End Try
        Return changeResult
    End Function

    Public Function GetTestTypeId() As Integer Implements IStandardTestDataHandler.GetTestTypeId
        ' Reads the first event row; an empty table makes the index throw.
        Return CInt(ds.Tables("q_belmemex_test_event_by_asset").Select()(0)("test_type_id"))
    End Function

    Public Function ContainsPhase1ToPhase2Test() As Boolean Implements ITestTemperatureDataHandler.ContainsPhase1ToPhase2Test
        Dim mlocRows = ds.Tables("q_belmemex_test_scalar_data").Select($"belmemex_mloc_type_id='{CORRECTED_Phase1ToPhase2_BELMEMEX_MLOC_TYPE_ID}'")
        ' Presence of the corrected row only; the measured getters look up a separate row.
        Return If(mlocRows.Length > 0, True, False)
    End Function

    Public Function ContainsPhaseToGroundTest() As Boolean Implements ITestTemperatureDataHandler.ContainsPhaseToGroundTest
        Dim mlocRows = ds.Tables("q_belmemex_test_scalar_data").Select($"belmemex_mloc_type_id='{CORRECTED_ResToGround_BELMEMEX_MLOC_TYPE_ID}'")
        Return If(mlocRows.Length > 0, True, False)
    End Function

    Public Function GetAssetUUID() As String Implements IStandardTestDataHandler.GetAssetUUID
        Return ds.Tables("q_belmemex_test_event_by_asset").Select()(0)("asset_UUID").ToString
    End Function

    Public Function GetTestSetupdDs() As System.Data.DataSet Implements ITestTemperatureDataHandler.GetTestSetupdDs
        ' Fetched once and cached, keyed by the first event row's org site and asset UUID.
        If dsTestSetup Is Nothing Then
            With ds.Tables("q_belmemex_test_event_by_asset").Select()(0)
                dsTestSetup = pdo.getTestSetupDatasetByAsset(.Item("asset_org_site"), .Item("asset_UUID").ToString)
            End With
        End If
        Return dsTestSetup
    End Function

    Public Function GetBelmemexAssetSectionId() As Integer Implements IStandardTestDataHandler.GetBelmemexAssetSectionId
        ' Taken from the same first event row as the other asset getters.
        Return CInt(ds.Tables("q_belmemex_test_event_by_asset").Select()(0)("belmemex_as_sect_id"))
    End Function
End Class
