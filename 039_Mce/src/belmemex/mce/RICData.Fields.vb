' Holds the classic RIC viewer's state; setglobalProperties fills much of it, including the loaded
' test data, from the test selected in the history.
Namespace belmemex.mce
''' <summary>The fields the other files of RICData use and that none of them declares.</summary>
Partial Class RICData
    Private components As System.ComponentModel.IContainer
    Private _testDataDS As DataSet
    Private _testName As String
    Private _agentName As String
    Private _formatedDisDT As String
    Private _assetName As String
    Private _assetLocation As String
    ''' <summary>
    ''' Late-bound "Charting" component; the pattern and marker menu handlers call it for both
    ''' charts.
    ''' </summary>
    Private _charting As Object
    Private _assetUUID As String
    Private _testTypeId As Integer
    Private _gmtDateTime As String
    Private _belmemexAssetSectionId As Integer
    Private _assetSiteId As String
    Private _belmemexAssetSectionName As String
    Private _gridNamePlate As FarPoint.Win.Spread.FpSpread
    Private _overRangeDataSet As DataSet
    ''' <summary>
    ''' setglobalProperties sets these three to 29, 117 and 118 (phases 1-2, 1-3, 2-3).
    ''' </summary>
    Private _belmemexMlocTypeIDResPhas12 As Integer
    Private _belmemexMlocTypeIDResPhas13 As Integer
    Private _belmemexMlocTypeIDResPhas23 As Integer
    Private _asDBSite As String
    Private _asTypeCode As String
    Private _asDBID As Integer
    Private _refBelmeMexTestTextDS As DataSet
End Class
End Namespace
