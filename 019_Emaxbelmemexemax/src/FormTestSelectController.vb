' Drives a test-setup selection view. FormInitialize resolves the asset type, section and test
' type. It fills the view's combo boxes and text boxes from rows of a shared setup DataSet and
' stacks the panels that apply into the main panel. Each filled item keeps a reference to the
' setup row it came from, so the change handlers wired in the constructor write user edits
' straight back into that DataSet. The _isLoaded flag separates filling from editing: handlers
' raised while controls are being filled skip the write-back. StartForm and SelectedForms record
' which screens a test starts with; the "savetestsetup" call saves them, and
' updateTestSetUpBasedOnForwarding can copy changed probe, frequency, transformer and location
' values to other tests' rows.
Imports Emax.belmemex.emax.InRushCaptureLengthModifier
Imports Emax.belmemex.emax.UserSelectedEmaxForms
Imports System.ComponentModel
Imports BelmemexTypes
Imports PChartMan
Imports System.Text.RegularExpressions
Imports belmemex.util
Imports ZenroLin
Imports ZenroLin.belmemex.emax

Public Class FormTestSelectController

#Region "public fields"
    ''' <summary>
    ''' Form-definition rows a test starts with, one slot per start position. For each handled test
    ''' type, loadPanelsBasedOnTestType sizes it before panel code writes into it: one slot in most
    ''' cases, six for the auto-test cases (16 and 18).
    ''' </summary>
    Public StartForm() As DataRow
    ''' <summary>
    ''' Rows saved by the "savetestsetup" call. When no saved layout or visible auto-test combo
    ''' applies, it is assigned the StartForm array itself. Both names then refer to one array, so a
    ''' write through either one shows in the other.
    ''' </summary>
    Public SelectedForms() As DataRow
#End Region

#Region "private props"
    ''' <summary>
    ''' The view. Every control this class reads or changes is reached through this field.
    ''' </summary>
    Private _formTestSelect As IFormTestSelect
    ''' <summary>
    ''' True only while a real probe is chosen. It is set by SetProbeLabelAndCombo and the probe
    ''' change handler, and returned by isTestValid.
    ''' </summary>
    Private _bisTestValid As Boolean = False
    ''' <summary>
    ''' Kept False while FormInitialize fills controls, so SelectedIndexChanged handlers raised by
    ''' the filling do not write into setup rows. It is set True at the end, and briefly inside
    ''' loadPanelsBasedOnTestType for layout updates that test it.
    ''' </summary>
    Private _isLoaded As Boolean

    Private _Hybrid_val As Boolean
    Private _WyeConnection_val As Boolean
    Private _Variable_val As Boolean
    Private _Frequency_val As Single
    Private _HardwareType_val As String

    Private _ProbeSetting_val As Single
    Private _CarrierFreq_val As Single
    Private _CurrentTransformer_val As String
    Private _PotentialTransformer_val As String
    Private _PhaseConfiguration_val As Single
    Private _PhaseConfigAngle_Val As Single
    Private _PhaseConfigMissing_Val As Single
    Private _PhaseDirection_Val As Single
    Private _TriggerType_Val As Single
    Private _Channel_Val As Single
    Private _CaptureLength_Val As Single
    Private _TriggerLength_Val As Single
    Private _TriggerFactor_Val As Single
    Private _TriggerCurrentLevel_Val As Single
    Private _captureTypeVal As Single

    ''' <summary>
    ''' Scale for the inrush trigger level, filled by getFLA before the trigger-factor combo is
    ''' loaded. The trigger-factor handler multiplies the chosen factor by this value or by
    ''' _fieldCurrentValue.
    ''' </summary>
    Private _FLA_Val As Single
    Private _fieldCurrentValue As Single

    Private _belmemexASTypeID As String
    Private _belmemexAsSectID As String
    Private _TestTypeId As String

    ''' <summary>
    ''' Filter on section and test type, built once per FormInitialize and appended to every lookup
    ''' in the setup tables.
    ''' </summary>
    Private _SectAndType_sql As String

    Private _assemblyLocation As String
    ''' <summary>
    ''' The caller's DataSet, held by reference. Combo and text box Tags point at its rows, so user
    ''' edits change it in place; Test_SetUp hands out a copy instead.
    ''' </summary>
    Private _testSetupDS As DataSet
    ''' <summary>
    ''' Form-definition data read from the component's assembly location. The Test, AutoTestByIDs,
    ''' AutoTest and AutoTestList tables drive the starting-screen combos.
    ''' </summary>
    Private _controlFormDefDS As DataSet

    ''' <summary>
    ''' Late-bound components fetched by name from the UI object in FormInitialize; member calls on
    ''' them are resolved at run time.
    ''' </summary>
    Private _pdo As Object
    Private _charting As Object
    Private _ui As Object
    ''' <summary>
    ''' Starts True and is never set back to True by FormInitialize. The cable reminder therefore
    ''' appears at most once per controller, and never if the setup data has a "global" table.
    ''' </summary>
    Private _isShowDAQCableWarning As Boolean = True
    ''' <summary>
    ''' Reset to -1 by FormInitialize. SetProbeLabelAndCombo may set it to a probe id from the setup
    ''' rows, and the probe change handler records a change only while it is still -1.
    ''' </summary>
    Private _probeSettingIndex As Int32
    ''' <summary>
    ''' These change flags are set by user edits. updateTestSetUpBasedOnForwarding does nothing
    ''' unless at least one is set or a location change is passed in.
    ''' </summary>
    Private _probeSettingsChanged As Boolean = False
    Private _lineFrequencyChanged As Boolean = False
    Private _CTScaleChanged As Boolean = False
    Private _PTScaleChanged As Boolean = False
    Private _testLocInputChanged As Boolean = False

    ''' <summary>
    ''' Asset summary list, preloaded in FormInitialize for inrush test types and otherwise fetched
    ''' on first use by isProbeSettingValid.
    ''' </summary>
    Private _npDS As DataSet
    ''' <summary>
    ''' Mirrors the UsingMTapPT check box. It is set from the hardware check in FormInitialize and
    ''' kept in step by the check box's CheckStateChanged handler.
    ''' </summary>
    Private _usingMtap As Boolean = False
    Private _mtapId As String = ""
#End Region

#Region "props"

    ''' <summary>
    ''' Returns and stores the view field typed as Form. The conversion between Form and
    ''' IFormTestSelect is left to run-time checks in both directions.
    ''' </summary>
    Public Property View As Form
        Get
            Return _formTestSelect
        End Get
        Set(ByVal Value As Form)
            _formTestSelect = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the view's check box directly rather than _usingMtap. Setting it raises
    ''' CheckStateChanged, whose handler then copies the new state into _usingMtap.
    ''' </summary>
    Public Property UsingMTapPT As Boolean
        Get
            Return _formTestSelect.UsingMTapPT.Checked
        End Get
        Set(ByVal value As Boolean)
            _formTestSelect.UsingMTapPT.Checked = value
        End Set
    End Property
    ReadOnly Property MTapId As String
        Get
            Return _mtapid
        End Get
    End Property

    ReadOnly Property HardwareType() As String
        Get
            Return _HardwareType_val
        End Get
    End Property

    Property Hybrid() As Boolean
        Get
            Return _Hybrid_val
        End Get
        Set(ByVal value As Boolean)
            _Hybrid_val = value
        End Set
    End Property

    Property WyeConnection() As Boolean
        Get
            Return _WyeConnection_val
        End Get
        Set(ByVal value As Boolean)
            _WyeConnection_val = value
        End Set
    End Property

    ReadOnly Property Variable() As Boolean
        Get
            Return _Variable_val
        End Get
    End Property

    ReadOnly Property Frequency() As Single
        Get
            Return _Frequency_val
        End Get
    End Property

    ReadOnly Property ProbeSetting() As Single
        Get
            Return _ProbeSetting_val
        End Get
    End Property

    Property CarrierFreq() As Single
        Get
            Return _CarrierFreq_val
        End Get
        Set(ByVal value As Single)
            _CarrierFreq_val = value
        End Set
    End Property
    ReadOnly Property CurrentTransformer() As String
        Get
            Return _CurrentTransformer_val
        End Get
    End Property

    ReadOnly Property PotentialTransformer() As String
        Get
            Return _PotentialTransformer_val
        End Get
    End Property
    ReadOnly Property PhaseConfiguration() As Single
        Get
            Return _PhaseConfiguration_val
        End Get
    End Property

    ReadOnly Property PhaseConfigAngle() As Single
        Get
            Return _PhaseConfigAngle_Val
        End Get
    End Property

    ReadOnly Property PhaseConfigMissing() As Single
        Get
            Return _PhaseConfigMissing_Val
        End Get
    End Property

    ReadOnly Property PhaseDirection() As Single
        Get
            Return _PhaseDirection_Val
        End Get
    End Property

    ReadOnly Property TriggerType() As Single
        Get
            Return _TriggerType_Val
        End Get
    End Property

    ReadOnly Property Channel() As Single
        Get
            Return _Channel_Val
        End Get
    End Property

    ReadOnly Property CaptureLength() As Single
        Get
            Return _CaptureLength_Val
        End Get
    End Property

    ReadOnly Property TriggerLength() As Single
        Get
            Return _TriggerLength_Val
        End Get
    End Property

    ReadOnly Property TriggerFactor() As Single
        Get
            Return _TriggerFactor_Val
        End Get
    End Property
    ReadOnly Property TriggerCurrentLevel() As Single
        Get
            Return _TriggerCurrentLevel_Val
        End Get
    End Property
    ''' <summary>
    ''' Maps the stored capture-type list value to the enum. For example, 6 gives VInRush, while 1
    ''' and any other value, including the cleared 0, give IInRush.
    ''' </summary>
    ReadOnly Property CaptureType As eInRushCaptureType
        Get
            Select Case _captureTypeVal
                Case 1
                    Return eInRushCaptureType.IInRush
                Case 6
                    Return eInRushCaptureType.VInRush
                Case Else
                    Return eInRushCaptureType.IInRush
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns a DataSet.Copy of structure and data, so callers cannot change the shared setup rows
    ''' through this property.
    ''' </summary>
    ReadOnly Property Test_SetUp As DataSet
        Get
            Return _testSetupDS.Copy
        End Get
    End Property
    ReadOnly Property PanelMain As Panel
        Get
            Return _formTestSelect.PanelMain
        End Get
    End Property

#End Region

#Region "public methods"
    ''' <summary>
    ''' Hands the controller to the view through a late-bound Controller assignment, then subscribes
    ''' all handlers once. The handlers are live before FormInitialize fills anything, which is why
    ''' each write-back checks _isLoaded.
    ''' </summary>
    Public Sub New(ByRef form As IFormTestSelect)
        _formTestSelect = form
        CType(form, Object).Controller = Me
        addhandlers()
    End Sub

    ''' <summary>
    ''' Must run before the view is used. It resets state, resolves which asset, section and test to
    ''' set up, fills the common panels (probe, line frequency, current transformer), then fills the
    ''' test-type panels. _isLoaded becomes True only after every panel is filled. When
    ''' tech_summary_obj is given, the ids come from it and from the setup data instead of the live
    ''' selection, and the single-test panel is hidden.
    ''' </summary>
    Public Sub FormInitialize(ByRef ui_main_obj As Object,
                              ByRef test_setup_dataset As DataSet,
                              Optional ByRef tech_summary_obj As Object = Nothing)
        Try
            Dim showReplacementPanel As Boolean = True
            Dim showDCMotor As Boolean = True
            _ui = ui_main_obj
            ' Reset to -1 so that a probe change made after this load can again be recorded,
            ' unless SetProbeLabelAndCombo sets it from the setup rows.
            _probeSettingIndex = -1
            _isLoaded = False
            ' Values whose setup row is missing keep these cleared defaults after loading.
            ClearGlobalValues()
            _testSetupDS = test_setup_dataset

            _charting = _ui.getComponentRef("Charting")
            _pdo = _ui.getComponentRef("pdl")
            _assemblyLocation = _ui.getComponentAssemblyLocation("2")
            ' The form definitions come from the location of the component registered as "2", the
            ' same folder the probe XML files are read from.
            _controlFormDefDS = getFormControlDef(_assemblyLocation)

            'Check for project data to see if we should show warning
            For Each table As DataTable In test_setup_dataset.Tables
                ' A table name containing "global" turns off the cable reminder for this load; the
                ' match is on a substring, not the whole name.
                If table.TableName.Contains("global") Then
                    _isShowDAQCableWarning = False
                    Exit For
                End If
            Next

            'get TestTypeId from TechSummary
            If tech_summary_obj Is Nothing Then
                'TestTypeIDs can change on the fly
                _TestTypeId = _ui.activeSelection.test.test_type_id
                _belmemexASTypeID = _ui.activeSelection.asset.belmemex_as_type_id
                _belmemexAsSectID = _ui.activeSelection.test.belmemex_as_sect_id
            Else
                _TestTypeId = tech_summary_obj.test_type_id
                ' In the tech-summary path the asset type is taken from the first row of
                ' q_belmemex_ts_user_global, so that table must exist with at least one row.
                _belmemexASTypeID = test_setup_dataset.Tables("q_belmemex_ts_user_global").Rows(0).Item("belmemex_asset_type")
                _belmemexAsSectID = tech_summary_obj.belmemex_as_sect_id
                showReplacementPanel = False
            End If
            ' Inrush test types load the asset summary list now, so the probe check in
            ' isProbeSettingValid can use it without fetching again.
            If _TestTypeId = "22" Or _TestTypeId = "12" Or _TestTypeId = "24" Then
                _npDS = _pdo.getBelmeMexAssetSummaryList(_ui.activeSelection.asset.asset_org_site, _ui.activeSelection.asset.asset_UUID)

            End If

            ' Example: section 5 and test type 16 give "belmemex_as_sect_id='5' AND
            ' test_type_id='16'", which every later setup lookup appends.
            _SectAndType_sql = "belmemex_as_sect_id='" & _belmemexAsSectID & "' AND test_type_id='" & _TestTypeId & "'"

            ' Removing the previous children lets the panels be docked again in this load's order.
            _formTestSelect.PanelMain.Controls.Clear()

            ' These common panels are filled for every test type, before the type-specific ones.
            ' The transformer container's visibility is decided again when the
            ' potential-transformer panel loads later.
            Load_PanelProbeSetting()
            Load_PanelPowerSourceLineFrequency()
            Load_PanelCurrentTrans()
            'special cases
            If _belmemexASTypeID = 4 And _belmemexAsSectID <> 34 Then
                ' For example, asset type 4 keeps the MTap panel only in section 34, and asset
                ' type 2 loses it only in section 3. This flag feeds only the show_mtap_panel
                ' argument below.
                showDCMotor = False
            ElseIf _belmemexASTypeID = 8 Then
                'Bug 400
                showDCMotor = False

            ElseIf _belmemexASTypeID = 2 And _belmemexAsSectID = 3 Then
                showDCMotor = False
            End If

            ' The string id is passed to an Int32 parameter, so it is converted here. An id that
            ' is not numeric throws into the Catch below.
            loadPanelsBasedOnTestType(_TestTypeId, showDCMotor, showReplacementPanel)

            ' Each panel is docked to the top as it is added, so the order of these calls, after
            ' those in loadPanelsBasedOnTestType, sets the vertical stacking.
            AddPanelsToPanelmain(_formTestSelect.PanelTransformers)
            AddPanelsToPanelmain(_formTestSelect.PanelPowerSource)
            AddPanelsToPanelmain(_formTestSelect.PanelProbeSetting)
            AddPanelsToPanelmain(_formTestSelect.PanelTestingOnly)

            ' From here on, SelectedIndexChanged and LostFocus handlers write user choices back
            ' into the setup rows.
            _isLoaded = True

            ' The reminder is shown once and then suppressed for the rest of this controller's
            ' life.
            If ShouldProceedBasedOnCableCheck() Then
                MessageBox.Show(MultiLang.Translate("Remember to Connect the EMAX Data Acquistion Cable Before Testing."),
                   MultiLang.Translate("Check EMAX Cable"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                _isShowDAQCableWarning = False
            End If
            _formTestSelect.lblStartsWithAuto.Text = MultiLang.Translate("Starts With")
            ' The single-test "Starts With" label follows the same flag that decides whether the
            ' single-test combo is filled.
            _formTestSelect.lblStartsWithSingle.Visible = showReplacementPanel
            If showReplacementPanel Then
                _formTestSelect.lblStartsWithSingle.Text = MultiLang.Translate("Starts With")
            End If
            ' The MTap check box is set from a live serial-number check only on MTap-capable
            ' hardware. Otherwise the check box is left as it is and only the field is cleared.
            If EmaxInterface.GetHadwareCapabilities().IsMtapCapable() Then
                _usingMtap = isHookedUpToMtap()
                _formTestSelect.UsingMTapPT.Checked = _usingMtap
            Else
                _usingMtap = False
            End If
        Catch ex As Exception
            ' _isLoaded is set True before rethrowing, so the handlers are not left suppressed
            ' after a failed load.
            Debug.DisplayError(ex)
            _isLoaded = True
            Throw ex

        End Try
    End Sub
#End Region

#Region "private methods"
    ''' <summary>
    ''' Fills and shows the panels for one test type and sizes StartForm and SelectedForms. Panels
    ''' are first filled with their show flags, then the visible ones are docked. A test type not
    ''' listed in any Case loads no type-specific panels here and leaves both arrays as they were.
    ''' </summary>
    Private Sub loadPanelsBasedOnTestType(test_type_id As Int32, show_mtap_panel As Boolean, show_single_test As Boolean)
        Select Case test_type_id
            ' The MTap panel is forced off, and the phase and inrush panels are hidden, so only
            ' the single-test combo, if allowed, is added.
            Case 10, 14, 15, 20 ' All D/A - Always has a DA current transformer, PT ratio changes. Hybrid - blind, var, coo, speed
                If show_mtap_panel = True Then
                    show_mtap_panel = False
                End If
                ' StartForm must exist before Load_PanelSingleTest. Selecting its first item
                ' raises cboSingle_1_SelectedIndexChanged, which writes StartForm(0).
                ReDim StartForm(0)
                Load_PanelTestingOnly_MTap(show_mtap_panel)

                Load_PanelPotentialTrans(False)
                Load_PanelPhaseConfig(False)
                Load_PanelPhaseSequence(False)
                Load_PanelInRushTop(False)
                Load_PanelInrushPreTrigger(False)
                Load_PanelSingleTest(show_single_test, test_type_id)
                Load_PanelAutoTest(False)

                AddPanelsToPanelmain(_formTestSelect.PanelSingleTest)

            Case 11  ' Speed - blind, var, coo
                ReDim StartForm(0)
                If show_mtap_panel = True Then
                    show_mtap_panel = False
                End If
                Load_PanelTestingOnly_MTap(show_mtap_panel)

                Load_PanelPotentialTrans(False)
                Load_PanelPhaseConfig(False)
                Load_PanelPhaseSequence(False)
                Load_PanelInRushTop(False)
                Load_PanelInrushPreTrigger(False)
                Load_PanelSingleTest(show_single_test, test_type_id)
                Load_PanelAutoTest(False)
                AddPanelsToPanelmain(_formTestSelect.PanelSingleTest)

            Case 22, 24, 12   ' inrush - one or two panels
                ' These values must be read before Load_PanelInrushPreTrigger. Filling the
                ' trigger-factor combo raises its change handler, which multiplies the chosen
                ' factor by one of these values whether or not _isLoaded is set.
                _FLA_Val = getFLA()
                _fieldCurrentValue = getFieldCurrentValue()
                'This is a special test. It sets itself up by looking at the asset type 
                'and if a template test exists, it will copy it and look like a "normal test"
                ReDim StartForm(0)
                Dim show6Ch_bypass_mtap As Boolean = False

                ' For test types 12 and 24 the DC-motor check in Load_PanelTestingOnly_MTap is
                ' skipped, so the MTap panel can show on asset types 4 and 8.
                If (test_type_id = 12) Or test_type_id = 24 Then
                    show6Ch_bypass_mtap = True
                End If
                Load_PanelTestingOnly_MTap(show_mtap_panel, show6Ch_bypass_mtap)

                Load_PanelPhaseSequence(False)
                ' The transformer, phase-configuration and capture-type panels are shown for
                ' inrush only when the hardware supports six-channel inrush, or when running in
                ' LoadVIEW mode.
                Dim showInrushPhasePanels As Boolean = EmaxInterface.GetHadwareCapabilities().SupportsSixChannelInrush() Or (_ui.GetAppMode = AppMode.LoadVIEW)

                Load_PanelPotentialTrans(showInrushPhasePanels)
                Load_PanelPhaseConfig(showInrushPhasePanels)
                Load_PanelCaptureType(showInrushPhasePanels)
                Load_PanelInRushTop(True)
                Load_PanelInrushPreTrigger(True)
                Load_PanelSingleTest(False, test_type_id)
                Load_PanelAutoTest(False)

                ' The starting screen is the lowest-ranked Test definition for this type,
                ' excluding Mode 2. If none exists, StartForm(0) stays Nothing.
                Dim form_defs() As DataRow = _controlFormDefDS.Tables("Test").Select("TestTypeId = '" & test_type_id & "' AND Mode <> '2'", "Rank Asc")
                If form_defs.Length > 0 Then
                    StartForm(0) = form_defs(0)
                    ' SelectedForms is not sized in this case, so it is only written if an earlier
                    ' load left an array in it.
                    If SelectedForms IsNot Nothing Then
                        SelectedForms(0) = form_defs(0)
                    End If
                End If

                ' Runs after the inrush combos exist, so the capture-length list can be refilled
                ' and then adjusted for this test and asset type.
                UpdateInrushCaptureLengthsForTestAndAssetTypes()
                AddPanelsToPanelmain(_formTestSelect.PanelInrushPreTrigger)
                AddPanelsToPanelmain(_formTestSelect.PanelInRushTop)
                AddPanelsToPanelmain(_formTestSelect.PanelCaptureType)
                AddPanelsToPanelmain(_formTestSelect.PanelPhaseConfig)

                'make sure labels are in the right place
                _isLoaded = True

                ' update_TriggerTypeSet does nothing unless _isLoaded is True, hence the flag is
                ' raised around this call only.
                update_TriggerTypeSet()

                _isLoaded = False


            Case 13, 21 'Soft foot, Eccentricity
                'soft foot, eccentricty

                ReDim StartForm(0)

                'Exception:For 3-6, core block mounting test, mtap should not be shown
                If show_mtap_panel = True Then
                    ' The core-block case is test type 13 on asset type 3, section 6. Only that
                    ' combination has its MTap panel turned off here.
                    If _belmemexASTypeID = 3 And _belmemexAsSectID = 6 And test_type_id = 13 Then 'add core block check for 3-6 test
                        show_mtap_panel = False
                    End If
                End If
                ' Passing True skips the DC-motor check, so soft-foot and eccentricity tests can
                ' show MTap on asset types 4 and 8.
                Load_PanelTestingOnly_MTap(show_mtap_panel, True)

                Load_PanelPotentialTrans(True)

                Load_PanelPhaseConfig(True)

                Load_PanelPhaseSequence(True)

                Load_PanelInRushTop(False)
                Load_PanelInrushPreTrigger(False)

                Load_PanelSingleTest(show_single_test, test_type_id)
                Load_PanelAutoTest(False)

                AddPanelsToPanelmain(_formTestSelect.PanelSingleTest)
                AddPanelsToPanelmain(_formTestSelect.PanelPhaseSequence)
                AddPanelsToPanelmain(_formTestSelect.PanelPhaseConfig)

                _isLoaded = True

                ' The phase-configuration combo was just filled with show=True, which
                ' updatePhaseConfigItems needs: it reads that combo's selected item.
                updatePhaseConfigItems()

                _isLoaded = False

            Case 16 'current
                ' Six start slots, one per auto-test combo. Both arrays are sized because the
                ' auto-test LostFocus handlers and the saved layout write into both.
                ReDim StartForm(5)
                ReDim SelectedForms(5)
                Load_PanelTestingOnly_MTap(show_mtap_panel, True)


                Load_PanelPotentialTrans(True)
                Load_PanelPhaseConfig(True)
                Load_PanelPhaseSequence(True)

                Load_PanelInRushTop(False)
                Load_PanelInrushPreTrigger(False)


                Load_PanelSingleTest(False, test_type_id)
                ' The six auto-test combos are filled from the form definitions; this may then
                ' apply a saved layout or fall back to aliasing SelectedForms to StartForm.
                Load_PanelAutoTest(True)

                AddPanelsToPanelmain(_formTestSelect.PanelAutoTest)
                AddPanelsToPanelmain(_formTestSelect.PanelPhaseSequence)
                AddPanelsToPanelmain(_formTestSelect.PanelPhaseConfig)

                _isLoaded = True
                updatePhaseConfigItems()

                _isLoaded = False

            Case 18  'modular speed
                ReDim StartForm(5)
                ReDim SelectedForms(5)
                If show_mtap_panel = True Then
                    show_mtap_panel = False
                End If
                ' Modular speed never shows the MTap panel, whatever the caller passes.
                Load_PanelTestingOnly_MTap(show_mtap_panel)

                Load_PanelPotentialTrans(True)

                Load_PanelPhaseConfig(False)
                Load_PanelPhaseSequence(False)

                Load_PanelInRushTop(False)
                Load_PanelInrushPreTrigger(False)

                Load_PanelSingleTest(False, test_type_id)
                Load_PanelAutoTest(True)


                AddPanelsToPanelmain(_formTestSelect.PanelAutoTest)

                _isLoaded = False

            Case 19  ' dc motor
                ReDim StartForm(0) 'only one form
                If show_mtap_panel = True Then
                    show_mtap_panel = False
                End If
                Load_PanelTestingOnly_MTap(show_mtap_panel)

                Load_PanelPotentialTrans(True)

                Load_PanelPhaseConfig(False)
                Load_PanelPhaseSequence(False)

                Load_PanelInRushTop(False)
                Load_PanelInrushPreTrigger(False)

                ' The DC-motor case still honors show_single_test, so in the tech-summary path its
                ' single-test combo stays hidden.
                Load_PanelSingleTest(show_single_test, test_type_id)
                Load_PanelAutoTest(False)

                AddPanelsToPanelmain(_formTestSelect.PanelSingleTest)
                _isLoaded = False

        End Select

    End Sub



    ''' <summary>
    ''' Returns True only when the reminder has not been suppressed, the hardware uses a DAQ card,
    ''' and the app is not in LoadVIEW mode. Any one of these failing returns False.
    ''' </summary>
    Private Function ShouldProceedBasedOnCableCheck() As Boolean
        If Not _isShowDAQCableWarning Then
            Return False
        Else
            If Not EmaxInterface.GetHadwareCapabilities().UsesDaqCard() Then
                Return False
            End If
        End If
        If _ui.getappmode() = AppMode.LoadVIEW Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lets callers check whether the view was closed before touching it again.
    ''' </summary>
    Function ViewIsDisposed() As Boolean
        Return _formTestSelect.IsDisposed
    End Function

    ''' <summary>
    ''' Shows the pre-trigger panel and the trigger-length controls only when the trigger-type value
    ''' is 2. For example, after a load where no trigger-type row matched, the cleared value 0 hides
    ''' them. The method does nothing while _isLoaded is False.
    ''' </summary>
    Private Sub update_TriggerTypeSet()
        If _isLoaded Then
            Dim atrigger As Boolean = True

            If _TriggerType_Val <> 2 Then
                atrigger = False
            End If


            _formTestSelect.PanelInrushPreTrigger.Visible = atrigger
            _formTestSelect.lblTriggerLength.Visible = atrigger
            _formTestSelect.cboTriggerLength.Visible = atrigger

        End If

    End Sub

    ''' <summary>
    ''' Rearranges the phase-configuration options for the chosen configuration and, on modular
    ''' hardware, sets WyeConnection. It does not test _isLoaded, so it also runs when the
    ''' phase-configuration combo changes during filling.
    ''' </summary>
    Private Sub updatePhaseConfigItems()

        ' Reads the list value straight from the selected item's second Tag row, so cboPhaseConfig
        ' must have a selected item when this runs.
        _PhaseConfiguration_val = CSng(_formTestSelect.cboPhaseConfig.SelectedItem.tag(1)("ts_list_value"))

        ' On six-channel-inrush hardware or in LoadVIEW mode, only the line-to-neutral options are
        ' toggled. They show for configuration 1 unless the test type is 12.
        If EmaxInterface.GetHadwareCapabilities().SupportsSixChannelInrush() Or _ui.activeselection.appmode = AppMode.LoadVIEW Then
            If _PhaseConfiguration_val = 1 Then
                If _TestTypeId = 12 Then
                    _formTestSelect.PanelLnToNOptions.Visible = False
                Else
                    _formTestSelect.PanelLnToNOptions.Visible = True
                End If
            Else
                _formTestSelect.PanelLnToNOptions.Visible = False
            End If


        Else
            ' On other hardware, the phase-to-phase options are moved into the options container,
            ' and the missing-phase label and combo take the angle controls' positions. Exactly
            ' one of the two option panels is then shown.
            _formTestSelect.PanelPhaseCofigOptions.Controls.Add(_formTestSelect.PanelPhToPhOptions)


            _formTestSelect.PanelPhToPhOptions.Dock = DockStyle.Top

            _formTestSelect.lblPhaseConfigMissing.Location = _formTestSelect.lblPhaseConfigAngle.Location
            _formTestSelect.cboPhaseConfigMissing.Location = _formTestSelect.cboPhaseConfigAngle.Location
            _formTestSelect.PanelPhaseConfig.Height = 26

            If _PhaseConfiguration_val = 1 Then
                _formTestSelect.PanelPhToPhOptions.Visible = False
                _formTestSelect.PanelLnToNOptions.Visible = True
            Else
                _formTestSelect.PanelPhToPhOptions.Visible = True
                _formTestSelect.PanelLnToNOptions.Visible = False
            End If

        End If
        ' On modular hardware, configuration 2 clears WyeConnection and any other value sets it.
        ' For example, 1 gives True and 2 gives False.
        If EmaxInterface.GetHadwareCapabilities().IsModularSeries() Then
            If _PhaseConfiguration_val = 2 Then
                WyeConnection = False
            Else
                WyeConnection = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses q_belmemex_as_sum_num when present, else q_belmemex_as_sum, and takes the first row of
    ''' type 10. Returns 0 when there is no row or on any error, which is shown.
    ''' </summary>
    Private Function getFLA() As Single
        ' The asset summary comes from the active selection's test, not from _testSetupDS, so the
        ' value follows whatever test is selected at call time.
        Dim asset_summary_nps As DataSet = _ui.activeselection.test.assetsummary
        Try
            Dim tablename As String = "q_belmemex_as_sum_num"
            If Not asset_summary_nps.Tables.Contains(tablename) Then
                tablename = "q_belmemex_as_sum"
            End If
            Dim rows() As DataRow = asset_summary_nps.Tables(tablename).Select("belmemex_as_nc_type_id='10'")
            If rows.Length > 0 Then
                Return CSng(rows(0).Item("data_value"))
            Else
                Return 0.0
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "--- getFLA ---")
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Returns the first data_value of the asset's numeric data fetched with argument "6". With no
    ''' rows, or on any error (which is displayed), it returns 0.
    ''' </summary>
    Private Function getFieldCurrentValue() As Single
        Dim field_current As Single = 0.0F
        Try
            Dim np_ds As DataSet = _pdo.getAssetNumData(_ui.activeSelection.asset.asset_org_site, _ui.activeSelection.asset.asset_UUID, "6")
            If np_ds.Tables(0).Rows.Count > 0 Then
                field_current = CSng(np_ds.Tables(0).Rows(0).Item("data_value"))
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "--- getFieldCurrentValue ---")
            field_current = 0.0F
        End Try
        Return field_current
    End Function

    ''' <summary>
    ''' Compares twelve times the asset's FLA with the first probe row's MAXIMUM_PROBE_INPUT and
    ''' returns True when it fits. The recommended rating is returned through max_probe_value. Any
    ''' error, including an empty probe_setting_datarow, is displayed and gives False.
    ''' </summary>
    Private Function isProbeSettingValid(probe_setting_datarow() As DataRow, ByRef max_probe_value As Double) As Boolean
        Try
            If _npDS Is Nothing Then
                _npDS = New DataSet
                _npDS = _pdo.getBelmeMexAssetSummaryList(_ui.activeSelection.asset.asset_org_site, _ui.activeSelection.asset.asset_UUID)
            End If
            Dim max_probe_setting As Double = CDbl(probe_setting_datarow(0)("MAXIMUM_PROBE_INPUT"))
            Dim FLA_rows() As DataRow = _npDS.Tables(0).Select("belmemex_point_name_abbr='FLA'")
            Dim fla_val As Double
            If FLA_rows.Length > 0 Then
                fla_val = CDbl(FLA_rows(0)("data_value"))
            Else
                fla_val = 0.0F
            End If
            ' Worked example: FLA 50 gives 600. Against a maximum input of 500 the check fails and
            ' 600 is offered as the recommended rating; against 800 it passes. With no FLA row the
            ' product is 0 and any non-negative maximum passes.
            max_probe_value = 12.0F * fla_val
            If max_probe_value > max_probe_setting Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Called when the trigger length changes. It raises the capture-length index far enough for
    ''' the chosen trigger length, using the index pairs in the comment below. For example, trigger
    ''' index 5 with capture index 0 moves capture to 2, while trigger index 2 leaves capture
    ''' unchanged. Works only once _isLoaded is True.
    ''' </summary>
    Private Sub update_TriggerLengthSet()
        If _isLoaded Then
            Dim triggerLength As Integer = _formTestSelect.cboTriggerLength.SelectedIndex
            Dim captureLength As Integer = _formTestSelect.cboCaptureLength.SelectedIndex

            'match up trigger length to capture length
            '0 - 10 Cycles -> 0 - 0.2
            '1 - 15 Cycles -> 0 - 0.4
            '2 - 20 Cycles -> 1 - 0.4
            '3 - 30 Cycles -> 1 - 1.0
            '4 - 40 Cycles -> 2 - 1.0
            '5 - 50 Cycles -> 2 - 2.0

            If triggerLength = 3 And captureLength < 1 Then
                captureLength = 1
            ElseIf triggerLength = 4 And captureLength < 1 Then
                captureLength = 1
            ElseIf triggerLength = 5 And captureLength < 2 Then
                captureLength = 2
            End If
            ' The index is written only when it changed, which avoids raising the capture-length
            ' handler again without need.
            If captureLength <> _formTestSelect.cboCaptureLength.SelectedIndex Then
                _formTestSelect.cboCaptureLength.SelectedIndex = captureLength
            End If

        End If
    End Sub

    ''' <summary>
    ''' The mirror of update_TriggerLengthSet: it lowers the trigger-length index so it fits the
    ''' chosen capture length. For example, capture index 0 with trigger index 4 moves trigger to 2,
    ''' and capture index 1 with trigger index 5 moves it to 4. Capture index 2 or higher leaves the
    ''' trigger alone.
    ''' </summary>
    Private Sub update_CaptureLengthSet()
        If _isLoaded Then
            Dim triggerLength As Integer = _formTestSelect.cboTriggerLength.SelectedIndex
            Dim captureLength As Integer = _formTestSelect.cboCaptureLength.SelectedIndex

            'match up capture length to trigger length
            '0 - 10 Cycles -> 0 - 0.2
            '1 - 15 Cycles -> 0 - 0.4
            '2 - 20 Cycles -> 1 - 0.4
            '3 - 30 Cycles -> 1 - 1.0
            '4 - 40 Cycles -> 2 - 1.0
            '5 - 50 Cycles -> 2 - 2.0

            If captureLength = 0 And triggerLength > 2 Then
                triggerLength = 2
            ElseIf captureLength = 1 And triggerLength > 4 Then
                triggerLength = 4
            End If
            If triggerLength <> _formTestSelect.cboTriggerLength.SelectedIndex Then
                _formTestSelect.cboTriggerLength.SelectedIndex = triggerLength
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes the chosen list value into the item's setup row (Tag(0)) and into temp_val, but only
    ''' after loading. The combo must have a selected item. Errors are displayed and rethrown to the
    ''' event source.
    ''' </summary>
    Private Sub ChangeDSTestSetupCombo(ByVal incoming_combo_box As ComboBox,
                                      ByRef temp_val As Single)
        Try
            If incoming_combo_box.SelectedItem.Tag IsNot Nothing And _isLoaded Then
                ' The stored data_value is normalized to invariant-culture form, so a value chosen
                ' under a comma-decimal UI culture is saved with a period.
                incoming_combo_box.SelectedItem.Tag(0)("data_value") = MultiLang.ParseNumberToInvariantCulture(incoming_combo_box.SelectedItem.Tag(1)("ts_list_value"))
                temp_val = incoming_combo_box.SelectedItem.Tag(1)("ts_list_value")
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Used for the transformer text boxes, whose Tag is the setup row itself (set by
    ''' SetLabelAndText), not a two-row list. It writes the invariant-culture number into that row
    ''' and the raw text into temp_val.
    ''' </summary>
    Private Sub ChangeDSTestSetupText(ByVal incoming_textbox As TextBox, ByRef temp_val As String)
        Try
            If incoming_textbox.Tag IsNot Nothing And _isLoaded Then
                incoming_textbox.Tag("data_value") = MultiLang.ParseNumberToInvariantCulture(incoming_textbox.Text.ToString)
                temp_val = incoming_textbox.Text.ToString
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Checks the six auto-test combos in order, so for any duplicate the lowest-numbered box keeps
    ''' the screen. For example, if boxes 1 and 3 hold the same interface, checking box 1 resets box
    ''' 3 to the placeholder.
    ''' </summary>
    Private Sub CheckForDuplicates()
        CheckForDuplicates(_formTestSelect.cboAuto_0)
        CheckForDuplicates(_formTestSelect.cboAuto_1)
        CheckForDuplicates(_formTestSelect.cboAuto_2)
        CheckForDuplicates(_formTestSelect.cboAuto_3)
        CheckForDuplicates(_formTestSelect.cboAuto_4)
        CheckForDuplicates(_formTestSelect.cboAuto_5)
    End Sub
    ''' <summary>
    ''' Resets every other auto-test combo that shows the same interface as incoming_combobox, and
    ''' clears its SelectedForms slot. StartForm is not changed here.
    ''' </summary>
    Private Sub CheckForDuplicates(incoming_combobox As ComboBox)
        Try
            If Not _isLoaded Then Exit Sub
            ' Index 0 is the "Select A Screen" placeholder, which carries no form row to compare.
            If incoming_combobox.SelectedIndex = 0 Then Exit Sub
            If incoming_combobox.SelectedItem Is Nothing Then Exit Sub

            Dim all_panels() As ComboBox = {_formTestSelect.cboAuto_0,
            _formTestSelect.cboAuto_1,
            _formTestSelect.cboAuto_2,
            _formTestSelect.cboAuto_3,
            _formTestSelect.cboAuto_4,
            _formTestSelect.cboAuto_5}

            For ii As Int16 = 0 To 5
                ' Only other boxes with a real selection are compared; the comparison is by the
                ' "interface" column of each item's form-definition row.
                If all_panels(ii) IsNot incoming_combobox And all_panels(ii).SelectedIndex > 0 Then
                    'this control is not the one we just changed
                    If all_panels(ii).SelectedItem.Tag(0)("interface") = incoming_combobox.SelectedItem.Tag(0)("interface") Then
                        'same form chosen in two spots. Remove selection from that box. 
                        all_panels(ii).SelectedIndex = 0
                        SelectedForms(ii) = Nothing
                    End If
                End If
            Next
        Catch ex As Exception
            Debug.DisplayError(ex)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Clears the values that the panel loaders fill, so a value whose setup row is missing in this
    ''' load does not carry over from the previous one.
    ''' </summary>
    Private Sub ClearGlobalValues()
        _HardwareType_val = ""
        _ProbeSetting_val = 0.0F
        _CarrierFreq_val = 0.0F
        _CurrentTransformer_val = ""
        _PotentialTransformer_val = ""
        _PhaseConfiguration_val = 0.0F
        _PhaseConfigAngle_Val = 0.0F
        _PhaseConfigMissing_Val = 0.0F
        _PhaseDirection_Val = 0.0F
        _TriggerType_Val = 0.0F
        _Channel_Val = 0.0F
        _CaptureLength_Val = 0.0F
        _TriggerLength_Val = 0.0F
        _TriggerFactor_Val = 0.0F
        _TriggerCurrentLevel_Val = 0.0F

    End Sub

    ''' <summary>
    ''' Adds a panel and docks it to the top. The order of these calls across the load decides the
    ''' panels' vertical order.
    ''' </summary>
    Private Sub AddPanelsToPanelmain(incoming_panel As Panel)
        _formTestSelect.PanelMain.Controls.Add(incoming_panel)
        incoming_panel.Dock = DockStyle.Top

    End Sub
    ''' <summary>
    ''' Fills one auto-test combo for start position rank_id and returns whether it is shown. A
    ''' placeholder comes first, then one item per Test definition of each screen listed for this
    ''' asset type and section. The item whose interface matches the rank's AutoTest row is
    ''' preselected and copied into StartForm.
    ''' </summary>
    Private Function SetComboForAutoStartingForms(ByRef ref_combobox As ComboBox, rank_id As Integer, Optional is_show As Boolean = False) As Boolean

        ref_combobox.Items.Clear()
        ref_combobox.Text = ""
        ref_combobox.DisplayMember = "Text"
        'find out if there is data for this test type 
        Dim select_ids() As DataRow = _controlFormDefDS.Tables("AutoTestByIDs").Select("belmemex_as_type_id='" & _belmemexASTypeID & "' AND belmemex_as_sect_id='" & _belmemexAsSectID & "'")
        ' Hidden when the caller says so, or when no AutoTestByIDs row matches this asset type and
        ' section; StartForm is then not touched.
        If is_show = False Or select_ids.Length = 0 Then
            ref_combobox.Visible = False
            Return False
        Else
            ' The AutoTest row for this reference and rank supplies the default screen. With no
            ' row, this position, and through Load_PanelAutoTest every later one, is hidden.
            Dim auto_test_combobox_drs() As DataRow = _controlFormDefDS.Tables("AutoTest").Select("RefID='" & select_ids(0).Item("autotest_RefID") & "' AND Rank='" & rank_id & "'")
            If auto_test_combobox_drs.Length = 0 Then
                ref_combobox.Visible = False
                Return False
            Else
                ref_combobox.Visible = True

            End If
            ' The candidate screens come from AutoTestList for the same reference, in "orderby"
            ' order. Each Test definition found for a listed name becomes one item.
            Dim auto_test_list_drs() As DataRow = _controlFormDefDS.Tables("AutoTestList").Select("RefID='" & select_ids(0).Item("autotest_RefID") & "' AND RefID='" & select_ids(0).Item("autotest_RefID") & "'", "orderby ASC")

            Dim title_combo As New System.Windows.Forms.ComboBox
            title_combo.Text = MultiLang.Translate("Select A Screen")
            title_combo.Tag = ""
            ' Items are ComboBox objects used only as carriers. DisplayMember "Text" shows their
            ' Text, and each Tag holds the Test row and the rank's AutoTest row.
            title_combo.Items.Add(title_combo)
            ref_combobox.Items.Add(title_combo)
            Dim ii As Int16
            Dim kk As Int16
            Dim selected_index As Int16
            For ii = 0 To auto_test_list_drs.Length - 1
                Dim test_defs() As DataRow = _controlFormDefDS.Tables("Test").Select("name = '" & auto_test_list_drs(ii).Item("TestName") & "' AND Mode <> '2'", "Rank Asc")
                For kk = 0 To test_defs.Length - 1
                    title_combo = New System.Windows.Forms.ComboBox
                    title_combo.Text = test_defs(kk).Item("ShortTitle")
                    Dim auto_both As New ArrayList
                    auto_both.Add(test_defs(kk))
                    auto_both.Add(auto_test_combobox_drs(0))

                    title_combo.Tag = auto_both

                    title_combo.Items.Add(title_combo)

                    If auto_test_combobox_drs(0).Item("interface") = test_defs(kk).Item("interface") Then
                        ' The index is taken before the item is added, so it equals the item's
                        ' position. For example, the second real item is at index 2 because the
                        ' placeholder is at 0.
                        selected_index = ref_combobox.Items.Count
                    End If
                    ref_combobox.Items.Add(title_combo)
                Next
            Next
            ref_combobox.SelectedIndex = selected_index
            ' Requires StartForm to have at least rank_id slots, which only the six-slot cases
            ' provide. With no match, index 0 is selected and the placeholder's Tag is used here.
            StartForm(rank_id - 1) = ref_combobox.SelectedItem.Tag(0)
            auto_test_combobox_drs = Nothing
            Return True
        End If
    End Function

    ''' <summary>
    ''' Applies the user's saved screen layout to the auto-test combos. Each saved row selects the
    ''' item with the same ShortTitle and replaces the matching StartForm and SelectedForms slots.
    ''' With no saved layout, SelectedForms becomes an alias of StartForm. At most six saved rows
    ''' fit the six combos.
    ''' </summary>
    Private Sub LoadFormLayoutSettingsIntoComboBoxes()
        Dim layout_array() As DataRow = UserSelectedEmaxForms.Load(_ui)
        If layout_array Is Nothing Then
            SelectedForms = StartForm
            Exit Sub
        Else
            Dim test_combo_boxes As New List(Of ComboBox)
            test_combo_boxes.Add(_formTestSelect.cboAuto_0)
            test_combo_boxes.Add(_formTestSelect.cboAuto_1)
            test_combo_boxes.Add(_formTestSelect.cboAuto_2)
            test_combo_boxes.Add(_formTestSelect.cboAuto_3)
            test_combo_boxes.Add(_formTestSelect.cboAuto_4)
            test_combo_boxes.Add(_formTestSelect.cboAuto_5)
            For ii = 0 To layout_array.Length - 1
                If test_combo_boxes.Item(ii) IsNot Nothing Then
                    SelectItemInComboBox(test_combo_boxes.Item(ii), layout_array(ii).Item("ShortTitle"))
                    StartForm(ii) = layout_array(ii)
                End If
            Next
            ' Combos beyond the saved rows are reset to the placeholder. For example, two saved
            ' rows reset combos 2 through 5.
            If layout_array.Length < test_combo_boxes.Count Then
                For jj As Int32 = layout_array.Length To test_combo_boxes.Count - 1
                    test_combo_boxes(jj).SelectedIndex = 0
                Next
            End If
            For jj = 0 To layout_array.Length - 1
                SelectedForms(jj) = layout_array(jj)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Selects the first item whose text equals short_title. With no match, the current selection
    ''' is left as it was.
    ''' </summary>
    Private Sub SelectItemInComboBox(ByRef ref_combobox As ComboBox, short_title As String)
        For Each item As ComboBox In ref_combobox.Items
            If item.Text = short_title Then
                ref_combobox.SelectedItem = item
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Public hook that subscribes the probe-selection handler to the view's probe combo. Each
    ''' subscription calls the handler once per change.
    ''' </summary>
    Public Sub AttachHandlers()
        AddHandler _formTestSelect.cboProbeSetting.SelectedIndexChanged,
            AddressOf cboProbeSetting_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Copies the chosen probe's id and name into the shared setup row (Tag(0)) before any check
    ''' runs, then marks the test valid. Choosing the Tag-less placeholder, or none, marks it invalid instead.
    ''' </summary>
    Private Sub cboProbeSetting_SelectedIndexChanged(sender As Object, e As EventArgs)
        If _isLoaded Then
            If _formTestSelect.cboProbeSetting.SelectedItem?.Tag IsNot Nothing Then

                _formTestSelect.cboProbeSetting.SelectedItem.Tag(0)("probe_id") = _formTestSelect.cboProbeSetting.SelectedItem.Tag(1)("probe_id")
                _formTestSelect.cboProbeSetting.SelectedItem.Tag(0)("probe_name") = _formTestSelect.cboProbeSetting.SelectedItem.Tag(1)("probe_name")
                _ProbeSetting_val = CSng(_formTestSelect.cboProbeSetting.SelectedItem.Tag(1)("probe_id"))
                _bisTestValid = True
                ' On Cancel, the inrush check resets the combo to index 0, which re-enters this
                ' handler. Returning here keeps this outer call from recording the cancelled
                ' choice as a change.
                If Not VerifyProbeIsValidForInrush() Then Return
                If Not VerifyProbeIsValidForMtap() Then Return
                'For now, only update the DSTestsetup Value when the user has selected another probesetting from the dropdown
                'This will allow the other HAF to update this information as part of autocomplete
                If (_probeSettingIndex = -1 AndAlso sender.selectedIndex <> 0 AndAlso Not (_TestTypeId = "22" Or _TestTypeId = "12")) Then
                    Me._probeSettingsChanged = True
                    _probeSettingIndex = sender.selectedIndex

                End If
            Else
                _bisTestValid = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' For inrush test types with a real probe chosen, reads the probe XML file again and checks
    ''' the chosen probe's rating against twelve times FLA. If the rating may be exceeded, the user
    ''' chooses OK to keep the probe, or Cancel to reset the combo to index 0. In every other case
    ''' it returns True.
    ''' </summary>
    Private Function VerifyProbeIsValidForInrush() As Boolean
        If (_TestTypeId = "22" Or _TestTypeId = "12" Or _TestTypeId = "24") And _formTestSelect.cboProbeSetting.SelectedIndex <> 0 Then
            Dim emaxprbXmlCalData As New DataSet
            emaxprbXmlCalData.ReadXml(IO.Path.Combine(_assemblyLocation, "emaxprb.xml"))
            Dim probe_setting_drs() As DataRow = emaxprbXmlCalData.Tables("Probe_Output").Select("TXT_PROBE_NAME='" & _formTestSelect.cboProbeSetting.SelectedItem.Tag(1)("probe_name") & "'")
            Dim recommended_probe_setting As Double
            If Not isProbeSettingValid(probe_setting_drs, recommended_probe_setting) Then
                Dim warningMessage As String = MultiLang.Translate("The In-Rush current may exceed the rating of the selected probe.") & Environment.NewLine &
                    MultiLang.TranslateFormat("A probe rated for a minimum of {0} is recommended.", recommended_probe_setting) & Environment.NewLine & Environment.NewLine &
                    MultiLang.Translate("OK - Proceed with the existing probe") & Environment.NewLine &
                    MultiLang.Translate("Cancel - Change existing probe")

                ' Closing the dialog also returns Cancel, so it resets the combo the same way.
                Dim message_result As DialogResult = MessageBox.Show(warningMessage, MultiLang.Translate("Probe Maximum Current Exceeded"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                Select Case message_result
                    Case DialogResult.OK
                        Return True
                    Case DialogResult.Cancel
                        _formTestSelect.cboProbeSetting.SelectedIndex = 0
                        Return False
                End Select

            End If
        End If
        Return True
    End Function
    Private Function VerifyProbeIsValidForMtap() As Boolean
        Try
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Asks the late-bound "MCIRunM" component for its MTap serial number. Only a value that parses
    ''' to a positive integer counts as connected; blank, zero, negative or non-numeric text gives
    ''' False.
    ''' </summary>
    Private Function isHookedUpToMtap() As Boolean
        Dim mtapObj As Object = _ui.getComponentRef("MCIRunM")
        Dim mtapSerialNumber As Int32 = 0

        Int32.TryParse(mtapObj.MTapSerialNumber, mtapSerialNumber)

        Select Case mtapSerialNumber
            Case Is > 0
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Shows a warning when no probe is chosen and returns the probe-validity flag. Any error gives
    ''' False without a message.
    ''' </summary>
    Public Function isTestValid() As Boolean
        Try
            If Not VerifyProbeIsValidForMtap() Then
                Return False
            End If
            If _bisTestValid = False Then
                MessageBox.Show(MultiLang.Translate("Please select a probe from the list."), MultiLang.Translate("Missing Input Value"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Return _bisTestValid
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Entry point for checks before a test runs; at present it applies only isTestValid.
    ''' </summary>
    Public Function RunPretestChecks() As Boolean
        If Not isTestValid() Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills a label and combo from the setup row with this ts_nc_id for the current section and
    ''' test type. The list's values become items, each tagged with that setup row and its own list
    ''' row. The item whose value matches the saved data_value is selected and copied into
    ''' ref_temp_val. It returns False, leaving the controls cleared, when hidden or when no setup
    ''' row exists.
    ''' </summary>
    Private Function SetLabelAndCombo(ByRef ref_combobox As ComboBox, ByRef ref_label As Label, ts_nc_id As String, ByRef ref_temp_val As Single, Optional is_show As Boolean = False) As Boolean

        ref_label.Text = ""
        ref_combobox.Items.Clear()
        ref_combobox.Text = ""
        ref_combobox.DisplayMember = "Text"

        If Not is_show Then Return False


        Dim ii As Int16

        ' Only the first matching setup row is used; any further rows for the same ts_nc_id are
        ' ignored.
        Dim select_ids() As DataRow = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='" & ts_nc_id & "' AND " & _SectAndType_sql)
        If select_ids.Length = 0 Then
            Return False
        End If

        Dim select_id_dr As DataRow = select_ids(0)
        ref_label.Text = select_id_dr.Item("ts_point_name")
        Dim list_id As String = select_id_dr.Item("ts_list_id")
        ' A null list_style means a fixed drop-down list. Otherwise the stored number is cast
        ' straight to a ComboBoxStyle value.
        If IsDBNull(select_id_dr.Item("list_style")) Then
            ref_combobox.DropDownStyle = ComboBoxStyle.DropDownList
        Else
            ref_combobox.DropDownStyle = CInt(CStr(select_id_dr.Item("list_style")))
        End If
        Dim data_values() As DataRow = _testSetupDS.Tables("q_belmemex_ts_list_values").Select("ts_list_id='" & list_id & "'")
        If data_values.Length > 0 Then
            ' Defaults to 0, so when no list value matches the saved data_value the first item is
            ' selected and ref_temp_val keeps its earlier value.
            Dim selected_index As Int16
            For ii = 0 To data_values.Length - 1
                Dim newcombo As New System.Windows.Forms.ComboBox
                newcombo.Text = data_values(ii).Item("ts_caption")
                Dim sect_and_data As New ArrayList
                sect_and_data.Add(select_id_dr)
                sect_and_data.Add(data_values(ii))
                newcombo.Tag = sect_and_data
                ref_combobox.Items.Add(newcombo)
                ' Values are compared as strings. For example, a saved data_value "2" selects the
                ' list item whose ts_list_value is "2" and sets ref_temp_val to 2.0, but "2.0"
                ' would not match "2".
                If CStr(data_values(ii).Item("ts_list_value")) = CStr(select_id_dr.Item("data_value")) Then
                    selected_index = ii
                    'update the combo box values
                    ref_temp_val = CSng(CStr(data_values(ii).Item("ts_list_value")))
                End If
            Next
            ref_combobox.SelectedIndex = selected_index
        End If
        ' True is returned even when the list has no values, which leaves the combo empty and the
        ' panel shown.
        Return True
    End Function


    ''' <summary>
    ''' Text-box counterpart of SetLabelAndCombo. It shows the saved data_value and puts the setup
    ''' row itself in the Tag, which the LostFocus handlers read to restore a cleared box and
    ''' ChangeDSTestSetupText writes into.
    ''' </summary>
    Private Function SetLabelAndText(ByRef ref_combobox As TextBox, ByRef ref_label As Label, ts_nc_id As String, ByRef ref_temp_val As String, Optional is_show As Boolean = False) As Boolean

        ref_label.Text = ""
        ref_combobox.Text = ""

        If Not is_show Then Return False

        Dim select_ids() As DataRow = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='" & ts_nc_id & "' AND " & _SectAndType_sql)

        If select_ids.Length = 0 Then
            Return False
        End If

        ref_label.Text = select_ids(0).Item("ts_point_name")
        ref_combobox.Text = select_ids(0).Item("data_value")
        ref_temp_val = select_ids(0).Item("data_value")
        ref_combobox.Tag = select_ids(0)


        Return True

    End Function


    ''' <summary>
    ''' Fills the probe combo for this section and test type and sets _bisTestValid. Each item's Tag
    ''' holds two rows: the first q_belmemex_ts_probe row, which is the same row for every item, and
    ''' that item's own q_belmemex_test_probe row. The method returns False with the combo left empty
    ''' if the calibration file cannot be read or q_belmemex_test_probe has no rows.
    ''' </summary>
    Private Function SetProbeLabelAndCombo(ByRef ref_combobox As ComboBox, ByRef ref_label As Label, ByRef ref_temp_val As Single, Optional is_show As Boolean = False) As Boolean

        ref_label.Text = ""
        ref_combobox.Items.Clear()
        ref_combobox.Text = ""
        ref_combobox.DisplayMember = "Text"

        If Not is_show Then Return False

        Dim selected_index As Int16 = -1

        ' The first row of this filter is treated as the test's saved probe, and it is the Tag(0)
        ' row shared by every item.
        Dim probe_selects() As DataRow = _testSetupDS.Tables("q_belmemex_ts_probe").Select(_SectAndType_sql)
        ref_label.Text = MultiLang.Translate("Probe Settings")

        ' With no saved probe row, a single Tag-less "No Probes Available" item is shown and the
        ' test stays invalid.
        If probe_selects.Length = 0 Then
            Dim newcombo As New System.Windows.Forms.ComboBox
            newcombo.Text = MultiLang.Translate("No Probes Available")
            newcombo.Tag = Nothing
            ref_combobox.Items.Insert(0, newcombo)
            ref_combobox.SelectedIndex = 0
            _bisTestValid = False
        Else
            ref_combobox.DropDownStyle = ComboBoxStyle.DropDownList
            Dim emaxprbXmlCalData As New DataSet

            ' In LoadVIEW mode no calibration file is read and every probe row is listed later.
            If _ui.activeselection.appmode <> AppMode.LoadVIEW Then
                ' The Modular column of the first "emax" row picks the file: 1 reads emaxprb.xml
                ' and lists probes found in Probe_Output; otherwise EmaxCal.xml is read and
                ' calibration values are checked.
                If _ui.activeSelection.TechComponent.tables("emax").rows(0).item("Modular") = 1 Then
                    Try
                        Dim path As String = IO.Path.Combine(_assemblyLocation, "emaxprb.xml")
                        emaxprbXmlCalData.ReadXml(path)
                    Catch ex As Exception
                        MessageBox.Show(MultiLang.Translate("Invalid EmaxPrb.XML File. Please verify and try again."), MultiLang.Translate("EMAX Test Selection"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End Try

                Else
                    Try
                        emaxprbXmlCalData.ReadXml(IO.Path.Combine(_assemblyLocation, "EmaxCal.xml"))
                    Catch ex As Exception
                        MessageBox.Show(MultiLang.Translate("Invalid EmaxPrb.XML File. Please verify and try again."), MultiLang.Translate("EMAX Test Selection"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return False
                    End Try

                End If
            End If

            Dim combo_index As Int32 = 0
            If _testSetupDS.Tables("q_belmemex_test_probe").Rows.Count = 0 Then
                Exit Function
            End If
            For Each probe_select_dr As DataRow In _testSetupDS.Tables("q_belmemex_test_probe").Rows

                Dim show_probe As Boolean
                Dim probeDATest As DataRow() = Nothing
                Dim probeCalTest As DataRow() = Nothing
                If _ui.activeselection.appmode <> AppMode.LoadVIEW Then
                    If _ui.activeSelection.TechComponent.tables("emax").rows(0).item("Modular") = 0 Then
                        ' Rows are sorted newest first by DAT_DATE_TIME, so only the latest
                        ' calibration record of each table is checked below.
                        probeDATest = emaxprbXmlCalData.Tables("Power_Cal").Select(String.Concat("INT_PROBE_INDEX ='", probe_select_dr("probe_id"), "'"), "DAT_DATE_TIME DESC")
                        probeCalTest = emaxprbXmlCalData.Tables("Current_Cal").Select(String.Concat("INT_PROBE_INDEX ='", probe_select_dr("probe_id"), "'"), "DAT_DATE_TIME DESC")

                        show_probe = False
                        Dim invariantCult As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
                        Select Case _TestTypeId
                            Case 16
                                If probeDATest.Length > 0 And probeCalTest.Length > 0 Then
                                    ' A probe is listed only when all three latest coefficients
                                    ' are above zero. For example, A=1.2, B=0.8, C=0.5 lists it,
                                    ' while C=0 hides it. Test type 16 needs both tables to pass,
                                    ' type 13 only Power_Cal, and every other type only
                                    ' Current_Cal.
                                    If Not (Single.Parse(CStr(probeDATest(0)("SGL_CAL_A")), invariantCult) <= 0.0 _
                                        Or Single.Parse(CStr(probeDATest(0)("SGL_CAL_B")), invariantCult) <= 0.0 _
                                        Or Single.Parse(CStr(probeDATest(0)("SGL_CAL_C")), invariantCult) <= 0.0 _
                                        Or Single.Parse(CStr(probeCalTest(0)("SGL_CAL_A")), invariantCult) <= 0.0 _
                                        Or Single.Parse(CStr(probeCalTest(0)("SGL_CAL_B")), invariantCult) <= 0.0 _
                                        Or Single.Parse(CStr(probeCalTest(0)("SGL_CAL_C")), invariantCult) <= 0.0) Then
                                        show_probe = True
                                    End If
                                End If
                            Case 13
                                If probeDATest.Length > 0 Then
                                    If Not (Single.Parse(CStr(probeDATest(0)("SGL_CAL_A")), invariantCult) <= 0.0 _
                                        Or Single.Parse(CStr(probeDATest(0)("SGL_CAL_B")), invariantCult) <= 0.0 _
                                        Or Single.Parse(CStr(probeDATest(0)("SGL_CAL_C")), invariantCult) <= 0.0) Then
                                        show_probe = True
                                    End If
                                End If
                            Case Else
                                If probeCalTest.Length > 0 Then
                                    If Not (Single.Parse(CStr(probeCalTest(0)("SGL_CAL_A")), invariantCult) <= 0.0 _
                                        Or Single.Parse(CStr(probeCalTest(0)("SGL_CAL_B")), invariantCult) <= 0.0 _
                                        Or Single.Parse(CStr(probeCalTest(0)("SGL_CAL_C")), invariantCult) <= 0.0) Then
                                        show_probe = True
                                    End If
                                End If

                        End Select
                    Else
                        ' On modular hardware a probe is listed if the probe file has any
                        ' Probe_Output row for its index; no coefficients are checked.
                        probeDATest = emaxprbXmlCalData.Tables("Probe_Output").Select(String.Concat("INT_PROBE_INDEX ='", probe_select_dr("probe_id"), "'"))

                        show_probe = False
                        If probeDATest.Length > 0 Then
                            show_probe = True
                        End If
                    End If
                Else
                    show_probe = True
                End If

                If show_probe Then
                    Dim newcombo As New System.Windows.Forms.ComboBox
                    newcombo.Text = probe_select_dr.Item("probe_name")
                    Dim sect_and_data As New ArrayList
                    sect_and_data.Add(probe_selects(0))
                    sect_and_data.Add(probe_select_dr)
                    newcombo.Tag = sect_and_data
                    ref_combobox.Items.Add(newcombo)
                    ' The saved probe is the one whose probe_id matches the first
                    ' q_belmemex_ts_probe row. Only that match gets preselected and copied into
                    ' ref_temp_val.
                    If probe_select_dr("probe_id") = probe_selects(0)("probe_id") Then
                        selected_index = combo_index
                        ref_temp_val = CSng(CStr(probe_select_dr.Item("probe_id")))
                    End If
                    combo_index += 1

                End If
            Next

            ' When the saved probe is not among the listed ones, a Tag-less "Select One" item is
            ' inserted at index 0. The test stays invalid until the user picks a probe.
            If selected_index = -1 Then
                Dim newcombo As New System.Windows.Forms.ComboBox
                newcombo.Text = MultiLang.Translate("Select One")
                newcombo.Tag = Nothing
                ref_combobox.Items.Insert(0, newcombo)
                ref_combobox.SelectedIndex = 0
                _bisTestValid = False
            Else
                ref_combobox.SelectedIndex = selected_index
                _bisTestValid = True
            End If

            ' Records the first saved probe id that is not -1 as _probeSettingIndex. Rows of
            ' inrush types 12 and 22 are skipped unless the current test is one of them. Once set,
            ' the probe change handler no longer flags a change to forward.
            If _testSetupDS.Tables("q_belmemex_ts_probe").Rows.Count > 0 Then
                Dim whereString As String = "probe_id <> '-1'"
                If Not ((_ui.activeSelection.test.test_type_id = "12") Or (_ui.activeSelection.test.test_type_id = "22")) Then
                    whereString &= " and test_type_id <> '12' and test_type_id <> '22'"
                End If

                Dim ts_probe_selects() As DataRow = _testSetupDS.Tables("q_belmemex_ts_probe").Select(whereString)
                If ts_probe_selects.Length > 0 Then
                    _probeSettingIndex = ts_probe_selects(0).Item("probe_id")
                End If
            End If
            probe_selects = Nothing
            Return True
        End If

    End Function
    ''' <summary>
    ''' Loads the probe combo (shown by default). Its result is not used to hide any panel.
    ''' </summary>
    Private Sub Load_PanelProbeSetting(Optional ByVal is_show As Boolean = True)
        SetProbeLabelAndCombo(_formTestSelect.cboProbeSetting,
                                       _formTestSelect.lblProbeSetting,
                                       _ProbeSetting_val,
                                       is_show)

    End Sub
    ''' <summary>
    ''' Shows the MTap panel only when the caller allows it and the hardware is modular series.
    ''' Asset types 4 and 8 hide it unless bypass_dc_motor_check is True.
    ''' </summary>
    Private Sub Load_PanelTestingOnly_MTap(ByVal show_mtap As Boolean, Optional bypass_dc_motor_check As Boolean = False)
        If Not bypass_dc_motor_check AndAlso isDCMotor() Then
            _formTestSelect.PanelTestingOnly.Visible = False
            Exit Sub
        End If
        'MTap only displayed for ALL DA, ALL HY, Mini BrushHF, ALL CC, ALL MSA, DC motor, dc 2-3 HV, 2-6 Connecter Mounting end float, 4-3 MIP, Soft foot, Speed, Voltage,  and New Current Hardware (Dual Current)Tests.  It is is excluded from FO, GP, 2G, and AV (access and generic tests).
        Dim show_mtap_combo As Boolean = False
        If show_mtap Then
            show_mtap_combo = EmaxInterface.GetHadwareCapabilities.IsModularSeries
        End If

        If show_mtap_combo Then
            Dim modular As Boolean
            Dim ScalePoint As Single

            ' On modular hardware, the hardware configuration is read from the assembly location
            ' with the wye-connection field passed in.
            Dim GotHardWare As Boolean = EmaxConfiguration.GetHardwareTypePlus(_assemblyLocation, modular, ScalePoint, _WyeConnection_val)

        End If
        _formTestSelect.PanelTestingOnly.Visible = show_mtap_combo

    End Sub
    ''' <summary>
    ''' Picks which setup row holds the line frequency for this asset and test type, then fills the
    ''' frequency combo. The power-source panel is hidden when no such row exists. For example,
    ''' asset type 2 with test type 22 uses id 24, asset type 4 with test type 21 uses 19, and asset
    ''' type 4 with test type 16 uses 24.
    ''' </summary>
    Private Sub Load_PanelPowerSourceLineFrequency(Optional ByVal is_show As Boolean = True)
        'formtypeid = 19 (60Hz)
        Dim ts_nc_id As String = ""
        Select Case _belmemexASTypeID
            Case 1, 2, 3, 5, 6, 7
                ts_nc_id = 19
                'BUG 847
                If (_belmemexASTypeID = 2 Or _belmemexASTypeID = 6) And (_TestTypeId = 19 Or _TestTypeId = 22) Then
                    ts_nc_id = 24
                End If
            Case 4, 8
                Select Case _TestTypeId
                    Case 21, 24
                        ts_nc_id = 19
                    Case Else
                        ts_nc_id = 24
                End Select
            Case Else
                MessageBox.Show("No test id set")
        End Select
        If Not SetLabelAndCombo(_formTestSelect.cboCarrierFreq,
                                      _formTestSelect.lblCarrierFreq,
                                      ts_nc_id,
                                      _CarrierFreq_val,
                                      is_show) Then
            'no probe setting here
            is_show = False
        End If
        ' Visible only when loading was allowed and a setup row was found.
        _formTestSelect.PanelPowerSource.Visible = is_show

    End Sub
    ''' <summary>
    ''' Fills the current-transformer box from setup row id 1. The shared transformer container is
    ''' hidden only when both this panel and the potential-transformer panel are hidden.
    ''' </summary>
    Private Sub Load_PanelCurrentTrans(Optional ByVal is_show As Boolean = True)
        If Not SetLabelAndText(_formTestSelect.txtCurrentTrans,
                                      _formTestSelect.lblCurrentTrans,
                                      1,
                                      _CurrentTransformer_val,
                                      is_show) Then
            'no probe setting here
            is_show = False
        End If
        _formTestSelect.PanelCurrentTrans.Visible = is_show
        If Not _formTestSelect.PanelPotentialTrans.Visible _
            And Not is_show Then
            _formTestSelect.PanelTransformers.Visible = False
        Else
            _formTestSelect.PanelTransformers.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Same as Load_PanelCurrentTrans for setup row id 7. This runs later in the load, so it has
    ''' the final say on the container's visibility.
    ''' </summary>
    Private Sub Load_PanelPotentialTrans(Optional ByVal is_show As Boolean = True)
        If Not SetLabelAndText(_formTestSelect.txtPotentialTrans,
                                       _formTestSelect.lblPotentialTrans,
                                       7,
                                       _PotentialTransformer_val,
                                       is_show) Then
            'no probe setting here
            is_show = False
        End If
        _formTestSelect.PanelPotentialTrans.Visible = is_show
        If Not _formTestSelect.PanelCurrentTrans.Visible _
            And Not is_show Then
            _formTestSelect.PanelTransformers.Visible = False
        Else
            _formTestSelect.PanelTransformers.Visible = True
        End If


    End Sub
    ''' <summary>
    ''' Fills the configuration, angle and missing-phase combos in that order. A missing row turns
    ''' is_show False, so every later combo in the chain is cleared too and the whole panel is
    ''' hidden. For example, with no angle row, the missing-phase combo is cleared even if its row
    ''' exists.
    ''' </summary>
    Private Sub Load_PanelPhaseConfig(Optional ByVal is_show As Boolean = True)
        If Not SetLabelAndCombo(_formTestSelect.cboPhaseConfig,
                                      _formTestSelect.lblPhaseConfiguration,
                                      8,
                                      _PhaseConfiguration_val,
                                      is_show) Then
            'no probe setting here
            is_show = False
        End If

        If Not SetLabelAndCombo(_formTestSelect.cboPhaseConfigAngle,
                                      _formTestSelect.lblPhaseConfigAngle,
                                      21,
                                      _PhaseConfigAngle_Val,
                                      is_show) Then
            'no probe setting here
            is_show = False
        End If
        Debug.WriteLine("FormTestSelectController.Load_PanelPhaseConfig:PhaseConfigMissing_Val: " & _PhaseConfigMissing_Val)
        If Not SetLabelAndCombo(_formTestSelect.cboPhaseConfigMissing,
                                      _formTestSelect.lblPhaseConfigMissing,
                                      12,
                                      _PhaseConfigMissing_Val,
                                      is_show) Then
            'no probe setting here
            is_show = False
        End If

        ' Visibility follows the chain result, while the three combos are re-enabled whether shown
        ' or not.
        _formTestSelect.PanelPhaseConfig.Visible = is_show
        _formTestSelect.cboPhaseConfigAngle.Enabled = True
        _formTestSelect.cboPhaseConfigMissing.Enabled = True
        _formTestSelect.cboPhaseConfig.Enabled=True
    End Sub
    Private Sub Load_PanelPhaseSequence(Optional ByVal is_show As Boolean = True)
        If Not SetLabelAndCombo(_formTestSelect.cboPhaseDirection,
                                      _formTestSelect.lblPhaseSeqDirection,
                                      9,
                                      _PhaseDirection_Val,
                                      is_show) Then
            'no probe setting here
            is_show = False
        End If
        _formTestSelect.PanelPhaseSequence.Visible = is_show

    End Sub

    ''' <summary>
    ''' Fills the inrush settings: the channel (different setup row ids for types 12/24 and 22, none
    ''' for others), then capture length, trigger length and trigger type. As in the phase panel,
    ''' the first missing row clears the rest and hides the panel.
    ''' </summary>
    Private Sub Load_PanelInRushTop(Optional ByVal is_show As Boolean = True)
        Select Case _TestTypeId
            Case 12, 24
                If Not SetLabelAndCombo(_formTestSelect.cboChannel,
                                       _formTestSelect.lblChannel,
                                       4,
                                       _Channel_Val,
                                       is_show) Then
                    'no probe setting here
                    is_show = False
                End If
            Case 22
                If Not SetLabelAndCombo(_formTestSelect.cboChannel,
                                       _formTestSelect.lblChannel,
                                       23,
                                       _Channel_Val,
                                       is_show) Then
                    'no probe setting here
                    is_show = False
                End If
        End Select

        If Not SetLabelAndCombo(_formTestSelect.cboCaptureLength,
                                       _formTestSelect.lblCaptureLength,
                                       5,
                                       _CaptureLength_Val,
                                       is_show) Then
            'no probe setting here
            is_show = False
        End If

        If Not SetLabelAndCombo(_formTestSelect.cboTriggerLength,
                                       _formTestSelect.lblTriggerLength,
                                       6,
                                       _TriggerLength_Val,
                                       is_show) Then
            'no probe setting here
            is_show = False
        End If

        If Not SetLabelAndCombo(_formTestSelect.cboTriggerType,
                                       _formTestSelect.lblTriggerType,
                                       2,
                                       _TriggerType_Val,
                                       is_show) Then
            'no probe setting here
            is_show = False
        End If

        _formTestSelect.PanelInRushTop.Visible = is_show
    End Sub
    ''' <summary>
    ''' Fills the trigger-factor combo. Selecting its item raises the handler that computes the
    ''' trigger level.
    ''' </summary>
    Private Sub Load_PanelInrushPreTrigger(Optional ByVal is_show As Boolean = True)

        If Not SetLabelAndCombo(_formTestSelect.cboTriggerFactor,
                                       _formTestSelect.lblTriggerFactor,
                                       3,
                                       _TriggerFactor_Val,
                                       is_show) Then
            'no probe setting here
            is_show = False
        End If

        _formTestSelect.PanelInrushPreTrigger.Visible = is_show
    End Sub

    ''' <summary>
    ''' Fills the capture-type combo. A selection made while filling raises
    ''' cbo_CaptureType_SelectedIndexChanged, which reloads the transformer and phase panels.
    ''' </summary>
    Private Sub Load_PanelCaptureType(Optional ByVal is_show As Boolean = True)
        If Not SetLabelAndCombo(_formTestSelect.CaptureType,
                                       _formTestSelect.lblCaptureType,
                                       26,
                                       _captureTypeVal,
                                       is_show) Then
            'no probe setting here
            is_show = False
        End If

        _formTestSelect.PanelCaptureType.Visible = is_show
    End Sub

    ''' <summary>
    ''' Fills the single-test combo for the given test type. The default -1 falls back to the live
    ''' selection's test type.
    ''' </summary>
    Private Sub Load_PanelSingleTest(Optional ByVal is_show As Boolean = True, Optional overwrite_test_type_id As Int32 = -1)
        Dim test_type_id As Int32

        If overwrite_test_type_id = -1 Then
            test_type_id = _ui.activeselection.test.test_type_id
        Else
            test_type_id = overwrite_test_type_id
        End If

        SetComboForStartingForm(_formTestSelect.cboSingle_0, test_type_id, is_show)
        _formTestSelect.PanelSingleTest.Visible = is_show


    End Sub
    'asset types change on the fly
    Private Function isDCMotor() As Boolean
        ' Reads the asset type from the live selection on each call, not from _belmemexASTypeID.
        ' Types 4 and 8 count as DC motor.
        If _ui.activeselection.asset.belmemex_as_type_id = 4 Or _ui.activeselection.asset.belmemex_as_type_id = 8 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lists one item per Test definition of this test type (excluding Mode 2, lowest rank first),
    ''' each tagged with its row, and selects the first. That selection raises
    ''' cboSingle_1_SelectedIndexChanged, which sets StartForm(0).
    ''' </summary>
    Private Function SetComboForStartingForm(ByRef ref_combo_box As ComboBox, test_type_id As String, Optional is_show As Boolean = False) As Boolean
        ref_combo_box.Items.Clear()
        ref_combo_box.Text = ""
        ref_combo_box.DisplayMember = "Text"

        If is_show = False Then
            Return Nothing

        Else
            Dim ii As Int16
            Dim title_combo As ComboBox
            Dim test_defs() As DataRow = _controlFormDefDS.Tables("Test").Select("TestTypeId = '" & test_type_id & "' AND Mode <> '2'", "Rank Asc")
            For ii = 0 To test_defs.Length - 1
                title_combo = New System.Windows.Forms.ComboBox
                title_combo.Text = test_defs(ii).Item("ButtonName")
                Dim ph_pn As New ArrayList

                title_combo.Tag = test_defs(ii)
                title_combo.Items.Add(title_combo)
                ref_combo_box.Items.Add(title_combo)
            Next
            If ref_combo_box.Items.Count > 0 Then
                ref_combo_box.SelectedIndex = 0
            End If
            test_defs = Nothing
        End If
    End Function

#End Region
#Region "public methods -- alarms"
    ''' <summary>
    ''' Dispatches a named action, matched without regard to case. Only "savetestsetup" acts: it
    ''' removes duplicate screens and then saves SelectedForms. Any error is displayed with the
    ''' action name and not rethrown.
    ''' </summary>
    Public Sub MethodInterface(ByVal interface_name As String, Optional ByVal arguments As Object() = Nothing)

        Try
            Select Case interface_name.ToLower
                Case "savetestsetup"
                    ' Duplicates are cleared first, so the saved array never holds the same
                    ' interface at two positions that both have a selection.
                    CheckForDuplicates()
                    UserSelectedEmaxForms.Save(_ui, SelectedForms)
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex)
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to perform the following action:") & interface_name, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the six auto-test combos in rank order. Each call receives the previous result, so the
    ''' first position without data hides itself and every later one. For example, with ranks 1–3
    ''' defined, combos 4–6 are hidden and SelectedForms becomes an alias of StartForm.
    ''' </summary>
    Private Sub Load_PanelAutoTest(Optional ByVal is_show As Boolean = True)

        is_show = SetComboForAutoStartingForms(_formTestSelect.cboAuto_0, 1, is_show)
        ' Panel visibility depends only on the first combo.
        _formTestSelect.PanelAutoTest.Visible = is_show

        is_show = SetComboForAutoStartingForms(_formTestSelect.cboAuto_1, 2, is_show)

        is_show = SetComboForAutoStartingForms(_formTestSelect.cboAuto_2, 3, is_show)

        is_show = SetComboForAutoStartingForms(_formTestSelect.cboAuto_3, 4, is_show)

        is_show = SetComboForAutoStartingForms(_formTestSelect.cboAuto_4, 5, is_show)

        is_show = SetComboForAutoStartingForms(_formTestSelect.cboAuto_5, 6, is_show)

        ' A saved layout is applied only when all six positions loaded.
        If is_show Then
            LoadFormLayoutSettingsIntoComboBoxes()
        Else
            SelectedForms = StartForm
        End If

    End Sub
    ''' <summary>
    ''' Called once from the constructor. The wiring persists across FormInitialize calls, so
    ''' reloading does not subscribe the handlers again.
    ''' </summary>
    Private Sub addhandlers()
        AddHandler _formTestSelect.cboCarrierFreq.selectedindexchanged, AddressOf cboCarrierFreq_SelectedIndexChanged
        AddHandler _formTestSelect.txtCurrentTrans.LostFocus, AddressOf txtCurrentTrans_LostFocus
        AddHandler _formTestSelect.txtCurrentTrans.KeyPress, AddressOf txtCurrentTrans_KeyPress
        AddHandler _formTestSelect.txtCurrentTrans.KeyPress, AddressOf txtCurrentTrans_KeyPress
        AddHandler _formTestSelect.txtPotentialTrans.LostFocus, AddressOf txtPotentialTrans_LostFocus
        AddHandler _formTestSelect.txtPotentialTrans.KeyPress, AddressOf txtPotentialTrans_KeyPress
        AddHandler _formTestSelect.cboPhaseConfig.selectedindexchanged, AddressOf cboPhaseConfig_SelectedIndexChanged
        AddHandler _formTestSelect.cboPhaseConfigAngle.selectedindexchanged, AddressOf cboPhaseConfigAngle_SelectedIndexChanged
        AddHandler _formTestSelect.cboPhaseConfigMissing.selectedindexchanged, AddressOf cboPhaseConfigMissing_SelectedIndexChanged
        AddHandler _formTestSelect.cboPhaseDirection.selectedindexchanged, AddressOf cboPhaseDirection_SelectedIndexChanged
        AddHandler _formTestSelect.cboTriggerType.selectedindexchanged, AddressOf cboTriggerType_SelectedIndexChanged
        AddHandler _formTestSelect.cboChannel.selectedindexchanged, AddressOf cboChannel_SelectedIndexChanged
        AddHandler _formTestSelect.cboCaptureLength.selectedindexchanged, AddressOf cboCaptureLength_SelectedIndexChanged
        AddHandler _formTestSelect.cboTriggerLength.selectedindexchanged, AddressOf cboTriggerLength_SelectedIndexChanged
        AddHandler _formTestSelect.cboTriggerFactor.selectedindexchanged, AddressOf cboTriggerFactor_SelectedIndexChanged

        AddHandler _formTestSelect.cboProbeSetting.SelectedIndexChanged, AddressOf cboProbeSetting_SelectedIndexChanged

        AddHandler _formTestSelect.cboAuto_0.lostfocus, AddressOf cboAuto_0_LostFocus
        AddHandler _formTestSelect.cboAuto_1.lostfocus, AddressOf cboAuto_1_LostFocus
        AddHandler _formTestSelect.cboAuto_2.lostfocus, AddressOf cboAuto_2_LostFocus
        AddHandler _formTestSelect.cboAuto_3.lostfocus, AddressOf cboAuto_3_LostFocus
        AddHandler _formTestSelect.cboAuto_4.lostfocus, AddressOf cboAuto_4_LostFocus
        AddHandler _formTestSelect.cboAuto_5.lostfocus, AddressOf cboAuto_5_LostFocus
        ' The single-test combo's handler writes StartForm(0), so StartForm must be sized before
        ' that combo is filled.
        AddHandler _formTestSelect.cboSingle_0.selectedindexchanged, AddressOf cboSingle_1_SelectedIndexChanged

        'To avoid keyboard changes make sure when user clicks on base window only the mouse click will effect value of every TestSetup combo boxes.
        AddHandler _formTestSelect.cboProbeSetting.KeyPress, AddressOf cbo_KeyPress_GeneralHandler

        AddHandler _formTestSelect.cboCarrierFreq.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboPhaseConfig.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboPhaseConfigAngle.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboPhaseConfigMissing.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboPhaseDirection.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboTriggerType.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboChannel.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboCaptureLength.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboTriggerLength.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboTriggerFactor.KeyPress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboAuto_0.keypress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboAuto_1.keypress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboAuto_2.keypress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboAuto_3.keypress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboAuto_4.keypress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboAuto_5.keypress, AddressOf cbo_KeyPress_GeneralHandler
        AddHandler _formTestSelect.cboSingle_0.KeyPress, AddressOf cbo_KeyPress_GeneralHandler

        ' The trigger-level box is filled by code only, so all typing is rejected.
        AddHandler _formTestSelect.rtfTriggerLevel.KeyPress, AddressOf rtfTriggerLevel_KeyPress

        AddHandler _formTestSelect.CaptureType.SelectedIndexChanged, AddressOf cbo_CaptureType_SelectedIndexChanged

        AddHandler _formTestSelect.UsingMTapPT.CheckStateChanged, AddressOf UsingMTapPT_CheckStateChanged
    End Sub
    ''' <summary>
    ''' Stores the new frequency, and after loading flags it for forwarding unless the test is
    ''' inrush type 22 or 12.
    ''' </summary>
    Private Sub cboCarrierFreq_SelectedIndexChanged(sender As Object, e As EventArgs)
        ChangeDSTestSetupCombo(sender, _CarrierFreq_val)
        If _isLoaded And (_TestTypeId <> "22" And _TestTypeId <> "12") Then
            Me._lineFrequencyChanged = True
        End If

    End Sub
    ''' <summary>
    ''' After the user confirms, copies each changed setting to the matching rows of other tests in
    ''' the same section with tech class 2. Inrush types 12 and 22 are excluded from the probe,
    ''' current-transformer and voltage-transformer copies. A location index of 0 or less is not
    ''' copied. Errors are displayed and the rest of the copy stops.
    ''' </summary>
    Public Sub updateTestSetUpBasedOnForwarding(Optional test_loc_changed As Boolean = False, Optional test_loc_index As Int32 = -1)

        If Me._probeSettingsChanged = False And Me._lineFrequencyChanged = False And Me._CTScaleChanged = False And Me._PTScaleChanged = False And test_loc_changed = False Then
            Exit Sub
        End If
        ' Nothing is copied unless the user answers Yes.
        If MessageBox.Show(MultiLang.Translate("Use these test settings for all E-Max tests?"), MultiLang.Translate("Test Settings"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Try
                If Me._probeSettingsChanged Then
                    ' The probe is found by the name of the current selection, and its id and name
                    ' overwrite every saved probe row outside types 12 and 22.
                    Dim probe_dr() As DataRow = _testSetupDS.Tables("q_belmemex_test_probe").Select("probe_name='" & _formTestSelect.cboProbeSetting.SelectedItem.Tag(1)("probe_name") & "'")
                    For Each sDR As DataRow In _testSetupDS.Tables("q_belmemex_ts_probe").Rows
                        If sDR.Item("test_type_id") <> "12" And sDR.Item("test_type_id") <> "22" Then

                            sDR.Item("probe_id") = probe_dr(0).Item("probe_id")

                            sDR.Item("probe_name") = probe_dr(0).Item("probe_name")
                        End If

                    Next
                End If
                If Me._lineFrequencyChanged Then
                    ' Both frequency row ids are updated, because which one holds the frequency
                    ' depends on asset and test type.
                    Dim carrier_frequency_dr() As DataRow = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("(ts_nc_id='19' or ts_nc_id='24') and belmemex_as_sect_id=" & _belmemexAsSectID & " and belmemex_tech_class_id=2")
                    For Each cf_dr As DataRow In carrier_frequency_dr
                        cf_dr.Item("data_value") = _CarrierFreq_val
                    Next
                End If
                If Me._CTScaleChanged Then
                    Dim current_scale_dr() As DataRow = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' and belmemex_as_sect_id=" & _belmemexAsSectID & " and belmemex_tech_class_id=2 and not(test_type_id=12 or test_type_id=22)")
                    For Each cf_dr As DataRow In current_scale_dr
                        cf_dr.Item("data_value") = _CurrentTransformer_val
                    Next

                End If
                If Me._PTScaleChanged Then
                    Dim voltage_scale_dr() As DataRow = _testSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='7' and belmemex_as_sect_id=" & _belmemexAsSectID & " and belmemex_tech_class_id=2 and not(test_type_id=12 or test_type_id=22)")
                    For Each cf_dr As DataRow In voltage_scale_dr
                        cf_dr.Item("data_value") = _PotentialTransformer_val
                    Next
                End If
                If test_loc_changed Then
                    If test_loc_index > 0 Then
                        Dim test_loc_dr() As DataRow = _testSetupDS.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("belmemex_as_sect_id=" & _belmemexAsSectID & " and belmemex_tech_class_id=2")
                        For Each cf_dr As DataRow In test_loc_dr
                            cf_dr.Item("test_loc_item_id") = test_loc_index
                        Next
                    End If

                End If

            Catch ex As Exception
                Debug.DisplayError(ex)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' An emptied box is restored from its setup row instead of being saved. Any other text is
    ''' written back and flagged for forwarding.
    ''' </summary>
    Private Sub txtCurrentTrans_LostFocus(sender As Object, e As EventArgs)

        If sender.text = "" Then
            sender.Text = sender.Tag("data_value")
        Else
            ChangeDSTestSetupText(sender, _CurrentTransformer_val)
            _CTScaleChanged = True
        End If
    End Sub

    Private Sub txtCurrentTrans_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Keystrokes are passed to the charting helper's numeric filter, and any key it rejects is
        ' blocked.
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, 3)
    End Sub
    Private Sub txtPotentialTrans_LostFocus(sender As Object, e As EventArgs)

        If sender.text = "" Then
            sender.Text = sender.Tag("data_value")
        Else
            ChangeDSTestSetupText(sender, _PotentialTransformer_val)
            _PTScaleChanged = True
        End If

    End Sub
    Private Sub txtPotentialTrans_KeyPress(sender As Object, e As KeyPressEventArgs)
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, 3)
    End Sub

    ''' <summary>
    ''' The layout is updated before the value is written, and without checking _isLoaded, so the
    ''' option panels follow the combo during filling too.
    ''' </summary>
    Private Sub cboPhaseConfig_SelectedIndexChanged(sender As Object, e As EventArgs)
        updatePhaseConfigItems()
        ChangeDSTestSetupCombo(sender, _PhaseConfiguration_val)

    End Sub
    Private Sub cboPhaseConfigAngle_SelectedIndexChanged(sender As Object, e As EventArgs)
        ChangeDSTestSetupCombo(sender, _PhaseConfigAngle_Val)
    End Sub
    Private Sub cboPhaseConfigMissing_SelectedIndexChanged(sender As Object, e As EventArgs)
        Debug.WriteLine("Changing the DSTestSetup PhaseConfigMissing_Val: " & _PhaseConfigMissing_Val)
        ChangeDSTestSetupCombo(sender, _PhaseConfigMissing_Val)
        Debug.WriteLine("Was set to: " & sender.SelectedItem.Tag(0)("data_value"))
    End Sub
    Private Sub cboPhaseDirection_SelectedIndexChanged(sender As Object, e As EventArgs)
        ChangeDSTestSetupCombo(sender, _PhaseDirection_Val)
    End Sub
    ''' <summary>
    ''' After saving the trigger type, the pre-trigger controls are toggled and the capture-length
    ''' list is rebuilt, since it depends on the trigger and test settings.
    ''' </summary>
    Private Sub cboTriggerType_SelectedIndexChanged(sender As Object, e As EventArgs)
        ChangeDSTestSetupCombo(sender, _TriggerType_Val)
        update_TriggerTypeSet()
        UpdateInrushCaptureLengthsForTestAndAssetTypes()


    End Sub
    Private Sub cboChannel_SelectedIndexChanged(sender As Object, e As EventArgs)
        ChangeDSTestSetupCombo(sender, _Channel_Val)
    End Sub
    ''' <summary>
    ''' After loading, practice mode shows a notice for any capture length other than the first. The
    ''' trigger length is then fitted, the value saved, and the trigger length locked to its first
    ''' entry when the capture text is "1" or "5". Errors in that last block are ignored.
    ''' </summary>
    Private Sub cboCaptureLength_SelectedIndexChanged(sender As Object, e As EventArgs)

        If _isLoaded Then
            If _ui.ActiveSelection.isPractice = True And _formTestSelect.cboCaptureLength.SelectedIndex <> 0 Then
                MessageBox.Show(MultiLang.Translate("Capture Length is limited to 15 seconds in practice mode"), MultiLang.Translate("Capture Length"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        update_CaptureLengthSet()

        ChangeDSTestSetupCombo(sender, _CaptureLength_Val)
        Try
            _formTestSelect.cboTriggerLength.Enabled = True
            Dim capture_length As String = sender.selectedItem.text
            If capture_length = "1" Or capture_length = "5" Then
                _formTestSelect.cboTriggerLength.SelectedIndex = 0
                _formTestSelect.cboTriggerLength.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cboTriggerLength_SelectedIndexChanged(sender As Object, e As EventArgs)
        update_TriggerLengthSet()

        ChangeDSTestSetupCombo(sender, _TriggerLength_Val)

    End Sub
    ''' <summary>
    ''' Computes and shows the trigger current as factor times scale, with the scale number bolded.
    ''' For example, factor 3 with FLA 100 gives 300. Test 24 in sections 33 or 34, and test 22 in
    ''' sections 34, 5 or 3, use the field current instead and label it BFC.
    ''' </summary>
    Private Sub cboTriggerFactor_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim current_font As Font = _formTestSelect.rtfTriggerLevel.SelectionFont
        Dim font_style As System.Drawing.FontStyle = FontStyle.Bold

        Dim trigger_factor As Single = sender.SelectedItem.tag(1)("ts_list_value")
        Dim scale_value As Single = _FLA_Val
        Dim char_type As String = "FLA"

        If (_TestTypeId = 24 And (_belmemexAsSectID = 33 Or _belmemexAsSectID = 34)) Or (_TestTypeId = 22 And (_belmemexAsSectID = 34 Or _belmemexAsSectID = 5 Or _belmemexAsSectID = 3)) Then

            scale_value = _fieldCurrentValue
            char_type = "BFC"
        End If

        _TriggerCurrentLevel_Val = trigger_factor * scale_value
        ' The bold span starts at the old text's length and covers as many characters as the
        ' level's string form. This assumes the new text has the same prefix length as the
        ' previous one.
        Dim index As Int16 = _formTestSelect.rtfTriggerLevel.Text.Length
        _formTestSelect.rtfTriggerLevel.Text = MultiLang.TranslateFormat(" X  {0} {2}  =  {1} Trigger Level (Amps)", scale_value, _TriggerCurrentLevel_Val, char_type)
        _formTestSelect.rtfTriggerLevel.Select(index, _TriggerCurrentLevel_Val.ToString.Length())
        _formTestSelect.rtfTriggerLevel.SelectionFont = New Font(current_font.FontFamily, current_font.Size, font_style)
        ChangeDSTestSetupCombo(sender, _TriggerFactor_Val)
    End Sub

    ''' <summary>
    ''' Losing focus on the placeholder clears this position in both arrays. Otherwise the chosen
    ''' form row is stored in both and duplicates elsewhere are cleared.
    ''' </summary>
    Private Sub cboAuto_0_LostFocus(sender As Object, e As EventArgs)
        If sender.selectedindex = 0 Then
            StartForm(0) = Nothing
            SelectedForms(0) = Nothing
        Else
            StartForm(0) = sender.SelectedItem.Tag(0)
            SelectedForms(0) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)
        End If
    End Sub
    Private Sub cboAuto_1_LostFocus(sender As Object, e As EventArgs)
        If sender.selectedindex = 0 Then
            StartForm(1) = Nothing
            SelectedForms(1) = Nothing
        Else
            StartForm(1) = sender.SelectedItem.Tag(0)
            SelectedForms(1) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)
        End If
    End Sub
    Private Sub cboAuto_2_LostFocus(sender As Object, e As EventArgs)
        If sender.selectedindex = 0 Then
            StartForm(2) = Nothing
            SelectedForms(2) = Nothing
        Else
            StartForm(2) = sender.SelectedItem.Tag(0)
            SelectedForms(2) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)


        End If
    End Sub
    Private Sub cboAuto_3_LostFocus(sender As Object, e As EventArgs)
        If sender.selectedindex = 0 Then
            StartForm(3) = Nothing
            SelectedForms(3) = Nothing
        Else
            StartForm(3) = sender.SelectedItem.Tag(0)
            SelectedForms(3) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)

        End If
    End Sub

    Private Sub cboAuto_4_LostFocus(sender As Object, e As EventArgs)
        If sender.selectedindex = 0 Then
            StartForm(4) = Nothing
            SelectedForms(4) = Nothing
        Else
            StartForm(4) = sender.SelectedItem.Tag(0)
            SelectedForms(4) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)

        End If

    End Sub
    Private Sub cboAuto_5_LostFocus(sender As Object, e As EventArgs)
        If sender.selectedindex = 0 Then
            StartForm(5) = Nothing
            SelectedForms(5) = Nothing
        Else

            StartForm(5) = sender.SelectedItem.Tag(0)
            SelectedForms(5) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)
        End If

    End Sub

    ''' <summary>
    ''' Stores the chosen Test row as the starting screen, and mirrors it into SelectedForms when
    ''' that array exists.
    ''' </summary>
    Private Sub cboSingle_1_SelectedIndexChanged(sender As Object, e As EventArgs)
        StartForm(0) = sender.SelectedItem.Tag
        If SelectedForms IsNot Nothing Then
            SelectedForms(0) = sender.SelectedItem.Tag
        End If

    End Sub

    ''' <summary>
    ''' The first capture type hides the transformer and phase panels; any other reloads and shows
    ''' them. The capture-length list is then rebuilt and the value saved.
    ''' </summary>
    Private Sub cbo_CaptureType_SelectedIndexChanged(sender As Object, e As EventArgs)


        If _formTestSelect.CaptureType.SelectedIndex = 0 Then
            Load_PanelPotentialTrans(False)
            Load_PanelPhaseConfig(False)

        Else
            Load_PanelPotentialTrans(True)
            Load_PanelPhaseConfig(True)
        End If

        UpdateInrushCaptureLengthsForTestAndAssetTypes()

        ChangeDSTestSetupCombo(sender, _captureTypeVal)


    End Sub
    ''' <summary>
    ''' Refills the capture-length combo (forced visible), then lets InRushCaptureLengthModifier
    ''' adjust it for the test and asset types. Errors are displayed but not rethrown.
    ''' </summary>
    Private Sub UpdateInrushCaptureLengthsForTestAndAssetTypes()
        Try
            SetLabelAndCombo(_formTestSelect.cboCaptureLength,
                            _formTestSelect.lblCaptureLength,
                            5,
                            _CaptureLength_Val,
                            True) 'update the capture length values based on the test types
            Dim catureLengthModifier As New InRushCaptureLengthModifier(_ui, _formTestSelect)
            catureLengthModifier.UpdateInrushCaptureLengthsForTestAndAssetTypes()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Setting Handled for every character rejects typed input on every combo this is wired to.
    ''' </summary>
    Private Sub cbo_KeyPress_GeneralHandler(sender As Object, e As KeyPressEventArgs)

        'To avoid keyboard changes make sure when user clicks on base window only the mouse click will effect value of every TestSetup combo boxes.
        e.Handled = True
    End Sub
    Private Sub rtfTriggerLevel_KeyPress(sender As Object, e As KeyPressEventArgs)
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Keeps _usingMtap in step with the check box, including changes made through the UsingMTapPT
    ''' property.
    ''' </summary>
    Private Sub UsingMTapPT_CheckStateChanged(sender As Object, e As EventArgs)
        _usingMtap = _formTestSelect.UsingMTapPT.Checked

    End Sub

#End Region

End Class
