' Groups a test-data object, its chart series and an integer id.
Imports Emax.belmemex.emax
Namespace Global.Emax
Public Class WaterFallTag
    Public atd As ZenroLin.belmemex.emax.ActiveTestData
    Public chartSeries As System.Windows.Forms.DataVisualization.Charting.Series
    Public id As Integer
End Class
End Namespace
