Partial Class FormEAC_SCMConfiguration
    Inherits Global.belmemex.util.BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEAC_SCMConfiguration))
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.lblSCMType_slot1 = New System.Windows.Forms.Label()
        Me.pnlSCMDesc_slot4 = New System.Windows.Forms.Panel()
        Me.lblSCMDesc_slot4 = New System.Windows.Forms.Label()
        Me.pnlSCMDesc_slot2 = New System.Windows.Forms.Panel()
        Me.lblSCMDesc_slot2 = New System.Windows.Forms.Label()
        Me.pnlSCMDesc_slot1 = New System.Windows.Forms.Panel()
        Me.lblSCMDesc_Slot1 = New System.Windows.Forms.Label()
        Me.pnlHeader_slot2 = New System.Windows.Forms.Panel()
        Me.lblSlot2 = New System.Windows.Forms.Label()
        Me.pnlHeader_slot1 = New System.Windows.Forms.Panel()
        Me.lblSlot1 = New System.Windows.Forms.Label()
        Me.pnlHeader_scmSelection = New System.Windows.Forms.Panel()
        Me.lblSCMSelections = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.pnlSCMType_title = New System.Windows.Forms.Panel()
        Me.lblSCMType_title = New System.Windows.Forms.Label()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.lblSensorIn_slot2 = New System.Windows.Forms.Label()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.lblSensorIn_slot3 = New System.Windows.Forms.Label()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.lblSensorIn_slot4 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorOutRating_slot1 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorOutRating_slot1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblSCMDescription = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lblSCMType_slot4 = New System.Windows.Forms.Label()
        Me.lblSCMType_slot2 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.pnlHeader_slot3 = New System.Windows.Forms.Panel()
        Me.lblSlot3 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.lblSCMType_slot3 = New System.Windows.Forms.Label()
        Me.pnlSCMDesc_slot3 = New System.Windows.Forms.Panel()
        Me.lblSCMDesc_slot3 = New System.Windows.Forms.Label()
        Me.pnlHeader_slot4 = New System.Windows.Forms.Panel()
        Me.lblSlot4 = New System.Windows.Forms.Label()
        Me.pnlSCMDescription_title = New System.Windows.Forms.Panel()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.lblSensorIn_slot1 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblSCMConfiguration = New System.Windows.Forms.Label()
        Me.pnlComboSCMConfig_slot1 = New System.Windows.Forms.Panel()
        Me.lblSCMConfigurationPostText_slot1 = New System.Windows.Forms.Label()
        Me.comboSCMConfig_slot1 = New System.Windows.Forms.ComboBox()
        Me.lblSCMConfigurationPreText_slot1 = New System.Windows.Forms.Label()
        Me.pnlComboSCMConfig_slot3 = New System.Windows.Forms.Panel()
        Me.lblSCMConfigurationPostText_slot3 = New System.Windows.Forms.Label()
        Me.comboSCMConfig_slot3 = New System.Windows.Forms.ComboBox()
        Me.lblSCMConfigurationPreText_slot3 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorOutRating_slot4 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorOutRating_slot4 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorOutRating_slot3 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorOutRating_slot3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnlComboSCMConfig_slot2 = New System.Windows.Forms.Panel()
        Me.lblSCMConfigurationPostText_slot2 = New System.Windows.Forms.Label()
        Me.comboSCMConfig_slot2 = New System.Windows.Forms.ComboBox()
        Me.lblSCMConfigurationPreText_slot2 = New System.Windows.Forms.Label()
        Me.pnlComboSCMConfig_slot4 = New System.Windows.Forms.Panel()
        Me.lblSCMConfigurationPostText_slot4 = New System.Windows.Forms.Label()
        Me.comboSCMConfig_slot4 = New System.Windows.Forms.ComboBox()
        Me.lblSCMConfigurationPreText_slot4 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorOutRating_slot2 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorOutRating_slot2 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel35 = New System.Windows.Forms.Panel()
        Me.lblMissingCurrents_slot3 = New System.Windows.Forms.Label()
        Me.txtBoxSensorInRating_slot4 = New System.Windows.Forms.TextBox()
        Me.Panel34 = New System.Windows.Forms.Panel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtBoxSensorInRating_slot2 = New System.Windows.Forms.TextBox()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.lblPhaseAngle_slot1 = New System.Windows.Forms.Label()
        Me.txtBoxSensorInRating_slot1 = New System.Windows.Forms.TextBox()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.lblPhaseAngle_slot2 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.lblPhaseAngle_slot4 = New System.Windows.Forms.Label()
        Me.lblPhaseConfig_slot3 = New System.Windows.Forms.Label()
        Me.Panel30 = New System.Windows.Forms.Panel()
        Me.lblPhaseAngle_slot3 = New System.Windows.Forms.Label()
        Me.lblPhaseConfig_slot4 = New System.Windows.Forms.Label()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.lblPhaseConfig_slot2 = New System.Windows.Forms.Label()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.lblPhaseConfig_slot1 = New System.Windows.Forms.Label()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.pnlTxtBoxSensorInRating_slot1 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorInRating_slot2 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlTxtBoxSensorInRating_slot4 = New System.Windows.Forms.Panel()
        Me.pnlTxtBoxSensorInRating_slot3 = New System.Windows.Forms.Panel()
        Me.txtBoxSensorInRating_slot3 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.lblPhaseSequence_slot3 = New System.Windows.Forms.Label()
        Me.lblMissingCurrents_slot4 = New System.Windows.Forms.Label()
        Me.lblMissingCurrents_slot2 = New System.Windows.Forms.Label()
        Me.lblPhaseSequence_slot4 = New System.Windows.Forms.Label()
        Me.lblMissingCurrents_slot1 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.lblPhaseSequence_slot2 = New System.Windows.Forms.Label()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.lblPhaseSequence_slot1 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Panel44 = New System.Windows.Forms.Panel()
        Me.Panel43 = New System.Windows.Forms.Panel()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.Panel40 = New System.Windows.Forms.Panel()
        Me.Panel39 = New System.Windows.Forms.Panel()
        Me.Panel38 = New System.Windows.Forms.Panel()
        Me.Panel37 = New System.Windows.Forms.Panel()
        Me.Panel36 = New System.Windows.Forms.Panel()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.pnlTrio_title = New System.Windows.Forms.Panel()
        Me.lblTrio = New System.Windows.Forms.Label()
        Me.pnlTrio_slot1 = New System.Windows.Forms.Panel()
        Me.pnlTrio_slot2 = New System.Windows.Forms.Panel()
        Me.lblTrio_slot2 = New System.Windows.Forms.Label()
        Me.pnlTrio_slot3 = New System.Windows.Forms.Panel()
        Me.lblTrio_slot3 = New System.Windows.Forms.Label()
        Me.pnlTrio_slot4 = New System.Windows.Forms.Panel()
        Me.lblTrio_slot4 = New System.Windows.Forms.Label()
        Me.Panel9.SuspendLayout()
        Me.pnlSCMDesc_slot4.SuspendLayout()
        Me.pnlSCMDesc_slot2.SuspendLayout()
        Me.pnlSCMDesc_slot1.SuspendLayout()
        Me.pnlHeader_slot2.SuspendLayout()
        Me.pnlHeader_slot1.SuspendLayout()
        Me.pnlHeader_scmSelection.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.pnlSCMType_title.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.pnlTxtBoxSensorOutRating_slot1.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.pnlHeader_slot3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.pnlSCMDesc_slot3.SuspendLayout()
        Me.pnlHeader_slot4.SuspendLayout()
        Me.pnlSCMDescription_title.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.pnlComboSCMConfig_slot1.SuspendLayout()
        Me.pnlComboSCMConfig_slot3.SuspendLayout()
        Me.pnlTxtBoxSensorOutRating_slot4.SuspendLayout()
        Me.pnlTxtBoxSensorOutRating_slot3.SuspendLayout()
        Me.pnlComboSCMConfig_slot2.SuspendLayout()
        Me.pnlComboSCMConfig_slot4.SuspendLayout()
        Me.pnlTxtBoxSensorOutRating_slot2.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.Panel34.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.Panel30.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.pnlTxtBoxSensorInRating_slot1.SuspendLayout()
        Me.pnlTxtBoxSensorInRating_slot2.SuspendLayout()
        Me.pnlTxtBoxSensorInRating_slot4.SuspendLayout()
        Me.pnlTxtBoxSensorInRating_slot3.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.Panel44.SuspendLayout()
        Me.Panel43.SuspendLayout()
        Me.Panel42.SuspendLayout()
        Me.Panel41.SuspendLayout()
        Me.Panel40.SuspendLayout()
        Me.Panel39.SuspendLayout()
        Me.Panel38.SuspendLayout()
        Me.Panel37.SuspendLayout()
        Me.Panel36.SuspendLayout()
        Me.pnlTrio_title.SuspendLayout()
        Me.pnlTrio_slot2.SuspendLayout()
        Me.pnlTrio_slot3.SuspendLayout()
        Me.pnlTrio_slot4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.Cyan
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.lblSCMType_slot1)
        resources.ApplyResources(Me.Panel9, "Panel9")
        Me.Panel9.Name = "Panel9"
        '
        'lblSCMType_slot1
        '
        resources.ApplyResources(Me.lblSCMType_slot1, "lblSCMType_slot1")
        Me.lblSCMType_slot1.Name = "lblSCMType_slot1"
        '
        'pnlSCMDesc_slot4
        '
        Me.pnlSCMDesc_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlSCMDesc_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMDesc_slot4.Controls.Add(Me.lblSCMDesc_slot4)
        resources.ApplyResources(Me.pnlSCMDesc_slot4, "pnlSCMDesc_slot4")
        Me.pnlSCMDesc_slot4.Name = "pnlSCMDesc_slot4"
        '
        'lblSCMDesc_slot4
        '
        resources.ApplyResources(Me.lblSCMDesc_slot4, "lblSCMDesc_slot4")
        Me.lblSCMDesc_slot4.Name = "lblSCMDesc_slot4"
        '
        'pnlSCMDesc_slot2
        '
        Me.pnlSCMDesc_slot2.BackColor = System.Drawing.Color.Cyan
        Me.pnlSCMDesc_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMDesc_slot2.Controls.Add(Me.lblSCMDesc_slot2)
        resources.ApplyResources(Me.pnlSCMDesc_slot2, "pnlSCMDesc_slot2")
        Me.pnlSCMDesc_slot2.Name = "pnlSCMDesc_slot2"
        '
        'lblSCMDesc_slot2
        '
        resources.ApplyResources(Me.lblSCMDesc_slot2, "lblSCMDesc_slot2")
        Me.lblSCMDesc_slot2.Name = "lblSCMDesc_slot2"
        '
        'pnlSCMDesc_slot1
        '
        Me.pnlSCMDesc_slot1.BackColor = System.Drawing.Color.Cyan
        Me.pnlSCMDesc_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMDesc_slot1.Controls.Add(Me.lblSCMDesc_Slot1)
        resources.ApplyResources(Me.pnlSCMDesc_slot1, "pnlSCMDesc_slot1")
        Me.pnlSCMDesc_slot1.Name = "pnlSCMDesc_slot1"
        '
        'lblSCMDesc_Slot1
        '
        resources.ApplyResources(Me.lblSCMDesc_Slot1, "lblSCMDesc_Slot1")
        Me.lblSCMDesc_Slot1.Name = "lblSCMDesc_Slot1"
        '
        'pnlHeader_slot2
        '
        Me.pnlHeader_slot2.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot2.Controls.Add(Me.lblSlot2)
        resources.ApplyResources(Me.pnlHeader_slot2, "pnlHeader_slot2")
        Me.pnlHeader_slot2.Name = "pnlHeader_slot2"
        '
        'lblSlot2
        '
        resources.ApplyResources(Me.lblSlot2, "lblSlot2")
        Me.lblSlot2.Name = "lblSlot2"
        '
        'pnlHeader_slot1
        '
        Me.pnlHeader_slot1.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot1.Controls.Add(Me.lblSlot1)
        resources.ApplyResources(Me.pnlHeader_slot1, "pnlHeader_slot1")
        Me.pnlHeader_slot1.Name = "pnlHeader_slot1"
        '
        'lblSlot1
        '
        resources.ApplyResources(Me.lblSlot1, "lblSlot1")
        Me.lblSlot1.Name = "lblSlot1"
        '
        'pnlHeader_scmSelection
        '
        Me.pnlHeader_scmSelection.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_scmSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_scmSelection.Controls.Add(Me.lblSCMSelections)
        resources.ApplyResources(Me.pnlHeader_scmSelection, "pnlHeader_scmSelection")
        Me.pnlHeader_scmSelection.Name = "pnlHeader_scmSelection"
        '
        'lblSCMSelections
        '
        resources.ApplyResources(Me.lblSCMSelections, "lblSCMSelections")
        Me.lblSCMSelections.Name = "lblSCMSelections"
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'Panel19
        '
        Me.Panel19.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel19.Controls.Add(Me.Label13)
        Me.Panel19.Controls.Add(Me.Label14)
        resources.ApplyResources(Me.Panel19, "Panel19")
        Me.Panel19.Name = "Panel19"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'pnlSCMType_title
        '
        Me.pnlSCMType_title.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlSCMType_title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMType_title.Controls.Add(Me.lblSCMType_title)
        resources.ApplyResources(Me.pnlSCMType_title, "pnlSCMType_title")
        Me.pnlSCMType_title.Name = "pnlSCMType_title"
        '
        'lblSCMType_title
        '
        resources.ApplyResources(Me.lblSCMType_title, "lblSCMType_title")
        Me.lblSCMType_title.Name = "lblSCMType_title"
        '
        'Panel17
        '
        Me.Panel17.BackColor = System.Drawing.Color.Cyan
        Me.Panel17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel17.Controls.Add(Me.lblSensorIn_slot2)
        resources.ApplyResources(Me.Panel17, "Panel17")
        Me.Panel17.Name = "Panel17"
        '
        'lblSensorIn_slot2
        '
        resources.ApplyResources(Me.lblSensorIn_slot2, "lblSensorIn_slot2")
        Me.lblSensorIn_slot2.Name = "lblSensorIn_slot2"
        '
        'Panel15
        '
        Me.Panel15.BackColor = System.Drawing.Color.Cyan
        Me.Panel15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel15.Controls.Add(Me.lblSensorIn_slot3)
        resources.ApplyResources(Me.Panel15, "Panel15")
        Me.Panel15.Name = "Panel15"
        '
        'lblSensorIn_slot3
        '
        resources.ApplyResources(Me.lblSensorIn_slot3, "lblSensorIn_slot3")
        Me.lblSensorIn_slot3.Name = "lblSensorIn_slot3"
        '
        'Panel14
        '
        Me.Panel14.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel14.Controls.Add(Me.Label10)
        Me.Panel14.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.Panel14, "Panel14")
        Me.Panel14.Name = "Panel14"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Panel16
        '
        Me.Panel16.BackColor = System.Drawing.Color.Cyan
        Me.Panel16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel16.Controls.Add(Me.lblSensorIn_slot4)
        resources.ApplyResources(Me.Panel16, "Panel16")
        Me.Panel16.Name = "Panel16"
        '
        'lblSensorIn_slot4
        '
        resources.ApplyResources(Me.lblSensorIn_slot4, "lblSensorIn_slot4")
        Me.lblSensorIn_slot4.Name = "lblSensorIn_slot4"
        '
        'pnlTxtBoxSensorOutRating_slot1
        '
        Me.pnlTxtBoxSensorOutRating_slot1.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTxtBoxSensorOutRating_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorOutRating_slot1.Controls.Add(Me.txtBoxSensorOutRating_slot1)
        Me.pnlTxtBoxSensorOutRating_slot1.Controls.Add(Me.Label12)
        resources.ApplyResources(Me.pnlTxtBoxSensorOutRating_slot1, "pnlTxtBoxSensorOutRating_slot1")
        Me.pnlTxtBoxSensorOutRating_slot1.Name = "pnlTxtBoxSensorOutRating_slot1"
        '
        'txtBoxSensorOutRating_slot1
        '
        Me.txtBoxSensorOutRating_slot1.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("txtBoxSensorOutRating_slot1.AutoCompleteCustomSource")})
        Me.txtBoxSensorOutRating_slot1.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxSensorOutRating_slot1, "txtBoxSensorOutRating_slot1")
        Me.txtBoxSensorOutRating_slot1.Name = "txtBoxSensorOutRating_slot1"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'lblSCMDescription
        '
        resources.ApplyResources(Me.lblSCMDescription, "lblSCMDescription")
        Me.lblSCMDescription.Name = "lblSCMDescription"
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Cyan
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.lblSCMType_slot4)
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.Name = "Panel7"
        '
        'lblSCMType_slot4
        '
        resources.ApplyResources(Me.lblSCMType_slot4, "lblSCMType_slot4")
        Me.lblSCMType_slot4.Name = "lblSCMType_slot4"
        '
        'lblSCMType_slot2
        '
        resources.ApplyResources(Me.lblSCMType_slot2, "lblSCMType_slot2")
        Me.lblSCMType_slot2.Name = "lblSCMType_slot2"
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.Cyan
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.lblSCMType_slot2)
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.Name = "Panel8"
        '
        'pnlHeader_slot3
        '
        Me.pnlHeader_slot3.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot3.Controls.Add(Me.lblSlot3)
        resources.ApplyResources(Me.pnlHeader_slot3, "pnlHeader_slot3")
        Me.pnlHeader_slot3.Name = "pnlHeader_slot3"
        '
        'lblSlot3
        '
        resources.ApplyResources(Me.lblSlot3, "lblSlot3")
        Me.lblSlot3.Name = "lblSlot3"
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Cyan
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.lblSCMType_slot3)
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Name = "Panel6"
        '
        'lblSCMType_slot3
        '
        resources.ApplyResources(Me.lblSCMType_slot3, "lblSCMType_slot3")
        Me.lblSCMType_slot3.Name = "lblSCMType_slot3"
        '
        'pnlSCMDesc_slot3
        '
        Me.pnlSCMDesc_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlSCMDesc_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMDesc_slot3.Controls.Add(Me.lblSCMDesc_slot3)
        resources.ApplyResources(Me.pnlSCMDesc_slot3, "pnlSCMDesc_slot3")
        Me.pnlSCMDesc_slot3.Name = "pnlSCMDesc_slot3"
        '
        'lblSCMDesc_slot3
        '
        resources.ApplyResources(Me.lblSCMDesc_slot3, "lblSCMDesc_slot3")
        Me.lblSCMDesc_slot3.Name = "lblSCMDesc_slot3"
        '
        'pnlHeader_slot4
        '
        Me.pnlHeader_slot4.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlHeader_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader_slot4.Controls.Add(Me.lblSlot4)
        resources.ApplyResources(Me.pnlHeader_slot4, "pnlHeader_slot4")
        Me.pnlHeader_slot4.Name = "pnlHeader_slot4"
        '
        'lblSlot4
        '
        resources.ApplyResources(Me.lblSlot4, "lblSlot4")
        Me.lblSlot4.Name = "lblSlot4"
        '
        'pnlSCMDescription_title
        '
        Me.pnlSCMDescription_title.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlSCMDescription_title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMDescription_title.Controls.Add(Me.lblSCMDescription)
        resources.ApplyResources(Me.pnlSCMDescription_title, "pnlSCMDescription_title")
        Me.pnlSCMDescription_title.Name = "pnlSCMDescription_title"
        '
        'Panel18
        '
        Me.Panel18.BackColor = System.Drawing.Color.Cyan
        Me.Panel18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel18.Controls.Add(Me.lblSensorIn_slot1)
        resources.ApplyResources(Me.Panel18, "Panel18")
        Me.Panel18.Name = "Panel18"
        '
        'lblSensorIn_slot1
        '
        resources.ApplyResources(Me.lblSensorIn_slot1, "lblSensorIn_slot1")
        Me.lblSensorIn_slot1.Name = "lblSensorIn_slot1"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.lblSCMConfiguration)
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        '
        'lblSCMConfiguration
        '
        resources.ApplyResources(Me.lblSCMConfiguration, "lblSCMConfiguration")
        Me.lblSCMConfiguration.Name = "lblSCMConfiguration"
        '
        'pnlComboSCMConfig_slot1
        '
        Me.pnlComboSCMConfig_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSCMConfig_slot1.Controls.Add(Me.lblSCMConfigurationPostText_slot1)
        Me.pnlComboSCMConfig_slot1.Controls.Add(Me.comboSCMConfig_slot1)
        Me.pnlComboSCMConfig_slot1.Controls.Add(Me.lblSCMConfigurationPreText_slot1)
        resources.ApplyResources(Me.pnlComboSCMConfig_slot1, "pnlComboSCMConfig_slot1")
        Me.pnlComboSCMConfig_slot1.Name = "pnlComboSCMConfig_slot1"
        '
        'lblSCMConfigurationPostText_slot1
        '
        resources.ApplyResources(Me.lblSCMConfigurationPostText_slot1, "lblSCMConfigurationPostText_slot1")
        Me.lblSCMConfigurationPostText_slot1.Name = "lblSCMConfigurationPostText_slot1"
        '
        'comboSCMConfig_slot1
        '
        Me.comboSCMConfig_slot1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.comboSCMConfig_slot1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.comboSCMConfig_slot1, "comboSCMConfig_slot1")
        Me.comboSCMConfig_slot1.FormattingEnabled = True
        Me.comboSCMConfig_slot1.Name = "comboSCMConfig_slot1"
        '
        'lblSCMConfigurationPreText_slot1
        '
        resources.ApplyResources(Me.lblSCMConfigurationPreText_slot1, "lblSCMConfigurationPreText_slot1")
        Me.lblSCMConfigurationPreText_slot1.Name = "lblSCMConfigurationPreText_slot1"
        '
        'pnlComboSCMConfig_slot3
        '
        Me.pnlComboSCMConfig_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboSCMConfig_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSCMConfig_slot3.Controls.Add(Me.lblSCMConfigurationPostText_slot3)
        Me.pnlComboSCMConfig_slot3.Controls.Add(Me.comboSCMConfig_slot3)
        Me.pnlComboSCMConfig_slot3.Controls.Add(Me.lblSCMConfigurationPreText_slot3)
        resources.ApplyResources(Me.pnlComboSCMConfig_slot3, "pnlComboSCMConfig_slot3")
        Me.pnlComboSCMConfig_slot3.Name = "pnlComboSCMConfig_slot3"
        '
        'lblSCMConfigurationPostText_slot3
        '
        resources.ApplyResources(Me.lblSCMConfigurationPostText_slot3, "lblSCMConfigurationPostText_slot3")
        Me.lblSCMConfigurationPostText_slot3.Name = "lblSCMConfigurationPostText_slot3"
        '
        'comboSCMConfig_slot3
        '
        Me.comboSCMConfig_slot3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.comboSCMConfig_slot3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.comboSCMConfig_slot3, "comboSCMConfig_slot3")
        Me.comboSCMConfig_slot3.FormattingEnabled = True
        Me.comboSCMConfig_slot3.Name = "comboSCMConfig_slot3"
        '
        'lblSCMConfigurationPreText_slot3
        '
        resources.ApplyResources(Me.lblSCMConfigurationPreText_slot3, "lblSCMConfigurationPreText_slot3")
        Me.lblSCMConfigurationPreText_slot3.Name = "lblSCMConfigurationPreText_slot3"
        '
        'pnlTxtBoxSensorOutRating_slot4
        '
        Me.pnlTxtBoxSensorOutRating_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtBoxSensorOutRating_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorOutRating_slot4.Controls.Add(Me.txtBoxSensorOutRating_slot4)
        Me.pnlTxtBoxSensorOutRating_slot4.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.pnlTxtBoxSensorOutRating_slot4, "pnlTxtBoxSensorOutRating_slot4")
        Me.pnlTxtBoxSensorOutRating_slot4.Name = "pnlTxtBoxSensorOutRating_slot4"
        '
        'txtBoxSensorOutRating_slot4
        '
        Me.txtBoxSensorOutRating_slot4.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("txtBoxSensorOutRating_slot4.AutoCompleteCustomSource")})
        Me.txtBoxSensorOutRating_slot4.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxSensorOutRating_slot4, "txtBoxSensorOutRating_slot4")
        Me.txtBoxSensorOutRating_slot4.Name = "txtBoxSensorOutRating_slot4"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'pnlTxtBoxSensorOutRating_slot3
        '
        Me.pnlTxtBoxSensorOutRating_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtBoxSensorOutRating_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorOutRating_slot3.Controls.Add(Me.txtBoxSensorOutRating_slot3)
        Me.pnlTxtBoxSensorOutRating_slot3.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.pnlTxtBoxSensorOutRating_slot3, "pnlTxtBoxSensorOutRating_slot3")
        Me.pnlTxtBoxSensorOutRating_slot3.Name = "pnlTxtBoxSensorOutRating_slot3"
        '
        'txtBoxSensorOutRating_slot3
        '
        Me.txtBoxSensorOutRating_slot3.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("txtBoxSensorOutRating_slot3.AutoCompleteCustomSource")})
        Me.txtBoxSensorOutRating_slot3.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxSensorOutRating_slot3, "txtBoxSensorOutRating_slot3")
        Me.txtBoxSensorOutRating_slot3.Name = "txtBoxSensorOutRating_slot3"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'pnlComboSCMConfig_slot2
        '
        Me.pnlComboSCMConfig_slot2.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboSCMConfig_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSCMConfig_slot2.Controls.Add(Me.lblSCMConfigurationPostText_slot2)
        Me.pnlComboSCMConfig_slot2.Controls.Add(Me.comboSCMConfig_slot2)
        Me.pnlComboSCMConfig_slot2.Controls.Add(Me.lblSCMConfigurationPreText_slot2)
        resources.ApplyResources(Me.pnlComboSCMConfig_slot2, "pnlComboSCMConfig_slot2")
        Me.pnlComboSCMConfig_slot2.Name = "pnlComboSCMConfig_slot2"
        '
        'lblSCMConfigurationPostText_slot2
        '
        resources.ApplyResources(Me.lblSCMConfigurationPostText_slot2, "lblSCMConfigurationPostText_slot2")
        Me.lblSCMConfigurationPostText_slot2.Name = "lblSCMConfigurationPostText_slot2"
        '
        'comboSCMConfig_slot2
        '
        Me.comboSCMConfig_slot2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.comboSCMConfig_slot2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.comboSCMConfig_slot2, "comboSCMConfig_slot2")
        Me.comboSCMConfig_slot2.FormattingEnabled = True
        Me.comboSCMConfig_slot2.Name = "comboSCMConfig_slot2"
        '
        'lblSCMConfigurationPreText_slot2
        '
        resources.ApplyResources(Me.lblSCMConfigurationPreText_slot2, "lblSCMConfigurationPreText_slot2")
        Me.lblSCMConfigurationPreText_slot2.Name = "lblSCMConfigurationPreText_slot2"
        '
        'pnlComboSCMConfig_slot4
        '
        Me.pnlComboSCMConfig_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboSCMConfig_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSCMConfig_slot4.Controls.Add(Me.lblSCMConfigurationPostText_slot4)
        Me.pnlComboSCMConfig_slot4.Controls.Add(Me.comboSCMConfig_slot4)
        Me.pnlComboSCMConfig_slot4.Controls.Add(Me.lblSCMConfigurationPreText_slot4)
        resources.ApplyResources(Me.pnlComboSCMConfig_slot4, "pnlComboSCMConfig_slot4")
        Me.pnlComboSCMConfig_slot4.Name = "pnlComboSCMConfig_slot4"
        '
        'lblSCMConfigurationPostText_slot4
        '
        resources.ApplyResources(Me.lblSCMConfigurationPostText_slot4, "lblSCMConfigurationPostText_slot4")
        Me.lblSCMConfigurationPostText_slot4.Name = "lblSCMConfigurationPostText_slot4"
        '
        'comboSCMConfig_slot4
        '
        Me.comboSCMConfig_slot4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.comboSCMConfig_slot4.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.comboSCMConfig_slot4, "comboSCMConfig_slot4")
        Me.comboSCMConfig_slot4.FormattingEnabled = True
        Me.comboSCMConfig_slot4.Name = "comboSCMConfig_slot4"
        '
        'lblSCMConfigurationPreText_slot4
        '
        resources.ApplyResources(Me.lblSCMConfigurationPreText_slot4, "lblSCMConfigurationPreText_slot4")
        Me.lblSCMConfigurationPreText_slot4.Name = "lblSCMConfigurationPreText_slot4"
        '
        'pnlTxtBoxSensorOutRating_slot2
        '
        Me.pnlTxtBoxSensorOutRating_slot2.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtBoxSensorOutRating_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorOutRating_slot2.Controls.Add(Me.txtBoxSensorOutRating_slot2)
        Me.pnlTxtBoxSensorOutRating_slot2.Controls.Add(Me.Label7)
        resources.ApplyResources(Me.pnlTxtBoxSensorOutRating_slot2, "pnlTxtBoxSensorOutRating_slot2")
        Me.pnlTxtBoxSensorOutRating_slot2.Name = "pnlTxtBoxSensorOutRating_slot2"
        '
        'txtBoxSensorOutRating_slot2
        '
        Me.txtBoxSensorOutRating_slot2.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("txtBoxSensorOutRating_slot2.AutoCompleteCustomSource")})
        Me.txtBoxSensorOutRating_slot2.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxSensorOutRating_slot2, "txtBoxSensorOutRating_slot2")
        Me.txtBoxSensorOutRating_slot2.Name = "txtBoxSensorOutRating_slot2"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Panel35
        '
        Me.Panel35.BackColor = System.Drawing.Color.Cyan
        Me.Panel35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel35.Controls.Add(Me.lblMissingCurrents_slot3)
        resources.ApplyResources(Me.Panel35, "Panel35")
        Me.Panel35.Name = "Panel35"
        '
        'lblMissingCurrents_slot3
        '
        resources.ApplyResources(Me.lblMissingCurrents_slot3, "lblMissingCurrents_slot3")
        Me.lblMissingCurrents_slot3.Name = "lblMissingCurrents_slot3"
        '
        'txtBoxSensorInRating_slot4
        '
        Me.txtBoxSensorInRating_slot4.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("txtBoxSensorInRating_slot4.AutoCompleteCustomSource")})
        Me.txtBoxSensorInRating_slot4.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxSensorInRating_slot4, "txtBoxSensorInRating_slot4")
        Me.txtBoxSensorInRating_slot4.Name = "txtBoxSensorInRating_slot4"
        '
        'Panel34
        '
        Me.Panel34.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel34.Controls.Add(Me.Label28)
        resources.ApplyResources(Me.Panel34, "Panel34")
        Me.Panel34.Name = "Panel34"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'txtBoxSensorInRating_slot2
        '
        Me.txtBoxSensorInRating_slot2.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("txtBoxSensorInRating_slot2.AutoCompleteCustomSource")})
        Me.txtBoxSensorInRating_slot2.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxSensorInRating_slot2, "txtBoxSensorInRating_slot2")
        Me.txtBoxSensorInRating_slot2.Name = "txtBoxSensorInRating_slot2"
        '
        'Panel33
        '
        Me.Panel33.BackColor = System.Drawing.Color.Cyan
        Me.Panel33.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel33.Controls.Add(Me.lblPhaseAngle_slot1)
        resources.ApplyResources(Me.Panel33, "Panel33")
        Me.Panel33.Name = "Panel33"
        '
        'lblPhaseAngle_slot1
        '
        resources.ApplyResources(Me.lblPhaseAngle_slot1, "lblPhaseAngle_slot1")
        Me.lblPhaseAngle_slot1.Name = "lblPhaseAngle_slot1"
        '
        'txtBoxSensorInRating_slot1
        '
        Me.txtBoxSensorInRating_slot1.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("txtBoxSensorInRating_slot1.AutoCompleteCustomSource")})
        Me.txtBoxSensorInRating_slot1.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxSensorInRating_slot1, "txtBoxSensorInRating_slot1")
        Me.txtBoxSensorInRating_slot1.Name = "txtBoxSensorInRating_slot1"
        '
        'Panel32
        '
        Me.Panel32.BackColor = System.Drawing.Color.Cyan
        Me.Panel32.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel32.Controls.Add(Me.lblPhaseAngle_slot2)
        resources.ApplyResources(Me.Panel32, "Panel32")
        Me.Panel32.Name = "Panel32"
        '
        'lblPhaseAngle_slot2
        '
        resources.ApplyResources(Me.lblPhaseAngle_slot2, "lblPhaseAngle_slot2")
        Me.lblPhaseAngle_slot2.Name = "lblPhaseAngle_slot2"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'Panel31
        '
        Me.Panel31.BackColor = System.Drawing.Color.Cyan
        Me.Panel31.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel31.Controls.Add(Me.lblPhaseAngle_slot4)
        resources.ApplyResources(Me.Panel31, "Panel31")
        Me.Panel31.Name = "Panel31"
        '
        'lblPhaseAngle_slot4
        '
        resources.ApplyResources(Me.lblPhaseAngle_slot4, "lblPhaseAngle_slot4")
        Me.lblPhaseAngle_slot4.Name = "lblPhaseAngle_slot4"
        '
        'lblPhaseConfig_slot3
        '
        resources.ApplyResources(Me.lblPhaseConfig_slot3, "lblPhaseConfig_slot3")
        Me.lblPhaseConfig_slot3.Name = "lblPhaseConfig_slot3"
        '
        'Panel30
        '
        Me.Panel30.BackColor = System.Drawing.Color.Cyan
        Me.Panel30.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel30.Controls.Add(Me.lblPhaseAngle_slot3)
        resources.ApplyResources(Me.Panel30, "Panel30")
        Me.Panel30.Name = "Panel30"
        '
        'lblPhaseAngle_slot3
        '
        resources.ApplyResources(Me.lblPhaseAngle_slot3, "lblPhaseAngle_slot3")
        Me.lblPhaseAngle_slot3.Name = "lblPhaseAngle_slot3"
        '
        'lblPhaseConfig_slot4
        '
        resources.ApplyResources(Me.lblPhaseConfig_slot4, "lblPhaseConfig_slot4")
        Me.lblPhaseConfig_slot4.Name = "lblPhaseConfig_slot4"
        '
        'Panel29
        '
        Me.Panel29.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel29.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel29.Controls.Add(Me.Label23)
        resources.ApplyResources(Me.Panel29, "Panel29")
        Me.Panel29.Name = "Panel29"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'lblPhaseConfig_slot2
        '
        resources.ApplyResources(Me.lblPhaseConfig_slot2, "lblPhaseConfig_slot2")
        Me.lblPhaseConfig_slot2.Name = "lblPhaseConfig_slot2"
        '
        'Panel28
        '
        Me.Panel28.BackColor = System.Drawing.Color.Cyan
        Me.Panel28.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel28.Controls.Add(Me.lblPhaseConfig_slot1)
        resources.ApplyResources(Me.Panel28, "Panel28")
        Me.Panel28.Name = "Panel28"
        '
        'lblPhaseConfig_slot1
        '
        resources.ApplyResources(Me.lblPhaseConfig_slot1, "lblPhaseConfig_slot1")
        Me.lblPhaseConfig_slot1.Name = "lblPhaseConfig_slot1"
        '
        'Panel26
        '
        Me.Panel26.BackColor = System.Drawing.Color.Cyan
        Me.Panel26.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel26.Controls.Add(Me.lblPhaseConfig_slot4)
        resources.ApplyResources(Me.Panel26, "Panel26")
        Me.Panel26.Name = "Panel26"
        '
        'Panel25
        '
        Me.Panel25.BackColor = System.Drawing.Color.Cyan
        Me.Panel25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel25.Controls.Add(Me.lblPhaseConfig_slot3)
        resources.ApplyResources(Me.Panel25, "Panel25")
        Me.Panel25.Name = "Panel25"
        '
        'Panel24
        '
        Me.Panel24.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel24.Controls.Add(Me.Label21)
        resources.ApplyResources(Me.Panel24, "Panel24")
        Me.Panel24.Name = "Panel24"
        '
        'pnlTxtBoxSensorInRating_slot1
        '
        Me.pnlTxtBoxSensorInRating_slot1.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTxtBoxSensorInRating_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorInRating_slot1.Controls.Add(Me.txtBoxSensorInRating_slot1)
        Me.pnlTxtBoxSensorInRating_slot1.Controls.Add(Me.Label8)
        resources.ApplyResources(Me.pnlTxtBoxSensorInRating_slot1, "pnlTxtBoxSensorInRating_slot1")
        Me.pnlTxtBoxSensorInRating_slot1.Name = "pnlTxtBoxSensorInRating_slot1"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'pnlTxtBoxSensorInRating_slot2
        '
        Me.pnlTxtBoxSensorInRating_slot2.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTxtBoxSensorInRating_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorInRating_slot2.Controls.Add(Me.txtBoxSensorInRating_slot2)
        Me.pnlTxtBoxSensorInRating_slot2.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.pnlTxtBoxSensorInRating_slot2, "pnlTxtBoxSensorInRating_slot2")
        Me.pnlTxtBoxSensorInRating_slot2.Name = "pnlTxtBoxSensorInRating_slot2"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'pnlTxtBoxSensorInRating_slot4
        '
        Me.pnlTxtBoxSensorInRating_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtBoxSensorInRating_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorInRating_slot4.Controls.Add(Me.txtBoxSensorInRating_slot4)
        Me.pnlTxtBoxSensorInRating_slot4.Controls.Add(Me.Label17)
        resources.ApplyResources(Me.pnlTxtBoxSensorInRating_slot4, "pnlTxtBoxSensorInRating_slot4")
        Me.pnlTxtBoxSensorInRating_slot4.Name = "pnlTxtBoxSensorInRating_slot4"
        '
        'pnlTxtBoxSensorInRating_slot3
        '
        Me.pnlTxtBoxSensorInRating_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtBoxSensorInRating_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtBoxSensorInRating_slot3.Controls.Add(Me.txtBoxSensorInRating_slot3)
        Me.pnlTxtBoxSensorInRating_slot3.Controls.Add(Me.Label16)
        resources.ApplyResources(Me.pnlTxtBoxSensorInRating_slot3, "pnlTxtBoxSensorInRating_slot3")
        Me.pnlTxtBoxSensorInRating_slot3.Name = "pnlTxtBoxSensorInRating_slot3"
        '
        'txtBoxSensorInRating_slot3
        '
        Me.txtBoxSensorInRating_slot3.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("txtBoxSensorInRating_slot3.AutoCompleteCustomSource")})
        Me.txtBoxSensorInRating_slot3.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.txtBoxSensorInRating_slot3, "txtBoxSensorInRating_slot3")
        Me.txtBoxSensorInRating_slot3.Name = "txtBoxSensorInRating_slot3"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button9, "Button9")
        Me.Button9.FlatAppearance.BorderSize = 0
        Me.Button9.Name = "Button9"
        Me.Button9.UseVisualStyleBackColor = False
        '
        'lblPhaseSequence_slot3
        '
        resources.ApplyResources(Me.lblPhaseSequence_slot3, "lblPhaseSequence_slot3")
        Me.lblPhaseSequence_slot3.Name = "lblPhaseSequence_slot3"
        '
        'lblMissingCurrents_slot4
        '
        resources.ApplyResources(Me.lblMissingCurrents_slot4, "lblMissingCurrents_slot4")
        Me.lblMissingCurrents_slot4.Name = "lblMissingCurrents_slot4"
        '
        'lblMissingCurrents_slot2
        '
        resources.ApplyResources(Me.lblMissingCurrents_slot2, "lblMissingCurrents_slot2")
        Me.lblMissingCurrents_slot2.Name = "lblMissingCurrents_slot2"
        '
        'lblPhaseSequence_slot4
        '
        resources.ApplyResources(Me.lblPhaseSequence_slot4, "lblPhaseSequence_slot4")
        Me.lblPhaseSequence_slot4.Name = "lblPhaseSequence_slot4"
        '
        'lblMissingCurrents_slot1
        '
        resources.ApplyResources(Me.lblMissingCurrents_slot1, "lblMissingCurrents_slot1")
        Me.lblMissingCurrents_slot1.Name = "lblMissingCurrents_slot1"
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'lblPhaseSequence_slot2
        '
        resources.ApplyResources(Me.lblPhaseSequence_slot2, "lblPhaseSequence_slot2")
        Me.lblPhaseSequence_slot2.Name = "lblPhaseSequence_slot2"
        '
        'Panel27
        '
        Me.Panel27.BackColor = System.Drawing.Color.Cyan
        Me.Panel27.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel27.Controls.Add(Me.lblPhaseConfig_slot2)
        resources.ApplyResources(Me.Panel27, "Panel27")
        Me.Panel27.Name = "Panel27"
        '
        'lblPhaseSequence_slot1
        '
        resources.ApplyResources(Me.lblPhaseSequence_slot1, "lblPhaseSequence_slot1")
        Me.lblPhaseSequence_slot1.Name = "lblPhaseSequence_slot1"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'Button10
        '
        Me.Button10.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button10, "Button10")
        Me.Button10.FlatAppearance.BorderSize = 0
        Me.Button10.Name = "Button10"
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button8, "Button8")
        Me.Button8.FlatAppearance.BorderSize = 0
        Me.Button8.Name = "Button8"
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button5, "Button5")
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.Name = "Button5"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button7, "Button7")
        Me.Button7.FlatAppearance.BorderSize = 0
        Me.Button7.Name = "Button7"
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button6, "Button6")
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.Name = "Button6"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.Name = "Button4"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.ActiveCaption
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.Name = "Button3"
        Me.Button3.UseVisualStyleBackColor = False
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
        'Panel44
        '
        Me.Panel44.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel44.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel44.Controls.Add(Me.Label38)
        resources.ApplyResources(Me.Panel44, "Panel44")
        Me.Panel44.Name = "Panel44"
        '
        'Panel43
        '
        Me.Panel43.BackColor = System.Drawing.Color.Cyan
        Me.Panel43.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel43.Controls.Add(Me.lblPhaseSequence_slot1)
        resources.ApplyResources(Me.Panel43, "Panel43")
        Me.Panel43.Name = "Panel43"
        '
        'Panel42
        '
        Me.Panel42.BackColor = System.Drawing.Color.Cyan
        Me.Panel42.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel42.Controls.Add(Me.lblPhaseSequence_slot2)
        resources.ApplyResources(Me.Panel42, "Panel42")
        Me.Panel42.Name = "Panel42"
        '
        'Panel41
        '
        Me.Panel41.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel41.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel41.Controls.Add(Me.Label35)
        resources.ApplyResources(Me.Panel41, "Panel41")
        Me.Panel41.Name = "Panel41"
        '
        'Panel40
        '
        Me.Panel40.BackColor = System.Drawing.Color.Cyan
        Me.Panel40.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel40.Controls.Add(Me.lblMissingCurrents_slot1)
        resources.ApplyResources(Me.Panel40, "Panel40")
        Me.Panel40.Name = "Panel40"
        '
        'Panel39
        '
        Me.Panel39.BackColor = System.Drawing.Color.Cyan
        Me.Panel39.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel39.Controls.Add(Me.lblPhaseSequence_slot4)
        resources.ApplyResources(Me.Panel39, "Panel39")
        Me.Panel39.Name = "Panel39"
        '
        'Panel38
        '
        Me.Panel38.BackColor = System.Drawing.Color.Cyan
        Me.Panel38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel38.Controls.Add(Me.lblMissingCurrents_slot2)
        resources.ApplyResources(Me.Panel38, "Panel38")
        Me.Panel38.Name = "Panel38"
        '
        'Panel37
        '
        Me.Panel37.BackColor = System.Drawing.Color.Cyan
        Me.Panel37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel37.Controls.Add(Me.lblMissingCurrents_slot4)
        resources.ApplyResources(Me.Panel37, "Panel37")
        Me.Panel37.Name = "Panel37"
        '
        'Panel36
        '
        Me.Panel36.BackColor = System.Drawing.Color.Cyan
        Me.Panel36.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel36.Controls.Add(Me.lblPhaseSequence_slot3)
        resources.ApplyResources(Me.Panel36, "Panel36")
        Me.Panel36.Name = "Panel36"
        '
        'Button19
        '
        Me.Button19.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Button19, "Button19")
        Me.Button19.Name = "Button19"
        Me.Button19.UseVisualStyleBackColor = False
        '
        'pnlTrio_title
        '
        Me.pnlTrio_title.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlTrio_title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTrio_title.Controls.Add(Me.lblTrio)
        resources.ApplyResources(Me.pnlTrio_title, "pnlTrio_title")
        Me.pnlTrio_title.Name = "pnlTrio_title"
        '
        'lblTrio
        '
        resources.ApplyResources(Me.lblTrio, "lblTrio")
        Me.lblTrio.Name = "lblTrio"
        '
        'pnlTrio_slot1
        '
        Me.pnlTrio_slot1.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlTrio_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.pnlTrio_slot1, "pnlTrio_slot1")
        Me.pnlTrio_slot1.Name = "pnlTrio_slot1"
        '
        'pnlTrio_slot2
        '
        Me.pnlTrio_slot2.BackColor = System.Drawing.Color.Cyan
        Me.pnlTrio_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTrio_slot2.Controls.Add(Me.lblTrio_slot2)
        resources.ApplyResources(Me.pnlTrio_slot2, "pnlTrio_slot2")
        Me.pnlTrio_slot2.Name = "pnlTrio_slot2"
        '
        'lblTrio_slot2
        '
        resources.ApplyResources(Me.lblTrio_slot2, "lblTrio_slot2")
        Me.lblTrio_slot2.Name = "lblTrio_slot2"
        '
        'pnlTrio_slot3
        '
        Me.pnlTrio_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlTrio_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTrio_slot3.Controls.Add(Me.lblTrio_slot3)
        resources.ApplyResources(Me.pnlTrio_slot3, "pnlTrio_slot3")
        Me.pnlTrio_slot3.Name = "pnlTrio_slot3"
        '
        'lblTrio_slot3
        '
        resources.ApplyResources(Me.lblTrio_slot3, "lblTrio_slot3")
        Me.lblTrio_slot3.Name = "lblTrio_slot3"
        '
        'pnlTrio_slot4
        '
        Me.pnlTrio_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlTrio_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTrio_slot4.Controls.Add(Me.lblTrio_slot4)
        resources.ApplyResources(Me.pnlTrio_slot4, "pnlTrio_slot4")
        Me.pnlTrio_slot4.Name = "pnlTrio_slot4"
        '
        'lblTrio_slot4
        '
        resources.ApplyResources(Me.lblTrio_slot4, "lblTrio_slot4")
        Me.lblTrio_slot4.Name = "lblTrio_slot4"
        '
        'FormEAC_SCMConfiguration
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlTrio_title)
        Me.Controls.Add(Me.pnlTrio_slot1)
        Me.Controls.Add(Me.pnlTrio_slot2)
        Me.Controls.Add(Me.pnlTrio_slot3)
        Me.Controls.Add(Me.pnlTrio_slot4)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.Panel9)
        Me.Controls.Add(Me.pnlSCMDesc_slot4)
        Me.Controls.Add(Me.pnlSCMDesc_slot2)
        Me.Controls.Add(Me.pnlSCMDesc_slot1)
        Me.Controls.Add(Me.pnlHeader_slot2)
        Me.Controls.Add(Me.pnlHeader_slot1)
        Me.Controls.Add(Me.pnlHeader_scmSelection)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.Panel19)
        Me.Controls.Add(Me.pnlSCMType_title)
        Me.Controls.Add(Me.Panel17)
        Me.Controls.Add(Me.Panel15)
        Me.Controls.Add(Me.Panel14)
        Me.Controls.Add(Me.Panel16)
        Me.Controls.Add(Me.pnlTxtBoxSensorOutRating_slot1)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.pnlHeader_slot3)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.pnlSCMDesc_slot3)
        Me.Controls.Add(Me.pnlHeader_slot4)
        Me.Controls.Add(Me.pnlSCMDescription_title)
        Me.Controls.Add(Me.Panel18)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.pnlComboSCMConfig_slot1)
        Me.Controls.Add(Me.pnlComboSCMConfig_slot3)
        Me.Controls.Add(Me.pnlTxtBoxSensorOutRating_slot4)
        Me.Controls.Add(Me.pnlTxtBoxSensorOutRating_slot3)
        Me.Controls.Add(Me.pnlComboSCMConfig_slot2)
        Me.Controls.Add(Me.pnlComboSCMConfig_slot4)
        Me.Controls.Add(Me.pnlTxtBoxSensorOutRating_slot2)
        Me.Controls.Add(Me.Panel35)
        Me.Controls.Add(Me.Panel34)
        Me.Controls.Add(Me.Panel33)
        Me.Controls.Add(Me.Panel32)
        Me.Controls.Add(Me.Panel31)
        Me.Controls.Add(Me.Panel30)
        Me.Controls.Add(Me.Panel29)
        Me.Controls.Add(Me.Panel28)
        Me.Controls.Add(Me.Panel26)
        Me.Controls.Add(Me.Panel25)
        Me.Controls.Add(Me.Panel24)
        Me.Controls.Add(Me.pnlTxtBoxSensorInRating_slot1)
        Me.Controls.Add(Me.pnlTxtBoxSensorInRating_slot2)
        Me.Controls.Add(Me.pnlTxtBoxSensorInRating_slot4)
        Me.Controls.Add(Me.pnlTxtBoxSensorInRating_slot3)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Panel27)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Panel44)
        Me.Controls.Add(Me.Panel43)
        Me.Controls.Add(Me.Panel42)
        Me.Controls.Add(Me.Panel41)
        Me.Controls.Add(Me.Panel40)
        Me.Controls.Add(Me.Panel39)
        Me.Controls.Add(Me.Panel38)
        Me.Controls.Add(Me.Panel37)
        Me.Controls.Add(Me.Panel36)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEAC_SCMConfiguration"
        Me.ShowInTaskbar = False
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.pnlSCMDesc_slot4.ResumeLayout(False)
        Me.pnlSCMDesc_slot4.PerformLayout()
        Me.pnlSCMDesc_slot2.ResumeLayout(False)
        Me.pnlSCMDesc_slot2.PerformLayout()
        Me.pnlSCMDesc_slot1.ResumeLayout(False)
        Me.pnlSCMDesc_slot1.PerformLayout()
        Me.pnlHeader_slot2.ResumeLayout(False)
        Me.pnlHeader_slot2.PerformLayout()
        Me.pnlHeader_slot1.ResumeLayout(False)
        Me.pnlHeader_slot1.PerformLayout()
        Me.pnlHeader_scmSelection.ResumeLayout(False)
        Me.pnlHeader_scmSelection.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.pnlSCMType_title.ResumeLayout(False)
        Me.pnlSCMType_title.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.pnlTxtBoxSensorOutRating_slot1.ResumeLayout(False)
        Me.pnlTxtBoxSensorOutRating_slot1.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.pnlHeader_slot3.ResumeLayout(False)
        Me.pnlHeader_slot3.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.pnlSCMDesc_slot3.ResumeLayout(False)
        Me.pnlSCMDesc_slot3.PerformLayout()
        Me.pnlHeader_slot4.ResumeLayout(False)
        Me.pnlHeader_slot4.PerformLayout()
        Me.pnlSCMDescription_title.ResumeLayout(False)
        Me.pnlSCMDescription_title.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.pnlComboSCMConfig_slot1.ResumeLayout(False)
        Me.pnlComboSCMConfig_slot1.PerformLayout()
        Me.pnlComboSCMConfig_slot3.ResumeLayout(False)
        Me.pnlComboSCMConfig_slot3.PerformLayout()
        Me.pnlTxtBoxSensorOutRating_slot4.ResumeLayout(False)
        Me.pnlTxtBoxSensorOutRating_slot4.PerformLayout()
        Me.pnlTxtBoxSensorOutRating_slot3.ResumeLayout(False)
        Me.pnlTxtBoxSensorOutRating_slot3.PerformLayout()
        Me.pnlComboSCMConfig_slot2.ResumeLayout(False)
        Me.pnlComboSCMConfig_slot2.PerformLayout()
        Me.pnlComboSCMConfig_slot4.ResumeLayout(False)
        Me.pnlComboSCMConfig_slot4.PerformLayout()
        Me.pnlTxtBoxSensorOutRating_slot2.ResumeLayout(False)
        Me.pnlTxtBoxSensorOutRating_slot2.PerformLayout()
        Me.Panel35.ResumeLayout(False)
        Me.Panel35.PerformLayout()
        Me.Panel34.ResumeLayout(False)
        Me.Panel34.PerformLayout()
        Me.Panel33.ResumeLayout(False)
        Me.Panel33.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.Panel32.PerformLayout()
        Me.Panel31.ResumeLayout(False)
        Me.Panel31.PerformLayout()
        Me.Panel30.ResumeLayout(False)
        Me.Panel30.PerformLayout()
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel26.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.pnlTxtBoxSensorInRating_slot1.ResumeLayout(False)
        Me.pnlTxtBoxSensorInRating_slot1.PerformLayout()
        Me.pnlTxtBoxSensorInRating_slot2.ResumeLayout(False)
        Me.pnlTxtBoxSensorInRating_slot2.PerformLayout()
        Me.pnlTxtBoxSensorInRating_slot4.ResumeLayout(False)
        Me.pnlTxtBoxSensorInRating_slot4.PerformLayout()
        Me.pnlTxtBoxSensorInRating_slot3.ResumeLayout(False)
        Me.pnlTxtBoxSensorInRating_slot3.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.Panel44.ResumeLayout(False)
        Me.Panel44.PerformLayout()
        Me.Panel43.ResumeLayout(False)
        Me.Panel43.PerformLayout()
        Me.Panel42.ResumeLayout(False)
        Me.Panel42.PerformLayout()
        Me.Panel41.ResumeLayout(False)
        Me.Panel41.PerformLayout()
        Me.Panel40.ResumeLayout(False)
        Me.Panel40.PerformLayout()
        Me.Panel39.ResumeLayout(False)
        Me.Panel39.PerformLayout()
        Me.Panel38.ResumeLayout(False)
        Me.Panel38.PerformLayout()
        Me.Panel37.ResumeLayout(False)
        Me.Panel37.PerformLayout()
        Me.Panel36.ResumeLayout(False)
        Me.Panel36.PerformLayout()
        Me.pnlTrio_title.ResumeLayout(False)
        Me.pnlTrio_slot2.ResumeLayout(False)
        Me.pnlTrio_slot3.ResumeLayout(False)
        Me.pnlTrio_slot4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
