Imports belmemex.util

Partial Class FormEAC_SCMConfigurationAdvanced
    Inherits BelmemexForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
#Region "Form Designer Separate"

        Me.Panel49.Controls.Add(Me.lblPercentage_slot4)
        Me.Panel49.Location = New System.Drawing.Point(590, 93)
        Me.Panel49.Name = "Panel49"
        Me.Panel49.Size = New System.Drawing.Size(118, 32)
        Me.Panel49.TabIndex = 56
        '
        'lblPercentage_slot4
        '
        Me.lblPercentage_slot4.AutoSize = True
        Me.lblPercentage_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPercentage_slot4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.lblPercentage_slot4.Location = New System.Drawing.Point(17, 10)
        Me.lblPercentage_slot4.Name = "lblPercentage_slot4"
        Me.lblPercentage_slot4.Size = New System.Drawing.Size(48, 13)
        Me.lblPercentage_slot4.TabIndex = 10
        Me.lblPercentage_slot4.Text = "100.00%"
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button8.FlatAppearance.BorderSize = 0
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Location = New System.Drawing.Point(716, 239)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(19, 18)
        Me.Button8.TabIndex = 215
        Me.Button8.UseVisualStyleBackColor = False
        Me.Button8.Visible = False
        '
        'Panel60
        '
        Me.Panel60.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel60.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel60.Controls.Add(Me.Label54)
        Me.Panel60.Location = New System.Drawing.Point(21, 31)
        Me.Panel60.Name = "Panel60"
        Me.Panel60.Size = New System.Drawing.Size(218, 32)
        Me.Panel60.TabIndex = 43
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.Label54.Location = New System.Drawing.Point(3, 6)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(195, 18)
        Me.Label54.TabIndex = 4
        Me.Label54.Text = "Calculated Conv. Factor:"
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Location = New System.Drawing.Point(716, 268)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(19, 18)
        Me.Button6.TabIndex = 213
        Me.Button6.UseVisualStyleBackColor = False
        Me.Button6.Visible = False
        '
        'Panel50
        '
        Me.Panel50.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel50.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel50.Controls.Add(Me.lblCalculatedConversionFactor_slot4)
        Me.Panel50.Location = New System.Drawing.Point(590, 31)
        Me.Panel50.Name = "Panel50"
        Me.Panel50.Size = New System.Drawing.Size(118, 32)
        Me.Panel50.TabIndex = 46
        '
        'lblCalculatedConversionFactor_slot4
        '
        Me.lblCalculatedConversionFactor_slot4.AutoSize = True
        Me.lblCalculatedConversionFactor_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalculatedConversionFactor_slot4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.lblCalculatedConversionFactor_slot4.Location = New System.Drawing.Point(5, 10)
        Me.lblCalculatedConversionFactor_slot4.Name = "lblCalculatedConversionFactor_slot4"
        Me.lblCalculatedConversionFactor_slot4.Size = New System.Drawing.Size(108, 12)
        Me.lblCalculatedConversionFactor_slot4.TabIndex = 10
        Me.lblCalculatedConversionFactor_slot4.Text = "279620266.66666700000"
        '
        'lblRatedCounts_slot2
        '
        Me.lblRatedCounts_slot2.AutoSize = True
        Me.lblRatedCounts_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRatedCounts_slot2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.lblRatedCounts_slot2.Location = New System.Drawing.Point(15, 10)
        Me.lblRatedCounts_slot2.Name = "lblRatedCounts_slot2"
        Me.lblRatedCounts_slot2.Size = New System.Drawing.Size(55, 13)
        Me.lblRatedCounts_slot2.TabIndex = 8
        Me.lblRatedCounts_slot2.Text = "6,019,769"
        '
        'Panel14
        '
        Me.Panel14.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel14.Controls.Add(Me.Label10)
        Me.Panel14.Controls.Add(Me.Label9)
        Me.Panel14.Location = New System.Drawing.Point(27, 231)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(218, 32)
        Me.Panel14.TabIndex = 161
        '
        'Panel59
        '
        Me.Panel59.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel59.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel59.Controls.Add(Me.lblRatedCounts_slot1)
        Me.Panel59.Location = New System.Drawing.Point(239, 62)
        Me.Panel59.Name = "Panel59"
        Me.Panel59.Size = New System.Drawing.Size(118, 32)
        Me.Panel59.TabIndex = 49
        '
        'lblRatedCounts_slot1
        '
        Me.lblRatedCounts_slot1.AutoSize = True
        Me.lblRatedCounts_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRatedCounts_slot1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(56, Byte), Integer), CType(CType(46, Byte), Integer))
        Me.lblRatedCounts_slot1.Location = New System.Drawing.Point(16, 10)
        Me.lblRatedCounts_slot1.Name = "lblRatedCounts_slot1"
        Me.lblRatedCounts_slot1.Size = New System.Drawing.Size(55, 13)
        Me.lblRatedCounts_slot1.TabIndex = 7
        Me.lblRatedCounts_slot1.Text = "5,907,820"
        '
        'pnlDev
        '
        Me.pnlDev.Controls.Add(Me.Panel45)
        Me.pnlDev.Controls.Add(Me.Panel63)
        Me.pnlDev.Controls.Add(Me.Panel46)
        Me.pnlDev.Controls.Add(Me.Panel64)
        Me.pnlDev.Controls.Add(Me.Panel47)
        Me.pnlDev.Controls.Add(Me.Panel62)
        Me.pnlDev.Controls.Add(Me.Panel48)
        Me.pnlDev.Controls.Add(Me.Panel61)
        Me.pnlDev.Controls.Add(Me.Panel49)
        Me.pnlDev.Controls.Add(Me.Panel60)
        Me.pnlDev.Controls.Add(Me.Panel50)
        Me.pnlDev.Controls.Add(Me.Panel59)
        Me.pnlDev.Controls.Add(Me.Panel51)
        Me.pnlDev.Controls.Add(Me.Panel58)
        Me.pnlDev.Controls.Add(Me.Panel52)
        Me.pnlDev.Controls.Add(Me.Panel57)
        Me.pnlDev.Controls.Add(Me.Panel53)
        Me.pnlDev.Controls.Add(Me.Panel56)
        Me.pnlDev.Controls.Add(Me.Panel54)
        Me.pnlDev.Controls.Add(Me.Panel55)
        Me.pnlDev.Location = New System.Drawing.Point(6, 665)
        Me.pnlDev.Name = "pnlDev"
        Me.pnlDev.Size = New System.Drawing.Size(739, 132)
        Me.pnlDev.TabIndex = 218
        '
        'Panel51
        '
        Me.Panel51.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel51.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel51.Controls.Add(Me.lblPercentage_slot2)
        Me.Panel51.Location = New System.Drawing.Point(356, 93)
        Me.Panel51.Name = "Panel51"
        Me.Panel51.Size = New System.Drawing.Size(118, 32)
        Me.Panel51.TabIndex = 57
        '
        'Panel58
        '
        Me.Panel58.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel58.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel58.Controls.Add(Me.lblRatedCounts_slot2)
        Me.Panel58.Location = New System.Drawing.Point(356, 62)
        Me.Panel58.Name = "Panel58"
        Me.Panel58.Size = New System.Drawing.Size(118, 32)
        Me.Panel58.TabIndex = 52
        '
        'Panel52
        '
        Me.Panel52.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel52.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel52.Controls.Add(Me.lblRatedCounts_slot4)
        Me.Panel52.Location = New System.Drawing.Point(590, 62)
        Me.Panel52.Name = "Panel52"
        Me.Panel52.Size = New System.Drawing.Size(118, 32)
        Me.Panel52.TabIndex = 51
        '
        'Panel57
        '
        Me.Panel57.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel57.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel57.Controls.Add(Me.lblCalculatedConversionFactor_slot1)
        Me.Panel57.Location = New System.Drawing.Point(239, 31)
        Me.Panel57.Name = "Panel57"
        Me.Panel57.Size = New System.Drawing.Size(118, 32)
        Me.Panel57.TabIndex = 44
        '
        'Panel53
        '
        Me.Panel53.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel53.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel53.Controls.Add(Me.lblCalculatedConversionFactor_slot2)
        Me.Panel53.Location = New System.Drawing.Point(356, 31)
        Me.Panel53.Name = "Panel53"
        Me.Panel53.Size = New System.Drawing.Size(118, 32)
        Me.Panel53.TabIndex = 47
        '
        'Panel56
        '
        Me.Panel56.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel56.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel56.Controls.Add(Me.Label50)
        Me.Panel56.Location = New System.Drawing.Point(21, 94)
        Me.Panel56.Name = "Panel56"
        Me.Panel56.Size = New System.Drawing.Size(218, 32)
        Me.Panel56.TabIndex = 53
        '
        'Panel54
        '
        Me.Panel54.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel54.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel54.Controls.Add(Me.lblPercentage_slot1)
        Me.Panel54.Location = New System.Drawing.Point(239, 93)
        Me.Panel54.Name = "Panel54"
        Me.Panel54.Size = New System.Drawing.Size(118, 32)
        Me.Panel54.TabIndex = 54
        '
        'Panel55
        '
        Me.Panel55.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel55.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel55.Controls.Add(Me.lblFixedConversionFactor_slot4)
        Me.Panel55.Location = New System.Drawing.Point(590, 0)
        Me.Panel55.Name = "Panel55"
        Me.Panel55.Size = New System.Drawing.Size(118, 32)
        Me.Panel55.TabIndex = 41
        '
        'Panel74
        '
        Me.Panel74.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel74.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel74.Controls.Add(Me.Label64)
        Me.Panel74.Location = New System.Drawing.Point(27, 324)
        Me.Panel74.Name = "Panel74"
        Me.Panel74.Size = New System.Drawing.Size(218, 32)
        Me.Panel74.TabIndex = 225
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.Location = New System.Drawing.Point(3, 6)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(112, 18)
        Me.Label64.TabIndex = 4
        Me.Label64.Text = "Sensor Ratio:"
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button7.FlatAppearance.BorderSize = 0
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Location = New System.Drawing.Point(716, 299)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(19, 18)
        Me.Button7.TabIndex = 214
        Me.Button7.UseVisualStyleBackColor = False
        Me.Button7.Visible = False
        '
        'comboChannelsCaptured_slot2
        '
        Me.comboChannelsCaptured_slot2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboChannelsCaptured_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboChannelsCaptured_slot2.FormattingEnabled = True
        Me.comboChannelsCaptured_slot2.Items.AddRange(New Object() {"4", "4,5", "4,6", "5", "5,6", "6", "4,5,6"})
        Me.comboChannelsCaptured_slot2.Location = New System.Drawing.Point(3, 5)
        Me.comboChannelsCaptured_slot2.Name = "comboChannelsCaptured_slot2"
        Me.comboChannelsCaptured_slot2.Size = New System.Drawing.Size(105, 21)
        Me.comboChannelsCaptured_slot2.TabIndex = 1
        '
        'pnlComboChannelsCaptured_slot1
        '
        Me.pnlComboChannelsCaptured_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboChannelsCaptured_slot1.Controls.Add(Me.comboChannelsCaptured_slot1)
        Me.pnlComboChannelsCaptured_slot1.Controls.Add(Me.Label32)
        Me.pnlComboChannelsCaptured_slot1.Location = New System.Drawing.Point(245, 200)
        Me.pnlComboChannelsCaptured_slot1.Name = "pnlComboChannelsCaptured_slot1"
        Me.pnlComboChannelsCaptured_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboChannelsCaptured_slot1.TabIndex = 220
        '
        'comboChannelsCaptured_slot1
        '
        Me.comboChannelsCaptured_slot1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboChannelsCaptured_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboChannelsCaptured_slot1.FormattingEnabled = True
        Me.comboChannelsCaptured_slot1.Items.AddRange(New Object() {"1", "1,2", "1,3", "2", "2,3", "3", "1,2,3"})
        Me.comboChannelsCaptured_slot1.Location = New System.Drawing.Point(5, 6)
        Me.comboChannelsCaptured_slot1.Name = "comboChannelsCaptured_slot1"
        Me.comboChannelsCaptured_slot1.Size = New System.Drawing.Size(105, 21)
        Me.comboChannelsCaptured_slot1.TabIndex = 0
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(33, 10)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(27, 13)
        Me.Label32.TabIndex = 10
        Me.Label32.Text = "N/A"
        '
        'pnlComboChannelsCaptured_slot4
        '
        Me.pnlComboChannelsCaptured_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboChannelsCaptured_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboChannelsCaptured_slot4.Controls.Add(Me.comboChannelsCaptured_slot4)
        Me.pnlComboChannelsCaptured_slot4.Controls.Add(Me.Label59)
        Me.pnlComboChannelsCaptured_slot4.Location = New System.Drawing.Point(596, 200)
        Me.pnlComboChannelsCaptured_slot4.Name = "pnlComboChannelsCaptured_slot4"
        Me.pnlComboChannelsCaptured_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboChannelsCaptured_slot4.TabIndex = 222
        '
        'comboChannelsCaptured_slot4
        '
        Me.comboChannelsCaptured_slot4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboChannelsCaptured_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboChannelsCaptured_slot4.FormattingEnabled = True
        Me.comboChannelsCaptured_slot4.Items.AddRange(New Object() {"10", "10,11", "10,12", "11", "11,12", "12", "10,11,12"})
        Me.comboChannelsCaptured_slot4.Location = New System.Drawing.Point(3, 6)
        Me.comboChannelsCaptured_slot4.Name = "comboChannelsCaptured_slot4"
        Me.comboChannelsCaptured_slot4.Size = New System.Drawing.Size(105, 21)
        Me.comboChannelsCaptured_slot4.TabIndex = 12
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.Location = New System.Drawing.Point(12, 9)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(27, 13)
        Me.Label59.TabIndex = 10
        Me.Label59.Text = "N/A"
        '
        'Panel69
        '
        Me.Panel69.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel69.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel69.Controls.Add(Me.Label62)
        Me.Panel69.Location = New System.Drawing.Point(27, 200)
        Me.Panel69.Name = "Panel69"
        Me.Panel69.Size = New System.Drawing.Size(218, 32)
        Me.Panel69.TabIndex = 219
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(3, 5)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(193, 18)
        Me.Label62.TabIndex = 4
        Me.Label62.Text = "SCM Channels Captured"
        '
        'pnlTxtSensorRatio_slot3
        '
        Me.pnlTxtSensorRatio_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtSensorRatio_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtSensorRatio_slot3.Controls.Add(Me.txtSensorRatio_slot3)
        Me.pnlTxtSensorRatio_slot3.Controls.Add(Me.Label61)
        Me.pnlTxtSensorRatio_slot3.Location = New System.Drawing.Point(479, 324)
        Me.pnlTxtSensorRatio_slot3.Name = "pnlTxtSensorRatio_slot3"
        Me.pnlTxtSensorRatio_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlTxtSensorRatio_slot3.TabIndex = 227
        '
        'txtSensorRatio_slot3
        '
        Me.txtSensorRatio_slot3.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        Me.txtSensorRatio_slot3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSensorRatio_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSensorRatio_slot3.Location = New System.Drawing.Point(9, 11)
        Me.txtSensorRatio_slot3.Name = "txtSensorRatio_slot3"
        Me.txtSensorRatio_slot3.Size = New System.Drawing.Size(105, 14)
        Me.txtSensorRatio_slot3.TabIndex = 8
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.Location = New System.Drawing.Point(12, 10)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(27, 13)
        Me.Label61.TabIndex = 7
        Me.Label61.Text = "N/A"
        '
        'pnlComboChannelsCaptured_slot2
        '
        Me.pnlComboChannelsCaptured_slot2.BackColor = System.Drawing.SystemColors.Control
        Me.pnlComboChannelsCaptured_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboChannelsCaptured_slot2.Controls.Add(Me.comboChannelsCaptured_slot2)
        Me.pnlComboChannelsCaptured_slot2.Controls.Add(Me.Label22)
        Me.pnlComboChannelsCaptured_slot2.Location = New System.Drawing.Point(362, 200)
        Me.pnlComboChannelsCaptured_slot2.Name = "pnlComboChannelsCaptured_slot2"
        Me.pnlComboChannelsCaptured_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboChannelsCaptured_slot2.TabIndex = 223
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(13, 10)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(27, 13)
        Me.Label22.TabIndex = 10
        Me.Label22.Text = "N/A"
        '
        'pnlTxtSensorRatio_slot4
        '
        Me.pnlTxtSensorRatio_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlTxtSensorRatio_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtSensorRatio_slot4.Controls.Add(Me.txtSensorRatio_slot4)
        Me.pnlTxtSensorRatio_slot4.Controls.Add(Me.Label63)
        Me.pnlTxtSensorRatio_slot4.Location = New System.Drawing.Point(596, 324)
        Me.pnlTxtSensorRatio_slot4.Name = "pnlTxtSensorRatio_slot4"
        Me.pnlTxtSensorRatio_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlTxtSensorRatio_slot4.TabIndex = 228
        '
        'txtSensorRatio_slot4
        '
        Me.txtSensorRatio_slot4.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        Me.txtSensorRatio_slot4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSensorRatio_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSensorRatio_slot4.Location = New System.Drawing.Point(7, 11)
        Me.txtSensorRatio_slot4.Name = "txtSensorRatio_slot4"
        Me.txtSensorRatio_slot4.Size = New System.Drawing.Size(105, 14)
        Me.txtSensorRatio_slot4.TabIndex = 9
        '
        'Label63
        '
        Me.Label63.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Label63.AutoSize = True
        Me.Label63.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(12, 10)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(27, 13)
        Me.Label63.TabIndex = 8
        Me.Label63.Text = "N/A"
        '
        'txtSensorRatio_slot2
        '
        Me.txtSensorRatio_slot2.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        Me.txtSensorRatio_slot2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSensorRatio_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSensorRatio_slot2.Location = New System.Drawing.Point(7, 11)
        Me.txtSensorRatio_slot2.Name = "txtSensorRatio_slot2"
        Me.txtSensorRatio_slot2.Size = New System.Drawing.Size(105, 14)
        Me.txtSensorRatio_slot2.TabIndex = 1
        '
        'pnlTxtSensorRatio_slot1
        '
        Me.pnlTxtSensorRatio_slot1.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTxtSensorRatio_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtSensorRatio_slot1.Controls.Add(Me.txtSensorRatio_slot1)
        Me.pnlTxtSensorRatio_slot1.Controls.Add(Me.Label67)
        Me.pnlTxtSensorRatio_slot1.Location = New System.Drawing.Point(245, 324)
        Me.pnlTxtSensorRatio_slot1.Name = "pnlTxtSensorRatio_slot1"
        Me.pnlTxtSensorRatio_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlTxtSensorRatio_slot1.TabIndex = 226
        '
        'txtSensorRatio_slot1
        '
        Me.txtSensorRatio_slot1.AutoCompleteCustomSource.AddRange(New String() {"120 V"})
        Me.txtSensorRatio_slot1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSensorRatio_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSensorRatio_slot1.Location = New System.Drawing.Point(9, 11)
        Me.txtSensorRatio_slot1.Name = "txtSensorRatio_slot1"
        Me.txtSensorRatio_slot1.Size = New System.Drawing.Size(105, 14)
        Me.txtSensorRatio_slot1.TabIndex = 1
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label67.Location = New System.Drawing.Point(26, 10)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(27, 13)
        Me.Label67.TabIndex = 8
        Me.Label67.Text = "N/A"
        '
        'Button12
        '
        Me.Button12.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button12.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button12.FlatAppearance.BorderSize = 0
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.Location = New System.Drawing.Point(716, 330)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(19, 18)
        Me.Button12.TabIndex = 230
        Me.Button12.UseVisualStyleBackColor = False
        Me.Button12.Visible = False
        '
        'pnlComboMissingCurrent_slot3
        '
        Me.pnlComboMissingCurrent_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboMissingCurrent_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboMissingCurrent_slot3.Controls.Add(Me.comboMissingCurrent_slot3)
        Me.pnlComboMissingCurrent_slot3.Controls.Add(Me.Label29)
        Me.pnlComboMissingCurrent_slot3.Location = New System.Drawing.Point(479, 447)
        Me.pnlComboMissingCurrent_slot3.Name = "pnlComboMissingCurrent_slot3"
        Me.pnlComboMissingCurrent_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboMissingCurrent_slot3.TabIndex = 203
        '
        'comboMissingCurrent_slot3
        '
        Me.comboMissingCurrent_slot3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboMissingCurrent_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboMissingCurrent_slot3.FormattingEnabled = True
        Me.comboMissingCurrent_slot3.Location = New System.Drawing.Point(5, 6)
        Me.comboMissingCurrent_slot3.Name = "comboMissingCurrent_slot3"
        Me.comboMissingCurrent_slot3.Size = New System.Drawing.Size(105, 21)
        Me.comboMissingCurrent_slot3.TabIndex = 12
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(12, 11)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(27, 13)
        Me.Label29.TabIndex = 9
        Me.Label29.Text = "N/A"
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.Cyan
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.lblSCMType_slot1)
        Me.Panel9.Location = New System.Drawing.Point(245, 139)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(118, 32)
        Me.Panel9.TabIndex = 163
        '
        'lblSCMType_slot1
        '
        Me.lblSCMType_slot1.AutoSize = True
        Me.lblSCMType_slot1.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSCMType_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSCMType_slot1.Location = New System.Drawing.Point(0, 0)
        Me.lblSCMType_slot1.Name = "lblSCMType_slot1"
        Me.lblSCMType_slot1.Padding = New System.Windows.Forms.Padding(3, 8, 0, 0)
        Me.lblSCMType_slot1.Size = New System.Drawing.Size(61, 21)
        Me.lblSCMType_slot1.TabIndex = 7
        Me.lblSCMType_slot1.Text = "120/240 V"
        '
        'pnlTxtSensorRatio_slot2
        '
        Me.pnlTxtSensorRatio_slot2.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTxtSensorRatio_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTxtSensorRatio_slot2.Controls.Add(Me.txtSensorRatio_slot2)
        Me.pnlTxtSensorRatio_slot2.Controls.Add(Me.Label68)
        Me.pnlTxtSensorRatio_slot2.Location = New System.Drawing.Point(362, 324)
        Me.pnlTxtSensorRatio_slot2.Name = "pnlTxtSensorRatio_slot2"
        Me.pnlTxtSensorRatio_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlTxtSensorRatio_slot2.TabIndex = 229
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.Location = New System.Drawing.Point(13, 10)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(27, 13)
        Me.Label68.TabIndex = 7
        Me.Label68.Text = "N/A"
        '
        'pnlSCMType_title
        '
        Me.pnlSCMType_title.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.pnlSCMType_title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSCMType_title.Controls.Add(Me.lblSCMType_title)
        Me.pnlSCMType_title.Location = New System.Drawing.Point(27, 139)
        Me.pnlSCMType_title.Name = "pnlSCMType_title"
        Me.pnlSCMType_title.Size = New System.Drawing.Size(218, 32)
        Me.pnlSCMType_title.TabIndex = 160
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label60.Location = New System.Drawing.Point(12, 10)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(27, 13)
        Me.Label60.TabIndex = 9
        Me.Label60.Text = "N/A"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Location = New System.Drawing.Point(716, 362)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(19, 18)
        Me.Button5.TabIndex = 212
        Me.Button5.UseVisualStyleBackColor = False
        Me.Button5.Visible = False
        '
        'pnlComboChannelsCaptured_slot3
        '
        Me.pnlComboChannelsCaptured_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboChannelsCaptured_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboChannelsCaptured_slot3.Controls.Add(Me.comboChannelsCaptured_slot3)
        Me.pnlComboChannelsCaptured_slot3.Controls.Add(Me.Label60)
        Me.pnlComboChannelsCaptured_slot3.Location = New System.Drawing.Point(479, 200)
        Me.pnlComboChannelsCaptured_slot3.Name = "pnlComboChannelsCaptured_slot3"
        Me.pnlComboChannelsCaptured_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboChannelsCaptured_slot3.TabIndex = 221
        '
        'comboChannelsCaptured_slot3
        '
        Me.comboChannelsCaptured_slot3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboChannelsCaptured_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboChannelsCaptured_slot3.FormattingEnabled = True
        Me.comboChannelsCaptured_slot3.Items.AddRange(New Object() {"7", "7,8", "7,9", "8", "8,9", "9", "7,8,9"})
        Me.comboChannelsCaptured_slot3.Location = New System.Drawing.Point(3, 5)
        Me.comboChannelsCaptured_slot3.Name = "comboChannelsCaptured_slot3"
        Me.comboChannelsCaptured_slot3.Size = New System.Drawing.Size(105, 21)
        Me.comboChannelsCaptured_slot3.TabIndex = 11
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(529, 801)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(93, 27)
        Me.btnSave.TabIndex = 207
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(628, 801)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(93, 27)
        Me.btnClose.TabIndex = 206
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Location = New System.Drawing.Point(716, 423)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(19, 18)
        Me.Button3.TabIndex = 210
        Me.Button3.UseVisualStyleBackColor = False
        Me.Button3.Visible = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Location = New System.Drawing.Point(716, 454)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(19, 18)
        Me.Button2.TabIndex = 209
        Me.Button2.UseVisualStyleBackColor = False
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(716, 114)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(19, 18)
        Me.Button1.TabIndex = 208
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Location = New System.Drawing.Point(716, 392)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(19, 18)
        Me.Button4.TabIndex = 211
        Me.Button4.UseVisualStyleBackColor = False
        Me.Button4.Visible = False
        '
        'Button11
        '
        Me.Button11.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button11.FlatAppearance.BorderSize = 0
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Location = New System.Drawing.Point(716, 205)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(19, 18)
        Me.Button11.TabIndex = 224
        Me.Button11.UseVisualStyleBackColor = False
        Me.Button11.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Cyan
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblApplicationType_slot4)
        Me.Panel1.Location = New System.Drawing.Point(596, 602)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(118, 32)
        Me.Panel1.TabIndex = 235
        '
        'lblApplicationType_slot4
        '
        Me.lblApplicationType_slot4.FormattingEnabled = True
        Me.lblApplicationType_slot4.Location = New System.Drawing.Point(3, 6)
        Me.lblApplicationType_slot4.Name = "lblApplicationType_slot4"
        Me.lblApplicationType_slot4.Size = New System.Drawing.Size(105, 21)
        Me.lblApplicationType_slot4.TabIndex = 9
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Cyan
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.lblApplicationType_slot2)
        Me.Panel2.Location = New System.Drawing.Point(362, 602)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(118, 32)
        Me.Panel2.TabIndex = 236
        '
        'lblApplicationType_slot2
        '
        Me.lblApplicationType_slot2.FormattingEnabled = True
        Me.lblApplicationType_slot2.Location = New System.Drawing.Point(3, 5)
        Me.lblApplicationType_slot2.Name = "lblApplicationType_slot2"
        Me.lblApplicationType_slot2.Size = New System.Drawing.Size(105, 21)
        Me.lblApplicationType_slot2.TabIndex = 7
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Cyan
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.lblApplicationType_slot1)
        Me.Panel3.Location = New System.Drawing.Point(245, 602)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(118, 32)
        Me.Panel3.TabIndex = 233
        '
        'lblApplicationType_slot1
        '
        Me.lblApplicationType_slot1.FormattingEnabled = True
        Me.lblApplicationType_slot1.Location = New System.Drawing.Point(3, 3)
        Me.lblApplicationType_slot1.Name = "lblApplicationType_slot1"
        Me.lblApplicationType_slot1.Size = New System.Drawing.Size(107, 21)
        Me.lblApplicationType_slot1.TabIndex = 8
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.Label15)
        Me.Panel4.Location = New System.Drawing.Point(27, 602)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(218, 32)
        Me.Panel4.TabIndex = 232
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(3, 5)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(131, 18)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "ApplicationType:"
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.Cyan
        Me.Panel10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel10.Controls.Add(Me.lblApplicationType_slot3)
        Me.Panel10.Location = New System.Drawing.Point(479, 602)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(118, 32)
        Me.Panel10.TabIndex = 234
        '
        'lblApplicationType_slot3
        '
        Me.lblApplicationType_slot3.FormattingEnabled = True
        Me.lblApplicationType_slot3.Location = New System.Drawing.Point(6, 6)
        Me.lblApplicationType_slot3.Name = "lblApplicationType_slot3"
        Me.lblApplicationType_slot3.Size = New System.Drawing.Size(105, 21)
        Me.lblApplicationType_slot3.TabIndex = 8
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button13.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button13.FlatAppearance.BorderSize = 0
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Location = New System.Drawing.Point(716, 608)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(19, 18)
        Me.Button13.TabIndex = 237
        Me.Button13.UseVisualStyleBackColor = False
        Me.Button13.Visible = False
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.Cyan
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.lblTestSection_slot4)
        Me.Panel11.Location = New System.Drawing.Point(596, 633)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(118, 32)
        Me.Panel11.TabIndex = 241
        '
        'lblTestSection_slot4
        '
        Me.lblTestSection_slot4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lblTestSection_slot4.FormattingEnabled = True
        Me.lblTestSection_slot4.Location = New System.Drawing.Point(3, 6)
        Me.lblTestSection_slot4.Name = "lblTestSection_slot4"
        Me.lblTestSection_slot4.Size = New System.Drawing.Size(105, 21)
        Me.lblTestSection_slot4.TabIndex = 11
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.Cyan
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Controls.Add(Me.lblTestSection_slot2)
        Me.Panel12.Location = New System.Drawing.Point(362, 633)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(118, 32)
        Me.Panel12.TabIndex = 242
        '
        'lblTestSection_slot2
        '
        Me.lblTestSection_slot2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lblTestSection_slot2.FormattingEnabled = True
        Me.lblTestSection_slot2.Location = New System.Drawing.Point(6, 6)
        Me.lblTestSection_slot2.Name = "lblTestSection_slot2"
        Me.lblTestSection_slot2.Size = New System.Drawing.Size(102, 21)
        Me.lblTestSection_slot2.TabIndex = 7
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.Cyan
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel13.Controls.Add(Me.lblTestSection_slot1)
        Me.Panel13.Location = New System.Drawing.Point(245, 633)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(118, 32)
        Me.Panel13.TabIndex = 239
        '
        'lblTestSection_slot1
        '
        Me.lblTestSection_slot1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lblTestSection_slot1.FormattingEnabled = True
        Me.lblTestSection_slot1.Location = New System.Drawing.Point(3, 5)
        Me.lblTestSection_slot1.Name = "lblTestSection_slot1"
        Me.lblTestSection_slot1.Size = New System.Drawing.Size(105, 21)
        Me.lblTestSection_slot1.TabIndex = 0
        '
        'Panel20
        '
        Me.Panel20.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel20.Controls.Add(Me.Label78)
        Me.Panel20.Location = New System.Drawing.Point(27, 633)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(218, 32)
        Me.Panel20.TabIndex = 238
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label78.Location = New System.Drawing.Point(3, 5)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(108, 18)
        Me.Label78.TabIndex = 4
        Me.Label78.Text = "Test Section:"
        '
        'Panel21
        '
        Me.Panel21.BackColor = System.Drawing.Color.Cyan
        Me.Panel21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel21.Controls.Add(Me.lblTestSection_slot3)
        Me.Panel21.Location = New System.Drawing.Point(479, 633)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(118, 32)
        Me.Panel21.TabIndex = 240
        '
        'lblTestSection_slot3
        '
        Me.lblTestSection_slot3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lblTestSection_slot3.FormattingEnabled = True
        Me.lblTestSection_slot3.Location = New System.Drawing.Point(3, 6)
        Me.lblTestSection_slot3.Name = "lblTestSection_slot3"
        Me.lblTestSection_slot3.Size = New System.Drawing.Size(107, 21)
        Me.lblTestSection_slot3.TabIndex = 8
        '
        'Button14
        '
        Me.Button14.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button14.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button14.FlatAppearance.BorderSize = 0
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button14.Location = New System.Drawing.Point(716, 639)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(19, 18)
        Me.Button14.TabIndex = 243
        Me.Button14.UseVisualStyleBackColor = False
        Me.Button14.Visible = False
        '
        'pnlComboMissingVoltage_slot4
        '
        Me.pnlComboMissingVoltage_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboMissingVoltage_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboMissingVoltage_slot4.Controls.Add(Me.comboMissingVoltage_slot4)
        Me.pnlComboMissingVoltage_slot4.Controls.Add(Me.Label1)
        Me.pnlComboMissingVoltage_slot4.Location = New System.Drawing.Point(596, 478)
        Me.pnlComboMissingVoltage_slot4.Name = "pnlComboMissingVoltage_slot4"
        Me.pnlComboMissingVoltage_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboMissingVoltage_slot4.TabIndex = 213
        '
        'comboMissingVoltage_slot4
        '
        Me.comboMissingVoltage_slot4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboMissingVoltage_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboMissingVoltage_slot4.FormattingEnabled = True
        Me.comboMissingVoltage_slot4.Location = New System.Drawing.Point(3, 6)
        Me.comboMissingVoltage_slot4.Name = "comboMissingVoltage_slot4"
        Me.comboMissingVoltage_slot4.Size = New System.Drawing.Size(105, 21)
        Me.comboMissingVoltage_slot4.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(27, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "N/A"
        '
        'pnlComboMissingVoltage_slot1
        '
        Me.pnlComboMissingVoltage_slot1.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboMissingVoltage_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboMissingVoltage_slot1.Controls.Add(Me.comboMissingVoltage_slot1)
        Me.pnlComboMissingVoltage_slot1.Controls.Add(Me.Label2)
        Me.pnlComboMissingVoltage_slot1.Location = New System.Drawing.Point(245, 478)
        Me.pnlComboMissingVoltage_slot1.Name = "pnlComboMissingVoltage_slot1"
        Me.pnlComboMissingVoltage_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboMissingVoltage_slot1.TabIndex = 211
        '
        'comboMissingVoltage_slot1
        '
        Me.comboMissingVoltage_slot1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboMissingVoltage_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboMissingVoltage_slot1.FormattingEnabled = True
        Me.comboMissingVoltage_slot1.Location = New System.Drawing.Point(5, 6)
        Me.comboMissingVoltage_slot1.Name = "comboMissingVoltage_slot1"
        Me.comboMissingVoltage_slot1.Size = New System.Drawing.Size(105, 21)
        Me.comboMissingVoltage_slot1.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(35, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "N/A"
        '
        'Panel25
        '
        Me.Panel25.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel25.Controls.Add(Me.lblMissingVoltage)
        Me.Panel25.Location = New System.Drawing.Point(27, 478)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(218, 32)
        Me.Panel25.TabIndex = 210
        '
        'lblMissingVoltage
        '
        Me.lblMissingVoltage.AutoSize = True
        Me.lblMissingVoltage.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMissingVoltage.Location = New System.Drawing.Point(3, 6)
        Me.lblMissingVoltage.Name = "lblMissingVoltage"
        Me.lblMissingVoltage.Size = New System.Drawing.Size(132, 18)
        Me.lblMissingVoltage.TabIndex = 4
        Me.lblMissingVoltage.Text = "Missing Voltage:"
        '
        'pnlComboMissingVoltage_slot2
        '
        Me.pnlComboMissingVoltage_slot2.BackColor = System.Drawing.SystemColors.Window
        Me.pnlComboMissingVoltage_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboMissingVoltage_slot2.Controls.Add(Me.comboMissingVoltage_slot2)
        Me.pnlComboMissingVoltage_slot2.Controls.Add(Me.Label4)
        Me.pnlComboMissingVoltage_slot2.Location = New System.Drawing.Point(362, 478)
        Me.pnlComboMissingVoltage_slot2.Name = "pnlComboMissingVoltage_slot2"
        Me.pnlComboMissingVoltage_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboMissingVoltage_slot2.TabIndex = 214
        '
        'comboMissingVoltage_slot2
        '
        Me.comboMissingVoltage_slot2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboMissingVoltage_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboMissingVoltage_slot2.FormattingEnabled = True
        Me.comboMissingVoltage_slot2.Location = New System.Drawing.Point(3, 6)
        Me.comboMissingVoltage_slot2.Name = "comboMissingVoltage_slot2"
        Me.comboMissingVoltage_slot2.Size = New System.Drawing.Size(105, 21)
        Me.comboMissingVoltage_slot2.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "N/A"
        '
        'pnlComboMissingVoltage_slot3
        '
        Me.pnlComboMissingVoltage_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboMissingVoltage_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboMissingVoltage_slot3.Controls.Add(Me.comboMissingVoltage_slot3)
        Me.pnlComboMissingVoltage_slot3.Controls.Add(Me.Label8)
        Me.pnlComboMissingVoltage_slot3.Location = New System.Drawing.Point(479, 478)
        Me.pnlComboMissingVoltage_slot3.Name = "pnlComboMissingVoltage_slot3"
        Me.pnlComboMissingVoltage_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboMissingVoltage_slot3.TabIndex = 212
        '
        'comboMissingVoltage_slot3
        '
        Me.comboMissingVoltage_slot3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboMissingVoltage_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboMissingVoltage_slot3.FormattingEnabled = True
        Me.comboMissingVoltage_slot3.Location = New System.Drawing.Point(5, 6)
        Me.comboMissingVoltage_slot3.Name = "comboMissingVoltage_slot3"
        Me.comboMissingVoltage_slot3.Size = New System.Drawing.Size(105, 21)
        Me.comboMissingVoltage_slot3.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 11)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(27, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "N/A"
        '
        'Button15
        '
        Me.Button15.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button15.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button15.FlatAppearance.BorderSize = 0
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.Location = New System.Drawing.Point(716, 485)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(19, 18)
        Me.Button15.TabIndex = 215
        Me.Button15.UseVisualStyleBackColor = False
        Me.Button15.Visible = False
        '
        'pnlComboInvertChannel_slot4
        '
        Me.pnlComboInvertChannel_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboInvertChannel_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboInvertChannel_slot4.Controls.Add(Me.comboInvertChannel_slot4)
        Me.pnlComboInvertChannel_slot4.Controls.Add(Me.Label3)
        Me.pnlComboInvertChannel_slot4.Location = New System.Drawing.Point(596, 509)
        Me.pnlComboInvertChannel_slot4.Name = "pnlComboInvertChannel_slot4"
        Me.pnlComboInvertChannel_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboInvertChannel_slot4.TabIndex = 219
        '
        'comboInvertChannel_slot4
        '
        Me.comboInvertChannel_slot4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboInvertChannel_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboInvertChannel_slot4.FormattingEnabled = True
        Me.comboInvertChannel_slot4.Location = New System.Drawing.Point(3, 6)
        Me.comboInvertChannel_slot4.Name = "comboInvertChannel_slot4"
        Me.comboInvertChannel_slot4.Size = New System.Drawing.Size(105, 21)
        Me.comboInvertChannel_slot4.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "N/A"
        '
        'pnlComboInvertChannel_slot1
        '
        Me.pnlComboInvertChannel_slot1.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboInvertChannel_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboInvertChannel_slot1.Controls.Add(Me.comboInvertChannel_slot1)
        Me.pnlComboInvertChannel_slot1.Controls.Add(Me.Label11)
        Me.pnlComboInvertChannel_slot1.Location = New System.Drawing.Point(245, 509)
        Me.pnlComboInvertChannel_slot1.Name = "pnlComboInvertChannel_slot1"
        Me.pnlComboInvertChannel_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboInvertChannel_slot1.TabIndex = 217
        '
        'comboInvertChannel_slot1
        '
        Me.comboInvertChannel_slot1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboInvertChannel_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboInvertChannel_slot1.FormattingEnabled = True
        Me.comboInvertChannel_slot1.Location = New System.Drawing.Point(5, 6)
        Me.comboInvertChannel_slot1.Name = "comboInvertChannel_slot1"
        Me.comboInvertChannel_slot1.Size = New System.Drawing.Size(105, 21)
        Me.comboInvertChannel_slot1.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(35, 10)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(27, 13)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "N/A"
        '
        'Panel31
        '
        Me.Panel31.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel31.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel31.Controls.Add(Me.lblInvertChannel)
        Me.Panel31.Location = New System.Drawing.Point(27, 509)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(218, 32)
        Me.Panel31.TabIndex = 216
        '
        'lblInvertChannel
        '
        Me.lblInvertChannel.AutoSize = True
        Me.lblInvertChannel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvertChannel.Location = New System.Drawing.Point(3, 6)
        Me.lblInvertChannel.Name = "lblInvertChannel"
        Me.lblInvertChannel.Size = New System.Drawing.Size(120, 18)
        Me.lblInvertChannel.TabIndex = 4
        Me.lblInvertChannel.Text = "Invert Channel:"
        '
        'pnlComboInvertChannel_slot2
        '
        Me.pnlComboInvertChannel_slot2.BackColor = System.Drawing.SystemColors.Window
        Me.pnlComboInvertChannel_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboInvertChannel_slot2.Controls.Add(Me.comboInvertChannel_slot2)
        Me.pnlComboInvertChannel_slot2.Controls.Add(Me.Label27)
        Me.pnlComboInvertChannel_slot2.Location = New System.Drawing.Point(362, 509)
        Me.pnlComboInvertChannel_slot2.Name = "pnlComboInvertChannel_slot2"
        Me.pnlComboInvertChannel_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboInvertChannel_slot2.TabIndex = 220
        '
        'comboInvertChannel_slot2
        '
        Me.comboInvertChannel_slot2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboInvertChannel_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboInvertChannel_slot2.FormattingEnabled = True
        Me.comboInvertChannel_slot2.Location = New System.Drawing.Point(3, 6)
        Me.comboInvertChannel_slot2.Name = "comboInvertChannel_slot2"
        Me.comboInvertChannel_slot2.Size = New System.Drawing.Size(105, 21)
        Me.comboInvertChannel_slot2.TabIndex = 3
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
#End Region
    End Sub
End Class
