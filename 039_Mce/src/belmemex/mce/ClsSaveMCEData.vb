' Fills a DataSet template with one test's event record and its measurements, taking results from
' the parent test form and session state from the shared UI reference. Each test kind (PIDA,
' Standard, RIC, Bar, Step) has up to three fillers: settings go into
' belmemex_test_event_num_data, scalar results with status codes into mevent_num_data, and sample
' arrays into belmemex_sp_raw_data. FillTestEventData and FillGMTEvent stamp the event header and
' timestamps. The private asset, time and class fields are the keys copied onto rows, which are
' found by belmemex_mloc_type_id and edited in place. Option Strict Off lets the PForm and UI
' member calls bind at run time, so the constructor's references and setParentForm must both be in
' place before any filler runs. The class can also refresh the asset's history through the
' AssetManager component and offer to compose a test message through Messaging.
Option Strict Off

Imports C1.Win.C1Chart
Imports belmemexTESTMCEAPPLIB
Imports belmemex.util



Namespace belmemex.mce
Public Class ClsSaveMCEData
    ''' <summary>
    ''' Parent test form, typed as Object so every member read from it (PIDATestVoltage, StandardRes
    ''' and the rest) is resolved by name at run time; a member the form lacks fails only when that
    ''' filler runs, not at compile time.
    ''' </summary>
    Public PForm As Object
    Private _RawData_Int16() As Int16
    Private _RawData_SGL() As Single
    ''' <summary>
    ''' Together with _AssetUUID and _GMTTestDateTime, this is the key that the fillers copy onto
    ''' the event row and onto each child row, so every row written for one test carries the same
    ''' site, asset and event time.
    ''' </summary>
    Private _AssetSiteId As String
    Private _AssetUUID As String
    Private _GMTTestDateTime As String
    Private _BelmemexAssetSectionId As Int32
    Private _BelmemexTechClassName As String
    Private _BelmemexTechClassId As Int32
    Private _TestTypeId As Int32
    Private _AdjustedRawData() As Double
    ''' <summary>
    ''' Held as text but compared with the number 0 in FillTestEventData, which under Option Strict
    ''' Off converts the text to a number, so it must hold numeric text; a value of "0" leaves
    ''' tester_id at its template value.
    ''' </summary>
    Private _unitID As String
    Private _agentName As String
    ''' <summary>
    ''' Written to the event row's baseline column as 1 or 0; the lc_ispending columns are decided
    ''' separately from the current application mode, not from this flag.
    ''' </summary>
    Private _isBaseline As Boolean
    Private _testLocItemID As Integer

    ''' <summary>
    ''' UI, PdO and assemblyLocation all read through references, which only the constructor
    ''' assigns, so they throw NullReferenceException if the class was built with Nothing.
    ''' </summary>
    Public ReadOnly Property UI() As Object
        Get
            Return references.UI
        End Get
    End Property
    Public ReadOnly Property PdO() As Object
        Get
            Return references.Pdo
        End Get
    End Property
    Public ReadOnly Property assemblyLocation As String
        Get
            Return references.Location
        End Get
    End Property
    Private references As ReferenceObjects

    ''' <summary>
    ''' Must be assigned before any filler that reads PForm runs, because those fillers make
    ''' late-bound calls on whatever object is stored here.
    ''' </summary>
    Public WriteOnly Property setParentForm As Object
        Set(value As Object)
            PForm = value
        End Set
    End Property

    ''' <summary>
    ''' Select() with no filter returns every row, but only the first is written, so the template
    ''' must already hold at least one belmemex_test_event row or the index throws. Rows are changed
    ''' in place, so the caller's DataSet sees the values without any return.
    ''' </summary>
    Private Sub FillTestEventData(ByRef TestDataTemplate As DataSet)

        'populate the belmemex_test_event table (only one row)

        Dim tableDR() As DataRow
        tableDR = TestDataTemplate.Tables("belmemex_test_event").Select()
        tableDR(0)("asset_org_site") = _AssetSiteId
        tableDR(0)("asset_UUID") = _AssetUUID
        tableDR(0)("gmt_event") = _GMTTestDateTime
        tableDR(0)("belmemex_as_sect_id") = _BelmemexAssetSectionId
        tableDR(0)("test_type_id") = _TestTypeId
        tableDR(0)("belmemex_tech_class_id") = _BelmemexTechClassId
        tableDR(0)("belmemex_tech_name") = _BelmemexTechClassName
        ' Baseline is stored as 1 for True and 0 for False rather than as a Boolean.
        If _isBaseline = True Then tableDR(0)("baseline") = 1 Else tableDR(0)("baseline") = 0
        tableDR(0)("user_initials") = _agentName
        ' When _unitID is "0" no tester is recorded and the column keeps whatever the template row
        ' held.
        If _unitID <> 0 Then tableDR(0)("tester_id") = _unitID
        ' A serial number is recorded only when the UI reports M-series hardware; otherwise
        ' serial_number is not touched.
        If UI.isMseries Then tableDR(0)("serial_number") = UI.activeselection.hardware.SerialID
        tableDR(0)("test_loc_item_id") = _testLocItemID
        ' Pending is derived from the active selection's app mode: Baseline mode marks the event
        ' 1, any other mode 0. The child-row fillers repeat this same rule, so all rows of one
        ' event agree.
        If UI.activeSelection.appMode = AppMode.Baseline Then tableDR(0)("lc_ispending") = 1 Else tableDR(0)("lc_ispending") = 0

    End Sub

    Private Sub FillGMTEvent(ByRef TestDataTemplate As DataSet)


        ' fill meas_event table fields
        Dim tblName As String = "meas_event"
        ' Each of the three tables is optional: a template without it is skipped with no error,
        ' and when it exists every row is stamped, whatever its measurement type.
        If (TestDataTemplate.Tables.Contains(tblName)) Then
            For Each rw As DataRow In TestDataTemplate.Tables(tblName).Rows
                rw("gmt_event") = _GMTTestDateTime
                ' Only meas_event rows get a dqual_type_code, and it is always 2; the other two
                ' tables get just the time and pending flag.
                rw("dqual_type_code") = 2
                If UI.activeSelection.appMode = AppMode.Baseline Then rw("lc_isPending") = 1 Else rw("lc_isPending") = 0
            Next
        End If

        ' fill mevent_num_data table fields
        tblName = "mevent_num_data"
        If (TestDataTemplate.Tables.Contains(tblName)) Then
            For Each rw As DataRow In TestDataTemplate.Tables(tblName).Rows
                rw("gmt_event") = _GMTTestDateTime
                If UI.activeSelection.appMode = AppMode.Baseline Then rw("lc_isPending") = 1 Else rw("lc_isPending") = 0
            Next
        End If

        ' fill belmemex_sp_raw_data table fields
        tblName = "belmemex_sp_raw_data"
        If (TestDataTemplate.Tables.Contains(tblName)) Then
            For Each rw As DataRow In TestDataTemplate.Tables(tblName).Rows
                rw("gmt_event") = _GMTTestDateTime
                If UI.activeSelection.appMode = AppMode.Baseline Then rw("lc_isPending") = 1 Else rw("lc_isPending") = 0
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True on every path, so the result cannot tell success from failure; read
    ''' errorMessage instead. RefreshTestHistory catches and shows its own errors, so this Catch
    ''' only sees failures while reading the active asset's UUID.
    ''' </summary>
    Public Function RefreshHistoryAfterClosing(Optional ByRef errorMessage As String = Nothing) As Boolean
        Try
            RefreshTestHistory(UI.activeselection.asset.asset_UUID)
        Catch ex As Exception
            ' The message is copied out only when the caller passed a variable that already held a
            ' string; a caller passing Nothing, or omitting the argument, gets no message.
            If errorMessage IsNot Nothing Then errorMessage = ex.Message
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Both mloc type ids come from the caller, and each must match a row in
    ''' belmemex_test_event_num_data, because the first match is indexed without a length check.
    ''' </summary>
    Private Sub FillPIDACurrentTestEventNumData(ByRef TestDataTemplate As DataSet, belmemex_mloc_type_idVolt As Integer, belmemex_mloc_type_idDur As Integer, TestsCompleted As Integer)
        'Below is fill for table belmemex_test_event_num_data
        Dim TblDR() As DataRow

        ' The form's voltage is implicitly converted to Integer, which rounds half to even, so 2.5
        ' becomes 2 and 3.5 becomes 4.
        Dim tmpData As Integer = PForm.PIDATestVoltage
        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_idVolt & "'")
        TblDR(0)("data_value") = tmpData

        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_idDur & "'")
        ' The duration row is five units per completed test, so 12 completed tests store 60;
        ' FillPIDACurrentDynamicData uses the same product for max_units, which keeps the two
        ' tables in step.
        TblDR(0)("data_value") = TestsCompleted * 5

        ' Every row of the table, including the two just set, gets the event's time, asset and
        ' site keys plus the pending flag.
        For Each DR As DataRow In TestDataTemplate.Tables("belmemex_test_event_num_data").Rows
            DR("gmt_event") = _GMTTestDateTime
            DR("asset_UUID") = _AssetUUID
            DR("asset_org_site") = _AssetSiteId
            If UI.activeSelection.appMode = AppMode.Baseline Then DR("lc_isPending") = 1 Else DR("lc_isPending") = 0
        Next
    End Sub

    ''' <summary>
    ''' Writes the same fields that fillSPRawDataXFields writes, with off_units 0, max_units
    ''' TestsCompleted * 5 and TestsCompleted samples; number_of_samples comes from TestsCompleted,
    ''' not from the array length, so the caller must keep the two consistent.
    ''' </summary>
    Private Sub FillPIDACurrentDynamicData(ByRef TestDataTemplate As DataSet, ByRef RawData() As Single, TestsCompleted As Integer)

        Dim TblDR() As DataRow

        Dim belmemex_mloc_type_id As Integer = 50
        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

        ' The Single array is stored directly in the row's raw_data column; the row must exist, as
        ' the first match is indexed unchecked.
        TblDR(0)("raw_data") = RawData
        TblDR(0)("x_eu_db_site") = "0000000000000000"
        TblDR(0)("x_eu_db_id") = 0
        TblDR(0)("x_eu_type_code") = 30
        TblDR(0)("off_units") = 0
        TblDR(0)("max_units") = TestsCompleted * 5
        TblDR(0)("number_of_samples") = TestsCompleted

    End Sub

    ''' <summary>
    ''' For the two PIDA results, a data status of 0 stores the shell's final value, and any other
    ''' status stores the status code itself as the value; the LC status goes to lc_status
    ''' separately. For example, DA data status 3 gives data_value 3 whatever the ratio was.
    ''' </summary>
    Private Sub FillPIDACurrentScalarData(ByRef TestDataTemplate As DataSet)

        'Below is fill for table mevent_num_data
        Dim TblDR() As DataRow

        ' Pull the PIDA data status info back from the PIDA shell
        Dim PI_belmemex_data_status As Integer = PForm.PIDA_PIDataStatus
        Dim DA_belmemex_data_status As Integer = PForm.PIDA_DADataStatus
        Dim DA_belmemex_lc_status As Integer = PForm.PIDA_DALCStatus
        Dim PI_belmemex_LC_status As Integer = PForm.PIDA_PILCStatus
        Dim Polar_Index_Val As String = PForm.PIDAFinalPolarIndex
        Dim DA_Ratio_Val As String = PForm.PIDAFinalDARatio
        Dim DA_ratio_mloc_type_id As Integer = 24
        Dim polar_index_id As Integer = 56

        ' Fill the data we pulled back from the shell into the DataSet
        ' Note: If the final value from the shell is 0 then load a string value instead so
        '       collectors will not turn 0 values into blanks.
        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & DA_ratio_mloc_type_id & "'")

        ' This first lookup sits outside the Try, so a missing DA ratio row throws to the caller,
        ' while failures after it are shown to the user and swallowed.
        If DA_belmemex_data_status = 0 Then
            TblDR(0)("data_value") = DA_Ratio_Val
        Else
            TblDR(0)("data_value") = DA_belmemex_data_status
        End If

        ' An exception here is shown through DisplayError and not rethrown, so the caller goes on
        ' with a partly filled table; the tech ids in the loop below are then left unset.
        Try
            TblDR(0)("lc_status") = DA_belmemex_lc_status

            TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & polar_index_id & "'")
            If PI_belmemex_data_status = 0 Then
                TblDR(0)("data_value") = Polar_Index_Val
            Else
                TblDR(0)("data_value") = PI_belmemex_data_status
            End If

            TblDR(0)("lc_status") = PI_belmemex_LC_status

            'Set the TechClass and Expert tree fields' ID
            For Each DR As DataRow In TestDataTemplate.Tables("mevent_num_data").Rows
                ' Every mevent_num_data row, not just the two PIDA results, gets the class id and
                ' the five-kV tech type.
                DR("lc_belmemex_class_type_id") = _BelmemexTechClassId
                DR("lc_belmemex_tech_type_id") = GetCorrectTechTypeIdForFiveKV()
            Next
        Catch ex As Exception
            DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Only the frequency lookup checks for a missing row; the charge time, voltage and motor
    ''' temperature rows must exist or the index throws.
    ''' </summary>
    Private Sub FillStandardCurrentTestEventNumData(ByRef TestDataTemplate As DataSet)
        'Below is fill for table belmemex_test_event_num_data
        Dim TblDR() As DataRow

        'Pull data back from Standard shell
        Dim belmemex_Meas_freq As Integer = PForm.StandardFrequency
        Dim belmemex_Charge_Time As Integer = PForm.StandardChargeTime
        Dim belmemex_Voltage As Integer = PForm.StandardVoltage
        ' Motor temperature is kept as Single; the three values above are converted to Integer as
        ' they are read from the form.
        Dim belmemex_Motor_Temp As Single = CSng(PForm.StandardMotorTemp)
        Dim belmemex_Meas_freqID As Integer = 32
        Dim belmemex_Charge_TimeID As Integer = 13
        Dim belmemex_VoltageID As Integer = 71
        Dim belmemex_Motor_Temp_ID As Integer = 39


        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_Meas_freqID & "'")
        If TblDR.Length > 0 Then TblDR(0)("data_value") = belmemex_Meas_freq

        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_Charge_TimeID & "'")
        TblDR(0)("data_value") = belmemex_Charge_Time

        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_VoltageID & "'")
        TblDR(0)("data_value") = belmemex_Voltage

        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_Motor_Temp_ID & "'")
        TblDR(0)("data_value") = belmemex_Motor_Temp

        For Each DR As DataRow In TestDataTemplate.Tables("belmemex_test_event_num_data").Rows
            DR("gmt_event") = _GMTTestDateTime
            DR("asset_UUID") = _AssetUUID
            DR("asset_org_site") = _AssetSiteId
            If UI.activeSelection.appMode = AppMode.Baseline Then DR("lc_isPending") = 1 Else DR("lc_isPending") = 0
        Next
    End Sub

    Private Sub FillStandardCurrentScalarData(ByRef TestDataTemplate As DataSet)
        ' Pull data back from Standard shell
        Dim BelmemexAveIndLcStatus As Integer = PForm.StandardAveIndLCStatus
        Dim BelmemexResImblLcStatus As Integer = PForm.StandardResImblLCStatus
        Dim BelmemexIndImblLcStatus As Integer = PForm.StandardIndImblLCStatus

        Dim StandardResData As Single = PForm.StandardRes
        Dim StandardCorrResData As Single = PForm.StandardCorrRes
        Dim StandardCapData As Single = PForm.StandardCap
        Dim StandardRes12Data As Single = PForm.StandardRes12
        Dim StandardRes13Data As Single = PForm.StandardRes13
        Dim StandardRes23Data As Single = PForm.StandardRes23
        Dim StandardInd12Data As Single = PForm.StandardInd12
        Dim StandardInd13Data As Single = PForm.StandardInd13
        Dim StandardInd23Data As Single = PForm.StandardInd23
        Dim StandardAveIndData As Single = PForm.StandardAveInd
        Dim StandardResImblData As Single = PForm.StandardResImbl
        Dim StandardIndImblData As Single = PForm.StandardIndImbl
        ' The CorrResDetls value and its status come from the form's CorrRes12 members.
        Dim StandardCorrResDetlsData As Single = PForm.StandardCorrRes12

        ' Obtain status from Standard shell for the data we are going to load back from shell
        Dim StandardResDataStatus As Integer = PForm.StandardResDataStatus
        Dim StandardCorrResDataStatus As Integer = PForm.StandardCorrResDataStatus
        Dim StandardCapDataStatus As Integer = PForm.StandardCapDataStatus
        Dim StandardRes12DataStatus As Integer = PForm.StandardRes12DataStatus
        Dim StandardRes13DataStatus As Integer = PForm.StandardRes13DataStatus
        Dim StandardRes23DataStatus As Integer = PForm.StandardRes23DataStatus
        Dim StandardInd12DataStatus As Integer = PForm.StandardInd12DataStatus
        Dim StandardInd13DataStatus As Integer = PForm.StandardInd13DataStatus
        Dim StandardInd23DataStatus As Integer = PForm.StandardInd23DataStatus
        Dim StandardAveIndDataStatus As Integer = PForm.StandardAveIndDataStatus
        Dim StandardResImblDataStatus As Integer = PForm.StandardResImblDataStatus
        Dim StandardIndImblDataStatus As Integer = PForm.StandardIndImblDataStatus
        Dim StandardCorrResDetlsDataStatus As Integer = PForm.StandardCorrRes12DataStatus

        ' Belmemex_mloc_type_id for the entries in the mloc_type table.
        Dim belmemex_mloc_type_id_Res As Integer = 50
        Dim belmemex_mloc_type_id_CorrRes As Integer = 15
        Dim belmemex_mloc_type_id_Cap As Integer = 88
        Dim belmemex_mloc_type_id_Res12 As Integer = 29
        Dim belmemex_mloc_type_id_Res13 As Integer = 117
        Dim belmemex_mloc_type_id_Res23 As Integer = 118
        Dim belmemex_mloc_type_id_Ind12 As Integer = 38
        Dim belmemex_mloc_type_id_Ind13 As Integer = 119
        Dim belmemex_mloc_type_id_Ind23 As Integer = 120
        Dim belmemex_mloc_type_id_AveInd As Integer = 7
        Dim belmemex_mloc_type_id_Imbl As Integer = 4
        Dim belmemex_mloc_type_id_IndImbl As Integer = 3
        Dim belmemex_mloc_type_id_CorrResDetls As Integer = 46


        Dim TblDR() As DataRow
        ' Every lookup in this method is guarded, so a template lacking a given measurement row is
        ' skipped. Three status rules follow: Res and CorrRes use a Select Case on data status,
        ' the next seven rows store the data status as lc_status, and the last three use the LC
        ' status.
        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res & "'")
        If (TblDR.Length > 0) Then
            TblDR(0)("data_value") = StandardResData

            ' Status 0 keeps the measured value with lc_status 0; status 2 replaces it with the
            ' form's override value and sets lc_status 2; any other status keeps the measured
            ' value and sets lc_status 1. For example, status 5 saves the measurement with
            ' lc_status 1.
            Select Case StandardResDataStatus
                Case 0
                    TblDR(0)("lc_status") = 0
                Case 2
                    TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdRes
                    TblDR(0)("lc_status") = 2
                Case Else
                    TblDR(0)("lc_status") = 1
            End Select
            ' Debug.WriteLine is compiled only into builds that define DEBUG, so release builds
            ' skip this trace.
            Debug.WriteLine($"Saving belmemex_mloc_type_id_Res: 50 with data_value: {TblDR(0)("data_value")} and lc_status: {TblDR(0)("lc_status")}")
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_CorrRes & "'")
        If (TblDR.Length > 0) Then
            TblDR(0)("data_value") = StandardCorrResData

            Select Case StandardCorrResDataStatus
                Case 0
                    TblDR(0)("lc_status") = 0
                Case 2
                    TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdCorrRes
                    TblDR(0)("lc_status") = 2
                Case Else
                    TblDR(0)("lc_status") = 1
            End Select
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Cap & "'")
        If (TblDR.Length > 0) Then
            ' For these rows any nonzero data status swaps in the form's override value, and the
            ' status is copied unchanged into lc_status; for example status 1 stores the override
            ' with lc_status 1.
            If StandardCapDataStatus = 0 Then
                TblDR(0)("data_value") = StandardCapData
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdCap
            End If
            TblDR(0)("lc_status") = StandardCapDataStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res12 & "'")
        If (TblDR.Length > 0) Then
            If StandardRes12DataStatus = 0 Then
                TblDR(0)("data_value") = StandardRes12Data
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdRes12
            End If
            TblDR(0)("lc_status") = StandardRes12DataStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res13 & "'")
        If (TblDR.Length > 0) Then
            If StandardRes13DataStatus = 0 Then
                TblDR(0)("data_value") = StandardRes13Data
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdRes13
            End If
            TblDR(0)("lc_status") = StandardRes13DataStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res23 & "'")
        If (TblDR.Length > 0) Then
            If StandardRes23DataStatus = 0 Then
                TblDR(0)("data_value") = StandardRes23Data
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdRes23
            End If
            TblDR(0)("lc_status") = StandardRes23DataStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Ind12 & "'")
        If (TblDR.Length > 0) Then
            If StandardInd12DataStatus = 0 Then
                TblDR(0)("data_value") = StandardInd12Data
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdInd12
            End If
            TblDR(0)("lc_status") = StandardInd12DataStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Ind13 & "'")
        If (TblDR.Length > 0) Then
            If StandardInd13DataStatus = 0 Then
                TblDR(0)("data_value") = StandardInd13Data
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdInd13
            End If
            TblDR(0)("lc_status") = StandardInd13DataStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Ind23 & "'")
        If (TblDR.Length > 0) Then
            If StandardInd23DataStatus = 0 Then
                TblDR(0)("data_value") = StandardInd23Data
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdInd23
            End If
            TblDR(0)("lc_status") = StandardInd23DataStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_AveInd & "'")
        If (TblDR.Length > 0) Then
            ' These three rows are driven by the LC status: 0 stores the measurement, 1 stores the
            ' data status code as the value, and anything else stores the override value;
            ' lc_status is the LC status.
            If BelmemexAveIndLcStatus = 0 Then
                TblDR(0)("data_value") = StandardAveIndData
            ElseIf BelmemexAveIndLcStatus = 1 Then
                TblDR(0)("data_value") = StandardAveIndDataStatus
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdAveInd
            End If
            TblDR(0)("lc_status") = BelmemexAveIndLcStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Imbl & "'")
        If (TblDR.Length > 0) Then
            If BelmemexResImblLcStatus = 0 Then
                TblDR(0)("data_value") = StandardResImblData
            ElseIf BelmemexResImblLcStatus = 1 Then
                TblDR(0)("data_value") = StandardResImblDataStatus
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdResImbl
            End If
            TblDR(0)("lc_status") = BelmemexResImblLcStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_IndImbl & "'")
        If (TblDR.Length > 0) Then
            If BelmemexIndImblLcStatus = 0 Then
                TblDR(0)("data_value") = StandardIndImblData
            ElseIf BelmemexIndImblLcStatus = 1 Then
                TblDR(0)("data_value") = StandardIndImblDataStatus
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdIndImbl
            End If
            TblDR(0)("lc_status") = BelmemexIndImblLcStatus
        End If

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_CorrResDetls & "'")
        If (TblDR.Length > 0) Then
            If StandardCorrResDetlsDataStatus = 0 Then
                TblDR(0)("data_value") = StandardCorrResDetlsData
            Else
                TblDR(0)("data_value") = PForm.StandardBelmemexMlocOverIdCorrRes12
            End If
            TblDR(0)("lc_status") = StandardCorrResDetlsDataStatus
        End If

        'Set the TechClass and  Expert tree fields' ID
        For Each DR As DataRow In TestDataTemplate.Tables("mevent_num_data").Rows
            DR("lc_belmemex_class_type_id") = _BelmemexTechClassId
            ' Or evaluates both comparisons, and the late-bound comparison converts the row's id
            ' before matching; Res and CorrRes rows get the five-kV tech type and every other row
            ' the one-kV type.
            If (DR("belmemex_mloc_type_id") = belmemex_mloc_type_id_Res Or DR("belmemex_mloc_type_id") = belmemex_mloc_type_id_CorrRes) Then
                DR("lc_belmemex_tech_type_id") = GetCorrectTechTypeIdForFiveKV()
            Else
                DR("lc_belmemex_tech_type_id") = GetCorrectTechTypeIdForOneKV()
            End If
        Next
    End Sub

    ''' <summary>
    ''' MaxRow and DefRICIncrement describe the voltage ramp; the same max-voltage product is used
    ''' for the raw-data x axis in FillRICCurrentDynamicData.
    ''' </summary>
    Private Sub FillRICCurrentTestEventNumData(ByRef TestDataTemplate As DataSet, DefRICIncrement As Single, MaxRow As Integer)
        Dim TblDR() As DataRow

        ' Pull data back from the RIC shell
        Dim MeasFreqHz As Integer = PForm.RICTestFreq
        Dim belmemex_Meas_freq As Integer = 32
        Dim belmemex_incr_volt As Integer = 91
        Dim belmemex_max_volt As Integer = 90

        'Meas freq Hz
        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_Meas_freq & "'")
        TblDR(0)("data_value") = MeasFreqHz

        'incr volt
        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_incr_volt & "'")
        TblDR(0)("data_value") = DefRICIncrement

        'max volt
        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_max_volt & "'")
        ' The maximum is the increment times the number of steps after the first, so MaxRow 11
        ' with increment 0.5 stores 5.0.
        TblDR(0)("data_value") = (MaxRow - 1) * DefRICIncrement

        For Each DR As DataRow In TestDataTemplate.Tables("belmemex_test_event_num_data").Rows
            DR("gmt_event") = _GMTTestDateTime
            DR("asset_UUID") = _AssetUUID
            DR("asset_org_site") = _AssetSiteId
            If UI.activeSelection.appMode = AppMode.Baseline Then DR("lc_isPending") = 1 Else DR("lc_isPending") = 0
        Next
    End Sub

    ''' <summary>
    ''' All five arrays share one x axis from 0 to (MaxRow - 1) * DefRICIncrement with ValidTests
    ''' samples, and each target row must exist, as the first match is indexed unchecked.
    ''' </summary>
    Private Sub FillRICCurrentDynamicData(ByRef TestDataTemplate As DataSet, ByRef RawData12() As Single, ByRef RawData13() As Single,
                                            ByRef RawData23() As Single, ByRef RawDataImbal() As Single, ByRef RawDataAngle() As Single,
                                            ValidTests As Integer, MaxRow As Integer, DefRICIncrement As Single)

        Dim TblDR() As DataRow

        Dim belmemex_mloc_type_id_Res12 As Integer = 38
        Dim belmemex_mloc_type_id_Res13 As Integer = 119
        Dim belmemex_mloc_type_id_Res23 As Integer = 120
        Dim belmemex_mloc_type_id_Imbl As Integer = 3
        Dim belmemex_mloc_type_id_Angle As Integer = 105
        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res12 & "'")
        ' The max_units parameter is Integer, so the Single product is rounded half to even:
        ' MaxRow 11 with increment 0.25 gives 2.5, which is stored as 2, unlike the Single kept by
        ' FillRICCurrentTestEventNumData.
        fillSPRawDataXFields(TblDR(0), 0, (MaxRow - 1) * DefRICIncrement, ValidTests, RawData12)

        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res13 & "'")
        fillSPRawDataXFields(TblDR(0), 0, (MaxRow - 1) * DefRICIncrement, ValidTests, RawData13)

        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res23 & "'")
        fillSPRawDataXFields(TblDR(0), 0, (MaxRow - 1) * DefRICIncrement, ValidTests, RawData23)

        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Imbl & "'")
        fillSPRawDataXFields(TblDR(0), 0, (MaxRow - 1) * DefRICIncrement, ValidTests, RawDataImbal)

        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Angle & "'")
        fillSPRawDataXFields(TblDR(0), 0, (MaxRow - 1) * DefRICIncrement, ValidTests, RawDataAngle)

    End Sub

    ''' <summary>
    ''' Shared writer for one raw-data row: the sample array plus the x-axis metadata, with the
    ''' site, id and type code fixed and the range and count from the arguments.
    ''' </summary>
    Private Sub fillSPRawDataXFields(ByRef sp_raw_data_datarow As DataRow, off_units As Integer, max_units As Integer,
                                     number_of_samples As Integer, raw_data As Single())
        sp_raw_data_datarow("raw_data") = raw_data
        sp_raw_data_datarow("x_eu_db_site") = "0000000000000000"
        sp_raw_data_datarow("x_eu_db_id") = 0
        sp_raw_data_datarow("x_eu_type_code") = 30
        sp_raw_data_datarow("off_units") = off_units
        sp_raw_data_datarow("max_units") = max_units
        sp_raw_data_datarow("number_of_samples") = number_of_samples
    End Sub

    Private Sub FillRICCurrentScalarData(ByRef TestDataTemplate As DataSet, MaxRow As Integer, DefRICIncrement As Integer)
        Dim TblDR() As DataRow

        ' Pull data back from the RIC shell
        Dim RIC_Res12 As Single = PForm.RICResisPH12
        Dim RIC_Res13 As Single = PForm.RICResisPH13
        Dim RIC_Res23 As Single = PForm.RICResisPH23
        Dim RIC_DA_Ratio As Single = PForm.RICDeviationFactor
        Dim RIC_Ave_Ind As Single = PForm.RICAvInductance
        Dim RIC_LIR As Boolean = PForm.RICLIR
        Dim RIC_ECN As Boolean = PForm.RICECN
        Dim RIC_DA_Ratio_LCStatus As Integer = PForm.RICDeviationFactor_LCStatus
        Dim RIC_Ave_Ind_LCStatus As Integer = PForm.RICAvInductance_LCStatus
        Dim RIC_DA_Ratio_DataStatus As Integer = PForm.RICDeviationFactor_DataStatus
        Dim RIC_Ave_Ind_DataStatus As Integer = PForm.RICAvInductance_DataStatus

        ' Belmemex_mloc_type_id for the entries in the mloc_type table.
        Dim belmemex_mloc_type_id_Res12 As Integer = 29
        Dim belmemex_mloc_type_id_Res13 As Integer = 117
        Dim belmemex_mloc_type_id_Res23 As Integer = 118
        Dim belmemex_mloc_type_id_DA_Ratio As Integer = 25
        Dim belmemex_mloc_type_id_Ave_Ind As Integer = 7
        Dim belmemex_mloc_type_id_LIR As Integer = 115
        Dim belmemex_mloc_type_id_ECN As Integer = 114

        ' The three resistance results are stored as measured with lc_status 0 whatever the form
        ' reports, and none of these lookups checks for a missing row.
        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res12 & "'")
        TblDR(0)("data_value") = RIC_Res12
        TblDR(0)("lc_status") = 0

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res13 & "'")
        TblDR(0)("data_value") = RIC_Res13
        TblDR(0)("lc_status") = 0

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Res23 & "'")
        TblDR(0)("data_value") = RIC_Res23
        TblDR(0)("lc_status") = 0

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_DA_Ratio & "'")
        ' LC status 0 stores the measurement and 1 stores the data status code; any other LC
        ' status leaves data_value at its template value while lc_status still records the status.
        ' For example, LC status 2 changes only lc_status.
        If RIC_DA_Ratio_LCStatus = 0 Then
            TblDR(0)("data_value") = RIC_DA_Ratio
        ElseIf RIC_DA_Ratio_LCStatus = 1 Then
            TblDR(0)("data_value") = RIC_DA_Ratio_DataStatus
        End If

        TblDR(0)("lc_status") = RIC_DA_Ratio_LCStatus

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_Ave_Ind & "'")
        If RIC_Ave_Ind_LCStatus = 0 Then
            TblDR(0)("data_value") = RIC_Ave_Ind
        ElseIf RIC_Ave_Ind_LCStatus = 1 Then
            TblDR(0)("data_value") = RIC_Ave_Ind_DataStatus
        End If

        TblDR(0)("lc_status") = RIC_Ave_Ind_LCStatus

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_LIR & "'")
        ' The two Boolean flags are stored as 1 or 0, and both always get lc_status 3.
        If RIC_LIR = True Then
            TblDR(0)("data_value") = 1
        Else
            TblDR(0)("data_value") = 0
        End If
        TblDR(0)("lc_status") = 3

        TblDR = TestDataTemplate.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_ECN & "'")
        If RIC_ECN = True Then
            TblDR(0)("data_value") = 1
        Else
            TblDR(0)("data_value") = 0
        End If
        TblDR(0)("lc_status") = 3

        'Set the TechClass and  Expert tree fields' ID
        For Each DR As DataRow In TestDataTemplate.Tables("mevent_num_data").Rows
            ' Every row, the resistances included, gets the one-kV tech type here, unlike the
            ' Standard fill, which gives resistance rows the five-kV type.
            DR("lc_belmemex_class_type_id") = _BelmemexTechClassId
            DR("lc_belmemex_tech_type_id") = GetCorrectTechTypeIdForOneKV()
        Next
    End Sub

    Private Sub FillBarCurrentTestEventNumData(ByRef TestDataTemplate As DataSet, SpanValue As Integer)
        Dim TblDR() As DataRow

        ' The row must exist, and the span is stored as the Integer passed by the caller.
        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '63'") '63 = span
        TblDR(0)("data_value") = SpanValue

        For Each DR As DataRow In TestDataTemplate.Tables("belmemex_test_event_num_data").Rows
            DR("gmt_event") = _GMTTestDateTime
            DR("asset_UUID") = _AssetUUID
            DR("asset_org_site") = _AssetSiteId
            If UI.activeSelection.appMode = AppMode.Baseline Then DR("lc_isPending") = 1 Else DR("lc_isPending") = 0
        Next
    End Sub

    ''' <summary>
    ''' Both raw-data rows share one axis from 0 to MaxRow + SpanValue with ValidTests samples; for
    ''' example MaxRow 20 and span 4 give max_units 24. RawDataBarNum goes into the row with id 106
    ''' and RawDataResis into the row with id 107.
    ''' </summary>
    Private Sub FillBarCurrentDynamicData(ByRef TestDataTemplate As DataSet, ByRef RawDataBarNum() As Single, ByRef RawDataResis() As Single, ValidTests As Integer, MaxRow As Integer, SpanValue As Integer)
        Dim TblDR() As DataRow
        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '106'") '106 = resis

        TblDR(0)("raw_data") = RawDataBarNum
        TblDR(0)("x_eu_db_site") = "0000000000000000"
        TblDR(0)("x_eu_db_id") = 0
        TblDR(0)("x_eu_type_code") = 30
        TblDR(0)("off_units") = 0
        TblDR(0)("max_units") = MaxRow + SpanValue
        TblDR(0)("number_of_samples") = ValidTests

        'same for current
        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '107'") '107 = current
        TblDR(0)("raw_data") = RawDataResis
        TblDR(0)("x_eu_db_site") = "0000000000000000"
        TblDR(0)("x_eu_db_id") = 0
        TblDR(0)("x_eu_type_code") = 30
        TblDR(0)("off_units") = 0
        TblDR(0)("max_units") = MaxRow + SpanValue
        TblDR(0)("number_of_samples") = ValidTests

    End Sub

    Private Sub FillStepCurrentTestEventNumData(ByRef TestDataTemplate As DataSet, belmemex_mloc_type_idStart As Integer, belmemex_mloc_type_idEnd As Integer, belmemex_mloc_type_idIncr As Integer)
        Dim TblDR() As DataRow

        ' The form's three step voltages are converted with CInt, which rounds half to even,
        ' before being stored as start, end and increment.
        Dim tmpStartData As Integer = CInt(PForm.StepStartVoltage)
        Dim tmpEndData As Integer = CInt(PForm.StepCurrentVoltage)
        Dim tmpIncrData As Integer = CInt(PForm.StepVoltageIncr)

        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_idStart & "'")
        TblDR(0)("data_value") = tmpStartData

        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_idEnd & "'")
        TblDR(0)("data_value") = tmpEndData

        TblDR = TestDataTemplate.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_idIncr & "'")
        TblDR(0)("data_value") = tmpIncrData

        For Each DR As DataRow In TestDataTemplate.Tables("belmemex_test_event_num_data").Rows
            DR("gmt_event") = _GMTTestDateTime
            DR("asset_UUID") = _AssetUUID
            DR("asset_org_site") = _AssetSiteId
            If UI.activeSelection.appMode = AppMode.Baseline Then DR("lc_isPending") = 1 Else DR("lc_isPending") = 0
        Next
    End Sub

    Private Sub FillStepCurrentDynamicData(ByRef TestDataTemplate As DataSet, ByRef RawDataVolt() As Single, ByRef RawDataCurr() As Single, TestsCompleted As Integer)

        ' The voltage axis runs from the start voltage to the voltage the step test reached, using
        ' the same form members as FillStepCurrentTestEventNumData.
        Dim XEU_offunits As Integer = CInt(PForm.StepStartVoltage)
        Dim XEU_maxunints As Integer = CInt(PForm.StepCurrentVoltage)
        Dim XEU_num_volt_samp As Integer

        ' The / operator divides as Double and Int floors the result, so 30 completed tests give
        ' 2.5 and then 2 voltage samples, and fewer than 12 give 0.
        XEU_num_volt_samp = Int(TestsCompleted / (12))

        Dim belmemex_VoltID As Integer = 14
        Dim belmemex_CurrID As Integer = 12
        Dim TblDR() As DataRow
        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '" & belmemex_VoltID & "'")

        TblDR(0)("raw_data") = RawDataVolt
        TblDR(0)("x_eu_db_site") = "0000000000000000"
        TblDR(0)("x_eu_db_id") = 0
        TblDR(0)("x_eu_type_code") = 30
        TblDR(0)("off_units") = XEU_offunits
        TblDR(0)("max_units") = XEU_maxunints
        TblDR(0)("number_of_samples") = XEU_num_volt_samp

        'Same for current

        TblDR = TestDataTemplate.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '" & belmemex_CurrID & "'")

        TblDR(0)("raw_data") = RawDataCurr

        TblDR(0)("x_eu_db_site") = "0000000000000000"
        TblDR(0)("x_eu_db_id") = 0
        ' The current axis differs from the voltage axis: it starts at 5 and steps 5 per test, so
        ' 12 completed tests give a 5 to 60 axis with 12 samples.
        TblDR(0)("x_eu_type_code") = 243
        TblDR(0)("off_units") = 5
        TblDR(0)("max_units") = TestsCompleted * 5
        TblDR(0)("number_of_samples") = TestsCompleted

    End Sub

    '-- Utility functions

    Private Function GetCorrectTechTypeIdForFiveKV() As Integer
        ' On M-series hardware this and the one-kV variant both return 7, so the five/one split in
        ' the scalar fillers only changes the stored id on other hardware, where it is 4 or 1.
        If UI.isMseries Then
            Return 7
        Else
            Return 4
        End If
    End Function

    Private Function GetCorrectTechTypeIdForOneKV() As Integer
        If UI.isMseries Then
            Return 7
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Asks the AssetManager component, found by name through UI, to run its RefreshAndUpdateInfo
    ''' method for the asset; any failure is shown to the user and not rethrown, so callers cannot
    ''' tell whether it worked.
    ''' </summary>
    Private Sub RefreshTestHistory(assetUUID As String)
        Try
            ' Load all new messages in assetmanager watchlist
            Dim AM = UI.getComponentRef("AssetManager")
            AM.methodinterface("RefreshAndUpdateInfo", assetUUID)
        Catch E As Exception
            DisplayError(E, "")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same late-bound call as RefreshTestHistory but naming RefreshAndUpdateInfoWithoutWatchlist;
    ''' errors are likewise shown and swallowed.
    ''' </summary>
    Private Sub RefreshTestHistoryWithoutWatchlist(assetUUID As String)
        Try
            Dim AM = UI.getComponentRef("AssetManager")
            AM.methodinterface("RefreshAndUpdateInfoWithoutWatchlist", assetUUID)
        Catch E As Exception
            DisplayError(E, "")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether to offer a test message: a preference value of 1 ends the method silently,
    ''' while 0, any other value or unreadable preferences fall through to asking the user.
    ''' </summary>
    Public Sub createTestMessage(assetOrgSite As String, assetUUID As String, belmemexAsSectID As Integer, testTypeId As Integer, Optional assetName As String = "")

        Try
            If Not UI.SystemPreferences Is Nothing Then
                Dim systemPreferences As SystemPreferencesDS = CType(UI.SystemPreferences, SystemPreferencesDS)
                ' SystemPrefs(0) needs at least one preferences row; an empty table throws into
                ' the Catch below, and the user is still asked.
                Select Case systemPreferences.SystemPrefs(0).CreateMessageAfterSaveTest
                    Case 0
                    Case 1
                        Exit Sub
                End Select
            End If
        Catch ex As Exception
            ' Previously, the CreateMessageAfterSaveTest column did not exist. Any preference record prior to 2016 v1.4 will therefore reference a column that does not exist.
            ' DataSets are pre-instantiated at assembly load, but MCE being a plugin depends on the main program to load the preferences dataset from the database.
            ' MCE may be loaded before the user creates their first preferences record.
        End Try

        'Compose a message
        Dim askUserResult As DialogResult = MessageBox.Show(Translate("Do you want to compose a message for this test?"), Translate("Compose Message"),
            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        ' The dialog's default is the second button, No, so pressing Enter declines and nothing is
        ' composed.
        If askUserResult = DialogResult.Yes Then
            Dim AM
            ' The compose request carries the asset and test identity passed by the caller; the
            ' test type id is sent as text, and assetName defaults to an empty string when
            ' omitted.
            Dim composeObject As New methodInterfaceObjects.composeDiagnosticMsg
            Try
                AM = UI.getComponentRef("Messaging")
                composeObject.AssetOrgSite = assetOrgSite
                composeObject.MsgTypeId = 1 'sets to compose a Test Message
                composeObject.BelmemexAssetSectionId = belmemexAsSectID
                composeObject.TestTypeID = CStr(testTypeId)
                composeObject.AssetName = assetName
                composeObject.AssetUUID = assetUUID
                ' The Messaging component is reached by name and its composeDiagnosticMsg method
                ' is invoked late-bound; any failure is shown to the user and the method returns
                ' quietly.
                AM.methodInterface("composeDiagnosticMsg", composeObject)
            Catch E As Exception
                DisplayError(E, "")
                Exit Sub
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Stores the shared references that UI, PdO and assemblyLocation read; every filler that
    ''' checks the app mode or hardware type goes through UI, so a valid object must be passed here.
    ''' </summary>
    Public Sub New(refs As ReferenceObjects)
        references = refs
    End Sub

End Class
End Namespace
