Partial Class PowerHarmonicsForm
    Inherits ClsFormControlUtil


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PowerHarmonicsForm))
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.PanelChartTools = New System.Windows.Forms.Panel()
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkTotal = New System.Windows.Forms.CheckBox()
        Me.cmdPhaseOn = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdPhaseOff = New System.Windows.Forms.Button()
        Me.fraPhase1 = New System.Windows.Forms.GroupBox()
        Me.chk2 = New System.Windows.Forms.CheckBox()
        Me.chk1 = New System.Windows.Forms.CheckBox()
        Me.chk3 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optDB = New System.Windows.Forms.RadioButton()
        Me.optLinear = New System.Windows.Forms.RadioButton()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChart.SuspendLayout()
        Me.PanelChartTools.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.fraPhase1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChartLegend
        '
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'chart
        '
        Me.chart.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.chart, "chart")
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        '
        'lblValProbeSetting
        '
        Me.lblValProbeSetting.BackColor = System.Drawing.SystemColors.Control
        Me.lblValProbeSetting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblValProbeSetting, "lblValProbeSetting")
        Me.lblValProbeSetting.Name = "lblValProbeSetting"
        '
        'lblProbeSetting
        '
        resources.ApplyResources(Me.lblProbeSetting, "lblProbeSetting")
        Me.lblProbeSetting.Name = "lblProbeSetting"
        '
        'PanelChart
        '
        Me.PanelChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChart.Controls.Add(Me.chart)
        Me.PanelChart.Controls.Add(Me.PanelChartTools)
        resources.ApplyResources(Me.PanelChart, "PanelChart")
        Me.PanelChart.Name = "PanelChart"
        '
        'PanelChartTools
        '
        Me.PanelChartTools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChartTools.Controls.Add(Me.ScrollHChart)
        Me.PanelChartTools.Controls.Add(Me.cboScale)
        resources.ApplyResources(Me.PanelChartTools, "PanelChartTools")
        Me.PanelChartTools.Name = "PanelChartTools"
        '
        'ScrollHChart
        '
        resources.ApplyResources(Me.ScrollHChart, "ScrollHChart")
        Me.ScrollHChart.Name = "ScrollHChart"
        '
        'cboScale
        '
        resources.ApplyResources(Me.cboScale, "cboScale")
        Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScale.Name = "cboScale"
        '
        'PanelBottom
        '
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.lblProbeSetting)
        Me.PanelBottom.Controls.Add(Me.lblValProbeSetting)
        Me.PanelBottom.Controls.Add(Me.ChartLegend)
        Me.PanelBottom.Controls.Add(Me.Panel1)
        Me.PanelBottom.Controls.Add(Me.GroupBox1)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkTotal)
        Me.Panel1.Controls.Add(Me.cmdPhaseOn)
        Me.Panel1.Controls.Add(Me.cmdPhaseOff)
        Me.Panel1.Controls.Add(Me.fraPhase1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'chkTotal
        '
        resources.ApplyResources(Me.chkTotal, "chkTotal")
        Me.chkTotal.Name = "chkTotal"
        '
        'cmdPhaseOn
        '
        resources.ApplyResources(Me.cmdPhaseOn, "cmdPhaseOn")
        Me.cmdPhaseOn.ImageList = Me.ImageList1
        Me.cmdPhaseOn.Name = "cmdPhaseOn"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "icon-x.png")
        Me.ImageList1.Images.SetKeyName(1, "icon-checkmark.png")
        '
        'cmdPhaseOff
        '
        resources.ApplyResources(Me.cmdPhaseOff, "cmdPhaseOff")
        Me.cmdPhaseOff.ImageList = Me.ImageList1
        Me.cmdPhaseOff.Name = "cmdPhaseOff"
        '
        'fraPhase1
        '
        Me.fraPhase1.Controls.Add(Me.chk2)
        Me.fraPhase1.Controls.Add(Me.chk1)
        Me.fraPhase1.Controls.Add(Me.chk3)
        resources.ApplyResources(Me.fraPhase1, "fraPhase1")
        Me.fraPhase1.Name = "fraPhase1"
        Me.fraPhase1.TabStop = False
        '
        'chk2
        '
        resources.ApplyResources(Me.chk2, "chk2")
        Me.chk2.Name = "chk2"
        '
        'chk1
        '
        resources.ApplyResources(Me.chk1, "chk1")
        Me.chk1.Name = "chk1"
        '
        'chk3
        '
        resources.ApplyResources(Me.chk3, "chk3")
        Me.chk3.Name = "chk3"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optDB)
        Me.GroupBox1.Controls.Add(Me.optLinear)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'optDB
        '
        resources.ApplyResources(Me.optDB, "optDB")
        Me.optDB.Name = "optDB"
        '
        'optLinear
        '
        resources.ApplyResources(Me.optLinear, "optLinear")
        Me.optLinear.Name = "optLinear"
        '
        'PowerHarmonicsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChart)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "PowerHarmonicsForm"
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChart.ResumeLayout(False)
        Me.PanelChartTools.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.fraPhase1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optDB As System.Windows.Forms.RadioButton
    Friend WithEvents optLinear As System.Windows.Forms.RadioButton
    Friend WithEvents fraPhase1 As System.Windows.Forms.GroupBox
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents chk2 As System.Windows.Forms.CheckBox
    Friend WithEvents chk1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTotal As System.Windows.Forms.CheckBox
    Friend WithEvents cmdPhaseOn As System.Windows.Forms.Button
    Friend WithEvents cmdPhaseOff As System.Windows.Forms.Button
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelChartTools As System.Windows.Forms.Panel

End Class
