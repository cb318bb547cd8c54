Partial Class FormCostAnalysis
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCostAnalysis))
        Me.tc_MotorReplacementTabControl = New System.Windows.Forms.TabControl()
        Me.tp_assetInformation = New System.Windows.Forms.TabPage()
        Me.GroupBox22 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pnlExistingNameplateInfo = New System.Windows.Forms.Panel()
        Me.lbl_location = New System.Windows.Forms.Label()
        Me.lbl_frame = New System.Windows.Forms.Label()
        Me.lbl_motorname = New System.Windows.Forms.Label()
        Me.lbl_enclosure = New System.Windows.Forms.Label()
        Me.lbl_assetid = New System.Windows.Forms.Label()
        Me.lbl_insulation = New System.Windows.Forms.Label()
        Me.lbl_circuit = New System.Windows.Forms.Label()
        Me.lbl_serialno = New System.Windows.Forms.Label()
        Me.lbl_motortype = New System.Windows.Forms.Label()
        Me.lbl_model = New System.Windows.Forms.Label()
        Me.lbl_manufacturer = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.pnlExistingMeasured = New System.Windows.Forms.Panel()
        Me.tboxMeasured_Voltage = New System.Windows.Forms.TextBox()
        Me.tboxMeasured_PercentFullLoad = New System.Windows.Forms.TextBox()
        Me.tboxMeasured_CurrentFLA = New System.Windows.Forms.TextBox()
        Me.tboxMeasured_Effeciency = New System.Windows.Forms.TextBox()
        Me.tboxMeasured_FLKWShaftOutput = New System.Windows.Forms.TextBox()
        Me.tboxMeasured_Torque = New System.Windows.Forms.TextBox()
        Me.tboxMeasured_TotalInputKW = New System.Windows.Forms.TextBox()
        Me.tboxMeasured_PowerFactor = New System.Windows.Forms.TextBox()
        Me.tboxMeasured_OutputShaftHP = New System.Windows.Forms.TextBox()
        Me.tboxMeasured_Speed = New System.Windows.Forms.TextBox()
        Me.pnlExisitngNameplate = New System.Windows.Forms.Panel()
        Me.tboxNameplate_Voltage = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_PercentFullLoad = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_CurrentFLA = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_TotalInputKW = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_Torque = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_FLkWShaftOutput = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_PowerFactor = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_ServiceFactor = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_Efficiency = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_OutputShaftHP = New System.Windows.Forms.TextBox()
        Me.tboxNameplate_Speed = New System.Windows.Forms.TextBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.tp_replacementMotor = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.pnlRepNameplateInfo = New System.Windows.Forms.Panel()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.pnlSearchRangeValues = New System.Windows.Forms.Panel()
        Me.tbox_VRange = New System.Windows.Forms.TextBox()
        Me.tbox_HPRange = New System.Windows.Forms.TextBox()
        Me.tbox_FLARange = New System.Windows.Forms.TextBox()
        Me.tbox_KWRange = New System.Windows.Forms.TextBox()
        Me.tbox_RPMRange = New System.Windows.Forms.TextBox()
        Me.btnClearSearchCriteria = New System.Windows.Forms.Button()
        Me.pnlSearchCriteria = New System.Windows.Forms.Panel()
        Me.tbox_RepMtr_voltage = New System.Windows.Forms.TextBox()
        Me.tbox_RepMtr_kilowatts = New System.Windows.Forms.TextBox()
        Me.tbox_RepMtr_fullLoadAmps = New System.Windows.Forms.TextBox()
        Me.tbox_RepMtr_speed = New System.Windows.Forms.TextBox()
        Me.tbox_RepMtr_horsePower = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.btnRangeUp_V = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnRangeUp_FLA = New System.Windows.Forms.Button()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.btnRangeUp_HP = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.btnRangeDown_RPM = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.btnRangeDown_kW = New System.Windows.Forms.Button()
        Me.btnRangeUp_kW = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.btnRangeDown_HP = New System.Windows.Forms.Button()
        Me.btnRangeUp_RPM = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.btnRangeDown_V = New System.Windows.Forms.Button()
        Me.btnRangeDown_FLA = New System.Windows.Forms.Button()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.pnlRepEstimated = New System.Windows.Forms.Panel()
        Me.tboxRepEstimated_Voltage = New System.Windows.Forms.TextBox()
        Me.tboxRepEstimated_FLKWShaftOutput = New System.Windows.Forms.TextBox()
        Me.tboxRepEstimated_OutputHP = New System.Windows.Forms.TextBox()
        Me.tboxRepEstimated_FLKWInput = New System.Windows.Forms.TextBox()
        Me.tboxRepEstimated_Speed = New System.Windows.Forms.TextBox()
        Me.tboxRepEstimated_CurrentFLA = New System.Windows.Forms.TextBox()
        Me.tboxRepEstimated_PercentFullLoad = New System.Windows.Forms.TextBox()
        Me.tboxRepEstimated_FLEfficiency = New System.Windows.Forms.TextBox()
        Me.tboxRepEstimated_Torque = New System.Windows.Forms.TextBox()
        Me.tboxRepEstimated_PowerFactor = New System.Windows.Forms.TextBox()
        Me.pnlRepNameplate = New System.Windows.Forms.Panel()
        Me.tboxRepNameplate_FLKWShaftOutput = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_Voltage = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_FLKWInput = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_Speed = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_OutputHP = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_PercentFullLoad = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_ServiceFactor = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_CurrentFLA = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_Torque = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_FLEfficiency = New System.Windows.Forms.TextBox()
        Me.tboxRepNameplate_PowerFactor = New System.Windows.Forms.TextBox()
        Me.Label131 = New System.Windows.Forms.Label()
        Me.Label132 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label120 = New System.Windows.Forms.Label()
        Me.Label130 = New System.Windows.Forms.Label()
        Me.Label129 = New System.Windows.Forms.Label()
        Me.Label128 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label127 = New System.Windows.Forms.Label()
        Me.Label126 = New System.Windows.Forms.Label()
        Me.Label125 = New System.Windows.Forms.Label()
        Me.Label124 = New System.Windows.Forms.Label()
        Me.Label123 = New System.Windows.Forms.Label()
        Me.Label122 = New System.Windows.Forms.Label()
        Me.Label121 = New System.Windows.Forms.Label()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label114 = New System.Windows.Forms.Label()
        Me.Label115 = New System.Windows.Forms.Label()
        Me.Label116 = New System.Windows.Forms.Label()
        Me.Label117 = New System.Windows.Forms.Label()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.btn_copyExisitingNameplate = New System.Windows.Forms.Button()
        Me.tp_costanalysis = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.btnPrintReport = New System.Windows.Forms.Button()
        Me.gbPaybackAndRecovery = New System.Windows.Forms.GroupBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.tbox_singlePayback = New System.Windows.Forms.TextBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.tbox_interestRate = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.tbox_capitalRecovery = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pnlReplacementCostAnalysis = New System.Windows.Forms.Panel()
        Me.tbox_CA_RMT_annualEnergyUsage = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_energyPrice = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_totalCost = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_lessSalvageValueRebate = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_annualCost = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_miscCost = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_RemovalInstallationCost = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_repairPurchasePrice = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_discount = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_costToRepairOrReplace = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_annualSavings = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_totalCostDiff = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_annualDemandCharges = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_peakDemandMonths = New System.Windows.Forms.TextBox()
        Me.tbox_CA_RMT_monthlyDemand = New System.Windows.Forms.TextBox()
        Me.pnlDivider = New System.Windows.Forms.Panel()
        Me.pnlExistingCostAnalysis = New System.Windows.Forms.Panel()
        Me.tbox_CA_EXT_annualEnergyUsage = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_energyPrice = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_totalCost = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_lessSalvageValueRebate = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_monthlyDemand = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_miscCost = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_peakDemandMonths = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_removalInstallationCost = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_annualDemandCharges = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_annualCost = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_costToRepairOrReplace = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_repairPurchasePrice = New System.Windows.Forms.TextBox()
        Me.tbox_CA_EXT_discount = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.l_miscellaneous = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.tp_energyValues = New System.Windows.Forms.TabPage()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.gbox_ExistingEnergyPrices = New System.Windows.Forms.GroupBox()
        Me.tbox_energy_energyPrice = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.tbox_energy_peakDemandMonths = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.tbox_energy_monthlyDemand = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.gbox_ExistingOperatingHours = New System.Windows.Forms.GroupBox()
        Me.lbl_invalidEntry = New System.Windows.Forms.Label()
        Me.tbox_hours_day = New System.Windows.Forms.TextBox()
        Me.Label149 = New System.Windows.Forms.Label()
        Me.Label150 = New System.Windows.Forms.Label()
        Me.Label151 = New System.Windows.Forms.Label()
        Me.tbox_days_year = New System.Windows.Forms.TextBox()
        Me.tbox_hours_year = New System.Windows.Forms.TextBox()
        Me.gbox_ReplacementEnergyPrices = New System.Windows.Forms.GroupBox()
        Me.tbox_RepMtr_energy_energyPrice = New System.Windows.Forms.TextBox()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.tbox_RepMtr_energy_peakDemandMonths = New System.Windows.Forms.TextBox()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.tbox_RepMtr_energy_monthlydemand = New System.Windows.Forms.TextBox()
        Me.Label113 = New System.Windows.Forms.Label()
        Me.gbox_ReplacementOperatingHours = New System.Windows.Forms.GroupBox()
        Me.lbl_RM_invalidEntry = New System.Windows.Forms.Label()
        Me.tbox_RepMtr_hours_day = New System.Windows.Forms.TextBox()
        Me.Label153 = New System.Windows.Forms.Label()
        Me.Label154 = New System.Windows.Forms.Label()
        Me.Label155 = New System.Windows.Forms.Label()
        Me.tbox_RepMtr_days_year = New System.Windows.Forms.TextBox()
        Me.tbox_RepMtr_hours_year = New System.Windows.Forms.TextBox()
        Me.pnlExistingAccounting = New System.Windows.Forms.Panel()
        Me.pnlReplacementAccounting = New System.Windows.Forms.Panel()
        Me.tc_MotorReplacementTabControl.SuspendLayout()
        Me.tp_assetInformation.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.pnlExistingNameplateInfo.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.pnlExistingMeasured.SuspendLayout()
        Me.pnlExisitngNameplate.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.tp_replacementMotor.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.pnlRepNameplateInfo.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.pnlSearchRangeValues.SuspendLayout()
        Me.pnlSearchCriteria.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.pnlRepEstimated.SuspendLayout()
        Me.pnlRepNameplate.SuspendLayout()
        Me.tp_costanalysis.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.gbPaybackAndRecovery.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pnlReplacementCostAnalysis.SuspendLayout()
        Me.pnlExistingCostAnalysis.SuspendLayout()
        Me.tp_energyValues.SuspendLayout()
        Me.gbox_ExistingEnergyPrices.SuspendLayout()
        Me.gbox_ExistingOperatingHours.SuspendLayout()
        Me.gbox_ReplacementEnergyPrices.SuspendLayout()
        Me.gbox_ReplacementOperatingHours.SuspendLayout()
        Me.pnlExistingAccounting.SuspendLayout()
        Me.pnlReplacementAccounting.SuspendLayout()
        Me.SuspendLayout()
        'tc_MotorReplacementTabControl
        resources.ApplyResources(Me.tc_MotorReplacementTabControl, "tc_MotorReplacementTabControl")
        Me.tc_MotorReplacementTabControl.Controls.Add(Me.tp_assetInformation)
        Me.tc_MotorReplacementTabControl.Controls.Add(Me.tp_replacementMotor)
        Me.tc_MotorReplacementTabControl.Controls.Add(Me.tp_costanalysis)
        Me.tc_MotorReplacementTabControl.Controls.Add(Me.tp_energyValues)
        Me.tc_MotorReplacementTabControl.HotTrack = True
        Me.tc_MotorReplacementTabControl.Name = "tc_MotorReplacementTabControl"
        Me.tc_MotorReplacementTabControl.SelectedIndex = 0
        'tp_assetInformation
        Me.tp_assetInformation.Controls.Add(Me.GroupBox22)
        Me.tp_assetInformation.Controls.Add(Me.Button1)
        resources.ApplyResources(Me.tp_assetInformation, "tp_assetInformation")
        Me.tp_assetInformation.Name = "tp_assetInformation"
        Me.tp_assetInformation.UseVisualStyleBackColor = True
        'GroupBox22
        Me.GroupBox22.Controls.Add(Me.GroupBox4)
        Me.GroupBox22.Controls.Add(Me.GroupBox16)
        Me.GroupBox22.Controls.Add(Me.GroupBox7)
        resources.ApplyResources(Me.GroupBox22, "GroupBox22")
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.TabStop = False
        'GroupBox4
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.pnlExistingNameplateInfo)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        'Label13
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Name = "Label13"
        Me.Label13.Tag = ""
        'Label12
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Name = "Label12"
        Me.Label12.Tag = ""
        'pnlExistingNameplateInfo
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_location)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_frame)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_motorname)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_enclosure)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_assetid)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_insulation)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_circuit)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_serialno)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_motortype)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_model)
        Me.pnlExistingNameplateInfo.Controls.Add(Me.lbl_manufacturer)
        resources.ApplyResources(Me.pnlExistingNameplateInfo, "pnlExistingNameplateInfo")
        Me.pnlExistingNameplateInfo.Name = "pnlExistingNameplateInfo"
        Me.pnlExistingNameplateInfo.Tag = "existingNameplate"
        'lbl_location
        resources.ApplyResources(Me.lbl_location, "lbl_location")
        Me.lbl_location.BackColor = System.Drawing.Color.Transparent
        Me.lbl_location.Name = "lbl_location"
        Me.lbl_location.Tag = "location"
        'lbl_frame
        resources.ApplyResources(Me.lbl_frame, "lbl_frame")
        Me.lbl_frame.BackColor = System.Drawing.Color.Transparent
        Me.lbl_frame.Name = "lbl_frame"
        Me.lbl_frame.Tag = "frame"
        'lbl_motorname
        resources.ApplyResources(Me.lbl_motorname, "lbl_motorname")
        Me.lbl_motorname.BackColor = System.Drawing.Color.Transparent
        Me.lbl_motorname.Name = "lbl_motorname"
        Me.lbl_motorname.Tag = "motor_name"
        'lbl_enclosure
        resources.ApplyResources(Me.lbl_enclosure, "lbl_enclosure")
        Me.lbl_enclosure.BackColor = System.Drawing.Color.Transparent
        Me.lbl_enclosure.Name = "lbl_enclosure"
        Me.lbl_enclosure.Tag = "enclosure"
        'lbl_assetid
        resources.ApplyResources(Me.lbl_assetid, "lbl_assetid")
        Me.lbl_assetid.BackColor = System.Drawing.Color.Transparent
        Me.lbl_assetid.Name = "lbl_assetid"
        Me.lbl_assetid.Tag = "asset_UUID"
        'lbl_insulation
        resources.ApplyResources(Me.lbl_insulation, "lbl_insulation")
        Me.lbl_insulation.BackColor = System.Drawing.Color.Transparent
        Me.lbl_insulation.Name = "lbl_insulation"
        Me.lbl_insulation.Tag = "insulation"
        'lbl_circuit
        resources.ApplyResources(Me.lbl_circuit, "lbl_circuit")
        Me.lbl_circuit.BackColor = System.Drawing.Color.Transparent
        Me.lbl_circuit.Name = "lbl_circuit"
        Me.lbl_circuit.Tag = "circuit"
        'lbl_serialno
        resources.ApplyResources(Me.lbl_serialno, "lbl_serialno")
        Me.lbl_serialno.BackColor = System.Drawing.Color.Transparent
        Me.lbl_serialno.Name = "lbl_serialno"
        Me.lbl_serialno.Tag = "serial_num"
        'lbl_motortype
        resources.ApplyResources(Me.lbl_motortype, "lbl_motortype")
        Me.lbl_motortype.BackColor = System.Drawing.Color.Transparent
        Me.lbl_motortype.Name = "lbl_motortype"
        Me.lbl_motortype.Tag = "motor_type"
        'lbl_model
        resources.ApplyResources(Me.lbl_model, "lbl_model")
        Me.lbl_model.BackColor = System.Drawing.Color.Transparent
        Me.lbl_model.Name = "lbl_model"
        Me.lbl_model.Tag = "model_num"
        'lbl_manufacturer
        resources.ApplyResources(Me.lbl_manufacturer, "lbl_manufacturer")
        Me.lbl_manufacturer.BackColor = System.Drawing.Color.Transparent
        Me.lbl_manufacturer.Name = "lbl_manufacturer"
        Me.lbl_manufacturer.Tag = "manufacturer"
        'Label1
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        Me.Label1.Tag = ""
        'Label10
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Name = "Label10"
        Me.Label10.Tag = ""
        'Label2
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        Me.Label2.Tag = ""
        'Label3
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        Me.Label3.Tag = ""
        'Label8
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Name = "Label8"
        Me.Label8.Tag = ""
        'Label4
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        Me.Label4.Tag = ""
        'Label5
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Name = "Label5"
        Me.Label5.Tag = ""
        'Label7
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Name = "Label7"
        Me.Label7.Tag = ""
        'Label6
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Name = "Label6"
        Me.Label6.Tag = ""
        'GroupBox16
        Me.GroupBox16.Controls.Add(Me.pnlExistingMeasured)
        Me.GroupBox16.Controls.Add(Me.pnlExisitngNameplate)
        Me.GroupBox16.Controls.Add(Me.Label89)
        Me.GroupBox16.Controls.Add(Me.Label100)
        Me.GroupBox16.Controls.Add(Me.Label90)
        Me.GroupBox16.Controls.Add(Me.Label91)
        Me.GroupBox16.Controls.Add(Me.Label108)
        Me.GroupBox16.Controls.Add(Me.Label102)
        Me.GroupBox16.Controls.Add(Me.Label47)
        Me.GroupBox16.Controls.Add(Me.Label92)
        Me.GroupBox16.Controls.Add(Me.Label103)
        Me.GroupBox16.Controls.Add(Me.Label93)
        Me.GroupBox16.Controls.Add(Me.Label107)
        Me.GroupBox16.Controls.Add(Me.Label94)
        Me.GroupBox16.Controls.Add(Me.Label104)
        Me.GroupBox16.Controls.Add(Me.Label95)
        Me.GroupBox16.Controls.Add(Me.Label96)
        Me.GroupBox16.Controls.Add(Me.Label106)
        Me.GroupBox16.Controls.Add(Me.Label97)
        Me.GroupBox16.Controls.Add(Me.Label105)
        Me.GroupBox16.Controls.Add(Me.Label98)
        Me.GroupBox16.Controls.Add(Me.Label99)
        Me.GroupBox16.Controls.Add(Me.Label101)
        resources.ApplyResources(Me.GroupBox16, "GroupBox16")
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.TabStop = False
        'pnlExistingMeasured
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_Voltage)
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_PercentFullLoad)
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_CurrentFLA)
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_Effeciency)
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_FLKWShaftOutput)
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_Torque)
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_TotalInputKW)
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_PowerFactor)
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_OutputShaftHP)
        Me.pnlExistingMeasured.Controls.Add(Me.tboxMeasured_Speed)
        resources.ApplyResources(Me.pnlExistingMeasured, "pnlExistingMeasured")
        Me.pnlExistingMeasured.Name = "pnlExistingMeasured"
        Me.pnlExistingMeasured.Tag = "existingMeasured"
        'tboxMeasured_Voltage
        Me.tboxMeasured_Voltage.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxMeasured_Voltage, "tboxMeasured_Voltage")
        Me.tboxMeasured_Voltage.Name = "tboxMeasured_Voltage"
        Me.tboxMeasured_Voltage.Tag = "voltage"
        'tboxMeasured_PercentFullLoad
        Me.tboxMeasured_PercentFullLoad.BackColor = System.Drawing.Color.Moccasin
        resources.ApplyResources(Me.tboxMeasured_PercentFullLoad, "tboxMeasured_PercentFullLoad")
        Me.tboxMeasured_PercentFullLoad.Name = "tboxMeasured_PercentFullLoad"
        Me.tboxMeasured_PercentFullLoad.Tag = "perc_full_load"
        'tboxMeasured_CurrentFLA
        Me.tboxMeasured_CurrentFLA.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxMeasured_CurrentFLA, "tboxMeasured_CurrentFLA")
        Me.tboxMeasured_CurrentFLA.Name = "tboxMeasured_CurrentFLA"
        Me.tboxMeasured_CurrentFLA.Tag = "current_fla"
        'tboxMeasured_Effeciency
        Me.tboxMeasured_Effeciency.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxMeasured_Effeciency, "tboxMeasured_Effeciency")
        Me.tboxMeasured_Effeciency.Name = "tboxMeasured_Effeciency"
        Me.tboxMeasured_Effeciency.Tag = "efficiency"
        'tboxMeasured_FLKWShaftOutput
        Me.tboxMeasured_FLKWShaftOutput.BackColor = System.Drawing.Color.Moccasin
        resources.ApplyResources(Me.tboxMeasured_FLKWShaftOutput, "tboxMeasured_FLKWShaftOutput")
        Me.tboxMeasured_FLKWShaftOutput.Name = "tboxMeasured_FLKWShaftOutput"
        Me.tboxMeasured_FLKWShaftOutput.Tag = "full_load_shaft_output_kw"
        'tboxMeasured_Torque
        Me.tboxMeasured_Torque.BackColor = System.Drawing.Color.Moccasin
        resources.ApplyResources(Me.tboxMeasured_Torque, "tboxMeasured_Torque")
        Me.tboxMeasured_Torque.Name = "tboxMeasured_Torque"
        Me.tboxMeasured_Torque.Tag = "torque"
        'tboxMeasured_TotalInputKW
        Me.tboxMeasured_TotalInputKW.BackColor = System.Drawing.Color.Moccasin
        resources.ApplyResources(Me.tboxMeasured_TotalInputKW, "tboxMeasured_TotalInputKW")
        Me.tboxMeasured_TotalInputKW.Name = "tboxMeasured_TotalInputKW"
        Me.tboxMeasured_TotalInputKW.Tag = "total_input_kw"
        'tboxMeasured_PowerFactor
        Me.tboxMeasured_PowerFactor.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxMeasured_PowerFactor, "tboxMeasured_PowerFactor")
        Me.tboxMeasured_PowerFactor.Name = "tboxMeasured_PowerFactor"
        Me.tboxMeasured_PowerFactor.Tag = "power_factor"
        'tboxMeasured_OutputShaftHP
        Me.tboxMeasured_OutputShaftHP.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxMeasured_OutputShaftHP, "tboxMeasured_OutputShaftHP")
        Me.tboxMeasured_OutputShaftHP.Name = "tboxMeasured_OutputShaftHP"
        Me.tboxMeasured_OutputShaftHP.Tag = "output_shaft_hp"
        'tboxMeasured_Speed
        Me.tboxMeasured_Speed.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxMeasured_Speed, "tboxMeasured_Speed")
        Me.tboxMeasured_Speed.Name = "tboxMeasured_Speed"
        Me.tboxMeasured_Speed.Tag = "speed"
        'pnlExisitngNameplate
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_Voltage)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_PercentFullLoad)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_CurrentFLA)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_TotalInputKW)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_Torque)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_FLkWShaftOutput)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_PowerFactor)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_ServiceFactor)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_Efficiency)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_OutputShaftHP)
        Me.pnlExisitngNameplate.Controls.Add(Me.tboxNameplate_Speed)
        resources.ApplyResources(Me.pnlExisitngNameplate, "pnlExisitngNameplate")
        Me.pnlExisitngNameplate.Name = "pnlExisitngNameplate"
        Me.pnlExisitngNameplate.Tag = "existingNameplate"
        'tboxNameplate_Voltage
        Me.tboxNameplate_Voltage.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxNameplate_Voltage, "tboxNameplate_Voltage")
        Me.tboxNameplate_Voltage.Name = "tboxNameplate_Voltage"
        Me.tboxNameplate_Voltage.Tag = "voltage"
        'tboxNameplate_PercentFullLoad
        Me.tboxNameplate_PercentFullLoad.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        resources.ApplyResources(Me.tboxNameplate_PercentFullLoad, "tboxNameplate_PercentFullLoad")
        Me.tboxNameplate_PercentFullLoad.Name = "tboxNameplate_PercentFullLoad"
        Me.tboxNameplate_PercentFullLoad.ReadOnly = True
        Me.tboxNameplate_PercentFullLoad.Tag = "perc_full_load"
        'tboxNameplate_CurrentFLA
        Me.tboxNameplate_CurrentFLA.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxNameplate_CurrentFLA, "tboxNameplate_CurrentFLA")
        Me.tboxNameplate_CurrentFLA.Name = "tboxNameplate_CurrentFLA"
        Me.tboxNameplate_CurrentFLA.Tag = "current_fla"
        'tboxNameplate_TotalInputKW
        Me.tboxNameplate_TotalInputKW.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        resources.ApplyResources(Me.tboxNameplate_TotalInputKW, "tboxNameplate_TotalInputKW")
        Me.tboxNameplate_TotalInputKW.Name = "tboxNameplate_TotalInputKW"
        Me.tboxNameplate_TotalInputKW.Tag = "total_input_kw"
        'tboxNameplate_Torque
        Me.tboxNameplate_Torque.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        resources.ApplyResources(Me.tboxNameplate_Torque, "tboxNameplate_Torque")
        Me.tboxNameplate_Torque.Name = "tboxNameplate_Torque"
        Me.tboxNameplate_Torque.Tag = "torque"
        'tboxNameplate_FLkWShaftOutput
        Me.tboxNameplate_FLkWShaftOutput.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        resources.ApplyResources(Me.tboxNameplate_FLkWShaftOutput, "tboxNameplate_FLkWShaftOutput")
        Me.tboxNameplate_FLkWShaftOutput.Name = "tboxNameplate_FLkWShaftOutput"
        Me.tboxNameplate_FLkWShaftOutput.Tag = "full_load_shaft_output_kw"
        'tboxNameplate_PowerFactor
        Me.tboxNameplate_PowerFactor.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxNameplate_PowerFactor, "tboxNameplate_PowerFactor")
        Me.tboxNameplate_PowerFactor.Name = "tboxNameplate_PowerFactor"
        Me.tboxNameplate_PowerFactor.Tag = "power_factor"
        'tboxNameplate_ServiceFactor
        Me.tboxNameplate_ServiceFactor.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxNameplate_ServiceFactor, "tboxNameplate_ServiceFactor")
        Me.tboxNameplate_ServiceFactor.Name = "tboxNameplate_ServiceFactor"
        Me.tboxNameplate_ServiceFactor.Tag = "service_factor"
        'tboxNameplate_Efficiency
        Me.tboxNameplate_Efficiency.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxNameplate_Efficiency, "tboxNameplate_Efficiency")
        Me.tboxNameplate_Efficiency.Name = "tboxNameplate_Efficiency"
        Me.tboxNameplate_Efficiency.Tag = "efficiency"
        'tboxNameplate_OutputShaftHP
        Me.tboxNameplate_OutputShaftHP.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxNameplate_OutputShaftHP, "tboxNameplate_OutputShaftHP")
        Me.tboxNameplate_OutputShaftHP.Name = "tboxNameplate_OutputShaftHP"
        Me.tboxNameplate_OutputShaftHP.Tag = "output_shaft_hp"
        'tboxNameplate_Speed
        Me.tboxNameplate_Speed.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxNameplate_Speed, "tboxNameplate_Speed")
        Me.tboxNameplate_Speed.Name = "tboxNameplate_Speed"
        Me.tboxNameplate_Speed.Tag = "speed"
        'Label89
        resources.ApplyResources(Me.Label89, "Label89")
        Me.Label89.Name = "Label89"
        'Label100
        resources.ApplyResources(Me.Label100, "Label100")
        Me.Label100.Name = "Label100"
        'Label90
        resources.ApplyResources(Me.Label90, "Label90")
        Me.Label90.Name = "Label90"
        'Label91
        resources.ApplyResources(Me.Label91, "Label91")
        Me.Label91.Name = "Label91"
        'Label108
        resources.ApplyResources(Me.Label108, "Label108")
        Me.Label108.Name = "Label108"
        'Label102
        resources.ApplyResources(Me.Label102, "Label102")
        Me.Label102.Name = "Label102"
        'Label47
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.Name = "Label47"
        'Label92
        resources.ApplyResources(Me.Label92, "Label92")
        Me.Label92.Name = "Label92"
        'Label103
        resources.ApplyResources(Me.Label103, "Label103")
        Me.Label103.Name = "Label103"
        'Label93
        resources.ApplyResources(Me.Label93, "Label93")
        Me.Label93.Name = "Label93"
        'Label107
        resources.ApplyResources(Me.Label107, "Label107")
        Me.Label107.Name = "Label107"
        'Label94
        resources.ApplyResources(Me.Label94, "Label94")
        Me.Label94.Name = "Label94"
        'Label104
        resources.ApplyResources(Me.Label104, "Label104")
        Me.Label104.Name = "Label104"
        'Label95
        resources.ApplyResources(Me.Label95, "Label95")
        Me.Label95.Name = "Label95"
        'Label96
        resources.ApplyResources(Me.Label96, "Label96")
        Me.Label96.Name = "Label96"
        'Label106
        resources.ApplyResources(Me.Label106, "Label106")
        Me.Label106.Name = "Label106"
        'Label97
        resources.ApplyResources(Me.Label97, "Label97")
        Me.Label97.Name = "Label97"
        'Label105
        resources.ApplyResources(Me.Label105, "Label105")
        Me.Label105.Name = "Label105"
        'Label98
        resources.ApplyResources(Me.Label98, "Label98")
        Me.Label98.Name = "Label98"
        'Label99
        resources.ApplyResources(Me.Label99, "Label99")
        Me.Label99.Name = "Label99"
        'Label101
        resources.ApplyResources(Me.Label101, "Label101")
        Me.Label101.Name = "Label101"
        'GroupBox7
        Me.GroupBox7.Controls.Add(Me.Label73)
        Me.GroupBox7.Controls.Add(Me.Label72)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        'Label73
        resources.ApplyResources(Me.Label73, "Label73")
        Me.Label73.Name = "Label73"
        'Label72
        resources.ApplyResources(Me.Label72, "Label72")
        Me.Label72.Name = "Label72"
        'Button1
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        'tp_replacementMotor
        Me.tp_replacementMotor.Controls.Add(Me.GroupBox6)
        resources.ApplyResources(Me.tp_replacementMotor, "tp_replacementMotor")
        Me.tp_replacementMotor.Name = "tp_replacementMotor"
        Me.tp_replacementMotor.UseVisualStyleBackColor = True
        'GroupBox6
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.Label19)
        Me.GroupBox6.Controls.Add(Me.Label21)
        Me.GroupBox6.Controls.Add(Me.Label22)
        Me.GroupBox6.Controls.Add(Me.Label35)
        Me.GroupBox6.Controls.Add(Me.Label36)
        Me.GroupBox6.Controls.Add(Me.Label41)
        Me.GroupBox6.Controls.Add(Me.Label42)
        Me.GroupBox6.Controls.Add(Me.Label44)
        Me.GroupBox6.Controls.Add(Me.Label45)
        Me.GroupBox6.Controls.Add(Me.pnlRepNameplateInfo)
        Me.GroupBox6.Controls.Add(Me.GroupBox18)
        Me.GroupBox6.Controls.Add(Me.GroupBox14)
        Me.GroupBox6.Controls.Add(Me.btn_copyExisitingNameplate)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        'Label14
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Name = "Label14"
        Me.Label14.Tag = ""
        'Label17
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Name = "Label17"
        Me.Label17.Tag = ""
        'Label19
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Name = "Label19"
        Me.Label19.Tag = ""
        'Label21
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Name = "Label21"
        Me.Label21.Tag = ""
        'Label22
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Name = "Label22"
        Me.Label22.Tag = ""
        'Label35
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Name = "Label35"
        Me.Label35.Tag = ""
        'Label36
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Name = "Label36"
        Me.Label36.Tag = ""
        'Label41
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.Name = "Label41"
        Me.Label41.Tag = ""
        'Label42
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.BackColor = System.Drawing.Color.Transparent
        Me.Label42.Name = "Label42"
        Me.Label42.Tag = ""
        'Label44
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.BackColor = System.Drawing.Color.Transparent
        Me.Label44.Name = "Label44"
        Me.Label44.Tag = ""
        'Label45
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.BackColor = System.Drawing.Color.Transparent
        Me.Label45.Name = "Label45"
        Me.Label45.Tag = ""
        'pnlRepNameplateInfo
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label33)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label32)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label31)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label30)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label29)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label28)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label27)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label26)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label25)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label24)
        Me.pnlRepNameplateInfo.Controls.Add(Me.Label23)
        resources.ApplyResources(Me.pnlRepNameplateInfo, "pnlRepNameplateInfo")
        Me.pnlRepNameplateInfo.Name = "pnlRepNameplateInfo"
        Me.pnlRepNameplateInfo.Tag = "replacementNameplate"
        'Label33
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        Me.Label33.Tag = "frame"
        'Label32
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        Me.Label32.Tag = "insulation"
        'Label31
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        Me.Label31.Tag = "enclosure"
        'Label30
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        Me.Label30.Tag = "serial_num"
        'Label29
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        Me.Label29.Tag = "model_num"
        'Label28
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        Me.Label28.Tag = "manufacturer"
        'Label27
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        Me.Label27.Tag = "motor_type"
        'Label26
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        Me.Label26.Tag = "circuit"
        'Label25
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        Me.Label25.Tag = "asset_UUID"
        'Label24
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        Me.Label24.Tag = "motor_name"
        'Label23
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        Me.Label23.Tag = "location"
        'GroupBox18
        Me.GroupBox18.Controls.Add(Me.pnlSearchRangeValues)
        Me.GroupBox18.Controls.Add(Me.btnClearSearchCriteria)
        Me.GroupBox18.Controls.Add(Me.pnlSearchCriteria)
        Me.GroupBox18.Controls.Add(Me.Label77)
        Me.GroupBox18.Controls.Add(Me.Label75)
        Me.GroupBox18.Controls.Add(Me.Label43)
        Me.GroupBox18.Controls.Add(Me.btnRangeUp_V)
        Me.GroupBox18.Controls.Add(Me.Button2)
        Me.GroupBox18.Controls.Add(Me.btnRangeUp_FLA)
        Me.GroupBox18.Controls.Add(Me.Label76)
        Me.GroupBox18.Controls.Add(Me.Label74)
        Me.GroupBox18.Controls.Add(Me.btnRangeUp_HP)
        Me.GroupBox18.Controls.Add(Me.Button8)
        Me.GroupBox18.Controls.Add(Me.btnRangeDown_RPM)
        Me.GroupBox18.Controls.Add(Me.Label9)
        Me.GroupBox18.Controls.Add(Me.Button7)
        Me.GroupBox18.Controls.Add(Me.btnRangeDown_kW)
        Me.GroupBox18.Controls.Add(Me.btnRangeUp_kW)
        Me.GroupBox18.Controls.Add(Me.Button6)
        Me.GroupBox18.Controls.Add(Me.btnRangeDown_HP)
        Me.GroupBox18.Controls.Add(Me.btnRangeUp_RPM)
        Me.GroupBox18.Controls.Add(Me.Button5)
        Me.GroupBox18.Controls.Add(Me.Button3)
        Me.GroupBox18.Controls.Add(Me.btnRangeDown_V)
        Me.GroupBox18.Controls.Add(Me.btnRangeDown_FLA)
        resources.ApplyResources(Me.GroupBox18, "GroupBox18")
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.TabStop = False
        'pnlSearchRangeValues
        Me.pnlSearchRangeValues.Controls.Add(Me.tbox_VRange)
        Me.pnlSearchRangeValues.Controls.Add(Me.tbox_HPRange)
        Me.pnlSearchRangeValues.Controls.Add(Me.tbox_FLARange)
        Me.pnlSearchRangeValues.Controls.Add(Me.tbox_KWRange)
        Me.pnlSearchRangeValues.Controls.Add(Me.tbox_RPMRange)
        resources.ApplyResources(Me.pnlSearchRangeValues, "pnlSearchRangeValues")
        Me.pnlSearchRangeValues.Name = "pnlSearchRangeValues"
        'tbox_VRange
        resources.ApplyResources(Me.tbox_VRange, "tbox_VRange")
        Me.tbox_VRange.Name = "tbox_VRange"
        'tbox_HPRange
        resources.ApplyResources(Me.tbox_HPRange, "tbox_HPRange")
        Me.tbox_HPRange.Name = "tbox_HPRange"
        'tbox_FLARange
        resources.ApplyResources(Me.tbox_FLARange, "tbox_FLARange")
        Me.tbox_FLARange.Name = "tbox_FLARange"
        'tbox_KWRange
        resources.ApplyResources(Me.tbox_KWRange, "tbox_KWRange")
        Me.tbox_KWRange.Name = "tbox_KWRange"
        'tbox_RPMRange
        resources.ApplyResources(Me.tbox_RPMRange, "tbox_RPMRange")
        Me.tbox_RPMRange.Name = "tbox_RPMRange"
        'btnClearSearchCriteria
        resources.ApplyResources(Me.btnClearSearchCriteria, "btnClearSearchCriteria")
        Me.btnClearSearchCriteria.Name = "btnClearSearchCriteria"
        Me.btnClearSearchCriteria.UseVisualStyleBackColor = True
        'pnlSearchCriteria
        Me.pnlSearchCriteria.Controls.Add(Me.tbox_RepMtr_voltage)
        Me.pnlSearchCriteria.Controls.Add(Me.tbox_RepMtr_kilowatts)
        Me.pnlSearchCriteria.Controls.Add(Me.tbox_RepMtr_fullLoadAmps)
        Me.pnlSearchCriteria.Controls.Add(Me.tbox_RepMtr_speed)
        Me.pnlSearchCriteria.Controls.Add(Me.tbox_RepMtr_horsePower)
        resources.ApplyResources(Me.pnlSearchCriteria, "pnlSearchCriteria")
        Me.pnlSearchCriteria.Name = "pnlSearchCriteria"
        'tbox_RepMtr_voltage
        Me.tbox_RepMtr_voltage.BackColor = System.Drawing.Color.Bisque
        resources.ApplyResources(Me.tbox_RepMtr_voltage, "tbox_RepMtr_voltage")
        Me.tbox_RepMtr_voltage.Name = "tbox_RepMtr_voltage"
        'tbox_RepMtr_kilowatts
        Me.tbox_RepMtr_kilowatts.BackColor = System.Drawing.Color.Bisque
        resources.ApplyResources(Me.tbox_RepMtr_kilowatts, "tbox_RepMtr_kilowatts")
        Me.tbox_RepMtr_kilowatts.Name = "tbox_RepMtr_kilowatts"
        'tbox_RepMtr_fullLoadAmps
        Me.tbox_RepMtr_fullLoadAmps.BackColor = System.Drawing.Color.Bisque
        resources.ApplyResources(Me.tbox_RepMtr_fullLoadAmps, "tbox_RepMtr_fullLoadAmps")
        Me.tbox_RepMtr_fullLoadAmps.Name = "tbox_RepMtr_fullLoadAmps"
        'tbox_RepMtr_speed
        Me.tbox_RepMtr_speed.BackColor = System.Drawing.Color.Bisque
        resources.ApplyResources(Me.tbox_RepMtr_speed, "tbox_RepMtr_speed")
        Me.tbox_RepMtr_speed.Name = "tbox_RepMtr_speed"
        'tbox_RepMtr_horsePower
        Me.tbox_RepMtr_horsePower.BackColor = System.Drawing.Color.Bisque
        resources.ApplyResources(Me.tbox_RepMtr_horsePower, "tbox_RepMtr_horsePower")
        Me.tbox_RepMtr_horsePower.Name = "tbox_RepMtr_horsePower"
        'Label77
        resources.ApplyResources(Me.Label77, "Label77")
        Me.Label77.Name = "Label77"
        'Label75
        resources.ApplyResources(Me.Label75, "Label75")
        Me.Label75.Name = "Label75"
        'Label43
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        Me.Label43.Tag = ""
        'btnRangeUp_V
        Me.btnRangeUp_V.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeUp_V, "btnRangeUp_V")
        Me.btnRangeUp_V.ForeColor = System.Drawing.Color.Green
        Me.btnRangeUp_V.Name = "btnRangeUp_V"
        Me.btnRangeUp_V.UseVisualStyleBackColor = False
        'Button2
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        'btnRangeUp_FLA
        Me.btnRangeUp_FLA.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeUp_FLA, "btnRangeUp_FLA")
        Me.btnRangeUp_FLA.ForeColor = System.Drawing.Color.Green
        Me.btnRangeUp_FLA.Name = "btnRangeUp_FLA"
        Me.btnRangeUp_FLA.UseVisualStyleBackColor = False
        'Label76
        resources.ApplyResources(Me.Label76, "Label76")
        Me.Label76.Name = "Label76"
        'Label74
        resources.ApplyResources(Me.Label74, "Label74")
        Me.Label74.Name = "Label74"
        'btnRangeUp_HP
        Me.btnRangeUp_HP.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeUp_HP, "btnRangeUp_HP")
        Me.btnRangeUp_HP.ForeColor = System.Drawing.Color.Green
        Me.btnRangeUp_HP.Name = "btnRangeUp_HP"
        Me.btnRangeUp_HP.UseVisualStyleBackColor = False
        'Button8
        Me.Button8.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Button8, "Button8")
        Me.Button8.ForeColor = System.Drawing.Color.Red
        Me.Button8.Name = "Button8"
        Me.Button8.UseVisualStyleBackColor = False
        'btnRangeDown_RPM
        Me.btnRangeDown_RPM.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeDown_RPM, "btnRangeDown_RPM")
        Me.btnRangeDown_RPM.ForeColor = System.Drawing.Color.Red
        Me.btnRangeDown_RPM.Name = "btnRangeDown_RPM"
        Me.btnRangeDown_RPM.UseVisualStyleBackColor = False
        'Label9
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        'Button7
        Me.Button7.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Button7, "Button7")
        Me.Button7.ForeColor = System.Drawing.Color.Red
        Me.Button7.Name = "Button7"
        Me.Button7.UseVisualStyleBackColor = False
        'btnRangeDown_kW
        Me.btnRangeDown_kW.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeDown_kW, "btnRangeDown_kW")
        Me.btnRangeDown_kW.ForeColor = System.Drawing.Color.Red
        Me.btnRangeDown_kW.Name = "btnRangeDown_kW"
        Me.btnRangeDown_kW.UseVisualStyleBackColor = False
        'btnRangeUp_kW
        Me.btnRangeUp_kW.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeUp_kW, "btnRangeUp_kW")
        Me.btnRangeUp_kW.ForeColor = System.Drawing.Color.Green
        Me.btnRangeUp_kW.Name = "btnRangeUp_kW"
        Me.btnRangeUp_kW.UseVisualStyleBackColor = False
        'Button6
        Me.Button6.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Button6, "Button6")
        Me.Button6.ForeColor = System.Drawing.Color.Red
        Me.Button6.Name = "Button6"
        Me.Button6.UseVisualStyleBackColor = False
        'btnRangeDown_HP
        Me.btnRangeDown_HP.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeDown_HP, "btnRangeDown_HP")
        Me.btnRangeDown_HP.ForeColor = System.Drawing.Color.Red
        Me.btnRangeDown_HP.Name = "btnRangeDown_HP"
        Me.btnRangeDown_HP.UseVisualStyleBackColor = False
        'btnRangeUp_RPM
        Me.btnRangeUp_RPM.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeUp_RPM, "btnRangeUp_RPM")
        Me.btnRangeUp_RPM.ForeColor = System.Drawing.Color.Green
        Me.btnRangeUp_RPM.Name = "btnRangeUp_RPM"
        Me.btnRangeUp_RPM.UseVisualStyleBackColor = False
        'Button5
        Me.Button5.BackColor = System.Drawing.Color.Transparent
        Me.Button5.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.Button5, "Button5")
        Me.Button5.ForeColor = System.Drawing.Color.Red
        Me.Button5.Name = "Button5"
        Me.Button5.UseVisualStyleBackColor = False
        'Button3
        Me.Button3.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.ForeColor = System.Drawing.Color.Red
        Me.Button3.Name = "Button3"
        Me.Button3.UseVisualStyleBackColor = False
        'btnRangeDown_V
        Me.btnRangeDown_V.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeDown_V, "btnRangeDown_V")
        Me.btnRangeDown_V.ForeColor = System.Drawing.Color.Red
        Me.btnRangeDown_V.Name = "btnRangeDown_V"
        Me.btnRangeDown_V.UseVisualStyleBackColor = False
        'btnRangeDown_FLA
        Me.btnRangeDown_FLA.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btnRangeDown_FLA, "btnRangeDown_FLA")
        Me.btnRangeDown_FLA.ForeColor = System.Drawing.Color.Red
        Me.btnRangeDown_FLA.Name = "btnRangeDown_FLA"
        Me.btnRangeDown_FLA.UseVisualStyleBackColor = False
        'GroupBox14
        Me.GroupBox14.Controls.Add(Me.pnlRepEstimated)
        Me.GroupBox14.Controls.Add(Me.pnlRepNameplate)
        Me.GroupBox14.Controls.Add(Me.Label131)
        Me.GroupBox14.Controls.Add(Me.Label132)
        Me.GroupBox14.Controls.Add(Me.Button4)
        Me.GroupBox14.Controls.Add(Me.Label120)
        Me.GroupBox14.Controls.Add(Me.Label130)
        Me.GroupBox14.Controls.Add(Me.Label129)
        Me.GroupBox14.Controls.Add(Me.Label128)
        Me.GroupBox14.Controls.Add(Me.Label46)
        Me.GroupBox14.Controls.Add(Me.Label127)
        Me.GroupBox14.Controls.Add(Me.Label126)
        Me.GroupBox14.Controls.Add(Me.Label125)
        Me.GroupBox14.Controls.Add(Me.Label124)
        Me.GroupBox14.Controls.Add(Me.Label123)
        Me.GroupBox14.Controls.Add(Me.Label122)
        Me.GroupBox14.Controls.Add(Me.Label121)
        Me.GroupBox14.Controls.Add(Me.Label110)
        Me.GroupBox14.Controls.Add(Me.Label114)
        Me.GroupBox14.Controls.Add(Me.Label115)
        Me.GroupBox14.Controls.Add(Me.Label116)
        Me.GroupBox14.Controls.Add(Me.Label117)
        Me.GroupBox14.Controls.Add(Me.Label118)
        Me.GroupBox14.Controls.Add(Me.Label119)
        resources.ApplyResources(Me.GroupBox14, "GroupBox14")
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.TabStop = False
        'pnlRepEstimated
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_Voltage)
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_FLKWShaftOutput)
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_OutputHP)
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_FLKWInput)
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_Speed)
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_CurrentFLA)
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_PercentFullLoad)
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_FLEfficiency)
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_Torque)
        Me.pnlRepEstimated.Controls.Add(Me.tboxRepEstimated_PowerFactor)
        resources.ApplyResources(Me.pnlRepEstimated, "pnlRepEstimated")
        Me.pnlRepEstimated.Name = "pnlRepEstimated"
        Me.pnlRepEstimated.Tag = "replacementEstimated"
        'tboxRepEstimated_Voltage
        Me.tboxRepEstimated_Voltage.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxRepEstimated_Voltage, "tboxRepEstimated_Voltage")
        Me.tboxRepEstimated_Voltage.Name = "tboxRepEstimated_Voltage"
        Me.tboxRepEstimated_Voltage.Tag = "voltage"
        'tboxRepEstimated_FLKWShaftOutput
        Me.tboxRepEstimated_FLKWShaftOutput.BackColor = System.Drawing.Color.Moccasin
        resources.ApplyResources(Me.tboxRepEstimated_FLKWShaftOutput, "tboxRepEstimated_FLKWShaftOutput")
        Me.tboxRepEstimated_FLKWShaftOutput.Name = "tboxRepEstimated_FLKWShaftOutput"
        Me.tboxRepEstimated_FLKWShaftOutput.Tag = "full_load_shaft_output_kw"
        'tboxRepEstimated_OutputHP
        Me.tboxRepEstimated_OutputHP.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxRepEstimated_OutputHP, "tboxRepEstimated_OutputHP")
        Me.tboxRepEstimated_OutputHP.Name = "tboxRepEstimated_OutputHP"
        Me.tboxRepEstimated_OutputHP.Tag = "output_shaft_hp"
        'tboxRepEstimated_FLKWInput
        Me.tboxRepEstimated_FLKWInput.BackColor = System.Drawing.Color.Moccasin
        resources.ApplyResources(Me.tboxRepEstimated_FLKWInput, "tboxRepEstimated_FLKWInput")
        Me.tboxRepEstimated_FLKWInput.Name = "tboxRepEstimated_FLKWInput"
        Me.tboxRepEstimated_FLKWInput.Tag = "total_input_kw"
        'tboxRepEstimated_Speed
        Me.tboxRepEstimated_Speed.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxRepEstimated_Speed, "tboxRepEstimated_Speed")
        Me.tboxRepEstimated_Speed.Name = "tboxRepEstimated_Speed"
        Me.tboxRepEstimated_Speed.Tag = "speed"
        'tboxRepEstimated_CurrentFLA
        Me.tboxRepEstimated_CurrentFLA.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxRepEstimated_CurrentFLA, "tboxRepEstimated_CurrentFLA")
        Me.tboxRepEstimated_CurrentFLA.Name = "tboxRepEstimated_CurrentFLA"
        Me.tboxRepEstimated_CurrentFLA.Tag = "current_fla"
        'tboxRepEstimated_PercentFullLoad
        Me.tboxRepEstimated_PercentFullLoad.BackColor = System.Drawing.Color.Moccasin
        resources.ApplyResources(Me.tboxRepEstimated_PercentFullLoad, "tboxRepEstimated_PercentFullLoad")
        Me.tboxRepEstimated_PercentFullLoad.Name = "tboxRepEstimated_PercentFullLoad"
        Me.tboxRepEstimated_PercentFullLoad.Tag = "perc_full_load"
        'tboxRepEstimated_FLEfficiency
        Me.tboxRepEstimated_FLEfficiency.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxRepEstimated_FLEfficiency, "tboxRepEstimated_FLEfficiency")
        Me.tboxRepEstimated_FLEfficiency.Name = "tboxRepEstimated_FLEfficiency"
        Me.tboxRepEstimated_FLEfficiency.Tag = "efficiency"
        'tboxRepEstimated_Torque
        Me.tboxRepEstimated_Torque.BackColor = System.Drawing.Color.Moccasin
        resources.ApplyResources(Me.tboxRepEstimated_Torque, "tboxRepEstimated_Torque")
        Me.tboxRepEstimated_Torque.Name = "tboxRepEstimated_Torque"
        Me.tboxRepEstimated_Torque.Tag = "torque"
        'tboxRepEstimated_PowerFactor
        Me.tboxRepEstimated_PowerFactor.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tboxRepEstimated_PowerFactor, "tboxRepEstimated_PowerFactor")
        Me.tboxRepEstimated_PowerFactor.Name = "tboxRepEstimated_PowerFactor"
        Me.tboxRepEstimated_PowerFactor.Tag = "power_factor"
        'pnlRepNameplate
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_FLKWShaftOutput)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_Voltage)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_FLKWInput)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_Speed)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_OutputHP)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_PercentFullLoad)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_ServiceFactor)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_CurrentFLA)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_Torque)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_FLEfficiency)
        Me.pnlRepNameplate.Controls.Add(Me.tboxRepNameplate_PowerFactor)
        resources.ApplyResources(Me.pnlRepNameplate, "pnlRepNameplate")
        Me.pnlRepNameplate.Name = "pnlRepNameplate"
        Me.pnlRepNameplate.Tag = "replacementNameplate"
        'tboxRepNameplate_FLKWShaftOutput
        Me.tboxRepNameplate_FLKWShaftOutput.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        resources.ApplyResources(Me.tboxRepNameplate_FLKWShaftOutput, "tboxRepNameplate_FLKWShaftOutput")
        Me.tboxRepNameplate_FLKWShaftOutput.Name = "tboxRepNameplate_FLKWShaftOutput"
        Me.tboxRepNameplate_FLKWShaftOutput.Tag = "full_load_shaft_output_kw"
        'tboxRepNameplate_Voltage
        Me.tboxRepNameplate_Voltage.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxRepNameplate_Voltage, "tboxRepNameplate_Voltage")
        Me.tboxRepNameplate_Voltage.Name = "tboxRepNameplate_Voltage"
        Me.tboxRepNameplate_Voltage.Tag = "voltage"
        'tboxRepNameplate_FLKWInput
        Me.tboxRepNameplate_FLKWInput.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        resources.ApplyResources(Me.tboxRepNameplate_FLKWInput, "tboxRepNameplate_FLKWInput")
        Me.tboxRepNameplate_FLKWInput.Name = "tboxRepNameplate_FLKWInput"
        Me.tboxRepNameplate_FLKWInput.Tag = "total_input_kw"
        'tboxRepNameplate_Speed
        Me.tboxRepNameplate_Speed.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxRepNameplate_Speed, "tboxRepNameplate_Speed")
        Me.tboxRepNameplate_Speed.Name = "tboxRepNameplate_Speed"
        Me.tboxRepNameplate_Speed.Tag = "speed"
        'tboxRepNameplate_OutputHP
        Me.tboxRepNameplate_OutputHP.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxRepNameplate_OutputHP, "tboxRepNameplate_OutputHP")
        Me.tboxRepNameplate_OutputHP.Name = "tboxRepNameplate_OutputHP"
        Me.tboxRepNameplate_OutputHP.Tag = "output_shaft_hp"
        'tboxRepNameplate_PercentFullLoad
        Me.tboxRepNameplate_PercentFullLoad.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        resources.ApplyResources(Me.tboxRepNameplate_PercentFullLoad, "tboxRepNameplate_PercentFullLoad")
        Me.tboxRepNameplate_PercentFullLoad.Name = "tboxRepNameplate_PercentFullLoad"
        Me.tboxRepNameplate_PercentFullLoad.ReadOnly = True
        Me.tboxRepNameplate_PercentFullLoad.Tag = "perc_full_load"
        'tboxRepNameplate_ServiceFactor
        Me.tboxRepNameplate_ServiceFactor.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxRepNameplate_ServiceFactor, "tboxRepNameplate_ServiceFactor")
        Me.tboxRepNameplate_ServiceFactor.Name = "tboxRepNameplate_ServiceFactor"
        Me.tboxRepNameplate_ServiceFactor.Tag = "service_factor"
        'tboxRepNameplate_CurrentFLA
        Me.tboxRepNameplate_CurrentFLA.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxRepNameplate_CurrentFLA, "tboxRepNameplate_CurrentFLA")
        Me.tboxRepNameplate_CurrentFLA.Name = "tboxRepNameplate_CurrentFLA"
        Me.tboxRepNameplate_CurrentFLA.Tag = "current_fla"
        'tboxRepNameplate_Torque
        Me.tboxRepNameplate_Torque.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        resources.ApplyResources(Me.tboxRepNameplate_Torque, "tboxRepNameplate_Torque")
        Me.tboxRepNameplate_Torque.Name = "tboxRepNameplate_Torque"
        Me.tboxRepNameplate_Torque.Tag = "torque"
        'tboxRepNameplate_FLEfficiency
        Me.tboxRepNameplate_FLEfficiency.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxRepNameplate_FLEfficiency, "tboxRepNameplate_FLEfficiency")
        Me.tboxRepNameplate_FLEfficiency.Name = "tboxRepNameplate_FLEfficiency"
        Me.tboxRepNameplate_FLEfficiency.Tag = "efficiency"
        'tboxRepNameplate_PowerFactor
        Me.tboxRepNameplate_PowerFactor.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.tboxRepNameplate_PowerFactor, "tboxRepNameplate_PowerFactor")
        Me.tboxRepNameplate_PowerFactor.Name = "tboxRepNameplate_PowerFactor"
        Me.tboxRepNameplate_PowerFactor.Tag = "power_factor"
        'Label131
        resources.ApplyResources(Me.Label131, "Label131")
        Me.Label131.Name = "Label131"
        'Label132
        resources.ApplyResources(Me.Label132, "Label132")
        Me.Label132.Name = "Label132"
        'Button4
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        'Label120
        resources.ApplyResources(Me.Label120, "Label120")
        Me.Label120.Name = "Label120"
        'Label130
        resources.ApplyResources(Me.Label130, "Label130")
        Me.Label130.Name = "Label130"
        'Label129
        resources.ApplyResources(Me.Label129, "Label129")
        Me.Label129.Name = "Label129"
        'Label128
        resources.ApplyResources(Me.Label128, "Label128")
        Me.Label128.Name = "Label128"
        'Label46
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Name = "Label46"
        'Label127
        resources.ApplyResources(Me.Label127, "Label127")
        Me.Label127.Name = "Label127"
        'Label126
        resources.ApplyResources(Me.Label126, "Label126")
        Me.Label126.Name = "Label126"
        'Label125
        resources.ApplyResources(Me.Label125, "Label125")
        Me.Label125.Name = "Label125"
        'Label124
        resources.ApplyResources(Me.Label124, "Label124")
        Me.Label124.Name = "Label124"
        'Label123
        resources.ApplyResources(Me.Label123, "Label123")
        Me.Label123.Name = "Label123"
        'Label122
        resources.ApplyResources(Me.Label122, "Label122")
        Me.Label122.Name = "Label122"
        'Label121
        resources.ApplyResources(Me.Label121, "Label121")
        Me.Label121.Name = "Label121"
        'Label110
        resources.ApplyResources(Me.Label110, "Label110")
        Me.Label110.Name = "Label110"
        'Label114
        resources.ApplyResources(Me.Label114, "Label114")
        Me.Label114.Name = "Label114"
        'Label115
        resources.ApplyResources(Me.Label115, "Label115")
        Me.Label115.Name = "Label115"
        'Label116
        resources.ApplyResources(Me.Label116, "Label116")
        Me.Label116.Name = "Label116"
        'Label117
        resources.ApplyResources(Me.Label117, "Label117")
        Me.Label117.Name = "Label117"
        'Label118
        resources.ApplyResources(Me.Label118, "Label118")
        Me.Label118.Name = "Label118"
        'Label119
        resources.ApplyResources(Me.Label119, "Label119")
        Me.Label119.Name = "Label119"
        'btn_copyExisitingNameplate
        Me.btn_copyExisitingNameplate.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.btn_copyExisitingNameplate, "btn_copyExisitingNameplate")
        Me.btn_copyExisitingNameplate.Name = "btn_copyExisitingNameplate"
        Me.btn_copyExisitingNameplate.UseVisualStyleBackColor = False
        'tp_costanalysis
        Me.tp_costanalysis.Controls.Add(Me.GroupBox11)
        Me.tp_costanalysis.Controls.Add(Me.GroupBox10)
        Me.tp_costanalysis.Controls.Add(Me.btnPrintReport)
        Me.tp_costanalysis.Controls.Add(Me.gbPaybackAndRecovery)
        Me.tp_costanalysis.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me.tp_costanalysis, "tp_costanalysis")
        Me.tp_costanalysis.Name = "tp_costanalysis"
        Me.tp_costanalysis.UseVisualStyleBackColor = True
        'GroupBox11
        Me.GroupBox11.Controls.Add(Me.RadioButton4)
        Me.GroupBox11.Controls.Add(Me.RadioButton3)
        resources.ApplyResources(Me.GroupBox11, "GroupBox11")
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Tag = "pnlReplacementCostAnalysis"
        'RadioButton4
        resources.ApplyResources(Me.RadioButton4, "RadioButton4")
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Tag = "replacementEstimated"
        Me.RadioButton4.UseVisualStyleBackColor = True
        'RadioButton3
        resources.ApplyResources(Me.RadioButton3, "RadioButton3")
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Tag = "replacementNameplate"
        Me.RadioButton3.UseVisualStyleBackColor = True
        'GroupBox10
        Me.GroupBox10.Controls.Add(Me.RadioButton2)
        Me.GroupBox10.Controls.Add(Me.RadioButton1)
        resources.ApplyResources(Me.GroupBox10, "GroupBox10")
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Tag = "pnlExistingCostAnalysis"
        'RadioButton2
        resources.ApplyResources(Me.RadioButton2, "RadioButton2")
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Tag = "existingMeasured"
        Me.RadioButton2.UseVisualStyleBackColor = True
        'RadioButton1
        resources.ApplyResources(Me.RadioButton1, "RadioButton1")
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Tag = "existingNameplate"
        Me.RadioButton1.UseVisualStyleBackColor = True
        'btnPrintReport
        resources.ApplyResources(Me.btnPrintReport, "btnPrintReport")
        Me.btnPrintReport.Name = "btnPrintReport"
        Me.btnPrintReport.UseVisualStyleBackColor = True
        'gbPaybackAndRecovery
        Me.gbPaybackAndRecovery.Controls.Add(Me.Label59)
        Me.gbPaybackAndRecovery.Controls.Add(Me.tbox_singlePayback)
        Me.gbPaybackAndRecovery.Controls.Add(Me.Label61)
        Me.gbPaybackAndRecovery.Controls.Add(Me.tbox_interestRate)
        Me.gbPaybackAndRecovery.Controls.Add(Me.Label60)
        Me.gbPaybackAndRecovery.Controls.Add(Me.tbox_capitalRecovery)
        resources.ApplyResources(Me.gbPaybackAndRecovery, "gbPaybackAndRecovery")
        Me.gbPaybackAndRecovery.Name = "gbPaybackAndRecovery"
        Me.gbPaybackAndRecovery.TabStop = False
        Me.gbPaybackAndRecovery.Tag = "payback"
        'Label59
        resources.ApplyResources(Me.Label59, "Label59")
        Me.Label59.Name = "Label59"
        'tbox_singlePayback
        Me.tbox_singlePayback.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_singlePayback.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_singlePayback, "tbox_singlePayback")
        Me.tbox_singlePayback.Name = "tbox_singlePayback"
        Me.tbox_singlePayback.ReadOnly = True
        Me.tbox_singlePayback.Tag = "simple_payback"
        'Label61
        resources.ApplyResources(Me.Label61, "Label61")
        Me.Label61.Name = "Label61"
        'tbox_interestRate
        Me.tbox_interestRate.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_interestRate, "tbox_interestRate")
        Me.tbox_interestRate.Name = "tbox_interestRate"
        Me.tbox_interestRate.Tag = "interest_rate"
        'Label60
        resources.ApplyResources(Me.Label60, "Label60")
        Me.Label60.Name = "Label60"
        'tbox_capitalRecovery
        Me.tbox_capitalRecovery.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_capitalRecovery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_capitalRecovery, "tbox_capitalRecovery")
        Me.tbox_capitalRecovery.Name = "tbox_capitalRecovery"
        Me.tbox_capitalRecovery.ReadOnly = True
        Me.tbox_capitalRecovery.Tag = "capital_recovery"
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.pnlReplacementAccounting)
        Me.GroupBox2.Controls.Add(Me.pnlExistingAccounting)
        Me.GroupBox2.Controls.Add(Me.pnlReplacementCostAnalysis)
        Me.GroupBox2.Controls.Add(Me.pnlDivider)
        Me.GroupBox2.Controls.Add(Me.pnlExistingCostAnalysis)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Label58)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label34)
        Me.GroupBox2.Controls.Add(Me.Label57)
        Me.GroupBox2.Controls.Add(Me.l_miscellaneous)
        Me.GroupBox2.Controls.Add(Me.Label56)
        Me.GroupBox2.Controls.Add(Me.Label55)
        Me.GroupBox2.Controls.Add(Me.Label54)
        Me.GroupBox2.Controls.Add(Me.Label53)
        Me.GroupBox2.Controls.Add(Me.Label52)
        Me.GroupBox2.Controls.Add(Me.Label51)
        Me.GroupBox2.Controls.Add(Me.Label50)
        Me.GroupBox2.Controls.Add(Me.Label49)
        Me.GroupBox2.Controls.Add(Me.Label48)
        Me.GroupBox2.Controls.Add(Me.Label37)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        'pnlReplacementCostAnalysis
        Me.pnlReplacementCostAnalysis.Controls.Add(Me.tbox_CA_RMT_annualEnergyUsage)
        Me.pnlReplacementCostAnalysis.Controls.Add(Me.tbox_CA_RMT_energyPrice)
        Me.pnlReplacementCostAnalysis.Controls.Add(Me.tbox_CA_RMT_annualCost)
        Me.pnlReplacementCostAnalysis.Controls.Add(Me.tbox_CA_RMT_annualSavings)
        Me.pnlReplacementCostAnalysis.Controls.Add(Me.tbox_CA_RMT_annualDemandCharges)
        Me.pnlReplacementCostAnalysis.Controls.Add(Me.tbox_CA_RMT_peakDemandMonths)
        Me.pnlReplacementCostAnalysis.Controls.Add(Me.tbox_CA_RMT_monthlyDemand)
        resources.ApplyResources(Me.pnlReplacementCostAnalysis, "pnlReplacementCostAnalysis")
        Me.pnlReplacementCostAnalysis.Name = "pnlReplacementCostAnalysis"
        Me.pnlReplacementCostAnalysis.Tag = "replacementNameplate"
        'tbox_CA_RMT_annualEnergyUsage
        Me.tbox_CA_RMT_annualEnergyUsage.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_RMT_annualEnergyUsage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_annualEnergyUsage, "tbox_CA_RMT_annualEnergyUsage")
        Me.tbox_CA_RMT_annualEnergyUsage.Name = "tbox_CA_RMT_annualEnergyUsage"
        Me.tbox_CA_RMT_annualEnergyUsage.ReadOnly = True
        Me.tbox_CA_RMT_annualEnergyUsage.TabStop = False
        Me.tbox_CA_RMT_annualEnergyUsage.Tag = "annual_energy_usage"
        'tbox_CA_RMT_energyPrice
        Me.tbox_CA_RMT_energyPrice.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbox_CA_RMT_energyPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_energyPrice, "tbox_CA_RMT_energyPrice")
        Me.tbox_CA_RMT_energyPrice.Name = "tbox_CA_RMT_energyPrice"
        Me.tbox_CA_RMT_energyPrice.TabStop = False
        Me.tbox_CA_RMT_energyPrice.Tag = "energy_price"
        'tbox_CA_RMT_totalCost
        Me.tbox_CA_RMT_totalCost.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_RMT_totalCost.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_totalCost, "tbox_CA_RMT_totalCost")
        Me.tbox_CA_RMT_totalCost.Name = "tbox_CA_RMT_totalCost"
        Me.tbox_CA_RMT_totalCost.ReadOnly = True
        Me.tbox_CA_RMT_totalCost.TabStop = False
        Me.tbox_CA_RMT_totalCost.Tag = "total_cost"
        'tbox_CA_RMT_lessSalvageValueRebate
        Me.tbox_CA_RMT_lessSalvageValueRebate.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_RMT_lessSalvageValueRebate, "tbox_CA_RMT_lessSalvageValueRebate")
        Me.tbox_CA_RMT_lessSalvageValueRebate.Name = "tbox_CA_RMT_lessSalvageValueRebate"
        Me.tbox_CA_RMT_lessSalvageValueRebate.Tag = "salvage"
        'tbox_CA_RMT_annualCost
        Me.tbox_CA_RMT_annualCost.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_RMT_annualCost.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_annualCost, "tbox_CA_RMT_annualCost")
        Me.tbox_CA_RMT_annualCost.Name = "tbox_CA_RMT_annualCost"
        Me.tbox_CA_RMT_annualCost.ReadOnly = True
        Me.tbox_CA_RMT_annualCost.TabStop = False
        Me.tbox_CA_RMT_annualCost.Tag = "total_annual_energy_cost"
        'tbox_CA_RMT_miscCost
        Me.tbox_CA_RMT_miscCost.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_RMT_miscCost, "tbox_CA_RMT_miscCost")
        Me.tbox_CA_RMT_miscCost.Name = "tbox_CA_RMT_miscCost"
        Me.tbox_CA_RMT_miscCost.Tag = "misc_costs"
        'tbox_CA_RMT_RemovalInstallationCost
        Me.tbox_CA_RMT_RemovalInstallationCost.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_RMT_RemovalInstallationCost, "tbox_CA_RMT_RemovalInstallationCost")
        Me.tbox_CA_RMT_RemovalInstallationCost.Name = "tbox_CA_RMT_RemovalInstallationCost"
        Me.tbox_CA_RMT_RemovalInstallationCost.Tag = "removal_install"
        'tbox_CA_RMT_repairPurchasePrice
        Me.tbox_CA_RMT_repairPurchasePrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_RMT_repairPurchasePrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_repairPurchasePrice, "tbox_CA_RMT_repairPurchasePrice")
        Me.tbox_CA_RMT_repairPurchasePrice.Name = "tbox_CA_RMT_repairPurchasePrice"
        Me.tbox_CA_RMT_repairPurchasePrice.ReadOnly = True
        Me.tbox_CA_RMT_repairPurchasePrice.TabStop = False
        Me.tbox_CA_RMT_repairPurchasePrice.Tag = "final_cost_motor"
        'tbox_CA_RMT_discount
        Me.tbox_CA_RMT_discount.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_RMT_discount, "tbox_CA_RMT_discount")
        Me.tbox_CA_RMT_discount.Name = "tbox_CA_RMT_discount"
        Me.tbox_CA_RMT_discount.Tag = "discount"
        'tbox_CA_RMT_costToRepairOrReplace
        Me.tbox_CA_RMT_costToRepairOrReplace.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_RMT_costToRepairOrReplace, "tbox_CA_RMT_costToRepairOrReplace")
        Me.tbox_CA_RMT_costToRepairOrReplace.Name = "tbox_CA_RMT_costToRepairOrReplace"
        Me.tbox_CA_RMT_costToRepairOrReplace.Tag = "repair_replace"
        'tbox_CA_RMT_annualSavings
        Me.tbox_CA_RMT_annualSavings.BackColor = System.Drawing.Color.MintCream
        Me.tbox_CA_RMT_annualSavings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_annualSavings, "tbox_CA_RMT_annualSavings")
        Me.tbox_CA_RMT_annualSavings.Name = "tbox_CA_RMT_annualSavings"
        Me.tbox_CA_RMT_annualSavings.ReadOnly = True
        Me.tbox_CA_RMT_annualSavings.TabStop = False
        Me.tbox_CA_RMT_annualSavings.Tag = "annual_savings"
        'tbox_CA_RMT_totalCostDiff
        Me.tbox_CA_RMT_totalCostDiff.BackColor = System.Drawing.Color.MintCream
        Me.tbox_CA_RMT_totalCostDiff.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_totalCostDiff, "tbox_CA_RMT_totalCostDiff")
        Me.tbox_CA_RMT_totalCostDiff.Name = "tbox_CA_RMT_totalCostDiff"
        Me.tbox_CA_RMT_totalCostDiff.ReadOnly = True
        Me.tbox_CA_RMT_totalCostDiff.TabStop = False
        Me.tbox_CA_RMT_totalCostDiff.Tag = "cost_difference"
        'tbox_CA_RMT_annualDemandCharges
        Me.tbox_CA_RMT_annualDemandCharges.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_RMT_annualDemandCharges.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_annualDemandCharges, "tbox_CA_RMT_annualDemandCharges")
        Me.tbox_CA_RMT_annualDemandCharges.Name = "tbox_CA_RMT_annualDemandCharges"
        Me.tbox_CA_RMT_annualDemandCharges.ReadOnly = True
        Me.tbox_CA_RMT_annualDemandCharges.TabStop = False
        Me.tbox_CA_RMT_annualDemandCharges.Tag = "annual_demand_charges"
        'tbox_CA_RMT_peakDemandMonths
        Me.tbox_CA_RMT_peakDemandMonths.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbox_CA_RMT_peakDemandMonths.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_peakDemandMonths, "tbox_CA_RMT_peakDemandMonths")
        Me.tbox_CA_RMT_peakDemandMonths.Name = "tbox_CA_RMT_peakDemandMonths"
        Me.tbox_CA_RMT_peakDemandMonths.ReadOnly = True
        Me.tbox_CA_RMT_peakDemandMonths.TabStop = False
        Me.tbox_CA_RMT_peakDemandMonths.Tag = "peak_demand_months"
        'tbox_CA_RMT_monthlyDemand
        Me.tbox_CA_RMT_monthlyDemand.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbox_CA_RMT_monthlyDemand.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_RMT_monthlyDemand, "tbox_CA_RMT_monthlyDemand")
        Me.tbox_CA_RMT_monthlyDemand.Name = "tbox_CA_RMT_monthlyDemand"
        Me.tbox_CA_RMT_monthlyDemand.ReadOnly = True
        Me.tbox_CA_RMT_monthlyDemand.TabStop = False
        Me.tbox_CA_RMT_monthlyDemand.Tag = "monthly_demand"
        'pnlDivider
        Me.pnlDivider.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pnlDivider, "pnlDivider")
        Me.pnlDivider.Name = "pnlDivider"
        'pnlExistingCostAnalysis
        Me.pnlExistingCostAnalysis.Controls.Add(Me.tbox_CA_EXT_annualEnergyUsage)
        Me.pnlExistingCostAnalysis.Controls.Add(Me.tbox_CA_EXT_energyPrice)
        Me.pnlExistingCostAnalysis.Controls.Add(Me.tbox_CA_EXT_monthlyDemand)
        Me.pnlExistingCostAnalysis.Controls.Add(Me.tbox_CA_EXT_peakDemandMonths)
        Me.pnlExistingCostAnalysis.Controls.Add(Me.tbox_CA_EXT_annualDemandCharges)
        Me.pnlExistingCostAnalysis.Controls.Add(Me.tbox_CA_EXT_annualCost)
        resources.ApplyResources(Me.pnlExistingCostAnalysis, "pnlExistingCostAnalysis")
        Me.pnlExistingCostAnalysis.Name = "pnlExistingCostAnalysis"
        Me.pnlExistingCostAnalysis.Tag = "existingNameplate"
        'tbox_CA_EXT_annualEnergyUsage
        Me.tbox_CA_EXT_annualEnergyUsage.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_EXT_annualEnergyUsage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_EXT_annualEnergyUsage, "tbox_CA_EXT_annualEnergyUsage")
        Me.tbox_CA_EXT_annualEnergyUsage.Name = "tbox_CA_EXT_annualEnergyUsage"
        Me.tbox_CA_EXT_annualEnergyUsage.ReadOnly = True
        Me.tbox_CA_EXT_annualEnergyUsage.TabStop = False
        Me.tbox_CA_EXT_annualEnergyUsage.Tag = "annual_energy_usage"
        'tbox_CA_EXT_energyPrice
        Me.tbox_CA_EXT_energyPrice.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbox_CA_EXT_energyPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_EXT_energyPrice, "tbox_CA_EXT_energyPrice")
        Me.tbox_CA_EXT_energyPrice.Name = "tbox_CA_EXT_energyPrice"
        Me.tbox_CA_EXT_energyPrice.ReadOnly = True
        Me.tbox_CA_EXT_energyPrice.TabStop = False
        Me.tbox_CA_EXT_energyPrice.Tag = "energy_price"
        'tbox_CA_EXT_totalCost
        Me.tbox_CA_EXT_totalCost.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_EXT_totalCost.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_EXT_totalCost, "tbox_CA_EXT_totalCost")
        Me.tbox_CA_EXT_totalCost.Name = "tbox_CA_EXT_totalCost"
        Me.tbox_CA_EXT_totalCost.ReadOnly = True
        Me.tbox_CA_EXT_totalCost.TabStop = False
        Me.tbox_CA_EXT_totalCost.Tag = "total_cost"
        'tbox_CA_EXT_lessSalvageValueRebate
        Me.tbox_CA_EXT_lessSalvageValueRebate.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_EXT_lessSalvageValueRebate, "tbox_CA_EXT_lessSalvageValueRebate")
        Me.tbox_CA_EXT_lessSalvageValueRebate.Name = "tbox_CA_EXT_lessSalvageValueRebate"
        Me.tbox_CA_EXT_lessSalvageValueRebate.Tag = "salvage"
        'tbox_CA_EXT_monthlyDemand
        Me.tbox_CA_EXT_monthlyDemand.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbox_CA_EXT_monthlyDemand.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_EXT_monthlyDemand, "tbox_CA_EXT_monthlyDemand")
        Me.tbox_CA_EXT_monthlyDemand.Name = "tbox_CA_EXT_monthlyDemand"
        Me.tbox_CA_EXT_monthlyDemand.ReadOnly = True
        Me.tbox_CA_EXT_monthlyDemand.TabStop = False
        Me.tbox_CA_EXT_monthlyDemand.Tag = "monthly_demand"
        'tbox_CA_EXT_miscCost
        Me.tbox_CA_EXT_miscCost.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_EXT_miscCost, "tbox_CA_EXT_miscCost")
        Me.tbox_CA_EXT_miscCost.Name = "tbox_CA_EXT_miscCost"
        Me.tbox_CA_EXT_miscCost.Tag = "misc_costs"
        'tbox_CA_EXT_peakDemandMonths
        Me.tbox_CA_EXT_peakDemandMonths.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tbox_CA_EXT_peakDemandMonths.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_EXT_peakDemandMonths, "tbox_CA_EXT_peakDemandMonths")
        Me.tbox_CA_EXT_peakDemandMonths.Name = "tbox_CA_EXT_peakDemandMonths"
        Me.tbox_CA_EXT_peakDemandMonths.ReadOnly = True
        Me.tbox_CA_EXT_peakDemandMonths.TabStop = False
        Me.tbox_CA_EXT_peakDemandMonths.Tag = "peak_demand_months"
        'tbox_CA_EXT_removalInstallationCost
        Me.tbox_CA_EXT_removalInstallationCost.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_EXT_removalInstallationCost, "tbox_CA_EXT_removalInstallationCost")
        Me.tbox_CA_EXT_removalInstallationCost.Name = "tbox_CA_EXT_removalInstallationCost"
        Me.tbox_CA_EXT_removalInstallationCost.Tag = "removal_install"
        'tbox_CA_EXT_annualDemandCharges
        Me.tbox_CA_EXT_annualDemandCharges.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_EXT_annualDemandCharges.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_EXT_annualDemandCharges, "tbox_CA_EXT_annualDemandCharges")
        Me.tbox_CA_EXT_annualDemandCharges.Name = "tbox_CA_EXT_annualDemandCharges"
        Me.tbox_CA_EXT_annualDemandCharges.ReadOnly = True
        Me.tbox_CA_EXT_annualDemandCharges.TabStop = False
        Me.tbox_CA_EXT_annualDemandCharges.Tag = "annual_demand_charges"
        'tbox_CA_EXT_annualCost
        Me.tbox_CA_EXT_annualCost.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_EXT_annualCost.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_EXT_annualCost, "tbox_CA_EXT_annualCost")
        Me.tbox_CA_EXT_annualCost.Name = "tbox_CA_EXT_annualCost"
        Me.tbox_CA_EXT_annualCost.ReadOnly = True
        Me.tbox_CA_EXT_annualCost.TabStop = False
        Me.tbox_CA_EXT_annualCost.Tag = "total_annual_energy_cost"
        'tbox_CA_EXT_costToRepairOrReplace
        Me.tbox_CA_EXT_costToRepairOrReplace.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_EXT_costToRepairOrReplace, "tbox_CA_EXT_costToRepairOrReplace")
        Me.tbox_CA_EXT_costToRepairOrReplace.Name = "tbox_CA_EXT_costToRepairOrReplace"
        Me.tbox_CA_EXT_costToRepairOrReplace.Tag = "repair_replace"
        'tbox_CA_EXT_repairPurchasePrice
        Me.tbox_CA_EXT_repairPurchasePrice.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_CA_EXT_repairPurchasePrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_CA_EXT_repairPurchasePrice, "tbox_CA_EXT_repairPurchasePrice")
        Me.tbox_CA_EXT_repairPurchasePrice.Name = "tbox_CA_EXT_repairPurchasePrice"
        Me.tbox_CA_EXT_repairPurchasePrice.ReadOnly = True
        Me.tbox_CA_EXT_repairPurchasePrice.TabStop = False
        Me.tbox_CA_EXT_repairPurchasePrice.Tag = "final_cost_motor"
        'tbox_CA_EXT_discount
        Me.tbox_CA_EXT_discount.BackColor = System.Drawing.Color.LemonChiffon
        resources.ApplyResources(Me.tbox_CA_EXT_discount, "tbox_CA_EXT_discount")
        Me.tbox_CA_EXT_discount.Name = "tbox_CA_EXT_discount"
        Me.tbox_CA_EXT_discount.Tag = "discount"
        'Label16
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        'Label58
        resources.ApplyResources(Me.Label58, "Label58")
        Me.Label58.BackColor = System.Drawing.Color.Transparent
        Me.Label58.Name = "Label58"
        'Label15
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        'Label11
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        'Label34
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        'Label57
        resources.ApplyResources(Me.Label57, "Label57")
        Me.Label57.Name = "Label57"
        'l_miscellaneous
        resources.ApplyResources(Me.l_miscellaneous, "l_miscellaneous")
        Me.l_miscellaneous.Name = "l_miscellaneous"
        'Label56
        resources.ApplyResources(Me.Label56, "Label56")
        Me.Label56.Name = "Label56"
        'Label55
        resources.ApplyResources(Me.Label55, "Label55")
        Me.Label55.Name = "Label55"
        'Label54
        resources.ApplyResources(Me.Label54, "Label54")
        Me.Label54.Name = "Label54"
        'Label53
        resources.ApplyResources(Me.Label53, "Label53")
        Me.Label53.Name = "Label53"
        'Label52
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.Name = "Label52"
        'Label51
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        'Label50
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.Name = "Label50"
        'Label49
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        'Label48
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        'Label37
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        'tp_energyValues
        Me.tp_energyValues.Controls.Add(Me.Label20)
        Me.tp_energyValues.Controls.Add(Me.Label18)
        Me.tp_energyValues.Controls.Add(Me.gbox_ExistingEnergyPrices)
        Me.tp_energyValues.Controls.Add(Me.gbox_ExistingOperatingHours)
        Me.tp_energyValues.Controls.Add(Me.gbox_ReplacementEnergyPrices)
        Me.tp_energyValues.Controls.Add(Me.gbox_ReplacementOperatingHours)
        resources.ApplyResources(Me.tp_energyValues, "tp_energyValues")
        Me.tp_energyValues.Name = "tp_energyValues"
        Me.tp_energyValues.UseVisualStyleBackColor = True
        'Label20
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        'Label18
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        'gbox_ExistingEnergyPrices
        Me.gbox_ExistingEnergyPrices.Controls.Add(Me.tbox_energy_energyPrice)
        Me.gbox_ExistingEnergyPrices.Controls.Add(Me.Label40)
        Me.gbox_ExistingEnergyPrices.Controls.Add(Me.tbox_energy_peakDemandMonths)
        Me.gbox_ExistingEnergyPrices.Controls.Add(Me.Label39)
        Me.gbox_ExistingEnergyPrices.Controls.Add(Me.tbox_energy_monthlyDemand)
        Me.gbox_ExistingEnergyPrices.Controls.Add(Me.Label38)
        resources.ApplyResources(Me.gbox_ExistingEnergyPrices, "gbox_ExistingEnergyPrices")
        Me.gbox_ExistingEnergyPrices.Name = "gbox_ExistingEnergyPrices"
        Me.gbox_ExistingEnergyPrices.TabStop = False
        Me.gbox_ExistingEnergyPrices.Tag = "existingNameplate"
        'tbox_energy_energyPrice
        Me.tbox_energy_energyPrice.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_energy_energyPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_energy_energyPrice, "tbox_energy_energyPrice")
        Me.tbox_energy_energyPrice.Name = "tbox_energy_energyPrice"
        Me.tbox_energy_energyPrice.Tag = "energy_price"
        'Label40
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        'tbox_energy_peakDemandMonths
        Me.tbox_energy_peakDemandMonths.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_energy_peakDemandMonths.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_energy_peakDemandMonths, "tbox_energy_peakDemandMonths")
        Me.tbox_energy_peakDemandMonths.Name = "tbox_energy_peakDemandMonths"
        Me.tbox_energy_peakDemandMonths.Tag = "peak_demand_months"
        'Label39
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        'tbox_energy_monthlyDemand
        Me.tbox_energy_monthlyDemand.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_energy_monthlyDemand.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_energy_monthlyDemand, "tbox_energy_monthlyDemand")
        Me.tbox_energy_monthlyDemand.Name = "tbox_energy_monthlyDemand"
        Me.tbox_energy_monthlyDemand.Tag = "monthly_demand"
        'Label38
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        'gbox_ExistingOperatingHours
        Me.gbox_ExistingOperatingHours.BackColor = System.Drawing.Color.WhiteSmoke
        Me.gbox_ExistingOperatingHours.Controls.Add(Me.lbl_invalidEntry)
        Me.gbox_ExistingOperatingHours.Controls.Add(Me.tbox_hours_day)
        Me.gbox_ExistingOperatingHours.Controls.Add(Me.Label149)
        Me.gbox_ExistingOperatingHours.Controls.Add(Me.Label150)
        Me.gbox_ExistingOperatingHours.Controls.Add(Me.Label151)
        Me.gbox_ExistingOperatingHours.Controls.Add(Me.tbox_days_year)
        Me.gbox_ExistingOperatingHours.Controls.Add(Me.tbox_hours_year)
        resources.ApplyResources(Me.gbox_ExistingOperatingHours, "gbox_ExistingOperatingHours")
        Me.gbox_ExistingOperatingHours.Name = "gbox_ExistingOperatingHours"
        Me.gbox_ExistingOperatingHours.TabStop = False
        Me.gbox_ExistingOperatingHours.Tag = "existingNameplate"
        'lbl_invalidEntry
        resources.ApplyResources(Me.lbl_invalidEntry, "lbl_invalidEntry")
        Me.lbl_invalidEntry.ForeColor = System.Drawing.Color.Red
        Me.lbl_invalidEntry.Name = "lbl_invalidEntry"
        'tbox_hours_day
        Me.tbox_hours_day.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_hours_day.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_hours_day, "tbox_hours_day")
        Me.tbox_hours_day.Name = "tbox_hours_day"
        Me.tbox_hours_day.Tag = "hours_day"
        'Label149
        resources.ApplyResources(Me.Label149, "Label149")
        Me.Label149.Name = "Label149"
        'Label150
        resources.ApplyResources(Me.Label150, "Label150")
        Me.Label150.Name = "Label150"
        'Label151
        resources.ApplyResources(Me.Label151, "Label151")
        Me.Label151.Name = "Label151"
        'tbox_days_year
        Me.tbox_days_year.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_days_year.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_days_year, "tbox_days_year")
        Me.tbox_days_year.Name = "tbox_days_year"
        Me.tbox_days_year.Tag = "days_year"
        'tbox_hours_year
        Me.tbox_hours_year.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_hours_year.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_hours_year, "tbox_hours_year")
        Me.tbox_hours_year.Name = "tbox_hours_year"
        Me.tbox_hours_year.ReadOnly = True
        Me.tbox_hours_year.TabStop = False
        Me.tbox_hours_year.Tag = "hours_year"
        'gbox_ReplacementEnergyPrices
        Me.gbox_ReplacementEnergyPrices.Controls.Add(Me.tbox_RepMtr_energy_energyPrice)
        Me.gbox_ReplacementEnergyPrices.Controls.Add(Me.Label111)
        Me.gbox_ReplacementEnergyPrices.Controls.Add(Me.tbox_RepMtr_energy_peakDemandMonths)
        Me.gbox_ReplacementEnergyPrices.Controls.Add(Me.Label112)
        Me.gbox_ReplacementEnergyPrices.Controls.Add(Me.tbox_RepMtr_energy_monthlydemand)
        Me.gbox_ReplacementEnergyPrices.Controls.Add(Me.Label113)
        resources.ApplyResources(Me.gbox_ReplacementEnergyPrices, "gbox_ReplacementEnergyPrices")
        Me.gbox_ReplacementEnergyPrices.Name = "gbox_ReplacementEnergyPrices"
        Me.gbox_ReplacementEnergyPrices.TabStop = False
        Me.gbox_ReplacementEnergyPrices.Tag = "replacementNameplate"
        'tbox_RepMtr_energy_energyPrice
        Me.tbox_RepMtr_energy_energyPrice.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_RepMtr_energy_energyPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_RepMtr_energy_energyPrice, "tbox_RepMtr_energy_energyPrice")
        Me.tbox_RepMtr_energy_energyPrice.Name = "tbox_RepMtr_energy_energyPrice"
        Me.tbox_RepMtr_energy_energyPrice.Tag = "energy_price"
        'Label111
        resources.ApplyResources(Me.Label111, "Label111")
        Me.Label111.Name = "Label111"
        'tbox_RepMtr_energy_peakDemandMonths
        Me.tbox_RepMtr_energy_peakDemandMonths.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_RepMtr_energy_peakDemandMonths.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_RepMtr_energy_peakDemandMonths, "tbox_RepMtr_energy_peakDemandMonths")
        Me.tbox_RepMtr_energy_peakDemandMonths.Name = "tbox_RepMtr_energy_peakDemandMonths"
        Me.tbox_RepMtr_energy_peakDemandMonths.Tag = "peak_demand_months"
        'Label112
        resources.ApplyResources(Me.Label112, "Label112")
        Me.Label112.Name = "Label112"
        'tbox_RepMtr_energy_monthlydemand
        Me.tbox_RepMtr_energy_monthlydemand.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_RepMtr_energy_monthlydemand.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_RepMtr_energy_monthlydemand, "tbox_RepMtr_energy_monthlydemand")
        Me.tbox_RepMtr_energy_monthlydemand.Name = "tbox_RepMtr_energy_monthlydemand"
        Me.tbox_RepMtr_energy_monthlydemand.Tag = "monthly_demand"
        'Label113
        resources.ApplyResources(Me.Label113, "Label113")
        Me.Label113.Name = "Label113"
        'gbox_ReplacementOperatingHours
        Me.gbox_ReplacementOperatingHours.BackColor = System.Drawing.Color.WhiteSmoke
        Me.gbox_ReplacementOperatingHours.Controls.Add(Me.lbl_RM_invalidEntry)
        Me.gbox_ReplacementOperatingHours.Controls.Add(Me.tbox_RepMtr_hours_day)
        Me.gbox_ReplacementOperatingHours.Controls.Add(Me.Label153)
        Me.gbox_ReplacementOperatingHours.Controls.Add(Me.Label154)
        Me.gbox_ReplacementOperatingHours.Controls.Add(Me.Label155)
        Me.gbox_ReplacementOperatingHours.Controls.Add(Me.tbox_RepMtr_days_year)
        Me.gbox_ReplacementOperatingHours.Controls.Add(Me.tbox_RepMtr_hours_year)
        resources.ApplyResources(Me.gbox_ReplacementOperatingHours, "gbox_ReplacementOperatingHours")
        Me.gbox_ReplacementOperatingHours.Name = "gbox_ReplacementOperatingHours"
        Me.gbox_ReplacementOperatingHours.TabStop = False
        Me.gbox_ReplacementOperatingHours.Tag = "replacementNameplate"
        'lbl_RM_invalidEntry
        resources.ApplyResources(Me.lbl_RM_invalidEntry, "lbl_RM_invalidEntry")
        Me.lbl_RM_invalidEntry.ForeColor = System.Drawing.Color.Red
        Me.lbl_RM_invalidEntry.Name = "lbl_RM_invalidEntry"
        'tbox_RepMtr_hours_day
        Me.tbox_RepMtr_hours_day.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_RepMtr_hours_day.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_RepMtr_hours_day, "tbox_RepMtr_hours_day")
        Me.tbox_RepMtr_hours_day.Name = "tbox_RepMtr_hours_day"
        Me.tbox_RepMtr_hours_day.Tag = "hours_day"
        'Label153
        resources.ApplyResources(Me.Label153, "Label153")
        Me.Label153.Name = "Label153"
        'Label154
        resources.ApplyResources(Me.Label154, "Label154")
        Me.Label154.Name = "Label154"
        'Label155
        resources.ApplyResources(Me.Label155, "Label155")
        Me.Label155.Name = "Label155"
        'tbox_RepMtr_days_year
        Me.tbox_RepMtr_days_year.BackColor = System.Drawing.Color.LemonChiffon
        Me.tbox_RepMtr_days_year.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_RepMtr_days_year, "tbox_RepMtr_days_year")
        Me.tbox_RepMtr_days_year.Name = "tbox_RepMtr_days_year"
        Me.tbox_RepMtr_days_year.Tag = "days_year"
        'tbox_RepMtr_hours_year
        Me.tbox_RepMtr_hours_year.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbox_RepMtr_hours_year.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tbox_RepMtr_hours_year, "tbox_RepMtr_hours_year")
        Me.tbox_RepMtr_hours_year.Name = "tbox_RepMtr_hours_year"
        Me.tbox_RepMtr_hours_year.ReadOnly = True
        Me.tbox_RepMtr_hours_year.TabStop = False
        Me.tbox_RepMtr_hours_year.Tag = "hours_year"
        'pnlExistingAccounting
        Me.pnlExistingAccounting.Controls.Add(Me.tbox_CA_EXT_costToRepairOrReplace)
        Me.pnlExistingAccounting.Controls.Add(Me.tbox_CA_EXT_repairPurchasePrice)
        Me.pnlExistingAccounting.Controls.Add(Me.tbox_CA_EXT_totalCost)
        Me.pnlExistingAccounting.Controls.Add(Me.tbox_CA_EXT_removalInstallationCost)
        Me.pnlExistingAccounting.Controls.Add(Me.tbox_CA_EXT_discount)
        Me.pnlExistingAccounting.Controls.Add(Me.tbox_CA_EXT_lessSalvageValueRebate)
        Me.pnlExistingAccounting.Controls.Add(Me.tbox_CA_EXT_miscCost)
        resources.ApplyResources(Me.pnlExistingAccounting, "pnlExistingAccounting")
        Me.pnlExistingAccounting.Name = "pnlExistingAccounting"
        Me.pnlExistingAccounting.Tag = "existingNameplate"
        'pnlReplacementAccounting
        Me.pnlReplacementAccounting.Controls.Add(Me.tbox_CA_RMT_costToRepairOrReplace)
        Me.pnlReplacementAccounting.Controls.Add(Me.tbox_CA_RMT_discount)
        Me.pnlReplacementAccounting.Controls.Add(Me.tbox_CA_RMT_totalCost)
        Me.pnlReplacementAccounting.Controls.Add(Me.tbox_CA_RMT_repairPurchasePrice)
        Me.pnlReplacementAccounting.Controls.Add(Me.tbox_CA_RMT_totalCostDiff)
        Me.pnlReplacementAccounting.Controls.Add(Me.tbox_CA_RMT_lessSalvageValueRebate)
        Me.pnlReplacementAccounting.Controls.Add(Me.tbox_CA_RMT_RemovalInstallationCost)
        Me.pnlReplacementAccounting.Controls.Add(Me.tbox_CA_RMT_miscCost)
        resources.ApplyResources(Me.pnlReplacementAccounting, "pnlReplacementAccounting")
        Me.pnlReplacementAccounting.Name = "pnlReplacementAccounting"
        Me.pnlReplacementAccounting.Tag = "replacementNameplate"
        'FormCostAnalysis
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tc_MotorReplacementTabControl)
        Me.Name = "FormCostAnalysis"
        Me.tc_MotorReplacementTabControl.ResumeLayout(False)
        Me.tp_assetInformation.ResumeLayout(False)
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.pnlExistingNameplateInfo.ResumeLayout(False)
        Me.pnlExistingNameplateInfo.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.pnlExistingMeasured.ResumeLayout(False)
        Me.pnlExistingMeasured.PerformLayout()
        Me.pnlExisitngNameplate.ResumeLayout(False)
        Me.pnlExisitngNameplate.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.tp_replacementMotor.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.pnlRepNameplateInfo.ResumeLayout(False)
        Me.pnlRepNameplateInfo.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.pnlSearchRangeValues.ResumeLayout(False)
        Me.pnlSearchRangeValues.PerformLayout()
        Me.pnlSearchCriteria.ResumeLayout(False)
        Me.pnlSearchCriteria.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.pnlRepEstimated.ResumeLayout(False)
        Me.pnlRepEstimated.PerformLayout()
        Me.pnlRepNameplate.ResumeLayout(False)
        Me.pnlRepNameplate.PerformLayout()
        Me.tp_costanalysis.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.gbPaybackAndRecovery.ResumeLayout(False)
        Me.gbPaybackAndRecovery.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.pnlReplacementCostAnalysis.ResumeLayout(False)
        Me.pnlReplacementCostAnalysis.PerformLayout()
        Me.pnlExistingCostAnalysis.ResumeLayout(False)
        Me.pnlExistingCostAnalysis.PerformLayout()
        Me.tp_energyValues.ResumeLayout(False)
        Me.tp_energyValues.PerformLayout()
        Me.gbox_ExistingEnergyPrices.ResumeLayout(False)
        Me.gbox_ExistingEnergyPrices.PerformLayout()
        Me.gbox_ExistingOperatingHours.ResumeLayout(False)
        Me.gbox_ExistingOperatingHours.PerformLayout()
        Me.gbox_ReplacementEnergyPrices.ResumeLayout(False)
        Me.gbox_ReplacementEnergyPrices.PerformLayout()
        Me.gbox_ReplacementOperatingHours.ResumeLayout(False)
        Me.gbox_ReplacementOperatingHours.PerformLayout()
        Me.pnlExistingAccounting.ResumeLayout(False)
        Me.pnlExistingAccounting.PerformLayout()
        Me.pnlReplacementAccounting.ResumeLayout(False)
        Me.pnlReplacementAccounting.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
