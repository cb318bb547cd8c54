Partial Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEAC_SCMConfigurationAdvanced))
        Me.Label27.Location = New System.Drawing.Point(13, 10)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(27, 13)
        Me.Label27.TabIndex = 9
        Me.Label27.Text = "N/A"
        '
        'pnlComboInvertChannel_slot3
        '
        Me.pnlComboInvertChannel_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboInvertChannel_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboInvertChannel_slot3.Controls.Add(Me.comboInvertChannel_slot3)
        Me.pnlComboInvertChannel_slot3.Controls.Add(Me.Label40)
        Me.pnlComboInvertChannel_slot3.Location = New System.Drawing.Point(479, 509)
        Me.pnlComboInvertChannel_slot3.Name = "pnlComboInvertChannel_slot3"
        Me.pnlComboInvertChannel_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboInvertChannel_slot3.TabIndex = 218
        '
        'comboInvertChannel_slot3
        '
        Me.comboInvertChannel_slot3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboInvertChannel_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboInvertChannel_slot3.FormattingEnabled = True
        Me.comboInvertChannel_slot3.Location = New System.Drawing.Point(5, 6)
        Me.comboInvertChannel_slot3.Name = "comboInvertChannel_slot3"
        Me.comboInvertChannel_slot3.Size = New System.Drawing.Size(105, 21)
        Me.comboInvertChannel_slot3.TabIndex = 12
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(12, 11)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(27, 13)
        Me.Label40.TabIndex = 9
        Me.Label40.Text = "N/A"
        '
        'Button16
        '
        Me.Button16.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button16.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button16.FlatAppearance.BorderSize = 0
        Me.Button16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button16.Location = New System.Drawing.Point(716, 516)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(19, 18)
        Me.Button16.TabIndex = 221
        Me.Button16.UseVisualStyleBackColor = False
        Me.Button16.Visible = False
        '
        'pnlComboSwapChannel_slot4
        '
        Me.pnlComboSwapChannel_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboSwapChannel_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSwapChannel_slot4.Controls.Add(Me.comboSwapChannel_slot4)
        Me.pnlComboSwapChannel_slot4.Controls.Add(Me.Label42)
        Me.pnlComboSwapChannel_slot4.Location = New System.Drawing.Point(596, 540)
        Me.pnlComboSwapChannel_slot4.Name = "pnlComboSwapChannel_slot4"
        Me.pnlComboSwapChannel_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboSwapChannel_slot4.TabIndex = 225
        '
        'comboSwapChannel_slot4
        '
        Me.comboSwapChannel_slot4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboSwapChannel_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboSwapChannel_slot4.FormattingEnabled = True
        Me.comboSwapChannel_slot4.Location = New System.Drawing.Point(3, 6)
        Me.comboSwapChannel_slot4.Name = "comboSwapChannel_slot4"
        Me.comboSwapChannel_slot4.Size = New System.Drawing.Size(105, 21)
        Me.comboSwapChannel_slot4.TabIndex = 13
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(12, 10)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(27, 13)
        Me.Label42.TabIndex = 10
        Me.Label42.Text = "N/A"
        '
        'pnlComboSwapChannel_slot1
        '
        Me.pnlComboSwapChannel_slot1.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboSwapChannel_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSwapChannel_slot1.Controls.Add(Me.comboSwapChannel_slot1)
        Me.pnlComboSwapChannel_slot1.Controls.Add(Me.Label44)
        Me.pnlComboSwapChannel_slot1.Location = New System.Drawing.Point(245, 540)
        Me.pnlComboSwapChannel_slot1.Name = "pnlComboSwapChannel_slot1"
        Me.pnlComboSwapChannel_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboSwapChannel_slot1.TabIndex = 223
        '
        'comboSwapChannel_slot1
        '
        Me.comboSwapChannel_slot1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboSwapChannel_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboSwapChannel_slot1.FormattingEnabled = True
        Me.comboSwapChannel_slot1.Location = New System.Drawing.Point(5, 6)
        Me.comboSwapChannel_slot1.Name = "comboSwapChannel_slot1"
        Me.comboSwapChannel_slot1.Size = New System.Drawing.Size(105, 21)
        Me.comboSwapChannel_slot1.TabIndex = 11
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(35, 10)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(27, 13)
        Me.Label44.TabIndex = 7
        Me.Label44.Text = "N/A"
        '
        'Panel37
        '
        Me.Panel37.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel37.Controls.Add(Me.lblSwapChannel)
        Me.Panel37.Location = New System.Drawing.Point(27, 540)
        Me.Panel37.Name = "Panel37"
        Me.Panel37.Size = New System.Drawing.Size(218, 32)
        Me.Panel37.TabIndex = 222
        '
        'lblSwapChannel
        '
        Me.lblSwapChannel.AutoSize = True
        Me.lblSwapChannel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSwapChannel.Location = New System.Drawing.Point(3, 6)
        Me.lblSwapChannel.Name = "lblSwapChannel"
        Me.lblSwapChannel.Size = New System.Drawing.Size(120, 18)
        Me.lblSwapChannel.TabIndex = 4
        Me.lblSwapChannel.Text = "Swap Channel:"
        '
        'pnlComboSwapChannel_slot2
        '
        Me.pnlComboSwapChannel_slot2.BackColor = System.Drawing.SystemColors.Window
        Me.pnlComboSwapChannel_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSwapChannel_slot2.Controls.Add(Me.comboSwapChannel_slot2)
        Me.pnlComboSwapChannel_slot2.Controls.Add(Me.Label49)
        Me.pnlComboSwapChannel_slot2.Location = New System.Drawing.Point(362, 540)
        Me.pnlComboSwapChannel_slot2.Name = "pnlComboSwapChannel_slot2"
        Me.pnlComboSwapChannel_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboSwapChannel_slot2.TabIndex = 226
        '
        'comboSwapChannel_slot2
        '
        Me.comboSwapChannel_slot2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboSwapChannel_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboSwapChannel_slot2.FormattingEnabled = True
        Me.comboSwapChannel_slot2.Location = New System.Drawing.Point(3, 6)
        Me.comboSwapChannel_slot2.Name = "comboSwapChannel_slot2"
        Me.comboSwapChannel_slot2.Size = New System.Drawing.Size(105, 21)
        Me.comboSwapChannel_slot2.TabIndex = 3
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(13, 10)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(27, 13)
        Me.Label49.TabIndex = 9
        Me.Label49.Text = "N/A"
        '
        'pnlComboSwapChannel_slot3
        '
        Me.pnlComboSwapChannel_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboSwapChannel_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboSwapChannel_slot3.Controls.Add(Me.comboSwapChannel_slot3)
        Me.pnlComboSwapChannel_slot3.Controls.Add(Me.Label51)
        Me.pnlComboSwapChannel_slot3.Location = New System.Drawing.Point(479, 540)
        Me.pnlComboSwapChannel_slot3.Name = "pnlComboSwapChannel_slot3"
        Me.pnlComboSwapChannel_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboSwapChannel_slot3.TabIndex = 224
        '
        'comboSwapChannel_slot3
        '
        Me.comboSwapChannel_slot3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboSwapChannel_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboSwapChannel_slot3.FormattingEnabled = True
        Me.comboSwapChannel_slot3.Location = New System.Drawing.Point(5, 6)
        Me.comboSwapChannel_slot3.Name = "comboSwapChannel_slot3"
        Me.comboSwapChannel_slot3.Size = New System.Drawing.Size(105, 21)
        Me.comboSwapChannel_slot3.TabIndex = 12
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(12, 11)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(27, 13)
        Me.Label51.TabIndex = 9
        Me.Label51.Text = "N/A"
        '
        'Button17
        '
        Me.Button17.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button17.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button17.FlatAppearance.BorderSize = 0
        Me.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button17.Location = New System.Drawing.Point(716, 547)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(19, 18)
        Me.Button17.TabIndex = 227
        Me.Button17.UseVisualStyleBackColor = False
        Me.Button17.Visible = False
        '
        'pnlComboRevPS_slot4
        '
        Me.pnlComboRevPS_slot4.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboRevPS_slot4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboRevPS_slot4.Controls.Add(Me.comboRevPS_slot4)
        Me.pnlComboRevPS_slot4.Controls.Add(Me.Label12)
        Me.pnlComboRevPS_slot4.Location = New System.Drawing.Point(596, 571)
        Me.pnlComboRevPS_slot4.Name = "pnlComboRevPS_slot4"
        Me.pnlComboRevPS_slot4.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboRevPS_slot4.TabIndex = 231
        '
        'comboRevPS_slot4
        '
        Me.comboRevPS_slot4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboRevPS_slot4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboRevPS_slot4.FormattingEnabled = True
        Me.comboRevPS_slot4.Location = New System.Drawing.Point(3, 6)
        Me.comboRevPS_slot4.Name = "comboRevPS_slot4"
        Me.comboRevPS_slot4.Size = New System.Drawing.Size(105, 21)
        Me.comboRevPS_slot4.TabIndex = 13
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 10)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(27, 13)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "N/A"
        '
        'pnlComboRevPS_slot1
        '
        Me.pnlComboRevPS_slot1.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboRevPS_slot1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboRevPS_slot1.Controls.Add(Me.comboRevPS_slot1)
        Me.pnlComboRevPS_slot1.Controls.Add(Me.Label47)
        Me.pnlComboRevPS_slot1.Location = New System.Drawing.Point(245, 571)
        Me.pnlComboRevPS_slot1.Name = "pnlComboRevPS_slot1"
        Me.pnlComboRevPS_slot1.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboRevPS_slot1.TabIndex = 229
        '
        'comboRevPS_slot1
        '
        Me.comboRevPS_slot1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboRevPS_slot1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboRevPS_slot1.FormattingEnabled = True
        Me.comboRevPS_slot1.Location = New System.Drawing.Point(5, 6)
        Me.comboRevPS_slot1.Name = "comboRevPS_slot1"
        Me.comboRevPS_slot1.Size = New System.Drawing.Size(105, 21)
        Me.comboRevPS_slot1.TabIndex = 11
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.Location = New System.Drawing.Point(35, 10)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(27, 13)
        Me.Label47.TabIndex = 7
        Me.Label47.Text = "N/A"
        '
        'Panel43
        '
        Me.Panel43.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.Panel43.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel43.Controls.Add(Me.Label56)
        Me.Panel43.Location = New System.Drawing.Point(27, 571)
        Me.Panel43.Name = "Panel43"
        Me.Panel43.Size = New System.Drawing.Size(218, 32)
        Me.Panel43.TabIndex = 228
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.Location = New System.Drawing.Point(3, 6)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(206, 18)
        Me.Label56.TabIndex = 4
        Me.Label56.Text = "Reverse Phase Sequence:"
        '
        'pnlComboRevPS_slot2
        '
        Me.pnlComboRevPS_slot2.BackColor = System.Drawing.SystemColors.Window
        Me.pnlComboRevPS_slot2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboRevPS_slot2.Controls.Add(Me.comboRevPS_slot2)
        Me.pnlComboRevPS_slot2.Controls.Add(Me.Label57)
        Me.pnlComboRevPS_slot2.Location = New System.Drawing.Point(362, 571)
        Me.pnlComboRevPS_slot2.Name = "pnlComboRevPS_slot2"
        Me.pnlComboRevPS_slot2.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboRevPS_slot2.TabIndex = 232
        '
        'comboRevPS_slot2
        '
        Me.comboRevPS_slot2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboRevPS_slot2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboRevPS_slot2.FormattingEnabled = True
        Me.comboRevPS_slot2.Location = New System.Drawing.Point(3, 6)
        Me.comboRevPS_slot2.Name = "comboRevPS_slot2"
        Me.comboRevPS_slot2.Size = New System.Drawing.Size(105, 21)
        Me.comboRevPS_slot2.TabIndex = 3
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.Location = New System.Drawing.Point(13, 10)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(27, 13)
        Me.Label57.TabIndex = 9
        Me.Label57.Text = "N/A"
        '
        'pnlComboRevPS_slot3
        '
        Me.pnlComboRevPS_slot3.BackColor = System.Drawing.Color.Cyan
        Me.pnlComboRevPS_slot3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlComboRevPS_slot3.Controls.Add(Me.comboRevPS_slot3)
        Me.pnlComboRevPS_slot3.Controls.Add(Me.Label73)
        Me.pnlComboRevPS_slot3.Location = New System.Drawing.Point(479, 571)
        Me.pnlComboRevPS_slot3.Name = "pnlComboRevPS_slot3"
        Me.pnlComboRevPS_slot3.Size = New System.Drawing.Size(118, 32)
        Me.pnlComboRevPS_slot3.TabIndex = 230
        '
        'comboRevPS_slot3
        '
        Me.comboRevPS_slot3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboRevPS_slot3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboRevPS_slot3.FormattingEnabled = True
        Me.comboRevPS_slot3.Location = New System.Drawing.Point(5, 6)
        Me.comboRevPS_slot3.Name = "comboRevPS_slot3"
        Me.comboRevPS_slot3.Size = New System.Drawing.Size(105, 21)
        Me.comboRevPS_slot3.TabIndex = 12
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label73.Location = New System.Drawing.Point(12, 11)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(27, 13)
        Me.Label73.TabIndex = 9
        Me.Label73.Text = "N/A"
        '
        'Button18
        '
        Me.Button18.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button18.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button18.FlatAppearance.BorderSize = 0
        Me.Button18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button18.Location = New System.Drawing.Point(716, 578)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(19, 18)
        Me.Button18.TabIndex = 233
        Me.Button18.UseVisualStyleBackColor = False
        Me.Button18.Visible = False
        '
        'comboEAMFilter
        '
        Me.comboEAMFilter.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboEAMFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.comboEAMFilter.FormattingEnabled = True
        Me.comboEAMFilter.Location = New System.Drawing.Point(463, 17)
        Me.comboEAMFilter.Name = "comboEAMFilter"
        Me.comboEAMFilter.Size = New System.Drawing.Size(105, 21)
        Me.comboEAMFilter.TabIndex = 11
        '
        'tbTriggerDuration
        '
        Me.tbTriggerDuration.Location = New System.Drawing.Point(311, 17)
        Me.tbTriggerDuration.Name = "tbTriggerDuration"
        Me.tbTriggerDuration.Size = New System.Drawing.Size(100, 20)
        Me.tbTriggerDuration.TabIndex = 244
        '
        'lblTriggerDuration
        '
        Me.lblTriggerDuration.AutoSize = True
        Me.lblTriggerDuration.Location = New System.Drawing.Point(219, 20)
        Me.lblTriggerDuration.Name = "lblTriggerDuration"
        Me.lblTriggerDuration.Size = New System.Drawing.Size(86, 13)
        Me.lblTriggerDuration.TabIndex = 245
        Me.lblTriggerDuration.Text = "Trigger Duration:"
        '
        'Button19
        '
        Me.Button19.BackColor = System.Drawing.SystemColors.Control
        Me.Button19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button19.Location = New System.Drawing.Point(574, 8)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(140, 33)
        Me.Button19.TabIndex = 246
        Me.Button19.Text = "Show Basic Config Info"
        Me.Button19.UseVisualStyleBackColor = False
        '
        'FormEAC_SCMConfigurationAdvanced
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(756, 840)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.lblTriggerDuration)
        Me.Controls.Add(Me.tbTriggerDuration)
        Me.Controls.Add(Me.comboEAMFilter)
        Me.Controls.Add(Me.pnlComboRevPS_slot4)
        Me.Controls.Add(Me.pnlComboSwapChannel_slot4)
        Me.Controls.Add(Me.pnlComboRevPS_slot1)
        Me.Controls.Add(Me.Panel43)
        Me.Controls.Add(Me.pnlComboInvertChannel_slot4)
        Me.Controls.Add(Me.pnlComboRevPS_slot2)
        Me.Controls.Add(Me.pnlComboSwapChannel_slot1)
        Me.Controls.Add(Me.pnlComboRevPS_slot3)
        Me.Controls.Add(Me.Panel37)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.pnlComboMissingVoltage_slot4)
        Me.Controls.Add(Me.pnlComboSwapChannel_slot2)
        Me.Controls.Add(Me.pnlComboInvertChannel_slot1)
        Me.Controls.Add(Me.pnlComboSwapChannel_slot3)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Panel31)
        Me.Controls.Add(Me.pnlComboMissingVoltage_slot1)
        Me.Controls.Add(Me.pnlComboInvertChannel_slot2)
        Me.Controls.Add(Me.pnlComboInvertChannel_slot3)
        Me.Controls.Add(Me.Panel12)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Panel25)
        Me.Controls.Add(Me.Panel13)
        Me.Controls.Add(Me.pnlComboMissingVoltage_slot2)
        Me.Controls.Add(Me.pnlComboMissingVoltage_slot3)
        Me.Controls.Add(Me.Panel20)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Panel21)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.pnlSCMDescription_title)
        Me.Controls.Add(Me.pnlTrio_title)
        Me.Controls.Add(Me.pnlTrio_slot1)
        Me.Controls.Add(Me.pnlTrio_slot2)
        Me.Controls.Add(Me.pnlTrio_slot3)
        Me.Controls.Add(Me.pnlTrio_slot4)
        Me.Controls.Add(Me.pnlHeader_scmSelection)
        Me.Controls.Add(Me.pnlSCMDesc_slot2)
        Me.Controls.Add(Me.pnlSCMDesc_slot1)
        Me.Controls.Add(Me.pnlHeader_slot1)
        Me.Controls.Add(Me.pnlHeader_slot3)
        Me.Controls.Add(Me.pnlSCMDesc_slot4)
        Me.Controls.Add(Me.pnlHeader_slot4)
        Me.Controls.Add(Me.pnlHeader_slot2)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.pnlComboSCMConfig_slot4)
        Me.Controls.Add(Me.pnlComboSCMConfig_slot3)
        Me.Controls.Add(Me.pnlComboSCMConfig_slot2)
        Me.Controls.Add(Me.pnlComboSCMConfig_slot1)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.pnlTxtBoxSensorOutRating_slot3)
        Me.Controls.Add(Me.pnlTxtBoxSensorOutRating_slot4)
        Me.Controls.Add(Me.pnlTxtBoxSensorOutRating_slot2)
        Me.Controls.Add(Me.pnlTxtBoxSensorOutRating_slot1)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.pnlSCMDesc_slot3)
        Me.Controls.Add(Me.pnlComboPhaseAngle_slot3)
        Me.Controls.Add(Me.pnlComboMissingCurrent_slot4)
        Me.Controls.Add(Me.pnlComboMissingCurrent_slot1)
        Me.Controls.Add(Me.pnlComboPhaseSeq_slot3)
        Me.Controls.Add(Me.pnlComboPhaseAngle_slot4)
        Me.Controls.Add(Me.pnlComboPhaseConfig_slot3)
        Me.Controls.Add(Me.pnlTxtBoxSensorInRating_slot3)
        Me.Controls.Add(Me.pnlComboPhaseConfig_slot4)
        Me.Controls.Add(Me.Panel41)
        Me.Controls.Add(Me.pnlComboMissingCurrent_slot2)
        Me.Controls.Add(Me.pnlComboPhaseSeq_slot4)
        Me.Controls.Add(Me.pnlComboPhaseAngle_slot2)
        Me.Controls.Add(Me.pnlComboPhaseAngle_slot1)
        Me.Controls.Add(Me.pnlComboPhaseConfig_slot1)
        Me.Controls.Add(Me.pnlComboPhaseSeq_slot1)
        Me.Controls.Add(Me.Panel34)
        Me.Controls.Add(Me.Panel44)
        Me.Controls.Add(Me.pnlComboPhaseConfig_slot2)
        Me.Controls.Add(Me.Panel16)
        Me.Controls.Add(Me.pnlTxtBoxSensorInRating_slot1)
        Me.Controls.Add(Me.Panel29)
        Me.Controls.Add(Me.Panel24)
        Me.Controls.Add(Me.Panel17)
        Me.Controls.Add(Me.pnlTxtBoxSensorInRating_slot4)
        Me.Controls.Add(Me.pnlTxtBoxSensorInRating_slot2)
        Me.Controls.Add(Me.Panel18)
        Me.Controls.Add(Me.Panel19)
        Me.Controls.Add(Me.pnlComboPhaseSeq_slot2)
        Me.Controls.Add(Me.Panel15)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Panel14)
        Me.Controls.Add(Me.pnlDev)
        Me.Controls.Add(Me.Panel74)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.pnlComboChannelsCaptured_slot1)
        Me.Controls.Add(Me.pnlComboChannelsCaptured_slot4)
        Me.Controls.Add(Me.Panel69)
        Me.Controls.Add(Me.pnlTxtSensorRatio_slot3)
        Me.Controls.Add(Me.pnlComboChannelsCaptured_slot2)
        Me.Controls.Add(Me.pnlTxtSensorRatio_slot4)
        Me.Controls.Add(Me.pnlTxtSensorRatio_slot1)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.pnlComboMissingCurrent_slot3)
        Me.Controls.Add(Me.Panel9)
        Me.Controls.Add(Me.pnlTxtSensorRatio_slot2)
        Me.Controls.Add(Me.pnlSCMType_title)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.pnlComboChannelsCaptured_slot3)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Panel7)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEAC_SCMConfigurationAdvanced"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Advanced SCM Configuration"
        Me.pnlSCMDescription_title.ResumeLayout(False)
        Me.pnlSCMDescription_title.PerformLayout()
        Me.pnlHeader_scmSelection.ResumeLayout(False)
        Me.pnlHeader_scmSelection.PerformLayout()
        Me.pnlTrio_title.ResumeLayout(False)
        Me.pnlTrio_slot2.ResumeLayout(False)
        Me.pnlTrio_slot3.ResumeLayout(False)
        Me.pnlTrio_slot4.ResumeLayout(False)
        Me.pnlSCMDesc_slot2.ResumeLayout(False)
        Me.pnlSCMDesc_slot2.PerformLayout()
        Me.pnlSCMDesc_slot1.ResumeLayout(False)
        Me.pnlSCMDesc_slot1.PerformLayout()
        Me.pnlHeader_slot1.ResumeLayout(False)
        Me.pnlHeader_slot1.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.pnlHeader_slot3.ResumeLayout(False)
        Me.pnlHeader_slot3.PerformLayout()
        Me.pnlSCMDesc_slot4.ResumeLayout(False)
        Me.pnlSCMDesc_slot4.PerformLayout()
        Me.pnlHeader_slot4.ResumeLayout(False)
        Me.pnlHeader_slot4.PerformLayout()
        Me.pnlHeader_slot2.ResumeLayout(False)
        Me.pnlHeader_slot2.PerformLayout()
        Me.pnlComboSCMConfig_slot4.ResumeLayout(False)
        Me.pnlComboSCMConfig_slot4.PerformLayout()
        Me.pnlComboSCMConfig_slot3.ResumeLayout(False)
        Me.pnlComboSCMConfig_slot3.PerformLayout()
        Me.pnlComboSCMConfig_slot2.ResumeLayout(False)
        Me.pnlComboSCMConfig_slot2.PerformLayout()
        Me.pnlComboSCMConfig_slot1.ResumeLayout(False)
        Me.pnlComboSCMConfig_slot1.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.pnlTxtBoxSensorOutRating_slot3.ResumeLayout(False)
        Me.pnlTxtBoxSensorOutRating_slot3.PerformLayout()
        Me.pnlTxtBoxSensorOutRating_slot4.ResumeLayout(False)
        Me.pnlTxtBoxSensorOutRating_slot4.PerformLayout()
        Me.pnlTxtBoxSensorOutRating_slot2.ResumeLayout(False)
        Me.pnlTxtBoxSensorOutRating_slot2.PerformLayout()
        Me.pnlTxtBoxSensorOutRating_slot1.ResumeLayout(False)
        Me.pnlTxtBoxSensorOutRating_slot1.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.pnlSCMDesc_slot3.ResumeLayout(False)
        Me.pnlSCMDesc_slot3.PerformLayout()
        Me.pnlComboPhaseAngle_slot3.ResumeLayout(False)
        Me.pnlComboPhaseAngle_slot3.PerformLayout()
        Me.pnlComboMissingCurrent_slot4.ResumeLayout(False)
        Me.pnlComboMissingCurrent_slot4.PerformLayout()
        Me.pnlComboMissingCurrent_slot1.ResumeLayout(False)
        Me.pnlComboMissingCurrent_slot1.PerformLayout()
        Me.pnlComboPhaseSeq_slot3.ResumeLayout(False)
        Me.pnlComboPhaseSeq_slot3.PerformLayout()
        Me.pnlComboPhaseAngle_slot4.ResumeLayout(False)
        Me.pnlComboPhaseAngle_slot4.PerformLayout()
        Me.pnlComboPhaseConfig_slot3.ResumeLayout(False)
        Me.pnlComboPhaseConfig_slot3.PerformLayout()
        Me.pnlTxtBoxSensorInRating_slot3.ResumeLayout(False)
        Me.pnlTxtBoxSensorInRating_slot3.PerformLayout()
        Me.pnlComboPhaseConfig_slot4.ResumeLayout(False)
        Me.pnlComboPhaseConfig_slot4.PerformLayout()
        Me.Panel41.ResumeLayout(False)
        Me.Panel41.PerformLayout()
        Me.pnlComboMissingCurrent_slot2.ResumeLayout(False)
        Me.pnlComboMissingCurrent_slot2.PerformLayout()
        Me.pnlComboPhaseSeq_slot4.ResumeLayout(False)
        Me.pnlComboPhaseSeq_slot4.PerformLayout()
        Me.pnlComboPhaseAngle_slot2.ResumeLayout(False)
        Me.pnlComboPhaseAngle_slot2.PerformLayout()
        Me.pnlComboPhaseAngle_slot1.ResumeLayout(False)
        Me.pnlComboPhaseAngle_slot1.PerformLayout()
        Me.pnlComboPhaseConfig_slot1.ResumeLayout(False)
        Me.pnlComboPhaseConfig_slot1.PerformLayout()
        Me.pnlComboPhaseSeq_slot1.ResumeLayout(False)
        Me.pnlComboPhaseSeq_slot1.PerformLayout()
        Me.Panel34.ResumeLayout(False)
        Me.Panel34.PerformLayout()
        Me.Panel44.ResumeLayout(False)
        Me.Panel44.PerformLayout()
        Me.pnlComboPhaseConfig_slot2.ResumeLayout(False)
        Me.pnlComboPhaseConfig_slot2.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.pnlTxtBoxSensorInRating_slot1.ResumeLayout(False)
        Me.pnlTxtBoxSensorInRating_slot1.PerformLayout()
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.pnlTxtBoxSensorInRating_slot4.ResumeLayout(False)
        Me.pnlTxtBoxSensorInRating_slot4.PerformLayout()
        Me.pnlTxtBoxSensorInRating_slot2.ResumeLayout(False)
        Me.pnlTxtBoxSensorInRating_slot2.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.pnlComboPhaseSeq_slot2.ResumeLayout(False)
        Me.pnlComboPhaseSeq_slot2.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel45.ResumeLayout(False)
        Me.Panel45.PerformLayout()
        Me.Panel63.ResumeLayout(False)
        Me.Panel63.PerformLayout()
        Me.Panel46.ResumeLayout(False)
        Me.Panel46.PerformLayout()
        Me.Panel64.ResumeLayout(False)
        Me.Panel64.PerformLayout()
        Me.Panel47.ResumeLayout(False)
        Me.Panel47.PerformLayout()
        Me.Panel62.ResumeLayout(False)
        Me.Panel62.PerformLayout()
        Me.Panel48.ResumeLayout(False)
        Me.Panel48.PerformLayout()
        Me.Panel61.ResumeLayout(False)
        Me.Panel61.PerformLayout()
        Me.Panel49.ResumeLayout(False)
        Me.Panel49.PerformLayout()
        Me.Panel60.ResumeLayout(False)
        Me.Panel60.PerformLayout()
        Me.Panel50.ResumeLayout(False)
        Me.Panel50.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel59.ResumeLayout(False)
        Me.Panel59.PerformLayout()
        Me.pnlDev.ResumeLayout(False)
        Me.Panel51.ResumeLayout(False)
        Me.Panel51.PerformLayout()
        Me.Panel58.ResumeLayout(False)
        Me.Panel58.PerformLayout()
        Me.Panel52.ResumeLayout(False)
        Me.Panel52.PerformLayout()
        Me.Panel57.ResumeLayout(False)
        Me.Panel57.PerformLayout()
        Me.Panel53.ResumeLayout(False)
        Me.Panel53.PerformLayout()
        Me.Panel56.ResumeLayout(False)
        Me.Panel56.PerformLayout()
        Me.Panel54.ResumeLayout(False)
        Me.Panel54.PerformLayout()
        Me.Panel55.ResumeLayout(False)
        Me.Panel55.PerformLayout()
        Me.Panel74.ResumeLayout(False)
        Me.Panel74.PerformLayout()
        Me.pnlComboChannelsCaptured_slot1.ResumeLayout(False)
        Me.pnlComboChannelsCaptured_slot1.PerformLayout()
        Me.pnlComboChannelsCaptured_slot4.ResumeLayout(False)
        Me.pnlComboChannelsCaptured_slot4.PerformLayout()
        Me.Panel69.ResumeLayout(False)
        Me.Panel69.PerformLayout()
        Me.pnlTxtSensorRatio_slot3.ResumeLayout(False)
        Me.pnlTxtSensorRatio_slot3.PerformLayout()
        Me.pnlComboChannelsCaptured_slot2.ResumeLayout(False)
        Me.pnlComboChannelsCaptured_slot2.PerformLayout()
        Me.pnlTxtSensorRatio_slot4.ResumeLayout(False)
        Me.pnlTxtSensorRatio_slot4.PerformLayout()
        Me.pnlTxtSensorRatio_slot1.ResumeLayout(False)
        Me.pnlTxtSensorRatio_slot1.PerformLayout()
        Me.pnlComboMissingCurrent_slot3.ResumeLayout(False)
        Me.pnlComboMissingCurrent_slot3.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.pnlTxtSensorRatio_slot2.ResumeLayout(False)
        Me.pnlTxtSensorRatio_slot2.PerformLayout()
        Me.pnlSCMType_title.ResumeLayout(False)
        Me.pnlSCMType_title.PerformLayout()
        Me.pnlComboChannelsCaptured_slot3.ResumeLayout(False)
        Me.pnlComboChannelsCaptured_slot3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.pnlComboMissingVoltage_slot4.ResumeLayout(False)
        Me.pnlComboMissingVoltage_slot4.PerformLayout()
        Me.pnlComboMissingVoltage_slot1.ResumeLayout(False)
        Me.pnlComboMissingVoltage_slot1.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.pnlComboMissingVoltage_slot2.ResumeLayout(False)
        Me.pnlComboMissingVoltage_slot2.PerformLayout()
        Me.pnlComboMissingVoltage_slot3.ResumeLayout(False)
        Me.pnlComboMissingVoltage_slot3.PerformLayout()
        Me.pnlComboInvertChannel_slot4.ResumeLayout(False)
        Me.pnlComboInvertChannel_slot4.PerformLayout()
        Me.pnlComboInvertChannel_slot1.ResumeLayout(False)
        Me.pnlComboInvertChannel_slot1.PerformLayout()
        Me.Panel31.ResumeLayout(False)
        Me.Panel31.PerformLayout()
        Me.pnlComboInvertChannel_slot2.ResumeLayout(False)
        Me.pnlComboInvertChannel_slot2.PerformLayout()
        Me.pnlComboInvertChannel_slot3.ResumeLayout(False)
        Me.pnlComboInvertChannel_slot3.PerformLayout()
        Me.pnlComboSwapChannel_slot4.ResumeLayout(False)
        Me.pnlComboSwapChannel_slot4.PerformLayout()
        Me.pnlComboSwapChannel_slot1.ResumeLayout(False)
        Me.pnlComboSwapChannel_slot1.PerformLayout()
        Me.Panel37.ResumeLayout(False)
        Me.Panel37.PerformLayout()
        Me.pnlComboSwapChannel_slot2.ResumeLayout(False)
        Me.pnlComboSwapChannel_slot2.PerformLayout()
        Me.pnlComboSwapChannel_slot3.ResumeLayout(False)
        Me.pnlComboSwapChannel_slot3.PerformLayout()
        Me.pnlComboRevPS_slot4.ResumeLayout(False)
        Me.pnlComboRevPS_slot4.PerformLayout()
        Me.pnlComboRevPS_slot1.ResumeLayout(False)
        Me.pnlComboRevPS_slot1.PerformLayout()
        Me.Panel43.ResumeLayout(False)
        Me.Panel43.PerformLayout()
        Me.pnlComboRevPS_slot2.ResumeLayout(False)
        Me.pnlComboRevPS_slot2.PerformLayout()
        Me.pnlComboRevPS_slot3.ResumeLayout(False)
        Me.pnlComboRevPS_slot3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
