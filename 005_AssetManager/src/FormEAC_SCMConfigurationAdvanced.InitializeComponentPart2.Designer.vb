Imports belmemex.util

Partial Class FormEAC_SCMConfigurationAdvanced
    Inherits BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()

        ' 
        ' pnlTxtBoxSensorOutRating_slot1
        ' 
        pnlTxtBoxSensorOutRating_slot1.BorderStyle = BorderStyle.FixedSingle
        pnlTxtBoxSensorOutRating_slot1.Controls.Add(txtBoxSensorOutRating_slot1)
        pnlTxtBoxSensorOutRating_slot1.Controls.Add(Label37)
        pnlTxtBoxSensorOutRating_slot1.Location = New Point(245, 231)
        pnlTxtBoxSensorOutRating_slot1.Name = "pnlTxtBoxSensorOutRating_slot1"
        pnlTxtBoxSensorOutRating_slot1.Size = New Size(118, 32)
        pnlTxtBoxSensorOutRating_slot1.TabIndex = 162
        ' 
        ' txtBoxSensorOutRating_slot1
        ' 
        txtBoxSensorOutRating_slot1.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        txtBoxSensorOutRating_slot1.BorderStyle = BorderStyle.None
        txtBoxSensorOutRating_slot1.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtBoxSensorOutRating_slot1.Location = New Point(9, 10)
        txtBoxSensorOutRating_slot1.Name = "txtBoxSensorOutRating_slot1"
        txtBoxSensorOutRating_slot1.Size = New Size(105, 14)
        txtBoxSensorOutRating_slot1.TabIndex = 0
        txtBoxSensorOutRating_slot1.TabStop = False
        ' 
        ' Label37
        ' 
        Label37.AutoSize = True
        Label37.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label37.Location = New Point(33, 10)
        Label37.Name = "Label37"
        Label37.Size = New Size(27, 13)
        Label37.TabIndex = 11
        Label37.Text = "N/A"
        ' 
        ' Panel8
        ' 
        Panel8.BackColor = Color.Cyan
        Panel8.BorderStyle = BorderStyle.FixedSingle
        Panel8.Controls.Add(lblSCMType_slot2)
        Panel8.Location = New Point(362, 139)
        Panel8.Name = "Panel8"
        Panel8.Size = New Size(118, 32)
        Panel8.TabIndex = 168
        ' 
        ' lblSCMType_slot2
        ' 
        lblSCMType_slot2.AutoSize = True
        lblSCMType_slot2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblSCMType_slot2.Location = New Point(5, 10)
        lblSCMType_slot2.Name = "lblSCMType_slot2"
        lblSCMType_slot2.Size = New Size(43, 13)
        lblSCMType_slot2.TabIndex = 8
        lblSCMType_slot2.Text = "333 mV"
        ' 
        ' Panel6
        ' 
        Panel6.BackColor = Color.Cyan
        Panel6.BorderStyle = BorderStyle.FixedSingle
        Panel6.Controls.Add(lblSCMDesc_slot3)
        Panel6.Location = New Point(479, 108)
        Panel6.Name = "Panel6"
        Panel6.Size = New Size(118, 32)
        Panel6.TabIndex = 165
        ' 
        ' lblSCMType_slot3
        ' 
        lblSCMType_slot3.AutoSize = True
        lblSCMType_slot3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblSCMType_slot3.Location = New Point(6, 8)
        lblSCMType_slot3.Name = "lblSCMType_slot3"
        lblSCMType_slot3.Size = New Size(27, 13)
        lblSCMType_slot3.TabIndex = 9
        lblSCMType_slot3.Text = "N/A"
        ' 
        ' pnlSCMDesc_slot3
        ' 
        pnlSCMDesc_slot3.BackColor = Color.Cyan
        pnlSCMDesc_slot3.BorderStyle = BorderStyle.FixedSingle
        pnlSCMDesc_slot3.Controls.Add(lblSCMType_slot3)
        pnlSCMDesc_slot3.Location = New Point(479, 139)
        pnlSCMDesc_slot3.Name = "pnlSCMDesc_slot3"
        pnlSCMDesc_slot3.Size = New Size(118, 32)
        pnlSCMDesc_slot3.TabIndex = 157
        ' 
        ' Label20
        ' 
        Label20.AutoSize = True
        Label20.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label20.Location = New Point(13, 10)
        Label20.Name = "Label20"
        Label20.Size = New Size(27, 13)
        Label20.TabIndex = 8
        Label20.Text = "N/A"
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label13.Location = New Point(3, 17)
        Label13.Name = "Label13"
        Label13.Size = New Size(146, 12)
        Label13.TabIndex = 23
        Label13.Text = "(Units for PTs, CTs, Sensors, etc.)"
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label14.Location = New Point(3, 0)
        Label14.Name = "Label14"
        Label14.Size = New Size(152, 18)
        Label14.TabIndex = 4
        Label14.Text = "Sensor Input Units:"
        ' 
        ' lblSensorIn_slot1
        ' 
        lblSensorIn_slot1.AutoSize = True
        lblSensorIn_slot1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblSensorIn_slot1.Location = New Point(8, 10)
        lblSensorIn_slot1.Name = "lblSensorIn_slot1"
        lblSensorIn_slot1.Size = New Size(14, 13)
        lblSensorIn_slot1.TabIndex = 7
        lblSensorIn_slot1.Text = "V"
        ' 
        ' lblSensorIn_slot2
        ' 
        lblSensorIn_slot2.AutoSize = True
        lblSensorIn_slot2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblSensorIn_slot2.Location = New Point(5, 10)
        lblSensorIn_slot2.Name = "lblSensorIn_slot2"
        lblSensorIn_slot2.Size = New Size(14, 13)
        lblSensorIn_slot2.TabIndex = 6
        lblSensorIn_slot2.Text = "A"
        ' 
        ' lblSensorIn_slot4
        ' 
        lblSensorIn_slot4.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblSensorIn_slot4.AutoSize = True
        lblSensorIn_slot4.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblSensorIn_slot4.Location = New Point(12, 10)
        lblSensorIn_slot4.Name = "lblSensorIn_slot4"
        lblSensorIn_slot4.Size = New Size(27, 13)
        lblSensorIn_slot4.TabIndex = 8
        lblSensorIn_slot4.Text = "N/A"
        ' 
        ' lblSensorIn_slot3
        ' 
        lblSensorIn_slot3.AutoSize = True
        lblSensorIn_slot3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblSensorIn_slot3.Location = New Point(12, 10)
        lblSensorIn_slot3.Name = "lblSensorIn_slot3"
        lblSensorIn_slot3.Size = New Size(27, 13)
        lblSensorIn_slot3.TabIndex = 7
        lblSensorIn_slot3.Text = "N/A"
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label9.Location = New Point(3, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(175, 18)
        Label9.TabIndex = 4
        Label9.Text = "Sensor Output Rating:"
        ' 
        ' txtBoxSensorInRating_slot2
        ' 
        txtBoxSensorInRating_slot2.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        txtBoxSensorInRating_slot2.BorderStyle = BorderStyle.None
        txtBoxSensorInRating_slot2.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtBoxSensorInRating_slot2.Location = New Point(6, 8)
        txtBoxSensorInRating_slot2.Name = "txtBoxSensorInRating_slot2"
        txtBoxSensorInRating_slot2.Size = New Size(105, 14)
        txtBoxSensorInRating_slot2.TabIndex = 1
        ' 
        ' Label17
        ' 
        Label17.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Label17.AutoSize = True
        Label17.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label17.Location = New Point(12, 10)
        Label17.Name = "Label17"
        Label17.Size = New Size(27, 13)
        Label17.TabIndex = 8
        Label17.Text = "N/A"
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label10.Location = New Point(3, 17)
        Label10.Name = "Label10"
        Label10.Size = New Size(114, 12)
        Label10.TabIndex = 23
        Label10.Text = "(Units match SCM Config)"
        ' 
        ' pnlComboPhaseAngle_slot3
        ' 
        pnlComboPhaseAngle_slot3.BackColor = Color.Cyan
        pnlComboPhaseAngle_slot3.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseAngle_slot3.Controls.Add(comboPhaseAngle_slot3)
        pnlComboPhaseAngle_slot3.Controls.Add(Label24)
        pnlComboPhaseAngle_slot3.Location = New Point(479, 386)
        pnlComboPhaseAngle_slot3.Name = "pnlComboPhaseAngle_slot3"
        pnlComboPhaseAngle_slot3.Size = New Size(118, 32)
        pnlComboPhaseAngle_slot3.TabIndex = 190
        ' 
        ' comboPhaseAngle_slot3
        ' 
        comboPhaseAngle_slot3.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseAngle_slot3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseAngle_slot3.FormattingEnabled = True
        comboPhaseAngle_slot3.Location = New Point(6, 5)
        comboPhaseAngle_slot3.Name = "comboPhaseAngle_slot3"
        comboPhaseAngle_slot3.Size = New Size(105, 21)
        comboPhaseAngle_slot3.TabIndex = 11
        ' 
        ' Label24
        ' 
        Label24.AutoSize = True
        Label24.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label24.Location = New Point(12, 11)
        Label24.Name = "Label24"
        Label24.Size = New Size(27, 13)
        Label24.TabIndex = 9
        Label24.Text = "N/A"
        ' 
        ' pnlComboMissingCurrent_slot4
        ' 
        pnlComboMissingCurrent_slot4.BackColor = Color.Cyan
        pnlComboMissingCurrent_slot4.BorderStyle = BorderStyle.FixedSingle
        pnlComboMissingCurrent_slot4.Controls.Add(comboMissingCurrent_slot4)
        pnlComboMissingCurrent_slot4.Controls.Add(Label31)
        pnlComboMissingCurrent_slot4.Location = New Point(596, 447)
        pnlComboMissingCurrent_slot4.Name = "pnlComboMissingCurrent_slot4"
        pnlComboMissingCurrent_slot4.Size = New Size(118, 32)
        pnlComboMissingCurrent_slot4.TabIndex = 204
        ' 
        ' comboMissingCurrent_slot4
        ' 
        comboMissingCurrent_slot4.AutoCompleteMode = AutoCompleteMode.Suggest
        comboMissingCurrent_slot4.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboMissingCurrent_slot4.FormattingEnabled = True
        comboMissingCurrent_slot4.Location = New Point(3, 6)
        comboMissingCurrent_slot4.Name = "comboMissingCurrent_slot4"
        comboMissingCurrent_slot4.Size = New Size(105, 21)
        comboMissingCurrent_slot4.TabIndex = 13
        ' 
        ' Label31
        ' 
        Label31.AutoSize = True
        Label31.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label31.Location = New Point(12, 10)
        Label31.Name = "Label31"
        Label31.Size = New Size(27, 13)
        Label31.TabIndex = 10
        Label31.Text = "N/A"
        ' 
        ' comboPhaseConfig_slot1
        ' 
        comboPhaseConfig_slot1.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseConfig_slot1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseConfig_slot1.FormattingEnabled = True
        comboPhaseConfig_slot1.Location = New Point(3, 6)
        comboPhaseConfig_slot1.Name = "comboPhaseConfig_slot1"
        comboPhaseConfig_slot1.Size = New Size(105, 21)
        comboPhaseConfig_slot1.TabIndex = 1
        ' 
        ' pnlComboMissingCurrent_slot1
        ' 
        pnlComboMissingCurrent_slot1.BackColor = Color.Cyan
        pnlComboMissingCurrent_slot1.BorderStyle = BorderStyle.FixedSingle
        pnlComboMissingCurrent_slot1.Controls.Add(comboMissingCurrent_slot1)
        pnlComboMissingCurrent_slot1.Controls.Add(Label34)
        pnlComboMissingCurrent_slot1.Location = New Point(245, 447)
        pnlComboMissingCurrent_slot1.Name = "pnlComboMissingCurrent_slot1"
        pnlComboMissingCurrent_slot1.Size = New Size(118, 32)
        pnlComboMissingCurrent_slot1.TabIndex = 202
        ' 
        ' comboMissingCurrent_slot1
        ' 
        comboMissingCurrent_slot1.AutoCompleteMode = AutoCompleteMode.Suggest
        comboMissingCurrent_slot1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboMissingCurrent_slot1.FormattingEnabled = True
        comboMissingCurrent_slot1.Location = New Point(5, 6)
        comboMissingCurrent_slot1.Name = "comboMissingCurrent_slot1"
        comboMissingCurrent_slot1.Size = New Size(105, 21)
        comboMissingCurrent_slot1.TabIndex = 11
        ' 
        ' Label34
        ' 
        Label34.AutoSize = True
        Label34.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label34.Location = New Point(35, 10)
        Label34.Name = "Label34"
        Label34.Size = New Size(27, 13)
        Label34.TabIndex = 7
        Label34.Text = "N/A"
        ' 
        ' Label21
        ' 
        Label21.AutoSize = True
        Label21.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label21.Location = New Point(3, 6)
        Label21.Name = "Label21"
        Label21.Size = New Size(161, 18)
        Label21.TabIndex = 4
        Label21.Text = "Sensor Input Rating:"
        ' 
        ' pnlComboPhaseSeq_slot3
        ' 
        pnlComboPhaseSeq_slot3.BackColor = Color.Cyan
        pnlComboPhaseSeq_slot3.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseSeq_slot3.Controls.Add(comboPhaseSeq_slot3)
        pnlComboPhaseSeq_slot3.Controls.Add(Label30)
        pnlComboPhaseSeq_slot3.Location = New Point(479, 417)
        pnlComboPhaseSeq_slot3.Name = "pnlComboPhaseSeq_slot3"
        pnlComboPhaseSeq_slot3.Size = New Size(118, 32)
        pnlComboPhaseSeq_slot3.TabIndex = 198
        ' 
        ' comboPhaseSeq_slot3
        ' 
        comboPhaseSeq_slot3.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseSeq_slot3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseSeq_slot3.FormattingEnabled = True
        comboPhaseSeq_slot3.Location = New Point(5, 5)
        comboPhaseSeq_slot3.Name = "comboPhaseSeq_slot3"
        comboPhaseSeq_slot3.Size = New Size(105, 21)
        comboPhaseSeq_slot3.TabIndex = 9
        ' 
        ' Label30
        ' 
        Label30.AutoSize = True
        Label30.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label30.Location = New Point(12, 11)
        Label30.Name = "Label30"
        Label30.Size = New Size(27, 13)
        Label30.TabIndex = 9
        Label30.Text = "N/A"
        ' 
        ' pnlComboPhaseAngle_slot4
        ' 
        pnlComboPhaseAngle_slot4.BackColor = Color.Cyan
        pnlComboPhaseAngle_slot4.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseAngle_slot4.Controls.Add(comboPhaseAngle_slot4)
        pnlComboPhaseAngle_slot4.Controls.Add(Label25)
        pnlComboPhaseAngle_slot4.Location = New Point(596, 386)
        pnlComboPhaseAngle_slot4.Name = "pnlComboPhaseAngle_slot4"
        pnlComboPhaseAngle_slot4.Size = New Size(118, 32)
        pnlComboPhaseAngle_slot4.TabIndex = 192
        ' 
        ' comboPhaseAngle_slot4
        ' 
        comboPhaseAngle_slot4.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseAngle_slot4.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseAngle_slot4.FormattingEnabled = True
        comboPhaseAngle_slot4.Location = New Point(3, 7)
        comboPhaseAngle_slot4.Name = "comboPhaseAngle_slot4"
        comboPhaseAngle_slot4.Size = New Size(105, 21)
        comboPhaseAngle_slot4.TabIndex = 12
        ' 
        ' Label25
        ' 
        Label25.AutoSize = True
        Label25.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label25.Location = New Point(12, 10)
        Label25.Name = "Label25"
        Label25.Size = New Size(27, 13)
        Label25.TabIndex = 10
        Label25.Text = "N/A"
        ' 
        ' pnlComboPhaseConfig_slot3
        ' 
        pnlComboPhaseConfig_slot3.BackColor = Color.Cyan
        pnlComboPhaseConfig_slot3.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseConfig_slot3.Controls.Add(comboPhaseConfig_slot3)
        pnlComboPhaseConfig_slot3.Controls.Add(Label18)
        pnlComboPhaseConfig_slot3.Location = New Point(479, 355)
        pnlComboPhaseConfig_slot3.Name = "pnlComboPhaseConfig_slot3"
        pnlComboPhaseConfig_slot3.Size = New Size(118, 32)
        pnlComboPhaseConfig_slot3.TabIndex = 177
        ' 
        ' comboPhaseConfig_slot3
        ' 
        comboPhaseConfig_slot3.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseConfig_slot3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseConfig_slot3.FormattingEnabled = True
        comboPhaseConfig_slot3.Location = New Point(5, 6)
        comboPhaseConfig_slot3.Name = "comboPhaseConfig_slot3"
        comboPhaseConfig_slot3.Size = New Size(105, 21)
        comboPhaseConfig_slot3.TabIndex = 11
        ' 
        ' pnlTxtBoxSensorInRating_slot3
        ' 
        pnlTxtBoxSensorInRating_slot3.BackColor = Color.Cyan
        pnlTxtBoxSensorInRating_slot3.BorderStyle = BorderStyle.FixedSingle
        pnlTxtBoxSensorInRating_slot3.Controls.Add(txtBoxSensorInRating_slot3)
        pnlTxtBoxSensorInRating_slot3.Controls.Add(Label16)
        pnlTxtBoxSensorInRating_slot3.Location = New Point(479, 262)
        pnlTxtBoxSensorInRating_slot3.Name = "pnlTxtBoxSensorInRating_slot3"
        pnlTxtBoxSensorInRating_slot3.Size = New Size(118, 32)
        pnlTxtBoxSensorInRating_slot3.TabIndex = 191
        ' 
        ' txtBoxSensorInRating_slot3
        ' 
        txtBoxSensorInRating_slot3.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        txtBoxSensorInRating_slot3.BorderStyle = BorderStyle.None
        txtBoxSensorInRating_slot3.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtBoxSensorInRating_slot3.Location = New Point(9, 10)
        txtBoxSensorInRating_slot3.Name = "txtBoxSensorInRating_slot3"
        txtBoxSensorInRating_slot3.Size = New Size(105, 14)
        txtBoxSensorInRating_slot3.TabIndex = 8
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label16.Location = New Point(12, 10)
        Label16.Name = "Label16"
        Label16.Size = New Size(27, 13)
        Label16.TabIndex = 7
        Label16.Text = "N/A"
        ' 
        ' pnlComboPhaseConfig_slot4
        ' 
        pnlComboPhaseConfig_slot4.BackColor = Color.Cyan
        pnlComboPhaseConfig_slot4.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseConfig_slot4.Controls.Add(comboPhaseConfig_slot4)
        pnlComboPhaseConfig_slot4.Controls.Add(Label19)
        pnlComboPhaseConfig_slot4.Location = New Point(596, 355)
        pnlComboPhaseConfig_slot4.Name = "pnlComboPhaseConfig_slot4"
        pnlComboPhaseConfig_slot4.Size = New Size(118, 32)
        pnlComboPhaseConfig_slot4.TabIndex = 181
        ' 
        ' comboPhaseConfig_slot4
        ' 
        comboPhaseConfig_slot4.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseConfig_slot4.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseConfig_slot4.FormattingEnabled = True
        comboPhaseConfig_slot4.Location = New Point(3, 7)
        comboPhaseConfig_slot4.Name = "comboPhaseConfig_slot4"
        comboPhaseConfig_slot4.Size = New Size(105, 21)
        comboPhaseConfig_slot4.TabIndex = 12
        ' 
        ' Panel41
        ' 
        Panel41.BackColor = Color.FromArgb(CByte(253), CByte(219), CByte(160))
        Panel41.BorderStyle = BorderStyle.FixedSingle
        Panel41.Controls.Add(Label35)
        Panel41.Location = New Point(27, 447)
        Panel41.Name = "Panel41"
        Panel41.Size = New Size(218, 32)
        Panel41.TabIndex = 201
        ' 
        ' Label35
        ' 
        Label35.AutoSize = True
        Label35.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label35.Location = New Point(3, 6)
        Label35.Name = "Label35"
        Label35.Size = New Size(141, 18)
        Label35.TabIndex = 4
        Label35.Text = "Missing Currents:"
        ' 
        ' pnlComboMissingCurrent_slot2
        ' 
        pnlComboMissingCurrent_slot2.BackColor = SystemColors.Window
        pnlComboMissingCurrent_slot2.BorderStyle = BorderStyle.FixedSingle
        pnlComboMissingCurrent_slot2.Controls.Add(comboMissingCurrent_slot2)
        pnlComboMissingCurrent_slot2.Controls.Add(Label72)
        pnlComboMissingCurrent_slot2.Location = New Point(362, 447)
        pnlComboMissingCurrent_slot2.Name = "pnlComboMissingCurrent_slot2"
        pnlComboMissingCurrent_slot2.Size = New Size(118, 32)
        pnlComboMissingCurrent_slot2.TabIndex = 205
        ' 
        ' comboMissingCurrent_slot2
        ' 
        comboMissingCurrent_slot2.AutoCompleteMode = AutoCompleteMode.Suggest
        comboMissingCurrent_slot2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboMissingCurrent_slot2.FormattingEnabled = True
        comboMissingCurrent_slot2.Location = New Point(3, 6)
        comboMissingCurrent_slot2.Name = "comboMissingCurrent_slot2"
        comboMissingCurrent_slot2.Size = New Size(105, 21)
        comboMissingCurrent_slot2.TabIndex = 3
        ' 
        ' Label72
        ' 
        Label72.AutoSize = True
        Label72.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label72.Location = New Point(13, 10)
        Label72.Name = "Label72"
        Label72.Size = New Size(27, 13)
        Label72.TabIndex = 9
        Label72.Text = "N/A"
        ' 
        ' pnlComboPhaseSeq_slot4
        ' 
        pnlComboPhaseSeq_slot4.BackColor = Color.Cyan
        pnlComboPhaseSeq_slot4.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseSeq_slot4.Controls.Add(comboPhaseSeq_slot4)
        pnlComboPhaseSeq_slot4.Controls.Add(Label33)
        pnlComboPhaseSeq_slot4.Location = New Point(596, 417)
        pnlComboPhaseSeq_slot4.Name = "pnlComboPhaseSeq_slot4"
        pnlComboPhaseSeq_slot4.Size = New Size(118, 32)
        pnlComboPhaseSeq_slot4.TabIndex = 199
        ' 
        ' comboPhaseSeq_slot4
        ' 
        comboPhaseSeq_slot4.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseSeq_slot4.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseSeq_slot4.FormattingEnabled = True
        comboPhaseSeq_slot4.Location = New Point(3, 5)
        comboPhaseSeq_slot4.Name = "comboPhaseSeq_slot4"
        comboPhaseSeq_slot4.Size = New Size(105, 21)
        comboPhaseSeq_slot4.TabIndex = 10
        ' 
        ' Label33
        ' 
        Label33.AutoSize = True
        Label33.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label33.Location = New Point(12, 10)
        Label33.Name = "Label33"
        Label33.Size = New Size(27, 13)
        Label33.TabIndex = 10
        Label33.Text = "N/A"
        ' 
        ' pnlComboPhaseAngle_slot2
        ' 
        pnlComboPhaseAngle_slot2.BackColor = Color.Cyan
        pnlComboPhaseAngle_slot2.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseAngle_slot2.Controls.Add(comboPhaseAngle_slot2)
        pnlComboPhaseAngle_slot2.Controls.Add(Label26)
        pnlComboPhaseAngle_slot2.Location = New Point(362, 386)
        pnlComboPhaseAngle_slot2.Name = "pnlComboPhaseAngle_slot2"
        pnlComboPhaseAngle_slot2.Size = New Size(118, 32)
        pnlComboPhaseAngle_slot2.TabIndex = 195
        ' 
        ' comboPhaseAngle_slot2
        ' 
        comboPhaseAngle_slot2.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseAngle_slot2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseAngle_slot2.FormattingEnabled = True
        comboPhaseAngle_slot2.Location = New Point(3, 5)
        comboPhaseAngle_slot2.Name = "comboPhaseAngle_slot2"
        comboPhaseAngle_slot2.Size = New Size(105, 21)
        comboPhaseAngle_slot2.TabIndex = 10
        ' 
        ' Label26
        ' 
        Label26.AutoSize = True
        Label26.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label26.Location = New Point(13, 10)
        Label26.Name = "Label26"
        Label26.Size = New Size(27, 13)
        Label26.TabIndex = 8
        Label26.Text = "N/A"
        ' 
        ' pnlComboPhaseAngle_slot1
        ' 
        pnlComboPhaseAngle_slot1.BackColor = SystemColors.Window
        pnlComboPhaseAngle_slot1.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseAngle_slot1.Controls.Add(comboPhaseAngle_slot1)
        pnlComboPhaseAngle_slot1.Controls.Add(Label70)
        pnlComboPhaseAngle_slot1.Location = New Point(245, 386)
        pnlComboPhaseAngle_slot1.Name = "pnlComboPhaseAngle_slot1"
        pnlComboPhaseAngle_slot1.Size = New Size(118, 32)
        pnlComboPhaseAngle_slot1.TabIndex = 188
        ' 
        ' comboPhaseAngle_slot1
        ' 
        comboPhaseAngle_slot1.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseAngle_slot1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseAngle_slot1.FormattingEnabled = True
        comboPhaseAngle_slot1.Location = New Point(3, 7)
        comboPhaseAngle_slot1.Name = "comboPhaseAngle_slot1"
        comboPhaseAngle_slot1.Size = New Size(105, 21)
        comboPhaseAngle_slot1.TabIndex = 2
        ' 
        ' Label70
        ' 
        Label70.AutoSize = True
        Label70.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label70.Location = New Point(26, 10)
        Label70.Name = "Label70"
        Label70.Size = New Size(27, 13)
        Label70.TabIndex = 9
        Label70.Text = "N/A"
        ' 
        ' pnlComboPhaseConfig_slot1
        ' 
        pnlComboPhaseConfig_slot1.BackColor = SystemColors.Window
        pnlComboPhaseConfig_slot1.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseConfig_slot1.Controls.Add(comboPhaseConfig_slot1)
        pnlComboPhaseConfig_slot1.Controls.Add(Label69)
        pnlComboPhaseConfig_slot1.Location = New Point(245, 355)
        pnlComboPhaseConfig_slot1.Name = "pnlComboPhaseConfig_slot1"
        pnlComboPhaseConfig_slot1.Size = New Size(118, 32)
        pnlComboPhaseConfig_slot1.TabIndex = 174
        ' 
        ' Label69
        ' 
        Label69.AutoSize = True
        Label69.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label69.Location = New Point(26, 11)
        Label69.Name = "Label69"
        Label69.Size = New Size(27, 13)
        Label69.TabIndex = 9
        Label69.Text = "N/A"
        ' 
        ' pnlComboPhaseSeq_slot1
        ' 
        pnlComboPhaseSeq_slot1.BackColor = SystemColors.Window
        pnlComboPhaseSeq_slot1.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseSeq_slot1.Controls.Add(comboPhaseSeq_slot1)
        pnlComboPhaseSeq_slot1.Controls.Add(Label71)
        pnlComboPhaseSeq_slot1.Location = New Point(245, 417)
        pnlComboPhaseSeq_slot1.Name = "pnlComboPhaseSeq_slot1"
        pnlComboPhaseSeq_slot1.Size = New Size(118, 32)
        pnlComboPhaseSeq_slot1.TabIndex = 197
        ' 
        ' comboPhaseSeq_slot1
        ' 
        comboPhaseSeq_slot1.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseSeq_slot1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseSeq_slot1.FormattingEnabled = True
        comboPhaseSeq_slot1.Location = New Point(3, 5)
        comboPhaseSeq_slot1.Name = "comboPhaseSeq_slot1"
        comboPhaseSeq_slot1.Size = New Size(105, 21)
        comboPhaseSeq_slot1.TabIndex = 3
        ' 
        ' Label71
        ' 
        Label71.AutoSize = True
        Label71.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label71.Location = New Point(33, 8)
        Label71.Name = "Label71"
        Label71.Size = New Size(27, 13)
        Label71.TabIndex = 7
        Label71.Text = "N/A"
        ' 
        ' Panel34
        ' 
        Panel34.BackColor = Color.FromArgb(CByte(253), CByte(219), CByte(160))
        Panel34.BorderStyle = BorderStyle.FixedSingle
        Panel34.Controls.Add(Label28)
        Panel34.Location = New Point(27, 386)
        Panel34.Name = "Panel34"
        Panel34.Size = New Size(218, 32)
        Panel34.TabIndex = 187
        ' 
        ' Label28
        ' 
        Label28.AutoSize = True
        Label28.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label28.Location = New Point(3, 6)
        Label28.Name = "Label28"
        Label28.Size = New Size(106, 18)
        Label28.TabIndex = 4
        Label28.Text = "Phase Angle:"
        ' 
        ' Panel44
        ' 
        Panel44.BackColor = Color.FromArgb(CByte(253), CByte(219), CByte(160))
        Panel44.BorderStyle = BorderStyle.FixedSingle
        Panel44.Controls.Add(Label38)
        Panel44.Location = New Point(27, 417)
        Panel44.Name = "Panel44"
        Panel44.Size = New Size(218, 32)
        Panel44.TabIndex = 196
        ' 
        ' Label38
        ' 
        Label38.AutoSize = True
        Label38.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label38.Location = New Point(3, 6)
        Label38.Name = "Label38"
        Label38.Size = New Size(139, 18)
        Label38.TabIndex = 4
        Label38.Text = "Phase Sequence:"
        ' 
        ' pnlComboPhaseConfig_slot2
        ' 
        pnlComboPhaseConfig_slot2.BackColor = Color.Cyan
        pnlComboPhaseConfig_slot2.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseConfig_slot2.Controls.Add(comboPhaseConfig_slot2)
        pnlComboPhaseConfig_slot2.Controls.Add(Label20)
        pnlComboPhaseConfig_slot2.Location = New Point(362, 355)
        pnlComboPhaseConfig_slot2.Name = "pnlComboPhaseConfig_slot2"
        pnlComboPhaseConfig_slot2.Size = New Size(118, 32)
        pnlComboPhaseConfig_slot2.TabIndex = 184
        ' 
        ' comboPhaseConfig_slot2
        ' 
        comboPhaseConfig_slot2.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseConfig_slot2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseConfig_slot2.FormattingEnabled = True
        comboPhaseConfig_slot2.Location = New Point(3, 6)
        comboPhaseConfig_slot2.Name = "comboPhaseConfig_slot2"
        comboPhaseConfig_slot2.Size = New Size(105, 21)
        comboPhaseConfig_slot2.TabIndex = 10
        ' 
        ' Panel16
        ' 
        Panel16.BackColor = Color.Cyan
        Panel16.BorderStyle = BorderStyle.FixedSingle
        Panel16.Controls.Add(lblSensorIn_slot4)
        Panel16.Location = New Point(596, 293)
        Panel16.Name = "Panel16"
        Panel16.Size = New Size(118, 32)
        Panel16.TabIndex = 180
        ' 
        ' pnlTxtBoxSensorInRating_slot1
        ' 
        pnlTxtBoxSensorInRating_slot1.BackColor = SystemColors.Window
        pnlTxtBoxSensorInRating_slot1.BorderStyle = BorderStyle.FixedSingle
        pnlTxtBoxSensorInRating_slot1.Controls.Add(txtBoxSensorInRating_slot1)
        pnlTxtBoxSensorInRating_slot1.Controls.Add(Label65)
        pnlTxtBoxSensorInRating_slot1.Location = New Point(245, 262)
        pnlTxtBoxSensorInRating_slot1.Name = "pnlTxtBoxSensorInRating_slot1"
        pnlTxtBoxSensorInRating_slot1.Size = New Size(118, 32)
        pnlTxtBoxSensorInRating_slot1.TabIndex = 189
        ' 
        ' Label65
        ' 
        Label65.AutoSize = True
        Label65.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label65.Location = New Point(22, 10)
        Label65.Name = "Label65"
        Label65.Size = New Size(27, 13)
        Label65.TabIndex = 7
        Label65.Text = "N/A"
        ' 
        ' Panel29
        ' 
        Panel29.BackColor = Color.FromArgb(CByte(253), CByte(219), CByte(160))
        Panel29.BorderStyle = BorderStyle.FixedSingle
        Panel29.Controls.Add(Label23)
        Panel29.Location = New Point(27, 355)
        Panel29.Name = "Panel29"
        Panel29.Size = New Size(218, 32)
        Panel29.TabIndex = 171
        ' 
        ' Label23
        ' 
        Label23.AutoSize = True
        Label23.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label23.Location = New Point(3, 6)
        Label23.Name = "Label23"
        Label23.Size = New Size(166, 18)
        Label23.TabIndex = 4
        Label23.Text = "Phase Configuration:"
        ' 
        ' Panel24
        ' 
        Panel24.BackColor = Color.FromArgb(CByte(253), CByte(219), CByte(160))
        Panel24.BorderStyle = BorderStyle.FixedSingle
        Panel24.Controls.Add(Label21)
        Panel24.Location = New Point(27, 262)
        Panel24.Name = "Panel24"
        Panel24.Size = New Size(218, 32)
        Panel24.TabIndex = 186
        ' 
        ' Panel17
        ' 
        Panel17.BackColor = Color.Cyan
        Panel17.BorderStyle = BorderStyle.FixedSingle
        Panel17.Controls.Add(lblSensorIn_slot2)
        Panel17.Location = New Point(362, 293)
        Panel17.Name = "Panel17"
        Panel17.Size = New Size(118, 32)
        Panel17.TabIndex = 183
        ' 
        ' pnlTxtBoxSensorInRating_slot4
        ' 
        pnlTxtBoxSensorInRating_slot4.BackColor = Color.Cyan
        pnlTxtBoxSensorInRating_slot4.BorderStyle = BorderStyle.FixedSingle
        pnlTxtBoxSensorInRating_slot4.Controls.Add(txtBoxSensorInRating_slot4)
        pnlTxtBoxSensorInRating_slot4.Controls.Add(Label17)
        pnlTxtBoxSensorInRating_slot4.Location = New Point(596, 262)
        pnlTxtBoxSensorInRating_slot4.Name = "pnlTxtBoxSensorInRating_slot4"
        pnlTxtBoxSensorInRating_slot4.Size = New Size(118, 32)
        pnlTxtBoxSensorInRating_slot4.TabIndex = 193
        ' 
        ' txtBoxSensorInRating_slot4
        ' 
        txtBoxSensorInRating_slot4.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        txtBoxSensorInRating_slot4.BorderStyle = BorderStyle.None
        txtBoxSensorInRating_slot4.Font = New Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtBoxSensorInRating_slot4.Location = New Point(8, 10)
        txtBoxSensorInRating_slot4.Name = "txtBoxSensorInRating_slot4"
        txtBoxSensorInRating_slot4.Size = New Size(105, 14)
        txtBoxSensorInRating_slot4.TabIndex = 9
        ' 
        ' pnlTxtBoxSensorInRating_slot2
        ' 
        pnlTxtBoxSensorInRating_slot2.BackColor = SystemColors.Window
        pnlTxtBoxSensorInRating_slot2.BorderStyle = BorderStyle.FixedSingle
        pnlTxtBoxSensorInRating_slot2.Controls.Add(txtBoxSensorInRating_slot2)
        pnlTxtBoxSensorInRating_slot2.Controls.Add(Label66)
        pnlTxtBoxSensorInRating_slot2.Location = New Point(362, 262)
        pnlTxtBoxSensorInRating_slot2.Name = "pnlTxtBoxSensorInRating_slot2"
        pnlTxtBoxSensorInRating_slot2.Size = New Size(118, 32)
        pnlTxtBoxSensorInRating_slot2.TabIndex = 194
        ' 
        ' Label66
        ' 
        Label66.AutoSize = True
        Label66.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label66.Location = New Point(13, 8)
        Label66.Name = "Label66"
        Label66.Size = New Size(27, 13)
        Label66.TabIndex = 7
        Label66.Text = "N/A"
        ' 
        ' Panel18
        ' 
        Panel18.BackColor = Color.Cyan
        Panel18.BorderStyle = BorderStyle.FixedSingle
        Panel18.Controls.Add(lblSensorIn_slot1)
        Panel18.Location = New Point(245, 293)
        Panel18.Name = "Panel18"
        Panel18.Size = New Size(118, 32)
        Panel18.TabIndex = 175
        ' 
        ' Panel19
        ' 
        Panel19.BackColor = Color.FromArgb(CByte(253), CByte(219), CByte(160))
        Panel19.BorderStyle = BorderStyle.FixedSingle
        Panel19.Controls.Add(Label13)
        Panel19.Controls.Add(Label14)
        Panel19.Location = New Point(27, 293)
        Panel19.Name = "Panel19"
        Panel19.Size = New Size(218, 32)
        Panel19.TabIndex = 170
        ' 
        ' pnlComboPhaseSeq_slot2
        ' 
        pnlComboPhaseSeq_slot2.BackColor = Color.Cyan
        pnlComboPhaseSeq_slot2.BorderStyle = BorderStyle.FixedSingle
        pnlComboPhaseSeq_slot2.Controls.Add(comboPhaseSeq_slot2)
        pnlComboPhaseSeq_slot2.Controls.Add(Label36)
        pnlComboPhaseSeq_slot2.Location = New Point(362, 417)
        pnlComboPhaseSeq_slot2.Name = "pnlComboPhaseSeq_slot2"
        pnlComboPhaseSeq_slot2.Size = New Size(118, 32)
        pnlComboPhaseSeq_slot2.TabIndex = 200
        ' 
        ' comboPhaseSeq_slot2
        ' 
        comboPhaseSeq_slot2.AutoCompleteMode = AutoCompleteMode.Suggest
        comboPhaseSeq_slot2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        comboPhaseSeq_slot2.FormattingEnabled = True
        comboPhaseSeq_slot2.Location = New Point(3, 5)
        comboPhaseSeq_slot2.Name = "comboPhaseSeq_slot2"
        comboPhaseSeq_slot2.Size = New Size(105, 21)
        comboPhaseSeq_slot2.TabIndex = 8
        ' 
        ' Label36
        ' 
        Label36.AutoSize = True
        Label36.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label36.Location = New Point(13, 10)
        Label36.Name = "Label36"
        Label36.Size = New Size(27, 13)
        Label36.TabIndex = 8
        Label36.Text = "N/A"
        ' 
        ' Panel15
        ' 
        Panel15.BackColor = Color.Cyan
        Panel15.BorderStyle = BorderStyle.FixedSingle
        Panel15.Controls.Add(lblSensorIn_slot3)
        Panel15.Location = New Point(479, 293)
        Panel15.Name = "Panel15"
        Panel15.Size = New Size(118, 32)
        Panel15.TabIndex = 178
        ' 
        ' lblSCMType_title
        ' 
        lblSCMType_title.AutoSize = True
        lblSCMType_title.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblSCMType_title.Location = New Point(3, 6)
        lblSCMType_title.Name = "lblSCMType_title"
        lblSCMType_title.Size = New Size(86, 18)
        lblSCMType_title.TabIndex = 4
        lblSCMType_title.Text = "SCM Type"
        ' 
        ' lblPercentage_slot2
        ' 
        lblPercentage_slot2.AutoSize = True
        lblPercentage_slot2.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblPercentage_slot2.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblPercentage_slot2.Location = New Point(18, 11)
        lblPercentage_slot2.Name = "lblPercentage_slot2"
        lblPercentage_slot2.Size = New Size(48, 13)
        lblPercentage_slot2.TabIndex = 8
        lblPercentage_slot2.Text = "100.00%"
        ' 
        ' Panel45
        ' 
        Panel45.BackColor = Color.FromArgb(CByte(253), CByte(160), CByte(160))
        Panel45.BorderStyle = BorderStyle.FixedSingle
        Panel45.Controls.Add(lblPercentage_slot3)
        Panel45.Location = New Point(473, 93)
        Panel45.Name = "Panel45"
        Panel45.Size = New Size(118, 32)
        Panel45.TabIndex = 55
        ' 
        ' lblPercentage_slot3
        ' 
        lblPercentage_slot3.AutoSize = True
        lblPercentage_slot3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblPercentage_slot3.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblPercentage_slot3.Location = New Point(17, 11)
        lblPercentage_slot3.Name = "lblPercentage_slot3"
        lblPercentage_slot3.Size = New Size(42, 13)
        lblPercentage_slot3.TabIndex = 9
        lblPercentage_slot3.Text = "87.50%"
        ' 
        ' lblRatedCounts_slot4
        ' 
        lblRatedCounts_slot4.AutoSize = True
        lblRatedCounts_slot4.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblRatedCounts_slot4.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblRatedCounts_slot4.Location = New Point(17, 10)
        lblRatedCounts_slot4.Name = "lblRatedCounts_slot4"
        lblRatedCounts_slot4.Size = New Size(55, 13)
        lblRatedCounts_slot4.TabIndex = 10
        lblRatedCounts_slot4.Text = "5,592,405"
        ' 
        ' Panel63
        ' 
        Panel63.BackColor = Color.FromArgb(CByte(253), CByte(160), CByte(160))
        Panel63.BorderStyle = BorderStyle.FixedSingle
        Panel63.Controls.Add(lblFixedConversionFactor_slot1)
        Panel63.Location = New Point(239, 0)
        Panel63.Name = "Panel63"
        Panel63.Size = New Size(118, 32)
        Panel63.TabIndex = 39
        ' 
        ' lblFixedConversionFactor_slot1
        ' 
        lblFixedConversionFactor_slot1.AutoSize = True
        lblFixedConversionFactor_slot1.Font = New Font("Microsoft Sans Serif", 6.75F)
        lblFixedConversionFactor_slot1.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblFixedConversionFactor_slot1.Location = New Point(15, 10)
        lblFixedConversionFactor_slot1.Name = "lblFixedConversionFactor_slot1"
        lblFixedConversionFactor_slot1.Size = New Size(83, 12)
        lblFixedConversionFactor_slot1.TabIndex = 7
        lblFixedConversionFactor_slot1.Text = "49231.8312307865"
        ' 
        ' lblCalculatedConversionFactor_slot1
        ' 
        lblCalculatedConversionFactor_slot1.AutoSize = True
        lblCalculatedConversionFactor_slot1.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblCalculatedConversionFactor_slot1.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblCalculatedConversionFactor_slot1.Location = New Point(15, 10)
        lblCalculatedConversionFactor_slot1.Name = "lblCalculatedConversionFactor_slot1"
        lblCalculatedConversionFactor_slot1.Size = New Size(78, 12)
        lblCalculatedConversionFactor_slot1.TabIndex = 7
        lblCalculatedConversionFactor_slot1.Text = "1420.1489778112"
        ' 
        ' Panel46
        ' 
        Panel46.BackColor = Color.FromArgb(CByte(253), CByte(160), CByte(160))
        Panel46.BorderStyle = BorderStyle.FixedSingle
        Panel46.Controls.Add(lblCalculatedConversionFactor_slot3)
        Panel46.Location = New Point(473, 31)
        Panel46.Name = "Panel46"
        Panel46.Size = New Size(118, 32)
        Panel46.TabIndex = 45
        ' 
        ' lblCalculatedConversionFactor_slot3
        ' 
        lblCalculatedConversionFactor_slot3.AutoSize = True
        lblCalculatedConversionFactor_slot3.Font = New Font("Microsoft Sans Serif", 6.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblCalculatedConversionFactor_slot3.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblCalculatedConversionFactor_slot3.Location = New Point(12, 11)
        lblCalculatedConversionFactor_slot3.Name = "lblCalculatedConversionFactor_slot3"
        lblCalculatedConversionFactor_slot3.Size = New Size(88, 12)
        lblCalculatedConversionFactor_slot3.TabIndex = 9
        lblCalculatedConversionFactor_slot3.Text = "14872.86663373827"
        ' 
        ' lblCalculatedConversionFactor_slot2
        ' 
        lblCalculatedConversionFactor_slot2.AutoSize = True
        lblCalculatedConversionFactor_slot2.Font = New Font("Microsoft Sans Serif", 6.75F)
        lblCalculatedConversionFactor_slot2.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblCalculatedConversionFactor_slot2.Location = New Point(8, 10)
        lblCalculatedConversionFactor_slot2.Name = "lblCalculatedConversionFactor_slot2"
        lblCalculatedConversionFactor_slot2.Size = New Size(88, 12)
        lblCalculatedConversionFactor_slot2.TabIndex = 8
        lblCalculatedConversionFactor_slot2.Text = "240790.7539266730"
        ' 
        ' Panel64
        ' 
        Panel64.BackColor = Color.FromArgb(CByte(253), CByte(188), CByte(160))
        Panel64.BorderStyle = BorderStyle.FixedSingle
        Panel64.Controls.Add(Label58)
        Panel64.Location = New Point(21, 0)
        Panel64.Name = "Panel64"
        Panel64.Size = New Size(218, 32)
        Panel64.TabIndex = 38
        ' 
        ' Label58
        ' 
        Label58.AutoSize = True
        Label58.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label58.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        Label58.Location = New Point(3, 6)
        Label58.Name = "Label58"
        Label58.Size = New Size(198, 18)
        Label58.TabIndex = 4
        Label58.Text = "Fixed Conversion Factor:"
        ' 
        ' Label50
        ' 
        Label50.AutoSize = True
        Label50.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label50.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        Label50.Location = New Point(3, 6)
        Label50.Name = "Label50"
        Label50.Size = New Size(161, 18)
        Label50.TabIndex = 4
        Label50.Text = "Actual %FS of SCM:"
        ' 
        ' Panel47
        ' 
        Panel47.BackColor = Color.FromArgb(CByte(253), CByte(160), CByte(160))
        Panel47.BorderStyle = BorderStyle.FixedSingle
        Panel47.Controls.Add(lblRatedCounts_slot3)
        Panel47.Location = New Point(473, 62)
        Panel47.Name = "Panel47"
        Panel47.Size = New Size(118, 32)
        Panel47.TabIndex = 50
        ' 
        ' lblRatedCounts_slot3
        ' 
        lblRatedCounts_slot3.AutoSize = True
        lblRatedCounts_slot3.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblRatedCounts_slot3.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblRatedCounts_slot3.Location = New Point(17, 11)
        lblRatedCounts_slot3.Name = "lblRatedCounts_slot3"
        lblRatedCounts_slot3.Size = New Size(55, 13)
        lblRatedCounts_slot3.TabIndex = 9
        lblRatedCounts_slot3.Text = "5,949,147"
        ' 
        ' lblPercentage_slot1
        ' 
        lblPercentage_slot1.AutoSize = True
        lblPercentage_slot1.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblPercentage_slot1.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblPercentage_slot1.Location = New Point(17, 10)
        lblPercentage_slot1.Name = "lblPercentage_slot1"
        lblPercentage_slot1.Size = New Size(48, 13)
        lblPercentage_slot1.TabIndex = 7
        lblPercentage_slot1.Text = "100.00%"
        ' 
        ' Panel62
        ' 
        Panel62.BackColor = Color.FromArgb(CByte(253), CByte(160), CByte(160))
        Panel62.BorderStyle = BorderStyle.FixedSingle
        Panel62.Controls.Add(lblFixedConversionFactor_slot2)
        Panel62.Location = New Point(356, 0)
        Panel62.Name = "Panel62"
        Panel62.Size = New Size(118, 32)
        Panel62.TabIndex = 42
        ' 
        ' lblFixedConversionFactor_slot2
        ' 
        lblFixedConversionFactor_slot2.AutoSize = True
        lblFixedConversionFactor_slot2.Font = New Font("Microsoft Sans Serif", 6.75F)
        lblFixedConversionFactor_slot2.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblFixedConversionFactor_slot2.Location = New Point(7, 10)
        lblFixedConversionFactor_slot2.Name = "lblFixedConversionFactor_slot2"
        lblFixedConversionFactor_slot2.Size = New Size(98, 12)
        lblFixedConversionFactor_slot2.TabIndex = 8
        lblFixedConversionFactor_slot2.Text = "18077383.9284289000"
        ' 
        ' lblFixedConversionFactor_slot4
        ' 
        lblFixedConversionFactor_slot4.AutoSize = True
        lblFixedConversionFactor_slot4.Font = New Font("Microsoft Sans Serif", 6.75F)
        lblFixedConversionFactor_slot4.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblFixedConversionFactor_slot4.Location = New Point(6, 10)
        lblFixedConversionFactor_slot4.Name = "lblFixedConversionFactor_slot4"
        lblFixedConversionFactor_slot4.Size = New Size(108, 12)
        lblFixedConversionFactor_slot4.TabIndex = 10
        lblFixedConversionFactor_slot4.Text = "279620266.66666700000"
        ' 
        ' Panel48
        ' 
        Panel48.BackColor = Color.FromArgb(CByte(253), CByte(160), CByte(160))
        Panel48.BorderStyle = BorderStyle.FixedSingle
        Panel48.Controls.Add(lblFixedConversionFactor_slot3)
        Panel48.Location = New Point(473, 0)
        Panel48.Name = "Panel48"
        Panel48.Size = New Size(118, 32)
        Panel48.TabIndex = 40
        ' 
        ' lblFixedConversionFactor_slot3
        ' 
        lblFixedConversionFactor_slot3.AutoSize = True
        lblFixedConversionFactor_slot3.Font = New Font("Microsoft Sans Serif", 6.75F)
        lblFixedConversionFactor_slot3.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        lblFixedConversionFactor_slot3.Location = New Point(12, 11)
        lblFixedConversionFactor_slot3.Name = "lblFixedConversionFactor_slot3"
        lblFixedConversionFactor_slot3.Size = New Size(93, 12)
        lblFixedConversionFactor_slot3.TabIndex = 9
        lblFixedConversionFactor_slot3.Text = "1487286.6337382700"
        ' 
        ' Button10
        ' 
        Button10.BackColor = SystemColors.ActiveCaption
        Button10.BackgroundImageLayout = ImageLayout.Stretch
        Button10.FlatAppearance.BorderSize = 0
        Button10.FlatStyle = FlatStyle.Flat
        Button10.Location = New Point(716, 145)
        Button10.Name = "Button10"
        Button10.Size = New Size(19, 18)
        Button10.TabIndex = 217
        Button10.UseVisualStyleBackColor = False
        Button10.Visible = False
        ' 
        ' Panel61
        ' 
        Panel61.BackColor = Color.FromArgb(CByte(253), CByte(188), CByte(160))
        Panel61.BorderStyle = BorderStyle.FixedSingle
        Panel61.Controls.Add(Label55)
        Panel61.Location = New Point(21, 62)
        Panel61.Name = "Panel61"
        Panel61.Size = New Size(218, 32)
        Panel61.TabIndex = 48
        ' 
        ' Label55
        ' 
        Label55.AutoSize = True
        Label55.Font = New Font("Microsoft Sans Serif", 11.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label55.ForeColor = Color.FromArgb(CByte(110), CByte(56), CByte(46))
        Label55.Location = New Point(3, 6)
        Label55.Name = "Label55"
        Label55.Size = New Size(116, 18)
        Label55.TabIndex = 4
        Label55.Text = "Rated Counts:"
        ' 
        ' Button9
        ' 
        Button9.BackColor = SystemColors.ActiveCaption
        Button9.BackgroundImageLayout = ImageLayout.Stretch
        Button9.FlatAppearance.BorderSize = 0
        Button9.FlatStyle = FlatStyle.Flat
        Button9.Location = New Point(716, 174)
        Button9.Name = "Button9"
        Button9.Size = New Size(19, 18)
        Button9.TabIndex = 216
        Button9.UseVisualStyleBackColor = False
        Button9.Visible = False
        ' 
        ' Panel49
        ' 
        Panel49.BackColor = Color.FromArgb(CByte(253), CByte(160), CByte(160))
        Panel49.BorderStyle = BorderStyle.FixedSingle
    End Sub

End Class
