Partial Class DemodSpectrumForm
    Inherits ClsFormControlUtil

    Friend WithEvents grpSpeed As Windows.Forms.GroupBox
    Friend WithEvents grpSelection As Windows.Forms.GroupBox
    Friend WithEvents cmdPrevAlarm As Windows.Forms.Button
    Friend WithEvents cmdClear As Windows.Forms.Button
    Friend WithEvents cmdNextAlarm As Windows.Forms.Button
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents GroupBox4 As Windows.Forms.GroupBox
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents cboRange As Windows.Forms.ComboBox
End Class
