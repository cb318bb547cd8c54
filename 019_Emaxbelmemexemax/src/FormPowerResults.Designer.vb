' The form's layout (no designer file came with it): the six result grids, top to bottom in the
' order the results page fills them, under a top panel with the probe and condition code.
Partial Public Class FormPowerResults

    Private Sub InitializeComponent()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.ConditionCodeControl1 = New healthLevelControl()
        Me.testCountPanel = New System.Windows.Forms.Panel()
        Me.numberOfTestsLabel = New System.Windows.Forms.Label()
        Me.numberOfTestsNumLabel = New System.Windows.Forms.Label()
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.PanelNP = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gridVoltage = New FarPoint.Win.Spread.FpSpread()
        Me.gridVoltage_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.gridCurrent = New FarPoint.Win.Spread.FpSpread()
        Me.gridCurrent_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.gridPower = New FarPoint.Win.Spread.FpSpread()
        Me.gridPower_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.gridImpedence = New FarPoint.Win.Spread.FpSpread()
        Me.gridImpedence_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.gridSequence = New FarPoint.Win.Spread.FpSpread()
        Me.gridSequence_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.gridEfficiency = New FarPoint.Win.Spread.FpSpread()
        Me.gridEfficiency_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.SuspendLayout()
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Height = 36
        Me.PanelTop.Name = "PanelTop"
        Me.lblProbeSetting.SetBounds(8, 10, 90, 18)
        Me.lblProbeSetting.Name = "lblProbeSetting"
        Me.lblProbeSetting.Text = "Probe Setting:"
        Me.lblValProbeSetting.SetBounds(100, 10, 200, 18)
        Me.lblValProbeSetting.Name = "lblValProbeSetting"
        Me.PanelTop.Controls.Add(Me.lblProbeSetting)
        Me.PanelTop.Controls.Add(Me.lblValProbeSetting)
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.SetBounds(320, 4, 200, 28)
        Me.PanelTop.Controls.Add(Me.ConditionCodeControl1)
        Me.testCountPanel.Name = "testCountPanel"
        Me.testCountPanel.SetBounds(540, 4, 200, 28)
        Me.PanelTop.Controls.Add(Me.testCountPanel)
        Me.numberOfTestsLabel.Name = "numberOfTestsLabel"
        Me.numberOfTestsLabel.SetBounds(0, 6, 120, 18)
        Me.testCountPanel.Controls.Add(Me.numberOfTestsLabel)
        Me.numberOfTestsNumLabel.Name = "numberOfTestsNumLabel"
        Me.numberOfTestsNumLabel.SetBounds(124, 6, 60, 18)
        Me.testCountPanel.Controls.Add(Me.numberOfTestsNumLabel)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelRight.Width = 260
        Me.PanelNP.Name = "PanelNP"
        Me.PanelNP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelRight.Controls.Add(Me.PanelNP)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelRight.Controls.Add(Me.SplitContainer1)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.AutoScroll = True
        ' The grids' width at the form's own size (900 less the nameplate panel): a narrower window (a tile of the auto
        ' test's container) scrolls them; without a width the panel, squeezed narrower than a scroll bar, breaks Mono's.
        Me.PanelMain.AutoScrollMinSize = New System.Drawing.Size(640, 0)
        Me.PanelMain.Name = "PanelMain"
        Me.gridEfficiency.Name = "gridEfficiency"
        Me.gridEfficiency.Dock = System.Windows.Forms.DockStyle.Top
        Me.gridEfficiency.Height = 150
        Me.gridEfficiency_Sheet1.SheetName = "Sheet1"
        Me.gridEfficiency.Sheets.Add(Me.gridEfficiency_Sheet1)
        Me.PanelMain.Controls.Add(Me.gridEfficiency)
        Me.gridSequence.Name = "gridSequence"
        Me.gridSequence.Dock = System.Windows.Forms.DockStyle.Top
        Me.gridSequence.Height = 150
        Me.gridSequence_Sheet1.SheetName = "Sheet1"
        Me.gridSequence.Sheets.Add(Me.gridSequence_Sheet1)
        Me.PanelMain.Controls.Add(Me.gridSequence)
        Me.gridImpedence.Name = "gridImpedence"
        Me.gridImpedence.Dock = System.Windows.Forms.DockStyle.Top
        Me.gridImpedence.Height = 150
        Me.gridImpedence_Sheet1.SheetName = "Sheet1"
        Me.gridImpedence.Sheets.Add(Me.gridImpedence_Sheet1)
        Me.PanelMain.Controls.Add(Me.gridImpedence)
        Me.gridPower.Name = "gridPower"
        Me.gridPower.Dock = System.Windows.Forms.DockStyle.Top
        Me.gridPower.Height = 150
        Me.gridPower_Sheet1.SheetName = "Sheet1"
        Me.gridPower.Sheets.Add(Me.gridPower_Sheet1)
        Me.PanelMain.Controls.Add(Me.gridPower)
        Me.gridCurrent.Name = "gridCurrent"
        Me.gridCurrent.Dock = System.Windows.Forms.DockStyle.Top
        Me.gridCurrent.Height = 150
        Me.gridCurrent_Sheet1.SheetName = "Sheet1"
        Me.gridCurrent.Sheets.Add(Me.gridCurrent_Sheet1)
        Me.PanelMain.Controls.Add(Me.gridCurrent)
        Me.gridVoltage.Name = "gridVoltage"
        Me.gridVoltage.Dock = System.Windows.Forms.DockStyle.Top
        Me.gridVoltage.Height = 150
        Me.gridVoltage_Sheet1.SheetName = "Sheet1"
        Me.gridVoltage.Sheets.Add(Me.gridVoltage_Sheet1)
        Me.PanelMain.Controls.Add(Me.gridVoltage)
        Me.ClientSize = New System.Drawing.Size(900, 700)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.PanelTop)
        Me.Name = "FormPowerResults"
        Me.Text = "Power Results"
        Me.ResumeLayout(False)
    End Sub
End Class
