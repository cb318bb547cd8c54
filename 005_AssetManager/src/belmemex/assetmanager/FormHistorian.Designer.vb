Namespace belmemex.assetmanager
Partial Class FormHistorian
    Inherits Global.belmemex.util.BelmemexForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormHistorian))
        formsPlot1 = New ScottPlot.WinForms.FormsPlot()
        lblCurrentSelection = New Label()
        lblSelectedEnable = New Label()
        btn1D = New Button()
        btn5D = New Button()
        btn1M = New Button()
        btn3M = New Button()
        btn6M = New Button()
        btn1Y = New Button()
        btn5Y = New Button()
        Panel1 = New Panel()
        lblAssetLabel = New Label()
        lblSegName = New Label()
        lblPeak = New Label()
        labelPeak = New Label()
        lblSiteName = New Label()
        lblAssetSegmentInfo = New Label()
        lblSITE = New Label()
        cboKPI = New ComboBox()
        lblValueLabel = New Label()
        lblValue = New Label()
        cboChartType = New ComboBox()
        ColorDialog1 = New ColorDialog()
        btnAlarmLines = New Button()
        btnSettings = New Button()
        lblZoomIndicator = New Label()
        btnYTD = New Button()
        btnAll = New Button()
        lblCursorTimestamp = New Label()
        Panel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' formsPlot1
        ' 
        formsPlot1.BackColor = Color.White
        formsPlot1.Location = New Point(3, 90)
        formsPlot1.Name = "formsPlot1"
        formsPlot1.Size = New Size(1468, 460)
        formsPlot1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        formsPlot1.TabIndex = 0
        ' 
        ' lblCurrentSelection
        ' 
        lblCurrentSelection.AutoSize = True
        lblCurrentSelection.BackColor = Color.White
        lblCurrentSelection.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblCurrentSelection.Location = New Point(3, 5)
        lblCurrentSelection.Name = "lblCurrentSelection"
        lblCurrentSelection.Size = New Size(10, 17)
        lblCurrentSelection.TabIndex = 1
        lblCurrentSelection.Text = ""
        ' 
        ' lblSelectedEnable
        ' 
        lblSelectedEnable.AutoSize = True
        lblSelectedEnable.BackColor = Color.White
        lblSelectedEnable.Font = New Font("Segoe UI", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblSelectedEnable.Location = New Point(3, 25)
        lblSelectedEnable.Name = "lblSelectedEnable"
        lblSelectedEnable.Size = New Size(10, 13)
        lblSelectedEnable.TabIndex = 3
        lblSelectedEnable.Text = ""
        lblSelectedEnable.Visible = False
        ' 
        ' btn1D
        ' 
        btn1D.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btn1D.FlatAppearance.BorderSize = 0
        btn1D.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(232), CByte(240), CByte(254))
        btn1D.FlatStyle = FlatStyle.Flat
        btn1D.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn1D.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        btn1D.Location = New Point(12, 662)
        btn1D.Name = "btn1D"
        btn1D.Size = New Size(34, 28)
        btn1D.TabIndex = 5
        btn1D.Text = "1D"
        btn1D.UseVisualStyleBackColor = True
        ' 
        ' btn5D
        ' 
        btn5D.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btn5D.FlatAppearance.BorderSize = 0
        btn5D.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(232), CByte(240), CByte(254))
        btn5D.FlatStyle = FlatStyle.Flat
        btn5D.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn5D.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        btn5D.Location = New Point(48, 662)
        btn5D.Name = "btn5D"
        btn5D.Size = New Size(34, 28)
        btn5D.TabIndex = 6
        btn5D.Text = "5D"
        btn5D.UseVisualStyleBackColor = True
        ' 
        ' btn1M
        ' 
        btn1M.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btn1M.FlatAppearance.BorderSize = 0
        btn1M.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(232), CByte(240), CByte(254))
        btn1M.FlatStyle = FlatStyle.Flat
        btn1M.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn1M.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        btn1M.Location = New Point(84, 662)
        btn1M.Name = "btn1M"
        btn1M.Size = New Size(36, 28)
        btn1M.TabIndex = 7
        btn1M.Text = "1M"
        btn1M.UseVisualStyleBackColor = True
        ' 
        ' btn3M
        ' 
        btn3M.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btn3M.FlatAppearance.BorderSize = 0
        btn3M.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(232), CByte(240), CByte(254))
        btn3M.FlatStyle = FlatStyle.Flat
        btn3M.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn3M.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        btn3M.Location = New Point(122, 662)
        btn3M.Name = "btn3M"
        btn3M.Size = New Size(36, 28)
        btn3M.TabIndex = 8
        btn3M.Text = "3M"
        btn3M.UseVisualStyleBackColor = True
        ' 
        ' btn6M
        ' 
        btn6M.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btn6M.FlatAppearance.BorderSize = 0
        btn6M.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(232), CByte(240), CByte(254))
        btn6M.FlatStyle = FlatStyle.Flat
        btn6M.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn6M.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        btn6M.Location = New Point(160, 662)
        btn6M.Name = "btn6M"
        btn6M.Size = New Size(36, 28)
        btn6M.TabIndex = 9
        btn6M.Text = "6M"
        btn6M.UseVisualStyleBackColor = True
        ' 
        ' btn1Y
        ' 
        btn1Y.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btn1Y.FlatAppearance.BorderSize = 0
        btn1Y.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(232), CByte(240), CByte(254))
        btn1Y.FlatStyle = FlatStyle.Flat
        btn1Y.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn1Y.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        btn1Y.Location = New Point(198, 662)
        btn1Y.Name = "btn1Y"
        btn1Y.Size = New Size(34, 28)
        btn1Y.TabIndex = 10
        btn1Y.Text = "1Y"
        btn1Y.UseVisualStyleBackColor = True
        ' 
        ' btn5Y
        ' 
        btn5Y.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btn5Y.FlatAppearance.BorderSize = 0
        btn5Y.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(232), CByte(240), CByte(254))
        btn5Y.FlatStyle = FlatStyle.Flat
        btn5Y.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btn5Y.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        btn5Y.Location = New Point(234, 662)
        btn5Y.Name = "btn5Y"
        btn5Y.Size = New Size(34, 28)
        btn5Y.TabIndex = 11
        btn5Y.Text = "5Y"
        btn5Y.UseVisualStyleBackColor = True
        ' 
        ' btnYTD
        ' 
        btnYTD.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnYTD.FlatAppearance.BorderSize = 0
        btnYTD.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(232), CByte(240), CByte(254))
        btnYTD.FlatStyle = FlatStyle.Flat
        btnYTD.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnYTD.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        btnYTD.Location = New Point(270, 662)
        btnYTD.Name = "btnYTD"
        btnYTD.Size = New Size(40, 28)
        btnYTD.TabIndex = 26
        btnYTD.Text = "YTD"
        btnYTD.UseVisualStyleBackColor = True
        ' 
        ' btnAll
        ' 
        btnAll.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnAll.FlatAppearance.BorderSize = 0
        btnAll.FlatAppearance.MouseOverBackColor = Color.FromArgb(CByte(232), CByte(240), CByte(254))
        btnAll.FlatStyle = FlatStyle.Flat
        btnAll.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        btnAll.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        btnAll.Location = New Point(312, 662)
        btnAll.Name = "btnAll"
        btnAll.Size = New Size(34, 28)
        btnAll.TabIndex = 27
        btnAll.Text = "All"
        btnAll.UseVisualStyleBackColor = True
        ' 
        ' lblCursorTimestamp
        ' 
        lblCursorTimestamp.AutoSize = True
        lblCursorTimestamp.BackColor = Color.FromArgb(CByte(64), CByte(71), CByte(86))
        lblCursorTimestamp.Font = New Font("Segoe UI", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblCursorTimestamp.ForeColor = Color.White
        lblCursorTimestamp.Padding = New Padding(10, 4, 10, 4)
        lblCursorTimestamp.Location = New Point(3, 100)
        lblCursorTimestamp.Name = "lblCursorTimestamp"
        lblCursorTimestamp.Size = New Size(10, 13)
        lblCursorTimestamp.TabIndex = 30
        lblCursorTimestamp.Text = ""
        lblCursorTimestamp.Visible = False
        ' 
        ' Panel1
        ' 
        Panel1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Panel1.BackColor = Color.White
        Panel1.Controls.Add(lblCursorTimestamp)
        Panel1.Controls.Add(lblAssetLabel)
        Panel1.Controls.Add(lblSegName)
        Panel1.Controls.Add(lblPeak)
        Panel1.Controls.Add(labelPeak)
        Panel1.Controls.Add(lblSiteName)
        Panel1.Controls.Add(lblAssetSegmentInfo)
        Panel1.Controls.Add(lblSITE)
        Panel1.Controls.Add(cboKPI)
        Panel1.Controls.Add(lblValueLabel)
        Panel1.Controls.Add(lblValue)
        Panel1.Controls.Add(lblSelectedEnable)
        Panel1.Controls.Add(cboChartType)
        Panel1.Controls.Add(lblCurrentSelection)
        Panel1.Controls.Add(lblZoomIndicator)
        Panel1.Controls.Add(formsPlot1)
        Panel1.Location = New Point(2, 2)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(1474, 654)
        ' 
        ' lblAssetLabel
        ' 
        lblAssetLabel.AutoSize = True
        lblAssetLabel.BackColor = Color.White
        lblAssetLabel.Font = New Font("Segoe UI", 7.5F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblAssetLabel.ForeColor = ColorTranslator.FromHtml("#6B7280")
        lblAssetLabel.Location = New Point(3, 30)
        lblAssetLabel.Name = "lblAssetLabel"
        lblAssetLabel.Size = New Size(36, 15)
        lblAssetLabel.TabIndex = 13
        lblAssetLabel.Text = "ASSET"
        ' 
        ' lblSegName
        ' 
        lblSegName.AutoSize = True
        lblSegName.BackColor = Color.White
        lblSegName.Font = New Font("Segoe UI", 7.5F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblSegName.ForeColor = ColorTranslator.FromHtml("#6B7280")
        lblSegName.Location = New Point(3, 30)
        lblSegName.Name = "lblSegName"
        lblSegName.Size = New Size(55, 15)
        lblSegName.TabIndex = 14
        lblSegName.Text = "SEGMENT"
        lblSegName.Visible = False
        ' 
        ' lblPeak
        ' 
        lblPeak.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblPeak.AutoSize = False
        lblPeak.BackColor = ColorTranslator.FromHtml(FormHistorian.SURFACE_BG)
        lblPeak.BorderStyle = BorderStyle.None
        lblPeak.Font = New Font("Segoe UI", FormHistorian.BASE_LEGEND_FONT, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblPeak.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        lblPeak.Location = New Point(1100, 5)
        lblPeak.Name = "lblPeak"
        lblPeak.Padding = New Padding(8, 4, 8, 4)
        lblPeak.Size = New Size(100, 24)
        lblPeak.TabIndex = 15
        lblPeak.Text = ""
        lblPeak.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' labelPeak
        ' 
        labelPeak.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        labelPeak.AutoSize = True
        labelPeak.BackColor = Color.White
        labelPeak.Font = New Font("Segoe UI", 7.5F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        labelPeak.ForeColor = ColorTranslator.FromHtml("#6B7280")
        labelPeak.Location = New Point(1060, 12)
        labelPeak.Name = "labelPeak"
        labelPeak.Size = New Size(35, 15)
        labelPeak.TabIndex = 16
        labelPeak.Text = "PEAK"
        ' 
        ' lblSiteName
        ' 
        lblSiteName.AutoSize = True
        lblSiteName.BackColor = Color.White
        lblSiteName.Font = New Font("Segoe UI Semibold", FormHistorian.BASE_AXIS_LABEL_FONT, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblSiteName.ForeColor = ColorTranslator.FromHtml(FormHistorian.TEXT_PRIMARY)
        lblSiteName.Location = New Point(40, 3)
        lblSiteName.Name = "lblSiteName"
        lblSiteName.Size = New Size(10, 17)
        lblSiteName.TabIndex = 17
        lblSiteName.Text = ""
        ' 
        ' lblAssetSegmentInfo
        ' 
        lblAssetSegmentInfo.AutoEllipsis = True
        lblAssetSegmentInfo.BackColor = Color.White
        lblAssetSegmentInfo.Font = New Font("Segoe UI Semibold", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblAssetSegmentInfo.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        lblAssetSegmentInfo.Location = New Point(40, 45)
        lblAssetSegmentInfo.Name = "lblAssetSegmentInfo"
        lblAssetSegmentInfo.Size = New Size(400, 22)
        lblAssetSegmentInfo.TabIndex = 18
        lblAssetSegmentInfo.Text = ""
        ' 
        ' lblSITE
        ' 
        lblSITE.AutoSize = True
        lblSITE.BackColor = Color.White
        lblSITE.Font = New Font("Segoe UI", 7.5F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblSITE.ForeColor = ColorTranslator.FromHtml("#6B7280")
        lblSITE.Location = New Point(3, 5)
        lblSITE.Name = "lblSITE"
        lblSITE.Size = New Size(30, 15)
        lblSITE.TabIndex = 19
        lblSITE.Text = "SITE"
        ' 
        ' cboKPI
        ' 
        cboKPI.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cboKPI.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        cboKPI.AutoCompleteSource = AutoCompleteSource.ListItems
        cboKPI.BackColor = Color.White
        cboKPI.DropDownStyle = ComboBoxStyle.DropDownList
        cboKPI.DropDownWidth = 150
        cboKPI.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboKPI.FormattingEnabled = True
        cboKPI.Location = New Point(1206, 56)
        cboKPI.Name = "cboKPI"
        cboKPI.Size = New Size(130, 25)
        cboKPI.TabIndex = 20
        ' 
        ' lblValueLabel
        ' 
        lblValueLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblValueLabel.AutoSize = True
        lblValueLabel.BackColor = Color.White
        lblValueLabel.Font = New Font("Segoe UI", 7.5F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblValueLabel.ForeColor = ColorTranslator.FromHtml("#6B7280")
        lblValueLabel.Location = New Point(1206, 12)
        lblValueLabel.Name = "lblValueLabel"
        lblValueLabel.Size = New Size(10, 15)
        lblValueLabel.TabIndex = 21
        lblValueLabel.Text = ""
        ' 
        ' lblValue
        ' 
        lblValue.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblValue.AutoSize = False
        lblValue.BackColor = ColorTranslator.FromHtml(FormHistorian.SURFACE_BG)
        lblValue.BorderStyle = BorderStyle.None
        lblValue.FlatStyle = FlatStyle.Flat
        lblValue.Font = New Font("Segoe UI", FormHistorian.BASE_LEGEND_FONT, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblValue.ForeColor = ColorTranslator.FromHtml("#1A73E8")
        lblValue.Location = New Point(1230, 3)
        lblValue.Name = "lblValue"
        lblValue.Padding = New Padding(8, 4, 8, 4)
        lblValue.Size = New Size(100, 24)
        lblValue.TabIndex = 22
        lblValue.Text = ""
        lblValue.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' cboChartType
        ' 
        cboChartType.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        cboChartType.BackColor = Color.White
        cboChartType.DropDownStyle = ComboBoxStyle.DropDownList
        cboChartType.Font = New Font("Segoe UI", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cboChartType.FormattingEnabled = True
        cboChartType.Items.AddRange(New Object() {"Line", "Area", "Bar", "Step"})
        cboChartType.Location = New Point(1340, 28)
        cboChartType.Name = "cboChartType"
        cboChartType.Size = New Size(121, 25)
        cboChartType.TabIndex = 23
        ' 
        ' ColorDialog1
        ' 
        ColorDialog1.AnyColor = True
        ColorDialog1.FullOpen = True
        ' 
        ' btnAlarmLines
        ' 
        btnAlarmLines.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnAlarmLines.FlatAppearance.BorderSize = 0
        btnAlarmLines.FlatStyle = FlatStyle.Flat
        btnAlarmLines.Font = New Font("Segoe UI", 14F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnAlarmLines.Location = New Point(1374, 662)
        btnAlarmLines.Name = "btnAlarmLines"
        btnAlarmLines.Size = New Size(44, 28)
        btnAlarmLines.TabIndex = 30
        btnAlarmLines.Text = "⚠"
        btnAlarmLines.UseVisualStyleBackColor = True
        ' 
        ' btnSettings
        ' 
        btnSettings.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSettings.FlatAppearance.BorderSize = 0
        btnSettings.FlatStyle = FlatStyle.Flat
        btnSettings.Font = New Font("Segoe UI", 14F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        btnSettings.Location = New Point(1420, 662)
        btnSettings.Name = "btnSettings"
        btnSettings.Size = New Size(44, 28)
        btnSettings.TabIndex = 24
        btnSettings.Text = "⚙"
        btnSettings.UseVisualStyleBackColor = True
        ' 
        ' lblZoomIndicator
        ' 
        lblZoomIndicator.AutoSize = True
        lblZoomIndicator.BackColor = Color.FromArgb(CByte(200), CByte(30), CByte(30), CByte(30))
        lblZoomIndicator.Font = New Font("Segoe UI", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblZoomIndicator.ForeColor = Color.White
        lblZoomIndicator.Location = New Point(11, 98)
        lblZoomIndicator.Name = "lblZoomIndicator"
        lblZoomIndicator.Padding = New Padding(4, 2, 4, 2)
        lblZoomIndicator.Size = New Size(10, 19)
        lblZoomIndicator.TabIndex = 25
        lblZoomIndicator.Text = ""
        ' 
        ' FormHistorian
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.White
        ClientSize = New Size(1476, 700)
        Controls.Add(btn5Y)
        Controls.Add(btn1Y)
        Controls.Add(btn6M)
        Controls.Add(btn3M)
        Controls.Add(btn1M)
        Controls.Add(btn5D)
        Controls.Add(btn1D)
        Controls.Add(btnYTD)
        Controls.Add(btnAll)
        Controls.Add(btnAlarmLines)
        Controls.Add(btnSettings)
        Controls.Add(Panel1)
        FormBorderStyle = FormBorderStyle.Sizable
        KeyPreview = True
        Name = "FormHistorian"
        ShowIcon = False
        ShowInTaskbar = False
        TopMost = True
        MinimumSize = New Size(800, 600)
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents formsPlot1 As ScottPlot.WinForms.FormsPlot
    Friend WithEvents btnSettings As Button
    Friend WithEvents btnAlarmLines As Button
    Friend WithEvents lblZoomIndicator As Label
End Class
End Namespace
