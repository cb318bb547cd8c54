' Declares the state shared by the other parts of BarToBarData: the asset and test identity, the
' chart's data set, chart id and charting object, and the previous axis steps.
Namespace belmemex.mce
''' <summary>The fields the other files of BarToBarData use and that none of them declares.</summary>
Partial Class BarToBarData
    Private AgentName As String
    Private FormatedDisDT As String
    Private AssetName As String
    Private AssetLocation As String
    Private m_dsChart As DataSet
    Private charting As Object
    Private m_ChartID As Integer
    Private AssetUUID As String
    Private AssetOrgSite As String
    Private BelmemexAssetSectionId As Integer
    Private PForm As Object
    Private TestTypeId As Integer
    Private GMTDateTime As String
    ''' <summary>
    ''' Major and minor steps for the X, Y and second Y axes, all zero until assigned, as none has
    ''' an initialiser.
    ''' </summary>
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double
    Private m_as_db_id As Integer
    Private m_as_db_site As String
    Private m_as_type_code As String
    Private TestName As String
End Class
End Namespace
