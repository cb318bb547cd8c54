' Builds a test-setup screen: FormInitialize takes the caller's setup DataSet and a form-control
' definition DataSet, then loads, shows and hides panels according to the test type. Each combobox
' is filled from setup rows. Every item is itself a ComboBox that serves as a holder: its Text is
' the caption and its Tag carries the source rows. Selection handlers write the chosen list value
' back into the setup row and into a private field that a property exposes. _isLoaded gates those
' write-backs, so it must stay False while controls are being filled and become True only
' afterwards. Start-form choices live in _startFormDR and _selectedForms, and
' MethodInterface("savetestsetup") removes duplicates from them before saving.
Imports System.IO
Imports C1.Win.C1Report
Imports ZenroLin
Imports belmemex.util


''' <summary>
''' Implements ISaveTestData only so that it can refuse the call. Base-class members such as UI,
''' getFormControlDef and Debug are used here without their code being shown.
''' </summary>
Public Class FormModelTestSelect
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region " VARIABLE DECLARATIONS "


    ''' <summary>
    ''' Start forms, one slot per position. FormInitialize creates a one-slot array for single-form
    ''' test types and a six-slot array for types 16 and 18. In the six-slot case, slot Rank-1
    ''' belongs to auto-test rank Rank.
    ''' </summary>
    Private _startFormDR As DataRow()
    ''' <summary>
    ''' Rows handed to UserSelectedEmaxForms.Save. When Load_PanelAutoTest hides the auto panel, or
    ''' when no saved layout exists, this holds the same array object as _startFormDR, so a write
    ''' through either name is seen by both.
    ''' </summary>
    Private _selectedForms As DataRow()
    Dim _wyeDelta As Boolean = True
    Dim _hybridVal As Boolean
    Dim _wyeConnectionVal As Boolean
    Dim _variableVal As Boolean
    Dim _frequencyVal As Single
    Dim _hardwareTypeVal As String
    Dim _probeSettingVal As Single
    Dim _carrierFreqVal As Single
    Dim _currentTransformerVal As String
    Dim _potentialTransformerVal As String
    ''' <summary>
    ''' Holds a value set by several paths. Load_PanelPhaseConfig stores the angle value when the
    ''' configuration is 1 and the missing value + 2 otherwise. updatePhaseConfigItems and the
    ''' cboPhaseConfig handler store the raw configuration value. The property therefore reports
    ''' whichever of these ran last.
    ''' </summary>
    Dim _phaseConfigVal As Single
    Dim _phaseConfigAngleVal As Single
    Dim _phaseConfigMissingVal As Single
    Dim _phaseDirectionVal As Single
    Dim _triggerTypeVal As Single
    Dim _channel_Val As Single
    Dim _captureLengthVal As Single
    Dim _triggerLengthVal As Single
    Dim _triggerFactorVal As Single
    Dim _triggerCurrentLevelVal As Single
    ''' <summary>
    ''' Declared Integer, but SetLabelAndCombo and ChangeDSTestSetupCombo take a ByRef Single. VB
    ''' passes a converted temporary and copies it back after the call.
    ''' </summary>
    Dim _captureTypeVal As Integer

    ''' <summary>
    ''' Set False whenever the probe combo ends on a placeholder or a Nothing tag, and True when a
    ''' real probe is selected. isTestValid reports it to callers.
    ''' </summary>
    Dim _bisTestValid As Boolean
    ''' <summary>
    ''' Filled by getFLA only for test types 12, 22 and 24. The trigger-factor handler multiplies by
    ''' it, so for other test types it stays 0.
    ''' </summary>
    Dim _FLAVal As Single
    Dim _belmemexASTypeID As String
    Dim _belmemexASSectID As String
    Dim _testTypeId As String
    ''' <summary>
    ''' Filter fragment matching the current section and test type. It is appended to every
    ''' setup-row Select, so it must be built before any Load_Panel call.
    ''' </summary>
    Dim _sectAndTypeSQL As String
    Dim _assemblyLocation As String
    ''' <summary>
    ''' While False, write-back handlers do nothing. FormInitialize turns it on briefly to run
    ''' visibility updates, then leaves it True at the end or on failure.
    ''' </summary>
    Private _isLoaded As Boolean
    ''' <summary>
    ''' The caller's DataSet object itself, not a copy. Rows edited by the handlers change the
    ''' caller's data directly.
    ''' </summary>
    Dim _testSetupForTabsDS As DataSet
    ''' <summary>
    ''' Holds the tables Test, AutoTestByIDs, AutoTest and AutoTestList, which define the start-form
    ''' and auto-test choices.
    ''' </summary>
    Private _formControlDefDS As DataSet
    ''' <summary>
    ''' Late-bound: calls such as getBelmeMexModelSummaryList are resolved at run time, so a
    ''' misspelled member fails only when it executes.
    ''' </summary>
    Dim _pdo As Object
    Dim _charting As Object
    ''' <summary>
    ''' Starts True and lives across FormInitialize calls. It is cleared for good once the warning
    ''' has been shown, or when the setup DataSet has a table whose name contains "global".
    ''' </summary>
    Private _isShowDAQCableWarning As Boolean = True
    ''' <summary>
    ''' -1 means no probe has been applied to all tests yet, which allows the "use for all tests"
    ''' prompt. The shown code only compares it with -1.
    ''' </summary>
    Private _probeSettingIndex As Integer
    ''' <summary>
    ''' Model summary list. It is loaded eagerly for test types 12, 22 and 24, and otherwise lazily
    ''' by isProbeSettingValid the first time it is needed.
    ''' </summary>
    Private _npDS As DataSet

#End Region '-- VARIABLES


#Region " PROPERTIES "


    ''' <summary>
    ''' Returns the array reference itself, so writes such as StartForm(0) = row change
    ''' _startFormDR.
    ''' </summary>
    Property StartForm() As DataRow()
        Get
            Return _startFormDR
        End Get
        Set(value As DataRow())
            _startFormDR = value
        End Set
    End Property

    Property SelectedForms() As DataRow()
        Get
            Return _selectedForms
        End Get
        Set(value As DataRow())
            _selectedForms = value
        End Set
    End Property

    ReadOnly Property HardwareType As String
        Get
            Return _hardwareTypeVal
        End Get
    End Property

    Property Hybrid As Boolean
        Get
            Return _hybridVal
        End Get
        Set(value As Boolean)
            _hybridVal = value
        End Set
    End Property

    Property WyeConnection As Boolean
        Get
            Return _wyeConnectionVal
        End Get
        Set(value As Boolean)
            _wyeConnectionVal = value
        End Set
    End Property

    ReadOnly Property Variable As Boolean
        Get
            Return _variableVal
        End Get
    End Property

    ReadOnly Property Frequency As Single
        Get
            Return _frequencyVal
        End Get
    End Property

    ReadOnly Property [ProbeSetting] As Single
        Get
            Return _probeSettingVal
        End Get

    End Property

    Property CarrierFreq As Single
        Get
            Return _carrierFreqVal
        End Get
        Set(value As Single)
            _carrierFreqVal = value
        End Set
    End Property

    ReadOnly Property CurrentTransformer As String
        Get
            Return _currentTransformerVal
        End Get
    End Property

    ReadOnly Property PotentialTransformer As String
        Get
            Return _potentialTransformerVal
        End Get
    End Property

    ReadOnly Property PhaseConfig As Single
        Get
            Return _phaseConfigVal
        End Get
    End Property

    ''' <summary>
    ''' Same backing field as PhaseConfig; both names return the same value.
    ''' </summary>
    ReadOnly Property PhaseConfiguration As Single
        Get
            Return _phaseConfigVal
        End Get
    End Property

    ReadOnly Property PhaseConfigAngle As Single
        Get
            Return _phaseConfigAngleVal
        End Get
    End Property

    ReadOnly Property PhaseConfigMissing As Single
        Get
            Return _phaseConfigMissingVal
        End Get
    End Property

    ReadOnly Property PhaseDirection As Single
        Get
            Return _phaseDirectionVal
        End Get
    End Property

    ReadOnly Property TriggerType As Single
        Get
            Return _triggerTypeVal
        End Get
    End Property

    ReadOnly Property Channel As Single
        Get
            Return _channel_Val
        End Get
    End Property

    ReadOnly Property CaptureLength As Single
        Get
            Return _captureLengthVal
        End Get
    End Property

    ReadOnly Property TriggerLength As Single
        Get
            Return _triggerLengthVal
        End Get
    End Property

    ReadOnly Property TriggerFactor As Single
        Get
            Return _triggerFactorVal
        End Get
    End Property

    ReadOnly Property TriggerCurrentLevel As Single
        Get
            Return _triggerCurrentLevelVal
        End Get
    End Property

    ''' <summary>
    ''' Returns a copy, so callers cannot change the live DataSet that the handlers keep writing
    ''' into.
    ''' </summary>
    ReadOnly Property Test_SetUp As DataSet
        Get
            Return _testSetupForTabsDS.Copy
        End Get
    End Property

#End Region '-- PROPERTIES


#Region " CONSTRUCTOR "


    Public Sub New( _
            ByVal references As ReferenceObjects _
            )
        ' The base class receives the references before the designer controls exist.
        MyBase.New(references)

        '-- This call is required by the Windows Form Designer.
        InitializeComponent()

        '-- Add any initialization after the InitializeComponent() call.
        lblStartsWithAuto.Text = MultiLang.Translate("Starts With")
    End Sub

#End Region '-- CONSTRUCTOR


#Region " FORM METHODS "


    ''' <summary>
    ''' Passes data from the main program into the TabControl
    ''' </summary>
    ''' <param name="uiMain"></param>
    ''' <param name="dsTestSetupForTabs"></param>
    ''' <param name="techSummary"></param>
    ''' <remarks></remarks>
    Public Sub FormInitialize( _
            ByRef uiMain As Object, _
            ByRef dsTestSetupForTabs As DataSet, _
            Optional ByRef techSummary As Object = Nothing _
            )
        ' Any failure sets _isLoaded True before rethrowing, so the handlers are not left switched
        ' off after a half-finished load.
        Try
            ' True when the test context comes from UI.activeSelection and False when a
            ' techSummary is passed. It decides whether the single-test panel and its "Starts
            ' With" label are shown.
            Dim bIsAutoTestIntroduced As Boolean = True
            ' Resetting to -1 lets the "use for all tests" probe prompt appear again for each
            ' initialisation.
            _probeSettingIndex = -1
            ' Keeps SelectedIndexChanged handlers from writing into rows while the comboboxes are
            ' filled below.
            _isLoaded = False

            ' Otherwise values from an earlier FormInitialize would remain in fields whose panels
            ' are not loaded this time.
            ClearValues()

            '-- Add the local DS to the TestSetupDS
            _testSetupForTabsDS = dsTestSetupForTabs
            _charting = UI.getComponentRef("Charting")
            _pdo = UI.getComponentRef("pdl")
            ' The folder returned here is later combined with the probe XML file names and passed
            ' to the configuration readers.
            _assemblyLocation = UI.getComponentAssemblyLocation("2")

            _formControlDefDS = getFormControlDef(_assemblyLocation)

            ' The first table whose name contains "global" ends the scan.
            ' q_belmemex_ts_user_global_num_data, which SetLabelAndCombo reads, matches this test.
            For Each myTable As DataTable In dsTestSetupForTabs.Tables
                If myTable.TableName.Contains("global") Then
                    _isShowDAQCableWarning = False
                    Exit For
                End If

            Next

            '-- Get the AS_Type_ID and AS_SECT_ID from the MainUI
            If techSummary Is Nothing Then
                ' Without a techSummary, all three ids come from UI.activeSelection.
                _testTypeId = UI.activeSelection.test.test_type_id
                _belmemexASTypeID = UI.activeselection.asset.belmemex_as_type_id
                _belmemexASSectID = UI.activeSelection.test.belmemex_as_sect_id
            Else
                _testTypeId = techSummary.test_type_id
                ' With a techSummary, the asset type comes from the first row of
                ' q_belmemex_ts_user_global, so that table must have at least one row.
                _belmemexASTypeID = dsTestSetupForTabs.Tables("q_belmemex_ts_user_global").Rows(0).Item("belmemex_asset_type")
                _belmemexASSectID = techSummary.belmemex_as_sect_id
                bIsAutoTestIntroduced = False
            End If


            ' _testTypeId is a string, so these comparisons are string comparisons.
            If (_testTypeId = "22" Or _testTypeId = "12" Or _testTypeId = "24") Then
                ' Loaded here so that the in-rush probe check in isProbeSettingValid does not need
                ' to fetch it later.
                Me._npDS = _pdo.getBelmeMexModelSummaryList(UI.activeSelection.asset.model.model_db_site,
                                                             UI.activeSelection.asset.model.model_db_id,
                                                             UI.activeSelection.asset.model.model_id)
            End If

            '-- Create the _SectAndTypeSQL string for the BuildLibraryDataTables function
            _sectAndTypeSQL = "belmemex_as_sect_id='" & _belmemexASSectID & "' AND test_type_id='" & _testTypeId & "'"

            ' Clearing first stops repeated initialisations from stacking duplicate panels in
            ' PanelMain.
            PanelMain.Controls.Clear()

            Dim isModular As Boolean = False
            ' Modular is True only when the technical component's Modular column is 1 and
            ' GetReleaseStatus returns False.
            If UI.activeSelection.TechComponent.tables("emax").rows(0).item("Modular") = 1 Then
                If Not EmaxConfiguration.GetReleaseStatus(_assemblyLocation) Then
                    isModular = True
                End If
            End If

            '-- Load the panels and add them to the panelmain control
            Load_PanelTestingOnly(isModular)

            ' These three panels load for every test type. PanelTransformers visibility is set
            ' again by Load_PanelPotentialTrans in every case below, so that later call decides
            ' it.
            Load_PanelProbeSetting()
            Load_PanelPowerSource()
            Load_PanelCurrentTrans()

            '-- Determine which panels to show, the order, what the start form is, and whose autotest box is visible
            Select Case _testTypeId
                Case 10, 14, 15, 20 'Portable (In Rush or PreTrigger or Full Wave or Resistance)
                    ' One slot. Load_PanelSingleTest fills slot 0 through cboSingle_0's handler
                    ' when it selects the first start form.
                    _startFormDR = New DataRow(0) {}

                    Load_PanelPotentialTrans(False)
                    Load_PanelPhaseConfig(False)
                    Load_PanelPhaseSequence(False)
                    Load_PanelInRushTop(False)
                    Load_PanelInrushPreTrigger(False)
                    Load_PanelSingleTest(bIsAutoTestIntroduced, _testTypeId)
                    Load_PanelAutoTest(False)

                    AddPanelsToPanelmain(Me.PanelSingleTest)

                Case 11 'Rotor Flux
                    _startFormDR = New DataRow(0) {}

                    Load_PanelPotentialTrans(False)
                    Load_PanelPhaseConfig(False)
                    Load_PanelPhaseSequence(False)
                    Load_PanelInRushTop(False)
                    Load_PanelInrushPreTrigger(False)
                    Load_PanelSingleTest(bIsAutoTestIntroduced, _testTypeId)
                    Load_PanelAutoTest(False)

                    AddPanelsToPanelmain(Me.PanelSingleTest)

                Case 12, 22, 24 'In Rush or Pre Trigger
                    ' FLA must be known before the trigger-factor combo is filled, because
                    ' selecting its item at load runs the handler that computes the trigger level.
                    _FLAVal = getFLA()
                    _startFormDR = New DataRow(0) {}

                    Load_PanelPotentialTrans(True)
                    Load_PanelPhaseConfig(True)
                    Load_PanelPhaseSequence(False)
                    ' The capture-type combo is filled after the potential-transformer panel. Its
                    ' handler runs when an item is selected and can hide that panel again.
                    If EmaxInterface.GetHadwareCapabilities.SupportsSixChannelInrush Or UI.GetAppMode = AppMode.Bump Then   '--capture.type does not work on sup got 6 channel. Also bump mode does not save capture or trigger
                        Load_PanelCaptureType(True)
                    Else
                        Load_PanelCaptureType(False)
                    End If

                    Load_PanelInRushTop(True)
                    Load_PanelInrushPreTrigger(True)
                    Load_PanelSingleTest(bIsAutoTestIntroduced, _testTypeId)
                    Load_PanelAutoTest(False)

                    ' Chooses the lowest-Rank start form for this test type, ignoring Mode '2'.
                    ' After Load_PanelAutoTest(False), SelectedForms is the same array, so both
                    ' assignments hit one slot.
                    Dim dr() As DataRow = _formControlDefDS.Tables("Test").Select("TestTypeId = '" & _testTypeId & "' AND Mode <> '2'", "Rank Asc")
                    If dr.Length > 0 Then
                        Me.StartForm(0) = dr(0)
                        If SelectedForms IsNot Nothing Then
                            Me.SelectedForms(0) = dr(0)
                        End If
                    End If

                    ' Each panel docks to the top after it is added. WinForms docks later-added
                    ' controls first, so panels added later appear higher on screen.
                    AddPanelsToPanelmain(Me.PanelInrushPreTrigger)
                    AddPanelsToPanelmain(Me.PanelInRushTop)
                    AddPanelsToPanelmain(Me.panelCaptureType)
                    AddPanelsToPanelmain(Me.PanelPhaseConfig)

                    ' _isLoaded is True only for these two calls, because both return immediately
                    ' when it is False. It is switched back off so the remaining panels load
                    ' without write-back.
                    _isLoaded = True
                    ' Only types 12 and 24 refresh the phase-configuration items here. Type 22
                    ' skips them and only updates the trigger items.
                    If _testTypeId = 12 Or _testTypeId = 24 Then
                        Me.updatePhaseConfigItems()
                    End If
                    Me.update_TriggerTypeSet()
                    _isLoaded = False

                Case 13, 21 'Stator Rewind Surge/Hipot
                    _startFormDR = New DataRow(0) {}

                    Load_PanelPotentialTrans(True)
                    Load_PanelPhaseConfig(True)
                    Load_PanelPhaseSequence(True)
                    Load_PanelInRushTop(False)
                    Load_PanelInrushPreTrigger(False)
                    Load_PanelSingleTest(bIsAutoTestIntroduced, _testTypeId)
                    Load_PanelAutoTest(False)

                    AddPanelsToPanelmain(Me.PanelSingleTest)
                    AddPanelsToPanelmain(Me.PanelPhaseSequence)
                    AddPanelsToPanelmain(Me.PanelPhaseConfig)

                    _isLoaded = True
                    updatePhaseConfigItems()
                    _isLoaded = False
                Case 16 'Bump Test
                    ' Six slots for auto-test ranks 1 to 6. Each rank maps to cboAuto_0 through
                    ' cboAuto_5 and to slot Rank-1.
                    _startFormDR = New DataRow(5) {}
                    ' A separate array from _startFormDR here. Load_PanelAutoTest can still
                    ' replace it with _startFormDR when the auto panel ends up hidden.
                    _selectedForms = New DataRow(5) {}
                    Load_PanelPotentialTrans(True)
                    Load_PanelPhaseConfig(True)
                    Load_PanelPhaseSequence(True)
                    Load_PanelInRushTop(False)
                    Load_PanelInrushPreTrigger(False)
                    Load_PanelSingleTest(False, _testTypeId)
                    Load_PanelAutoTest(True)
                    AddPanelsToPanelmain(Me.PanelAutoTest)
                    AddPanelsToPanelmain(Me.PanelPhaseSequence)
                    AddPanelsToPanelmain(Me.PanelPhaseConfig)

                    _isLoaded = True
                    updatePhaseConfigItems()
                    _isLoaded = False
                Case 18 'Three Phase
                    ' Same six-slot layout as the bump test, but the phase-configuration and
                    ' phase-sequence panels stay hidden and no visibility update runs.
                    _startFormDR = New DataRow(5) {}
                    _selectedForms = New DataRow(5) {}
                    Load_PanelPotentialTrans(True)
                    Load_PanelPhaseConfig(False)
                    Load_PanelPhaseSequence(False)
                    Load_PanelInRushTop(False)
                    Load_PanelInrushPreTrigger(False)
                    Load_PanelSingleTest(False, _testTypeId)
                    Load_PanelAutoTest(True)

                    AddPanelsToPanelmain(Me.PanelAutoTest)

                    _isLoaded = False
                Case 19 'Powerful
                    _startFormDR = New DataRow(0) {}

                    Load_PanelPotentialTrans(True)
                    Load_PanelPhaseConfig(False)
                    Load_PanelPhaseSequence(False)
                    Load_PanelInRushTop(False)
                    Load_PanelInrushPreTrigger(False)
                    Load_PanelSingleTest(bIsAutoTestIntroduced, _testTypeId)
                    Load_PanelAutoTest(False)

                    AddPanelsToPanelmain(Me.PanelSingleTest)

                    _isLoaded = False
            End Select

            ' These common panels are added last, after the test-type panels above.
            AddPanelsToPanelmain(Me.PanelTransformers)
            AddPanelsToPanelmain(Me.PanelPowerSource)
            AddPanelsToPanelmain(Me.PanelProbeSetting)
            AddPanelsToPanelmain(Me.PanelTestingOnly)

            ' From here on, user changes write into the setup rows.
            _isLoaded = True

            ' Shown at most once per form instance, and only when the hardware capabilities say no
            ' DAQ card is used.
            Dim bShowWarning As Boolean = _isShowDAQCableWarning And Not EmaxInterface.GetHadwareCapabilities.UsesDaqCard
            If bShowWarning Then
                MessageBox.Show(MultiLang.Translate("Remember to Connect the EMAX Data Acquistion Cable Before Testing."), MultiLang.Translate("Check EMAX Cable"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                _isShowDAQCableWarning = False
            End If

            lblStartsWithAuto.Text = MultiLang.Translate("Starts With")
            ' The single-test label is visible only for the UI.activeSelection path.
            lblStartsWithSingle.Visible = bIsAutoTestIntroduced
            If bIsAutoTestIntroduced Then
                lblStartsWithSingle.Text = MultiLang.Translate("Starts With")
            End If

        Catch ex As Exception
            _isLoaded = True
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Clears the old values
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearValues()
        ' The fields behind the read-only properties go back to empty or zero. SetLabelAndCombo
        ' only writes a field when a list value matches, so an unmatched setting keeps these
        ' defaults.
        _hardwareTypeVal = ""
        _probeSettingVal = 0
        _carrierFreqVal = 0
        _currentTransformerVal = ""
        _potentialTransformerVal = ""
        _phaseConfigVal = 0
        _phaseConfigVal = 0
        _phaseConfigAngleVal = 0
        _phaseConfigMissingVal = 0
        _phaseDirectionVal = 0
        _triggerTypeVal = 0
        _channel_Val = 0
        _captureLengthVal = 0
        _triggerLengthVal = 0
        _triggerFactorVal = 0
        _triggerCurrentLevelVal = 0
    End Sub

    ''' <summary>
    ''' Adds the panels to the tab
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    Private Sub AddPanelsToPanelmain(ByVal p As Panel)
        ' Dock is set after the panel is added. See FormInitialize for the order in which panels
        ' end up on screen.
        Me.PanelMain.Controls.Add(p)
        p.Dock = DockStyle.Top
    End Sub

    Private Sub Load_PanelCaptureType(Optional isShow As Boolean = True)
        ' Uses setup id "26". The panel is hidden when isShow is False or the lookup finds no
        ' rows.
        If Not SetLabelAndCombo(captureTypeCB, lblCaptureType, "26", _captureTypeVal, isShow) Then isShow = False
        Me.panelCaptureType.Visible = isShow
    End Sub

    Private Sub Load_PanelTestingOnly(Optional isShow As Boolean = True)
        'hybrid mode is for initial test. This is not used for the other tests.
        If isShow Then
            Dim variableCheckbox As Boolean
            Dim cnudFreqmin As Single
            ' variableCheckbox, cnudFreqmin and _wyeConnectionVal are passed in and read
            ' afterwards as the hardware values shown in this panel.
            EmaxConfiguration.GetHardwareTypePlus(_assemblyLocation, variableCheckbox, cnudFreqmin, _wyeConnectionVal)
            cboxVariable.Checked = variableCheckbox
            cnudFrequency.Value = cnudFreqmin

            If _wyeConnectionVal = True Then
                ' Exactly one of the two connection buttons is checked: wye when the hardware
                ' reports wye, delta otherwise.
                crbWyeConnection.Checked = _wyeConnectionVal
            Else
                DeltaConnection.Checked = True
            End If

        End If

        Me.PanelTestingOnly.Visible = False  '--not sure why we are leaving these items uselsss false permanently
    End Sub

    ''' <summary>
    ''' Loads the probe setting combobox
    ''' </summary>
    ''' <param name="isShow"></param>
    ''' <remarks></remarks>
    Private Sub Load_PanelProbeSetting(Optional isShow As Boolean = True)

        ' Always passes True, so the probe combo is filled for every test type whatever isShow
        ' says. This method does not change the panel's visibility.
        If Not SetProbeLabelAndCombo(cboProbeSetting, lblProbeSetting, _probeSettingVal, True) Then isShow = False
    End Sub

    ''' <summary>
    ''' Loads the panel for the CarrierFreq
    ''' </summary>
    ''' <param name="isShow"></param>
    ''' <remarks></remarks>
    Private Sub Load_PanelPowerSource(Optional isShow As Boolean = True)
        Try
            '-- [=== CARRIER FREQUENCY ===]
            Dim carrierFreq As String = ""
            ' _belmemexASTypeID is a string compared with integer cases, as for the test type in
            ' FormInitialize. It must be set before this runs.
            Select Case _belmemexASTypeID
                Case 1, 2, 3, 5, 6, 7 'generator AC, Rotor wound, wound field, muliphase
                    carrierFreq = "19" '-- 60Hz
                Case 4, 8 'DC, brushless
                    ' DC and brushless assets choose their list by test type: "21" gets one list
                    ' and every other type the other.
                    Select Case _testTypeId
                        Case "21"
                            '-- 60Hz, usually
                            carrierFreq = "19" '-- 60Hz
                        Case Else
                            '-- 360Hz, usually
                            carrierFreq = "24" '-- 360Hz
                    End Select
                ' For an unlisted asset type carrierFreq stays empty. If SetLabelAndCombo finds no
                ' row for it, the power-source panel is hidden.
                Case Else
                    MessageBox.Show("No test id set")
            End Select

            ' The selected carrier value lands in _carrierFreqVal through the ByRef argument.
            If Not SetLabelAndCombo(cboCarrierFreq, lblCarrierFreq, carrierFreq, _carrierFreqVal, isShow) Then isShow = False

            Me.PanelPowerSource.Visible = isShow
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads the panel for the current transformer
    ''' </summary>
    ''' <param name="isShow"></param>
    ''' <remarks></remarks>
    Private Sub Load_PanelCurrentTrans(Optional isShow As Boolean = True)
        Try
            ' Uses setup id "1". Temp_Val receives the row's data_value as text.
            If Not SetLabelAndText(txtCurrentTrans, lblCurrentTrans, "1", _currentTransformerVal, isShow) Then isShow = False
            Me.PanelCurrentTrans.Visible = isShow
            ' PanelTransformers hides only when both transformer panels are hidden. It reads the
            ' potential panel's state as it stands at this moment.
            If Me.PanelPotentialTrans.Visible = False And isShow = False Then
                Me.PanelTransformers.Visible = False
            Else
                Me.PanelTransformers.Visible = True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads the panel for the potential transformer
    ''' </summary>
    ''' <param name="isShow"></param>
    ''' <remarks></remarks>
    Private Sub Load_PanelPotentialTrans(Optional isShow As Boolean = True)
        Try
            ' Uses setup id "7". Because this runs after Load_PanelCurrentTrans in FormInitialize,
            ' this check gives the final PanelTransformers visibility.
            If Not SetLabelAndText(txtPotentialTrans, lblPotentialTrans, "7", _potentialTransformerVal, isShow) Then isShow = False
            Me.PanelPotentialTrans.Visible = isShow
            If Me.PanelCurrentTrans.Visible = False And isShow = False Then
                Me.PanelTransformers.Visible = False
            Else
                Me.PanelTransformers.Visible = True
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads the panel for the phase configuration
    ''' </summary>
    ''' <param name="isShow"></param>
    ''' <remarks></remarks>
    Private Sub Load_PanelPhaseConfig(Optional isShow As Boolean = True)
        Try
            ' Each later call receives the isShow left by the earlier ones. Once one lookup fails,
            ' the rest only clear their controls and the whole panel hides.
            If Not SetLabelAndCombo(cboPhaseConfig, lblPhaseConfiguration, "8", _phaseConfigVal, isShow) _
                    Then isShow = False
            If Not SetLabelAndCombo(cboPhaseConfigAngle, lblPhaseConfigAngle, "21", _phaseConfigAngleVal, isShow) _
                    Then isShow = False
            If Not SetLabelAndCombo(cboPhaseConfigMissing, lblPhaseConfigMissing, "12", _phaseConfigMissingVal, isShow) _
                    Then isShow = False
            ' Combines the three values. Configuration 1 with angle value 3 gives 3, and
            ' configuration 2 with missing value 1 gives 3. When the panel is hidden nothing is
            ' read, so 0 + 2 gives 2.
            If _phaseConfigVal = 1 Then
                _phaseConfigVal = _phaseConfigAngleVal
            Else
                _phaseConfigVal = _phaseConfigMissingVal + 2
            End If
            Me.PanelPhaseConfig.Visible = isShow
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads the panel for the phase sequence direction
    ''' </summary>
    ''' <param name="isShow"></param>
    ''' <remarks></remarks>
    Private Sub Load_PanelPhaseSequence(Optional isShow As Boolean = True)
        Try
            ' Uses setup id "9". The panel hides if the lookup finds nothing.
            If Not SetLabelAndCombo(cboPhaseDirection, lblPhaseSeqDirection, "9", _phaseDirectionVal, isShow) _
                    Then isShow = False
            Me.PanelPhaseSequence.Visible = isShow
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub Load_PanelInRushTop(Optional isShow As Boolean = True)
        Try
            ' The channel list depends on test type: "4" for 12 and 24, "23" for 22. Other test
            ' types leave cboChannel as it is.
            Select Case _testTypeId
                Case 12, 24 'InRush
                    If Not SetLabelAndCombo(cboChannel, lblChannel, "4", _channel_Val, isShow) _
                      Then isShow = False
                Case 22 'Pre Trigger
                    If Not SetLabelAndCombo(cboChannel, lblChannel, "23", _channel_Val, isShow) _
                        Then isShow = False
            End Select

            ' capture length
            If Not SetLabelAndCombo(cboCaptureLength, lblCaptureLength, "5", _captureLengthVal, isShow) _
                 Then isShow = False

            ' trigger length
            If Not SetLabelAndCombo(cboTriggerLength, lblTriggerLength, "6", _triggerLengthVal, isShow) _
                     Then isShow = False
            ' The trigger-type list depends on asset type: "2" for types 1 to 4, "25" for types 5
            ' to 8. Other asset types leave the trigger combo untouched. A failure in any step
            ' hides the panel.
            Select Case _belmemexASTypeID
                Case 1, 2, 3, 4 'gens/gen rotors
                    If Not SetLabelAndCombo(cboTriggerType, lblTriggerType, "2", _triggerTypeVal, isShow) _
                        Then isShow = False
                Case 5, 6, 7, 8 'motors/motor rotors
                    If Not SetLabelAndCombo(cboTriggerType, lblTriggerType, "25", _triggerTypeVal, isShow) _
                        Then isShow = False
            End Select

            Me.PanelInRushTop.Visible = isShow

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub Load_PanelInrushPreTrigger(Optional isShow As Boolean = True)
        Try
            ' Uses setup id "3". Selecting the item at load runs the trigger-factor handler, which
            ' fills rtfTriggerLevel.
            If Not SetLabelAndCombo(cboTriggerFactor, lblTriggerFactor, "3", _triggerFactorVal, isShow) _
                Then isShow = False
            Me.PanelInrushPreTrigger.Visible = isShow

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub Load_PanelSingleTest(Optional isShow As Boolean = True, Optional overWriteTestTypeID As Integer = -1)
        Dim testtypeid As Integer
        ' -1 means no override was given, and the id is then read from UI.activeSelection. The
        ' Integer id is turned into text when passed on, so 12 becomes "12".
        If overWriteTestTypeID = -1 Then
            testtypeid = UI.activeselection.test.test_type_id
        Else
            testtypeid = overWriteTestTypeID
        End If
        ' The Boolean result is not used here; visibility comes only from isShow.
        SetComboForStartingForm(cboSingle_0, testtypeid, isShow)
        PanelSingleTest.Visible = isShow
    End Sub

    ''' <summary>
    ''' Fills the combobox with the start forms for the test type
    ''' </summary>
    ''' <param name="cbo"></param>
    ''' <param name="testTypeId"></param>
    ''' <param name="isShow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetComboForStartingForm( _
            ByRef cbo As ComboBox, _
            ByVal testTypeId As String, _
            Optional ByVal isShow As Boolean = False _
            ) As Boolean
        Try
            ' Cleared before the isShow check, so a hidden panel holds no stale start forms.
            cbo.Items.Clear()
            cbo.Text = ""
            cbo.DisplayMember = "Text"

            If isShow = False Then Exit Function
            Dim myForm As ComboBox


            'Get all start Forms for this test type
            Dim arStartDR() As DataRow = _formControlDefDS.Tables("Test").Select("TestTypeId = '" & testTypeId & "' AND Mode <> '2'", "Rank Asc")

            For i = 0 To arStartDR.Length - 1
                ' Each list entry is a throwaway ComboBox. With DisplayMember "Text" it shows its
                ' Text, and its Tag holds the Test row that the cboSingle_0 handler stores.
                myForm = New ComboBox()
                myForm.Text = arStartDR(i).Item("ButtonName")

                Dim alMyArray As New ArrayList
                myForm.Tag = arStartDR(i)
                myForm.Items.Add(myForm)
                cbo.Items.Add(myForm)
            Next

            If cbo.Items.Count > 0 Then
                ' Selecting index 0 runs cboSingle_0's handler, which writes the first start form
                ' into _startFormDR(0).
                cbo.SelectedIndex = 0
            End If
            arStartDR = Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the array value indicated
    ''' </summary>
    ''' <param name="interfaceName"></param>
    ''' <param name="arguments"></param>
    ''' <remarks></remarks>
    Public Sub MethodInterface(ByVal interfaceName As String, Optional ByVal arguments() As Object = Nothing)
        Try
            ' The name is matched case-insensitively. Only "savetestsetup" does anything; any
            ' other name is ignored.
            Select Case interfaceName.ToLower
                Case "savetestsetup"
                    ' Runs before saving so that no two auto-test slots keep the same interface.
                    CheckForDuplicates()
                    UserSelectedEmaxForms.Save(UI, SelectedForms)
            End Select
        Catch ex As Exception
            ' Errors from the duplicate check or the save are reported to the user and not passed
            ' on to the caller.
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to perform the following action:") & interfaceName, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Dynamically sets the items (if any) to be tested during the AutoTest procedure.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Load_PanelAutoTest(Optional isShow As Boolean = True)
        ' Rank n fills cboAuto_(n-1). The panel's visibility depends only on rank 1.
        If Not SetComboForAutoStartingForms(cboAuto_0, 1, isShow) Then isShow = False
        PanelAutoTest.Visible = isShow
        ' Because isShow is carried forward, one missing rank hides every later combo. With ranks
        ' 1 to 3 present and rank 4 missing, the panel shows, cboAuto_3 to cboAuto_5 hide, and
        ' slots 3 to 5 keep their prior contents.
        If Not SetComboForAutoStartingForms(cboAuto_1, 2, isShow) Then isShow = False
        If Not SetComboForAutoStartingForms(cboAuto_2, 3, isShow) Then isShow = False
        If Not SetComboForAutoStartingForms(cboAuto_3, 4, isShow) Then isShow = False
        If Not SetComboForAutoStartingForms(cboAuto_4, 5, isShow) Then isShow = False
        If Not SetComboForAutoStartingForms(cboAuto_5, 6, isShow) Then isShow = False

        ' Saved user choices are applied only when every rank loaded. Otherwise _selectedForms
        ' becomes the same array as _startFormDR.
        If isShow Then
            ' set items to the way user preferences saved it
            LoadFormLayoutSettingsIntoComboBoxes()
        Else
            _selectedForms = _startFormDR
        End If
    End Sub

    ''' <summary>
    ''' Returns True if the values exist in the proper table, otherwise returns false
    ''' </summary>
    ''' <param name="cbo"></param>
    ''' <param name="Rank_ID"></param>
    ''' <param name="isShow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetComboForAutoStartingForms( _
            ByRef cbo As ComboBox, _
            ByVal Rank_ID As Integer, _
            Optional ByVal isShow As Boolean = False _
            ) As Boolean
        Try
            cbo.Items.Clear()
            cbo.Text = ""
            cbo.DisplayMember = "Text"

            ' Finds the auto-test set for this asset type and section. Only the first match's
            ' autotest_RefID is used.
            Dim dr() As DataRow = _formControlDefDS.Tables("AutoTestByIDs").Select("belmemex_as_type_id='" & _belmemexASTypeID & "' AND belmemex_as_sect_id='" & _belmemexASSectID & "'")
            ' Returns before touching _startFormDR when hidden, so the one-slot arrays of other
            ' test types are never indexed by rank here.
            If isShow = False Or dr.Length = 0 Then
                cbo.Visible = False
                Return False
            End If

            ' The AutoTest row for this rank. Its interface value is the form chosen by default.
            Dim autotestRows() As DataRow = _formControlDefDS.Tables("AutoTest").Select("RefID='" & dr(0).Item("autotest_RefID") & "' AND Rank='" & Rank_ID & "'")

            If autotestRows.Length = 0 Then
                cbo.Visible = False
                Return False
            End If
            cbo.Visible = True

            Dim autotestListRows() As DataRow = _formControlDefDS.Tables("AutoTestList").Select("RefID='" & dr(0).Item("autotest_RefID") & "' AND RefID='" & dr(0).Item("autotest_RefID") & "'", "orderby ASC")

            ' With no list rows, GetUpperBound returns -1, so the array is empty and the combo
            ' holds only the placeholder.
            Dim sTestNames(autotestListRows.GetUpperBound(0)) As String
            For i = 0 To autotestListRows.GetUpperBound(0)
                sTestNames(i) = autotestListRows(i).Item("TestName") 'testname matches form name
            Next

            '-- Insert a blank first combobox
            Dim myForm As New ComboBox()
            myForm.Text = MultiLang.Translate("Select A Screen")
            myForm.Tag = ""
            myForm.Items.Add(myForm)
            cbo.Items.Add(myForm)

            ' Stays 0 unless an item's interface matches the rank default. If several match, the
            ' last one wins.
            Dim selectedestIndex As Int16
            For i = 0 To sTestNames.GetUpperBound(0)
                Dim childTestRows() As DataRow = _formControlDefDS.Tables("Test").Select("name = '" & sTestNames(i) & "' AND Mode <> '2'", "Rank Asc")
                Dim j As Int16
                For j = 0 To childTestRows.Length - 1
                    myForm = New ComboBox()
                    myForm.Text = childTestRows(j).Item("ShortTitle")

                    'Get param
                    Dim alMyArray As New ArrayList
                    alMyArray.Add(childTestRows(j))
                    alMyArray.Add(autotestRows(0))

                    ' Tag(0) is the Test row and Tag(1) is the AutoTest row. The LostFocus
                    ' handlers and CheckForDuplicates read Tag(0).
                    myForm.Tag = alMyArray
                    myForm.Items.Add(myForm)

                    If autotestRows(0).Item("interface") = childTestRows(j).Item("interface") Then
                        ' Taken before the Add, so it equals the new item's index. The first item
                        ' added after the placeholder gets index 1.
                        selectedestIndex = cbo.Items.Count
                    End If

                    cbo.Items.Add(myForm)
                Next
            Next

            cbo.SelectedIndex = selectedestIndex
            If selectedestIndex = 0 Then
                ' Rank 1 fills slot 0, so _startFormDR must hold at least six slots whenever this
                ' point is reached.
                _startFormDR(Rank_ID - 1) = Nothing
            Else
                _startFormDR(Rank_ID - 1) = cbo.SelectedItem.Tag(0)
            End If
            autotestRows = Nothing
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Sub LoadFormLayoutSettingsIntoComboBoxes()
        ' With no saved layout, falls back to sharing the start-form array.
        Dim savedForms = UserSelectedEmaxForms.Load(UI)
        If savedForms Is Nothing Then
            _selectedForms = _startFormDR
            Return
        End If

        ' savedForms is expected to hold at most six rows, one per combobox, in the same order.
        Dim controlList = New List(Of ComboBox) From {cboAuto_0, cboAuto_1, cboAuto_2, cboAuto_3, cboAuto_4, cboAuto_5}

        ' populate the forms with saved selections
        For i = 0 To savedForms.Length - 1
            If controlList(i) Is Nothing Then
                Continue For
            End If
            ' Matches by ShortTitle. If no item has that title, the combo keeps the default
            ' selection from SetComboForAutoStartingForms.
            Me.SelectItemInComboBox(controlList(i), CType(savedForms(i), DataRow)("ShortTitle"))
            _startFormDR(i) = savedForms(i)
        Next

        ' if a combobox is left blank, then set the selected item back to 0
        If savedForms.Length < controlList.Count Then
            ' Combos beyond the saved entries are reset to the placeholder.
            For i = savedForms.Length To controlList.Count - 1
                controlList(i).SelectedIndex = 0
            Next
        End If

        For i = 0 To savedForms.Length - 1
            ' In the six-slot test types this is the separate array created in FormInitialize, so
            ' it receives the saved rows.
            _selectedForms(i) = savedForms(i)
        Next
    End Sub

    Private Sub SelectItemInComboBox(ByRef cbo As ComboBox, ByVal shortTitle As String)
        ' Items are the holder ComboBoxes. The first item whose Text matches is selected; with no
        ' match, nothing changes.
        For Each cboItem As ComboBox In cbo.Items
            If cboItem.Text = shortTitle Then
                cbo.SelectedItem = cboItem
                Return
            End If
        Next
    End Sub

    Private Function SetLabelAndCombo( _
            ByRef cbo As ComboBox, _
            ByRef lbl As Label, _
            ByVal ts_nc_id As String, _
            ByRef Temp_Val As Single, _
            Optional ByVal isShow As Boolean = False _
            ) As Boolean
        Try
            ' Clearing before the isShow check means a hidden setting shows an empty label and
            ' combo.
            lbl.Text = ""
            cbo.Items.Clear()
            cbo.Text = ""
            cbo.DisplayMember = "Text"
            ' Early exits return False and leave Temp_Val unchanged, so the caller's field keeps
            ' its earlier value.
            If isShow = False Then Exit Function
            Dim i As Int16

            'Get point_name, LIST_ID, Current Selection
            Dim drBase() As DataRow = _testSetupForTabsDS.Tables("q_belmemex_ts_user_global_num_data").Select("ts_nc_id='" & ts_nc_id & "' AND " & Me._sectAndTypeSQL)
            If drBase.Length = 0 Then Exit Function
            lbl.Text = drBase(0).Item("ts_point_name")
            Dim myLIST_ID As String
            myLIST_ID = drBase(0).Item("ts_list_id")
            ' A null list_style gives a pick-only list. Otherwise the column's integer becomes a
            ' ComboBoxStyle value (0 Simple, 1 DropDown, 2 DropDownList).
            If IsDBNull(drBase(0).Item("list_style")) Then
                cbo.DropDownStyle = ComboBoxStyle.DropDownList
            Else
                cbo.DropDownStyle = CType(CStr(drBase(0).Item("list_style")), Integer)
            End If


            Dim drLIST() As DataRow = _testSetupForTabsDS.Tables("q_belmemex_ts_list_values").Select("ts_list_id='" & myLIST_ID & "'")
            If drLIST.Length = 0 Then Exit Function

            ' Defaults to 0, so when no list value matches data_value the first item is shown and
            ' Temp_Val stays as it was.
            Dim SelectedListIndex As Int16
            For i = 0 To drLIST.GetUpperBound(0)
                Dim myItem As ComboBox
                myItem = New ComboBox()

                myItem.Text = drLIST(i).Item("ts_caption")

                'Get param
                Dim alMyArray As New ArrayList
                ' Tag(0) is the setup row to write to and Tag(1) is the list row to read from.
                ' ChangeDSTestSetupCombo relies on this order.
                alMyArray.Add(drBase(0))
                alMyArray.Add(drLIST(i))

                myItem.Tag = alMyArray

                cbo.Items.Add(myItem)

                'Find and show which index is selected
                If CStr(drLIST(i).Item("ts_list_value")) = CStr(drBase(0).Item("data_value")) Then
                    SelectedListIndex = i
                    Temp_Val = CSng(CStr(drLIST(i).Item("ts_list_value")))
                End If

            Next
            ' Selecting an item runs the combo's SelectedIndexChanged handler. Handlers gated by
            ' _isLoaded skip write-back during load, while the trigger-factor, capture-type and
            ' phase-angle handlers still run their own code.
            cbo.SelectedIndex = SelectedListIndex

            drBase = Nothing
            drLIST = Nothing
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns True if the values exist in the proper table, otherwise returns false
    ''' </summary>
    ''' <param name="cbo"></param>
    ''' <param name="lbl"></param>
    ''' <param name="Temp_Val"></param>
    ''' <param name="isShow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetProbeLabelAndCombo( _
            ByRef cbo As ComboBox, _
            ByRef lbl As Label, _
            ByRef Temp_Val As Single, _
            Optional ByVal isShow As Boolean = False _
            ) As Boolean
        Try
            ' As in SetLabelAndCombo, the combo is cleared whether or not the probe panel is meant
            ' to show.
            lbl.Text = ""
            cbo.Items.Clear()
            cbo.Text = ""
            cbo.DisplayMember = "Text"
            If isShow = False Then Exit Function
            Dim i As Int16
            Dim SelectedProbeListIndex As Int16 = -1
            'Get the LISTID + Current Selection
            Dim drProbeSel() As DataRow = _testSetupForTabsDS.Tables("q_belmemex_ts_user_probe").Select(Me._sectAndTypeSQL)
            lbl.Text = MultiLang.Translate("Probe Settings")

            '-- No probes available for selection
            If drProbeSel.Length = 0 Then
                Dim myItem As New ComboBox()
                myItem.Text = MultiLang.Translate("No Probes Available")
                myItem.Tag = Nothing
                cbo.Items.Insert(0, myItem)
                cbo.SelectedIndex = 0
                _bisTestValid = False
                Exit Function
            Else
                cbo.DropDownStyle = ComboBoxStyle.DropDownList
            End If


            '-- [=== GET PROBE DATA FROM XML ===]
            Dim emaxprb_ds As New DataSet
            Dim sPath As String
            Dim sErrorMsg As String
            ' Probe files are read only in app mode 1. In other modes, every probe is listed.
            If UI.activeSelection.appmode = 1 Then
                '-- Load Emaxprb.xml
                If (UI.activeSelection.TechComponent.tables("emax").rows(0).item("Modular") = 1) Then
                    sPath = Path.Combine(_assemblyLocation, "emaxprb.xml")
                    sErrorMsg = MultiLang.Translate("Invalid EmaxPrb.XML File. Please verify and try again.")
                Else
                    sPath = Path.Combine(_assemblyLocation, "EmaxCal.xml")
                    sErrorMsg = MultiLang.Translate("Invalid EmaxCal.XML File. Please verify and try again.")
                End If

                Try
                    ' A missing file leaves the DataSet with no tables, and in app mode 1 no probe
                    ' is then listed. A file that fails to parse shows a warning and returns
                    ' False.
                    If File.Exists(sPath) Then emaxprb_ds.ReadXml(sPath)
                Catch ex As Exception
                    MessageBox.Show(sErrorMsg, MultiLang.Translate("EMAX Test Selection"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End Try
            End If

            ' pulls out the Probes from the Technical Summary
            Dim drProbes() As DataRow = _testSetupForTabsDS.Tables("q_belmemex_test_probe").Select()

            ' With no probes, returns False and leaves the combo empty and _bisTestValid
            ' unchanged.
            If drProbes.Length = 0 Then Exit Function

            '-- Create a counter that only increments when a valid record is added to the combobox.
            Dim combo_Counter As Integer = 0

            '-- Populate Combobox (cbo)
            If emaxprb_ds.Tables.Count > 0 Or UI.activeSelection.appMode <> 1 Then
                ' In app mode 1 a probe is listed only if its calibration passes. Other modes list
                ' every probe in q_belmemex_test_probe.
                For i = 0 To drProbes.GetUpperBound(0)

                    Dim isCalCorrect As Boolean
                    ' A probe counts as calibrated differently for each hardware kind.
                    If UI.activeSelection.appmode = 1 Then
                        '-- Modular - 0 or non modular - 1
                        If UI.activeSelection.TechComponent.tables("emax").rows(0).item("Modular") = 0 Then
                            '-- Check Power Calibration and Current Calibration for positive values
                            Dim drPower_Cal() As DataRow = emaxprb_ds.Tables("Power_Cal").Select("INT_PROBE_INDEX ='" & drProbes(i)("probe_id") & "'", "DAT_DATE_TIME DESC")
                            Dim drCurrent_Cal() As DataRow = emaxprb_ds.Tables("Current_Cal").Select("INT_PROBE_INDEX ='" & drProbes(i)("probe_id") & "'", "DAT_DATE_TIME DESC")

                            isCalCorrect = False
                            ' Calibration numbers are parsed with the invariant culture, so they
                            ' read the same under any user locale.
                            Dim cultInvariant As System.Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

                            ' requires one cal for rotor testing
                            Select Case _testTypeId
                                ' Both power and current calibrations must exist, with A, B and C
                                ' all above zero. A current C of 0 drops the probe from the list.
                                Case 16 ' stator modular testing
                                    If drPower_Cal.Length > 0 And drCurrent_Cal.Length > 0 Then
                                        If Not (Single.Parse(drPower_Cal(0)("SGL_CAL_A"), cultInvariant) <= 0 Or _
                                            Single.Parse(drPower_Cal(0)("SGL_CAL_B"), cultInvariant) <= 0 Or _
                                            Single.Parse(drPower_Cal(0)("SGL_CAL_C"), cultInvariant) <= 0 Or _
                                            Single.Parse(drCurrent_Cal(0)("SGL_CAL_A"), cultInvariant) <= 0 Or _
                                            Single.Parse(drCurrent_Cal(0)("SGL_CAL_B"), cultInvariant) <= 0 Or _
                                            Single.Parse(drCurrent_Cal(0)("SGL_CAL_C"), cultInvariant) <= 0) Then
                                            isCalCorrect = True
                                        End If
                                    End If

                                ' Only the power calibration is checked.
                                Case 13 ' stator winding testing
                                    If drPower_Cal.Length > 0 Then
                                        If Not (Single.Parse(drPower_Cal(0)("SGL_CAL_A"), cultInvariant) <= 0 Or _
                                            Single.Parse(drPower_Cal(0)("SGL_CAL_B"), cultInvariant) <= 0 Or _
                                            Single.Parse(drPower_Cal(0)("SGL_CAL_C"), cultInvariant) <= 0) Then
                                            isCalCorrect = True
                                        End If
                                    End If

                                Case Else
                                    '-- Only check the Current Calibration
                                    If drCurrent_Cal.Length > 0 Then
                                        If Not (Single.Parse(drCurrent_Cal(0)("SGL_CAL_A"), cultInvariant) <= 0 Or _
                                            Single.Parse(drCurrent_Cal(0)("SGL_CAL_B"), cultInvariant) <= 0 Or _
                                            Single.Parse(drCurrent_Cal(0)("SGL_CAL_C"), cultInvariant) <= 0) Then
                                            isCalCorrect = True
                                        End If
                                    End If

                            End Select

                        Else
                            '-- Check the Probe_Output table for data
                            Dim drProbeOutput As DataRow() = emaxprb_ds.Tables("Probe_Output").Select("INT_PROBE_INDEX ='" & drProbes(i)("probe_id") & "'")

                            ' Modular hardware lists a probe when the probe file has at least one
                            ' Probe_Output row for its id.
                            isCalCorrect = False
                            If drProbeOutput.Length > 0 Then
                                isCalCorrect = True
                            End If
                        End If
                    Else
                        ' Outside app mode 1 every probe is accepted.
                        isCalCorrect = True
                    End If

                    '-- If Power or Current Calibation is wrong, don't add the probe to the ComboBox
                    If isCalCorrect Then
                        Dim myItem As ComboBox
                        Dim alMyArray As New ArrayList

                        myItem = New ComboBox()

                        myItem.Text = drProbes(i).Item("probe_name")

                        'Get param
                        alMyArray.Add(drProbeSel(0))
                        alMyArray.Add(drProbes(i))

                        myItem.Tag = alMyArray

                        cbo.Items.Add(myItem)

                        'Find and show which index is selected
                        If drProbes(i).Item("probe_id") = drProbeSel(0).Item("probe_id") Then
                            SelectedProbeListIndex = combo_Counter
                            Temp_Val = CSng(CStr(drProbes(i).Item("probe_id")))
                        End If

                        '-- We added a record to the combobox, increment the counter
                        combo_Counter += 1
                    End If

                Next
            End If
            ' When the stored probe is missing or was filtered out, a placeholder is inserted at
            ' index 0 and selected, and the test is marked invalid.
            If SelectedProbeListIndex = -1 Then
                Dim myItem As New ComboBox()
                If UI.activeSelection.appmode = 1 Then
                    If emaxprb_ds.Tables.Count > 0 Then
                        myItem.Text = MultiLang.Translate("Select One")
                    Else
                        myItem.Text = MultiLang.Translate("No Probes Available")
                    End If
                Else
                    myItem.Text = MultiLang.Translate("Select One")
                End If
                myItem.Tag = Nothing
                cbo.Items.Insert(0, myItem)
                cbo.SelectedIndex = 0
                _bisTestValid = False
            Else
                cbo.SelectedIndex = SelectedProbeListIndex
                _bisTestValid = True

            End If

            '-- Only check for faulty probe each time the form comes fresh from the DB
            If _testSetupForTabsDS.Tables("q_belmemex_ts_user_probe").Rows.Count > 0 Then
                ' Only rows holding a real probe. For tests other than 12 and 22, rows of those
                ' two types are ignored as well.
                Dim whereClause As String = "probe_id <> '-1'"
                If Not (UI.activeSelection.test.test_type_id = "12" Or UI.activeSelection.test.test_type_id = "22") Then
                    whereClause = whereClause & " and test_type_id <> '12' and test_type_id <> '22'"
                End If
                Dim activeProbes() As DataRow = _testSetupForTabsDS.Tables("q_belmemex_ts_user_probe").Select(whereClause)

                If activeProbes.Length > 0 Then
                    ' Any value other than -1 suppresses the "use for all tests" prompt in
                    ' cboProbeSetting_SelectedIndexChanged.
                    _probeSettingIndex = activeProbes(0)("probe_id")
                End If
            End If


            drProbeSel = Nothing
            drProbes = Nothing

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns True if the values exist in the proper table, otherwise returns false
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <param name="lbl"></param>
    ''' <param name="ts_nc_id"></param>
    ''' <param name="Temp_Val"></param>
    ''' <param name="isShow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetLabelAndText( _
            ByRef txt As TextBox, _
            ByRef lbl As Label, _
            ByVal ts_nc_id As String, _
            ByRef Temp_Val As String, _
            Optional ByVal isShow As Boolean = False _
            ) As Boolean
        Try
            lbl.Text = ""
            txt.Text = ""
            ' Returns False without touching Temp_Val when hidden.
            If isShow = False Then Exit Function

            'Get dataID
            'Get point_name
            Dim drBase() As DataRow = _testSetupForTabsDS.Tables("q_belmemex_ts_user_global_num_data").Select("ts_nc_id='" & ts_nc_id & "' AND " & Me._sectAndTypeSQL)
            If drBase.Length = 0 Then Exit Function
            lbl.Text = drBase(0).Item("ts_point_name")
            ' Shows the stored value and keeps the row in Tag. LostFocus restores from that row or
            ' writes back to it.
            txt.Text = drBase(0).Item("data_value")
            Temp_Val = drBase(0).Item("data_value")
            txt.Tag = drBase(0)
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Sub cboProbeSetting_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboProbeSetting.SelectedIndexChanged
        Try
            ' During load, nothing is written. A placeholder item (Tag Nothing) marks the test
            ' invalid.
            If _isLoaded Then
                If cboProbeSetting.SelectedItem.Tag IsNot Nothing Then
                    'Change Tag 1 data into tag 0 data.
                    cboProbeSetting.SelectedItem.Tag(0)("probe_id") = cboProbeSetting.SelectedItem.Tag(1)("probe_id")
                    cboProbeSetting.SelectedItem.Tag(0)("probe_name") = cboProbeSetting.SelectedItem.Tag(1)("probe_name")
                    _probeSettingVal = cboProbeSetting.SelectedItem.Tag(1)("probe_id")
                    _bisTestValid = True


                    '-- Verify Max Probe Setting
                    If (_testTypeId = "22" Or _testTypeId = "12") _
                            And sender.SelectedIndex <> 0 Then
                        'passes in probe setting from XML file
                        Try
                            ' Only hybrid setups read the probe file, and it is read again on
                            ' every qualifying selection.
                            If UI.activeselection.TechComponent.tables("emax").rows(0).item("hybrid") = "1" Then
                                Dim emaxprb_ds As New DataSet
                                emaxprb_ds.ReadXml(Path.Combine(_assemblyLocation, "emaxprb.xml"))
                                Dim dr() As DataRow = emaxprb_ds.Tables("Probe_Output").Select("TXT_PROBE_NAME='" & cboProbeSetting.SelectedItem.Tag(1)("probe_name") & "'")
                                Dim maxProbeValue As Double
                                ' When the probe is under-rated, the user sees the required
                                ' minimum. Cancel sets the selection back to index 0, which runs
                                ' this handler again for that item.
                                If Not isProbeSettingValid(dr, maxProbeValue) Then
                                    Dim msg As String = MultiLang.TranslateFormat("The In-Rush current may exceed the rating of the selected probe." +
                                                                                  "{1}A probe rated for a minimum of {0} is recommended." +
                                                                                  "{1}{1}OK - Proceed with the existing probe" + _
                                                                                  "{1}Cancel - Change existing probe", maxProbeValue, Environment.NewLine)
                                    '-- Display message
                                    If MessageBox.Show(msg, MultiLang.Translate("Probe Maximum Current Exceeded"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
                                        sender.selectedIndex = 0
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    '-- end max probe setting verification

                    '-- Set the Probe value for all Tests if the user wants (when the ProbeSetting is first set, or the draw tab is opened)
                    If _probeSettingIndex = -1 And sender.SelectedIndex <> 0 And Not (_testTypeId = "22" Or _testTypeId = "12") Then
                        If MessageBox.Show(MultiLang.Translate("Use this probe setting for all E-Max tests?"), MultiLang.Translate("Probe Settings"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            _probeSettingIndex = sender.SelectedIndex
                            'Find the probeId for all other Techsummaries for the EMAX table.
                            Try
                                ' The name lookup must find exactly one probe; otherwise no other
                                ' test is updated.
                                Dim dr() As DataRow = _testSetupForTabsDS.Tables("q_belmemex_test_probe").Select("probe_name='" & cboProbeSetting.SelectedItem.Tag(1)("probe_name") & "'")

                                If dr.Length = 1 Then
                                    'Change the test_user_probe to match the newest probe chosen by the user
                                    For Each row As DataRow In _testSetupForTabsDS.Tables("q_belmemex_ts_user_probe").Rows()
                                        ' Every stored probe choice except those for tests 12 and
                                        ' 22 is switched to the chosen probe.
                                        If row.Item("test_type_id") <> "12" And row.Item("test_type_id") <> "22" Then
                                            row.item("probe_id") = dr(0).item("probe_id")
                                            row.item("probe_name") = dr(0).item("probe_name")
                                        End If
                                    Next
                                End If

                            Catch ex As Exception

                            End Try

                        End If

                    End If
                Else
                    _bisTestValid = False

                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Determines if the probe selected can handle the max current for the test.
    ''' </summary>
    ''' <param name="prbDS">the probe list to be searched</param>
    ''' <param name="maxProbeValue">Variable storing the max value returned if the selected probe is not large enough to handle the test.</param>
    ''' <returns>Returns True if the probe selected has enough probe value.
    ''' If the test results in a current input that is higher than the selected probe value, a false is  returned</returns>
    ''' <remarks></remarks>
    Private Function isProbeSettingValid(prbDS() As DataRow, ByRef maxProbeValue As Double) As Boolean
        Dim FLAValue As Double
        Dim selectedProbeValue As Double
        Try
            ' Loads the model summary only if FormInitialize did not already load it.
            If _npDS Is Nothing Then
                _npDS = New DataSet
                _npDS = _pdo.getBelmeMexModelSummaryList(UI.activeSelection.asset.model.model_db_site,
                                                                           UI.activeSelection.asset.model.model_db_id,
                                                                           UI.activeSelection.asset.model.model_id)
            End If
            ' Reads the first Probe_Output row. An empty match throws inside the Try, and the
            ' method returns False.
            selectedProbeValue = prbDS(0)("MAXIMUM_PROBE_INPUT")
            ' FLA comes from the model summary list here, not from the asset summary that getFLA
            ' reads. A missing FLA row counts as 0.
            Dim dr() As DataRow = _npDS.Tables(0).Select("belmemex_point_name_abbr='FLA'")
            If dr.Length > 0 Then
                FLAValue = dr(0)("data_value")
            Else
                FLAValue = 0
            End If
            ' With FLA 50 the required rating is 600. A probe whose maximum input is 500 then
            ' fails, and 600 is handed back for the message.
            maxProbeValue = 12 * FLAValue

            If maxProbeValue > selectedProbeValue Then
                'too much current for this probe setting
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub displayPhaseConfigItems(display As Boolean)
        cboPhaseConfigAngle.Visible = display
        lblPhaseConfigAngle.Visible = display
    End Sub

    Private Sub updatePhaseConfigItems()
        If _isLoaded Then
            ' Replaces the combined value with the raw configuration value from the selected
            ' item's list row.
            _phaseConfigVal = cboPhaseConfig.SelectedItem.tag(1)("ts_list_value")
            Dim phaseConfigItemsVisible = True
            ' this will strip the angle field out of delta connection tests
            If _phaseConfigVal = 2 Then
                Select Case _testTypeId
                    Case 13, 16
                        Select Case _belmemexASTypeID
                            Case 1, 2, 3, 5, 6, 7
                                phaseConfigItemsVisible = False
                        End Select

                    Case 12, 22, 24 ' rotor testing
                        phaseConfigItemsVisible = False

                    Case 21 ' stator hipot
                        ' And binds tighter than Or, so this reads as (section 4 and asset type 4)
                        ' or (section 20 and asset type 8).
                        If _belmemexASSectID = 4 And _belmemexASTypeID = 4 Or (_belmemexASSectID = 20 And _belmemexASTypeID = 8) Then
                            phaseConfigItemsVisible = False
                        End If
                End Select
            End If
            displayPhaseConfigItems(phaseConfigItemsVisible)

        End If
    End Sub

    Private Sub update_TriggerTypeSet()
        If _isLoaded Then
            Dim triggerItemsVisible = True
            ' Any other trigger type also hides the pre-trigger panel and the trigger-length
            ' controls.
            If _triggerTypeVal <> 2 Then 'only display trigger items if the text value is 'Non-Contact' 
                triggerItemsVisible = False
            End If
            Me.PanelInrushPreTrigger.Visible = triggerItemsVisible
            Me.lblTriggerLength.Visible = triggerItemsVisible
            Me.cboTriggerLength.Visible = triggerItemsVisible

        End If
    End Sub

    Private Sub update_TriggerLengthSet()
        If _isLoaded Then
            ' Works on list positions, so it depends on the order of the list values. Trigger
            ' index 3 or 4 with capture index 0 raises capture to 1, and trigger index 5 with
            ' capture below 2 raises capture to 2.
            If cboTriggerLength.SelectedIndex = 3 And cboCaptureLength.SelectedIndex < 1 Then 'trigger is 1sec and capture is 1 sec
                ' Changing the capture index runs the capture handler. With trigger 3 and capture
                ' 1, update_CaptureLengthSet finds nothing to change, so the two handlers do not
                ' bounce back and forth.
                cboCaptureLength.SelectedIndex = 1
            ElseIf cboTriggerLength.SelectedIndex = 4 And cboCaptureLength.SelectedIndex < 1 Then 'trigger is 5 sec and capture is 1 sec
                cboCaptureLength.SelectedIndex = 1
            ElseIf cboTriggerLength.SelectedIndex = 5 And cboCaptureLength.SelectedIndex < 2 Then 'trigger is no trigger and capture is 1,5 or 10 sec
                cboCaptureLength.SelectedIndex = 2
            End If
        End If

    End Sub

    Private Sub update_CaptureLengthSet()
        If _isLoaded Then
            ' Mirror rule: capture index 0 caps trigger at index 2, and capture index 1 caps it at
            ' 4. With trigger 4 and capture set to 0, trigger drops to 2, which
            ' update_TriggerLengthSet then leaves alone.
            If cboTriggerLength.SelectedIndex > 2 And cboCaptureLength.SelectedIndex = 0 Then 'trigger is .5 sec and capture is 1 sec
                cboTriggerLength.SelectedIndex = 2
            ElseIf cboTriggerLength.SelectedIndex > 4 And cboCaptureLength.SelectedIndex = 1 Then 'trigger is 8 sec and capture is 5 sec
                cboTriggerLength.SelectedIndex = 4

            End If
        End If
    End Sub

    Private Sub ChangeDSTestSetupCombo(ByVal c As ComboBox, ByRef Temp_Val As Single)
        Try
            If c.SelectedItem.Tag IsNot Nothing And _isLoaded Then
                ' The row receives the list value in invariant-culture form, while the field gets
                ' it converted to Single. Items whose Tag is Nothing, and calls made during load,
                ' are skipped.
                c.SelectedItem.Tag(0)("data_value") = MultiLang.ParseNumberToInvariantCulture(c.SelectedItem.Tag(1)("ts_list_value"))
                Temp_Val = c.SelectedItem.Tag(1)("ts_list_value")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub ChangeDSTestSetupText(ByVal t As TextBox, ByRef Temp_Val As String)
        Try
            ' The text box's Tag is a single setup row, not the two-element list used by
            ' comboboxes.
            If t.Tag IsNot Nothing And _isLoaded Then
                t.Tag("data_value") = MultiLang.ParseNumberToInvariantCulture(t.Text.ToString)
                Temp_Val = t.Text.ToString
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub CheckForDuplicates()
        ' Checked in slot order, so the lower-numbered slot keeps a shared form. If cboAuto_1 and
        ' cboAuto_4 pick the same interface, cboAuto_4 is reset.
        CheckForDuplicates(cboAuto_0)
        CheckForDuplicates(cboAuto_1)
        CheckForDuplicates(cboAuto_2)
        CheckForDuplicates(cboAuto_3)
        CheckForDuplicates(cboAuto_4)
        CheckForDuplicates(cboAuto_5)
    End Sub

    Private Sub CheckForDuplicates(ByVal c As ComboBox)
        Try
            ' Does nothing during load, for the placeholder, or with no selection.
            If Not _isLoaded Then Exit Sub
            If c.SelectedIndex = 0 Then Exit Sub
            If c.SelectedItem Is Nothing Then Exit Sub
            Dim arCBO() As ComboBox = {cboAuto_0, cboAuto_1, cboAuto_2, cboAuto_3, cboAuto_4, cboAuto_5}
            Dim i As Int16

            For i = 0 To 5
                If arCBO(i) IsNot c And arCBO(i).SelectedIndex > 0 Then
                    ' Two slots count as duplicates when their Test rows share an interface. The
                    ' other slot goes back to the placeholder and its _selectedForms entry is
                    ' cleared.
                    If arCBO(i).SelectedItem.Tag(0)("interface") = c.SelectedItem.Tag(0)("interface") Then
                        arCBO(i).SelectedIndex = 0
                        _selectedForms(i) = Nothing
                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Function getFLA() As Single
        Dim dsAssetSummary As DataSet = UI.activeselection.test.assetsummary
        Try
            If Not dsAssetSummary Is Nothing Then
                ' Reads the first asset-summary row with type id '10'. It returns 0 when there is
                ' no summary, no such row, or an error, and an error is also passed to
                ' Debug.DisplayError.
                Dim dr() As DataRow = dsAssetSummary.Tables("q_belmemex_as_sum").Select("belmemex_as_nc_type_id='10'")
                If dr.Length > 0 Then
                    Return CType(dr(0).Item("data_value"), Single)
                End If
                Return 0
            End If
            Return 0
        Catch ex As Exception
            Debug.DisplayError(ex, "--- getFLA ---")
            Return 0
        End Try
    End Function

#End Region '-- FORM METHODS


#Region " PUBLIC FUNCTIONS "


    Function isTestValid() As Boolean
        Try
            ' Callers get the flag and, when it is False, the user is also asked to pick a probe.
            If _bisTestValid = False Then
                MessageBox.Show(MultiLang.Translate("Please select a probe from the list."), MultiLang.Translate("Missing Input Value"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return _bisTestValid
        Catch ex As Exception
            Return False
        End Try
    End Function


#End Region '-- PUBLIC FUNCTIONS


#Region " CONTROL EVENTS "


    'Carrier Frequency
    Private Sub cboCarrierFreq_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCarrierFreq.SelectedIndexChanged
        ChangeDSTestSetupCombo(sender, _carrierFreqVal)
    End Sub

    'Current Transformer
    Private Sub txtCurrentTrans_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCurrentTrans.LostFocus
        ' An emptied box is refilled from its row instead of storing an empty value. Any other
        ' text is written back.
        If sender.text = "" Then
            sender.Text = sender.Tag("data_value")
        Else
            ChangeDSTestSetupText(sender, _currentTransformerVal)
        End If
    End Sub

    Private Sub txtCurrentTrans_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCurrentTrans.KeyPress
        ' The key is suppressed whenever _charting.TextBox_ComboBox_NumbersOnly returns False for
        ' it.
        e.Handled = Not (_charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, 3))
    End Sub

    'Potential Transformer
    Private Sub txtPotentialTrans_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPotentialTrans.LostFocus
        ' Same restore-or-write rule as the current-transformer box.
        If sender.text = "" Then
            sender.Text = sender.Tag("data_value")
        Else
            ChangeDSTestSetupText(sender, _potentialTransformerVal)
        End If
    End Sub

    Private Sub txtPotentialTrans_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPotentialTrans.KeyPress
        e.Handled = Not (_charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, 3))
    End Sub

    'cboPhaseConfig
    Private Sub cboPhaseConfig_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPhaseConfig.SelectedIndexChanged
        ' The visibility update runs first and sets _phaseConfigVal from the selected item.
        ' ChangeDSTestSetupCombo then writes the row and sets the field to that same list value.
        updatePhaseConfigItems()
        ChangeDSTestSetupCombo(sender, _phaseConfigVal)
    End Sub

    'cboPhaseConfigAngle
    Private Sub cboPhaseConfigAngle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPhaseConfigAngle.SelectedIndexChanged
        ChangeDSTestSetupCombo(sender, _phaseConfigAngleVal)
        ' Runs even while _isLoaded is False. During load, Load_PanelPhaseConfig recomputes the
        ' combined value after all three combos are filled.
        _phaseConfigVal = _phaseConfigAngleVal
    End Sub

    'cboPhaseConfigMissing
    Private Sub cboPhaseConfigMissing_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPhaseConfigMissing.SelectedIndexChanged
        ChangeDSTestSetupCombo(sender, _phaseConfigMissingVal)
        ' A missing value of 1 gives a combined value of 3.
        _phaseConfigVal = _phaseConfigMissingVal + 2
    End Sub

    'cboPhaseDirection
    Private Sub cboPhaseDirection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPhaseDirection.SelectedIndexChanged
        ChangeDSTestSetupCombo(sender, _phaseDirectionVal)
    End Sub

    'Trigger Type
    Private Sub cboTriggerType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTriggerType.SelectedIndexChanged
        ' The field must be updated before update_TriggerTypeSet reads it.
        ChangeDSTestSetupCombo(sender, _triggerTypeVal)
        update_TriggerTypeSet()
    End Sub

    'Channel
    Private Sub cboChannel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboChannel.SelectedIndexChanged
        ChangeDSTestSetupCombo(sender, _channel_Val)
    End Sub

    'Capture Length
    Private Sub cboCaptureLength_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCaptureLength.SelectedIndexChanged
        If _isLoaded Then
            ' Warns after load only, and only in practice mode when an item other than the first
            ' is chosen.
            If UI.ActiveSelection.isPractice = True And cboCaptureLength.SelectedIndex <> 0 Then
                MessageBox.Show(MultiLang.Translate("Capture Length is limited to 15 seconds in practice mode"), MultiLang.Translate("Capture Length"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
        ' The length correction runs before this combo's value is written, so any trigger change
        ' it causes writes its own row first.
        update_CaptureLengthSet()
        ChangeDSTestSetupCombo(sender, _captureLengthVal)
    End Sub

    'Trigger Length
    Private Sub cboTriggerLength_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTriggerLength.SelectedIndexChanged
        update_TriggerLengthSet()
        ChangeDSTestSetupCombo(sender, _triggerLengthVal)
    End Sub

    'Trigger Factor
    Private Sub cboTriggerFactor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTriggerFactor.SelectedIndexChanged
        Dim origFnt As Font = rtfTriggerLevel.SelectionFont
        Dim fntStyle As System.Drawing.FontStyle = FontStyle.Bold
        ' Not gated by _isLoaded, so it also runs when the combo is filled. Factor 2 with FLA 50
        ' gives a trigger level of 100.
        Dim fTriggerFactor As Single = sender.SelectedItem.tag(1)("ts_list_value")
        _triggerCurrentLevelVal = fTriggerFactor * _FLAVal
        Dim startPos As Short = rtfTriggerLevel.Text.Length
        rtfTriggerLevel.Text = MultiLang.TranslateFormat(" X  {0} FLA  =  {1} Trigger Level (Amps)", _FLAVal, _triggerCurrentLevelVal)
        ' Bolds a span that starts at the length of the text before replacement and runs for as
        ' many characters as the level has.
        rtfTriggerLevel.Select(startPos, _triggerCurrentLevelVal.ToString.Length)
        rtfTriggerLevel.SelectionFont = New Font(origFnt.FontFamily, origFnt.Size, fntStyle)

        ChangeDSTestSetupCombo(sender, _triggerFactorVal)
    End Sub

    'cboAuto_0
    Private Sub cboAuto_0_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAuto_0.LostFocus
        ' Commits only when the combo loses focus. The placeholder clears slot 0 in both arrays;
        ' any other item stores its Test row and then removes duplicates in the other slots.
        If sender.selectedindex = 0 Then
            _startFormDR(0) = Nothing
            _selectedForms(0) = Nothing
        Else
            _startFormDR(0) = sender.SelectedItem.Tag(0)
            _selectedForms(0) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)
        End If
    End Sub

    'cboAuto_1
    Private Sub cboAuto_1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAuto_1.LostFocus
        ' Slot 1 behaves like slot 0. These handlers index up to 5, which the six-slot arrays of
        ' the auto-test types allow.
        If sender.selectedindex = 0 Then
            _startFormDR(1) = Nothing
            _selectedForms(1) = Nothing
        Else
            _startFormDR(1) = sender.SelectedItem.Tag(0)
            _selectedForms(1) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)
        End If
    End Sub

    'cboAuto_2
    Private Sub cboAuto_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAuto_2.LostFocus
        ' Slot 2, same rule.
        If sender.selectedindex = 0 Then
            _startFormDR(2) = Nothing
            _selectedForms(2) = Nothing
        Else
            _startFormDR(2) = sender.SelectedItem.Tag(0)
            _selectedForms(2) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)
        End If
    End Sub

    'cboAuto_3
    Private Sub cboAuto_3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAuto_3.LostFocus
        ' Slot 3, same rule.
        If sender.selectedindex = 0 Then
            _startFormDR(3) = Nothing
            _selectedForms(3) = Nothing
        Else
            _startFormDR(3) = sender.SelectedItem.Tag(0)
            _selectedForms(3) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)
        End If
    End Sub

    'cboAuto_4
    Private Sub cboAuto_4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAuto_4.LostFocus
        ' Slot 4, same rule.
        If sender.selectedindex = 0 Then
            _startFormDR(4) = Nothing
            _selectedForms(4) = Nothing
        Else
            _startFormDR(4) = sender.SelectedItem.Tag(0)
            _selectedForms(4) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)
        End If
    End Sub

    'cboAuto_5
    Private Sub cboAuto_5_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAuto_5.LostFocus
        ' Slot 5, the last auto-test rank.
        If sender.selectedindex = 0 Then
            _startFormDR(5) = Nothing
            _selectedForms(5) = Nothing
        Else
            _startFormDR(5) = sender.SelectedItem.Tag(0)
            _selectedForms(5) = sender.SelectedItem.Tag(0)
            CheckForDuplicates(sender)
        End If
    End Sub

    'cboSingle_0
    Private Sub cboSingle_1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSingle_0.SelectedIndexChanged
        ' The Tag is the Test row itself. Runs without the _isLoaded gate, so it also fills slot 0
        ' when the combo is populated. _selectedForms can still be Nothing on the first
        ' initialisation.
        _startFormDR(0) = sender.SelectedItem.Tag()
        If Not _selectedForms Is Nothing Then
            _selectedForms(0) = sender.SelectedItem.Tag()
        End If
    End Sub


    Private Sub cboHardwareType_KeyPress(sender As Object, e As KeyPressEventArgs)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Swallowing every key press means the value can change only by picking from the list. The
    ''' same holds for each KeyPress handler below.
    ''' </summary>
    Private Sub cboProbeSetting_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboProbeSetting.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboCarrierFreq_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboCarrierFreq.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboPhaseConfig_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboPhaseConfig.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboPhaseConfigAngle_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboPhaseConfigAngle.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboPhaseConfigMissing_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboPhaseConfigMissing.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboPhaseDirection_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboPhaseDirection.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboTriggerType_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboTriggerType.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboChannel_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboChannel.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboCaptureLength_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboCaptureLength.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboTriggerLength_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboTriggerLength.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboTriggerFactor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboTriggerFactor.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboAuto_0_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAuto_0.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboAuto_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAuto_1.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboAuto_2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAuto_2.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboAuto_3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAuto_3.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboAuto_4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAuto_4.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboAuto_5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAuto_5.KeyPress
        e.Handled = True
    End Sub

    Private Sub cboSingle_0_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboSingle_0.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Typing is blocked, so the trigger-level text changes only through the trigger-factor
    ''' handler.
    ''' </summary>
    Private Sub rtfTriggerLevel_KeyPress(sender As Object, e As KeyPressEventArgs) Handles rtfTriggerLevel.KeyPress
        e.Handled = True
    End Sub

    'Controls Used for PD:
    'Capture Type changed
    Private Sub cbo_CaptureType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles captureTypeCB.SelectedIndexChanged
        ' Index 0 hides the potential-transformer panel; any other index reloads and shows it.
        ' This also runs when the combo is filled at load.
        If captureTypeCB.SelectedIndex = 0 Then
            Me.Load_PanelPotentialTrans(False)
        Else
            Me.Load_PanelPotentialTrans(True)
        End If
        ChangeDSTestSetupCombo(sender, _captureTypeVal)
    End Sub

#End Region '-- CONTROL EVENTS

    ''' <summary>
    ''' Always throws, so callers must never route this form through test-data saving.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        Throw New Exception("Attempting to save model test select data as test data")
    End Function
End Class
