' Sets up the schedule form for one segment. The constructor loads the segment's connection data,
' works out the asset type, test section and power test type from an app-settings JSON mapping,
' then sets the title and applies agent rights. It disables Save when the SCM setup check fails,
' and may hide the eccentricity, rotor evaluation and demodulation rows. setGlobalDataSets fills
' the shared fields that later steps read, so it must run first. init is called separately to
' register the form with AzureBus.
Imports System.Xml
Imports belmemex.Interfaces
Imports belmemex.util
Imports belmemexExt.ExtensionMethods.ListViewExt
Imports C1.Win.C1FlexGrid
Imports belmemexExt.ExtensionMethods.C1FilterExt
Imports C1.Util.Win.C1Theme
Imports PdM_Enterprise_Settings_UI.AxForms
Imports System.Configuration
Partial Public Class FormEAC_EAMTestSchedules
    Inherits Global.belmemex.util.BelmemexForm

    Private _schedExists As Boolean = False
    Private _eamModeTrioMode As Boolean = False
    ''' <summary>
    ''' Default test type and section IDs. In this file only _powerTestTypeID and _testSectionID are
    ''' replaced, and only from a matching JSON mapping entry.
    ''' </summary>
    Private _powerTestTypeID As String = "13"
    Private _eccenTestTypeID As String = "11"
    Private _rotorEvalTestTypeID As String = "14"
    Private _demodTestTypeID As String = "15"
    Private _testSectionID As String = "1"
    Sub New(ref_objects As ReferenceObjects, eac_uuid As String, segment_uuid As String)

        MyBase.New(ref_objects, True)
        Try
            _refs = Me.References

            InitializeComponent()
            ' The wait cursor is set for the whole application; the Catch block clears it again
            ' when construction fails.
            Windows.Forms.Application.UseWaitCursor = True
            _segmentUUID = segment_uuid
            _eacUUID = eac_uuid
            _pdl = ref_objects.Pdo
            _ui = ref_objects.UI
            ' Must come before the checks below, because it fills _segmentConnInfoDS. If that
            ' table has no rows, the Rows(0) reads throw and the Catch block handles it.
            Call setGlobalDataSets()
            ' A DBNull column's ToString gives an empty string, so a null sched_config_uuid means
            ' no schedule exists yet.
            If Not String.IsNullOrEmpty(_segmentConnInfoDS.Tables(0).Rows(0).Item("sched_config_uuid").ToString) Then _schedExists = True
            If Not String.IsNullOrEmpty(_segmentConnInfoDS.Tables(0).Rows(0).Item("eam_uuid").ToString) Then _eamUUID = _segmentConnInfoDS.Tables(0).Rows(0).Item("eam_uuid").ToString

            Call setFormHeaderInfo()

            ' Interfaces are enabled only when the active agent holds the LimitedAdmin right.
            Call enableInterfaces(_refs.UI.activeselection.agentrights.checkrights(agentRightsEnum.LimitedAdmin))

            ' A failed setup check still lets the form open, but Save stays disabled.
            If Not doesTheSCMSetupMeetScheduleTest() Then
                MessageBox.Show(MultiLang.TranslateFormat("The Test Section selected in the Advanced SCM Configuration window is not properly configured to perform Surveillance testing.{0}Please re-configure the Test Section in the Advanced SCM Configuration window to the required Test Section for Surveillance testing of the selected asset.", Environment.NewLine), MultiLang.Translate("SCM Configuration"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                btnSave.Enabled = False
            End If
            If CInt(PdO.getSegmentConnectionInfo(_ui.activeSelection.segment.segment_uuid).Tables("q_belmemex_segment_connection_info").Rows(0).Item("multi_mode")) = 3 Then Call Me.removeNonDCTestsFromForm()
        Catch ex As Exception
            ' The cursor is reset and messages are pumped so the normal cursor shows before the
            ' modal box displays the full exception text.
            Me.Cursor = Cursors.Default
            Windows.Forms.Application.UseWaitCursor = False
            Windows.Forms.Application.DoEvents()
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub setGlobalDataSets()
        _segmentConnInfoDS = New DataSet
        _segmentConnInfoDS = _pdl.getSegmentConnectionInfo(_segmentUUID)
        ' Stays empty when neither asset type column holds a value.
        _belmemexAsTypeID = ""
        If _segmentConnInfoDS.Tables(0).Rows.Count > 0 Then
            ' The segment's schedule asset type takes precedence over the channel's asset type.
            If Not String.IsNullOrEmpty(_segmentConnInfoDS.Tables(0).Rows(0).Item("eam_sched_seg_belmemex_as_type_id").ToString) Then
                _belmemexAsTypeID = _segmentConnInfoDS.Tables(0).Rows(0).Item("eam_sched_seg_belmemex_as_type_id").ToString
            ElseIf Not String.IsNullOrEmpty(_segmentConnInfoDS.Tables(0).Rows(0).Item("channel_belmemex_as_type_id").ToString) Then
                _belmemexAsTypeID = _segmentConnInfoDS.Tables(0).Rows(0).Item("channel_belmemex_as_type_id").ToString
            End If
            ' Expects formHistorian_AssetSectionIDMappings to be an array of entries with
            ' BELMEMEX_AS_TYPE_ID and BELMEMEX_AS_SECT_ID, plus optional POWER_TEST_TYPE_ID and
            ' REMOVE_NON_DC_TESTS_FROM_FORM. A missing setting or bad JSON is only logged, and the
            ' defaults stay.
            Try
                Dim mappingJSONTxt As String = ConfigurationManager.AppSettings.Get("formHistorian_KPIRelationJSON")
                Dim config As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(mappingJSONTxt)
                Dim modeRelation As Newtonsoft.Json.Linq.JArray = config.Item("formHistorian_AssetSectionIDMappings").ToObject(Of Newtonsoft.Json.Linq.JArray)
                ' Example: when _belmemexAsTypeID is "7", the first entry whose type is "7" sets
                ' _testSectionID to that entry's section, and Exit For ignores any later matches.
                For Each item As Newtonsoft.Json.Linq.JObject In modeRelation
                    If item.Item("BELMEMEX_AS_TYPE_ID").ToString = _belmemexAsTypeID Then
                        _testSectionID = item.Item("BELMEMEX_AS_SECT_ID").ToString
                        If item.ContainsKey("POWER_TEST_TYPE_ID") Then
                            _powerTestTypeID = item.Item("POWER_TEST_TYPE_ID").ToString
                        End If

                        Dim removeNonDCTests As Boolean
                        If item.ContainsKey("REMOVE_NON_DC_TESTS_FROM_FORM") Then removeNonDCTests = item.Item("REMOVE_NON_DC_TESTS_FROM_FORM").ToObject(Of Boolean) Else removeNonDCTests = False
                        If removeNonDCTests Then Me.removeNonDCTestsFromForm()
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Debug.Info($"An error occurred while mapping asset type: {ex.Message}")
            End Try
        End If

        ' Channel items load once per form instance. This code runs outside the row-count check
        ' above, so an empty connection table throws here. Single quotes are doubled to keep the
        ' SQL literal intact, so O'x becomes O''x.
        If _channelItemsDS Is Nothing Then
            _channelItemsDS = New DataSet
            _channelItemsDS = _refs.Pdo.getTableDataList("channel_items", , $"where channel_uuid='{_segmentConnInfoDS.Tables(0).Rows(0).Item("channel_uuid").ToString.Replace("'", "''")}'")
        End If
    End Sub
    ''' <summary>
    ''' Builds a title such as "PdMAEYE Schedule on Segment [Pump A] - Asset Type [Motor]", adding
    ''' each optional part only when its column is non-empty. DoEvents repaints the title straight
    ''' away.
    ''' </summary>
    Private Sub setFormHeaderInfo()
        If _segmentConnInfoDS.Tables(0).Rows.Count > 0 Then
            Me.Text = "PdMAEYE Schedule on Segment [" & _segmentConnInfoDS.Tables(0).Rows(0).Item("segment_name").ToString & "]"
            If Not String.IsNullOrEmpty(_segmentConnInfoDS.Tables(0).Rows(0).Item("belmemex_as_type_name").ToString) Then Me.Text = Me.Text & " - Asset Type [" & _segmentConnInfoDS.Tables(0).Rows(0).Item("belmemex_as_type_name").ToString & "]"
            If Not String.IsNullOrEmpty(_segmentConnInfoDS.Tables(0).Rows(0).Item("eam_name").ToString) Then Me.Text = Me.Text & " - PdMAEYE [" & _segmentConnInfoDS.Tables(0).Rows(0).Item("eam_name").ToString & "]"
            Windows.Forms.Application.DoEvents()
        End If
    End Sub
    ''' <summary>
    ''' Only hides the eccentricity, rotor evaluation and demodulation labels, panels, mode, date,
    ''' clear and combo controls. Their values are left unchanged, and the power test controls stay
    ''' visible.
    ''' </summary>
    Private Sub removeNonDCTestsFromForm()
        Label62.Visible = False
        Panel69.Visible = False
        testMode_Eccen.Visible = False
        Panel68.Visible = False
        datePickStart_Eccen.Visible = False
        Panel33.Visible = False
        datePickEnd_Eccen.Visible = False
        btnClearDate_Eccen.Visible = False
        comboTestInterval_Eccen.Visible = False
        Panel66.Visible = False
        Panel67.Visible = False
        comboSaveInterval_Eccen.Visible = False
        Panel65.Visible = False
        comboAlert_Eccen.Visible = False
        Panel42.Visible = False
        Label9.Visible = False
        Panel14.Visible = False
        testMode_RotorEval.Visible = False
        Panel13.Visible = False
        datePickStart_RotorEval.Visible = False
        Panel12.Visible = False
        datePickEnd_RotorEval.Visible = False
        btnClearDate_RotorEval.Visible = False
        Panel36.Visible = False
        comboTestInterval_RotorEval.Visible = False
        Panel10.Visible = False
        comboSaveInterval_RotorEval.Visible = False
        Panel11.Visible = False
        comboAlert_RotorEval.Visible = False
        Panel45.Visible = False
        Panel24.Visible = False
        Label21.Visible = False
        testMode_Demod.Visible = False
        Panel23.Visible = False
        datePickStart_Demod.Visible = False
        Panel22.Visible = False
        datePickEnd_Demod.Visible = False
        btnClearDate_Demod.Visible = False
        Panel39.Visible = False
        comboTestInterval_Demod.Visible = False
        Panel20.Visible = False
        comboSaveInterval_Demod.Visible = False
        Panel21.Visible = False
        comboAlert_Demod.Visible = False
        Panel56.Visible = False
    End Sub
    ''' <summary>
    ''' _formInitialized is set only if AzureBus registration succeeds; a failure is reported
    ''' through Debug.DisplayError.
    ''' </summary>
    Public Sub init(Optional is_initial_start As Boolean = False)
        Try
            AzureBus.AddObjectToParentList(Me)
            _formInitialized = True
        Catch ex As Exception
            Debug.DisplayError(ex, "error loading azure")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
