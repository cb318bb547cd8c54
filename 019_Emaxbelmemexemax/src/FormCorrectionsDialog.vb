' Shows a dialog for correcting the scale and signal settings of the active test. For the current
' test type it fills panels and combo boxes from atd and from a test-setup DataSet, lets the user
' edit them, and writes changed values back. FormInitialize loads the DataSet and the panel list.
' SelectDisplayInformation then copies the test-type values into private fields, and the load_
' methods fill the controls from those fields. Apply and OK run getChangesAndUpdate, which reads
' the controls back, lets update_activeTestData compare and store the values, and, on a change,
' notifies o and recalculates. Reset writes the atd.com defaults back and reloads.
Imports ZenroLin
Imports ZenroLin.belmemex.emax.ActiveTestData
Imports belmemex.util

Public Class FormCorrectionsDialog
    Implements ISaveTestData

    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Set through SetParentForm. It has no declared type, so it is an Object and
    ''' CorrectDisplayUpdated is bound at run time. It must be set before Apply, OK or Reset can
    ''' change anything.
    ''' </summary>
    Private o
    ''' <summary>
    ''' Holds the ten layout panels so SelectDisplayInformation can first show them all and then add
    ''' up the heights of the ones a test type disabled.
    ''' </summary>
    Private MainPanelList() As Panel
    ''' <summary>
    ''' Mirrors cmdApply.Enabled through cmdApply_EnabledChanged.
    ''' </summary>
    Private isModified As Boolean
    ''' <summary>
    ''' False until FormInitialize's first SelectDisplayInformation call returns. It gates both the
    ''' form shrink and updatePhaseConfigItems.
    ''' </summary>
    Private isLoaded As Boolean
    ''' <summary>
    ''' Raised by update_activeTestData when any stored value differs from the edited one.
    ''' getChangesAndUpdate clears it after notifying o.
    ''' </summary>
    Private changeApplied As Boolean
    Private dsTestSetup As DataSet
    ''' <summary>
    ''' Filter expression appended to DataTable.Select queries so setup rows match the current asset
    ''' section and test type.
    ''' </summary>
    Private SectAndType_sql As String
    ''' <summary>
    ''' Working copies of CT and PT passed between atd and the two scale text boxes.
    ''' </summary>
    Private CT As Single
    Private PT As Single
    Private Channel As Integer
    Private SelectedPhaseIndex As Integer
    ''' <summary>
    ''' Probe id read from the probe combo. A value of 0 means the default "No Probe Selected" item,
    ''' and update_activeTestData never stores 0.
    ''' </summary>
    Private ProbeSetting As Integer
    ''' <summary>
    ''' Working copies of combo selections. SelectDisplayInformation or getChangesAndUpdate fills
    ''' them, and update_activeTestData compares them with atd.
    ''' </summary>
    Private PhaseSwapSignalIndex As Integer
    Private PhaseInvertSignalIndex As Integer
    Private PhaseConfiguration As Integer
    Private PhaseConfigAngle As Integer
    Private PhaseMissing As Integer
    Private PhaseRotationSeq As Integer

    ''' <summary>
    ''' Folder searched for the probe XML files. It must be set through SetAssemblyLocation before
    ''' FormInitialize, because loading the probe combo reads those files.
    ''' </summary>
    Dim assemblyLocation As String
    ''' <summary>
    ''' Target of SaveTestData. It is kept from the constructor argument.
    ''' </summary>
    Dim parentSaveTestData As ISaveTestData

    Public Sub New(ByVal references As ReferenceObjects, ByRef saveTestDataObj As ISaveTestData)
        ' The base constructor receives the same reference object that is kept in _refs for the
        ' Pdo lookup in FormInitialize.
        MyBase.New(references)
        _refs = references
        InitializeComponent()
        parentSaveTestData = saveTestDataObj
    End Sub

    Public WriteOnly Property SetParentForm() As Object
        Set(ByVal Value As Object)
            ' Only stored here. It is first used by getChangesAndUpdate and resetToDefValues.
            o = Value
        End Set
    End Property
    Public WriteOnly Property SetAssemblyLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property
    Public Sub FormInitialize()
        Try
            ' Resets the stored swap and invert selections to 0 before loading. The
            ' load_cboSwapSignal and load_cboInvertSignal calls below do the same again.
            With atd.com
                .PhaseSwapSignalIndex = 0
                .PhaseInvertSignalIndex = 0
                ' Example: a section id of S1 and test type 13 give belmemex_as_sect_id='S1' AND
                ' test_type_id='13', which later Select calls combine with their own terms.
                SectAndType_sql = "belmemex_as_sect_id='" & .m_BelmemexAssetSectionId & "' AND test_type_id='" & .m_TestTypeId & "'"
                ' Loads the setup tables for this asset. Every combo filled afterwards (probe,
                ' phase configuration, angle, missing, sequence) queries this DataSet.
                .dsTestSetup = _refs.Pdo.getTestSetupDatasetByAsset(.m_AssetOrgSite, .m_AssetUUID)
            End With
            ' A local reference is kept so the combo-filling functions need not go through
            ' atd.com.
            dsTestSetup = atd.com.dsTestSetup
            ReDim MainPanelList(9)
            MainPanelList(0) = PanelMessage
            MainPanelList(1) = PanelSwapSignal
            MainPanelList(2) = PanelInvertSignal
            MainPanelList(3) = PanelPhase
            MainPanelList(4) = PanelCurrentTrans
            MainPanelList(5) = PanelPotentialTrans
            MainPanelList(6) = PanelProbeSetting
            MainPanelList(7) = PanelPhaseConfig
            MainPanelList(8) = PanelPhaseSequence
            MainPanelList(9) = PanelCmdButtons
            ' Runs while isLoaded is still False. This lets SelectDisplayInformation shrink the
            ' form by the panels hidden on this first load.
            SelectDisplayInformation()

            isLoaded = True
            ' Called only after isLoaded is True, because updatePhaseConfigItems returns at once
            ' while loading. It sizes the phase-configuration panel for the item already selected.
            updatePhaseConfigItems()
            'Check user's right to save. When the user don't have the save right, they can modify the value, but can't save.
            cmdApply.Enabled = False
            If UI.activeSelection.agentrights.checkRights(agentRightsEnum.rightsteststarting) Then
                cmdApply.Enabled = True
                cmdOK.Enabled = True
                cmdReset.Enabled = True
            Else
                cmdApply.Enabled = False
                cmdOK.Enabled = False
                cmdReset.Enabled = False
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Called from the combo change handlers so that a changed selection enables Apply only when
    ''' the user holds the test-starting right.
    ''' </summary>
    Private Sub EnableApplyBasedOnRights()
        If UI.activeSelection.agentrights.checkRights(agentRightsEnum.rightsteststarting) Then
            cmdApply.Enabled = True
        Else
            cmdApply.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Shows every panel, then lets each test type hide the panels it does not use. It copies that
    ''' type's stored values into the private fields and fills the controls. It is called on load,
    ''' after Apply/OK and after Reset, so each call rebuilds the controls from atd.
    ''' </summary>
    Public Sub SelectDisplayInformation()

        Dim MainPanelTotalHeight As Integer
        Dim index As Integer
        Dim MainPanelListUpperBound As Integer

        Try
            'Before we switch through the test types, make sure all data panels are shown, so we will hide some (or all) in the switch statement
            MainPanelListUpperBound = MainPanelList.GetUpperBound(0)
            ' Panels are re-enabled first because the load_ methods only ever disable them when
            ' passed True. Without this step, a panel hidden on an earlier reload would stay
            ' hidden.
            For index = 0 To MainPanelListUpperBound
                MainPanelList(index).Enabled = True
                MainPanelList(index).Visible = True
            Next
            Select Case atd.com.m_TestTypeId

                Case BelmemexTestTypes.rotoreccen  'Rotor eccentricity
                    CT = atd.eccen.CurrentTransformer
                    ProbeSetting = atd.eccen.ProbeSetting
                    ' Each load_ call takes True to hide its panel. Here only the
                    ' current-transformer, probe, swap and invert panels stay visible.
                    load_txtCurrentTrans(False)
                    load_txtPotentialTrans(True)
                    load_cboProbeSetting(False)
                    load_cboSwapSignal(False)
                    load_cboInvertSignal(False)
                    load_PhaseConfig(True)
                    load_PhaseSequence(True)
                    load_cboPhase(False)
                    load_Option1(True)

                Case BelmemexTestTypes.rotorholeeval  'Rotor Hole Eval
                    CT = atd.RotEval.CurrentTransformer
                    ProbeSetting = atd.RotEval.ProbeSetting
                    load_txtCurrentTrans(False)
                    load_txtPotentialTrans(False)
                    load_cboProbeSetting(False)
                    load_cboSwapSignal(False)
                    load_cboInvertSignal(False)
                    load_PhaseConfig(True)
                    load_PhaseSequence(True)
                    load_cboPhase(True)
                    load_Option1(True)

                Case BelmemexTestTypes.demodulation 'demodulation
                    CT = atd.demod.CurrentTransformer
                    ProbeSetting = atd.demod.ProbeSetting
                    load_txtCurrentTrans(False)
                    load_cboProbeSetting(False)
                    load_txtPotentialTrans(True)
                    load_cboSwapSignal(True)
                    load_cboInvertSignal(True)
                    load_PhaseConfig(True)
                    load_PhaseSequence(True)
                    load_cboPhase(True)
                    ' Only asset types 1 to 3 show the Option1 check box, with a recalculation
                    ' caption. Other asset types hide it.
                    Select Case atd.com.m_AssetTypeID
                        Case 1, 2, 3 'Generator, Motor, Other
                            load_Option1(False, MultiLang.Translate("Recalculate Speed and Pole Pass peaks"))

                        Case Else
                            load_Option1(True)
                    End Select

                Case BelmemexTestTypes.voltagedrop, BelmemexTestTypes.psvoltagedropanalysis, BelmemexTestTypes.servovd
                    CT = atd.inrush.CurrentTransformer
                    ' The inrush previous values are stored before the fields are reloaded below.
                    ' PT still holds whatever an earlier call left in it at this point.
                    atd.inrush.PreviousPotentialTransformer = PT
                    atd.inrush.PreviousCurrentTransformer = CT
                    ProbeSetting = atd.inrush.ProbeSetting
                    Channel = atd.inrush.SelectedChannel
                    PhaseConfiguration = atd.inrush.PhaseConfiguration
                    PhaseConfigAngle = atd.inrush.PhaseAngle
                    PhaseMissing = atd.inrush.MissingCurrents


                    ' These three calls run again in both branches below, with the same arguments
                    ' as here.
                    load_txtCurrentTrans(False)
                    load_txtPotentialTrans(True)
                    load_cboProbeSetting(False)

                    'Show either three channel or six channel actions
                    If atd.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.ThreeChannel Then
                        load_txtCurrentTrans(False)
                        load_txtPotentialTrans(True)
                        load_cboProbeSetting(False)
                        load_cboSwapSignal(True)
                        load_cboInvertSignal(True)
                        load_PhaseConfig(True)
                        load_PhaseSequence(True)
                        load_cboPhase(True)
                        load_Option1(True)
                    Else
                        PT = atd.inrush.PotentialTransformer
                        atd.inrush.PreviousPotentialTransformer = PT
                        load_txtCurrentTrans(False)
                        load_txtPotentialTrans(False)
                        load_cboProbeSetting(False)
                        load_cboSwapSignal(True)
                        load_cboInvertSignal(True)
                        load_PhaseConfig(True)
                        load_PhaseSequence(True)
                        load_cboPhase(True)
                        load_Option1(True)

                    End If


                Case BelmemexTestTypes.PDpeaks, BelmemexTestTypes.temprisetest  ' Pdpeaks and temp rise test
                    CT = atd.power.CurrentTransformer
                    PT = atd.power.PotentialTransformer
                    ProbeSetting = atd.power.ProbeSetting
                    PhaseConfiguration = atd.power.PhaseConfiguration
                    PhaseConfigAngle = atd.power.PhaseAngle
                    PhaseMissing = atd.power.MissingCurrents
                    PhaseRotationSeq = atd.power.PhaseRotationSeq

                    load_cboSwapSignal(False)
                    load_cboInvertSignal(False)
                    load_txtCurrentTrans(False)
                    load_txtPotentialTrans(False)
                    load_cboProbeSetting(False)
                    load_PhaseConfig(False)
                    load_PhaseSequence(False)
                    load_cboPhase(True)
                    ' isLoaded is set here so updatePhaseConfigItems sizes the phase-configuration
                    ' panel now. As a side effect, the form is not shrunk after the Select for
                    ' these two test types.
                    isLoaded = True
                    updatePhaseConfigItems()
                    load_Option1(True)

                Case BelmemexTestTypes.autocap ' Automatic Capacitance test no channel for pfbal
                    CT = atd.power.CurrentTransformer
                    PT = atd.power.PotentialTransformer
                    ProbeSetting = atd.power.ProbeSetting

                    load_txtCurrentTrans(False)
                    load_txtPotentialTrans(False)
                    load_cboProbeSetting(False)
                    load_cboSwapSignal(False)
                    load_cboInvertSignal(True)
                    load_PhaseConfig(True)
                    load_PhaseSequence(True)
                    load_cboPhase(True)
                    load_Option1(True)
                ' Takes its values from RotEval, as rotor hole evaluation does, but leaves the
                ' potential-transformer panel hidden.
                Case BelmemexTestTypes.backendrotor
                    CT = atd.RotEval.CurrentTransformer
                    ProbeSetting = atd.RotEval.ProbeSetting
                    load_txtCurrentTrans(False)
                    load_txtPotentialTrans(True)
                    load_cboProbeSetting(False)
                    load_cboSwapSignal(True)
                    load_cboInvertSignal(True)
                    load_PhaseConfig(True)
                    load_PhaseSequence(True)
                    load_cboPhase(True)
                    load_Option1(True)

            End Select
            'If the load is not complete then hide the hidden panels and resize the form.
            If Not isLoaded Then
                Dim hiddenPanelsHeight As Integer = 0
                MainPanelListUpperBound = MainPanelList.GetUpperBound(0)
                For index = 0 To MainPanelListUpperBound
                    If Not MainPanelList(index).Enabled Then
                        hiddenPanelsHeight += MainPanelList(index).Height
                    End If
                Next
                Me.Height -= hiddenPanelsHeight
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the swap list for the current test type. It then forces the selection, and
    ''' atd.com.PhaseSwapSignalIndex, back to index 0, so each reload clears a stored swap.
    ''' </summary>
    Private Sub load_cboSwapSignal(Optional ByVal disablePanel As Boolean = False)
        If disablePanel Then
            PanelSwapSignal.Enabled = False
            PanelSwapSignal.Visible = False
        End If
        cboSwapSignal.Items.Clear()
        cboSwapSignal.Items.Add("None")
        Select Case atd.com.m_TestTypeId
            ' The saved value is the position in this list. For these types, for example, index 4
            ' is V1 and V2. For autocap, index 1 is the only swap.
            Case BelmemexTestTypes.voltagedrop, BelmemexTestTypes.PDpeaks, BelmemexTestTypes.temprisetest '12,13,21
                cboSwapSignal.Items.Add(MultiLang.Translate("I1 and I2"))
                cboSwapSignal.Items.Add(MultiLang.Translate("I2 and I3"))
                cboSwapSignal.Items.Add(MultiLang.Translate("I1 and I3"))
                cboSwapSignal.Items.Add(MultiLang.Translate("V1 and V2"))
                cboSwapSignal.Items.Add(MultiLang.Translate("V2 and V3"))
                cboSwapSignal.Items.Add(MultiLang.Translate("V1 and V3"))
            Case BelmemexTestTypes.autocap '19
                cboSwapSignal.Items.Add(MultiLang.Translate("I1 and I2"))
            Case Else  'all other test types
                cboSwapSignal.Items.Add(MultiLang.Translate("I1 and I2"))
                cboSwapSignal.Items.Add(MultiLang.Translate("I2 and I3"))
                cboSwapSignal.Items.Add(MultiLang.Translate("I1 and I3"))

        End Select
        cboSwapSignal.SelectedIndex = 0
        atd.com.PhaseSwapSignalIndex = 0
    End Sub
    ''' <summary>
    ''' Works like load_cboSwapSignal: the position in the list is the stored value. Each reload
    ''' selects None and sets atd.com.PhaseInvertSignalIndex to 0.
    ''' </summary>
    Private Sub load_cboInvertSignal(Optional ByVal disablePanel As Boolean = False)
        If disablePanel Then
            PanelInvertSignal.Enabled = False
            PanelInvertSignal.Visible = False
        End If
        cboInvertSignal.Items.Clear()
        cboInvertSignal.Items.Add(MultiLang.Translate("None"))
        Select Case atd.com.m_TestTypeId
            Case BelmemexTestTypes.autocap '19
                ' autocap offers four entries, so "1 and 2" is index 3 here, while it is index 4
                ' in the longer list below.
                cboInvertSignal.Items.Add(MultiLang.Translate("1"))
                cboInvertSignal.Items.Add(MultiLang.Translate("2"))
                cboInvertSignal.Items.Add(MultiLang.Translate("1 and 2"))
            Case Else  '12, 13, 14, 21, 22, 20, 24
                cboInvertSignal.Items.Add(MultiLang.Translate("1"))
                cboInvertSignal.Items.Add(MultiLang.Translate("2"))
                cboInvertSignal.Items.Add(MultiLang.Translate("3"))
                cboInvertSignal.Items.Add(MultiLang.Translate("1 and 2"))
                cboInvertSignal.Items.Add(MultiLang.Translate("2 and 3"))
                cboInvertSignal.Items.Add(MultiLang.Translate("1 and 3"))
                cboInvertSignal.Items.Add(MultiLang.Translate("All"))
        End Select
        cboInvertSignal.SelectedIndex = 0
        atd.com.PhaseInvertSignalIndex = 0
    End Sub
    ''' <summary>
    ''' Only asset types 1 to 4 get phase entries. For any other asset type the list stays empty and
    ''' nothing is selected.
    ''' </summary>
    Private Sub load_cboPhase(Optional ByVal disablePanel As Boolean = False)
        If disablePanel Then
            PanelPhase.Enabled = False
            PanelPhase.Visible = False
        End If
        cboInRushPhase.Items.Clear()

        Select Case atd.com.m_AssetTypeID
            Case 1, 2, 3 '1 gen 2 Motor, 3 other
                cboInRushPhase.Items.Add(MultiLang.Translate("I1"))
                cboInRushPhase.Items.Add(MultiLang.Translate("I2"))
                cboInRushPhase.Items.Add(MultiLang.Translate("I3"))
            Case 4 '4 turb
                cboInRushPhase.Items.Add(MultiLang.Translate("I1"))

        End Select

        ' Example: Channel 2 with three entries selects I3. Channel 1 on a type 4 asset, which has
        ' one entry, leaves the selection unchanged.
        If Channel < cboInRushPhase.Items.Count And cboInRushPhase.Items.Count > 0 Then
            cboInRushPhase.SelectedIndex = Channel 'Channel start with index 1
        End If
    End Sub
    Private Sub load_txtCurrentTrans(Optional ByVal disablePanel As Boolean = False)
        If disablePanel Then
            PanelCurrentTrans.Enabled = False
            PanelCurrentTrans.Visible = False
        End If
        ' The Single is converted to text in the current culture. getChangesAndUpdate parses it
        ' back with Single.Parse, which also uses the current culture.
        txtCurrentTransformerScale.Text = CT
    End Sub
    Private Sub load_txtPotentialTrans(Optional ByVal disablePanel As Boolean = False)
        ' Unlike the other load_ methods, this one sets the panel state both ways, so passing
        ' False also shows the panel.
        PanelPotentialTrans.Enabled = Not disablePanel
        PanelPotentialTrans.Visible = Not disablePanel

        txtPotentialTransformerScale.Text = PT
    End Sub
    Private Sub load_cboProbeSetting(Optional ByVal disablePanel As Boolean = False)

        ' In online mode the probe panel is never hidden or disabled here. It keeps the state set
        ' by the loop at the start of SelectDisplayInformation.
        If Not (atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.OnLine) Then  'Don't disablePanel
            PanelProbeSetting.Enabled = Not disablePanel
            PanelProbeSetting.Visible = Not disablePanel
        End If
        cboProbeSetting.Items.Clear()
        SetProbeLabelAndCombo(cboProbeSetting, lblProbeSetting)
    End Sub
    ''' <summary>
    ''' message defaults to an empty string, so the check box has no caption unless a caller passes
    ''' one. Its check state always follows atd.com.defOption1Selected.
    ''' </summary>
    Private Sub load_Option1(Optional ByVal disableOption As Boolean = False, Optional ByVal message As String = "")

        Try

            If disableOption Then
                Option1.Enabled = False
                Option1.Visible = False

            End If
            Option1.Text = message
            If atd.com.defOption1Selected Then
                Option1.CheckState = CheckState.Checked
            Else
                Option1.CheckState = CheckState.Unchecked

            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try

    End Sub
    ''' <summary>
    ''' Fills the probe combo with a default "No Probe Selected" item, then one item per test probe
    ''' that has matching data in the probe XML file. It selects the item whose probe_id equals
    ''' atd.com.defProbeSetting. It returns True only when the list is built. The Exit Try paths
    ''' fall through to the end and return False, leaving the combo empty.
    ''' </summary>
    Private Function SetProbeLabelAndCombo(ByRef cbo As ComboBox, ByRef lbl As Label) As Boolean
        'Linear Encoder vs Probe Setting (page 1) -- this is probe out dialog

        Dim index As Short

        Try

            Dim defItemIndex As Short = atd.com.defProbeSetting

            lbl.Text = ""
            cbo.Items.Clear()
            cbo.Text = ""
            'do not show the extra control
            cbo.DisplayMember = "Text"
            Dim cboItemToSelectIndex As Short = -1
            ' No probe-panel row for this section and test type means no label and no items.
            Dim probePanelDataRows() As DataRow = dsTestSetup.Tables("q_belmemex_ts_probe").Select(SectAndType_sql)
            If probePanelDataRows.Length = 0 Then Exit Try
            lbl.Text = MultiLang.Translate("Probe Settings")
            cbo.DropDownStyle = ComboBoxStyle.DropDownList
            Dim dataRows() As DataRow
            Dim metaDataRows() As DataRow
            Dim CurrentCalMetaDataRows() As DataRow
            Dim ProbeFound As Boolean
            Dim isPSeries As Boolean = DataTechType.IsPSeries(atd.com, UI)
            Dim probeDataSet As New DataSet

            ' P-series setups check calibration data in EmaxCal.xml. Other setups check only that
            ' a Probe_Output row exists in emaxprb.xml. A missing or unreadable file shows a
            ' message and returns False.
            If Not isPSeries Then
                Try
                    probeDataSet.ReadXml(IO.Path.Combine(Me.assemblyLocation, "emaxprb.xml")) ' Read column schema from XML
                Catch ex As Exception
                    MsgBox(MultiLang.Translate("Invalid or missing EmaxPrb.XML File. Verify that the file exists and is in the correct directory. If you have added the EmaxPrb.XML file after MCEGold was already running, please restart MCEGold."), MsgBoxStyle.Critical, MultiLang.Translate("Emax Test Selection"))
                    Return False
                End Try
            Else
                Try
                    probeDataSet.ReadXml(IO.Path.Combine(Me.assemblyLocation, "EmaxCal.xml")) ' Read column schema from XML
                Catch ex As Exception
                    MsgBox(MultiLang.Translate("Invalid or missing EmaxCal.XML File. Verify that the file exists and is in the correct directory. If you have added the EmaxCal.XML file after MCEGold was already running, please restart MCEGold."), MsgBoxStyle.Critical, MultiLang.Translate("Emax Test Selection"))
                    Return False
                End Try
            End If
            dataRows = dsTestSetup.Tables("q_belmemex_test_probe").Select()

            If dataRows.Length = 0 Then Exit Try

            Dim cboitemIndex As Integer = 0

            Dim defItem As New ComboBox
            defItem.Text = MultiLang.Translate("No Probe Selected")  'preserved settings
            ' The default item's tag holds two Nothing entries. getChangesAndUpdate sees Tag(1) as
            ' Nothing and maps it to ProbeSetting 0, so choosing it keeps the stored probe.
            Dim defTag As New ArrayList
            defTag.Add(Nothing)
            defTag.Add(Nothing)
            defItem.Tag = defTag
            cbo.Items.Add(defItem)
            ' Selects the default item unless a probe matching the default id is added below.
            cboItemToSelectIndex = cboitemIndex
            cboitemIndex = 1
            For index = 0 To dataRows.GetUpperBound(0)

                If isPSeries Then

                    ' The rows are sorted newest first by DAT_DATE_TIME, so index 0 below is the
                    ' latest calibration for this probe.
                    metaDataRows = probeDataSet.Tables("Power_Cal").Select("INT_PROBE_INDEX ='" & dataRows(index)("probe_id") & "'", "DAT_DATE_TIME DESC")
                    CurrentCalMetaDataRows = probeDataSet.Tables("Current_Cal").Select("INT_PROBE_INDEX ='" & dataRows(index)("probe_id") & "'", "DAT_DATE_TIME DESC")
                    ProbeFound = False
                    ' The calibration values are parsed with the invariant culture, so a stored
                    ' 1.5 reads the same on any locale. Text that does not parse raises an
                    ' exception that reaches the outer Catch, which displays it and rethrows it.
                    Dim apd As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture

                    'Test Type Filter
                    'Make sure the probe has valid calibration data
                    Select Case atd.com.m_TestTypeId

                        ' These test types need both the newest power and the newest current
                        ' calibration, with all six A, B and C values above zero.
                        Case BelmemexTestTypes.powerquality, BelmemexTestTypes.torqueanalysis  '16, 18
                            If metaDataRows.Length > 0 And CurrentCalMetaDataRows.Length > 0 Then
                                ' Example: if the newest Power_Cal row has A=1.2, B=0, C=0.8, then
                                ' B<=0 makes the whole Or expression true, so the probe is
                                ' skipped.
                                If Not (Single.Parse(metaDataRows(0)("SGL_CAL_A"), apd) <= 0 Or Single.Parse(metaDataRows(0)("SGL_CAL_B"), apd) <= 0 Or Single.Parse(metaDataRows(0)("SGL_CAL_C"), apd) <= 0 Or Single.Parse(CurrentCalMetaDataRows(0)("SGL_CAL_A"), apd) <= 0 Or Single.Parse(CurrentCalMetaDataRows(0)("SGL_CAL_B"), apd) <= 0 Or Single.Parse(CurrentCalMetaDataRows(0)("SGL_CAL_C"), apd) <= 0) Then
                                    ProbeFound = True
                                End If
                            End If

                        ' These test types check only the newest Power_Cal A, B and C values. All
                        ' other test types check only Current_Cal.
                        Case BelmemexTestTypes.PDpeaks, BelmemexTestTypes.autocap, BelmemexTestTypes.temprisetest   '13,19,21

                            If metaDataRows.Length > 0 Then
                                If Not (Single.Parse(metaDataRows(0)("SGL_CAL_A"), apd) <= 0 Or Single.Parse(metaDataRows(0)("SGL_CAL_B"), apd) <= 0 Or Single.Parse(metaDataRows(0)("SGL_CAL_C"), apd) <= 0) Then
                                    ProbeFound = True
                                End If
                            End If

                        Case Else
                            If CurrentCalMetaDataRows.Length > 0 Then
                                If Not (Single.Parse(CurrentCalMetaDataRows(0)("SGL_CAL_A"), apd) <= 0 Or Single.Parse(CurrentCalMetaDataRows(0)("SGL_CAL_B"), apd) <= 0 Or Single.Parse(CurrentCalMetaDataRows(0)("SGL_CAL_C"), apd) <= 0) Then
                                    ProbeFound = True
                                End If
                            End If

                    End Select


                Else

                    metaDataRows = probeDataSet.Tables("Probe_Output").Select("INT_PROBE_INDEX ='" & dataRows(index)("probe_id") & "'")
                    ProbeFound = False
                    If metaDataRows.Length > 0 Then ProbeFound = True

                End If

                If ProbeFound Then

                    Dim newItem As New ComboBox
                    newItem.Text = dataRows(index)("probe_name")
                    Dim tag As New ArrayList()
                    ' Tag(0) is the probe-panel row and Tag(1) is this probe's test row.
                    ' getChangesAndUpdate reads probe_id from Tag(1).
                    tag.Add(probePanelDataRows(0))
                    tag.Add(dataRows(index))
                    newItem.Tag = tag
                    cbo.Items.Add(newItem)
                    ' cboitemIndex counts only the added items. Example: if the default-id probe
                    ' is the second accepted one, it sits at combo index 2, after the default item
                    ' at 0.
                    If CStr(dataRows(index)("probe_id")) = defItemIndex Then cboItemToSelectIndex = cboitemIndex
                    cboitemIndex = cboitemIndex + 1
                End If
            Next

            cbo.SelectedIndex = cboItemToSelectIndex

            probePanelDataRows = Nothing
            dataRows = Nothing

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        Finally
        End Try
    End Function
    ''' <summary>
    ''' The phase-configuration combo is enabled only if its list was built. The angle and
    ''' missing-current combos are filled from the ids passed here, and their results are not used.
    ''' </summary>
    Private Sub load_PhaseConfig(Optional ByVal disablePanel As Boolean = False)
        If disablePanel Then
            PanelPhaseConfig.Enabled = False
            PanelPhaseConfig.Visible = False
        End If
        ' PhaseConfiguration is passed as the starting value. Because the parameter is a String,
        ' it is converted to text and matched against ts_list_value.
        cboPhaseConfig.Enabled = SetLabelAndCombo(cboPhaseConfig, lblPhaseConfiguration, "8", PhaseConfiguration)
        SetLabelAndCombo(cboPhaseConfigAngle, lblPhaseConfigAngle, "21", PhaseConfigAngle)
        SetLabelAndCombo(cboMissing, lblMissing, "12", PhaseMissing)

    End Sub
    Private Sub load_PhaseSequence(Optional ByVal disablePanel As Boolean = False)
        If disablePanel Then
            PanelPhaseSequence.Enabled = False
            PanelPhaseSequence.Visible = False
        End If
        ' The direction combo is disabled when no setup row or list exists for its id.
        cboPhaseDirection.Enabled = SetLabelAndCombo(cboPhaseDirection, lblPhaseSeqDirection, "9", PhaseRotationSeq)

    End Sub
    ''' <summary>
    ''' One handler serves all these combos. A selection change, including those caused by
    ''' reloading, enables Apply when rights allow.
    ''' </summary>
    Private Sub cboSwapSignal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSwapSignal.SelectedIndexChanged, cboInvertSignal.SelectedIndexChanged, cboProbeSetting.SelectedIndexChanged, cboInRushPhase.SelectedIndexChanged, cboPhaseDirection.SelectedIndexChanged, cboPhaseConfigAngle.SelectedIndexChanged, cboMissing.SelectedIndexChanged
        EnableApplyBasedOnRights()


    End Sub
    ''' <summary>
    ''' A change of phase configuration also resizes its panel for the chosen wiring before enabling
    ''' Apply.
    ''' </summary>
    Private Sub cboPhaseConfig_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPhaseConfig.SelectedIndexChanged
        updatePhaseConfigItems()
        EnableApplyBasedOnRights()
    End Sub
    ''' <summary>
    ''' Shows the line-to-neutral options and sets the panel height for list item 22 (88) or 23
    ''' (62). Any other item leaves both unchanged.
    ''' </summary>
    Private Sub updatePhaseConfigItems()
        If Not isLoaded Then Exit Sub
        If cboPhaseConfig.SelectedItem Is Nothing Then Exit Sub
        ' Reads ts_list_item_id from Tag(1), the list-value row that SetLabelAndCombo stored on
        ' each item.
        Select Case CInt(cboPhaseConfig.SelectedItem.tag(1).item("ts_list_item_id"))
            Case 22 'ts_list_value = 3, "3 wire to Line to Neutral Delta Pt's connected LN-LL"
                PanelLnToNOptions.Visible = True
                PanelPhaseConfig.Height = 88

            Case 23 '4 'ts_list_value = 4, "4 wire to Line to Neutral Wye Pt's LN-LL"
                PanelLnToNOptions.Visible = False
                PanelPhaseConfig.Height = 62
        End Select
    End Sub
    Private Sub cmdApply_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.EnabledChanged
        ' isModified follows the button, so any path that enables or disables Apply updates it.
        isModified = cmdApply.Enabled
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        getChangesAndUpdate()
        ' Runs after getChangesAndUpdate. That call reloads the controls, and the reload can raise
        ' TextChanged and enable Apply again.
        cmdApply.Enabled = False
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        getChangesAndUpdate()
        Me.Close()

    End Sub
    ''' <summary>
    ''' Reads the controls into the private fields for the current test type, then hands them to
    ''' update_activeTestData. If anything was stored, it notifies o, clears the flag and
    ''' recalculates the defaults, then reloads the controls. Any exception is displayed and stops
    ''' the update before later steps run.
    ''' </summary>
    Private Sub getChangesAndUpdate()
        Try
            Try
                ' If no probe item is selected, the exception is swallowed and ProbeSetting keeps
                ' the value SelectDisplayInformation loaded.
                If cboProbeSetting.SelectedItem.Tag(1) Is Nothing Then
                    ProbeSetting = 0
                Else
                    ProbeSetting = cboProbeSetting.SelectedItem.Tag(1)("probe_id")
                End If
            Catch ex1 As Exception
                'probeSetting probably is null
            End Try

            ' CT is parsed before any test-type branch. Text that does not parse therefore aborts
            ' the whole update before atd is touched.
            CT = Single.Parse(txtCurrentTransformerScale.Text.Trim)

            Select Case atd.com.m_TestTypeId

                Case BelmemexTestTypes.SFrotPreAnal, BelmemexTestTypes.rotoreccen, BelmemexTestTypes.rotorholeeval, BelmemexTestTypes.backendrotor '10,11,14,20
                    PhaseSwapSignalIndex = cboSwapSignal.SelectedIndex
                    PhaseInvertSignalIndex = cboInvertSignal.SelectedIndex

                Case BelmemexTestTypes.voltagedrop, BelmemexTestTypes.psvoltagedropanalysis, BelmemexTestTypes.servovd  '12,22,24
                    ' Three-channel captures take only CT and the probe from the controls. The
                    ' other values keep what SelectDisplayInformation loaded.
                    If atd.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.SixChannel Then
                        PT = CSng(txtPotentialTransformerScale.Text.Trim)
                        PhaseSwapSignalIndex = cboSwapSignal.SelectedIndex
                        PhaseSwapSignalIndex = cboSwapSignal.SelectedIndex
                        PhaseInvertSignalIndex = cboInvertSignal.SelectedIndex
                        PhaseConfiguration = GetPhaseConfig()
                        ' The angle is the ts_list_value stored in the selected item's list row.
                        ' Nothing selected raises an exception, which is caught below.
                        PhaseConfigAngle = cboPhaseConfigAngle.SelectedItem.Tag(1)("ts_list_value")
                        PhaseMissing = GetMissingPhase()
                    End If

                Case BelmemexTestTypes.PDpeaks, BelmemexTestTypes.temprisetest '13,21
                    PhaseSwapSignalIndex = cboSwapSignal.SelectedIndex
                    PhaseInvertSignalIndex = cboInvertSignal.SelectedIndex
                    PhaseConfiguration = GetPhaseConfig()
                    PhaseConfigAngle = cboPhaseConfigAngle.SelectedItem.Tag(1)("ts_list_value")
                    PhaseMissing = GetMissingPhase()
                    PT = CSng(txtPotentialTransformerScale.Text.Trim)
                    PhaseRotationSeq = cboPhaseDirection.SelectedItem.Tag(1)("ts_list_value")
                Case BelmemexTestTypes.demodulation
                    ' The option is written straight into atd.com here, not staged in a field like
                    ' the other values.
                    If Option1.CheckState = CheckState.Checked Then
                        atd.com.defOption1Selected = True
                    Else
                        atd.com.defOption1Selected = False
                    End If
                Case BelmemexTestTypes.autocap ' Automatic Capacitance

                    PhaseSwapSignalIndex = cboSwapSignal.SelectedIndex
                    PT = CSng(txtPotentialTransformerScale.Text.Trim)


            End Select

            ' Must run before the changeApplied check, because it is what sets the flag.
            update_activeTestData()
            If changeApplied Then
                o.CorrectDisplayUpdated()
                changeApplied = False
                ' Runs only when a value actually changed, so an Apply without edits does not
                ' recalculate.
                EmaxCalculations.SetDefaultValues(atd)

            End If
            ' Reloading also resets the swap and invert combos and their atd.com indices to 0, as
            ' load_cboSwapSignal and load_cboInvertSignal do.
            SelectDisplayInformation()

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Function GetPhaseConfig() As Integer

        Dim cbo As ComboBox

        Try

            cbo = cboPhaseConfig
            ' Also updates the PhaseConfiguration field as a side effect. The caller assigns the
            ' same value again.
            PhaseConfiguration = cbo.SelectedItem.Tag(1)("ts_list_value")
            Return PhaseConfiguration

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Private Function GetMissingPhase() As Integer

        Dim PhaseCurrent As ComboBox = cboMissing
        ' The missing-current value is the combo position, not a ts_list_value. Example: selecting
        ' the third entry stores 2.
        PhaseMissing = PhaseCurrent.SelectedIndex
        Return PhaseMissing


    End Function
    ''' <summary>
    ''' Compares each staged field with the stored test-type value and writes only the differences,
    ''' raising changeApplied for each. Test types without a Case here, or values not listed for
    ''' their type, are never written.
    ''' </summary>
    Private Sub update_activeTestData()

        'check if there is changes to save
        Select Case atd.com.m_TestTypeId

            Case BelmemexTestTypes.rotorholeeval, BelmemexTestTypes.backendrotor  '14, 20
                If atd.com.PhaseSwapSignalIndex <> PhaseSwapSignalIndex Then changeApplied = True : atd.com.PhaseSwapSignalIndex = PhaseSwapSignalIndex
                If atd.com.PhaseInvertSignalIndex <> PhaseInvertSignalIndex Then changeApplied = True : atd.com.PhaseInvertSignalIndex = PhaseInvertSignalIndex

                If atd.RotEval.CurrentTransformer <> CT Then changeApplied = True : atd.RotEval.CurrentTransformer = CT
                ' A ProbeSetting of 0 is never stored, so the default "No Probe Selected" item
                ' leaves the stored probe unchanged.
                If atd.RotEval.ProbeSetting <> ProbeSetting And ProbeSetting <> 0 Then changeApplied = True : atd.RotEval.ProbeSetting = ProbeSetting


            Case BelmemexTestTypes.rotoreccen   '11
                If atd.com.PhaseSwapSignalIndex <> PhaseSwapSignalIndex Then changeApplied = True : atd.com.PhaseSwapSignalIndex = PhaseSwapSignalIndex
                If atd.com.PhaseInvertSignalIndex <> PhaseInvertSignalIndex Then changeApplied = True : atd.com.PhaseInvertSignalIndex = PhaseInvertSignalIndex

                If atd.eccen.CurrentTransformer <> CT Then changeApplied = True : atd.eccen.CurrentTransformer = CT
                If atd.eccen.ProbeSetting <> ProbeSetting And ProbeSetting <> 0 Then changeApplied = True : atd.eccen.ProbeSetting = ProbeSetting

            Case BelmemexTestTypes.voltagedrop, BelmemexTestTypes.psvoltagedropanalysis, BelmemexTestTypes.servovd '12, 22,24
                If atd.inrush.CurrentTransformer <> CT Then changeApplied = True : atd.inrush.CurrentTransformer = CT
                If atd.inrush.PotentialTransformer <> PT Then changeApplied = True : atd.inrush.PotentialTransformer = PT
                If atd.inrush.ProbeSetting <> ProbeSetting And ProbeSetting <> 0 Then changeApplied = True : atd.inrush.ProbeSetting = ProbeSetting
                ' Swap, invert and phase values are compared only for six-channel captures,
                ' matching what getChangesAndUpdate reads.
                If atd.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.SixChannel Then
                    If atd.com.PhaseSwapSignalIndex <> PhaseSwapSignalIndex Then changeApplied = True : atd.com.PhaseSwapSignalIndex = PhaseSwapSignalIndex
                    If atd.com.PhaseInvertSignalIndex <> PhaseInvertSignalIndex Then changeApplied = True : atd.com.PhaseInvertSignalIndex = PhaseInvertSignalIndex

                    If atd.inrush.PhaseConfiguration <> PhaseConfiguration Then changeApplied = True : atd.inrush.PhaseConfiguration = PhaseConfiguration
                    If atd.inrush.PhaseAngle <> PhaseConfigAngle Then changeApplied = True : atd.inrush.PhaseAngle = PhaseConfigAngle
                    If atd.inrush.MissingCurrents <> PhaseMissing Then changeApplied = True : atd.inrush.MissingCurrents = PhaseMissing
                End If


            Case BelmemexTestTypes.PDpeaks, BelmemexTestTypes.autocap, BelmemexTestTypes.temprisetest '13, 19, 21
                If atd.com.PhaseSwapSignalIndex <> PhaseSwapSignalIndex Then changeApplied = True : atd.com.PhaseSwapSignalIndex = PhaseSwapSignalIndex
                If atd.com.PhaseInvertSignalIndex <> PhaseInvertSignalIndex Then changeApplied = True : atd.com.PhaseInvertSignalIndex = PhaseInvertSignalIndex

                If atd.power.CurrentTransformer <> CT Then changeApplied = True : atd.power.CurrentTransformer = CT
                If atd.power.PotentialTransformer <> PT Then changeApplied = True : atd.power.PotentialTransformer = PT
                If atd.power.ProbeSetting <> ProbeSetting And ProbeSetting <> 0 Then changeApplied = True : atd.power.ProbeSetting = ProbeSetting
                If atd.power.PhaseConfiguration <> PhaseConfiguration Then changeApplied = True : atd.power.PhaseConfiguration = PhaseConfiguration
                If atd.power.PhaseAngle <> PhaseConfigAngle Then changeApplied = True : atd.power.PhaseAngle = PhaseConfigAngle
                If atd.power.MissingCurrents <> PhaseMissing Then changeApplied = True : atd.power.MissingCurrents = PhaseMissing
                If atd.power.PhaseRotationSeq <> PhaseRotationSeq Then changeApplied = True : atd.power.PhaseRotationSeq = PhaseRotationSeq

            Case BelmemexTestTypes.demodulation '15
                If atd.demod.CurrentTransformer <> CT Then changeApplied = True : atd.demod.CurrentTransformer = CT
                If atd.demod.ProbeSetting <> ProbeSetting And ProbeSetting <> 0 Then changeApplied = True : atd.demod.ProbeSetting = ProbeSetting
                ' Raises changeApplied whenever the option is checked, even if it was already
                ' checked before, so each Apply with it checked recalculates.
                If atd.com.defOption1Selected Then changeApplied = True
        End Select
    End Sub


    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        resetToDefValues()
        ' resetToDefValues reloads the controls, which can raise TextChanged. Disabling Apply
        ' afterwards leaves the dialog unmodified.
        cmdApply.Enabled = False
    End Sub
    ''' <summary>
    ''' Writes the atd.com defaults into the current test type's data, notifies o, and reloads the
    ''' controls. Test types without a Case still notify o and reload.
    ''' </summary>
    Private Sub resetToDefValues()
        'restore default values
        'then reload values into controls
        Select Case atd.com.m_TestTypeId

            Case BelmemexTestTypes.rotorholeeval, BelmemexTestTypes.backendrotor '14
                atd.RotEval.CurrentTransformer = atd.com.defCurrentTransScale
                atd.RotEval.ProbeSetting = atd.com.defProbeSetting
                ' The test data gets a Clone of the default raw data, not the default object
                ' itself.
                atd.RotEval.rawData = atd.com.defRawData.Clone
                atd.RotEval.CurrentScaleFactorA = atd.com.defCSFactorA
                atd.RotEval.CurrentScaleFactorB = atd.com.defCSFactorB
                atd.RotEval.CurrentScaleFactorC = atd.com.defCSFactorC


            Case BelmemexTestTypes.demodulation '15
                atd.demod.CurrentTransformer = atd.com.defCurrentTransScale
                atd.demod.ProbeSetting = atd.com.defProbeSetting

                ' Only scale factor A is reset for demodulation. B and C keep their current
                ' values.
                atd.demod.CurrentScaleFactorA = atd.com.defCSFactorA


            Case BelmemexTestTypes.rotoreccen '11
                atd.eccen.CurrentTransformer = atd.com.defCurrentTransScale
                atd.eccen.ProbeSetting = atd.com.defProbeSetting
                atd.eccen.rawData = atd.com.defRawData.Clone
                atd.eccen.CurrentScaleFactorA = atd.com.defCSFactorA
                atd.eccen.CurrentScaleFactorB = atd.com.defCSFactorB
                atd.eccen.CurrentScaleFactorC = atd.com.defCSFactorC

            Case BelmemexTestTypes.voltagedrop, BelmemexTestTypes.psvoltagedropanalysis, BelmemexTestTypes.servovd '12, 22, 24
                atd.inrush.CurrentTransformer = atd.com.defCurrentTransScale
                atd.inrush.ProbeSetting = atd.com.defProbeSetting
                atd.inrush.Channel = atd.com.defChannel
                atd.inrush.SelectedChannel = atd.com.defChannel
                atd.inrush.RMSData = atd.com.defRawData.Clone
                ' Six-channel captures also restore their six-channel raw data from
                ' OriginalRawData.
                If atd.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.SixChannel Then
                    atd.inrush.SixChannelRawData = atd.inrush.OriginalRawData.Clone
                End If

                atd.inrush.CurrentScaleFactorA = atd.com.defCSFactorA
                atd.inrush.CurrentScaleFactorB = atd.com.defCSFactorB
                atd.inrush.CurrentScaleFactorC = atd.com.defCSFactorC

                atd.inrush.VoltageScaleFactorA = atd.com.defVSFactorA
                atd.inrush.VoltageScaleFactorB = atd.com.defVSFactorB
                atd.inrush.VoltageScaleFactorC = atd.com.defVSFactorC
                If atd.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.SixChannel Then
                    ' A new reference object is built from UI to fetch the common active data
                    ' again after the reset.
                    Dim retriever As New ATDRetriever(ReferenceObjects.CreateReferenceObject(UI))
                    retriever.GetCommonActiveData(atd)
                End If

            Case BelmemexTestTypes.PDpeaks, BelmemexTestTypes.temprisetest '13 '21
                atd.power.CurrentTransformer = atd.com.defCurrentTransScale
                atd.power.PotentialTransformer = atd.com.defPotentialTransScale
                atd.power.ProbeSetting = atd.com.defProbeSetting
                atd.power.PhaseConfiguration = atd.com.defPhaseConfiguration
                atd.power.PhaseAngle = atd.com.defPhaseAngle
                atd.power.MissingCurrents = atd.com.defMissingCurrents
                atd.power.PhaseRotationSeq = atd.com.defPhaseRotationSeq
                ' The raw data is copied only when defaults exist; otherwise the current RawData
                ' stays.
                If atd.com.defRawData IsNot Nothing Then
                    atd.power.RawData = atd.com.defRawData.Clone
                End If
                atd.power.CurrentScaleFactorA = atd.com.defCSFactorA
                atd.power.CurrentScaleFactorB = atd.com.defCSFactorB
                atd.power.CurrentScaleFactorC = atd.com.defCSFactorC

                atd.power.VoltageScaleFactorA = atd.com.defVSFactorA
                atd.power.VoltageScaleFactorB = atd.com.defVSFactorB
                atd.power.VoltageScaleFactorC = atd.com.defVSFactorC

            ' autocap resets only the two scales and the probe. Phase and raw data are left as
            ' they are.
            Case BelmemexTestTypes.autocap '19

                atd.power.CurrentTransformer = atd.com.defCurrentTransScale
                atd.power.PotentialTransformer = atd.com.defPotentialTransScale
                atd.power.ProbeSetting = atd.com.defProbeSetting

        End Select

        ' o is notified on every reset, not only when a value changed. A reset before
        ' SetParentForm fails here.
        o.CorrectDisplayUpdated()
        SelectDisplayInformation()
    End Sub
    ''' <summary>
    ''' Fills a combo from the setup list identified by ts_nc_id for this section and test type. The
    ''' label comes from ts_point_name and the items from ts_list_values. It selects the item whose
    ''' ts_list_value text equals StartingValue. It returns True only when isShow is True and both
    ''' lookups find rows. The Exit Try paths, and isShow False, return False with an empty combo.
    ''' </summary>
    Private Function SetLabelAndCombo(ByRef cbo As ComboBox, ByRef lbl As Label, ByVal ts_nc_id As String, ByVal StartingValue As String _
                          , Optional ByVal isShow As Boolean = True) As Boolean
        Dim dataRows() As DataRow
        Dim index As Short

        Try
            lbl.Text = ""
            cbo.Items.Clear()
            cbo.Text = ""
            'do not show the extra control
            cbo.DisplayMember = "Text"
            ' Starts at 0, so when no list value matches StartingValue the first item is selected.
            Dim cboItemToSelectIndex As Short
            If isShow Then
                dataRows = dsTestSetup.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='" & ts_nc_id & "' AND " & SectAndType_sql)
                If dataRows.Length = 0 Then Exit Try

                lbl.Text = dataRows(0)("ts_point_name")

                Dim ts_list_id As String = dataRows(0)("ts_list_id")

                If IsDBNull(dataRows(0)("list_style")) Then
                    cbo.DropDownStyle = ComboBoxStyle.DropDownList
                Else

                    ' A stored list_style string is converted to the ComboBoxStyle enum. A value
                    ' that does not convert raises an exception, which is displayed and rethrown.
                    cbo.DropDownStyle = CStr(dataRows(0)("list_style"))
                End If
                Dim listDataRow() As DataRow

                listDataRow = dsTestSetup.Tables("q_belmemex_ts_list_values").Select("ts_list_id='" & ts_list_id & "'")
                If listDataRow.Length = 0 Then Exit Try

                For index = 0 To listDataRow.GetUpperBound(0)
                    Dim newItem As New ComboBox
                    newItem.Text = listDataRow(index)("ts_caption")
                    Dim tag As New ArrayList
                    ' Like the probe items, Tag(0) is the setup row and Tag(1) is the list-value
                    ' row. Callers read ts_list_value and ts_list_item_id from Tag(1).
                    tag.add(dataRows(0))
                    tag.add(listDataRow(index))
                    newItem.Tag = tag
                    newItem.Items.Add(newItem)
                    cbo.Items.Add(newItem)
                    ' Example: a StartingValue of "4" matching the list value of the second row
                    ' selects index 1.
                    If CStr(listDataRow(index)("ts_list_value")) = StartingValue Then cboItemToSelectIndex = index
                Next
                cbo.SelectedIndex = cboItemToSelectIndex

                dataRows = Nothing
                listDataRow = Nothing
                Return True
            End If
        Catch ex As Exception

            Debug.DisplayError(ex, "")
            Throw ex

        Finally


        End Try
    End Function
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' Returns whatever the parent's SaveTestData returns.
        Return parentSaveTestData.SaveTestData()
    End Function

    Private Sub txtPotentialTransformerScale_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPotentialTransformerScale.TextChanged
        ' Any edit of a scale box marks the dialog modified through cmdApply_EnabledChanged.
        cmdApply.Enabled = True
    End Sub

    Private Sub txtCurrentTransformerScale_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCurrentTransformerScale.TextChanged
        cmdApply.Enabled = True
    End Sub

End Class
