' Keeps everything one MCE test run needs in one object: the belmemex_mloc_type and over ids, the
' setup values (voltage, charge time, temperature, frequency), the measured values with their data
' and LC statuses, the PI/DA results and timestamps, and the DataSets read for alert/alarm and
' over-range checks. Other code writes the public fields directly. The Standard... and PIDA...
' read-only properties hand those same fields back under the names the AA database interface
' reads, so they return whatever was stored last and keep no copy. Apart from these pass-throughs,
' only MaxTests, DoPiTest and the two over-range properties derive values, from ChargeTime,
' doAutoTest, DefVolt1 and OverRangeDataSet.
Namespace belmemex.mce
Public Class MceTestDataStore


    ''All of the different possible belmemex_moc_types
    Public belmemex_mloc_type_id_Res As Integer 'Resistance to Ground
    Public belmemex_mloc_type_id_CorrRes As Integer 'Corrected Resistance to Ground
    Public belmemex_mloc_type_id_Cap As Integer 'Capacitance
    ''' <summary>
    ''' Index 0, 1 and 2 are phases 1-2, 1-3 and 2-3, as the StandardBelmemexMlocOverIdRes12/13/23
    ''' and Res12/13/23 properties read them.
    ''' </summary>
    Public belmemex_mloc_type_id_ResPHtoPH(2) As Integer '2 (3 of them) Resistance Phase to Phase
    ''' <summary>
    ''' Uses the same index order as ResPHtoPH: index 0, 1 and 2 are read by
    ''' StandardBelmemexMlocOverIdInd12, Ind13 and Ind23 through the over-id array below. The
    ''' type-id array itself is not read by any property here.
    ''' </summary>
    Public belmemex_mloc_type_id_IndPHtoPH(2) As Integer '5 (useless 2's) (3 of them) Inductance Phase to Phase
    Public belmemex_mloc_type_id_AveInd As Integer  '7 Average Inductance
    Public belmemex_mloc_type_id_ResImbl As Integer '8 Resistance Imbalance
    Public belmemex_mloc_type_id_IndImbl As Integer  '9 Inductance Imbalance
    Public belmemex_mloc_type_id_CorrRes12 As Integer '10 Corrected Resistance between Phases 1 & 2
    ''' <summary>
    ''' Backing field of the belmemex_mloc_over_id_CorrRes property. Like the three private over-id
    ''' fields after it, it stays 0 until a caller sets the property.
    ''' </summary>
    Private _belmemexMlocOverIdCorrRes As Integer '43
    Private _belmemexMlocOverIdCap As Integer '44
    Private _belmemexMlocOverIdCorrRes12 As Integer '45
    Private _belmemexMlocOverIdRes As Integer '56
    ''' <summary>
    ''' Index 0, 1 and 2 are returned by StandardBelmemexMlocOverIdRes12, Res13 and Res23. The next
    ''' array maps the same way to the Ind12, Ind13 and Ind23 properties.
    ''' </summary>
    Public belmemex_mloc_over_id_ResPHtoPH(2) As Integer
    Public belmemex_mloc_over_id_IndPHtoPH(2) As Integer
    Public belmemex_mloc_over_id_AveInd As Integer
    Public belmemex_mloc_over_id_ResImbl As Integer
    Public belmemex_mloc_over_id_IndImbl As Integer
    ''' <summary>
    ''' Serves as the test voltage in three places: the ref_value in the over-range lookup,
    ''' StandardVoltage and PIDATestVoltage. Changing it changes what all three report.
    ''' </summary>
    Public DefVolt1 As Integer
    ''' <summary>
    ''' Drives MaxTests (ChargeTime / 5) and the PI decision in AreWeRunningAPiTest, where a PI test
    ''' runs only when it is 300 or more. It is also reported unchanged as StandardChargeTime.
    ''' </summary>
    Public ChargeTime As Integer
    ''' <summary>
    ''' Reported to the AA interface as StandardMotorTemp.
    ''' </summary>
    Public AmbTemp As Single
    Public TestFreq As Integer
    Public DoResImb As Boolean
    Public ResImbLoc As Integer
    Public DoIndImb As Boolean
    Public IndImbLoc As Integer
    Public DoCorrPhToPh As Boolean
    Public ResCorrLoc As Integer
    Public DoIndAve As Boolean
    ''' <summary>
    ''' Shared by StandardBelmemexAssetSectionId and PIDABelmemexAssetSectionID, so the standard and
    ''' PI/DA records carry the same section.
    ''' </summary>
    Public BelmemexAssetSectionId As Integer
    Public AssetUUID As String
    Public AssetSiteId As String

    Public testDataTemplate As DataSet


#Region "Stored Standard Test Values"
    ''' <summary>
    ''' Not sized here, so it stays Nothing until other code assigns an array.
    ''' </summary>
    Public CalValue() As Single
    Private _testTypeId As Integer
    Public AssetName As String
    Public TestName As String
    Public UnitID As Integer
    ''' <summary>
    ''' Index 0, 1 and 2 hold phases 1-2, 1-3 and 2-3, read by StandardRes12/13/23. IndVals uses the
    ''' same order for StandardInd12/13/23.
    ''' </summary>
    Public ResisVals(2) As Single
    Public IndVals(2) As Single
    Public Res As Single
    Public CorrRes As Single
    Public AveInd As Single
    Public ResImbl As Single
    Public IndImbl As Single
    Private _techTypeId As Integer
    Private _cap As Single
    Private _corrRes12 As Single
    ''' <summary>
    ''' Each status is handed back unchanged by the matching Standard...DataStatus property. The two
    ''' status arrays follow the same phase order as ResisVals and IndVals.
    ''' </summary>
    Public ResDataStatus As Integer
    Public CorrResDataStatus As Integer
    Public CapDataStatus As Integer
    Public ResValsDataStatus(2) As Integer
    Public IndValsDataStatus(2) As Integer
    Public AveIndDataStatus As Integer
    Public ResImblDataStatus As Integer
    Public IndImblDataStatus As Integer
    Public CorrRes12DataStatus As Integer
    Public AveIndLCStatus As Integer
    Public ResImblLCStatus As Integer
    Public IndImblLCStatus As Integer

#End Region

#Region "Stored Polarization Index and Dielectric Absorption Test Values"
    Public ScaleFactor As Single
    Public ActualScale As String
    Public InitialScale As String
    ''' <summary>
    ''' Defaults to False. It is set only by code outside this class.
    ''' </summary>
    Public isPractice As Boolean = False
    ''' <summary>
    ''' Starts True, unlike most flags here.
    ''' </summary>
    Public PauseIsOn As Boolean = True
    Public PIAllowSave As Boolean
    ''' <summary>
    ''' Two-dimensional and not sized here, so it is Nothing until a caller creates it.
    ''' </summary>
    Public TestResults(,) As Single
    Public TestsCompleted As Integer
    ''' <summary>
    ''' Written by AreWeRunningAPiTest each time DoPiTest is read with ChargeTime at 300 or more.
    ''' Otherwise it keeps its last value.
    ''' </summary>
    Public TestForHVReading As Integer
    Public FinalPolarIndex As String
    Public FinalDARatio As String
    Public PIDataStatus As Integer
    Public DADataStatus As Integer
    Public PILCStatus As Integer
    Public DALCStatus As Integer
    Public PIBaselineDateTime As String
    Public PIIsBaseline As Boolean
    Public PIBaseLineExists As Boolean
    Public PIInReadResistance As Boolean
    Public PIAvgStarted As Boolean
    Public PIAvgCount As Integer
    Public PITestData As DataSet
    Public PITestDataTemplate As DataSet
    Public PIMCENotRespond As Boolean
    ''' <summary>
    ''' Created together with the store and exposed only through PiTestChart. Every caller therefore
    ''' gets this one instance for the store's lifetime.
    ''' </summary>
    Private _PITestChart As New C1.Win.C1Chart.C1Chart
#End Region

#Region "DataSets For Read"

    Public AAsettingsByAsset As DataSet
    Public AAsettingsGlobal As DataSet
    Public PIAAsettingsByAsset As DataSet
    Public PIAAsettingsGlobal As DataSet
    Public ExceptionDataSet As DataSet
    ''' <summary>
    ''' Must hold a table named "overrange_list" with plot_value and ovr_value columns before
    ''' OverRangePlotValue or OverRangeValue is read.
    ''' </summary>
    Public OverRangeDataSet As DataSet

#End Region

#Region "Variables to help Actions"

    Public CellRow As Integer

    Public LowLimitEnabled As Boolean
    Public DefLowLimResis As Single
    Public LowLimitError As Boolean
#End Region

#Region "Stuff added to allow periodic readings of 'both' DA and PI"

    Public belmemex_mloc_type_idDA As Integer
    Public belmemex_mloc_type_idPI As Integer
    ''' <summary>
    ''' When True and ChargeTime is over 60, AreWeRunningAPiTest bases TestForHVReading on 60
    ''' seconds instead of the full charge time.
    ''' </summary>
    Public doAutoTest As Boolean = False
    Public Location As String
    Public StatusMessage As String

#End Region

    Public UserStopTest As Boolean ' flag to indicate user has clicked the Stop Test button...

    Public GMTDateTime As String
    Public BelmemexTechClassName As String
    Public AgentName As String
    Public IsBaseline As Boolean
    Public TestLocID As Integer
    ''' <summary>
    ''' Three flags, also read and replaced through AllowSaves.
    ''' </summary>
    Public WhatToSave(2) As Boolean
    Public BelmemexAssetSectionName As String
    Public belmemex_asset_type_id As Integer

    Public SectionType As MotorSectionType

#Region "for PI DA test Persistance"

    'used to save current timestamp EVERY time the timer is started to read again...
    Public PIGMTDateTime As String
    Public PIDisplayDateTime As String
    Public DisplayDateTime As String 'used for baseline date, format differs from PIDisplayDateTime
    Public BaseLineTestData As DataSet
    Public BaselineExists As Boolean
    Public BaselineDateTime As String

#End Region

    ''' <summary>
    ''' This property and the seven after it are plain get/set wrappers over private fields. They do
    ''' no checking, so any value a caller sets is stored as given.
    ''' </summary>
    Public Property belmemex_mloc_over_id_CorrRes As Integer
        Get
            Return _belmemexMlocOverIdCorrRes
        End Get
        Set(ByVal value As Integer)
            _belmemexMlocOverIdCorrRes = value
        End Set
    End Property

    Public Property belmemex_mloc_over_id_Cap As Integer
        Get
            Return _belmemexMlocOverIdCap
        End Get
        Set(ByVal value As Integer)
            _belmemexMlocOverIdCap = value
        End Set
    End Property

    Public Property belmemex_mloc_over_id_CorrRes12 As Integer
        Get
            Return _belmemexMlocOverIdCorrRes12
        End Get
        Set(ByVal value As Integer)
            _belmemexMlocOverIdCorrRes12 = value
        End Set
    End Property

    Public Property belmemex_mloc_over_id_Res As Integer
        Get
            Return _belmemexMlocOverIdRes
        End Get
        Set(ByVal value As Integer)
            _belmemexMlocOverIdRes = value
        End Set
    End Property

    Public Property TestTypeId As Integer
        Get
            Return _testTypeId
        End Get
        Set(ByVal value As Integer)
            _testTypeId = value
        End Set
    End Property

    Public Property TechTypeId As Integer
        Get
            Return _techTypeId
        End Get
        Set(ByVal value As Integer)
            _techTypeId = value
        End Set
    End Property

    Public Property Cap As Single
        Get
            Return _cap
        End Get
        Set(ByVal value As Single)
            _cap = value
        End Set
    End Property

    Public Property CorrRes12 As Single
        Get
            Return _corrRes12
        End Get
        Set(ByVal value As Single)
            _corrRes12 = value
        End Set
    End Property
    ''' <summary>
    ''' Repeats the whole DataSet lookup on every read and returns the plot_value column of the
    ''' first matching row.
    ''' </summary>
    Public ReadOnly Property OverRangePlotValue As Single
        Get
            Return GetOverRangeValue("plot_value")
        End Get
    End Property
    ''' <summary>
    ''' Same lookup as OverRangePlotValue, returning the ovr_value column instead.
    ''' </summary>
    Public ReadOnly Property OverRangeValue As Single
        Get
            Return GetOverRangeValue("ovr_value")
        End Get
    End Property
    ''' <summary>
    ''' Builds a DataTable filter for tech class 1, the phase-to-ground tech type from
    ''' GetBelmemexTechTypeId, mloc type 56 and ref_value equal to DefVolt1. Each value is quoted as
    ''' a string, so DefVolt1 = 500 filters on ref_value = '500'. The cell is returned as an Object
    ''' and converted implicitly to Single. If no row matches, rows(0) raises an
    ''' IndexOutOfRangeException, so a row must exist for the current DefVolt1.
    ''' </summary>
    Private Function GetOverRangeValue(columnName As String) As Single
        'define the belmemex_tech_type_id then find the results that match'
        Dim selString As String
        selString = String.Format("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '{0}' And belmemex_mloc_type_id = '56' And ref_value = '{1}'", _
                                GetBelmemexTechTypeId.ForPhaseToGround, DefVolt1)
        Dim rows() As DataRow = OverRangeDataSet.Tables("overrange_list").Select(selString)
        Return rows(0).Item(columnName)
    End Function

    ''' <summary>
    ''' The / operator divides as floating point, and CInt rounds half to even. ChargeTime 600 gives
    ''' 120, 63 gives 12.6 and then 13, and 62 gives 12.4 and then 12. Zero or negative charge times
    ''' give 0 tests.
    ''' </summary>
    Public ReadOnly Property MaxTests As Integer
        Get
            If ChargeTime > 0 Then
                Return CInt(ChargeTime / 5)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property PiTestChart As C1.Win.C1Chart.C1Chart
        Get
            Return _PITestChart
        End Get
    End Property

    ''' <summary>
    ''' Reading this property has a side effect: when it returns True it also updates
    ''' TestForHVReading.
    ''' </summary>
    Public ReadOnly Property DoPiTest() As Boolean
        Get
            Return AreWeRunningAPiTest()
        End Get
    End Property

#Region " Interface with new AA database "

    ''' <summary>
    ''' Each property in this region reads its field at call time, so the values sent to the
    ''' database are whatever the fields hold when the interface asks.
    ''' </summary>
    Public ReadOnly Property StandardAssetSiteId As String
        Get
            Return AssetSiteId
        End Get
    End Property
    Public ReadOnly Property StandardAssetUUID As String
        Get
            Return AssetUUID
        End Get
    End Property
    Public ReadOnly Property StandardGMTDateTime As String
        Get
            Return GMTDateTime
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexAssetSectionId As Integer
        Get
            Return BelmemexAssetSectionId
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexTechClassName As String
        Get
            Return BelmemexTechClassName
        End Get
    End Property
    ''' <summary>
    ''' Fixed at 1, the same tech class id that GetOverRangeValue filters on and that
    ''' PIDABelmemexTechClassID returns.
    ''' </summary>
    Public ReadOnly Property StandardBelmemexTechClassId As Integer
        Get
            Return 1
        End Get
    End Property
    Public ReadOnly Property StandardTestTypeId As Integer
        Get
            Return TestTypeId
        End Get
    End Property
    Public ReadOnly Property StandardUnitID As Integer
        Get
            Return UnitID
        End Get
    End Property
    Public ReadOnly Property StandardIsBaseline As Boolean
        Get
            Return IsBaseline
        End Get
    End Property
    Public ReadOnly Property StandardAgentName As String
        Get
            Return AgentName
        End Get
    End Property
    Public ReadOnly Property StandardFrequency As Integer
        Get
            Return TestFreq
        End Get
    End Property
    Public ReadOnly Property StandardChargeTime As Integer
        Get
            Return ChargeTime
        End Get
    End Property
    Public ReadOnly Property StandardVoltage As Integer
        Get
            Return DefVolt1
        End Get
    End Property
    Public ReadOnly Property StandardMotorTemp As Single
        Get
            Return AmbTemp
        End Get
    End Property
    Public ReadOnly Property StandardRes As Single
        Get
            Return Res
        End Get
    End Property
    Public ReadOnly Property StandardCorrRes As Single
        Get
            Return CorrRes
        End Get
    End Property
    Public ReadOnly Property StandardCap As Single
        Get
            Return Cap
        End Get
    End Property
    Public ReadOnly Property StandardRes12 As Single
        Get
            Return ResisVals(0)
        End Get
    End Property
    Public ReadOnly Property StandardRes13 As Single
        Get
            Return ResisVals(1)
        End Get
    End Property
    Public ReadOnly Property StandardRes23 As Single
        Get
            Return ResisVals(2)
        End Get
    End Property
    Public ReadOnly Property StandardInd12 As Single
        Get
            Return IndVals(0)
        End Get
    End Property
    Public ReadOnly Property StandardInd13 As Single
        Get
            Return IndVals(1)
        End Get
    End Property
    Public ReadOnly Property StandardInd23 As Single
        Get
            Return IndVals(2)
        End Get
    End Property
    Public ReadOnly Property StandardAveInd As Single
        Get
            Return AveInd
        End Get
    End Property
    Public ReadOnly Property StandardResImbl As Single
        Get
            Return ResImbl
        End Get
    End Property
    Public ReadOnly Property StandardIndImbl As Single
        Get
            Return IndImbl
        End Get
    End Property
    Public ReadOnly Property StandardCorrRes12 As Single
        Get
            Return CorrRes12
        End Get
    End Property

    Public ReadOnly Property StandardResDataStatus As Integer
        Get
            Return ResDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardCorrResDataStatus As Integer
        Get
            Return CorrResDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardCapDataStatus As Integer
        Get
            Return CapDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardRes12DataStatus As Integer
        Get
            Return ResValsDataStatus(0)
        End Get
    End Property
    Public ReadOnly Property StandardRes13DataStatus As Integer
        Get
            Return ResValsDataStatus(1)
        End Get
    End Property
    Public ReadOnly Property StandardRes23DataStatus As Integer
        Get
            Return ResValsDataStatus(2)
        End Get
    End Property
    Public ReadOnly Property StandardInd12DataStatus As Integer
        Get
            Return IndValsDataStatus(0)
        End Get
    End Property
    Public ReadOnly Property StandardInd13DataStatus As Integer
        Get
            Return IndValsDataStatus(1)
        End Get
    End Property
    Public ReadOnly Property StandardInd23DataStatus As Integer
        Get
            Return IndValsDataStatus(2)
        End Get
    End Property
    Public ReadOnly Property StandardAveIndDataStatus As Integer
        Get
            Return AveIndDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardResImblDataStatus As Integer
        Get
            Return ResImblDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardIndImblDataStatus As Integer
        Get
            Return IndImblDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardCorrRes12DataStatus As Integer
        Get
            Return CorrRes12DataStatus
        End Get
    End Property

    Public ReadOnly Property StandardAveIndLCStatus As Integer
        Get
            Return AveIndLCStatus
        End Get
    End Property
    Public ReadOnly Property StandardResImblLCStatus As Integer
        Get
            Return ResImblLCStatus
        End Get
    End Property
    Public ReadOnly Property StandardIndImblLCStatus As Integer
        Get
            Return IndImblLCStatus
        End Get
    End Property

    Public ReadOnly Property StandardBelmemexMlocOverIdRes As Integer
        Get
            Return belmemex_mloc_over_id_Res
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdCorrRes As Integer
        Get
            Return belmemex_mloc_over_id_CorrRes
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdCap As Integer
        Get
            Return belmemex_mloc_over_id_Cap
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdRes12 As Integer
        Get
            Return belmemex_mloc_over_id_ResPHtoPH(0)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdRes13 As Integer
        Get
            Return belmemex_mloc_over_id_ResPHtoPH(1)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdRes23 As Integer
        Get
            Return belmemex_mloc_over_id_ResPHtoPH(2)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdInd12 As Integer
        Get
            Return belmemex_mloc_over_id_IndPHtoPH(0)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdInd13 As Integer
        Get
            Return belmemex_mloc_over_id_IndPHtoPH(1)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdInd23 As Integer
        Get
            Return belmemex_mloc_over_id_IndPHtoPH(2)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdAveInd As Integer
        Get
            Return belmemex_mloc_over_id_AveInd
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdResImbl As Integer
        Get
            Return belmemex_mloc_over_id_ResImbl
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdIndImbl As Integer
        Get
            Return belmemex_mloc_over_id_IndImbl
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdCorrRes12 As Integer
        Get
            Return belmemex_mloc_over_id_CorrRes12
        End Get
    End Property
    Public ReadOnly Property GetTestLocID As Integer
        Get
            Return TestLocID
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the WhatToSave array itself, so a caller's changes to its elements show
    ''' up here. The setter stores the caller's array reference rather than a copy.
    ''' </summary>
    Public Property AllowSaves As Boolean()
        Get
            Return WhatToSave
        End Get

        Set(ByVal value As Boolean())
            WhatToSave = value
        End Set
    End Property


#End Region

#Region " Interface with new AA database for PI and DA "


    ''' <summary>
    ''' Matches the Standard region except for a few fields: it uses PIGMTDateTime,
    ''' PIDisplayDateTime, PIIsBaseline and PIBaseLineExists, and its test type id is fixed at 2.
    ''' </summary>
    Public ReadOnly Property PIDAAssetSiteId As String
        Get
            Return AssetSiteId
        End Get
    End Property
    Public ReadOnly Property PIDAAssetUUID As String
        Get
            Return AssetUUID
        End Get
    End Property
    Public ReadOnly Property PIDAGMTDateTime As String
        Get
            Return PIGMTDateTime
        End Get
    End Property
    Public ReadOnly Property PIDADisplayDateTime As String
        Get
            Return PIDisplayDateTime
        End Get
    End Property
    Public ReadOnly Property PIDABelmemexAssetSectionID As Integer
        Get
            Return BelmemexAssetSectionId
        End Get
    End Property
    Public ReadOnly Property PIDABelmemexTechClassName As String
        Get
            Return BelmemexTechClassName
        End Get
    End Property
    Public ReadOnly Property PIDABelmemexTechClassID As Integer
        Get
            Return 1
        End Get
    End Property
    Public ReadOnly Property PIDATestTypeID As Integer
        Get
            Return 2
        End Get
    End Property
    ''' <summary>
    ''' Declared as String, so the Integer UnitID is converted implicitly; a UnitID of 7 comes back
    ''' as "7".
    ''' </summary>
    Public ReadOnly Property PIDAUnitID As String
        Get
            Return UnitID
        End Get
    End Property
    Public ReadOnly Property PIDAIsBaseline As Boolean
        Get
            Return PIIsBaseline
        End Get
    End Property
    Public ReadOnly Property PIDAAgentName As String
        Get
            Return AgentName
        End Get
    End Property
    Public ReadOnly Property PIDA_PIDataStatus As Integer
        Get
            Return PIDataStatus
        End Get
    End Property
    Public ReadOnly Property PIDA_DADataStatus As Integer
        Get
            Return DADataStatus
        End Get
    End Property
    Public ReadOnly Property PIDATestVoltage As Integer
        Get
            Return DefVolt1
        End Get
    End Property
    Public ReadOnly Property PIDA_DALCStatus As Integer
        Get
            Return DALCStatus
        End Get
    End Property
    Public ReadOnly Property PIDA_PILCStatus As Integer
        Get
            Return PILCStatus
        End Get
    End Property
    Public ReadOnly Property PIDAFinalPolarIndex As String
        Get
            Return FinalPolarIndex
        End Get
    End Property
    Public ReadOnly Property PIDAFinalDARatio As String
        Get
            Return FinalDARatio
        End Get
    End Property
    Public ReadOnly Property PIDABaselineExists As Boolean
        Get
            Return PIBaseLineExists
        End Get
    End Property
    ''' <summary>
    ''' Returns PIBaselineDateTime, not the separate BaselineDateTime field.
    ''' </summary>
    Public ReadOnly Property PIDABaslineGMTDateTime As String
        Get
            Return PIBaselineDateTime
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Picks the number of seconds used for the high-voltage reading index. An auto test with
    ''' ChargeTime over 60 uses 60; every other case uses ChargeTime. Only ChargeTime of 300 or more
    ''' makes this a PI test. For example, ChargeTime 600 with doAutoTest False sets
    ''' TestForHVReading to 600 / 5 - 1 = 119. With doAutoTest True it sets 60 / 5 - 1 = 11.
    ''' </summary>
    Private Function AreWeRunningAPiTest() As Boolean
        'only run a pi test in 300 and over tests
        ' determine if we are in PI test.
        Dim iCharge As Integer
        ' The ElseIf and Else branches assign the same value, so only the auto-test case changes
        ' iCharge.
        If ChargeTime > 60 And doAutoTest = True Then
            iCharge = 60
        ElseIf ChargeTime >= 300 And doAutoTest = False Then
            iCharge = ChargeTime
        Else
            iCharge = ChargeTime
        End If
        ' The PI decision looks only at ChargeTime, not iCharge. A non-integer quotient is rounded
        ' half to even when assigned, so ChargeTime 302 in a manual test gives 60.4 - 1 = 59.4,
        ' which is stored as 59.
        If ChargeTime >= 300 Then
            TestForHVReading = (iCharge / 5) - 1
            Return True
        End If
        Return False
    End Function

    Public TestSetupDS As DataSet
    Public LowVoltOn As Boolean
End Class
End Namespace
