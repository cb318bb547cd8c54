Partial Class FormEccenSpectrum
    Inherits ClsFormControlUtil

    Friend WithEvents cmdFindPeak As System.Windows.Forms.Button
    Friend WithEvents cboTolerance As System.Windows.Forms.ComboBox
    Friend WithEvents lblTolerance As System.Windows.Forms.Label
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents grpShowLines As System.Windows.Forms.GroupBox
    Friend WithEvents chkI1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlarms As System.Windows.Forms.CheckBox
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Friend WithEvents PanelChartTools As System.Windows.Forms.Panel
    Friend WithEvents PanelNP As System.Windows.Forms.Panel
    Friend WithEvents PanelChartLegend As System.Windows.Forms.Panel
    Friend WithEvents PanelgridTestData As System.Windows.Forms.Panel
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents PanelMessage As System.Windows.Forms.Panel
    Friend WithEvents chartMessage As System.Windows.Forms.Label
    Friend WithEvents chkVerticle As System.Windows.Forms.CheckBox
End Class
