Partial Class FormVCHarmonics
  Inherits ClsFormControlUtil

  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  Public WithEvents PanelTop As System.Windows.Forms.Panel
  Public WithEvents PanelRight As System.Windows.Forms.Panel
  Public WithEvents PanelBottom As System.Windows.Forms.Panel
  Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
  Friend WithEvents ConditionCodeControl1 As healthLevelControl
  Friend WithEvents PanelChartlegend As System.Windows.Forms.Panel
  Friend WithEvents PanelNP As System.Windows.Forms.Panel
  Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
  Friend WithEvents PanelChart As System.Windows.Forms.Panel
  Friend WithEvents chart As C1.Win.C1Chart.C1Chart
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents optDB As System.Windows.Forms.RadioButton
  Friend WithEvents optLinear As System.Windows.Forms.RadioButton
  Friend WithEvents PanelSelectLine As System.Windows.Forms.Panel
  Friend WithEvents cmdTogglePhase3On As System.Windows.Forms.Button
  Friend WithEvents cmdTogglePhase2On As System.Windows.Forms.Button
  Friend WithEvents cmdTogglePhase1On As System.Windows.Forms.Button
  Friend WithEvents cmdToggleVVOn As System.Windows.Forms.Button
  Friend WithEvents cmdToggleVOn As System.Windows.Forms.Button
  Friend WithEvents cmdToggleIOn As System.Windows.Forms.Button
  Friend WithEvents cmdTogglePhase3Off As System.Windows.Forms.Button
  Friend WithEvents cmdTogglePhase2Off As System.Windows.Forms.Button
  Friend WithEvents cmdTogglePhase1Off As System.Windows.Forms.Button
  Friend WithEvents cmdToggleVVOff As System.Windows.Forms.Button
  Friend WithEvents cmdToggleVOff As System.Windows.Forms.Button
  Friend WithEvents cmdToggleIOff As System.Windows.Forms.Button
  Friend WithEvents fraPhase3 As System.Windows.Forms.GroupBox
  Friend WithEvents chkV13 As System.Windows.Forms.CheckBox
  Friend WithEvents chkV3 As System.Windows.Forms.CheckBox
  Friend WithEvents chkI3 As System.Windows.Forms.CheckBox
  Friend WithEvents fraPhase2 As System.Windows.Forms.GroupBox
  Friend WithEvents chkV23 As System.Windows.Forms.CheckBox
  Friend WithEvents chkV2 As System.Windows.Forms.CheckBox
  Friend WithEvents chkI2 As System.Windows.Forms.CheckBox
  Friend WithEvents fraPhase1 As System.Windows.Forms.GroupBox
  Friend WithEvents chkV1 As System.Windows.Forms.CheckBox
  Friend WithEvents chkI1 As System.Windows.Forms.CheckBox
  Friend WithEvents chkV12 As System.Windows.Forms.CheckBox
  Friend WithEvents PanelScroll As System.Windows.Forms.Panel
  Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
  Friend WithEvents cboScale As System.Windows.Forms.ComboBox
  Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
  Friend WithEvents lblProbeSetting As System.Windows.Forms.Label

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVCHarmonics))
    Me.PanelRight = New System.Windows.Forms.Panel()
    Me.PanelNP = New System.Windows.Forms.Panel()
    Me.PanelChartlegend = New System.Windows.Forms.Panel()
    Me.ChartLegend = New C1.Win.C1Chart.C1Chart()
    Me.chart = New C1.Win.C1Chart.C1Chart()
    Me.PanelTop = New System.Windows.Forms.Panel()
    Me.ConditionCodeControl1 = New healthLevelControl()
    Me.lblValProbeSetting = New System.Windows.Forms.Label()
    Me.lblProbeSetting = New System.Windows.Forms.Label()
    Me.PanelChart = New System.Windows.Forms.Panel()
    Me.PanelScroll = New System.Windows.Forms.Panel()
    Me.ScrollHChart = New System.Windows.Forms.HScrollBar()
    Me.cboScale = New System.Windows.Forms.ComboBox()
    Me.PanelBottom = New System.Windows.Forms.Panel()
    Me.PanelSelectLine = New System.Windows.Forms.Panel()
    Me.cmdTogglePhase3On = New System.Windows.Forms.Button()
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.cmdTogglePhase2On = New System.Windows.Forms.Button()
    Me.cmdTogglePhase1On = New System.Windows.Forms.Button()
    Me.cmdToggleVVOn = New System.Windows.Forms.Button()
    Me.cmdToggleVOn = New System.Windows.Forms.Button()
    Me.cmdToggleIOn = New System.Windows.Forms.Button()
    Me.cmdTogglePhase3Off = New System.Windows.Forms.Button()
    Me.cmdTogglePhase2Off = New System.Windows.Forms.Button()
    Me.cmdTogglePhase1Off = New System.Windows.Forms.Button()
    Me.cmdToggleVVOff = New System.Windows.Forms.Button()
    Me.cmdToggleVOff = New System.Windows.Forms.Button()
    Me.cmdToggleIOff = New System.Windows.Forms.Button()
    Me.fraPhase3 = New System.Windows.Forms.GroupBox()
    Me.chkV13 = New System.Windows.Forms.CheckBox()
    Me.chkV3 = New System.Windows.Forms.CheckBox()
    Me.chkI3 = New System.Windows.Forms.CheckBox()
    Me.fraPhase2 = New System.Windows.Forms.GroupBox()
    Me.chkV23 = New System.Windows.Forms.CheckBox()
    Me.chkV2 = New System.Windows.Forms.CheckBox()
    Me.chkI2 = New System.Windows.Forms.CheckBox()
    Me.fraPhase1 = New System.Windows.Forms.GroupBox()
    Me.chkV1 = New System.Windows.Forms.CheckBox()
    Me.chkI1 = New System.Windows.Forms.CheckBox()
    Me.chkV12 = New System.Windows.Forms.CheckBox()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.optDB = New System.Windows.Forms.RadioButton()
    Me.optLinear = New System.Windows.Forms.RadioButton()
    Me.PanelRight.SuspendLayout()
    Me.PanelChartlegend.SuspendLayout()
    CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.chart, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.PanelTop.SuspendLayout()
    Me.PanelChart.SuspendLayout()
    Me.PanelScroll.SuspendLayout()
    Me.PanelBottom.SuspendLayout()
    Me.PanelSelectLine.SuspendLayout()
    Me.fraPhase3.SuspendLayout()
    Me.fraPhase2.SuspendLayout()
    Me.fraPhase1.SuspendLayout()
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'PanelRight
    '
    resources.ApplyResources(Me.PanelRight, "PanelRight")
    Me.PanelRight.BackColor = System.Drawing.Color.White
    Me.PanelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PanelRight.Controls.Add(Me.PanelNP)
    Me.PanelRight.Controls.Add(Me.PanelChartlegend)
    Me.PanelRight.Name = "PanelRight"
    '
    'PanelNP
    '
    resources.ApplyResources(Me.PanelNP, "PanelNP")
    Me.PanelNP.Name = "PanelNP"
    '
    'PanelChartlegend
    '
    Me.PanelChartlegend.Controls.Add(Me.ChartLegend)
    resources.ApplyResources(Me.PanelChartlegend, "PanelChartlegend")
    Me.PanelChartlegend.Name = "PanelChartlegend"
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
    'PanelTop
    '
    Me.PanelTop.Controls.Add(Me.ConditionCodeControl1)
    Me.PanelTop.Controls.Add(Me.lblValProbeSetting)
    Me.PanelTop.Controls.Add(Me.lblProbeSetting)
    resources.ApplyResources(Me.PanelTop, "PanelTop")
    Me.PanelTop.Name = "PanelTop"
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
    resources.ApplyResources(Me.PanelChart, "PanelChart")
    Me.PanelChart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PanelChart.Controls.Add(Me.chart)
    Me.PanelChart.Controls.Add(Me.PanelScroll)
    Me.PanelChart.Name = "PanelChart"
    '
    'PanelScroll
    '
    Me.PanelScroll.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PanelScroll.Controls.Add(Me.ScrollHChart)
    Me.PanelScroll.Controls.Add(Me.cboScale)
    resources.ApplyResources(Me.PanelScroll, "PanelScroll")
    Me.PanelScroll.Name = "PanelScroll"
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
    Me.PanelBottom.Controls.Add(Me.PanelSelectLine)
    Me.PanelBottom.Controls.Add(Me.GroupBox1)
    Me.PanelBottom.Name = "PanelBottom"
    '
    'PanelSelectLine
    '
    Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase3On)
    Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase2On)
    Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase1On)
    Me.PanelSelectLine.Controls.Add(Me.cmdToggleVVOn)
    Me.PanelSelectLine.Controls.Add(Me.cmdToggleVOn)
    Me.PanelSelectLine.Controls.Add(Me.cmdToggleIOn)
    Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase3Off)
    Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase2Off)
    Me.PanelSelectLine.Controls.Add(Me.cmdTogglePhase1Off)
    Me.PanelSelectLine.Controls.Add(Me.cmdToggleVVOff)
    Me.PanelSelectLine.Controls.Add(Me.cmdToggleVOff)
    Me.PanelSelectLine.Controls.Add(Me.cmdToggleIOff)
    Me.PanelSelectLine.Controls.Add(Me.fraPhase3)
    Me.PanelSelectLine.Controls.Add(Me.fraPhase2)
    Me.PanelSelectLine.Controls.Add(Me.fraPhase1)
    resources.ApplyResources(Me.PanelSelectLine, "PanelSelectLine")
    Me.PanelSelectLine.Name = "PanelSelectLine"
    '
    'cmdTogglePhase3On
    '
    resources.ApplyResources(Me.cmdTogglePhase3On, "cmdTogglePhase3On")
    Me.cmdTogglePhase3On.ImageList = Me.ImageList1
    Me.cmdTogglePhase3On.Name = "cmdTogglePhase3On"
    '
    'ImageList1
    '
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageList1.Images.SetKeyName(0, "icon-x.png")
    Me.ImageList1.Images.SetKeyName(1, "icon-checkmark.png")
    '
    'cmdTogglePhase2On
    '
    resources.ApplyResources(Me.cmdTogglePhase2On, "cmdTogglePhase2On")
    Me.cmdTogglePhase2On.ImageList = Me.ImageList1
    Me.cmdTogglePhase2On.Name = "cmdTogglePhase2On"
    '
    'cmdTogglePhase1On
    '
    resources.ApplyResources(Me.cmdTogglePhase1On, "cmdTogglePhase1On")
    Me.cmdTogglePhase1On.ImageList = Me.ImageList1
    Me.cmdTogglePhase1On.Name = "cmdTogglePhase1On"
    '
    'cmdToggleVVOn
    '
    resources.ApplyResources(Me.cmdToggleVVOn, "cmdToggleVVOn")
    Me.cmdToggleVVOn.ImageList = Me.ImageList1
    Me.cmdToggleVVOn.Name = "cmdToggleVVOn"
    '
    'cmdToggleVOn
    '
    resources.ApplyResources(Me.cmdToggleVOn, "cmdToggleVOn")
    Me.cmdToggleVOn.ImageList = Me.ImageList1
    Me.cmdToggleVOn.Name = "cmdToggleVOn"
    '
    'cmdToggleIOn
    '
    resources.ApplyResources(Me.cmdToggleIOn, "cmdToggleIOn")
    Me.cmdToggleIOn.ImageList = Me.ImageList1
    Me.cmdToggleIOn.Name = "cmdToggleIOn"
    '
    'cmdTogglePhase3Off
    '
    resources.ApplyResources(Me.cmdTogglePhase3Off, "cmdTogglePhase3Off")
    Me.cmdTogglePhase3Off.ImageList = Me.ImageList1
    Me.cmdTogglePhase3Off.Name = "cmdTogglePhase3Off"
    '
    'cmdTogglePhase2Off
    '
    resources.ApplyResources(Me.cmdTogglePhase2Off, "cmdTogglePhase2Off")
    Me.cmdTogglePhase2Off.ImageList = Me.ImageList1
    Me.cmdTogglePhase2Off.Name = "cmdTogglePhase2Off"
    '
    'cmdTogglePhase1Off
    '
    resources.ApplyResources(Me.cmdTogglePhase1Off, "cmdTogglePhase1Off")
    Me.cmdTogglePhase1Off.ImageList = Me.ImageList1
    Me.cmdTogglePhase1Off.Name = "cmdTogglePhase1Off"
    '
    'cmdToggleVVOff
    '
    resources.ApplyResources(Me.cmdToggleVVOff, "cmdToggleVVOff")
    Me.cmdToggleVVOff.ImageList = Me.ImageList1
    Me.cmdToggleVVOff.Name = "cmdToggleVVOff"
    '
    'cmdToggleVOff
    '
    resources.ApplyResources(Me.cmdToggleVOff, "cmdToggleVOff")
    Me.cmdToggleVOff.ImageList = Me.ImageList1
    Me.cmdToggleVOff.Name = "cmdToggleVOff"
    '
    'cmdToggleIOff
    '
    resources.ApplyResources(Me.cmdToggleIOff, "cmdToggleIOff")
    Me.cmdToggleIOff.ImageList = Me.ImageList1
    Me.cmdToggleIOff.Name = "cmdToggleIOff"
    '
    'fraPhase3
    '
    Me.fraPhase3.Controls.Add(Me.chkV13)
    Me.fraPhase3.Controls.Add(Me.chkV3)
    Me.fraPhase3.Controls.Add(Me.chkI3)
    resources.ApplyResources(Me.fraPhase3, "fraPhase3")
    Me.fraPhase3.Name = "fraPhase3"
    Me.fraPhase3.TabStop = False
    '
    'chkV13
    '
    resources.ApplyResources(Me.chkV13, "chkV13")
    Me.chkV13.Name = "chkV13"
    '
    'chkV3
    '
    resources.ApplyResources(Me.chkV3, "chkV3")
    Me.chkV3.Name = "chkV3"
    '
    'chkI3
    '
    resources.ApplyResources(Me.chkI3, "chkI3")
    Me.chkI3.Name = "chkI3"
    '
    'fraPhase2
    '
    Me.fraPhase2.Controls.Add(Me.chkV23)
    Me.fraPhase2.Controls.Add(Me.chkV2)
    Me.fraPhase2.Controls.Add(Me.chkI2)
    resources.ApplyResources(Me.fraPhase2, "fraPhase2")
    Me.fraPhase2.Name = "fraPhase2"
    Me.fraPhase2.TabStop = False
    '
    'chkV23
    '
    resources.ApplyResources(Me.chkV23, "chkV23")
    Me.chkV23.Name = "chkV23"
    '
    'chkV2
    '
    resources.ApplyResources(Me.chkV2, "chkV2")
    Me.chkV2.Name = "chkV2"
    '
    'chkI2
    '
    resources.ApplyResources(Me.chkI2, "chkI2")
    Me.chkI2.Name = "chkI2"
    '
    'fraPhase1
    '
    Me.fraPhase1.Controls.Add(Me.chkV1)
    Me.fraPhase1.Controls.Add(Me.chkI1)
    Me.fraPhase1.Controls.Add(Me.chkV12)
    resources.ApplyResources(Me.fraPhase1, "fraPhase1")
    Me.fraPhase1.Name = "fraPhase1"
    Me.fraPhase1.TabStop = False
    '
    'chkV1
    '
    resources.ApplyResources(Me.chkV1, "chkV1")
    Me.chkV1.Name = "chkV1"
    '
    'chkI1
    '
    resources.ApplyResources(Me.chkI1, "chkI1")
    Me.chkI1.Name = "chkI1"
    '
    'chkV12
    '
    resources.ApplyResources(Me.chkV12, "chkV12")
    Me.chkV12.Name = "chkV12"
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
    'FormVCHarmonics
    '
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.PanelChart)
    Me.Controls.Add(Me.PanelBottom)
    Me.Controls.Add(Me.PanelTop)
    Me.Controls.Add(Me.PanelRight)
    Me.Name = "FormVCHarmonics"
    Me.PanelRight.ResumeLayout(False)
    Me.PanelChartlegend.ResumeLayout(False)
    CType(Me.ChartLegend, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.chart, System.ComponentModel.ISupportInitialize).EndInit()
    Me.PanelTop.ResumeLayout(False)
    Me.PanelTop.PerformLayout()
    Me.PanelChart.ResumeLayout(False)
    Me.PanelScroll.ResumeLayout(False)
    Me.PanelBottom.ResumeLayout(False)
    Me.PanelSelectLine.ResumeLayout(False)
    Me.fraPhase3.ResumeLayout(False)
    Me.fraPhase2.ResumeLayout(False)
    Me.fraPhase1.ResumeLayout(False)
    Me.GroupBox1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
End Class
