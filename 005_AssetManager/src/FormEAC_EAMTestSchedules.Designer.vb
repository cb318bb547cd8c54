Partial Class FormEAC_EAMTestSchedules
    Inherits Global.belmemex.util.BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEAC_EAMTestSchedules))
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblSlot2 = New System.Windows.Forms.Label()
        Me.lblSlot4 = New System.Windows.Forms.Label()
        Me.lblSlot3 = New System.Windows.Forms.Label()
        Me.lblSlot1 = New System.Windows.Forms.Label()
        Me.lblSCMSelections = New System.Windows.Forms.Label()
        Me.txtBoxSensorOutRating_slot1 = New System.Windows.Forms.TextBox()
        Me.lblSCMConfiguration = New System.Windows.Forms.Label()
        Me.testMode_power = New System.Windows.Forms.ComboBox()
        Me.testMode_Demod = New System.Windows.Forms.ComboBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.ComboBox11 = New System.Windows.Forms.ComboBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.comboAlert_Eccen = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.btnClearDate_Eccen = New System.Windows.Forms.Button()
        Me.datePickEnd_Eccen = New System.Windows.Forms.DateTimePicker()
        Me.Panel39 = New System.Windows.Forms.Panel()
        Me.btnClearDate_Demod = New System.Windows.Forms.Button()
        Me.datePickEnd_Demod = New System.Windows.Forms.DateTimePicker()
        Me.Panel38 = New System.Windows.Forms.Panel()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.btnClearDate_RotorEval = New System.Windows.Forms.Button()
        Me.datePickEnd_RotorEval = New System.Windows.Forms.DateTimePicker()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.btnClearDate_power = New System.Windows.Forms.Button()
        Me.datePickEnd_Power = New System.Windows.Forms.DateTimePicker()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.Panel44 = New System.Windows.Forms.Panel()
        Me.comboAlert_power = New System.Windows.Forms.ComboBox()
        Me.Panel45 = New System.Windows.Forms.Panel()
        Me.comboAlert_RotorEval = New System.Windows.Forms.ComboBox()
        Me.Panel51 = New System.Windows.Forms.Panel()
        Me.Panel56 = New System.Windows.Forms.Panel()
        Me.comboAlert_Demod = New System.Windows.Forms.ComboBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Panel66 = New System.Windows.Forms.Panel()
        Me.comboTestInterval_Eccen = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel67 = New System.Windows.Forms.Panel()
        Me.datePickStart_Eccen = New System.Windows.Forms.DateTimePicker()
        Me.Panel68 = New System.Windows.Forms.Panel()
        Me.testMode_Eccen = New System.Windows.Forms.ComboBox()
        Me.Panel65 = New System.Windows.Forms.Panel()
        Me.comboSaveInterval_Eccen = New System.Windows.Forms.ComboBox()
        Me.Panel69 = New System.Windows.Forms.Panel()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.comboSaveInterval_Power = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.comboTestInterval_Power = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.datePickStart_Power = New System.Windows.Forms.DateTimePicker()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.comboTestInterval_RotorEval = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.testMode_RotorEval = New System.Windows.Forms.ComboBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.comboSaveInterval_RotorEval = New System.Windows.Forms.ComboBox()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.datePickStart_RotorEval = New System.Windows.Forms.DateTimePicker()
        Me.pnlHeader_scmSelection = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.datePickStart_Demod = New System.Windows.Forms.DateTimePicker()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.comboSaveInterval_Demod = New System.Windows.Forms.ComboBox()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.comboTestInterval_Demod = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlHeader_slot4 = New System.Windows.Forms.Panel()
        Me.pnlHeader_slot2 = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlHeader_slot1 = New System.Windows.Forms.Panel()
        Me.pnlHeader_slot3 = New System.Windows.Forms.Panel()
        Me.setAutoPreTriggerCB = New System.Windows.Forms.CheckBox()
        Me.Panel42.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.Panel39.SuspendLayout()
        Me.Panel38.SuspendLayout()
        Me.Panel36.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel44.SuspendLayout()
        Me.Panel45.SuspendLayout()
        Me.Panel51.SuspendLayout()
        Me.Panel56.SuspendLayout()
        Me.Panel66.SuspendLayout()
        Me.Panel67.SuspendLayout()
        Me.Panel68.SuspendLayout()
        Me.Panel65.SuspendLayout()
        Me.Panel69.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.pnlHeader_scmSelection.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.pnlHeader_slot4.SuspendLayout()
        Me.pnlHeader_slot2.SuspendLayout()
        Me.pnlHeader_slot1.SuspendLayout()
        Me.pnlHeader_slot3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'lblSlot2
        '
        resources.ApplyResources(Me.lblSlot2, "lblSlot2")
        Me.lblSlot2.Name = "lblSlot2"
        '
        'lblSlot4
        '
        resources.ApplyResources(Me.lblSlot4, "lblSlot4")
        Me.lblSlot4.Name = "lblSlot4"
        '
        'lblSlot3
        '
        resources.ApplyResources(Me.lblSlot3, "lblSlot3")
        Me.lblSlot3.Name = "lblSlot3"
        '
        'lblSlot1
        '
        resources.ApplyResources(Me.lblSlot1, "lblSlot1")
        Me.lblSlot1.Name = "lblSlot1"
        '
        'lblSCMSelections
        '
        resources.ApplyResources(Me.lblSCMSelections, "lblSCMSelections")
        Me.lblSCMSelections.Name = "lblSCMSelections"
        '
        'txtBoxSensorOutRating_slot1
        '
        Me.txtBoxSensorOutRating_slot1.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("txtBoxSensorOutRating_slot1.AutoCompleteCustomSource")})
        Me.txtBoxSensorOutRating_slot1.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxSensorOutRating_slot1, "txtBoxSensorOutRating_slot1")
        Me.txtBoxSensorOutRating_slot1.Name = "txtBoxSensorOutRating_slot1"
        '
        'lblSCMConfiguration
        '
        resources.ApplyResources(Me.lblSCMConfiguration, "lblSCMConfiguration")
        Me.lblSCMConfiguration.Name = "lblSCMConfiguration"
        '
        'testMode_power
        '
        resources.ApplyResources(Me.testMode_power, "testMode_power")
        Me.testMode_power.FormattingEnabled = True
        Me.testMode_power.Items.AddRange(New Object() {resources.GetString("testMode_power.Items"), resources.GetString("testMode_power.Items1"), resources.GetString("testMode_power.Items2")})
        Me.testMode_power.Name = "testMode_power"
        '
        'testMode_Demod
        '
        resources.ApplyResources(Me.testMode_Demod, "testMode_Demod")
        Me.testMode_Demod.FormattingEnabled = True
        Me.testMode_Demod.Items.AddRange(New Object() {resources.GetString("testMode_Demod.Items"), resources.GetString("testMode_Demod.Items1")})
        Me.testMode_Demod.Name = "testMode_Demod"
        '
        'Button4
        '
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label63
        '
        resources.ApplyResources(Me.Label63, "Label63")
        Me.Label63.Name = "Label63"
        '
        'ComboBox11
        '
        resources.ApplyResources(Me.ComboBox11, "ComboBox11")
        Me.ComboBox11.FormattingEnabled = True
        Me.ComboBox11.Items.AddRange(New Object() {resources.GetString("ComboBox11.Items")})
        Me.ComboBox11.Name = "ComboBox11"
        '
        'Label61
        '
        Me.Label61.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        resources.ApplyResources(Me.Label61, "Label61")
        Me.Label61.Name = "Label61"
        '
        'Label58
        '
        resources.ApplyResources(Me.Label58, "Label58")
        Me.Label58.Name = "Label58"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        '
        'Panel42
        '
        Me.Panel42.BackColor = System.Drawing.SystemColors.Window
        Me.Panel42.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel42.Controls.Add(Me.comboAlert_Eccen)
        resources.ApplyResources(Me.Panel42, "Panel42")
        Me.Panel42.Name = "Panel42"
        '
        'comboAlert_Eccen
        '
        Me.comboAlert_Eccen.FormattingEnabled = True
        Me.comboAlert_Eccen.Items.AddRange(New Object() {resources.GetString("comboAlert_Eccen.Items"), resources.GetString("comboAlert_Eccen.Items1")})
        resources.ApplyResources(Me.comboAlert_Eccen, "comboAlert_Eccen")
        Me.comboAlert_Eccen.Name = "comboAlert_Eccen"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'Panel33
        '
        Me.Panel33.BackColor = System.Drawing.SystemColors.Window
        Me.Panel33.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel33.Controls.Add(Me.btnClearDate_Eccen)
        Me.Panel33.Controls.Add(Me.datePickEnd_Eccen)
        resources.ApplyResources(Me.Panel33, "Panel33")
        Me.Panel33.Name = "Panel33"
        '
        'btnClearDate_Eccen
        '
        resources.ApplyResources(Me.btnClearDate_Eccen, "btnClearDate_Eccen")
        Me.btnClearDate_Eccen.ForeColor = System.Drawing.Color.Red
        Me.btnClearDate_Eccen.Name = "btnClearDate_Eccen"
        Me.btnClearDate_Eccen.UseVisualStyleBackColor = True
        '
        'datePickEnd_Eccen
        '
        resources.ApplyResources(Me.datePickEnd_Eccen, "datePickEnd_Eccen")
        Me.datePickEnd_Eccen.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.datePickEnd_Eccen.Name = "datePickEnd_Eccen"
        '
        'Panel39
        '
        Me.Panel39.BackColor = System.Drawing.SystemColors.Window
        Me.Panel39.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel39.Controls.Add(Me.btnClearDate_Demod)
        Me.Panel39.Controls.Add(Me.datePickEnd_Demod)
        resources.ApplyResources(Me.Panel39, "Panel39")
        Me.Panel39.Name = "Panel39"
        '
        'btnClearDate_Demod
        '
        resources.ApplyResources(Me.btnClearDate_Demod, "btnClearDate_Demod")
        Me.btnClearDate_Demod.ForeColor = System.Drawing.Color.Red
        Me.btnClearDate_Demod.Name = "btnClearDate_Demod"
        Me.btnClearDate_Demod.UseVisualStyleBackColor = True
        '
        'datePickEnd_Demod
        '
        resources.ApplyResources(Me.datePickEnd_Demod, "datePickEnd_Demod")
        Me.datePickEnd_Demod.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.datePickEnd_Demod.Name = "datePickEnd_Demod"
        '
        'Panel38
        '
        Me.Panel38.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel38.Controls.Add(Me.Label31)
        resources.ApplyResources(Me.Panel38, "Panel38")
        Me.Panel38.Name = "Panel38"
        '
        'Panel36
        '
        Me.Panel36.BackColor = System.Drawing.SystemColors.Window
        Me.Panel36.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel36.Controls.Add(Me.btnClearDate_RotorEval)
        Me.Panel36.Controls.Add(Me.datePickEnd_RotorEval)
        resources.ApplyResources(Me.Panel36, "Panel36")
        Me.Panel36.Name = "Panel36"
        '
        'btnClearDate_RotorEval
        '
        resources.ApplyResources(Me.btnClearDate_RotorEval, "btnClearDate_RotorEval")
        Me.btnClearDate_RotorEval.ForeColor = System.Drawing.Color.Red
        Me.btnClearDate_RotorEval.Name = "btnClearDate_RotorEval"
        Me.btnClearDate_RotorEval.UseVisualStyleBackColor = True
        '
        'datePickEnd_RotorEval
        '
        resources.ApplyResources(Me.datePickEnd_RotorEval, "datePickEnd_RotorEval")
        Me.datePickEnd_RotorEval.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.datePickEnd_RotorEval.Name = "datePickEnd_RotorEval"
        '
        'Panel35
        '
        Me.Panel35.BackColor = System.Drawing.SystemColors.Window
        Me.Panel35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel35.Controls.Add(Me.btnClearDate_power)
        Me.Panel35.Controls.Add(Me.datePickEnd_Power)
        resources.ApplyResources(Me.Panel35, "Panel35")
        Me.Panel35.Name = "Panel35"
        '
        'btnClearDate_power
        '
        resources.ApplyResources(Me.btnClearDate_power, "btnClearDate_power")
        Me.btnClearDate_power.ForeColor = System.Drawing.Color.Red
        Me.btnClearDate_power.Name = "btnClearDate_power"
        Me.btnClearDate_power.UseVisualStyleBackColor = True
        '
        'datePickEnd_Power
        '
        resources.ApplyResources(Me.datePickEnd_Power, "datePickEnd_Power")
        Me.datePickEnd_Power.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.datePickEnd_Power.Name = "datePickEnd_Power"
        '
        'Panel14
        '
        Me.Panel14.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel14.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.Panel14, "Panel14")
        Me.Panel14.Name = "Panel14"
        '
        'Panel24
        '
        Me.Panel24.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel24.Controls.Add(Me.Label21)
        resources.ApplyResources(Me.Panel24, "Panel24")
        Me.Panel24.Name = "Panel24"
        '
        'Panel23
        '
        Me.Panel23.BackColor = System.Drawing.SystemColors.Window
        Me.Panel23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel23.Controls.Add(Me.testMode_Demod)
        resources.ApplyResources(Me.Panel23, "Panel23")
        Me.Panel23.Name = "Panel23"
        '
        'Panel44
        '
        Me.Panel44.BackColor = System.Drawing.SystemColors.Window
        Me.Panel44.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel44.Controls.Add(Me.comboAlert_power)
        resources.ApplyResources(Me.Panel44, "Panel44")
        Me.Panel44.Name = "Panel44"
        '
        'comboAlert_power
        '
        Me.comboAlert_power.FormattingEnabled = True
        Me.comboAlert_power.Items.AddRange(New Object() {resources.GetString("comboAlert_power.Items"), resources.GetString("comboAlert_power.Items1")})
        resources.ApplyResources(Me.comboAlert_power, "comboAlert_power")
        Me.comboAlert_power.Name = "comboAlert_power"
        '
        'Panel45
        '
        Me.Panel45.BackColor = System.Drawing.SystemColors.Window
        Me.Panel45.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel45.Controls.Add(Me.comboAlert_RotorEval)
        resources.ApplyResources(Me.Panel45, "Panel45")
        Me.Panel45.Name = "Panel45"
        '
        'comboAlert_RotorEval
        '
        Me.comboAlert_RotorEval.FormattingEnabled = True
        Me.comboAlert_RotorEval.Items.AddRange(New Object() {resources.GetString("comboAlert_RotorEval.Items"), resources.GetString("comboAlert_RotorEval.Items1")})
        resources.ApplyResources(Me.comboAlert_RotorEval, "comboAlert_RotorEval")
        Me.comboAlert_RotorEval.Name = "comboAlert_RotorEval"
        '
        'Panel51
        '
        Me.Panel51.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel51.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel51.Controls.Add(Me.Label39)
        resources.ApplyResources(Me.Panel51, "Panel51")
        Me.Panel51.Name = "Panel51"
        '
        'Panel56
        '
        Me.Panel56.BackColor = System.Drawing.SystemColors.Window
        Me.Panel56.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel56.Controls.Add(Me.comboAlert_Demod)
        resources.ApplyResources(Me.Panel56, "Panel56")
        Me.Panel56.Name = "Panel56"
        '
        'comboAlert_Demod
        '
        Me.comboAlert_Demod.FormattingEnabled = True
        Me.comboAlert_Demod.Items.AddRange(New Object() {resources.GetString("comboAlert_Demod.Items"), resources.GetString("comboAlert_Demod.Items1")})
        resources.ApplyResources(Me.comboAlert_Demod, "comboAlert_Demod")
        Me.comboAlert_Demod.Name = "comboAlert_Demod"
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Panel66
        '
        Me.Panel66.BackColor = System.Drawing.SystemColors.Window
        Me.Panel66.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel66.Controls.Add(Me.comboTestInterval_Eccen)
        Me.Panel66.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.Panel66, "Panel66")
        Me.Panel66.Name = "Panel66"
        '
        'comboTestInterval_Eccen
        '
        Me.comboTestInterval_Eccen.FormattingEnabled = True
        Me.comboTestInterval_Eccen.Items.AddRange(New Object() {resources.GetString("comboTestInterval_Eccen.Items"), resources.GetString("comboTestInterval_Eccen.Items1"), resources.GetString("comboTestInterval_Eccen.Items2"), resources.GetString("comboTestInterval_Eccen.Items3"), resources.GetString("comboTestInterval_Eccen.Items4"), resources.GetString("comboTestInterval_Eccen.Items5"), resources.GetString("comboTestInterval_Eccen.Items6")})
        resources.ApplyResources(Me.comboTestInterval_Eccen, "comboTestInterval_Eccen")
        Me.comboTestInterval_Eccen.Name = "comboTestInterval_Eccen"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Panel67
        '
        Me.Panel67.BackColor = System.Drawing.SystemColors.Window
        Me.Panel67.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel67.Controls.Add(Me.datePickStart_Eccen)
        resources.ApplyResources(Me.Panel67, "Panel67")
        Me.Panel67.Name = "Panel67"
        '
        'datePickStart_Eccen
        '
        resources.ApplyResources(Me.datePickStart_Eccen, "datePickStart_Eccen")
        Me.datePickStart_Eccen.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.datePickStart_Eccen.Name = "datePickStart_Eccen"
        '
        'Panel68
        '
        Me.Panel68.BackColor = System.Drawing.SystemColors.Window
        Me.Panel68.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel68.Controls.Add(Me.testMode_Eccen)
        resources.ApplyResources(Me.Panel68, "Panel68")
        Me.Panel68.Name = "Panel68"
        '
        'testMode_Eccen
        '
        resources.ApplyResources(Me.testMode_Eccen, "testMode_Eccen")
        Me.testMode_Eccen.FormattingEnabled = True
        Me.testMode_Eccen.Items.AddRange(New Object() {resources.GetString("testMode_Eccen.Items"), resources.GetString("testMode_Eccen.Items1")})
        Me.testMode_Eccen.Name = "testMode_Eccen"
        '
        'Panel65
        '
        Me.Panel65.BackColor = System.Drawing.SystemColors.Window
        Me.Panel65.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel65.Controls.Add(Me.comboSaveInterval_Eccen)
        resources.ApplyResources(Me.Panel65, "Panel65")
        Me.Panel65.Name = "Panel65"
        '
        'comboSaveInterval_Eccen
        '
        Me.comboSaveInterval_Eccen.FormattingEnabled = True
        Me.comboSaveInterval_Eccen.Items.AddRange(New Object() {resources.GetString("comboSaveInterval_Eccen.Items"), resources.GetString("comboSaveInterval_Eccen.Items1"), resources.GetString("comboSaveInterval_Eccen.Items2"), resources.GetString("comboSaveInterval_Eccen.Items3"), resources.GetString("comboSaveInterval_Eccen.Items4"), resources.GetString("comboSaveInterval_Eccen.Items5"), resources.GetString("comboSaveInterval_Eccen.Items6")})
        resources.ApplyResources(Me.comboSaveInterval_Eccen, "comboSaveInterval_Eccen")
        Me.comboSaveInterval_Eccen.Name = "comboSaveInterval_Eccen"
        '
        'Panel69
        '
        Me.Panel69.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel69.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel69.Controls.Add(Me.Label62)
        resources.ApplyResources(Me.Panel69, "Panel69")
        Me.Panel69.Name = "Panel69"
        '
        'Label62
        '
        resources.ApplyResources(Me.Label62, "Label62")
        Me.Label62.Name = "Label62"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.comboSaveInterval_Power)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'comboSaveInterval_Power
        '
        Me.comboSaveInterval_Power.FormattingEnabled = True
        Me.comboSaveInterval_Power.Items.AddRange(New Object() {resources.GetString("comboSaveInterval_Power.Items"), resources.GetString("comboSaveInterval_Power.Items1"), resources.GetString("comboSaveInterval_Power.Items2"), resources.GetString("comboSaveInterval_Power.Items3"), resources.GetString("comboSaveInterval_Power.Items4"), resources.GetString("comboSaveInterval_Power.Items5"), resources.GetString("comboSaveInterval_Power.Items6")})
        resources.ApplyResources(Me.comboSaveInterval_Power, "comboSaveInterval_Power")
        Me.comboSaveInterval_Power.Name = "comboSaveInterval_Power"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Window
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.comboTestInterval_Power)
        Me.Panel2.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'comboTestInterval_Power
        '
        Me.comboTestInterval_Power.FormattingEnabled = True
        Me.comboTestInterval_Power.Items.AddRange(New Object() {resources.GetString("comboTestInterval_Power.Items"), resources.GetString("comboTestInterval_Power.Items1"), resources.GetString("comboTestInterval_Power.Items2"), resources.GetString("comboTestInterval_Power.Items3"), resources.GetString("comboTestInterval_Power.Items4"), resources.GetString("comboTestInterval_Power.Items5"), resources.GetString("comboTestInterval_Power.Items6")})
        resources.ApplyResources(Me.comboTestInterval_Power, "comboTestInterval_Power")
        Me.comboTestInterval_Power.Name = "comboTestInterval_Power"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Window
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.datePickStart_Power)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'datePickStart_Power
        '
        resources.ApplyResources(Me.datePickStart_Power, "datePickStart_Power")
        Me.datePickStart_Power.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.datePickStart_Power.Name = "datePickStart_Power"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.Window
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.testMode_power)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.SystemColors.Window
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.comboTestInterval_RotorEval)
        Me.Panel10.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.Panel10, "Panel10")
        Me.Panel10.Name = "Panel10"
        '
        'comboTestInterval_RotorEval
        '
        Me.comboTestInterval_RotorEval.FormattingEnabled = True
        Me.comboTestInterval_RotorEval.Items.AddRange(New Object() {resources.GetString("comboTestInterval_RotorEval.Items"), resources.GetString("comboTestInterval_RotorEval.Items1"), resources.GetString("comboTestInterval_RotorEval.Items2"), resources.GetString("comboTestInterval_RotorEval.Items3"), resources.GetString("comboTestInterval_RotorEval.Items4"), resources.GetString("comboTestInterval_RotorEval.Items5"), resources.GetString("comboTestInterval_RotorEval.Items6")})
        resources.ApplyResources(Me.comboTestInterval_RotorEval, "comboTestInterval_RotorEval")
        Me.comboTestInterval_RotorEval.Name = "comboTestInterval_RotorEval"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.SystemColors.Window
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel13.Controls.Add(Me.testMode_RotorEval)
        Me.Panel13.Controls.Add(Me.txtBoxSensorOutRating_slot1)
        resources.ApplyResources(Me.Panel13, "Panel13")
        Me.Panel13.Name = "Panel13"
        '
        'testMode_RotorEval
        '
        resources.ApplyResources(Me.testMode_RotorEval, "testMode_RotorEval")
        Me.testMode_RotorEval.FormattingEnabled = True
        Me.testMode_RotorEval.Items.AddRange(New Object() {resources.GetString("testMode_RotorEval.Items"), resources.GetString("testMode_RotorEval.Items1")})
        Me.testMode_RotorEval.Name = "testMode_RotorEval"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.lblSCMConfiguration)
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.SystemColors.Window
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.comboSaveInterval_RotorEval)
        resources.ApplyResources(Me.Panel11, "Panel11")
        Me.Panel11.Name = "Panel11"
        '
        'comboSaveInterval_RotorEval
        '
        Me.comboSaveInterval_RotorEval.FormattingEnabled = True
        Me.comboSaveInterval_RotorEval.Items.AddRange(New Object() {resources.GetString("comboSaveInterval_RotorEval.Items"), resources.GetString("comboSaveInterval_RotorEval.Items1"), resources.GetString("comboSaveInterval_RotorEval.Items2"), resources.GetString("comboSaveInterval_RotorEval.Items3"), resources.GetString("comboSaveInterval_RotorEval.Items4"), resources.GetString("comboSaveInterval_RotorEval.Items5"), resources.GetString("comboSaveInterval_RotorEval.Items6")})
        resources.ApplyResources(Me.comboSaveInterval_RotorEval, "comboSaveInterval_RotorEval")
        Me.comboSaveInterval_RotorEval.Name = "comboSaveInterval_RotorEval"
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.SystemColors.Window
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Controls.Add(Me.datePickStart_RotorEval)
        resources.ApplyResources(Me.Panel12, "Panel12")
        Me.Panel12.Name = "Panel12"
        '
        'datePickStart_RotorEval
        '
        resources.ApplyResources(Me.datePickStart_RotorEval, "datePickStart_RotorEval")
        Me.datePickStart_RotorEval.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.datePickStart_RotorEval.Name = "datePickStart_RotorEval"
        '
        'pnlHeader_scmSelection
        '
        Me.pnlHeader_scmSelection.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_scmSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_scmSelection.Controls.Add(Me.lblSCMSelections)
        resources.ApplyResources(Me.pnlHeader_scmSelection, "pnlHeader_scmSelection")
        Me.pnlHeader_scmSelection.Name = "pnlHeader_scmSelection"
        '
        'Panel22
        '
        Me.Panel22.BackColor = System.Drawing.SystemColors.Window
        Me.Panel22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel22.Controls.Add(Me.datePickStart_Demod)
        resources.ApplyResources(Me.Panel22, "Panel22")
        Me.Panel22.Name = "Panel22"
        '
        'datePickStart_Demod
        '
        resources.ApplyResources(Me.datePickStart_Demod, "datePickStart_Demod")
        Me.datePickStart_Demod.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.datePickStart_Demod.Name = "datePickStart_Demod"
        '
        'Panel21
        '
        Me.Panel21.BackColor = System.Drawing.SystemColors.Window
        Me.Panel21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel21.Controls.Add(Me.comboSaveInterval_Demod)
        resources.ApplyResources(Me.Panel21, "Panel21")
        Me.Panel21.Name = "Panel21"
        '
        'comboSaveInterval_Demod
        '
        Me.comboSaveInterval_Demod.FormattingEnabled = True
        Me.comboSaveInterval_Demod.Items.AddRange(New Object() {resources.GetString("comboSaveInterval_Demod.Items"), resources.GetString("comboSaveInterval_Demod.Items1"), resources.GetString("comboSaveInterval_Demod.Items2"), resources.GetString("comboSaveInterval_Demod.Items3"), resources.GetString("comboSaveInterval_Demod.Items4"), resources.GetString("comboSaveInterval_Demod.Items5"), resources.GetString("comboSaveInterval_Demod.Items6")})
        resources.ApplyResources(Me.comboSaveInterval_Demod, "comboSaveInterval_Demod")
        Me.comboSaveInterval_Demod.Name = "comboSaveInterval_Demod"
        '
        'Panel20
        '
        Me.Panel20.BackColor = System.Drawing.SystemColors.Window
        Me.Panel20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel20.Controls.Add(Me.comboTestInterval_Demod)
        Me.Panel20.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.Panel20, "Panel20")
        Me.Panel20.Name = "Panel20"
        '
        'comboTestInterval_Demod
        '
        Me.comboTestInterval_Demod.FormattingEnabled = True
        Me.comboTestInterval_Demod.Items.AddRange(New Object() {resources.GetString("comboTestInterval_Demod.Items"), resources.GetString("comboTestInterval_Demod.Items1"), resources.GetString("comboTestInterval_Demod.Items2"), resources.GetString("comboTestInterval_Demod.Items3"), resources.GetString("comboTestInterval_Demod.Items4"), resources.GetString("comboTestInterval_Demod.Items5"), resources.GetString("comboTestInterval_Demod.Items6")})
        resources.ApplyResources(Me.comboTestInterval_Demod, "comboTestInterval_Demod")
        Me.comboTestInterval_Demod.Name = "comboTestInterval_Demod"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'pnlHeader_slot4
        '
        Me.pnlHeader_slot4.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot4.Controls.Add(Me.lblSlot4)
        resources.ApplyResources(Me.pnlHeader_slot4, "pnlHeader_slot4")
        Me.pnlHeader_slot4.Name = "pnlHeader_slot4"
        '
        'pnlHeader_slot2
        '
        Me.pnlHeader_slot2.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot2.Controls.Add(Me.lblSlot2)
        resources.ApplyResources(Me.pnlHeader_slot2, "pnlHeader_slot2")
        Me.pnlHeader_slot2.Name = "pnlHeader_slot2"
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'pnlHeader_slot1
        '
        Me.pnlHeader_slot1.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot1.Controls.Add(Me.lblSlot1)
        resources.ApplyResources(Me.pnlHeader_slot1, "pnlHeader_slot1")
        Me.pnlHeader_slot1.Name = "pnlHeader_slot1"
        '
        'pnlHeader_slot3
        '
        Me.pnlHeader_slot3.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot3.Controls.Add(Me.lblSlot3)
        resources.ApplyResources(Me.pnlHeader_slot3, "pnlHeader_slot3")
        Me.pnlHeader_slot3.Name = "pnlHeader_slot3"
        '
        'setAutoPreTriggerCB
        '
        resources.ApplyResources(Me.setAutoPreTriggerCB, "setAutoPreTriggerCB")
        Me.setAutoPreTriggerCB.Name = "setAutoPreTriggerCB"
        Me.setAutoPreTriggerCB.UseVisualStyleBackColor = True
        '
        'FormEAC_EAMTestSchedules
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.setAutoPreTriggerCB)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label63)
        Me.Controls.Add(Me.ComboBox11)
        Me.Controls.Add(Me.Label61)
        Me.Controls.Add(Me.Label58)
        Me.Controls.Add(Me.Panel42)
        Me.Controls.Add(Me.Panel33)
        Me.Controls.Add(Me.Panel39)
        Me.Controls.Add(Me.Panel38)
        Me.Controls.Add(Me.Panel36)
        Me.Controls.Add(Me.Panel35)
        Me.Controls.Add(Me.Panel14)
        Me.Controls.Add(Me.Panel24)
        Me.Controls.Add(Me.Panel23)
        Me.Controls.Add(Me.Panel44)
        Me.Controls.Add(Me.Panel45)
        Me.Controls.Add(Me.Panel51)
        Me.Controls.Add(Me.Panel56)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Panel66)
        Me.Controls.Add(Me.Panel67)
        Me.Controls.Add(Me.Panel68)
        Me.Controls.Add(Me.Panel65)
        Me.Controls.Add(Me.Panel69)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.Panel13)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.Panel12)
        Me.Controls.Add(Me.pnlHeader_scmSelection)
        Me.Controls.Add(Me.Panel22)
        Me.Controls.Add(Me.Panel21)
        Me.Controls.Add(Me.Panel20)
        Me.Controls.Add(Me.pnlHeader_slot4)
        Me.Controls.Add(Me.pnlHeader_slot2)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.pnlHeader_slot1)
        Me.Controls.Add(Me.pnlHeader_slot3)
        Me.Name = "FormEAC_EAMTestSchedules"
        Me.Panel42.ResumeLayout(False)
        Me.Panel33.ResumeLayout(False)
        Me.Panel39.ResumeLayout(False)
        Me.Panel38.ResumeLayout(False)
        Me.Panel36.ResumeLayout(False)
        Me.Panel35.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel44.ResumeLayout(False)
        Me.Panel45.ResumeLayout(False)
        Me.Panel51.ResumeLayout(False)
        Me.Panel56.ResumeLayout(False)
        Me.Panel66.ResumeLayout(False)
        Me.Panel66.PerformLayout()
        Me.Panel67.ResumeLayout(False)
        Me.Panel68.ResumeLayout(False)
        Me.Panel65.ResumeLayout(False)
        Me.Panel69.ResumeLayout(False)
        Me.Panel69.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.pnlHeader_scmSelection.ResumeLayout(False)
        Me.Panel22.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.pnlHeader_slot4.ResumeLayout(False)
        Me.pnlHeader_slot2.ResumeLayout(False)
        Me.pnlHeader_slot1.ResumeLayout(False)
        Me.pnlHeader_slot3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
