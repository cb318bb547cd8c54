Imports Emax.belmemex.emax
Namespace Global.Emax
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VCFFTWaterfall
    Inherits System.Windows.Forms.Form

End Class
End Namespace
