Namespace belmemex.assetmanager
Partial Class FormHistorianConfig
    Inherits Global.belmemex.util.BelmemexForm

    Friend WithEvents lblLineColorLabel As Label
    Friend WithEvents lblCursorColorLabel As Label
    Friend WithEvents pnlLineColor As Panel
    Friend WithEvents pnlCursorLineColor As Panel
    Friend WithEvents btnChangeLineColor As Button
    Friend WithEvents btnChangeCursorColor As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents grpAppearance As GroupBox
    Friend WithEvents grpBehavior As GroupBox
    Friend WithEvents chkLockYAxisToZero As CheckBox
    Friend WithEvents grpAccessibility As GroupBox
    Friend WithEvents lblTextSizeLabel As Label
    Friend WithEvents cboTextSize As ComboBox
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents grpWarningLines As GroupBox
    Friend WithEvents chkShowWarningAbove As CheckBox
    Friend WithEvents chkShowWarningBelow As CheckBox
    Friend WithEvents lblWarningColor As Label
    Friend WithEvents pnlWarningColor As Panel
    Friend WithEvents btnChangeWarningColor As Button
    Friend WithEvents lblWarningThickness As Label
    Friend WithEvents cboWarningThickness As ComboBox
    Friend WithEvents lblWarningStyle As Label
    Friend WithEvents cboWarningStyle As ComboBox
    Friend WithEvents grpAlertLines As GroupBox
    Friend WithEvents chkShowAlertAbove As CheckBox
    Friend WithEvents chkShowAlertBelow As CheckBox
    Friend WithEvents lblAlertColor As Label
    Friend WithEvents pnlAlertColor As Panel
    Friend WithEvents btnChangeAlertColor As Button
    Friend WithEvents lblAlertThickness As Label
    Friend WithEvents cboAlertThickness As ComboBox
    Friend WithEvents lblAlertStyle As Label
    Friend WithEvents cboAlertStyle As ComboBox

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormHistorianConfig))
        lblLineColorLabel = New Label()
        lblCursorColorLabel = New Label()
        pnlLineColor = New Panel()
        pnlCursorLineColor = New Panel()
        btnChangeLineColor = New Button()
        btnChangeCursorColor = New Button()
        btnSave = New Button()
        btnCancel = New Button()
        grpAppearance = New GroupBox()
        grpBehavior = New GroupBox()
        chkLockYAxisToZero = New CheckBox()
        grpAccessibility = New GroupBox()
        lblTextSizeLabel = New Label()
        cboTextSize = New ComboBox()
        ColorDialog1 = New ColorDialog()
        grpWarningLines = New GroupBox()
        chkShowWarningAbove = New CheckBox()
        chkShowWarningBelow = New CheckBox()
        lblWarningColor = New Label()
        pnlWarningColor = New Panel()
        btnChangeWarningColor = New Button()
        lblWarningThickness = New Label()
        cboWarningThickness = New ComboBox()
        lblWarningStyle = New Label()
        cboWarningStyle = New ComboBox()
        grpAlertLines = New GroupBox()
        chkShowAlertAbove = New CheckBox()
        chkShowAlertBelow = New CheckBox()
        lblAlertColor = New Label()
        pnlAlertColor = New Panel()
        btnChangeAlertColor = New Button()
        lblAlertThickness = New Label()
        cboAlertThickness = New ComboBox()
        lblAlertStyle = New Label()
        cboAlertStyle = New ComboBox()
        grpAppearance.SuspendLayout()
        grpAccessibility.SuspendLayout()
        grpWarningLines.SuspendLayout()
        grpAlertLines.SuspendLayout()
        SuspendLayout()
        ' 
        ' grpAppearance
        ' 
        grpAppearance.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        grpAppearance.Location = New Point(16, 16)
        grpAppearance.Name = "grpAppearance"
        grpAppearance.Size = New Size(368, 130)
        grpAppearance.TabIndex = 0
        grpAppearance.TabStop = False
        grpAppearance.Text = "Appearance"
        grpAppearance.Controls.Add(lblLineColorLabel)
        grpAppearance.Controls.Add(pnlLineColor)
        grpAppearance.Controls.Add(btnChangeLineColor)
        grpAppearance.Controls.Add(lblCursorColorLabel)
        grpAppearance.Controls.Add(pnlCursorLineColor)
        grpAppearance.Controls.Add(btnChangeCursorColor)
        ' 
        ' lblLineColorLabel
        ' 
        lblLineColorLabel.AutoSize = True
        lblLineColorLabel.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblLineColorLabel.Location = New Point(16, 34)
        lblLineColorLabel.Name = "lblLineColorLabel"
        lblLineColorLabel.Size = New Size(76, 19)
        lblLineColorLabel.TabIndex = 0
        lblLineColorLabel.Text = "Line Color"
        ' 
        ' pnlLineColor
        ' 
        pnlLineColor.BorderStyle = BorderStyle.FixedSingle
        pnlLineColor.Location = New Point(160, 32)
        pnlLineColor.Name = "pnlLineColor"
        pnlLineColor.Size = New Size(80, 24)
        pnlLineColor.TabIndex = 1
        ' 
        ' btnChangeLineColor
        ' 
        btnChangeLineColor.Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnChangeLineColor.Location = New Point(252, 30)
        btnChangeLineColor.Name = "btnChangeLineColor"
        btnChangeLineColor.Size = New Size(90, 28)
        btnChangeLineColor.TabIndex = 2
        btnChangeLineColor.Text = "Change..."
        btnChangeLineColor.UseVisualStyleBackColor = True
        ' 
        ' lblCursorColorLabel
        ' 
        lblCursorColorLabel.AutoSize = True
        lblCursorColorLabel.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblCursorColorLabel.Location = New Point(16, 78)
        lblCursorColorLabel.Name = "lblCursorColorLabel"
        lblCursorColorLabel.Size = New Size(126, 19)
        lblCursorColorLabel.TabIndex = 3
        lblCursorColorLabel.Text = "Cursor Line Color"
        ' 
        ' pnlCursorLineColor
        ' 
        pnlCursorLineColor.BorderStyle = BorderStyle.FixedSingle
        pnlCursorLineColor.Location = New Point(160, 76)
        pnlCursorLineColor.Name = "pnlCursorLineColor"
        pnlCursorLineColor.Size = New Size(80, 24)
        pnlCursorLineColor.TabIndex = 4
        ' 
        ' btnChangeCursorColor
        ' 
        btnChangeCursorColor.Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnChangeCursorColor.Location = New Point(252, 74)
        btnChangeCursorColor.Name = "btnChangeCursorColor"
        btnChangeCursorColor.Size = New Size(90, 28)
        btnChangeCursorColor.TabIndex = 5
        btnChangeCursorColor.Text = "Change..."
        btnChangeCursorColor.UseVisualStyleBackColor = True
        ' 
        ' grpBehavior
        ' 
        grpBehavior.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        grpBehavior.Location = New Point(16, 156)
        grpBehavior.Name = "grpBehavior"
        grpBehavior.Size = New Size(368, 70)
        grpBehavior.TabIndex = 8
        grpBehavior.TabStop = False
        grpBehavior.Text = "Behavior"
        grpBehavior.Controls.Add(chkLockYAxisToZero)
        ' 
        ' chkLockYAxisToZero
        ' 
        chkLockYAxisToZero.AutoSize = True
        chkLockYAxisToZero.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkLockYAxisToZero.Location = New Point(16, 28)
        chkLockYAxisToZero.Name = "chkLockYAxisToZero"
        chkLockYAxisToZero.Size = New Size(160, 23)
        chkLockYAxisToZero.TabIndex = 0
        chkLockYAxisToZero.Text = "Set 0 as baseline"
        chkLockYAxisToZero.UseVisualStyleBackColor = True
        ' 
        ' grpAccessibility
        ' 
        grpAccessibility.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        grpAccessibility.Location = New Point(16, 236)
        grpAccessibility.Name = "grpAccessibility"
        grpAccessibility.Size = New Size(368, 70)
        grpAccessibility.TabIndex = 9
        grpAccessibility.TabStop = False
        grpAccessibility.Text = "Accessibility"
        grpAccessibility.Controls.Add(lblTextSizeLabel)
        grpAccessibility.Controls.Add(cboTextSize)
        ' 
        ' lblTextSizeLabel
        ' 
        lblTextSizeLabel.AutoSize = True
        lblTextSizeLabel.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblTextSizeLabel.Location = New Point(16, 30)
        lblTextSizeLabel.Name = "lblTextSizeLabel"
        lblTextSizeLabel.Size = New Size(70, 19)
        lblTextSizeLabel.TabIndex = 0
        lblTextSizeLabel.Text = "Text Size"
        ' 
        ' cboTextSize
        ' 
        cboTextSize.DropDownStyle = ComboBoxStyle.DropDownList
        cboTextSize.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboTextSize.Location = New Point(160, 27)
        cboTextSize.Name = "cboTextSize"
        cboTextSize.Size = New Size(182, 25)
        cboTextSize.TabIndex = 1
        ' 
        ' grpWarningLines
        ' 
        grpWarningLines.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        grpWarningLines.Location = New Point(16, 316)
        grpWarningLines.Name = "grpWarningLines"
        grpWarningLines.Size = New Size(368, 130)
        grpWarningLines.TabIndex = 10
        grpWarningLines.TabStop = False
        grpWarningLines.Text = "Warning Lines"
        grpWarningLines.Controls.Add(chkShowWarningAbove)
        grpWarningLines.Controls.Add(chkShowWarningBelow)
        grpWarningLines.Controls.Add(lblWarningColor)
        grpWarningLines.Controls.Add(pnlWarningColor)
        grpWarningLines.Controls.Add(btnChangeWarningColor)
        grpWarningLines.Controls.Add(lblWarningThickness)
        grpWarningLines.Controls.Add(cboWarningThickness)
        grpWarningLines.Controls.Add(lblWarningStyle)
        grpWarningLines.Controls.Add(cboWarningStyle)
        ' 
        ' chkShowWarningAbove
        ' 
        chkShowWarningAbove.AutoSize = True
        chkShowWarningAbove.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkShowWarningAbove.Location = New Point(16, 26)
        chkShowWarningAbove.Name = "chkShowWarningAbove"
        chkShowWarningAbove.Size = New Size(110, 22)
        chkShowWarningAbove.TabIndex = 0
        chkShowWarningAbove.Text = "Show Above"
        chkShowWarningAbove.UseVisualStyleBackColor = True
        ' 
        ' chkShowWarningBelow
        ' 
        chkShowWarningBelow.AutoSize = True
        chkShowWarningBelow.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkShowWarningBelow.Location = New Point(160, 26)
        chkShowWarningBelow.Name = "chkShowWarningBelow"
        chkShowWarningBelow.Size = New Size(110, 22)
        chkShowWarningBelow.TabIndex = 1
        chkShowWarningBelow.Text = "Show Below"
        chkShowWarningBelow.UseVisualStyleBackColor = True
        ' 
        ' lblWarningColor
        ' 
        lblWarningColor.AutoSize = True
        lblWarningColor.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblWarningColor.Location = New Point(16, 56)
        lblWarningColor.Name = "lblWarningColor"
        lblWarningColor.Size = New Size(50, 18)
        lblWarningColor.TabIndex = 2
        lblWarningColor.Text = "Color"
        ' 
        ' pnlWarningColor
        ' 
        pnlWarningColor.BorderStyle = BorderStyle.FixedSingle
        pnlWarningColor.Location = New Point(96, 54)
        pnlWarningColor.Name = "pnlWarningColor"
        pnlWarningColor.Size = New Size(64, 22)
        pnlWarningColor.TabIndex = 3
        ' 
        ' btnChangeWarningColor
        ' 
        btnChangeWarningColor.Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnChangeWarningColor.Location = New Point(168, 52)
        btnChangeWarningColor.Name = "btnChangeWarningColor"
        btnChangeWarningColor.Size = New Size(80, 26)
        btnChangeWarningColor.TabIndex = 4
        btnChangeWarningColor.Text = "Change..."
        btnChangeWarningColor.UseVisualStyleBackColor = True
        ' 
        ' lblWarningThickness
        ' 
        lblWarningThickness.AutoSize = True
        lblWarningThickness.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblWarningThickness.Location = New Point(16, 86)
        lblWarningThickness.Name = "lblWarningThickness"
        lblWarningThickness.Size = New Size(72, 18)
        lblWarningThickness.TabIndex = 5
        lblWarningThickness.Text = "Thickness"
        ' 
        ' cboWarningThickness
        ' 
        cboWarningThickness.DropDownStyle = ComboBoxStyle.DropDownList
        cboWarningThickness.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboWarningThickness.Location = New Point(96, 83)
        cboWarningThickness.Name = "cboWarningThickness"
        cboWarningThickness.Size = New Size(80, 24)
        cboWarningThickness.TabIndex = 6
        ' 
        ' lblWarningStyle
        ' 
        lblWarningStyle.AutoSize = True
        lblWarningStyle.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblWarningStyle.Location = New Point(186, 86)
        lblWarningStyle.Name = "lblWarningStyle"
        lblWarningStyle.Size = New Size(40, 18)
        lblWarningStyle.TabIndex = 7
        lblWarningStyle.Text = "Style"
        ' 
        ' cboWarningStyle
        ' 
        cboWarningStyle.DropDownStyle = ComboBoxStyle.DropDownList
        cboWarningStyle.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboWarningStyle.Location = New Point(232, 83)
        cboWarningStyle.Name = "cboWarningStyle"
        cboWarningStyle.Size = New Size(124, 24)
        cboWarningStyle.TabIndex = 8
        ' 
        ' grpAlertLines
        ' 
        grpAlertLines.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        grpAlertLines.Location = New Point(16, 456)
        grpAlertLines.Name = "grpAlertLines"
        grpAlertLines.Size = New Size(368, 130)
        grpAlertLines.TabIndex = 11
        grpAlertLines.TabStop = False
        grpAlertLines.Text = "Alert Lines"
        grpAlertLines.Controls.Add(chkShowAlertAbove)
        grpAlertLines.Controls.Add(chkShowAlertBelow)
        grpAlertLines.Controls.Add(lblAlertColor)
        grpAlertLines.Controls.Add(pnlAlertColor)
        grpAlertLines.Controls.Add(btnChangeAlertColor)
        grpAlertLines.Controls.Add(lblAlertThickness)
        grpAlertLines.Controls.Add(cboAlertThickness)
        grpAlertLines.Controls.Add(lblAlertStyle)
        grpAlertLines.Controls.Add(cboAlertStyle)
        ' 
        ' chkShowAlertAbove
        ' 
        chkShowAlertAbove.AutoSize = True
        chkShowAlertAbove.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkShowAlertAbove.Location = New Point(16, 26)
        chkShowAlertAbove.Name = "chkShowAlertAbove"
        chkShowAlertAbove.Size = New Size(110, 22)
        chkShowAlertAbove.TabIndex = 0
        chkShowAlertAbove.Text = "Show Above"
        chkShowAlertAbove.UseVisualStyleBackColor = True
        ' 
        ' chkShowAlertBelow
        ' 
        chkShowAlertBelow.AutoSize = True
        chkShowAlertBelow.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkShowAlertBelow.Location = New Point(160, 26)
        chkShowAlertBelow.Name = "chkShowAlertBelow"
        chkShowAlertBelow.Size = New Size(110, 22)
        chkShowAlertBelow.TabIndex = 1
        chkShowAlertBelow.Text = "Show Below"
        chkShowAlertBelow.UseVisualStyleBackColor = True
        ' 
        ' lblAlertColor
        ' 
        lblAlertColor.AutoSize = True
        lblAlertColor.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblAlertColor.Location = New Point(16, 56)
        lblAlertColor.Name = "lblAlertColor"
        lblAlertColor.Size = New Size(50, 18)
        lblAlertColor.TabIndex = 2
        lblAlertColor.Text = "Color"
        ' 
        ' pnlAlertColor
        ' 
        pnlAlertColor.BorderStyle = BorderStyle.FixedSingle
        pnlAlertColor.Location = New Point(96, 54)
        pnlAlertColor.Name = "pnlAlertColor"
        pnlAlertColor.Size = New Size(64, 22)
        pnlAlertColor.TabIndex = 3
        ' 
        ' btnChangeAlertColor
        ' 
        btnChangeAlertColor.Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnChangeAlertColor.Location = New Point(168, 52)
        btnChangeAlertColor.Name = "btnChangeAlertColor"
        btnChangeAlertColor.Size = New Size(80, 26)
        btnChangeAlertColor.TabIndex = 4
        btnChangeAlertColor.Text = "Change..."
        btnChangeAlertColor.UseVisualStyleBackColor = True
        ' 
        ' lblAlertThickness
        ' 
        lblAlertThickness.AutoSize = True
        lblAlertThickness.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblAlertThickness.Location = New Point(16, 86)
        lblAlertThickness.Name = "lblAlertThickness"
        lblAlertThickness.Size = New Size(72, 18)
        lblAlertThickness.TabIndex = 5
        lblAlertThickness.Text = "Thickness"
        ' 
        ' cboAlertThickness
        ' 
        cboAlertThickness.DropDownStyle = ComboBoxStyle.DropDownList
        cboAlertThickness.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboAlertThickness.Location = New Point(96, 83)
        cboAlertThickness.Name = "cboAlertThickness"
        cboAlertThickness.Size = New Size(80, 24)
        cboAlertThickness.TabIndex = 6
        ' 
        ' lblAlertStyle
        ' 
        lblAlertStyle.AutoSize = True
        lblAlertStyle.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblAlertStyle.Location = New Point(186, 86)
        lblAlertStyle.Name = "lblAlertStyle"
        lblAlertStyle.Size = New Size(40, 18)
        lblAlertStyle.TabIndex = 7
        lblAlertStyle.Text = "Style"
        ' 
        ' cboAlertStyle
        ' 
        cboAlertStyle.DropDownStyle = ComboBoxStyle.DropDownList
        cboAlertStyle.Font = New Font("Segoe UI", 9.5F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboAlertStyle.Location = New Point(232, 83)
        cboAlertStyle.Name = "cboAlertStyle"
        cboAlertStyle.Size = New Size(124, 24)
        cboAlertStyle.TabIndex = 8
        ' 
        ' btnCancel
        ' 
        btnCancel.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnCancel.Location = New Point(188, 600)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(90, 35)
        btnCancel.TabIndex = 6
        btnCancel.Text = "Cancel"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' btnSave
        ' 
        btnSave.Font = New Font("Segoe UI", 10F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnSave.Location = New Point(294, 600)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(90, 35)
        btnSave.TabIndex = 7
        btnSave.Text = "Save"
        btnSave.UseVisualStyleBackColor = True
        ' 
        ' ColorDialog1
        ' 
        ColorDialog1.AnyColor = True
        ColorDialog1.FullOpen = True
        ' 
        ' FormHistorianConfig
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.White
        ClientSize = New Size(400, 650)
        ControlBox = False
        Controls.Add(grpAppearance)
        Controls.Add(grpBehavior)
        Controls.Add(grpAccessibility)
        Controls.Add(grpWarningLines)
        Controls.Add(grpAlertLines)
        Controls.Add(btnCancel)
        Controls.Add(btnSave)
        FormBorderStyle = FormBorderStyle.FixedSingle
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Name = "FormHistorianConfig"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Chart Settings"
        TopMost = True
        grpAppearance.ResumeLayout(False)
        grpAppearance.PerformLayout()
        grpBehavior.ResumeLayout(False)
        grpBehavior.PerformLayout()
        grpAccessibility.ResumeLayout(False)
        grpAccessibility.PerformLayout()
        grpWarningLines.ResumeLayout(False)
        grpWarningLines.PerformLayout()
        grpAlertLines.ResumeLayout(False)
        grpAlertLines.PerformLayout()
        ResumeLayout(False)
    End Sub

End Class
End Namespace
