Namespace belmemex.costanalysis
Partial Class FormCostAnalysis
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents lbl_CA_EXT_annualEnergyUsage As System.Windows.Forms.Label
    Friend WithEvents Label132 As System.Windows.Forms.Label
    Friend WithEvents Label133 As System.Windows.Forms.Label
    Friend WithEvents Label131 As System.Windows.Forms.Label
    Friend WithEvents Label109 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents lbl_CostDifference As System.Windows.Forms.Label
    Friend WithEvents Label136 As System.Windows.Forms.Label
    Friend WithEvents Label135 As System.Windows.Forms.Label
    Friend WithEvents lbl_hours_year As System.Windows.Forms.Label
    Friend WithEvents lbl_RepMtr_hours_year As System.Windows.Forms.Label
    Friend WithEvents cboxPowerTestOnly As System.Windows.Forms.CheckBox
    Friend WithEvents Label134 As System.Windows.Forms.Label
    Friend WithEvents tboxBach As System.Windows.Forms.TextBox
    Friend WithEvents Label137 As System.Windows.Forms.Label
    Friend WithEvents tboxBach2 As System.Windows.Forms.TextBox
End Class
End Namespace
