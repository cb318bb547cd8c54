Partial Class EccentricitySpectrumForm
    Inherits ClsFormControlUtil

    Friend WithEvents grpShowLines As GroupBox
    Friend WithEvents chkI1 As CheckBox
    Friend WithEvents chkI3 As CheckBox
    Friend WithEvents chkI2 As CheckBox
    Friend WithEvents chkAlarms As CheckBox
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents cboScale As ComboBox
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents ScrollHChart As HScrollBar
    Friend WithEvents PanelChart As Panel
    Friend WithEvents PanelChartTools As Panel
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents PanelMessage As Panel
    Friend WithEvents chartMessage As System.Windows.Forms.Label
    Friend WithEvents chkVerticle As CheckBox
End Class
