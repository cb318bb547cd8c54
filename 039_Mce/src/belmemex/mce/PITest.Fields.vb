' Declares the instance state PITest's other parts share: the run's readings and limits, its stop
' and error flags, the asset and section identity that FormInitialize copies, and the tester,
' charting and alert alarm components it fetches. Until set, these fields are Nothing, False or
' zero.
Namespace belmemex.mce
''' <summary>The fields the other files of PITest use and that none of them declares.</summary>
Partial Class PITest
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Row 0 holds each raw reading and row 1 its smoothed value. RunTest redimensions it to 2 by
    ''' 120 before every run, which fits a 600 s run at one reading every 5 s.
    ''' </summary>
    Private _testResults As Single(,)
    Private _avgStarted As Boolean
    Private _avgCount As Integer
    Private _isBaseline As Boolean
    Private _agentName As String
    Private _isSaved As Boolean
    Private _toleranceFail As Boolean
    Private _testEnded As Boolean
    Private clsSave As ClsSaveMCEData
    Private _belmemexAssetSectionId As Integer
    Private _testTypeId As Integer
    Private _assetName As String
    Private _testVoltage As Short
    ''' <summary>
    ''' The run's reading count is the chosen length in seconds divided by 5 with integer division,
    ''' so 60 gives 12 and 600 gives 120.
    ''' </summary>
    Private _maxTests As Integer
    Private _displayDateTime As String
    Private _asDBSite As String
    Private _asTypeCode As String
    Private _assetUUID As String
    Private _assetOrgSite As String
    Private _asDBId As Integer
    Private _gmtDateTime As String
    Private _mceRunObj As Object
    Private TestError As Boolean
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double
    Private _finalPolarIndex As String
    Private _finalDARatio As String
    Private _testLocItemID As Integer
    Private _testSelection As Object
    Private _chartingObj As Object
    Private _chartDS As DataSet
    Private _testName As String
    Private _assetLocation As String
    Private _simplifiedTestButton As Button
    Private _aalcAATemplateDS As DataSet
    Private _userStopTest As Boolean
    Private _lowLimitError As Boolean
    Private _closeOnExit As Boolean
    Private _belmemexTechClassName As String
    Private _aaObject As Object
End Class
End Namespace
