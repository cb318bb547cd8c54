' Declares the instance state that PIData's other parts share: six Double fields from prevXMajor
' to prevY2Minor, the asset, section and test identity, the test, template and chart data sets,
' raw and averaged reading arrays with averaging progress, and colour and health values. None has
' an initialiser, so strings, arrays and objects start as Nothing and numbers as zero.
Namespace belmemex.mce
''' <summary>The fields the other files of PIData use and that none of them declares.</summary>
Partial Class PIData
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double
    Private _chartingObj As Object
    Private _assetSiteId As String
    Private _belmemexAssetSectionId As Integer
    Private _testTypeId As Integer
    Private _assetName As String
    Private _assetUUID As String
    Private _testDataDS As DataSet
    Private _asDBSite As String
    Private _asTypeCode As String
    Private _asDBId As Integer
    Private _formatedDisDT As String
    Private _testName As String
    Private _calcAATemplateDS As DataSet
    Private _rawData As Single()
    Private _averagedData As Single()
    Private PForm As Object
    Private _avgStarted As Boolean
    Private _avgCount As Integer
    Private _agentName As String
    Private _assetLocation As String
    Private _indexDisplayColor As Integer
    Private _ratioDisplayColor As Integer
    Private _healthLevelID As Integer
    Private _healthColor As Integer
    Private _chartDS As DataSet
    Private _gmtDateTime As String
End Class
End Namespace
