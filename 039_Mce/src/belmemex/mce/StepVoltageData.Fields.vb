' Declares private state that every part of the partial class can read and write: identifiers and
' names of the selected asset and test, chart series, menu items and time strings.
Namespace belmemex.mce
''' <summary>The fields the other files of StepVoltageData use and that none of them declares.</summary>
Partial Class StepVoltageData
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Typed Object, so calls through it are late-bound and resolved only at run time.
    ''' </summary>
    Private charting As Object
    Private AssetSiteId As String
    Private AssetUUID As String
    Private BelmemexAssetSectionId As Integer
    Private TestTypeId As Integer
    Private AssetName As String
    Private showAsOverlayGraphMenu As ToolStripMenuItem
    Private showChartTimeMenu As ToolStripMenuItem
    Private cLinelegendVoltage As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegendTime As C1.Win.C1Chart.ChartDataSeries
    Private showChartVoltageMenu As ToolStripMenuItem
    Private m_as_db_id As Integer
    Private m_as_db_site As String
    Private m_as_type_code As String
    Private TestName As String
    ''' <summary>
    ''' Kept as String, so comparing or calculating with it needs parsing first.
    ''' </summary>
    Private FormatedDisDT As String
    Private AgentName As String
    Private AssetLocation As String
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    Private GMTDateTime As String
End Class
End Namespace
