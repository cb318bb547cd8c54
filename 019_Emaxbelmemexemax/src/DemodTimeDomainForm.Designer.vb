Partial Class DemodTimeDomainForm
    Inherits ClsFormControlUtil

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents PanelChart As Panel
    Friend WithEvents PanelChartTools As Panel
    Friend WithEvents lblValProbeSetting As Label
    Friend WithEvents lblProbeSetting As Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DemodTimeDomainForm))
        Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.lblValProbeSetting = New System.Windows.Forms.Label()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.PanelChartTools = New System.Windows.Forms.Panel()
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChart.SuspendLayout()
        Me.PanelChartTools.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChartLegend
        '
        resources.ApplyResources(Me.ChartLegend, "ChartLegend")
        Me.ChartLegend.BackColor = System.Drawing.Color.White
        Me.ChartLegend.Name = "ChartLegend"
        Me.ChartLegend.PropBag = resources.GetString("ChartLegend.PropBag")
        '
        'chart
        '
        resources.ApplyResources(Me.chart, "chart")
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        '
        'lblValProbeSetting
        '
        resources.ApplyResources(Me.lblValProbeSetting, "lblValProbeSetting")
        Me.lblValProbeSetting.BackColor = System.Drawing.SystemColors.Control
        Me.lblValProbeSetting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblValProbeSetting.Name = "lblValProbeSetting"
        '
        'lblProbeSetting
        '
        resources.ApplyResources(Me.lblProbeSetting, "lblProbeSetting")
        Me.lblProbeSetting.Name = "lblProbeSetting"
        '
        'PanelChart
        '
        resources.ApplyResources(Me.PanelChart, "PanelChart")
        Me.PanelChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChart.Controls.Add(Me.chart)
        Me.PanelChart.Controls.Add(Me.PanelChartTools)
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
        'DemodTimeDomainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblProbeSetting)
        Me.Controls.Add(Me.lblValProbeSetting)
        Me.Controls.Add(Me.ChartLegend)
        Me.Controls.Add(Me.PanelChart)
        Me.Name = "DemodTimeDomainForm"
        CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChart.ResumeLayout(False)
        Me.PanelChartTools.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
