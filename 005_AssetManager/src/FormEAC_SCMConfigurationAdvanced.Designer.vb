Partial Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlSCMDescription_title = New System.Windows.Forms.Panel()
        Me.lblSCMDescription = New System.Windows.Forms.Label()
        Me.pnlHeader_scmSelection = New System.Windows.Forms.Panel()
        Me.lblSCMSelections = New System.Windows.Forms.Label()
        Me.pnlTrio_title = New System.Windows.Forms.Panel()
        Me.lblTrio = New System.Windows.Forms.Label()
        Me.pnlTrio_slot1 = New System.Windows.Forms.Panel()
        Me.pnlTrio_slot2 = New System.Windows.Forms.Panel()
        Me.lblTrio_slot2 = New System.Windows.Forms.Label()
        Me.pnlTrio_slot3 = New System.Windows.Forms.Panel()
        Me.lblTrio_slot3 = New System.Windows.Forms.Label()
        Me.pnlTrio_slot4 = New System.Windows.Forms.Panel()
        Me.lblTrio_slot4 = New System.Windows.Forms.Label()
        Me.pnlSCMDesc_slot2 = New System.Windows.Forms.Panel()
        Me.lblSCMDesc_slot2 = New System.Windows.Forms.Label()
        Me.pnlSCMDesc_slot1 = New System.Windows.Forms.Panel()
        Me.lblSCMDesc_Slot1 = New System.Windows.Forms.Label()
        Me.pnlHeader_slot1 = New System.Windows.Forms.Panel()
        Me.lblSlot1 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lblSCMType_slot4 = New System.Windows.Forms.Label()
        Me.pnlHeader_slot3 = New System.Windows.Forms.Panel()
        Me.lblSlot3 = New System.Windows.Forms.Label()
        Me.pnlSCMDesc_slot4 = New System.Windows.Forms.Panel()
        Me.lblSCMDesc_slot4 = New System.Windows.Forms.Label()
        Me.pnlHeader_slot4 = New System.Windows.Forms.Panel()
        Me.lblSlot4 = New System.Windows.Forms.Label()
        Me.pnlHeader_slot2 = New System.Windows.Forms.Panel()
        Me.lblSlot2 = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtBoxSensorInRating_slot1 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblSCMDesc_slot3 = New System.Windows.Forms.Label()
        Me.pnlComboSCMConfig_slot4 = New System.Windows.Forms.Panel()
        Me.lblSCMConfigurationPostText_slot4 = New System.Windows.Forms.Label()
        Me.comboSCMConfig_slot4 = New System.Windows.Forms.ComboBox()
        Me.lblSCMConfigurationPreText_slot4 = New System.Windows.Forms.Label()
        Me.pnlComboSCMConfig_slot3 = New System.Windows.Forms.Panel()
        Me.lblSCMConfigurationPostText_slot3 = New System.Windows.Forms.Label()
        Me.comboSCMConfig_slot3 = New System.Windows.Forms.ComboBox()
        Me.lblSCMConfigurationPreText_slot3 = New System.Windows.Forms.Label()
        Me.lblSCMConfigurationPreText_slot2 = New System.Windows.Forms.Label()
        Me.pnlComboSCMConfig_slot2 = New System.Windows.Forms.Panel()
        Me.lblSCMConfigurationPostText_slot2 = New System.Windows.Forms.Label()
        Me.comboSCMConfig_slot2 = New System.Windows.Forms.ComboBox()
        Me.pnlComboSCMConfig_slot1 = New System.Windows.Forms.Panel()
        Me.lblSCMConfigurationPostText_slot1 = New System.Windows.Forms.Label()
        Me.comboSCMConfig_slot1 = New System.Windows.Forms.ComboBox()
        Me.lblSCMConfigurationPreText_slot1 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblSCMConfiguration = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorOutRating_slot3 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorOutRating_slot3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorOutRating_slot4 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorOutRating_slot4 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorOutRating_slot2 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorOutRating_slot2 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorOutRating_slot1 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorOutRating_slot1 = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.lblSCMType_slot2 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.lblSCMType_slot3 = New System.Windows.Forms.Label()
        Me.pnlSCMDesc_slot3 = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblSensorIn_slot1 = New System.Windows.Forms.Label()
        Me.lblSensorIn_slot2 = New System.Windows.Forms.Label()
        Me.lblSensorIn_slot4 = New System.Windows.Forms.Label()
        Me.lblSensorIn_slot3 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtBoxSensorInRating_slot2 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseAngle_slot3 = New System.Windows.Forms.Panel()
        Me.comboPhaseAngle_slot3 = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.pnlComboMissingCurrent_slot4 = New System.Windows.Forms.Panel()
        Me.comboMissingCurrent_slot4 = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.comboPhaseConfig_slot1 = New System.Windows.Forms.ComboBox()
        Me.pnlComboMissingCurrent_slot1 = New System.Windows.Forms.Panel()
        Me.comboMissingCurrent_slot1 = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseSeq_slot3 = New System.Windows.Forms.Panel()
        Me.comboPhaseSeq_slot3 = New System.Windows.Forms.ComboBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseAngle_slot4 = New System.Windows.Forms.Panel()
        Me.comboPhaseAngle_slot4 = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseConfig_slot3 = New System.Windows.Forms.Panel()
        Me.comboPhaseConfig_slot3 = New System.Windows.Forms.ComboBox()
        Me.pnlTxtBoxSensorInRating_slot3 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorInRating_slot3 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseConfig_slot4 = New System.Windows.Forms.Panel()
        Me.comboPhaseConfig_slot4 = New System.Windows.Forms.ComboBox()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.pnlComboMissingCurrent_slot2 = New System.Windows.Forms.Panel()
        Me.comboMissingCurrent_slot2 = New System.Windows.Forms.ComboBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseSeq_slot4 = New System.Windows.Forms.Panel()
        Me.comboPhaseSeq_slot4 = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseAngle_slot2 = New System.Windows.Forms.Panel()
        Me.comboPhaseAngle_slot2 = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseAngle_slot1 = New System.Windows.Forms.Panel()
        Me.comboPhaseAngle_slot1 = New System.Windows.Forms.ComboBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseConfig_slot1 = New System.Windows.Forms.Panel()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseSeq_slot1 = New System.Windows.Forms.Panel()
        Me.comboPhaseSeq_slot1 = New System.Windows.Forms.ComboBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Panel44 = New System.Windows.Forms.Panel()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.pnlComboPhaseConfig_slot2 = New System.Windows.Forms.Panel()
        Me.comboPhaseConfig_slot2 = New System.Windows.Forms.ComboBox()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.pnlTxtBoxSensorInRating_slot1 = New System.Windows.Forms.Panel()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.pnlTxtBoxSensorInRating_slot4 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorInRating_slot4 = New System.Windows.Forms.TextBox()
        Me.pnlTxtBoxSensorInRating_slot2 = New System.Windows.Forms.Panel()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.pnlComboPhaseSeq_slot2 = New System.Windows.Forms.Panel()
        Me.comboPhaseSeq_slot2 = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.lblSCMType_title = New System.Windows.Forms.Label()
        Me.lblPercentage_slot2 = New System.Windows.Forms.Label()
        Me.Panel45 = New System.Windows.Forms.Panel()
        Me.lblPercentage_slot3 = New System.Windows.Forms.Label()
        Me.lblRatedCounts_slot4 = New System.Windows.Forms.Label()
        Me.Panel63 = New System.Windows.Forms.Panel()
        Me.lblFixedConversionFactor_slot1 = New System.Windows.Forms.Label()
        Me.lblCalculatedConversionFactor_slot1 = New System.Windows.Forms.Label()
        Me.Panel46 = New System.Windows.Forms.Panel()
        Me.lblCalculatedConversionFactor_slot3 = New System.Windows.Forms.Label()
        Me.lblCalculatedConversionFactor_slot2 = New System.Windows.Forms.Label()
        Me.Panel64 = New System.Windows.Forms.Panel()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Panel47 = New System.Windows.Forms.Panel()
        Me.lblRatedCounts_slot3 = New System.Windows.Forms.Label()
        Me.lblPercentage_slot1 = New System.Windows.Forms.Label()
        Me.Panel62 = New System.Windows.Forms.Panel()
        Me.lblFixedConversionFactor_slot2 = New System.Windows.Forms.Label()
        Me.lblFixedConversionFactor_slot4 = New System.Windows.Forms.Label()
        Me.Panel48 = New System.Windows.Forms.Panel()
        Me.lblFixedConversionFactor_slot3 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Panel61 = New System.Windows.Forms.Panel()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Panel49 = New System.Windows.Forms.Panel()
        Me.lblPercentage_slot4 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Panel60 = New System.Windows.Forms.Panel()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Panel50 = New System.Windows.Forms.Panel()
        Me.lblCalculatedConversionFactor_slot4 = New System.Windows.Forms.Label()
        Me.lblRatedCounts_slot2 = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Panel59 = New System.Windows.Forms.Panel()
        Me.lblRatedCounts_slot1 = New System.Windows.Forms.Label()
        Me.pnlDev = New System.Windows.Forms.Panel()
        Me.Panel51 = New System.Windows.Forms.Panel()
        Me.Panel58 = New System.Windows.Forms.Panel()
        Me.Panel52 = New System.Windows.Forms.Panel()
        Me.Panel57 = New System.Windows.Forms.Panel()
        Me.Panel53 = New System.Windows.Forms.Panel()
        Me.Panel56 = New System.Windows.Forms.Panel()
        Me.Panel54 = New System.Windows.Forms.Panel()
        Me.Panel55 = New System.Windows.Forms.Panel()
        Me.Panel74 = New System.Windows.Forms.Panel()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.comboChannelsCaptured_slot2 = New System.Windows.Forms.ComboBox()
        Me.pnlComboChannelsCaptured_slot1 = New System.Windows.Forms.Panel()
        Me.comboChannelsCaptured_slot1 = New System.Windows.Forms.ComboBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.pnlComboChannelsCaptured_slot4 = New System.Windows.Forms.Panel()
        Me.comboChannelsCaptured_slot4 = New System.Windows.Forms.ComboBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Panel69 = New System.Windows.Forms.Panel()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.pnlTxtSensorRatio_slot3 = New System.Windows.Forms.Panel()
        Me.txtSensorRatio_slot3 = New System.Windows.Forms.TextBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.pnlComboChannelsCaptured_slot2 = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.pnlTxtSensorRatio_slot4 = New System.Windows.Forms.Panel()
        Me.txtSensorRatio_slot4 = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.txtSensorRatio_slot2 = New System.Windows.Forms.TextBox()
        Me.pnlTxtSensorRatio_slot1 = New System.Windows.Forms.Panel()
        Me.txtSensorRatio_slot1 = New System.Windows.Forms.TextBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.pnlComboMissingCurrent_slot3 = New System.Windows.Forms.Panel()
        Me.comboMissingCurrent_slot3 = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.lblSCMType_slot1 = New System.Windows.Forms.Label()
        Me.pnlTxtSensorRatio_slot2 = New System.Windows.Forms.Panel()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.pnlSCMType_title = New System.Windows.Forms.Panel()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.pnlComboChannelsCaptured_slot3 = New System.Windows.Forms.Panel()
        Me.comboChannelsCaptured_slot3 = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblApplicationType_slot4 = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblApplicationType_slot2 = New System.Windows.Forms.ComboBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblApplicationType_slot1 = New System.Windows.Forms.ComboBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.lblApplicationType_slot3 = New System.Windows.Forms.ComboBox()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.lblTestSection_slot4 = New System.Windows.Forms.ComboBox()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.lblTestSection_slot2 = New System.Windows.Forms.ComboBox()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.lblTestSection_slot1 = New System.Windows.Forms.ComboBox()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.lblTestSection_slot3 = New System.Windows.Forms.ComboBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.pnlComboMissingVoltage_slot4 = New System.Windows.Forms.Panel()
        Me.comboMissingVoltage_slot4 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlComboMissingVoltage_slot1 = New System.Windows.Forms.Panel()
        Me.comboMissingVoltage_slot1 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.lblMissingVoltage = New System.Windows.Forms.Label()
        Me.pnlComboMissingVoltage_slot2 = New System.Windows.Forms.Panel()
        Me.comboMissingVoltage_slot2 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlComboMissingVoltage_slot3 = New System.Windows.Forms.Panel()
        Me.comboMissingVoltage_slot3 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.pnlComboInvertChannel_slot4 = New System.Windows.Forms.Panel()
        Me.comboInvertChannel_slot4 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlComboInvertChannel_slot1 = New System.Windows.Forms.Panel()
        Me.comboInvertChannel_slot1 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.lblInvertChannel = New System.Windows.Forms.Label()
        Me.pnlComboInvertChannel_slot2 = New System.Windows.Forms.Panel()
        Me.comboInvertChannel_slot2 = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.pnlComboInvertChannel_slot3 = New System.Windows.Forms.Panel()
        Me.comboInvertChannel_slot3 = New System.Windows.Forms.ComboBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.pnlComboSwapChannel_slot4 = New System.Windows.Forms.Panel()
        Me.comboSwapChannel_slot4 = New System.Windows.Forms.ComboBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.pnlComboSwapChannel_slot1 = New System.Windows.Forms.Panel()
        Me.comboSwapChannel_slot1 = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Panel37 = New System.Windows.Forms.Panel()
        Me.lblSwapChannel = New System.Windows.Forms.Label()
        Me.pnlComboSwapChannel_slot2 = New System.Windows.Forms.Panel()
        Me.comboSwapChannel_slot2 = New System.Windows.Forms.ComboBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.pnlComboSwapChannel_slot3 = New System.Windows.Forms.Panel()
        Me.comboSwapChannel_slot3 = New System.Windows.Forms.ComboBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.pnlComboRevPS_slot4 = New System.Windows.Forms.Panel()
        Me.comboRevPS_slot4 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pnlComboRevPS_slot1 = New System.Windows.Forms.Panel()
        Me.comboRevPS_slot1 = New System.Windows.Forms.ComboBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Panel43 = New System.Windows.Forms.Panel()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.pnlComboRevPS_slot2 = New System.Windows.Forms.Panel()
        Me.comboRevPS_slot2 = New System.Windows.Forms.ComboBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.pnlComboRevPS_slot3 = New System.Windows.Forms.Panel()
        Me.comboRevPS_slot3 = New System.Windows.Forms.ComboBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.comboEAMFilter = New System.Windows.Forms.ComboBox()
        Me.tbTriggerDuration = New System.Windows.Forms.TextBox()
        Me.lblTriggerDuration = New System.Windows.Forms.Label()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.pnlSCMDescription_title.SuspendLayout()
        Me.pnlHeader_scmSelection.SuspendLayout()
        Me.pnlTrio_title.SuspendLayout()
        Me.pnlTrio_slot2.SuspendLayout()
        Me.pnlTrio_slot3.SuspendLayout()
        Me.pnlTrio_slot4.SuspendLayout()
        Me.pnlSCMDesc_slot2.SuspendLayout()
        Me.pnlSCMDesc_slot1.SuspendLayout()
        Me.pnlHeader_slot1.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.pnlHeader_slot3.SuspendLayout()
        Me.pnlSCMDesc_slot4.SuspendLayout()
        Me.pnlHeader_slot4.SuspendLayout()
        Me.pnlHeader_slot2.SuspendLayout()
        Me.pnlComboSCMConfig_slot4.SuspendLayout()
        Me.pnlComboSCMConfig_slot3.SuspendLayout()
        Me.pnlComboSCMConfig_slot2.SuspendLayout()
        Me.pnlComboSCMConfig_slot1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.pnlTxtBoxSensorOutRating_slot3.SuspendLayout()
        Me.pnlTxtBoxSensorOutRating_slot4.SuspendLayout()
        Me.pnlTxtBoxSensorOutRating_slot2.SuspendLayout()
        Me.pnlTxtBoxSensorOutRating_slot1.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.pnlSCMDesc_slot3.SuspendLayout()
        Me.pnlComboPhaseAngle_slot3.SuspendLayout()
        Me.pnlComboMissingCurrent_slot4.SuspendLayout()
        Me.pnlComboMissingCurrent_slot1.SuspendLayout()
        Me.pnlComboPhaseSeq_slot3.SuspendLayout()
        Me.pnlComboPhaseAngle_slot4.SuspendLayout()
        Me.pnlComboPhaseConfig_slot3.SuspendLayout()
        Me.pnlTxtBoxSensorInRating_slot3.SuspendLayout()
        Me.pnlComboPhaseConfig_slot4.SuspendLayout()
        Me.Panel41.SuspendLayout()
        Me.pnlComboMissingCurrent_slot2.SuspendLayout()
        Me.pnlComboPhaseSeq_slot4.SuspendLayout()
        Me.pnlComboPhaseAngle_slot2.SuspendLayout()
        Me.pnlComboPhaseAngle_slot1.SuspendLayout()
        Me.pnlComboPhaseConfig_slot1.SuspendLayout()
        Me.pnlComboPhaseSeq_slot1.SuspendLayout()
        Me.Panel34.SuspendLayout()
        Me.Panel44.SuspendLayout()
        Me.pnlComboPhaseConfig_slot2.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.pnlTxtBoxSensorInRating_slot1.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.pnlTxtBoxSensorInRating_slot4.SuspendLayout()
        Me.pnlTxtBoxSensorInRating_slot2.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.pnlComboPhaseSeq_slot2.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel45.SuspendLayout()
        Me.Panel63.SuspendLayout()
        Me.Panel46.SuspendLayout()
        Me.Panel64.SuspendLayout()
        Me.Panel47.SuspendLayout()
        Me.Panel62.SuspendLayout()
        Me.Panel48.SuspendLayout()
        Me.Panel61.SuspendLayout()
        Me.Panel49.SuspendLayout()
        Me.Panel60.SuspendLayout()
        Me.Panel50.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel59.SuspendLayout()
        Me.pnlDev.SuspendLayout()
        Me.Panel51.SuspendLayout()
        Me.Panel58.SuspendLayout()
        Me.Panel52.SuspendLayout()
        Me.Panel57.SuspendLayout()
        Me.Panel53.SuspendLayout()
        Me.Panel56.SuspendLayout()
        Me.Panel54.SuspendLayout()
        Me.Panel55.SuspendLayout()
        Me.Panel74.SuspendLayout()
        Me.pnlComboChannelsCaptured_slot1.SuspendLayout()
        Me.pnlComboChannelsCaptured_slot4.SuspendLayout()
        Me.Panel69.SuspendLayout()
        Me.pnlTxtSensorRatio_slot3.SuspendLayout()
        Me.pnlComboChannelsCaptured_slot2.SuspendLayout()
        Me.pnlTxtSensorRatio_slot4.SuspendLayout()
        Me.pnlTxtSensorRatio_slot1.SuspendLayout()
        Me.pnlComboMissingCurrent_slot3.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.pnlTxtSensorRatio_slot2.SuspendLayout()
        Me.pnlSCMType_title.SuspendLayout()
        Me.pnlComboChannelsCaptured_slot3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.pnlComboMissingVoltage_slot4.SuspendLayout()
        Me.pnlComboMissingVoltage_slot1.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.pnlComboMissingVoltage_slot2.SuspendLayout()
        Me.pnlComboMissingVoltage_slot3.SuspendLayout()
        Me.pnlComboInvertChannel_slot4.SuspendLayout()
        Me.pnlComboInvertChannel_slot1.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.pnlComboInvertChannel_slot2.SuspendLayout()
        Me.pnlComboInvertChannel_slot3.SuspendLayout()
        Me.pnlComboSwapChannel_slot4.SuspendLayout()
        Me.pnlComboSwapChannel_slot1.SuspendLayout()
        Me.Panel37.SuspendLayout()
        Me.pnlComboSwapChannel_slot2.SuspendLayout()
        Me.pnlComboSwapChannel_slot3.SuspendLayout()
        Me.pnlComboRevPS_slot4.SuspendLayout()
        Me.pnlComboRevPS_slot1.SuspendLayout()
        Me.Panel43.SuspendLayout()
        Me.pnlComboRevPS_slot2.SuspendLayout()
        Me.pnlComboRevPS_slot3.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSCMDescription_title
        '
        Me.pnlSCMDescription_title.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlSCMDescription_title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMDescription_title.Controls.Add(Me.lblSCMDescription)
        Me.pnlSCMDescription_title.Location = New System.Drawing.Point(27, 108)
        Me.pnlSCMDescription_title.Name = "pnlSCMDescription_title"
        Me.pnlSCMDescription_title.Size = New System.Drawing.Size(218, 32)
        Me.pnlSCMDescription_title.TabIndex = 155
        '
        'lblSCMDescription
        '
        Me.lblSCMDescription.AutoSize = True
        Me.lblSCMDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMDescription.Location = New System.Drawing.Point(3, 6)
        Me.lblSCMDescription.Name = "lblSCMDescription"
        Me.lblSCMDescription.Size = New System.Drawing.Size(136, 18)
        Me.lblSCMDescription.TabIndex = 4
        Me.lblSCMDescription.Text = "SCM Description"
        '
        'pnlHeader_scmSelection
        '
        Me.pnlHeader_scmSelection.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_scmSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_scmSelection.Controls.Add(Me.lblSCMSelections)
        Me.pnlHeader_scmSelection.Location = New System.Drawing.Point(27, 44)
        Me.pnlHeader_scmSelection.Name = "pnlHeader_scmSelection"
        Me.pnlHeader_scmSelection.Size = New System.Drawing.Size(218, 32)
        Me.pnlHeader_scmSelection.TabIndex = 150
        '
        'lblSCMSelections
        '
        Me.lblSCMSelections.AutoSize = True
        Me.lblSCMSelections.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMSelections.Location = New System.Drawing.Point(33, 6)
        Me.lblSCMSelections.Name = "lblSCMSelections"
        Me.lblSCMSelections.Size = New System.Drawing.Size(129, 18)
        Me.lblSCMSelections.TabIndex = 4
        Me.lblSCMSelections.Text = "SCM Selections"
        '
        'pnlTrio_title
        '
        Me.pnlTrio_title.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlTrio_title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTrio_title.Controls.Add(Me.lblTrio)
        Me.pnlTrio_title.Location = New System.Drawing.Point(27, 76)
        Me.pnlTrio_title.Name = "pnlTrio_title"
        Me.pnlTrio_title.Size = New System.Drawing.Size(218, 32)
        Me.pnlTrio_title.TabIndex = 155
        '
        'lblTrio
        '
        Me.lblTrio.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrio.Location = New System.Drawing.Point(3, 6)
        Me.lblTrio.Name = "lblTrio"
        Me.lblTrio.Size = New System.Drawing.Size(200, 18)
        Me.lblTrio.TabIndex = 4
        Me.lblTrio.Text = "Single Mode"
        '
        'pnlTrio_slot1
        '
        Me.pnlTrio_slot1.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlTrio_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTrio_slot1.Location = New System.Drawing.Point(245, 76)
        Me.pnlTrio_slot1.Name = "pnlTrio_slot1"
        Me.pnlTrio_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlTrio_slot1.TabIndex = 156
        '
        'pnlTrio_slot2
        '
        Me.pnlTrio_slot2.BackColor = System.Drawing.Color.Cyan
        Me.pnlTrio_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTrio_slot2.Controls.Add(Me.lblTrio_slot2)
        Me.pnlTrio_slot2.Location = New System.Drawing.Point(362, 76)
        Me.pnlTrio_slot2.Name = "pnlTrio_slot2"
        Me.pnlTrio_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlTrio_slot2.TabIndex = 159
        '
        'lblTrio_slot2
        '
        Me.lblTrio_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrio_slot2.Location = New System.Drawing.Point(3, 10)
        Me.lblTrio_slot2.Name = "lblTrio_slot2"
        Me.lblTrio_slot2.Size = New System.Drawing.Size(100, 13)
        Me.lblTrio_slot2.TabIndex = 6
        Me.lblTrio_slot2.Text = "N/A"
        '
        'pnlTrio_slot3
        '
        Me.pnlTrio_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlTrio_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTrio_slot3.Controls.Add(Me.lblTrio_slot3)
        Me.pnlTrio_slot3.Location = New System.Drawing.Point(479, 76)
        Me.pnlTrio_slot3.Name = "pnlTrio_slot3"
        Me.pnlTrio_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlTrio_slot3.TabIndex = 160
        '
        'lblTrio_slot3
        '
        Me.lblTrio_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrio_slot3.Location = New System.Drawing.Point(3, 10)
        Me.lblTrio_slot3.Name = "lblTrio_slot3"
        Me.lblTrio_slot3.Size = New System.Drawing.Size(100, 13)
        Me.lblTrio_slot3.TabIndex = 7
        Me.lblTrio_slot3.Text = "N/A"
        '
        'pnlTrio_slot4
        '
        Me.pnlTrio_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlTrio_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTrio_slot4.Controls.Add(Me.lblTrio_slot4)
        Me.pnlTrio_slot4.Location = New System.Drawing.Point(596, 76)
        Me.pnlTrio_slot4.Name = "pnlTrio_slot4"
        Me.pnlTrio_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlTrio_slot4.TabIndex = 161
        '
        'lblTrio_slot4
        '
        Me.lblTrio_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrio_slot4.Location = New System.Drawing.Point(3, 10)
        Me.lblTrio_slot4.Name = "lblTrio_slot4"
        Me.lblTrio_slot4.Size = New System.Drawing.Size(100, 13)
        Me.lblTrio_slot4.TabIndex = 8
        Me.lblTrio_slot4.Text = "N/A"
        '
        'pnlSCMDesc_slot2
        '
        Me.pnlSCMDesc_slot2.BackColor = System.Drawing.Color.Cyan
        Me.pnlSCMDesc_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMDesc_slot2.Controls.Add(Me.lblSCMDesc_slot2)
        Me.pnlSCMDesc_slot2.Location = New System.Drawing.Point(362, 108)
        Me.pnlSCMDesc_slot2.Name = "pnlSCMDesc_slot2"
        Me.pnlSCMDesc_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlSCMDesc_slot2.TabIndex = 159
        '
        'lblSCMDesc_slot2
        '
        Me.lblSCMDesc_slot2.AutoSize = True
        Me.lblSCMDesc_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMDesc_slot2.Location = New System.Drawing.Point(4, 10)
        Me.lblSCMDesc_slot2.Name = "lblSCMDesc_slot2"
        Me.lblSCMDesc_slot2.Size = New System.Drawing.Size(41, 13)
        Me.lblSCMDesc_slot2.TabIndex = 6
        Me.lblSCMDesc_slot2.Text = "Current"
        '
        'pnlSCMDesc_slot1
        '
        Me.pnlSCMDesc_slot1.BackColor = System.Drawing.Color.Cyan
        Me.pnlSCMDesc_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMDesc_slot1.Controls.Add(Me.lblSCMDesc_Slot1)
        Me.pnlSCMDesc_slot1.Location = New System.Drawing.Point(245, 108)
        Me.pnlSCMDesc_slot1.Name = "pnlSCMDesc_slot1"
        Me.pnlSCMDesc_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlSCMDesc_slot1.TabIndex = 156
        '
        'lblSCMDesc_Slot1
        '
        Me.lblSCMDesc_Slot1.AutoSize = True
        Me.lblSCMDesc_Slot1.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSCMDesc_Slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMDesc_Slot1.Location = New System.Drawing.Point(0, 0)
        Me.lblSCMDesc_Slot1.Name = "lblSCMDesc_Slot1"
        Me.lblSCMDesc_Slot1.Padding = New System.Windows.Forms.Padding(3, 8, 0, 0)
        Me.lblSCMDesc_Slot1.Size = New System.Drawing.Size(66, 21)
        Me.lblSCMDesc_Slot1.TabIndex = 5
        Me.lblSCMDesc_Slot1.Text = "AC 3 Phase"
        '
        'pnlHeader_slot1
        '
        Me.pnlHeader_slot1.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot1.Controls.Add(Me.lblSlot1)
        Me.pnlHeader_slot1.Location = New System.Drawing.Point(245, 44)
        Me.pnlHeader_slot1.Name = "pnlHeader_slot1"
        Me.pnlHeader_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlHeader_slot1.TabIndex = 151
        '
        'lblSlot1
        '
        Me.lblSlot1.AutoSize = True
        Me.lblSlot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSlot1.Location = New System.Drawing.Point(22, 6)
        Me.lblSlot1.Name = "lblSlot1"
        Me.lblSlot1.Size = New System.Drawing.Size(52, 18)
        Me.lblSlot1.TabIndex = 5
        Me.lblSlot1.Text = "Slot 1"
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Cyan
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.lblSCMType_slot4)
        Me.Panel7.Location = New System.Drawing.Point(596, 139)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(118, 32)
        Me.Panel7.TabIndex = 167
        '
        'lblSCMType_slot4
        '
        Me.lblSCMType_slot4.AutoSize = True
        Me.lblSCMType_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMType_slot4.Location = New System.Drawing.Point(12, 10)
        Me.lblSCMType_slot4.Name = "lblSCMType_slot4"
        Me.lblSCMType_slot4.Size = New System.Drawing.Size(27, 13)
        Me.lblSCMType_slot4.TabIndex = 10
        Me.lblSCMType_slot4.Text = "N/A"
        '
        'pnlHeader_slot3
        '
        Me.pnlHeader_slot3.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot3.Controls.Add(Me.lblSlot3)
        Me.pnlHeader_slot3.Location = New System.Drawing.Point(479, 44)
        Me.pnlHeader_slot3.Name = "pnlHeader_slot3"
        Me.pnlHeader_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlHeader_slot3.TabIndex = 154
        '
        'lblSlot3
        '
        Me.lblSlot3.AutoSize = True
        Me.lblSlot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSlot3.Location = New System.Drawing.Point(12, 6)
        Me.lblSlot3.Name = "lblSlot3"
        Me.lblSlot3.Size = New System.Drawing.Size(52, 18)
        Me.lblSlot3.TabIndex = 7
        Me.lblSlot3.Text = "Slot 3"
        '
        'pnlSCMDesc_slot4
        '
        Me.pnlSCMDesc_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlSCMDesc_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMDesc_slot4.Controls.Add(Me.lblSCMDesc_slot4)
        Me.pnlSCMDesc_slot4.Location = New System.Drawing.Point(596, 108)
        Me.pnlSCMDesc_slot4.Name = "pnlSCMDesc_slot4"
        Me.pnlSCMDesc_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlSCMDesc_slot4.TabIndex = 158
        '
        'lblSCMDesc_slot4
        '
        Me.lblSCMDesc_slot4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSCMDesc_slot4.AutoSize = True
        Me.lblSCMDesc_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMDesc_slot4.Location = New System.Drawing.Point(12, 10)
        Me.lblSCMDesc_slot4.Name = "lblSCMDesc_slot4"
        Me.lblSCMDesc_slot4.Size = New System.Drawing.Size(34, 13)
        Me.lblSCMDesc_slot4.TabIndex = 8
        Me.lblSCMDesc_slot4.Text = "Blank"
        '
        'pnlHeader_slot4
        '
        Me.pnlHeader_slot4.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot4.Controls.Add(Me.lblSlot4)
        Me.pnlHeader_slot4.Location = New System.Drawing.Point(596, 44)
        Me.pnlHeader_slot4.Name = "pnlHeader_slot4"
        Me.pnlHeader_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlHeader_slot4.TabIndex = 153
        '
        'lblSlot4
        '
        Me.lblSlot4.AutoSize = True
        Me.lblSlot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSlot4.Location = New System.Drawing.Point(12, 6)
        Me.lblSlot4.Name = "lblSlot4"
        Me.lblSlot4.Size = New System.Drawing.Size(52, 18)
        Me.lblSlot4.TabIndex = 8
        Me.lblSlot4.Text = "Slot 4"
        '
        'pnlHeader_slot2
        '
        Me.pnlHeader_slot2.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot2.Controls.Add(Me.lblSlot2)
        Me.pnlHeader_slot2.Location = New System.Drawing.Point(362, 44)
        Me.pnlHeader_slot2.Name = "pnlHeader_slot2"
        Me.pnlHeader_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlHeader_slot2.TabIndex = 152
        '
        'lblSlot2
        '
        Me.lblSlot2.AutoSize = True
        Me.lblSlot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSlot2.Location = New System.Drawing.Point(10, 6)
        Me.lblSlot2.Name = "lblSlot2"
        Me.lblSlot2.Size = New System.Drawing.Size(52, 18)
        Me.lblSlot2.TabIndex = 6
        Me.lblSlot2.Text = "Slot 2"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(22, 8)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(184, 24)
        Me.lblTitle.TabIndex = 149
        Me.lblTitle.Text = "SCM Configuration"
        '
        'txtBoxSensorInRating_slot1
        '
        Me.txtBoxSensorInRating_slot1.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        Me.txtBoxSensorInRating_slot1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBoxSensorInRating_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBoxSensorInRating_slot1.Location = New System.Drawing.Point(9, 10)
        Me.txtBoxSensorInRating_slot1.Name = "txtBoxSensorInRating_slot1"
        Me.txtBoxSensorInRating_slot1.Size = New System.Drawing.Size(105, 14)
        Me.txtBoxSensorInRating_slot1.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(12, 10)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(27, 13)
        Me.Label19.TabIndex = 10
        Me.Label19.Text = "N/A"
        '
        'lblSCMDesc_slot3
        '
        Me.lblSCMDesc_slot3.AutoSize = True
        Me.lblSCMDesc_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMDesc_slot3.Location = New System.Drawing.Point(6, 10)
        Me.lblSCMDesc_slot3.Name = "lblSCMDesc_slot3"
        Me.lblSCMDesc_slot3.Size = New System.Drawing.Size(34, 13)
        Me.lblSCMDesc_slot3.TabIndex = 7
        Me.lblSCMDesc_slot3.Text = "Blank"
        '
        'pnlComboSCMConfig_slot4
        '
        Me.pnlComboSCMConfig_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboSCMConfig_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSCMConfig_slot4.Controls.Add(Me.lblSCMConfigurationPostText_slot4)
        Me.pnlComboSCMConfig_slot4.Controls.Add(Me.comboSCMConfig_slot4)
        Me.pnlComboSCMConfig_slot4.Controls.Add(Me.lblSCMConfigurationPreText_slot4)
        Me.pnlComboSCMConfig_slot4.Location = New System.Drawing.Point(596, 169)
        Me.pnlComboSCMConfig_slot4.Name = "pnlComboSCMConfig_slot4"
        Me.pnlComboSCMConfig_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboSCMConfig_slot4.TabIndex = 182
        '
        'lblSCMConfigurationPostText_slot4
        '
        Me.lblSCMConfigurationPostText_slot4.AutoSize = True
        Me.lblSCMConfigurationPostText_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMConfigurationPostText_slot4.Location = New System.Drawing.Point(90, 9)
        Me.lblSCMConfigurationPostText_slot4.Name = "lblSCMConfigurationPostText_slot4"
        Me.lblSCMConfigurationPostText_slot4.Size = New System.Drawing.Size(27, 13)
        Me.lblSCMConfigurationPostText_slot4.TabIndex = 14
        Me.lblSCMConfigurationPostText_slot4.Text = "N/A"
        '
        'comboSCMConfig_slot4
        '
        Me.comboSCMConfig_slot4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboSCMConfig_slot4.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.comboSCMConfig_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboSCMConfig_slot4.FormattingEnabled = True
        Me.comboSCMConfig_slot4.Location = New System.Drawing.Point(31, 5)
        Me.comboSCMConfig_slot4.Name = "comboSCMConfig_slot4"
        Me.comboSCMConfig_slot4.Size = New System.Drawing.Size(59, 21)
        Me.comboSCMConfig_slot4.TabIndex = 13
        '
        'lblSCMConfigurationPreText_slot4
        '
        Me.lblSCMConfigurationPreText_slot4.AutoSize = True
        Me.lblSCMConfigurationPreText_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMConfigurationPreText_slot4.Location = New System.Drawing.Point(10, 9)
        Me.lblSCMConfigurationPreText_slot4.Name = "lblSCMConfigurationPreText_slot4"
        Me.lblSCMConfigurationPreText_slot4.Size = New System.Drawing.Size(27, 13)
        Me.lblSCMConfigurationPreText_slot4.TabIndex = 10
        Me.lblSCMConfigurationPreText_slot4.Text = "N/A"
        '
        'pnlComboSCMConfig_slot3
        '
        Me.pnlComboSCMConfig_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboSCMConfig_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSCMConfig_slot3.Controls.Add(Me.lblSCMConfigurationPostText_slot3)
        Me.pnlComboSCMConfig_slot3.Controls.Add(Me.comboSCMConfig_slot3)
        Me.pnlComboSCMConfig_slot3.Controls.Add(Me.lblSCMConfigurationPreText_slot3)
        Me.pnlComboSCMConfig_slot3.Location = New System.Drawing.Point(479, 169)
        Me.pnlComboSCMConfig_slot3.Name = "pnlComboSCMConfig_slot3"
        Me.pnlComboSCMConfig_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboSCMConfig_slot3.TabIndex = 179
        '
        'lblSCMConfigurationPostText_slot3
        '
        Me.lblSCMConfigurationPostText_slot3.AutoSize = True
        Me.lblSCMConfigurationPostText_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMConfigurationPostText_slot3.Location = New System.Drawing.Point(88, 8)
        Me.lblSCMConfigurationPostText_slot3.Name = "lblSCMConfigurationPostText_slot3"
        Me.lblSCMConfigurationPostText_slot3.Size = New System.Drawing.Size(27, 13)
        Me.lblSCMConfigurationPostText_slot3.TabIndex = 13
        Me.lblSCMConfigurationPostText_slot3.Text = "N/A"
        '
        'comboSCMConfig_slot3
        '
        Me.comboSCMConfig_slot3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboSCMConfig_slot3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.comboSCMConfig_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboSCMConfig_slot3.FormattingEnabled = True
        Me.comboSCMConfig_slot3.Location = New System.Drawing.Point(29, 4)
        Me.comboSCMConfig_slot3.Name = "comboSCMConfig_slot3"
        Me.comboSCMConfig_slot3.Size = New System.Drawing.Size(59, 21)
        Me.comboSCMConfig_slot3.TabIndex = 12
        '
        'lblSCMConfigurationPreText_slot3
        '
        Me.lblSCMConfigurationPreText_slot3.AutoSize = True
        Me.lblSCMConfigurationPreText_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMConfigurationPreText_slot3.Location = New System.Drawing.Point(6, 8)
        Me.lblSCMConfigurationPreText_slot3.Name = "lblSCMConfigurationPreText_slot3"
        Me.lblSCMConfigurationPreText_slot3.Size = New System.Drawing.Size(27, 13)
        Me.lblSCMConfigurationPreText_slot3.TabIndex = 9
        Me.lblSCMConfigurationPreText_slot3.Text = "N/A"
        '
        'lblSCMConfigurationPreText_slot2
        '
        Me.lblSCMConfigurationPreText_slot2.AutoSize = True
        Me.lblSCMConfigurationPreText_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMConfigurationPreText_slot2.Location = New System.Drawing.Point(5, 8)
        Me.lblSCMConfigurationPreText_slot2.Name = "lblSCMConfigurationPreText_slot2"
        Me.lblSCMConfigurationPreText_slot2.Size = New System.Drawing.Size(27, 13)
        Me.lblSCMConfigurationPreText_slot2.TabIndex = 8
        Me.lblSCMConfigurationPreText_slot2.Text = "N/A"
        '
        'pnlComboSCMConfig_slot2
        '
        Me.pnlComboSCMConfig_slot2.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboSCMConfig_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSCMConfig_slot2.Controls.Add(Me.lblSCMConfigurationPostText_slot2)
        Me.pnlComboSCMConfig_slot2.Controls.Add(Me.comboSCMConfig_slot2)
        Me.pnlComboSCMConfig_slot2.Controls.Add(Me.lblSCMConfigurationPreText_slot2)
        Me.pnlComboSCMConfig_slot2.Location = New System.Drawing.Point(362, 169)
        Me.pnlComboSCMConfig_slot2.Name = "pnlComboSCMConfig_slot2"
        Me.pnlComboSCMConfig_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboSCMConfig_slot2.TabIndex = 185
        '
        'lblSCMConfigurationPostText_slot2
        '
        Me.lblSCMConfigurationPostText_slot2.AutoSize = True
        Me.lblSCMConfigurationPostText_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMConfigurationPostText_slot2.Location = New System.Drawing.Point(87, 8)
        Me.lblSCMConfigurationPostText_slot2.Name = "lblSCMConfigurationPostText_slot2"
        Me.lblSCMConfigurationPostText_slot2.Size = New System.Drawing.Size(27, 13)
        Me.lblSCMConfigurationPostText_slot2.TabIndex = 12
        Me.lblSCMConfigurationPostText_slot2.Text = "N/A"
        '
        'comboSCMConfig_slot2
        '
        Me.comboSCMConfig_slot2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboSCMConfig_slot2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.comboSCMConfig_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboSCMConfig_slot2.FormattingEnabled = True
        Me.comboSCMConfig_slot2.Location = New System.Drawing.Point(28, 4)
        Me.comboSCMConfig_slot2.Name = "comboSCMConfig_slot2"
        Me.comboSCMConfig_slot2.Size = New System.Drawing.Size(59, 21)
        Me.comboSCMConfig_slot2.TabIndex = 11
        '
        'pnlComboSCMConfig_slot1
        '
        Me.pnlComboSCMConfig_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSCMConfig_slot1.Controls.Add(Me.lblSCMConfigurationPostText_slot1)
        Me.pnlComboSCMConfig_slot1.Controls.Add(Me.comboSCMConfig_slot1)
        Me.pnlComboSCMConfig_slot1.Controls.Add(Me.lblSCMConfigurationPreText_slot1)
        Me.pnlComboSCMConfig_slot1.Location = New System.Drawing.Point(245, 169)
        Me.pnlComboSCMConfig_slot1.Name = "pnlComboSCMConfig_slot1"
        Me.pnlComboSCMConfig_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboSCMConfig_slot1.TabIndex = 176
        '
        'lblSCMConfigurationPostText_slot1
        '
        Me.lblSCMConfigurationPostText_slot1.AutoSize = True
        Me.lblSCMConfigurationPostText_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMConfigurationPostText_slot1.Location = New System.Drawing.Point(85, 9)
        Me.lblSCMConfigurationPostText_slot1.Name = "lblSCMConfigurationPostText_slot1"
        Me.lblSCMConfigurationPostText_slot1.Size = New System.Drawing.Size(27, 13)
        Me.lblSCMConfigurationPostText_slot1.TabIndex = 13
        Me.lblSCMConfigurationPostText_slot1.Text = "N/A"
        '
        'comboSCMConfig_slot1
        '
        Me.comboSCMConfig_slot1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboSCMConfig_slot1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.comboSCMConfig_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboSCMConfig_slot1.FormattingEnabled = True
        Me.comboSCMConfig_slot1.Location = New System.Drawing.Point(26, 5)
        Me.comboSCMConfig_slot1.Name = "comboSCMConfig_slot1"
        Me.comboSCMConfig_slot1.Size = New System.Drawing.Size(59, 21)
        Me.comboSCMConfig_slot1.TabIndex = 0
        '
        'lblSCMConfigurationPreText_slot1
        '
        Me.lblSCMConfigurationPreText_slot1.AutoSize = True
        Me.lblSCMConfigurationPreText_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMConfigurationPreText_slot1.Location = New System.Drawing.Point(2, 9)
        Me.lblSCMConfigurationPreText_slot1.Name = "lblSCMConfigurationPreText_slot1"
        Me.lblSCMConfigurationPreText_slot1.Size = New System.Drawing.Size(27, 13)
        Me.lblSCMConfigurationPreText_slot1.TabIndex = 10
        Me.lblSCMConfigurationPreText_slot1.Text = "N/A"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.lblSCMConfiguration)
        Me.Panel5.Location = New System.Drawing.Point(27, 169)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(218, 32)
        Me.Panel5.TabIndex = 173
        '
        'lblSCMConfiguration
        '
        Me.lblSCMConfiguration.AutoSize = True
        Me.lblSCMConfiguration.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMConfiguration.Location = New System.Drawing.Point(3, 5)
        Me.lblSCMConfiguration.Name = "lblSCMConfiguration"
        Me.lblSCMConfiguration.Size = New System.Drawing.Size(151, 18)
        Me.lblSCMConfiguration.TabIndex = 4
        Me.lblSCMConfiguration.Text = "SCM Configuration"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(12, 11)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(27, 13)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "N/A"
        '
        'pnlTxtBoxSensorOutRating_slot3
        '
        Me.pnlTxtBoxSensorOutRating_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtBoxSensorOutRating_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorOutRating_slot3.Controls.Add(Me.txtBoxSensorOutRating_slot3)
        Me.pnlTxtBoxSensorOutRating_slot3.Controls.Add(Me.Label5)
        Me.pnlTxtBoxSensorOutRating_slot3.Location = New System.Drawing.Point(479, 231)
        Me.pnlTxtBoxSensorOutRating_slot3.Name = "pnlTxtBoxSensorOutRating_slot3"
        Me.pnlTxtBoxSensorOutRating_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlTxtBoxSensorOutRating_slot3.TabIndex = 164
        '
        'txtBoxSensorOutRating_slot3
        '
        Me.txtBoxSensorOutRating_slot3.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        Me.txtBoxSensorOutRating_slot3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBoxSensorOutRating_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBoxSensorOutRating_slot3.Location = New System.Drawing.Point(9, 9)
        Me.txtBoxSensorOutRating_slot3.Name = "txtBoxSensorOutRating_slot3"
        Me.txtBoxSensorOutRating_slot3.Size = New System.Drawing.Size(105, 14)
        Me.txtBoxSensorOutRating_slot3.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "N/A"
        '
        'pnlTxtBoxSensorOutRating_slot4
        '
        Me.pnlTxtBoxSensorOutRating_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtBoxSensorOutRating_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorOutRating_slot4.Controls.Add(Me.txtBoxSensorOutRating_slot4)
        Me.pnlTxtBoxSensorOutRating_slot4.Controls.Add(Me.Label6)
        Me.pnlTxtBoxSensorOutRating_slot4.Location = New System.Drawing.Point(596, 231)
        Me.pnlTxtBoxSensorOutRating_slot4.Name = "pnlTxtBoxSensorOutRating_slot4"
        Me.pnlTxtBoxSensorOutRating_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlTxtBoxSensorOutRating_slot4.TabIndex = 166
        '
        'txtBoxSensorOutRating_slot4
        '
        Me.txtBoxSensorOutRating_slot4.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        Me.txtBoxSensorOutRating_slot4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBoxSensorOutRating_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBoxSensorOutRating_slot4.Location = New System.Drawing.Point(7, 9)
        Me.txtBoxSensorOutRating_slot4.Name = "txtBoxSensorOutRating_slot4"
        Me.txtBoxSensorOutRating_slot4.Size = New System.Drawing.Size(105, 14)
        Me.txtBoxSensorOutRating_slot4.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(27, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "N/A"
        '
        'pnlTxtBoxSensorOutRating_slot2
        '
        Me.pnlTxtBoxSensorOutRating_slot2.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtBoxSensorOutRating_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorOutRating_slot2.Controls.Add(Me.txtBoxSensorOutRating_slot2)
        Me.pnlTxtBoxSensorOutRating_slot2.Controls.Add(Me.Label7)
        Me.pnlTxtBoxSensorOutRating_slot2.Location = New System.Drawing.Point(362, 231)
        Me.pnlTxtBoxSensorOutRating_slot2.Name = "pnlTxtBoxSensorOutRating_slot2"
        Me.pnlTxtBoxSensorOutRating_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlTxtBoxSensorOutRating_slot2.TabIndex = 169
        '
        'txtBoxSensorOutRating_slot2
        '
        Me.txtBoxSensorOutRating_slot2.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        Me.txtBoxSensorOutRating_slot2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBoxSensorOutRating_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBoxSensorOutRating_slot2.Location = New System.Drawing.Point(7, 8)
        Me.txtBoxSensorOutRating_slot2.Name = "txtBoxSensorOutRating_slot2"
        Me.txtBoxSensorOutRating_slot2.Size = New System.Drawing.Size(105, 14)
        Me.txtBoxSensorOutRating_slot2.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(13, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(27, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "N/A"
        '
        'pnlTxtBoxSensorOutRating_slot1
        '
        Me.pnlTxtBoxSensorOutRating_slot1.BackColor = System.Drawing.SystemColors.Window
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
    End Sub

End Class
