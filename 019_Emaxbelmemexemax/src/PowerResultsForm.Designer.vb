' The form's layout (no designer file came with it): the six result grids, top to bottom in the
' order the results page fills them, under a top panel with the probe and condition code.
Partial Public Class PowerResultsForm
    Friend WithEvents PanelTop As System.Windows.Forms.Panel

    Private Sub InitializeComponent()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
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
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.AutoScroll = True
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
        FormPowerResults.LabelResultGrids(Me.gridVoltage_Sheet1, Me.gridCurrent_Sheet1, Me.gridPower_Sheet1, Me.gridImpedence_Sheet1, Me.gridSequence_Sheet1)
        Me.ClientSize = New System.Drawing.Size(900, 700)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelTop)
        Me.Name = "PowerResultsForm"
        Me.Text = "Power Results"
        Me.ResumeLayout(False)
    End Sub
End Class
