' The form's layout (no designer file came with it): the six result grids, top to bottom in the
' order the results page fills them, with their labels, under a top panel with the probe and condition code.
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
        LabelResultGrids(Me.gridVoltage_Sheet1, Me.gridCurrent_Sheet1, Me.gridPower_Sheet1, Me.gridImpedence_Sheet1, Me.gridSequence_Sheet1)
        Me.ClientSize = New System.Drawing.Size(900, 700)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelRight)
        Me.Controls.Add(Me.PanelTop)
        Me.Name = "FormPowerResults"
        Me.Text = "Power Results"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The grids' titles, column headings and row labels, beside the cells the results page fills (FillResultspage: each
    ''' row's measurements by their ids, named as the report's sheet names them, clsEmaxSpreads); the efficiency grid
    ''' labels its own rows. Entries are "row,column,text".
    ''' </summary>
    Friend Shared Sub LabelResultGrids(ByVal voltage As FarPoint.Win.Spread.SheetView, ByVal current As FarPoint.Win.Spread.SheetView,
                                       ByVal power As FarPoint.Win.Spread.SheetView, ByVal impedance As FarPoint.Win.Spread.SheetView,
                                       ByVal sequence As FarPoint.Win.Spread.SheetView)
        LabelCells(voltage, "0,0,Voltage", "1,1,Fund RMS", "1,2,Tot RMS", "1,3,C.F.", "1,4,THD", "2,0,Line to Line", "3,0,Voltage 1-2",
                   "4,0,Voltage 2-3", "5,0,Voltage 1-3", "6,0,Average", "7,0,% Imbalance", "7,3,HVF", "8,0,% NEMA Derating",
                   "8,2,% Harmonic Derating", "9,0,Line to Neutral", "10,0,Voltage 1", "11,0,Voltage 2", "12,0,Voltage 3", "13,0,Average",
                   "14,0,% Imbalance")
        voltage.Cells(8, 2).ColumnSpan = 2
        LabelCells(current, "0,0,Current", "1,1,Fund RMS", "1,2,Tot RMS", "1,3,C.F.", "1,4,THD", "3,0,Current 1", "4,0,Current 2",
                   "5,0,Current 3", "6,0,Average", "7,0,% Imbalance", "8,0,% FLA")
        LabelCells(power, "0,0,Power", "1,1,kW", "1,2,kVAR", "1,3,kVA", "1,4,Pf", "3,0,Phase 1", "4,0,Phase 2", "5,0,Phase 3",
                   "6,0,Total", "7,0,Sequence")
        LabelCells(impedance, "0,0,Impedance", "1,1,Real", "1,2,Magnitude", "1,3,Angle", "3,0,Phase 1", "4,0,Phase 2", "5,0,Phase 3",
                   "6,0,% Imbalance")
        LabelCells(sequence, "0,0,Sequence", "1,1,Positive", "1,2,Negative", "1,3,Zero", "3,0,Voltage L-L", "4,0,Voltage L-N",
                   "5,0,Current", "6,0,Impedance", "7,1,Self Mag", "7,2,Self Angle", "7,3,Mutual Mag", "7,4,Mutual Angle", "8,0,Zero",
                   "9,0,Positive", "10,0,Negative", "12,0,Phase Configuration", "13,0,Phase Rotation")
    End Sub

    Private Shared Sub LabelCells(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal ParamArray entries() As String)
        sheet.Columns(0).Width = 130
        For Each entry As String In entries
            Dim part() As String = entry.Split({","c}, 3)
            sheet.Cells(CInt(part(0)), CInt(part(1))).Text = part(2)
        Next
    End Sub
End Class
