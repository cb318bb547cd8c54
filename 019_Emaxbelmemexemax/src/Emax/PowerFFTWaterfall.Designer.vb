Imports Emax.belmemex.emax
Namespace Global.Emax
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PowerFFTWaterfall
    Inherits System.Windows.Forms.Form

End Class
End Namespace
