Namespace belmemex.mce
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RICData
    Inherits Global.belmemex.util.BelmemexForm

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ConditionCodeControl1 As Global.belmemex.util.healthLevelControl
    Friend WithEvents chk12 As System.Windows.Forms.CheckBox
    Friend WithEvents chk13 As System.Windows.Forms.CheckBox
    Friend WithEvents chk23 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblRes23 As System.Windows.Forms.Label
    Friend WithEvents lblRes13 As System.Windows.Forms.Label
    Friend WithEvents lblAverage As System.Windows.Forms.Label
    Friend WithEvents lblRes12 As System.Windows.Forms.Label
    Friend WithEvents lblSTD As System.Windows.Forms.Label
    Friend WithEvents lblValMotSect As System.Windows.Forms.Label
    Friend WithEvents lblValFreq As System.Windows.Forms.Label
    Friend WithEvents lblValRes12 As System.Windows.Forms.Label
    Friend WithEvents lblValRes13 As System.Windows.Forms.Label
    Friend WithEvents lblValRes23 As System.Windows.Forms.Label
    Friend WithEvents lblValIncr As System.Windows.Forms.Label
    Friend WithEvents lblValAverage As System.Windows.Forms.Label
    Friend WithEvents lblValStd As System.Windows.Forms.Label
    Friend WithEvents lblValDevFact As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents GraphSplitter As System.Windows.Forms.Splitter
    Friend WithEvents lblMotSect As System.Windows.Forms.Label
    Friend WithEvents lblFreq As System.Windows.Forms.Label
    Friend WithEvents lblDevFact As System.Windows.Forms.Label
    Friend WithEvents lblIncr As System.Windows.Forms.Label
    Friend WithEvents lblEURes23 As System.Windows.Forms.Label
    Friend WithEvents lblEURes13 As System.Windows.Forms.Label
    Friend WithEvents lblEURes12 As System.Windows.Forms.Label
    Friend WithEvents lblEUFreq As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ChartPolar As C1.Win.C1Chart.C1Chart
    Friend WithEvents ChartXY As C1.Win.C1Chart.C1Chart
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents GraphSlider As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents lblTestError As System.Windows.Forms.Label
    Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RICData))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ConditionCodeControl1 = New Global.belmemex.util.healthLevelControl()
        Me.lblTestError = New System.Windows.Forms.Label()
        Me.chk23 = New System.Windows.Forms.CheckBox()
        Me.chk13 = New System.Windows.Forms.CheckBox()
        Me.chk12 = New System.Windows.Forms.CheckBox()
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.lblValDevFact = New System.Windows.Forms.Label()
        Me.lblValStd = New System.Windows.Forms.Label()
        Me.lblValAverage = New System.Windows.Forms.Label()
        Me.lblValRes23 = New System.Windows.Forms.Label()
        Me.lblValRes13 = New System.Windows.Forms.Label()
        Me.lblValRes12 = New System.Windows.Forms.Label()
        Me.lblValFreq = New System.Windows.Forms.Label()
        Me.lblValIncr = New System.Windows.Forms.Label()
        Me.lblValMotSect = New System.Windows.Forms.Label()
        Me.lblEURes23 = New System.Windows.Forms.Label()
        Me.lblRes23 = New System.Windows.Forms.Label()
        Me.lblEURes13 = New System.Windows.Forms.Label()
        Me.lblRes13 = New System.Windows.Forms.Label()
        Me.lblEURes12 = New System.Windows.Forms.Label()
        Me.lblAverage = New System.Windows.Forms.Label()
        Me.lblRes12 = New System.Windows.Forms.Label()
        Me.lblEUFreq = New System.Windows.Forms.Label()
        Me.lblFreq = New System.Windows.Forms.Label()
        Me.lblDevFact = New System.Windows.Forms.Label()
        Me.lblSTD = New System.Windows.Forms.Label()
        Me.lblIncr = New System.Windows.Forms.Label()
        Me.lblMotSect = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.GraphSlider = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        Me.ChartXY = New C1.Win.C1Chart.C1Chart()
        Me.GraphSplitter = New System.Windows.Forms.Splitter()
        Me.PanelNamePlate = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ChartPolar = New C1.Win.C1Chart.C1Chart()
        Me.Panel1.SuspendLayout()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.ChartXY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.ChartPolar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.ConditionCodeControl1)
        Me.Panel1.Controls.Add(Me.lblTestError)
        Me.Panel1.Controls.Add(Me.chk23)
        Me.Panel1.Controls.Add(Me.chk13)
        Me.Panel1.Controls.Add(Me.chk12)
        Me.Panel1.Controls.Add(Me.ChartLegend)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.lblValDevFact)
        Me.Panel1.Controls.Add(Me.lblValStd)
        Me.Panel1.Controls.Add(Me.lblValAverage)
        Me.Panel1.Controls.Add(Me.lblValRes23)
        Me.Panel1.Controls.Add(Me.lblValRes13)
        Me.Panel1.Controls.Add(Me.lblValRes12)
        Me.Panel1.Controls.Add(Me.lblValFreq)
        Me.Panel1.Controls.Add(Me.lblValIncr)
        Me.Panel1.Controls.Add(Me.lblValMotSect)
        Me.Panel1.Controls.Add(Me.lblEURes23)
        Me.Panel1.Controls.Add(Me.lblRes23)
        Me.Panel1.Controls.Add(Me.lblEURes13)
        Me.Panel1.Controls.Add(Me.lblRes13)
        Me.Panel1.Controls.Add(Me.lblEURes12)
        Me.Panel1.Controls.Add(Me.lblAverage)
        Me.Panel1.Controls.Add(Me.lblRes12)
        Me.Panel1.Controls.Add(Me.lblEUFreq)
        Me.Panel1.Controls.Add(Me.lblFreq)
        Me.Panel1.Controls.Add(Me.lblDevFact)
        Me.Panel1.Controls.Add(Me.lblSTD)
        Me.Panel1.Controls.Add(Me.lblIncr)
        Me.Panel1.Controls.Add(Me.lblMotSect)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'ConditionCodeControl1
        '
        resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
        Me.ConditionCodeControl1.AssetDS = Nothing
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.HealthLevelID = 0
        '
        'lblTestError
        '
        Me.lblTestError.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblTestError, "lblTestError")
        Me.lblTestError.Name = "lblTestError"
        '
        'chk23
        '
        resources.ApplyResources(Me.chk23, "chk23")
        Me.chk23.Name = "chk23"
        '
        'chk13
        '
        resources.ApplyResources(Me.chk13, "chk13")
        Me.chk13.Name = "chk13"
        '
        'chk12
        '
        resources.ApplyResources(Me.chk12, "chk12")
        Me.chk12.Name = "chk12"
        '
        'ChartLegend
        '
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'Splitter1
        '
        resources.ApplyResources(Me.Splitter1, "Splitter1")
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.TabStop = False
        '
        'lblValDevFact
        '
        Me.lblValDevFact.BackColor = System.Drawing.SystemColors.Control
        Me.lblValDevFact.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValDevFact, "lblValDevFact")
        Me.lblValDevFact.Name = "lblValDevFact"
        '
        'lblValStd
        '
        Me.lblValStd.BackColor = System.Drawing.SystemColors.Control
        Me.lblValStd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValStd, "lblValStd")
        Me.lblValStd.Name = "lblValStd"
        '
        'lblValAverage
        '
        Me.lblValAverage.BackColor = System.Drawing.SystemColors.Control
        Me.lblValAverage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValAverage, "lblValAverage")
        Me.lblValAverage.Name = "lblValAverage"
        '
        'lblValRes23
        '
        Me.lblValRes23.BackColor = System.Drawing.SystemColors.Control
        Me.lblValRes23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValRes23, "lblValRes23")
        Me.lblValRes23.Name = "lblValRes23"
        '
        'lblValRes13
        '
        Me.lblValRes13.BackColor = System.Drawing.SystemColors.Control
        Me.lblValRes13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValRes13, "lblValRes13")
        Me.lblValRes13.Name = "lblValRes13"
        '
        'lblValRes12
        '
        Me.lblValRes12.BackColor = System.Drawing.SystemColors.Control
        Me.lblValRes12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValRes12, "lblValRes12")
        Me.lblValRes12.Name = "lblValRes12"
        '
        'lblValFreq
        '
        Me.lblValFreq.BackColor = System.Drawing.SystemColors.Control
        Me.lblValFreq.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValFreq, "lblValFreq")
        Me.lblValFreq.Name = "lblValFreq"
        '
        'lblValIncr
        '
        Me.lblValIncr.BackColor = System.Drawing.SystemColors.Control
        Me.lblValIncr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValIncr, "lblValIncr")
        Me.lblValIncr.Name = "lblValIncr"
        '
        'lblValMotSect
        '
        Me.lblValMotSect.BackColor = System.Drawing.SystemColors.Control
        Me.lblValMotSect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValMotSect, "lblValMotSect")
        Me.lblValMotSect.Name = "lblValMotSect"
        '
        'lblEURes23
        '
        resources.ApplyResources(Me.lblEURes23, "lblEURes23")
        Me.lblEURes23.Name = "lblEURes23"
        '
        'lblRes23
        '
        resources.ApplyResources(Me.lblRes23, "lblRes23")
        Me.lblRes23.Name = "lblRes23"
        '
        'lblEURes13
        '
        resources.ApplyResources(Me.lblEURes13, "lblEURes13")
        Me.lblEURes13.Name = "lblEURes13"
        '
        'lblRes13
        '
        resources.ApplyResources(Me.lblRes13, "lblRes13")
        Me.lblRes13.Name = "lblRes13"
        '
        'lblEURes12
        '
        resources.ApplyResources(Me.lblEURes12, "lblEURes12")
        Me.lblEURes12.Name = "lblEURes12"
        '
        'lblAverage
        '
        resources.ApplyResources(Me.lblAverage, "lblAverage")
        Me.lblAverage.Name = "lblAverage"
        '
        'lblRes12
        '
        resources.ApplyResources(Me.lblRes12, "lblRes12")
        Me.lblRes12.Name = "lblRes12"
        '
        'lblEUFreq
        '
        resources.ApplyResources(Me.lblEUFreq, "lblEUFreq")
        Me.lblEUFreq.Name = "lblEUFreq"
        '
        'lblFreq
        '
        resources.ApplyResources(Me.lblFreq, "lblFreq")
        Me.lblFreq.Name = "lblFreq"
        '
        'lblDevFact
        '
        resources.ApplyResources(Me.lblDevFact, "lblDevFact")
        Me.lblDevFact.Name = "lblDevFact"
        '
        'lblSTD
        '
        resources.ApplyResources(Me.lblSTD, "lblSTD")
        Me.lblSTD.Name = "lblSTD"
        '
        'lblIncr
        '
        resources.ApplyResources(Me.lblIncr, "lblIncr")
        Me.lblIncr.Name = "lblIncr"
        '
        'lblMotSect
        '
        Me.lblMotSect.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblMotSect, "lblMotSect")
        Me.lblMotSect.Name = "lblMotSect"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel5)
        Me.Panel2.Controls.Add(Me.ChartXY)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.GraphSlider)
        Me.Panel5.Controls.Add(Me.cboScale)
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        '
        'GraphSlider
        '
        resources.ApplyResources(Me.GraphSlider, "GraphSlider")
        Me.GraphSlider.Name = "GraphSlider"
        '
        'cboScale
        '
        resources.ApplyResources(Me.cboScale, "cboScale")
        Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScale.Name = "cboScale"
        '
        'ChartXY
        '
        Me.ChartXY.AccessibleRole = System.Windows.Forms.AccessibleRole.StaticText
        resources.ApplyResources(Me.ChartXY, "ChartXY")
        Me.ChartXY.Name = "ChartXY"
        Me.ChartXY.PropBag = resources.GetString("ChartXY.PropBag")
        '
        'GraphSplitter
        '
        Me.GraphSplitter.BackColor = System.Drawing.SystemColors.Control
        Me.GraphSplitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.GraphSplitter, "GraphSplitter")
        Me.GraphSplitter.Name = "GraphSplitter"
        Me.GraphSplitter.TabStop = False
        '
        'PanelNamePlate
        '
        Me.PanelNamePlate.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.PanelNamePlate, "PanelNamePlate")
        Me.PanelNamePlate.Name = "PanelNamePlate"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ChartPolar)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'ChartPolar
        '
        Me.ChartPolar.AccessibleRole = System.Windows.Forms.AccessibleRole.StaticText
        resources.ApplyResources(Me.ChartPolar, "ChartPolar")
        Me.ChartPolar.Name = "ChartPolar"
        Me.ChartPolar.PropBag = resources.GetString("ChartPolar.PropBag")
        '
        'RICData
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.PanelNamePlate)
        Me.Controls.Add(Me.GraphSplitter)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "RICData"
        Me.Panel1.ResumeLayout(False)
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        CType(Me.ChartXY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        CType(Me.ChartPolar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
