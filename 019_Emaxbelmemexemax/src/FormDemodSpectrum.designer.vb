Partial Class FormDemodSpectrum
    Inherits ClsFormControlUtil

    Friend WithEvents rdoSwitchToHz As RadioButton
    Friend WithEvents rdoSwitchToRPM As RadioButton
    Friend WithEvents lblAmplitude As System.Windows.Forms.Label
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents grpSpeed As GroupBox
    Friend WithEvents grpSelection As GroupBox
    Friend WithEvents cmdPrevAlarm As Button
    Friend WithEvents cmdClear As Button
    Friend WithEvents cmdNextAlarm As Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboRange As Windows.Forms.ComboBox
End Class
