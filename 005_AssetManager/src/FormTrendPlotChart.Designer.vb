<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTrendPlotChart
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTrendPlotChart))
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.cbo1 = New System.Windows.Forms.ComboBox()
        Me.chkKPI4 = New System.Windows.Forms.CheckBox()
        Me.chkKPI3 = New System.Windows.Forms.CheckBox()
        Me.chkKPI2 = New System.Windows.Forms.CheckBox()
        Me.chkKPI1 = New System.Windows.Forms.CheckBox()
        Me.lblDateTimeVal = New System.Windows.Forms.Label()
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSeries1Val = New System.Windows.Forms.Label()
        Me.lblSeries3 = New System.Windows.Forms.Label()
        Me.lblSeries3Val = New System.Windows.Forms.Label()
        Me.lblSeries2 = New System.Windows.Forms.Label()
        Me.lblSeries2Val = New System.Windows.Forms.Label()
        Me.lblSeries1 = New System.Windows.Forms.Label()
        Me.lblSeries4 = New System.Windows.Forms.Label()
        Me.lblSeries4Val = New System.Windows.Forms.Label()
        Me.PanelChart = New System.Windows.Forms.Panel()
        Me.HScroll = New System.Windows.Forms.HScrollBar()
        Me.C1Chart2 = New C1.Win.C1Chart.C1Chart()
        Me.PanelMessage = New System.Windows.Forms.Panel()
        Me.C1Chart1 = New C1.Win.C1Chart.C1Chart()
        Me.chart = New C1.Win.C1Chart.C1Chart()
        Me.chartMessage = New System.Windows.Forms.Label()
        Me.PanelChartTools = New System.Windows.Forms.Panel()
        Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
        Me.cboScale = New System.Windows.Forms.ComboBox()
        Me.PanelBottom.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelChart.SuspendLayout()
        CType(Me.C1Chart2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelMessage.SuspendLayout()
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChartTools.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelBottom.AutoScroll = True
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.cbo1)
        Me.PanelBottom.Controls.Add(Me.chkKPI4)
        Me.PanelBottom.Controls.Add(Me.chkKPI3)
        Me.PanelBottom.Controls.Add(Me.chkKPI2)
        Me.PanelBottom.Controls.Add(Me.chkKPI1)
        Me.PanelBottom.Controls.Add(Me.lblDateTimeVal)
        Me.PanelBottom.Controls.Add(Me.lblDateTime)
        Me.PanelBottom.Controls.Add(Me.TableLayoutPanel1)
        Me.PanelBottom.Location = New System.Drawing.Point(-1, 550)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(1199, 96)
        Me.PanelBottom.TabIndex = 10
        '
        'cbo1
        '
        Me.cbo1.Dock = System.Windows.Forms.DockStyle.Right
        Me.cbo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo1.Items.AddRange(New Object() {"Full", "x2", "x4", "x8", "x16", "x32", "x64", "x128"})
        Me.cbo1.Location = New System.Drawing.Point(1101, 0)
        Me.cbo1.Name = "cbo1"
        Me.cbo1.Size = New System.Drawing.Size(96, 21)
        Me.cbo1.TabIndex = 95
        Me.cbo1.Visible = False
        '
        'chkKPI4
        '
        Me.chkKPI4.AutoSize = True
        Me.chkKPI4.Location = New System.Drawing.Point(13, 48)
        Me.chkKPI4.Name = "chkKPI4"
        Me.chkKPI4.Size = New System.Drawing.Size(15, 14)
        Me.chkKPI4.TabIndex = 13
        Me.chkKPI4.UseVisualStyleBackColor = True
        '
        'chkKPI3
        '
        Me.chkKPI3.AutoSize = True
        Me.chkKPI3.Location = New System.Drawing.Point(13, 33)
        Me.chkKPI3.Name = "chkKPI3"
        Me.chkKPI3.Size = New System.Drawing.Size(15, 14)
        Me.chkKPI3.TabIndex = 12
        Me.chkKPI3.UseVisualStyleBackColor = True
        '
        'chkKPI2
        '
        Me.chkKPI2.AutoSize = True
        Me.chkKPI2.Location = New System.Drawing.Point(13, 18)
        Me.chkKPI2.Name = "chkKPI2"
        Me.chkKPI2.Size = New System.Drawing.Size(15, 14)
        Me.chkKPI2.TabIndex = 11
        Me.chkKPI2.UseVisualStyleBackColor = True
        '
        'chkKPI1
        '
        Me.chkKPI1.AutoSize = True
        Me.chkKPI1.Location = New System.Drawing.Point(13, 2)
        Me.chkKPI1.Name = "chkKPI1"
        Me.chkKPI1.Size = New System.Drawing.Size(15, 14)
        Me.chkKPI1.TabIndex = 10
        Me.chkKPI1.UseVisualStyleBackColor = True
        '
        'lblDateTimeVal
        '
        Me.lblDateTimeVal.AutoSize = True
        Me.lblDateTimeVal.Location = New System.Drawing.Point(448, 3)
        Me.lblDateTimeVal.Name = "lblDateTimeVal"
        Me.lblDateTimeVal.Size = New System.Drawing.Size(10, 13)
        Me.lblDateTimeVal.TabIndex = 9
        Me.lblDateTimeVal.Text = " "
        '
        'lblDateTime
        '
        Me.lblDateTime.AutoSize = True
        Me.lblDateTime.Location = New System.Drawing.Point(409, 3)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.Size = New System.Drawing.Size(33, 13)
        Me.lblDateTime.TabIndex = 8
        Me.lblDateTime.Text = "Time:"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeries1Val, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeries3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeries3Val, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeries2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeries2Val, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeries1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeries4, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeries4Val, 1, 3)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(31, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(345, 52)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'lblSeries1Val
        '
        Me.lblSeries1Val.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSeries1Val.AutoSize = True
        Me.lblSeries1Val.Location = New System.Drawing.Point(19, 0)
        Me.lblSeries1Val.Name = "lblSeries1Val"
        Me.lblSeries1Val.Size = New System.Drawing.Size(10, 13)
        Me.lblSeries1Val.TabIndex = 2
        Me.lblSeries1Val.Text = " "
        Me.lblSeries1Val.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSeries3
        '
        Me.lblSeries3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSeries3.AutoSize = True
        Me.lblSeries3.Location = New System.Drawing.Point(3, 26)
        Me.lblSeries3.Name = "lblSeries3"
        Me.lblSeries3.Size = New System.Drawing.Size(10, 13)
        Me.lblSeries3.TabIndex = 5
        Me.lblSeries3.Text = " "
        '
        'lblSeries3Val
        '
        Me.lblSeries3Val.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSeries3Val.AutoSize = True
        Me.lblSeries3Val.Location = New System.Drawing.Point(19, 26)
        Me.lblSeries3Val.Name = "lblSeries3Val"
        Me.lblSeries3Val.Size = New System.Drawing.Size(10, 13)
        Me.lblSeries3Val.TabIndex = 6
        Me.lblSeries3Val.Text = " "
        Me.lblSeries3Val.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSeries2
        '
        Me.lblSeries2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSeries2.AutoSize = True
        Me.lblSeries2.Location = New System.Drawing.Point(3, 13)
        Me.lblSeries2.Name = "lblSeries2"
        Me.lblSeries2.Size = New System.Drawing.Size(10, 13)
        Me.lblSeries2.TabIndex = 3
        Me.lblSeries2.Text = " "
        '
        'lblSeries2Val
        '
        Me.lblSeries2Val.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSeries2Val.AutoSize = True
        Me.lblSeries2Val.Location = New System.Drawing.Point(19, 13)
        Me.lblSeries2Val.Name = "lblSeries2Val"
        Me.lblSeries2Val.Size = New System.Drawing.Size(10, 13)
        Me.lblSeries2Val.TabIndex = 4
        Me.lblSeries2Val.Text = " "
        Me.lblSeries2Val.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSeries1
        '
        Me.lblSeries1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSeries1.AutoSize = True
        Me.lblSeries1.Location = New System.Drawing.Point(3, 0)
        Me.lblSeries1.Name = "lblSeries1"
        Me.lblSeries1.Size = New System.Drawing.Size(10, 13)
        Me.lblSeries1.TabIndex = 1
        Me.lblSeries1.Text = " "
        '
        'lblSeries4
        '
        Me.lblSeries4.AutoSize = True
        Me.lblSeries4.Location = New System.Drawing.Point(3, 39)
        Me.lblSeries4.Name = "lblSeries4"
        Me.lblSeries4.Size = New System.Drawing.Size(10, 13)
        Me.lblSeries4.TabIndex = 7
        Me.lblSeries4.Text = " "
        '
        'lblSeries4Val
        '
        Me.lblSeries4Val.AutoSize = True
        Me.lblSeries4Val.Location = New System.Drawing.Point(19, 39)
        Me.lblSeries4Val.Name = "lblSeries4Val"
        Me.lblSeries4Val.Size = New System.Drawing.Size(10, 13)
        Me.lblSeries4Val.TabIndex = 8
        Me.lblSeries4Val.Text = " "
        '
        'PanelChart
        '
        Me.PanelChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChart.Controls.Add(Me.PanelBottom)
        Me.PanelChart.Controls.Add(Me.HScroll)
        Me.PanelChart.Controls.Add(Me.C1Chart2)
        Me.PanelChart.Controls.Add(Me.PanelMessage)
        Me.PanelChart.Controls.Add(Me.PanelChartTools)
        Me.PanelChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelChart.Location = New System.Drawing.Point(0, 0)
        Me.PanelChart.Name = "PanelChart"
        Me.PanelChart.Padding = New System.Windows.Forms.Padding(2, 0, 2, 2)
        Me.PanelChart.Size = New System.Drawing.Size(1199, 647)
        Me.PanelChart.TabIndex = 8
        '
        'HScroll
        '
        Me.HScroll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HScroll.LargeChange = 20
        Me.HScroll.Location = New System.Drawing.Point(-1, 524)
        Me.HScroll.Name = "HScroll"
        Me.HScroll.Size = New System.Drawing.Size(1199, 23)
        Me.HScroll.SmallChange = 5
        Me.HScroll.TabIndex = 100
        Me.HScroll.Visible = False
        '
        'C1Chart2
        '
        Me.C1Chart2.AccessibleName = ""
        Me.C1Chart2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1Chart2.Location = New System.Drawing.Point(2, 11)
        Me.C1Chart2.Name = "C1Chart2"
        Me.C1Chart2.PropBag = resources.GetString("C1Chart2.PropBag")
        Me.C1Chart2.Size = New System.Drawing.Size(1196, 510)
        Me.C1Chart2.TabIndex = 99
        '
        'PanelMessage
        '
        Me.PanelMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelMessage.Controls.Add(Me.C1Chart1)
        Me.PanelMessage.Controls.Add(Me.chart)
        Me.PanelMessage.Controls.Add(Me.chartMessage)
        Me.PanelMessage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelMessage.Location = New System.Drawing.Point(2, 607)
        Me.PanelMessage.Name = "PanelMessage"
        Me.PanelMessage.Size = New System.Drawing.Size(1193, 16)
        Me.PanelMessage.TabIndex = 98
        '
        'C1Chart1
        '
        Me.C1Chart1.AllowDrop = True
        Me.C1Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1Chart1.Location = New System.Drawing.Point(0, 0)
        Me.C1Chart1.Name = "C1Chart1"
        Me.C1Chart1.PropBag = resources.GetString("C1Chart1.PropBag")
        Me.C1Chart1.Size = New System.Drawing.Size(1191, 14)
        Me.C1Chart1.TabIndex = 99
        '
        'chart
        '
        Me.chart.AccessibleName = ""
        Me.chart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chart.Location = New System.Drawing.Point(0, 0)
        Me.chart.Name = "chart"
        Me.chart.PropBag = resources.GetString("chart.PropBag")
        Me.chart.Size = New System.Drawing.Size(1191, 14)
        Me.chart.TabIndex = 98
        '
        'chartMessage
        '
        Me.chartMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chartMessage.ForeColor = System.Drawing.Color.Firebrick
        Me.chartMessage.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chartMessage.Location = New System.Drawing.Point(0, 0)
        Me.chartMessage.Name = "chartMessage"
        Me.chartMessage.Size = New System.Drawing.Size(1191, 14)
        Me.chartMessage.TabIndex = 0
        Me.chartMessage.Text = "Unable to find calculated speed.  Nameplate speed used to calculate eccentricity." &
    ""
        Me.chartMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelChartTools
        '
        Me.PanelChartTools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelChartTools.Controls.Add(Me.ScrollHChart)
        Me.PanelChartTools.Controls.Add(Me.cboScale)
        Me.PanelChartTools.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelChartTools.Location = New System.Drawing.Point(2, 623)
        Me.PanelChartTools.Name = "PanelChartTools"
        Me.PanelChartTools.Size = New System.Drawing.Size(1193, 20)
        Me.PanelChartTools.TabIndex = 96
        '
        'ScrollHChart
        '
        Me.ScrollHChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScrollHChart.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ScrollHChart.Location = New System.Drawing.Point(0, 0)
        Me.ScrollHChart.Name = "ScrollHChart"
        Me.ScrollHChart.Size = New System.Drawing.Size(1095, 18)
        Me.ScrollHChart.TabIndex = 97
        '
        'cboScale
        '
        Me.cboScale.Dock = System.Windows.Forms.DockStyle.Right
        Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScale.Location = New System.Drawing.Point(1095, 0)
        Me.cboScale.Name = "cboScale"
        Me.cboScale.Size = New System.Drawing.Size(96, 21)
        Me.cboScale.TabIndex = 94
        '
        'FormTrendPlotChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1199, 647)
        Me.Controls.Add(Me.PanelChart)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormTrendPlotChart"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trend Plot"
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.PanelChart.ResumeLayout(False)
        CType(Me.C1Chart2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMessage.ResumeLayout(False)
        CType(Me.C1Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChartTools.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PanelBottom As Panel
    Friend WithEvents PanelChart As Panel
    Friend WithEvents PanelMessage As Panel
    Friend WithEvents chartMessage As Label
    Friend WithEvents PanelChartTools As Panel
    Friend WithEvents ScrollHChart As HScrollBar
    Friend WithEvents cboScale As ComboBox
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
    Friend WithEvents C1Chart2 As C1.Win.C1Chart.C1Chart
    Friend WithEvents lblSeries1Val As Label
    Friend WithEvents lblSeries1 As Label
    Friend WithEvents lblSeries3Val As Label
    Friend WithEvents lblSeries3 As Label
    Friend WithEvents lblSeries2Val As Label
    Friend WithEvents lblSeries2 As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents lblDateTime As Label
    Friend WithEvents lblDateTimeVal As Label
    Friend WithEvents lblSeries4 As Label
    Friend WithEvents lblSeries4Val As Label
    Friend WithEvents chkKPI4 As CheckBox
    Friend WithEvents chkKPI3 As CheckBox
    Friend WithEvents chkKPI2 As CheckBox
    Friend WithEvents chkKPI1 As CheckBox
    Friend WithEvents cbo1 As ComboBox
    Friend WithEvents HScroll As HScrollBar
End Class
