Namespace belmemex.mce
    Partial Class StepVoltageData
        Inherits Global.belmemex.util.BelmemexForm

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
        Friend WithEvents lblValMotSect As System.Windows.Forms.Label
        Friend WithEvents GraphSplitter As System.Windows.Forms.Splitter
        Friend WithEvents lblValStart As System.Windows.Forms.Label
        Friend WithEvents lblStart As System.Windows.Forms.Label
        Friend WithEvents lblValFinal As System.Windows.Forms.Label
        Friend WithEvents lblFinal As System.Windows.Forms.Label
        Friend WithEvents lblValIncr As System.Windows.Forms.Label
        Friend WithEvents lblIncr As System.Windows.Forms.Label
        Friend WithEvents lblValTime As System.Windows.Forms.Label
        Friend WithEvents lblTime As System.Windows.Forms.Label
        Friend WithEvents chkSyncCont As System.Windows.Forms.CheckBox
        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents ChartTime As C1.Win.C1Chart.C1Chart
        Friend WithEvents Panel5 As System.Windows.Forms.Panel
        Friend WithEvents GraphSliderCT As System.Windows.Forms.HScrollBar
        Friend WithEvents cboScaleCT As System.Windows.Forms.ComboBox
        Friend WithEvents Panel6 As System.Windows.Forms.Panel
        Friend WithEvents GraphSliderCV As System.Windows.Forms.HScrollBar
        Friend WithEvents cboScaleCV As System.Windows.Forms.ComboBox
        Friend WithEvents ChartVoltage As C1.Win.C1Chart.C1Chart
        Friend WithEvents lblEUIncr As System.Windows.Forms.Label
        Friend WithEvents lblEUFinal As System.Windows.Forms.Label
        Friend WithEvents lblEUTime As System.Windows.Forms.Label
        Friend WithEvents lblEUStart As System.Windows.Forms.Label
        Friend WithEvents lblMotSect As System.Windows.Forms.Label
        Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
        Friend WithEvents ConditionCodeControl1 As Global.belmemex.util.healthLevelControl
        'NOTE: The following procedure is required by the Component Designer
        'It can be modified using the Component Designer.
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StepVoltageData))
            Panel1 = New System.Windows.Forms.Panel()
            ConditionCodeControl1 = New Global.belmemex.util.healthLevelControl()
            chkSyncCont = New System.Windows.Forms.CheckBox()
            lblEUIncr = New System.Windows.Forms.Label()
            lblEUFinal = New System.Windows.Forms.Label()
            lblEUTime = New System.Windows.Forms.Label()
            lblEUStart = New System.Windows.Forms.Label()
            lblValTime = New System.Windows.Forms.Label()
            lblTime = New System.Windows.Forms.Label()
            lblValIncr = New System.Windows.Forms.Label()
            lblIncr = New System.Windows.Forms.Label()
            lblValFinal = New System.Windows.Forms.Label()
            lblFinal = New System.Windows.Forms.Label()
            lblValStart = New System.Windows.Forms.Label()
            lblStart = New System.Windows.Forms.Label()
            lblValMotSect = New System.Windows.Forms.Label()
            lblMotSect = New System.Windows.Forms.Label()
            ChartLegend = New C1.Win.C1Chart.C1Chart()
            Panel2 = New System.Windows.Forms.Panel()
            ChartVoltage = New C1.Win.C1Chart.C1Chart()
            Panel6 = New System.Windows.Forms.Panel()
            GraphSliderCV = New System.Windows.Forms.HScrollBar()
            cboScaleCV = New System.Windows.Forms.ComboBox()
            GraphSplitter = New System.Windows.Forms.Splitter()
            PanelNamePlate = New System.Windows.Forms.Panel()
            Panel3 = New System.Windows.Forms.Panel()
            ChartTime = New C1.Win.C1Chart.C1Chart()
            Panel5 = New System.Windows.Forms.Panel()
            GraphSliderCT = New System.Windows.Forms.HScrollBar()
            cboScaleCT = New System.Windows.Forms.ComboBox()
            Panel1.SuspendLayout()
            CType(ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
            Panel2.SuspendLayout()
            CType(ChartVoltage, System.ComponentModel.ISupportInitialize).BeginInit()
            Panel6.SuspendLayout()
            Panel3.SuspendLayout()
            CType(ChartTime, System.ComponentModel.ISupportInitialize).BeginInit()
            Panel5.SuspendLayout()
            SuspendLayout()
            ' 
            ' Panel1
            ' 
            Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Panel1.Controls.Add(ConditionCodeControl1)
            Panel1.Controls.Add(chkSyncCont)
            Panel1.Controls.Add(lblEUIncr)
            Panel1.Controls.Add(lblEUFinal)
            Panel1.Controls.Add(lblEUTime)
            Panel1.Controls.Add(lblEUStart)
            Panel1.Controls.Add(lblValTime)
            Panel1.Controls.Add(lblTime)
            Panel1.Controls.Add(lblValIncr)
            Panel1.Controls.Add(lblIncr)
            Panel1.Controls.Add(lblValFinal)
            Panel1.Controls.Add(lblFinal)
            Panel1.Controls.Add(lblValStart)
            Panel1.Controls.Add(lblStart)
            Panel1.Controls.Add(lblValMotSect)
            Panel1.Controls.Add(lblMotSect)
            Panel1.Controls.Add(ChartLegend)
            resources.ApplyResources(Panel1, "Panel1")
            Panel1.Name = "Panel1"
            ' 
            ' ConditionCodeControl1
            ' 
            resources.ApplyResources(ConditionCodeControl1, "ConditionCodeControl1")
            ConditionCodeControl1.AssetDS = Nothing
            ConditionCodeControl1.Name = "ConditionCodeControl1"
            ConditionCodeControl1.References = Nothing
            ConditionCodeControl1.SelectedAsset = Nothing
            ConditionCodeControl1.HealthColor = Color.Empty
            ConditionCodeControl1.HealthName = Nothing
            ConditionCodeControl1.HealthLevelID = 0
            ' 
            ' chkSyncCont
            ' 
            resources.ApplyResources(chkSyncCont, "chkSyncCont")
            chkSyncCont.Name = "chkSyncCont"
            ' 
            ' lblEUIncr
            ' 
            resources.ApplyResources(lblEUIncr, "lblEUIncr")
            lblEUIncr.Name = "lblEUIncr"
            ' 
            ' lblEUFinal
            ' 
            resources.ApplyResources(lblEUFinal, "lblEUFinal")
            lblEUFinal.Name = "lblEUFinal"
            ' 
            ' lblEUTime
            ' 
            resources.ApplyResources(lblEUTime, "lblEUTime")
            lblEUTime.Name = "lblEUTime"
            ' 
            ' lblEUStart
            ' 
            resources.ApplyResources(lblEUStart, "lblEUStart")
            lblEUStart.Name = "lblEUStart"
            ' 
            ' lblValTime
            ' 
            lblValTime.BackColor = SystemColors.Control
            lblValTime.BorderStyle = BorderStyle.FixedSingle
            resources.ApplyResources(lblValTime, "lblValTime")
            lblValTime.Name = "lblValTime"
            ' 
            ' lblTime
            ' 
            lblTime.BackColor = SystemColors.Control
            resources.ApplyResources(lblTime, "lblTime")
            lblTime.Name = "lblTime"
            ' 
            ' lblValIncr
            ' 
            lblValIncr.BackColor = SystemColors.Control
            lblValIncr.BorderStyle = BorderStyle.FixedSingle
            resources.ApplyResources(lblValIncr, "lblValIncr")
            lblValIncr.Name = "lblValIncr"
            ' 
            ' lblIncr
            ' 
            lblIncr.BackColor = SystemColors.Control
            resources.ApplyResources(lblIncr, "lblIncr")
            lblIncr.Name = "lblIncr"
            ' 
            ' lblValFinal
            ' 
            lblValFinal.BackColor = SystemColors.Control
            lblValFinal.BorderStyle = BorderStyle.FixedSingle
            resources.ApplyResources(lblValFinal, "lblValFinal")
            lblValFinal.Name = "lblValFinal"
            ' 
            ' lblFinal
            ' 
            lblFinal.BackColor = SystemColors.Control
            resources.ApplyResources(lblFinal, "lblFinal")
            lblFinal.Name = "lblFinal"
            ' 
            ' lblValStart
            ' 
            lblValStart.BackColor = SystemColors.Control
            lblValStart.BorderStyle = BorderStyle.FixedSingle
            resources.ApplyResources(lblValStart, "lblValStart")
            lblValStart.Name = "lblValStart"
            ' 
            ' lblStart
            ' 
            lblStart.BackColor = SystemColors.Control
            resources.ApplyResources(lblStart, "lblStart")
            lblStart.Name = "lblStart"
            ' 
            ' lblValMotSect
            ' 
            lblValMotSect.BackColor = SystemColors.Control
            lblValMotSect.BorderStyle = BorderStyle.FixedSingle
            resources.ApplyResources(lblValMotSect, "lblValMotSect")
            lblValMotSect.Name = "lblValMotSect"
            ' 
            ' lblMotSect
            ' 
            lblMotSect.BackColor = SystemColors.Control
            resources.ApplyResources(lblMotSect, "lblMotSect")
            lblMotSect.Name = "lblMotSect"
            ' 
            ' ChartLegend
            ' 
            resources.ApplyResources(ChartLegend, "ChartLegend")
            ChartLegend.BackColor = Color.White
            ChartLegend.BorderStyle = BorderStyle.FixedSingle
            ChartLegend.Name = "ChartLegend"
            ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
            ' 
            ' Panel2
            ' 
            Panel2.Controls.Add(ChartVoltage)
            Panel2.Controls.Add(Panel6)
            resources.ApplyResources(Panel2, "Panel2")
            Panel2.Name = "Panel2"
            ' 
            ' ChartVoltage
            ' 
            ChartVoltage.BackColor = Color.White
            resources.ApplyResources(ChartVoltage, "ChartVoltage")
            ChartVoltage.Name = "ChartVoltage"
            ChartVoltage.PropBag = resources.GetString("ChartVoltage.PropBag")
            ' 
            ' Panel6
            ' 
            Panel6.BorderStyle = BorderStyle.FixedSingle
            Panel6.Controls.Add(GraphSliderCV)
            Panel6.Controls.Add(cboScaleCV)
            resources.ApplyResources(Panel6, "Panel6")
            Panel6.Name = "Panel6"
            ' 
            ' GraphSliderCV
            ' 
            resources.ApplyResources(GraphSliderCV, "GraphSliderCV")
            GraphSliderCV.Name = "GraphSliderCV"
            ' 
            ' cboScaleCV
            ' 
            resources.ApplyResources(cboScaleCV, "cboScaleCV")
            cboScaleCV.DropDownStyle = ComboBoxStyle.DropDownList
            cboScaleCV.Name = "cboScaleCV"
            ' 
            ' GraphSplitter
            ' 
            GraphSplitter.BorderStyle = BorderStyle.Fixed3D
            resources.ApplyResources(GraphSplitter, "GraphSplitter")
            GraphSplitter.Name = "GraphSplitter"
            GraphSplitter.TabStop = False
            ' 
            ' PanelNamePlate
            ' 
            PanelNamePlate.BackColor = Color.White
            resources.ApplyResources(PanelNamePlate, "PanelNamePlate")
            PanelNamePlate.Name = "PanelNamePlate"
            ' 
            ' Panel3
            ' 
            Panel3.Controls.Add(ChartTime)
            Panel3.Controls.Add(Panel5)
            resources.ApplyResources(Panel3, "Panel3")
            Panel3.Name = "Panel3"
            ' 
            ' ChartTime
            ' 
            ChartTime.BackColor = Color.White
            resources.ApplyResources(ChartTime, "ChartTime")
            ChartTime.Name = "ChartTime"
            ChartTime.PropBag = resources.GetString("ChartTime.PropBag")
            ' 
            ' Panel5
            ' 
            Panel5.BorderStyle = BorderStyle.FixedSingle
            Panel5.Controls.Add(GraphSliderCT)
            Panel5.Controls.Add(cboScaleCT)
            resources.ApplyResources(Panel5, "Panel5")
            Panel5.Name = "Panel5"
            ' 
            ' GraphSliderCT
            ' 
            resources.ApplyResources(GraphSliderCT, "GraphSliderCT")
            GraphSliderCT.Name = "GraphSliderCT"
            ' 
            ' cboScaleCT
            ' 
            resources.ApplyResources(cboScaleCT, "cboScaleCT")
            cboScaleCT.DropDownStyle = ComboBoxStyle.DropDownList
            cboScaleCT.Name = "cboScaleCT"
            ' 
            ' StepVoltageData
            ' 
            resources.ApplyResources(Me, "$this")
            Controls.Add(Panel3)
            Controls.Add(PanelNamePlate)
            Controls.Add(GraphSplitter)
            Controls.Add(Panel2)
            Controls.Add(Panel1)
            Name = "StepVoltageData"
            Panel1.ResumeLayout(False)
            CType(ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
            Panel2.ResumeLayout(False)
            CType(ChartVoltage, System.ComponentModel.ISupportInitialize).EndInit()
            Panel6.ResumeLayout(False)
            Panel3.ResumeLayout(False)
            CType(ChartTime, System.ComponentModel.ISupportInitialize).EndInit()
            Panel5.ResumeLayout(False)
            ResumeLayout(False)

        End Sub

    End Class
End Namespace
