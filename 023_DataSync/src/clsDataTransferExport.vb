' Fills a template DataSet with the fields of one test event before it is saved, and wraps a
' progress form for status display during import and export. clsSaveData holds late-bound
' references to a data object and a UI object, set through setPDORef and setUiRef. These must be
' set before any fill method runs, because the fill methods read the UI's app mode and
' CheckIsBaselineTest queries the data object. The fill methods stamp the shared GMT time, asset
' keys and a pending flag onto rows matched by measurement-location type id. DisplayHandler
' forwards cancel and skip flags from its progress form and writes messages to its labels, pumping
' the message loop so they repaint.
Option Strict Off
Option Explicit On

Imports belmemex.util
Imports System.Data.SqlClient

Partial Public Class clsImportExport

#Region "Enums"

    ''' <summary>
    ''' Members after none take 1, 2 and 3 in order, so none stays the zero default of an unset
    ''' value.
    ''' </summary>
    Public Enum tree_form_type
        none = 0
        frmAssetManagerChild
        frmSiteNavigator
        frmTreeListView
    End Enum

#End Region

#Region "Sub Classes"

    Partial Private Class DisplayHandler

        ''' <summary>
        ''' Reads the flag live from the progress form each time, so a loop polling it sees a cancel
        ''' once DoEvents has let the click be handled; ProgressBar must be set first or this
        ''' throws.
        ''' </summary>
        ReadOnly Property isProgressCancelled As Boolean
            Get
                isProgressCancelled = _bar.isProgressCancelled
            End Get
        End Property

        ReadOnly Property skipTheRestOfTheTests As Boolean
            Get
                skipTheRestOfTheTests = _bar.skipTheRestOfTheTests
            End Get
        End Property
        ''' <summary>
        ''' DoEvents lets the label repaint mid-operation, and it also processes any queued clicks,
        ''' such as cancel, before returning.
        ''' </summary>
        Public Sub DisplayDataUsageMessageToLabel(ByVal incoming_message As String)

            Dim display_message As String
            display_message = incoming_message
            _bar.dataUsageLbl.Text = display_message
            Application.DoEvents()
        End Sub
        ''' <summary>
        ''' Busy-waits rather than sleeping so the form keeps repainting and responding, at the cost
        ''' of keeping the CPU busy for the whole span. A zero or negative milli_seconds still runs
        ''' the loop body once.
        ''' </summary>
        Private Sub Pause(ByVal milli_seconds As Double)
            'Using DateTime and DoEvents to hold up the current action long enough
            'to read the message but short enough to that the user doesn't have to
            'hit a key to move on...

            Dim EndTime As Date

            EndTime = DateTime.Now.AddMilliseconds(milli_seconds)

            Do
                System.Windows.Forms.Application.DoEvents()
            Loop While (DateTime.Now < EndTime)
        End Sub
        Private Sub DisplayMessageToLabel(ByVal incoming_message As String)

            Dim display_message As String
            display_message = incoming_message
            _bar.lblMessage.Text = display_message
            Application.DoEvents()


        End Sub
        Public Property ProgressBar() As FormImportExportProgress
            Get
                Return _bar
            End Get
            Set(ByVal myProgressBar As FormImportExportProgress)
                _bar = myProgressBar
            End Set
        End Property

    End Class

#End Region

End Class
''' <summary>
''' The private fields hold one test event's identity and are copied onto the template rows;
''' _IsBaseline defaults to False, so baseline is written as 0 unless it is set.
''' </summary>
Public Class clsSaveData

    Private _PDO As Object
    Private _UI As Object
    Private _AssetOrgSite As String
    Private _AssetUUID As String
    Private _GMTTestDateTime As String
    Private _BelmemexAssetSectionId As Integer
    Private _BelmemexTechClassName As String
    Private _BelmemexTechClassId As Integer
    Private _TestTypeId As Integer
    Private _UnitID As String
    Private _AgentName As String
    Private _IsBaseline As Boolean = False
    Private _TestLocID As Integer

    ReadOnly Property Pdo() As Object
        Get
            Pdo = _PDO
        End Get
    End Property
    ''' <summary>
    ''' The field is declared Object, so every call through _PDO is late-bound and only checked at
    ''' run time, which Option Strict Off allows.
    ''' </summary>
    Public Sub setPDORef(ByRef pro_ref As Object)

        _PDO = pro_ref
    End Sub

    ''' <summary>
    ''' _UI must expose activeSelection.appMode because each fill method reads it, so calling a fill
    ''' before this reference is set fails with a null reference.
    ''' </summary>
    Public Sub setUiRef(ByRef ui_ref As Object)

        _UI = ui_ref
    End Sub

    ''' <summary>
    ''' Only row 0 of belmemex_test_event is written, so the template must hold at least one row
    ''' there; baseline and lc_ispending are stored as 1 or 0 flags rather than Booleans.
    ''' </summary>
    Private Sub FillTestEventData(ByRef test_data_template_dataset As DataSet)

        With test_data_template_dataset.Tables("belmemex_test_event").Rows(0)
            .Item("asset_org_site") = _AssetOrgSite
            .Item("asset_UUID") = _AssetUUID
            .Item("gmt_event") = _GMTTestDateTime
            .Item("belmemex_as_sect_id") = _BelmemexAssetSectionId
            .Item("test_type_id") = _TestTypeId
            .Item("belmemex_tech_class_id") = _BelmemexTechClassId
            .Item("belmemex_tech_name") = _BelmemexTechClassName

            If _IsBaseline Then
                .Item("baseline") = 1
            Else
                .Item("baseline") = 0
            End If

            .Item("user_initials") = _AgentName
            .Item("tester_id") = _UnitID
            .Item("test_loc_item_id") = _TestLocID

            If _UI.activeSelection.appMode = AppMode.Pending Then
                .Item("lc_ispending") = 1
            Else
                .Item("lc_ispending") = 0
            End If

        End With
    End Sub
    ''' <summary>
    ''' Each table is skipped when the template lacks it, so templates for different test types can
    ''' share this routine; every row present gets the same event time, so child rows line up with
    ''' the event row.
    ''' </summary>
    Private Sub FillGMTEvent(ByRef test_data_template_dataset As DataSet)

        If test_data_template_dataset.Tables.Contains("meas_event") = True Then
            For Each e_row As DataRow In test_data_template_dataset.Tables("meas_event").Rows
                e_row.Item("gmt_event") = _GMTTestDateTime
                e_row.Item("dqual_type_code") = 2 'This means not verified
                If _UI.activeSelection.appMode = AppMode.Pending Then
                    e_row.Item("lc_isPending") = 1
                Else
                    e_row.Item("lc_isPending") = 0
                End If
            Next
        End If

        If test_data_template_dataset.Tables.Contains("mevent_num_data") = True Then
            For Each e_row As DataRow In test_data_template_dataset.Tables("mevent_num_data").Rows
                e_row.Item("gmt_event") = _GMTTestDateTime
                If _UI.activeSelection.appMode = AppMode.Pending Then
                    e_row.Item("lc_isPending") = 1
                Else
                    e_row.Item("lc_isPending") = 0
                End If
            Next
        End If

        If test_data_template_dataset.Tables.Contains("belmemex_sp_raw_data") = True Then
            For Each e_row As DataRow In test_data_template_dataset.Tables("belmemex_sp_raw_data").Rows
                e_row.Item("gmt_event") = _GMTTestDateTime
                If _UI.activeSelection.appMode = AppMode.Pending Then
                    e_row.Item("lc_isPending") = 1
                Else
                    e_row.Item("lc_isPending") = 0
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Both lookups take only the first match, row_array(0); if a type id has no row, the array is
    ''' empty and indexing it throws IndexOutOfRangeException. Duration is stored as tests_completed
    ''' times five, e.g. 12 completed samples give 60. The loop then writes event time, asset keys
    ''' and the pending flag on every row, including the two just set.
    ''' </summary>
    Public Sub FillPIDACurrentTestEventNumData(ByRef test_data_template_dataset As DataSet,
                                         ByVal belmemex_mloc_type_id_volt As Integer,
                                         ByVal belmemex_mloc_type_id_duration As Integer,
                                         ByVal tests_completed As Integer, ByVal test_voltage As Integer)

        'There are two possible lines at runtime that match this Select statement,
        'so we get back an array with two lines.  The Select treats belmemex_mloc_type_id
        'like it's a string (which it is not) so we have to force cast it with single
        'apostrophes to make it a literal string.
        Dim row_array As DataRow() = test_data_template_dataset.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_volt & "'")

        'This sets the row value for maximum voltage to the voltage we used
        row_array(0).Item("data_value") = test_voltage

        row_array = test_data_template_dataset.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_duration & "'")
        'This set the test length to each sample represents five seconds
        row_array(0).Item("data_value") = tests_completed * 5

        For Each txn_row As DataRow In test_data_template_dataset.Tables("belmemex_test_event_num_data").Rows
            txn_row.Item("gmt_event") = _GMTTestDateTime
            txn_row.Item("asset_UUID") = _AssetUUID
            txn_row.Item("asset_org_site") = _AssetOrgSite

            If _UI.activeSelection.appMode = AppMode.Pending Then
                txn_row.Item("lc_isPending") = 1
            Else
                txn_row.Item("lc_isPending") = 0
            End If
        Next
    End Sub
    ''' <summary>
    ''' Unlike the num-data fill, this checks for a match first, so a template without the
    ''' leak-current row is left unchanged. With tests_completed = 20, the row records 20 samples
    ''' spanning 0 to 100 units. raw_data goes into a single field as the whole Single array.
    ''' </summary>
    Private Sub FillPIDACurrentDynamicData(ByRef test_data_template_dataset As DataSet, ByRef raw_data As Single(), ByVal tests_completed As Integer)

#Region "Variable Declarations"
        Dim row_array As DataRow()
        Dim belmemex_mloc_type_id_leak_curr As Integer
#End Region

        'Variable Initializations
        belmemex_mloc_type_id_leak_curr = 50

        row_array = test_data_template_dataset.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_leak_curr & "'")

        If row_array.Length > 0 Then
            row_array(0).Item("raw_data") = raw_data
            row_array(0).Item("x_eu_db_site") = "0000000000000000"
            row_array(0).Item("x_eu_db_id") = 0
            row_array(0).Item("x_eu_type_code") = 30
            'A zero value is good enough for all our tests as long as we keep the seconds constant, i.e. ten or fifteen but not some variable number...
            row_array(0).Item("off_units") = 0
            row_array(0).Item("max_units") = tests_completed * 5
            row_array(0).Item("number_of_samples") = tests_completed
        End If
    End Sub
    ''' <summary>
    ''' Reads statuses and values from the first row of the first parameter table; the Integer
    ''' assignments convert at run time, so a DBNull or non-numeric status raises
    ''' InvalidCastException. For each of the two type ids, a zero status stores the measured value
    ''' (ratio or index); otherwise the status code itself goes into data_value. For example,
    ''' DADataStatus 3 stores 3 in place of DARatio.
    ''' </summary>
    Private Sub FillPIDACurrentScalarData(ByRef test_data_template_dataset As DataSet, ByVal parameter_dataset As DataSet)

#Region "Variable Declarations"

        Dim belmemex_mloc_type_id_PIDARatio As Integer
        Dim belmemex_mloc_type_id_PI As Integer
        Dim PIDataStatus As Integer
        Dim DADataStatus As Integer
        Dim DALCStatus As Integer
        Dim PILCStatus As Integer
        Dim PIIndex As String
        Dim DARatio As String

        Dim row_array As DataRow()

#End Region

        'Variable Initializations
        belmemex_mloc_type_id_PIDARatio = 24
        belmemex_mloc_type_id_PI = 56

        With parameter_dataset.Tables(0).Rows(0)
            PIDataStatus = .Item("PIDataStatus")
            DADataStatus = .Item("DADataStatus")
            DALCStatus = .Item("DALCStatus")
            PILCStatus = .Item("PILCStatus")
            PIIndex = .Item("PIIndex")
            DARatio = .Item("DARatio")
        End With

        ' Same first-match rule as the num-data fill: a template missing the type 24 or 56 row
        ' throws on row_array(0).
        row_array = test_data_template_dataset.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_PIDARatio & "'")

        If DADataStatus = 0 Then
            row_array(0).Item("data_value") = DARatio
        Else
            row_array(0).Item("data_value") = DADataStatus
        End If

        row_array(0).Item("lc_status") = DALCStatus

        row_array = test_data_template_dataset.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id_PI & "'")

        If PIDataStatus = 0 Then
            row_array(0).Item("data_value") = PIIndex
        Else
            row_array(0).Item("data_value") = PIDataStatus
        End If

        row_array(0).Item("lc_status") = PILCStatus


        ' Every mevent_num_data row, not just the two matched above, gets the class id and tech
        ' type 6.
        For index As Integer = 0 To test_data_template_dataset.Tables("mevent_num_data").Rows.Count - 1 Step 1
            test_data_template_dataset.Tables("mevent_num_data").Rows(index).Item("lc_belmemex_class_type_id") = _BelmemexTechClassId
            test_data_template_dataset.Tables("mevent_num_data").Rows(index).Item("lc_belmemex_tech_type_id") = 6
        Next

    End Sub
    ''' <summary>
    ''' event_count starts at "-1", so if the call leaves it unchanged the test below is false.
    ''' Under Option Strict Off the string is converted to a number for the comparison with 0, so
    ''' any count above zero returns True, while a non-numeric string throws InvalidCastException.
    ''' </summary>
    Public Function CheckIsBaselineTest(ByVal asset_org_site As String,
                                        ByVal asset_uuid As String,
                                        ByVal tech_class_id As Integer,
                                        ByVal section_id As Integer,
                                        ByVal test_type_id As Integer) As Boolean

        Dim event_count As String = "-1"
        ' Omitted arguments fall back to the method's optional defaults; True and event_count fill
        ' the ninth and tenth positions.
        _PDO.getTestEventsByAssetList(asset_org_site, asset_uuid, tech_class_id, , section_id, test_type_id, , , True, event_count)

        If event_count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


End Class
