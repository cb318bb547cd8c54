' Declares the state the other parts of BarToBarTestMSeries share: the bar readings, test progress
' flags, asset and test identity, and the tester's last results.
Namespace belmemex.mce
''' <summary>The fields the other files of BarToBarTestMSeries use and that none of them declares.</summary>
Partial Class BarToBarTestMSeries
    Private components As System.ComponentModel.IContainer
    Private _barCount As Integer
    Private _inputBar As Integer
    ''' <summary>
    ''' _testValues holds one reading per bar and _tested marks which bars have one; SaveBARTest
    ''' keeps only marked entries below the row limit.
    ''' </summary>
    Private _testValues As Single()
    Private _tested As Boolean()
    Private TestSelection As Object
    Private _spanValue As Single
    Private _maxRow As Integer
    Private _assetOrgSite As String
    Private _belmemexAssetSectionId As Integer
    Private _testTypeId As Integer
    Private _assetName As String
    Private _assetUUID As String
    Private MCERun As Object
    Private _leadUp As Boolean
    Private _testsCompleted As Integer
    Private _testEnded As Boolean
    Private _previousRow As Integer
    ''' <summary>
    ''' This form's MoveVerticleLine puts the cursor at _testRow - 1, so the bar just read is one
    ''' below this value.
    ''' </summary>
    Private _testRow As Integer
    Private _isPaused As Boolean
    Private _autoTest As Boolean
    Private _agentName As String
    Private _assetLocation As String
    Private _belmemexAssetSectionName As String
    Private _belmemexTechClassName As String
    Private _healthName As String
    Private _HealthLevelID As Integer
    Private _healthColor As Integer
    Private _testName As String
    Private _displayDateTime As String
    Private _scaleFactor As Single
    Private _testAndContinue As Boolean
    Private _testLocID As Integer
    Private _inTest As Boolean
    Private _logTestCompleted As Boolean
    Private _unitID As Short
    Private ProgressMessage As String
    Private _isBaseline As Boolean
    Private ResisPH12 As Single
    Private DataQuality As Short
    ''' <summary>
    ''' With no initialiser these start as Nothing, unlike the classic form's fields of the same
    ''' name, which start as empty strings.
    ''' </summary>
    Private _initialScale As String
    Private _actualScale As String
    Private LeadCheckImpedance As Single
    Private ExecutionStatus As Short
End Class
End Namespace
