Partial Class FormCurrentSpectrum
    Inherits ClsFormControlUtil

    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents chkVerticle As CheckBox
End Class
