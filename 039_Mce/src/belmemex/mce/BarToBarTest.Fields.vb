Namespace belmemex.mce
''' <summary>The fields the other files of BarToBarTest use and that none of them declares.</summary>
Partial Class BarToBarTest
    Private TestSelection As Object
    Private _fileMenu As ToolStripMenuItem
    Private _viewMenu As ToolStripMenuItem
    Private _assetManager As Object
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double
    Private _charting As Object
    Private _chartDS As DataSet
    Private _gridNamePlate As FarPoint.Win.Spread.FpSpread
End Class
End Namespace
