' Holds the in-memory state of the active test while its forms acquire, load and display data.
' ActiveTestData owns one shared clsCommon instance. It also owns one lazily created object for
' each analysis class: clsRotorEvaluation, clsDemodulation, clsEccentricity, clsInRushStartUp and
' clsPower, each with its own result holders. The analysis classes pull values from
' clsCommon.m_TestDataDataSet through DatasetValueRetriever in GetEventNumData and GetScalarData,
' plus GetACDynamicNumData for in-rush. Several of them write into clsCommon.vType, or back
' through the ActiveTestData passed in, rather than only into their own fields. Nameplate values
' are read on demand from the asset summary DataSet, so m_AssetSummary must be assigned before
' they are used.
#Region "Imports"
Imports ZenroLin
Imports BelmemexTypes
Imports BelmemexTypes.Common
Imports BelmemexTypes.ConstantValues
#End Region

Namespace emax
''' <summary>
''' Per-test container shared by the acquisition forms. com is created together with the instance,
''' while each object behind RotEval, demod, eccen, inrush and power is created only on first read,
''' so none of those getters ever hands back Nothing. The UI and PDO references are stored untyped
''' and only returned by this class.
''' </summary>
Public Class ActiveTestData


    ''' <summary>
    '''     This value is required to handle capture related processing to return the result.
    ''' </summary>
    Public Property CaptureStatus As eCaptureStatus

#Region "Test-specific Objects"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Common Data for all tests
    Public Property com As New clsCommon()

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Rotor Monitoring Data
    Private _rotEval As clsRotorEvaluation
    ''' <summary>
    ''' Lazy getter: the first read builds a default clsRotorEvaluation with its Spec and TD, and
    ''' later reads return that same object. Assigning Nothing does not leave the property empty;
    ''' the next read simply builds a fresh default, which discards all rotor-evaluation state at
    ''' once.
    ''' </summary>
    Public Property RotEval As clsRotorEvaluation
        Get
            If _rotEval Is Nothing Then _rotEval = New clsRotorEvaluation()
            Return _rotEval
        End Get
        Set(value As clsRotorEvaluation)
            _rotEval = value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Demodulation Data
    Private _demod As clsDemodulation
    ''' <summary>
    ''' Same lazy pattern as RotEval. A freshly built clsDemodulation starts with an empty
    ''' dsBandAlarms DataSet, an empty DeletedBandAlarmIds list and Speed_lc_status 0; values from
    ''' the test data appear only after its GetEventNumData and GetScalarData have run.
    ''' </summary>
    Public Property demod As clsDemodulation
        Get
            If _demod Is Nothing Then _demod = New clsDemodulation
            Return _demod
        End Get
        Set(value As clsDemodulation)
            _demod = value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Motor Current Eccentricity
    Private _eccen As clsEccentricity

    ''' <summary>
    ''' Same lazy pattern. Because the getter never yields Nothing, calls such as
    ''' atd.eccen.GetScalarData(atd) need no null check, but merely reading the property creates the
    ''' object, so testing it for Nothing from outside always finds an instance.
    ''' </summary>
    Public Property eccen As clsEccentricity
        Get
            If _eccen Is Nothing Then _eccen = New clsEccentricity()
            Return _eccen
        End Get
        Set(value As clsEccentricity)
            _eccen = value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Current InRush & StartUp
    Private _inrush As clsInRushStartUp

    ''' <summary>
    ''' Same lazy pattern. clsInRushStartUp methods reach this property through their atd argument,
    ''' so calling them on an instance other than the one stored here still creates and fills this
    ''' one. The constructor of a new instance fills its peak slots.
    ''' </summary>
    Public Property inrush As clsInRushStartUp
        Get
            If _inrush Is Nothing Then _inrush = New clsInRushStartUp()
            Return _inrush
        End Get
        Set(value As clsInRushStartUp)
            _inrush = value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Power Quality
    Private _power As clsPower

    ''' <summary>
    ''' Same lazy pattern. clsPower.GetScalarData writes BelmemexTechTypeId and DifferentialCurrent
    ''' through atd.power, so those two values land on the instance held here even when the method
    ''' is called on another clsPower.
    ''' </summary>
    Public Property power As clsPower
        Get
            If _power Is Nothing Then _power = New clsPower()
            Return _power
        End Get
        Set(value As clsPower)
            _power = value
        End Set
    End Property
#End Region

    Public Property assemblyLocation As String

    ''' <summary>
    ''' _ui and _pdo are typed Object, so any reference is accepted and callers must cast what
    ''' GetUIRef and GetPDORef return. Both stay Nothing until the matching set method runs.
    ''' </summary>
    Private _ui As Object
    Private _pdo As Object


    Public ReadOnly Property GetUIRef() As Object
        Get
            Return _ui
        End Get
    End Property

    Public ReadOnly Property GetPDORef() As Object
        Get
            Return _pdo
        End Get
    End Property

    ''' <summary>
    '''     sets UI object references as ActiveTestData entity property
    ''' </summary>
    ''' <param name="UI"></param>
    ''' <seealso cref="ActiveTestData"></seealso>
    ''' <seealso cref="BelmemexControls.ucHVMGraphData.setUiRef"></seealso>
    Public Sub setUiRef(UI As Object)
        ' Overwrites the previous reference without checks; passing Nothing clears it, after which
        ' GetUIRef returns Nothing again.
        _ui = UI
    End Sub


    ''' <summary>
    '''     sets PDO object references as ActiveTestData entity property
    ''' </summary>
    ''' <param name="pdo"></param>
    ''' <seealso cref="ActiveTestData"></seealso>
    ''' <seealso cref="BelmemexControls.ucHVMGraphData.setpdoRef"></seealso>
    Public Sub setpdoRef(pdo As Object)
        ' Same overwrite rule as setUiRef, applied to the reference that GetPDORef returns.
        _pdo = pdo
    End Sub


    ''' <summary>
    '''     This class links all data used by multiple Data Acquistion Forms.
    ''' </summary>
    ''' <remarks>
    '''     Used as an Global Object to share data acrossing all DAQ Forms.
    ''' </remarks>
    Public Class clsCommon

        ''' <summary>
        ''' Created with clsCommon and never replaced, so vType always returns this one instance.
        ''' m_AssetSummary and m_ResultsArray push their new values into it, and the GetScalarData
        ''' methods of clsRotorEvaluation and clsPower write their results into its members
        ''' directly.
        ''' </summary>
        Private _variableTypeInstance As New ClsVariableType
        ''' <summary>
        ''' 151 doubles, indices 0 to 150. The constructor does not copy this array into vType;
        ''' vType.ResultsArray changes only through the m_ResultsArray setter or through code that
        ''' assigns it on vType itself.
        ''' </summary>
        Private _resultsArray As Double() = New Double(150) {}
        ''' <summary>
        ''' Starts as empty text so that the first HiddenMsg assignment is stored without a leading
        ''' separator.
        ''' </summary>
        Private _hiddenMsg As String = ""
        Private _assetSummaryDS As DataSet
        ''' <summary>
        ''' Two-dimensional Object array of one row by four columns (upper bounds 0 and 3). FormList
        ''' exposes it as plain Object, and its setter replaces it with whatever is passed, shape
        ''' included.
        ''' </summary>
        Private _formList(0, 3) As Object
        Public Property WyeConnection As Boolean = False
        'used in Inrush and Rotor Evaluation  to use MTap voltage Or Nameplate voltage
        Private _usingMtapPT As Boolean = False

        Public Property m_UsingMtapPT As Boolean
            Get
                Return _usingMtapPT
            End Get
            Set
                _usingMtapPT = Value
            End Set
        End Property

        ' type of tap
        Public Property m_MTapID As String

        ''' <summary>
        '''     Represents a BELMEMEX test result dataset.
        ''' </summary>
        Public Property m_TestDataDataSet As DataSet

        ''' <summary>
        '''     Represents a BELMEMEX test result with schema dataset.
        ''' </summary>
        Public Property m_TestDataTemplate As DataSet

        ''' <summary>
        '''     test resul's asset summary's as_db_site.
        ''' </summary>
        Public Property m_AssetOrgSite As String

        ''' <summary>
        '''     test resul's asset summary's as_db_id.
        ''' </summary>
        Public Property m_AssetUUID As String

        ''' <summary>
        '''     if GMT based user time is selected, it reflects selected time.
        '''     otherwise, it saves the local computer's time zone time
        '''     in GMT value.
        '''
        '''     Obsolete. Replaced m_GMTDisplayTestDateTime.
        ''' </summary>
        Public Property m_GMTTestDateTime As String

        ''' <summary>
        '''     It saves a local time zone type regardless of user's selection type
        '''     of GMT or GMT based user time zone.
        ''' </summary>
        Public Property m_GMTDisplayTestDateTime As String


        ''' <summary>
        ''' Backing field for m_BelmemexAssetSectionId; it is 0 until assigned.
        ''' </summary>
        Private assetSectionId As Integer


        Public Property m_BelmemexTechClassName As String


        Public Property m_BelmemexTechClassId As Integer

        Private testTypeId As BelmemexTestTypes

        Public Property m_BelmemexAssetSectionId As Integer
            Get
                Return assetSectionId
            End Get
            Set
                assetSectionId = Value
            End Set
        End Property

        ''' <summary>
        ''' clsInRushStartUp.GetACDynamicNumData selects its loading branch on this value; a test
        ''' type not named there goes to Case Else.
        ''' </summary>
        Public Property m_TestTypeId As BelmemexTestTypes

        Public Property m_testLocItemID As Integer

        ''' <summary>
        '''     Represents the GIST/UUID of a particular BELMEMEX asset.
        ''' </summary>
        Public Property m_as_db_site As String

        ''' <summary>
        '''     Represents the GIST/UUID of a particular BELMEMEX asset.
        ''' </summary>
        Public Property m_as_db_id As String

        Public Property m_as_type_code As String

        Public Property m_AssetName As String


        Public Property m_AssetTypeID As String

        Public Property m_AgentName As String

        Public Property m_AssetLocation As String


        Public Property m_BelmemexAssetSectionName As String

        Public Property m_TestName As String

        Public Property m_HealthName As String

        Public Property m_HealthColor As String

        Public Property m_HealthLevelID As String

        Public Property m_Mode As Mode

        Public Property m_TestDataQuality As eDataQuality

        ''' <summary>
        '''     Sets Or returns the flag that determines whether test data are saved Or not.
        '''
        '''     Initial value is True.
        ''' </summary>
        Public Property m_IsTestSaved As Boolean = True

        ''' <summary>
        '''     Sets Or returns the assetSummary panel object that can fire Refresh event
        '''     to reload asset summay components.
        '''
        '''     By default, it is null.
        ''' </summary>
        Public Property m_AssetSummayPanel As Object = Nothing

        ''' <summary>
        '''     Sets Or returns an indicator Of whether the data have been changed but
        '''     not saved.
        '''
        '''     Initial value is True
        ''' </summary>
        Public Property m_IsChangeSaved As Boolean = True

        Public Property m_isBaseline As Integer = 0

        Public Property CloseAll As Boolean

        Public Property controlDefTestName As String


        Public Property CurrentTestName As String

        Public Property CurrentInterfaceName As String

        Public Property TreeNodeList As ArrayList

        Public Property isAutoTest As Boolean
        Public Property FormSizeIsCompact As Boolean

        ''' <summary>
        '''     Stores All Setup data
        ''' </summary>
        Public Property dsTestSetup As DataSet

        'Stores raw data
        Public Property defRawData As Array

        Public Property defCurrentTransScale As Integer

        Public Property defPotentialTransScale As Integer

        Public Property defPhaseConfiguration As Integer

        Public Property defPhaseAngle As Integer

        Public Property defPhaseRotationSeq As Integer

        Public Property defMissingCurrents As Integer

        Public Property defChannel As Integer

        Public Property defProbeSetting As Integer

        Public Property defCSFactorA As Double

        Public Property defCSFactorB As Double

        Public Property defCSFactorC As Double

        Public Property defVSFactorA As Double

        Public Property defVSFactorB As Double

        Public Property defVSFactorC As Double

        '  Receives value being passed.
        Public Property defOption1Selected As Boolean

        ''' <summary>
        '''     The data index of where the saved swapped signal chart is in the chartData.
        ''' </summary>
        Public Property PhaseSwapSignalIndex As Single

        ''' <summary>
        '''     The data index of where the saved inverted signal chart is in the chartData.
        ''' </summary>
        Public Property PhaseInvertSignalIndex As Single

        ''' <summary>
        ''' Accumulates messages instead of replacing them. Assigning "A" and then "B" leaves "A|B";
        ''' assigning the literal "resetMessage" empties the text, and that word itself is never
        ''' stored. The getter returns the joined text exactly as built.
        ''' </summary>
        Public Property HiddenMsg As String

            Get
                Return _hiddenMsg
            End Get
            Set(value As String)
                ' Checked first, so the reset word clears the text even when messages are already
                ' stored.
                If value = "resetMessage" Then
                    _hiddenMsg = ""
                    Return
                End If
                ' Empty current text means no separator is added. Assigning an empty string while
                ' text is stored still appends, so "A" becomes "A|".
                If _hiddenMsg = "" Then
                    _hiddenMsg = value
                Else
                    _hiddenMsg &= "|" & value
                End If
            End Set
        End Property

        Public Property isMsgHide As Boolean

        ''' <summary>
        ''' Getter and setter pass the reference through unchanged; callers that index it must cast
        ''' it back to the two-dimensional array they expect.
        ''' </summary>
        Public Property FormList As Object
            Get
                Return _formList
            End Get
            Set(value As Object)
                _formList = value
            End Set
        End Property

        ''' <summary>
        '''     Represents the NPPOLES of a given asset.
        ''' </summary>
        Public ReadOnly Property m_NPPoles As Single

            Get
                ' Derives a pole count as 120 x m_NPFrequency / vType.NPSpeed, then picks the
                ' whole part or the whole part plus one by looking at the fraction of half that
                ' value. Any exception is reported through Debug.DisplayError and gives 0,
                ' including the one m_NPFrequency throws when no asset summary is set.
                Try
                    ' A zero speed returns -1 before the division is attempted, which keeps it
                    ' apart from the 0 returned on failure.
                    If vType.NPSpeed = 0 Then
                        Return -1
                    End If

                    ' Example: frequency 60 and speed 1780 give 7200 / 1780 = 4.0449.
                    Dim nTempPoles As Single = (120 * m_NPFrequency / vType.NPSpeed)
                    ' Any result under 2 is raised to 2. For example, frequency 60 with speed 5000
                    ' gives 1.44 and returns 2, and a frequency of 0 from a missing row also ends
                    ' here.
                    If nTempPoles < 2 Then
                        Return 2
                    End If

                    ' The text form is split on a period. nTemAllPoles(0) holds the whole part and
                    ' becomes nTempNint by implicit conversion, so 4.0449 gives 4. The same split
                    ' of the halved value isolates its fraction.
                    Dim nTemAllPoles As Array = nTempPoles.ToString().Split(CChar("."))
                    Dim nTempHalfAllpoles As Single = (nTempPoles / 2)
                    Dim nHalfAllpoles As Array = nTempHalfAllpoles.ToString().Split(CChar("."))
                    Dim nTempNint As Integer = nTemAllPoles(0)

                    ' When half the value has a fraction, that fraction decides the result. For
                    ' 4.0449 the half is 2.0225 with fraction .0225, so 4 is returned. For speed
                    ' 1385 the value is 5.1986 and the half 2.5993 has fraction .5993 > 0.5, so 6
                    ' is returned.
                    If nHalfAllpoles.GetUpperBound(0) > 0 Then
                        ' Check if the decimal value is greater than .5

                        If Val("." & nHalfAllpoles(1)) > 0.5 Then
                            ' Only a fraction strictly above 0.5 adds one. An exact 5 has half
                            ' 2.5, whose fraction .5 is not above 0.5, so the Else branch returns
                            ' 5.
                            Return nTempNint + 1
                        Else
                            ' If The decimal vslue has less than < .5
                            Return nTempNint
                        End If
                    Else
                        ' Reached when the half has no fraction, as with an exact 4 (half 2) or 6
                        ' (half 3); the whole value is returned unchanged.
                        Return nTempNint
                    End If
                Catch ex As Exception
                    ' The error is shown and swallowed; the property returns 0 rather than
                    ' throwing.
                    Debug.DisplayError(ex, "")

                    Return 0
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Reads the first asset-summary row matching this filter. With no row the result is 0.
        ''' With a DBNull value the Get ends without Return, which also yields 0. The value is
        ''' converted implicitly, so text that is not a number throws. There is no Try, so a Nothing
        ''' asset summary or a missing q_belmemex_as_sum table throws to the caller. Duplicate rows
        ''' are ignored after the first.
        ''' </summary>
        Public ReadOnly Property m_NPBars As Single
            Get
                Dim dsRows() As DataRow = _
                    _assetSummaryDS.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' " &
                                                                   "and eu_db_id = '0' and belmemex_as_nc_type_id = '4'")
                If dsRows.Length > 0 Then
                    If dsRows(0)("data_value") IsNot DBNull.Value Then

                        Return dsRows(0)("data_value")
                    End If
                Else
                    Return 0
                End If
            End Get
        End Property

        ''' <summary>
        '''     Represents the NPSpeed of a given asset.
        ''' </summary>
        Public ReadOnly Property m_NPSpeed As Integer
            Get
                ' Same first-row lookup as m_NPBars with another type id. The result is Integer,
                ' so a fractional numeric data_value is rounded by Visual Basic's conversion,
                ' which sends halves to the even neighbour: 1780.5 gives 1780 and 1781.5 gives
                ' 1782. m_NPPoles does not use this value; it reads vType.NPSpeed.
                Dim dsRows() As DataRow = _
                    _assetSummaryDS.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' " &
                                                                   "and eu_db_id = '0' and belmemex_as_nc_type_id = '13'")
                If dsRows.Length > 0 Then
                    If dsRows(0)("data_value") IsNot DBNull.Value Then

                        Return dsRows(0)("data_value")
                    End If
                Else
                    Return 0
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same lookup and Integer rounding as m_NPSpeed, but against a different type id, so the
        ''' two values can differ for one asset.
        ''' </summary>
        Public ReadOnly Property m_OriginalNameplateSpeed As Integer
            Get
                Dim dsRows() As DataRow = _
                    _assetSummaryDS.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' " &
                                                                   "and eu_db_id = '0' and belmemex_as_nc_type_id = '34'")
                If dsRows.Length > 0 Then
                    If dsRows(0)("data_value") IsNot DBNull.Value Then

                        Return dsRows(0)("data_value")
                    End If
                Else
                    Return 0
                End If
            End Get
        End Property

        ''' <summary>
        '''     Represents the NPFLA of a given asset.
        ''' </summary>
        Public ReadOnly Property m_NPFLA As Single
            Get
                ' Same first-row lookup, returning Single. None of these nameplate getters has a
                ' Try, so a Nothing asset summary or a missing table throws to the caller; only
                ' m_NPPoles catches such an error.
                Dim dsRows() As DataRow = _
                    _assetSummaryDS.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' " &
                                                                   "and eu_db_id = '0' and belmemex_as_nc_type_id = '10'")
                If dsRows.Length > 0 Then
                    If dsRows(0)("data_value") IsNot DBNull.Value Then

                        Return dsRows(0)("data_value")
                    End If
                Else
                    Return 0
                End If
            End Get
        End Property


        ''' <summary>
        '''     Represents the NPVLT of a given asset.
        ''' </summary>
        Public ReadOnly Property m_NPVLT As Single
            Get
                ' Same pattern with another type id and a Single result; no row and a DBNull value
                ' both give 0.
                Dim dsRows() As DataRow = _
                    _assetSummaryDS.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' " &
                                                                   "and eu_db_id = '0' and belmemex_as_nc_type_id = '9'")
                If dsRows.Length > 0 Then
                    If dsRows(0)("data_value") IsNot DBNull.Value Then

                        Return dsRows(0)("data_value")
                    End If
                Else
                    Return 0
                End If
            End Get
        End Property


        ''' <summary>
        '''     Represents the NPFrequency of a given asset.
        ''' </summary>
        Public ReadOnly Property m_NPFrequency As Single
            Get
                ' Same pattern. m_NPPoles multiplies this value by 120, so a missing frequency row
                ' yields 0 there, and the minimum-of-2 rule turns that into 2.
                Dim dsRows() As DataRow = _
                    _assetSummaryDS.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' " &
                                                                   "and eu_db_id = '0' and belmemex_as_nc_type_id = '31'")
                If dsRows.Length > 0 Then
                    If dsRows(0)("data_value") IsNot DBNull.Value Then

                        Return dsRows(0)("data_value")
                    End If
                Else
                    Return 0
                End If
            End Get
        End Property

        ''' <summary>
        '''     Represents the NPPF of a given asset.
        ''' </summary>
        Public ReadOnly Property m_NPPF As Single
            Get
                ' m_NPPF, m_NPHP and m_NPEFF repeat the m_NPBars lookup with different type ids.
                ' Every read queries the table again and nothing is cached, so a replaced asset
                ' summary is seen at once.
                Dim dsRows() As DataRow = _
                    _assetSummaryDS.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' " &
                                                                   "and eu_db_id = '0' and belmemex_as_nc_type_id = '6'")
                If dsRows.Length > 0 Then
                    If dsRows(0)("data_value") IsNot DBNull.Value Then

                        Return dsRows(0)("data_value")
                    End If
                Else
                    Return 0
                End If
            End Get
        End Property

        ''' <summary>
        '''     Represents the NPHP of a given asset.
        ''' </summary>
        Public ReadOnly Property m_NPHP As Single
            Get
                Dim dsRows() As DataRow = _
                    _assetSummaryDS.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' " &
                                                                   "and eu_db_id = '0' and belmemex_as_nc_type_id = '8'")
                If dsRows.Length > 0 Then
                    If dsRows(0)("data_value") IsNot DBNull.Value Then

                        Return dsRows(0)("data_value")
                    End If
                Else
                    Return 0
                End If
            End Get
        End Property


        ''' <summary>
        '''     Represents the NPEFF of a given asset.
        ''' </summary>
        Public ReadOnly Property m_NPEFF As Single
            Get
                Dim dsRows() As DataRow = _
                    _assetSummaryDS.Tables("q_belmemex_as_sum").Select("eu_db_site = '0000000000000000' " &
                                                                   "and eu_db_id = '0' and belmemex_as_nc_type_id = '11'")
                If dsRows.Length > 0 Then
                    If dsRows(0)("data_value") IsNot DBNull.Value Then

                        Return dsRows(0)("data_value")
                    End If
                Else
                    Return 0
                End If
            End Get
        End Property


        ''' <summary>
        ''' Setter stores the DataSet and then hands the same reference to vType.AssetSummary, so
        ''' both see the set assigned last. The nameplate getters above read _assetSummaryDS
        ''' directly and need it assigned first.
        ''' </summary>
        Public Property m_AssetSummary As DataSet
            Get
                Return _assetSummaryDS
            End Get
            Set(value As DataSet)
                _assetSummaryDS = value
                _variableTypeInstance.AssetSummary = _assetSummaryDS
            End Set
        End Property

        ''' <summary>
        ''' The field is Double(), so the assigned Array is converted on set; an array of another
        ''' element type or rank throws InvalidCastException, while Nothing is accepted. The new
        ''' reference then goes to vType.ResultsArray. The GetScalarData methods that replace
        ''' vType.ResultsArray do not touch this field, so afterwards the two can refer to different
        ''' arrays.
        ''' </summary>
        Public Property m_ResultsArray As Array
            Get
                Return _resultsArray
            End Get
            Set(value As Array)
                _resultsArray = value
                _variableTypeInstance.ResultsArray = _resultsArray
            End Set
        End Property

        Public ReadOnly Property vType() As ClsVariableType
            Get
                Return _variableTypeInstance
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Holds eccentricity settings and results for the test. GetEventNumData loads acquisition
    ''' settings and GetScalarData loads computed peaks and RMS values from the test DataSet. Both
    ''' only fill properties of this object; the chart and raw-data arrays are left as they are.
    ''' </summary>
    Public Class clsEccentricity
        ''' <summary>
        ''' Spec and TD are built with the object, and each passes its own fixed arguments to
        ''' ResultsBaseClass.
        ''' </summary>
        Public Property Spec As clsEccentricitySpectrum = New clsEccentricitySpectrum
        Public Property TD As clsEccentricityTimeDomain = New clsEccentricityTimeDomain

        Public Property SampFreq As Single
        Public Property SampNum As Long
        Public Property SampFreqFactor As Single
        Public Property CarrierFreq As Integer
        Public Property BelmemexTechTypeId As Integer = 0
        Public Property Speed_lc_status As LCStatus = LCStatus.DataValid
        Public Property Peak1_NegThirdFreq As Double
        Public Property Peak2_NegFirstFreq As Double
        Public Property Peak3_PosFirstFreq As Double
        Public Property Peak4_PosThirdFreq As Double
        Public Property Peak1_NegThirdAmp As Double
        Public Property Peak2_NegFirstAmp As Double
        Public Property Peak3_PosFirstAmp As Double
        Public Property Peak4_PosThirdAmp As Double
        Public Property EccenFreq As Double
        Public Property EccenFreqLCStatus As LCStatus = LCStatus.DataValid

        Public Property NoiseLevel As Double
        Public Property ProbeSetting As Integer
        Public Property CurrentTransformer As Single
        Public Property Speed As Double
        Public Property MaxAmp1 As Single
        Public Property MaxAmp2 As Single
        Public Property MaxAmp3 As Single
        Public Property MaxAmpFreq1 As Single
        Public Property MaxAmpFreq2 As Single
        Public Property MaxAmpFreq3 As Single
        Public Property CurrentTotRMS1 As Single
        Public Property CurrentTotRMS2 As Single
        Public Property CurrentTotRMS3 As Single
        Public Property CurrentTotRMSImbal As Single
        Public Property CurrentScaleFactorA As Double
        Public Property CurrentScaleFactorB As Double
        Public Property CurrentScaleFactorC As Double
        Public Property rawData As Array
        Public Property m_AdjustedRawData As Array

        Public Property m_chartRawData As Array
        Public Property WindowsFunction As Short = 6
        Public Property PctFLA As Single

        ''' <summary>
        ''' The backing store is a two-dimensional Double array, so m_xPointData converts any
        ''' assigned Array to Double(,); other ranks or element types throw InvalidCastException.
        ''' The same holds for the other m_xPointData properties backed by Double(,).
        ''' </summary>
        Private _xPointData As Double(,)

        ''' <summary>
        '''     xpoint data for Chart
        ''' </summary>
        Public Property m_xPointData As Array
            Get
                Return _xPointData
            End Get
            Set(value As Array)
                _xPointData = value
            End Set
        End Property


        ''' <summary>
        ''' Reads event-level settings from atd.com.m_TestDataDataSet, pairing each DataElementNum
        ''' with the member of this object it loads. The atd argument is used only to reach the
        ''' DataSet. Any failure propagates, so the function returns True or throws and never
        ''' returns False.
        ''' </summary>
        Public Function GetEventNumData(ByRef atd As ActiveTestData) As Boolean

            Try
                Dim getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)

                ' The pairing goes by element, not by name: SampFreq receives CarrierFrequency,
                ' SampNum receives CarrierSamplingRate and CarrierFreq receives EventInformation.
                ' Every GetEventNumData in this file repeats this pairing.
                getDatasetValues.GetEventNumData(DataElementNum.CarrierFrequency, SampFreq)
                getDatasetValues.GetEventNumData(DataElementNum.CarrierSamplingRate, SampNum)
                getDatasetValues.GetEventNumData(DataElementNum.EventInformation, CarrierFreq)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentTransformerRatio, CurrentTransformer)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorA, CurrentScaleFactorA)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorB, CurrentScaleFactorB)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorC, CurrentScaleFactorC)
                getDatasetValues.GetEventNumData(DataElementNum.WindowsFunction, WindowsFunction)
                getDatasetValues.GetEventNumData(DataElementNum.RecentlyCapturedNoiseLevel, NoiseLevel)
                getDatasetValues.GetEventNumData(DataElementNum.ProbeSetting, ProbeSetting)
            Catch ex As Exception
                ' Throw without an argument rethrows the same exception with its stack intact; the
                ' Try adds no handling.
                Throw
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Loads computed scalar results from the same DataSet as GetEventNumData, with the same
        ''' rethrow behaviour. The two methods read different element groups, so either can run
        ''' first.
        ''' </summary>
        Public Function GetScalarData(ByRef atd As ActiveTestData) As Boolean
            Try
                Dim getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)

                ' Each value is read just before its LC status. EccenFreq_LCStatus and
                ' Speed_lc_status start as LCStatus.DataValid, so a status the retriever does not
                ' fill keeps that default.
                getDatasetValues.GetScalarNumData(DataElementNum.EccentricityFrequency, EccenFreq)
                getDatasetValues.GetScalarNumDataLCStatus(DataElementNum.EccentricityFrequency, EccenFreqLCStatus)
                getDatasetValues.GetScalarNumData(DataElementNum.SystemSpeed, Speed)
                getDatasetValues.GetScalarNumDataLCStatus(DataElementNum.SystemSpeed, Speed_lc_status)
                getDatasetValues.GetScalarNumData(DataElementNum.PeakAmplitude1, Peak1_NegThirdAmp)
                getDatasetValues.GetScalarNumData(DataElementNum.PeakAmplitude2, Peak2_NegFirstAmp)
                getDatasetValues.GetScalarNumData(DataElementNum.PeakAmplitude3, Peak3_PosFirstAmp)
                getDatasetValues.GetScalarNumData(DataElementNum.PeakAmplitude4, Peak4_PosThirdAmp)
                getDatasetValues.GetScalarNumData(DataElementNum.PercentFLC, PctFLA)
                getDatasetValues.GetScalarNumData(DataElementNum.PeakFrequency1, Peak1_NegThirdFreq)
                getDatasetValues.GetScalarNumData(DataElementNum.PeakFrequency2, Peak2_NegFirstFreq)
                getDatasetValues.GetScalarNumData(DataElementNum.PeakFrequency3, Peak3_PosFirstFreq)
                getDatasetValues.GetScalarNumData(DataElementNum.PeakFrequency4, Peak4_PosThirdFreq)
                getDatasetValues.GetScalarNumData(DataElementNum.FrequencyMax1, MaxAmpFreq1)
                getDatasetValues.GetScalarNumData(DataElementNum.FrequencyMax2, MaxAmpFreq2)
                getDatasetValues.GetScalarNumData(DataElementNum.FrequencyMax3, MaxAmpFreq3)
                getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentT1, CurrentTotRMS1)
                getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentT2, CurrentTotRMS2)
                getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentT3, CurrentTotRMS3)
                getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentImbalance, CurrentTotRMSImbal)
            Catch ex As Exception
                Throw
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Spectrum result holder. Its own members are plain properties, and the constructor passes
        ''' fixed arguments to ResultsBaseClass, which gives those arguments their meaning.
        ''' </summary>
        Public Class clsEccentricitySpectrum
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("01", 0, 4)
            End Sub

            Public Property ChartDataMax As Single
            Public Property ChartDataMin As Single
            Public Property NPBars As Integer
            Public Property StandardDeviation As Single
            Public Property MeanFigure As Single
            Public Property SyncSpeed As Single
            Public Property ModifiedSpeed As Single
            Public Property CursorFreq As Double
            Public Property selectedPoint As Long
            Public Property NegFirstAmp_Point As Long
            Public Property PosThirdAmp_Point As Long
            Public Property NegThirdAmp_Point As Long
            Public Property PosFirstAmp_Point As Long
            Public Property EccenFreq_point As Long

        End Class

        ''' <summary>
        ''' Time-domain result holder, built the same way with different constructor arguments.
        ''' </summary>
        Public Class clsEccentricityTimeDomain
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("02", 0, 2)
            End Sub

            Public Property CurrentTotRMS1_TimeDomain As Single
            Public Property CurrentTotRMS2_TimeDomain As Single
            Public Property CurrentTotRMS3_TimeDomain As Single
            Public Property CurrentTotRMSAvg_TimeDomain As Single
            Public Property CurrentTotRMSImbal_TimeDomain As Single
        End Class
    End Class

    ''' <summary>
    '''     All variables to be used on InterfaceForm that are Not stored in the database.
    '''     Just other variables that are needed for that interface that do Not need to be
    '''     Stored across ALL interface.
    '''     Like the TestData class that holds all data for a given test.
    ''' </summary>
    Public Class clsInRushStartUp
        ''' <summary>
        ''' Spec is built with the object. PotentialTransformer and ResolutionReduction start at 1,
        ''' the two offsets at 0 and CaptureType at SingleChannel until other code changes them.
        ''' </summary>
        Public Property Spec As clsSpectrum = New clsSpectrum
        Public Property defSampFreqFactor As Single
        Public Property SampFreq As Single
        Public Property SampNum As Long
        Public Property SampFreqFactor As Single
        Public Property CarrierFreq As Integer
        Public Property Channel As Integer


#Region "User selected  variables"
        ''' <summary>
        '''     Represents selected StartUp Channel.
        '''     Default is 5 of Listbox
        ''' </summary>
        Public Property SelectedChannel As Integer

        ''' <summary>
        '''     Represents selected StartUp/InRush TriggerType, 1023, 210, 478, or 500.
        '''     Default is 1023. same value from Listbox(0)
        ''' </summary>
        Public Property TriggerType As Integer             'which Listbox index is selected.

        ''' <summary>
        '''     Represents text value from text box of StartUp/InRush.
        '''     Default is 5.0
        ''' </summary>
        Public Property TriggerCurrent As Single           'From the value entered by the user or default.

        ''' <summary>
        '''     Represents selected StarUp pretrigger Length Index of Listbox.
        '''     Default is 5 same index from PreTrigger Listbox(5).
        ''' </summary>
        Public Property PreTriggerLengthIndex As Integer   'If the items value is 1 it's current.index

        ''' <summary>
        '''     Represents stepup and inrush capture length.
        '''     Value is selected from listBox.
        '''     Default value is 200.
        ''' </summary>
        Public Property CaptureLength As Integer
#End Region

        Public Property CurrentScaleFactorA As Double
        Public Property CurrentScaleFactorB As Double
        Public Property CurrentScaleFactorC As Double
        Public Property VoltageScaleFactorA As Double
        Public Property VoltageScaleFactorB As Double
        Public Property VoltageScaleFactorC As Double
        Public Property ProbeSetting As Integer
        Public Property CurrentTransformer As Single
        Public Property PotentialTransformer As Single = 1


        Public Property PreviousCurrentTransformer As Single
        Public Property PreviousPotentialTransformer As Single

        Public Property Current_OffSet As Single = 0.0 ' set a defualt value
        Public Property Voltage_OffSet As Single = 0.0

        ''' <summary>
        '''     Represents the starting amplitude value for motor start-up data collection.
        ''' </summary>
        Public Property StartAmp As Single

        ''' <summary>
        '''     Represents the duration value for motor start-up data.
        ''' </summary>
        Public Property Duration As Single

        ''' <summary>
        '''     Represents the start time for motor start-up data.
        ''' </summary>
        Public Property StartTime As Single

        ''' <summary>
        ''' Destination of the single-channel branch of GetACDynamicNumData, which loads one
        ''' raw-data element into it.
        ''' </summary>
        Public Property RMSData As Array

        ''' <summary>
        '''     Sets or returns resolution reduction factor.
        '''
        '''     The property is used as an user-defined number by user
        '''     in order to reduce from the amount of template's raw data.
        ''' </summary>
        Public Property ResolutionReduction As Integer = 1

        Public Property RawData As Array

        Public Property m_AdjustedRawData As Object


        ''' <summary>
        '''     Represents voltage value of peak amplitude.
        '''     The value is used on InRush form.
        ''' </summary>
        Public Property m_PeakTime As Single


        ''' <summary>
        '''     Represents voltage value of peak amplitude.
        '''     The value is used on InRush form.
        ''' </summary>
        Public Property m_PeakAmp As Single

        Private _xPointData As Double(,)

        ''' <summary>
        '''     xpoint data for chart.
        ''' </summary>
        Public Property m_xPointData As Array
            Get
                Return _xPointData
            End Get
            Set(value As Array)
                _xPointData = value
            End Set
        End Property



#Region "Capture Type"

        ''' <summary>
        '''     collection of property values on a form for the capture type
        ''' </summary>
        Public Property CaptureType As eInRushCaptureType = eInRushCaptureType.SingleChannel


        ''' <summary>
        '''     It is used for an user default setting for the capture type defined on property.
        '''     The default value is comming from user defined setting via Setup Default Form.
        ''' </summary>
        Public Property defSampFreq As Single


        '' <summary>
        ''   ''   Defaults to Single Channel
        '' </summary>
        ' 1 = single channel, 6 = all channel
        Public Property CaptureTypeValueForDB As Integer
            Get
                ' Getter translates CaptureType to the number kept in the test data: SingleChannel
                ' gives 1, AllChannels gives 6, and any other enum value throws.
                Select Case Me.CaptureType
                    Case eInRushCaptureType.SingleChannel
                        Return 1
                    Case eInRushCaptureType.AllChannels
                        Return 6
                    Case Else
                        Throw New Exception("Unknown Capture Type")
                End Select
            End Get
            Set(value As Integer)
                ' Setter accepts only 1 and 6. Any other number is ignored and CaptureType keeps
                ' its previous value, which on a new object is SingleChannel.
                Select Case value
                    Case 1
                        Me.CaptureType = eInRushCaptureType.SingleChannel
                    Case 6
                        Me.CaptureType = eInRushCaptureType.AllChannels
                    Case Else
                        ' Waiting on data to determine default case.
                End Select
            End Set
        End Property

#End Region

#Region "InRush for Evaluate a Start"
#Region "current"
        ''' <summary>
        ''' PhaseConfiguration, PhaseAngle and MissingCurrents start at 0 and are filled by
        ''' GetEventNumData through atd.inrush; PhaseAngle comes from the StartRotationAngle
        ''' element.
        ''' </summary>
        Public Property PhaseConfiguration As Integer = 0
        Public Property PhaseAngle As Integer = 0
        Public Property MissingCurrents As Integer = 0

        'This is a current value at voltage trigger.  
        Public Property StartAmpI1 As Single
        Public Property StartAmpI2 As Single
        Public Property StartAmpI3 As Single

        Public Property AdjustedRawDataSixChannel As Object()
            Get
                Return _adjustedRawSixChannel
            End Get
            Set(value As Object())
                _adjustedRawSixChannel = value
            End Set
        End Property

        ''' <summary>
        ''' Six slots, indices 0 to 5, all Nothing until assigned; the property setter can replace
        ''' the array with one of any length.
        ''' </summary>
        Private _adjustedRawSixChannel(5) As Object

        Public Property UserSelectedData_DataPoints As Object()
            Get
                Return _userSelectedDataPoints
            End Get
            Set(value As Object())
                _userSelectedDataPoints = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing until the property is assigned; no method of this class fills it.
        ''' </summary>
        Private _userSelectedDataPoints() As Object

        Public Property UserSelectedData_SampleNumber As Integer

        ''' <summary>
        ''' An offset of 0 gives SixChannelDataLowerBound 0. Offset and MaxUnits are multiplied by
        ''' SampFreq in the bound properties and are filled by GetACDynamicNumData from the
        ''' off_units and max_units columns.
        ''' </summary>
        Public Property UserSelectedData_Offset As Single = 0.0
        Public Property UserSelectedData_MaxUnits As Single

#End Region

#End Region

#Region "six channels Raw + rms data"
        ''' <summary>
        ''' Six slots each, indices 0 to 5, each holding one channel's Array. The raw and RMS arrays
        ''' are Nothing until GetACDynamicNumData fills them in all-channels mode. That method loads
        ''' slots 0 and 1 from Phase2, 2 and 3 from Phase1, and 4 and 5 from Phase3, scaled before
        ''' unscaled.
        ''' </summary>
        Private _sixChannelRMSData(5) As Array
        Private _defSixChannelRMSData(5) As Array
        Private _sixChannelRawData(5) As Array

#Region "ugly hack"
        ''' <summary>
        ''' This is showing the "original" raw data in the chart.  These arrays are not
        ''' recalculated whenever an adjustment like resolution reduction is made, so only
        ''' a current which is recalculated is shown.
        ''' </summary>
        Public Property OriginalRawData As Array() =
                            New System.Array(5) {}

#End Region

#End Region


#Region "Peaks values for the six channels"
        ''' <summary>
        ''' Pairs a peak value with its time. Value and Time are public fields rather than
        ''' properties, so GetScalarData can pass AdjustedChannelPeaks(i).Value straight to the
        ''' retriever.
        ''' </summary>
        Public Class VoltageCurrentPeak
            Public Value As Double
            Public Time As Double

            Public Sub New(value As Double, time As Double)
                Me.Value = value
                Me.Time = time
            End Sub

            Public Sub New()
                ' MyClass.New calls this class's own two-argument constructor, which gives a
                ' zeroed peak.
                MyClass.New(0, 0)
            End Sub
        End Class

        ''' <summary>
        ''' Nine slots, indices 0 to 8. GetScalarData fills Value at indices 0 to 5 at most; slots 6
        ''' to 8 keep their zeroed peaks unless other code sets them.
        ''' </summary>
        Private _adjustedChannelPeaks(8) As VoltageCurrentPeak

        Public Property AdjustedChannelPeaks() As VoltageCurrentPeak()
            Get
                Return _adjustedChannelPeaks
            End Get
            Set(value As VoltageCurrentPeak())
                _adjustedChannelPeaks = value
            End Set
        End Property

        ''' <summary>
        ''' Fills every slot with a zeroed VoltageCurrentPeak. The field initializer has already
        ''' sized the array when this loop runs, so GetScalarData can write .Value without a Nothing
        ''' check. An array assigned later through the setter gets no such filling.
        ''' </summary>
        Public Sub New()
            For x As Integer = 0 To Me.AdjustedChannelPeaks.Length - 1
                Me.AdjustedChannelPeaks(x) = New VoltageCurrentPeak()
            Next
        End Sub
#End Region

        ''' <summary>
        ''' End index of the user-selected window: MaxUnits x SampFreq, capped at the length of the
        ''' selected channel's raw array. Example: 2.5 and 1000 give 2500, which drops to 2000 when
        ''' that channel holds 2000 samples. CInt rounds halves to even. SelectedChannel must index
        ''' a filled slot, or reading the length throws.
        ''' </summary>
        Public ReadOnly Property SixChannelDataUpperBound As Integer
            Get
                Dim v As Integer = CInt(Me.UserSelectedData_MaxUnits * Me.SampFreq)
                If v > Me.SixChannelRawData(Me.SelectedChannel).Length _
                    Then v = Me.SixChannelRawData(Me.SelectedChannel).Length
                Return v
            End Get
        End Property

        ''' <summary>
        ''' Start index: Offset x SampFreq, for example 0.5 x 1000 = 500. Unlike the upper bound it
        ''' is not capped. A value beyond the array length falls back to 0, while a value equal to
        ''' the length is kept.
        ''' </summary>
        Public ReadOnly Property SixChannelDataLowerBound As Integer
            Get
                Dim v As Integer = CInt(Me.UserSelectedData_Offset * Me.SampFreq)
                If v > Me.SixChannelRawData(Me.SelectedChannel).Length _
                    Then v = 0
                Return v
            End Get
        End Property

        Public Property SixChannelRawData As Array()
            Get
                Return _sixChannelRawData
            End Get
            Set(value As Array())
                _sixChannelRawData = value
            End Set
        End Property

        Public Property SixChannelRmsData As Array()
            Get
                Return _sixChannelRMSData
            End Get
            Set(value As Array())
                _sixChannelRMSData = value
            End Set
        End Property

        Public Property defSixChannelRmsData As Array()
            Get
                Return _defSixChannelRMSData
            End Get
            Set(value As Array())
                _defSixChannelRMSData = value
            End Set
        End Property

        ''' <summary>
        ''' Spectrum holder for in-rush data; ScaleIndexRaw starts at 0.
        ''' </summary>
        Public Class clsSpectrum
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("01", 0, 0)
            End Sub

            Public Property ScaleIndexRaw As Integer = 0
        End Class

        ''' <summary>
        ''' Loads in-rush event settings. Some values go to Me and some through atd.inrush; these
        ''' are the same object only when the method runs on atd.inrush, and reading atd.inrush
        ''' creates one if none exists. The CaptureType element is loaded through
        ''' CaptureTypeValueForDB, whose setter maps 1 and 6 onto the enum.
        ''' </summary>
        Public Function GetEventNumData(ByRef atd As ActiveTestData) As Boolean

            Try
                Dim getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)

                getDatasetValues.GetEventNumData(DataElementNum.CarrierFrequency, SampFreq)
                getDatasetValues.GetEventNumData(DataElementNum.CarrierSamplingRate, SampNum)

                getDatasetValues.GetEventNumData(DataElementNum.EventInformation, CarrierFreq)

                ' Update 11 from Channel to CarrierSelect with rev. 1.14
                getDatasetValues.GetEventNumData(DataElementNum.CarrierSelect, Channel)

                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorA, CurrentScaleFactorA)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorB, CurrentScaleFactorB)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorC, CurrentScaleFactorC)

                getDatasetValues.GetEventNumData(DataElementNum.CaptureRate, atd.inrush.CaptureLength)
                getDatasetValues.GetEventNumData(DataElementNum.ProbeSetting, ProbeSetting)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentTransformerRatio, CurrentTransformer)

                'New Capture Type Field. HVM and On-Line
                getDatasetValues.GetEventNumData(DataElementNum.CaptureType, CaptureTypeValueForDB)

                'New Fields for HVM and On- Line - They are event fields
                getDatasetValues.GetEventNumData(DataElementNum.PotentialTransformerRatio, atd.inrush.PotentialTransformer)
                getDatasetValues.GetEventNumData(DataElementNum.VoltageScaleFactorA, atd.inrush.VoltageScaleFactorA)
                getDatasetValues.GetEventNumData(DataElementNum.VoltageScaleFactorB, atd.inrush.VoltageScaleFactorB)
                getDatasetValues.GetEventNumData(DataElementNum.VoltageScaleFactorC, atd.inrush.VoltageScaleFactorC)

                getDatasetValues.GetEventNumData(DataElementNum.PhaseConfiguration, atd.inrush.PhaseConfiguration)
                getDatasetValues.GetEventNumData(DataElementNum.StartRotationAngle, atd.inrush.PhaseAngle)
                getDatasetValues.GetEventNumData(DataElementNum.MissingCurrents, atd.inrush.MissingCurrents)


            Catch ex As Exception
                Throw
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Loads start-up scalars and absolute peaks. StartAmp, Duration and StartTime go to Me,
        ''' and the peaks go to atd.inrush.AdjustedChannelPeaks, whose slots the constructor has
        ''' already filled with objects.
        ''' </summary>
        Public Function GetScalarData(ByRef atd As ActiveTestData) As Boolean

            Try
                Dim getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)


                getDatasetValues.GetScalarNumData(DataElementNum.StartAmplitude, StartAmp)
                getDatasetValues.GetScalarNumData(DataElementNum.Duration, Duration)
                getDatasetValues.GetScalarNumData(DataElementNum.StartTime, StartTime)
                'New peaks collection from newly created data elements
                getDatasetValues.GetScalarNumData(DataElementNum.AbsolutePeak2, atd.inrush.AdjustedChannelPeaks(1).Value)
                ' AbsolutePeak2 is read in every mode into slot 1; the other five are read only in
                ' all-channels mode, into slots 0 and 2 to 5. The test is on
                ' atd.inrush.CaptureType, so that object must already hold AllChannels, as
                ' GetEventNumData sets from the stored capture type.
                If atd.inrush.CaptureType = eInRushCaptureType.AllChannels Then
                    getDatasetValues.GetScalarNumData(DataElementNum.AbsolutePeak1, atd.inrush.AdjustedChannelPeaks(0).Value)
                    getDatasetValues.GetScalarNumData(DataElementNum.AbsolutePeak3, atd.inrush.AdjustedChannelPeaks(2).Value)
                    getDatasetValues.GetScalarNumData(DataElementNum.AbsolutePeak4, atd.inrush.AdjustedChannelPeaks(3).Value)
                    getDatasetValues.GetScalarNumData(DataElementNum.AbsolutePeak5, atd.inrush.AdjustedChannelPeaks(4).Value)
                    getDatasetValues.GetScalarNumData(DataElementNum.AbsolutePeak6, atd.inrush.AdjustedChannelPeaks(5).Value)
                End If

            Catch ex As Exception
                Throw
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Loads waveform arrays. In all-channels mode it loads six raw and six RMS arrays into
        ''' SixChannelRawData and SixChannelRmsData of atd.inrush and then reads the user window;
        ''' otherwise it loads one array into RMSData. The target arrays must have at least six
        ''' slots, as the field initializers provide.
        ''' </summary>
        Public Function GetACDynamicNumData(ByRef atd As ActiveTestData) As Boolean

            Try
                Dim getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)

                If ((atd.inrush.CaptureType = eInRushCaptureType.AllChannels)) Then
                    ' Every branch, Case Else included, loads the same twelve elements into the
                    ' same slots, so the test type does not change what is loaded.
                    Select Case atd.com.m_TestTypeId
                        Case BelmemexTestTypes.Generator_Startup
                            getDatasetValues.GetRawData(DataElementNum.Phase2ScaledCurrentRawData, atd.inrush.SixChannelRawData(0))
                            getDatasetValues.GetRawData(DataElementNum.Phase2UnscaledCurrentRawData, atd.inrush.SixChannelRawData(1))
                            getDatasetValues.GetRawData(DataElementNum.Phase1ScaledCurrentRawData, atd.inrush.SixChannelRawData(2))
                            getDatasetValues.GetRawData(DataElementNum.Phase1UnscaledCurrentRawData, atd.inrush.SixChannelRawData(3))
                            getDatasetValues.GetRawData(DataElementNum.Phase3ScaledCurrentRawData, atd.inrush.SixChannelRawData(4))
                            getDatasetValues.GetRawData(DataElementNum.Phase3UnscaledCurrentRawData, atd.inrush.SixChannelRawData(5))

                            getDatasetValues.GetRawData(DataElementNum.Phase2ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(0))
                            getDatasetValues.GetRawData(DataElementNum.Phase2UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(1))
                            getDatasetValues.GetRawData(DataElementNum.Phase1ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(2))
                            getDatasetValues.GetRawData(DataElementNum.Phase1UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(3))
                            getDatasetValues.GetRawData(DataElementNum.Phase3ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(4))
                            getDatasetValues.GetRawData(DataElementNum.Phase3UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(5))

                        Case BelmemexTestTypes.T10_Startup_RMS_Plus_Waveform
                            getDatasetValues.GetRawData(DataElementNum.Phase2ScaledCurrentRawData, atd.inrush.SixChannelRawData(0))
                            getDatasetValues.GetRawData(DataElementNum.Phase2UnscaledCurrentRawData, atd.inrush.SixChannelRawData(1))
                            getDatasetValues.GetRawData(DataElementNum.Phase1ScaledCurrentRawData, atd.inrush.SixChannelRawData(2))
                            getDatasetValues.GetRawData(DataElementNum.Phase1UnscaledCurrentRawData, atd.inrush.SixChannelRawData(3))
                            getDatasetValues.GetRawData(DataElementNum.Phase3ScaledCurrentRawData, atd.inrush.SixChannelRawData(4))
                            getDatasetValues.GetRawData(DataElementNum.Phase3UnscaledCurrentRawData, atd.inrush.SixChannelRawData(5))

                            getDatasetValues.GetRawData(DataElementNum.Phase2ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(0))
                            getDatasetValues.GetRawData(DataElementNum.Phase2UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(1))
                            getDatasetValues.GetRawData(DataElementNum.Phase1ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(2))
                            getDatasetValues.GetRawData(DataElementNum.Phase1UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(3))
                            getDatasetValues.GetRawData(DataElementNum.Phase3ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(4))
                            getDatasetValues.GetRawData(DataElementNum.Phase3UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(5))

                        Case BelmemexTestTypes.T8_Start_up
                            getDatasetValues.GetRawData(DataElementNum.Phase2ScaledCurrentRawData, atd.inrush.SixChannelRawData(0))
                            getDatasetValues.GetRawData(DataElementNum.Phase2UnscaledCurrentRawData, atd.inrush.SixChannelRawData(1))
                            getDatasetValues.GetRawData(DataElementNum.Phase1ScaledCurrentRawData, atd.inrush.SixChannelRawData(2))
                            getDatasetValues.GetRawData(DataElementNum.Phase1UnscaledCurrentRawData, atd.inrush.SixChannelRawData(3))
                            getDatasetValues.GetRawData(DataElementNum.Phase3ScaledCurrentRawData, atd.inrush.SixChannelRawData(4))
                            getDatasetValues.GetRawData(DataElementNum.Phase3UnscaledCurrentRawData, atd.inrush.SixChannelRawData(5))

                            getDatasetValues.GetRawData(DataElementNum.Phase2ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(0))
                            getDatasetValues.GetRawData(DataElementNum.Phase2UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(1))
                            getDatasetValues.GetRawData(DataElementNum.Phase1ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(2))
                            getDatasetValues.GetRawData(DataElementNum.Phase1UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(3))
                            getDatasetValues.GetRawData(DataElementNum.Phase3ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(4))
                            getDatasetValues.GetRawData(DataElementNum.Phase3UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(5))
                        Case Else
                            getDatasetValues.GetRawData(DataElementNum.Phase2ScaledCurrentRawData, atd.inrush.SixChannelRawData(0))
                            getDatasetValues.GetRawData(DataElementNum.Phase2UnscaledCurrentRawData, atd.inrush.SixChannelRawData(1))
                            getDatasetValues.GetRawData(DataElementNum.Phase1ScaledCurrentRawData, atd.inrush.SixChannelRawData(2))
                            getDatasetValues.GetRawData(DataElementNum.Phase1UnscaledCurrentRawData, atd.inrush.SixChannelRawData(3))
                            getDatasetValues.GetRawData(DataElementNum.Phase3ScaledCurrentRawData, atd.inrush.SixChannelRawData(4))
                            getDatasetValues.GetRawData(DataElementNum.Phase3UnscaledCurrentRawData, atd.inrush.SixChannelRawData(5))

                            getDatasetValues.GetRawData(DataElementNum.Phase2ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(0))
                            getDatasetValues.GetRawData(DataElementNum.Phase2UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(1))
                            getDatasetValues.GetRawData(DataElementNum.Phase1ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(2))
                            getDatasetValues.GetRawData(DataElementNum.Phase1UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(3))
                            getDatasetValues.GetRawData(DataElementNum.Phase3ScaledCurrentRMSData, atd.inrush.SixChannelRmsData(4))
                            getDatasetValues.GetRawData(DataElementNum.Phase3UnscaledCurrentRMSData, atd.inrush.SixChannelRmsData(5))

                    End Select

                    ' Errors while reading the window are reported through Debug.DisplayError and
                    ' swallowed, so the channel arrays already loaded are kept and the method
                    ' still returns True.
                    Try
                        ' Only the first row with belmemex_mloc_type_id 23 is used. With no such
                        ' row the window values stay unchanged.
                        Dim tmp() As DataRow = atd.com.m_TestDataDataSet.Tables("q_belmemex_test_raw_data").Select("belmemex_mloc_type_id=23")
                        If tmp.Length > 0 Then
                            ' The conversions run in turn, and a DBNull in a later column throws
                            ' after the earlier ones were assigned, leaving the window partly
                            ' updated. For example, a DBNull max_units keeps the new offset
                            ' alongside the old MaxUnits.
                            atd.inrush.UserSelectedData_Offset = CType(tmp(0)("off_units"), Single)
                            atd.inrush.UserSelectedData_MaxUnits = CType(tmp(0)("max_units"), Single)
                            atd.inrush.UserSelectedData_SampleNumber = CType(tmp(0)("number_of_samples"), Integer)
                        End If
                    Catch ex As Exception
                        Debug.DisplayError(ex, "")
                    End Try

                Else

                    ' Single-channel mode takes the first row Select returns from the raw-data
                    ' table, whatever its type id, and loads the element numbered by its
                    ' belmemex_mloc_type_id into RMSData. An empty table leaves RMSData unchanged.
                    Dim tmp() As DataRow = atd.com.m_TestDataDataSet.Tables("q_belmemex_test_raw_data").Select()
                    If tmp.Length > 0 Then
                        ' CInt turns the column value into the element number; a DBNull here
                        ' throws and is rethrown to the caller.
                        getDatasetValues.GetRawData(CInt(tmp(0)("belmemex_mloc_type_id")), atd.inrush.RMSData)
                    End If
                End If
            Catch ex As Exception
                Throw
            End Try

            Return True

        End Function

    End Class

    ''' <summary>
    ''' Holds rotor-evaluation settings and results. Its GetScalarData writes the frequency maxima
    ''' and RMS currents into atd.com.vType, and keeps speed, slip, rotor frequency, sideband values
    ''' and PctFLA in its own properties.
    ''' </summary>
    Public Class clsRotorEvaluation
        ''' <summary>
        ''' Backing field for Speed_lc_status. GetScalarData fills it directly, which skips the
        ''' setter's side effects.
        ''' </summary>
        Private _speed_lc_status As Integer = 0
        Public Property Spec As clsRotEvalSpectrum = New clsRotEvalSpectrum
        Public Property TD As clsRotEvalTimeDomain = New clsRotEvalTimeDomain

        Public Property SampFreq As Single
        Public Property SampNum As Single
        Public Property SampFreqFactor As Single
        Public Property CarrierFreq As Single
        Public Property BelmemexTechTypeId As Integer = 0
        Public Property FPFreq As Single
        Public Property PctFLA As Single
        Public Property CurrentTransformer As Single
        Public Property Speed As Single
        Public Property ProbeSetting As Integer
        Public Property WindowsFunction As Short = 6
        Public Property CurrentScaleFactorA As Double
        Public Property CurrentScaleFactorB As Double
        Public Property CurrentScaleFactorC As Double
        Public Property Current_OffSet As Single = 0.0 ' set a default value.
        Public Property Slip_lc_status As Integer = 0
        Public Property Slip As Single
        Public Property SpeedAmpA As Single
        Public Property SpeedAmpB As Single
        Public Property SpeedAmpC As Single
        Public Property rawData As Array

        Public Property m_chartRawData As Array
        Public Property m_AdjustedRawData As Array

        ' Rotor Evaluation uses this field to show either 400% or 800% range.
        ' This data is stored in xpoint column in hi_res_hv_data or hi_res_olm_data table.
        Public Property m_xPointData As Array

        ''' <summary>
        ''' A nonzero status is copied to Slip_lc_status and overwrites Slip with 2 and Speed with
        ''' 4. A zero status is only stored and leaves Slip, Speed and Slip_lc_status alone, so
        ''' assigning 0 after a nonzero value does not restore the earlier Speed or Slip.
        ''' </summary>
        Public Property Speed_lc_status As Integer
            Get
                Return _speed_lc_status
            End Get
            Set(value As Integer)
                If value <> 0 Then
                    _speed_lc_status = value
                    Slip_lc_status = value
                    Slip = 2
                    Speed = 4
                Else
                    _speed_lc_status = value
                End If
            End Set
        End Property


        ''' <summary>
        ''' Loads event settings into this object's properties with the same element pairing as the
        ''' other GetEventNumData methods; atd is used only to reach the DataSet.
        ''' </summary>
        Public Function GetEventNumData(ByRef atd As ActiveTestData) As Boolean
            Try
                Dim getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)

                getDatasetValues.GetEventNumData(DataElementNum.CarrierFrequency, SampFreq)
                getDatasetValues.GetEventNumData(DataElementNum.CarrierSamplingRate, SampNum)
                getDatasetValues.GetEventNumData(DataElementNum.EventInformation, CarrierFreq)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorA, CurrentScaleFactorA)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorB, CurrentScaleFactorB)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorC, CurrentScaleFactorC)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentTransformerRatio, CurrentTransformer)
                getDatasetValues.GetEventNumData(DataElementNum.ProbeSetting, ProbeSetting)
                getDatasetValues.GetEventNumData(DataElementNum.WindowsFunction, WindowsFunction)
            Catch ex As Exception
                Throw
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Replaces vType.ResultsArray and then reads values, either into vType members through the
        ''' With block or into this object's own properties. The m_ResultsArray field of atd.com is
        ''' not updated by this, so com.m_ResultsArray still returns its earlier array.
        ''' </summary>
        Public Function GetScalarData(ByRef atd As ActiveTestData) As Boolean
            Try
                With atd.com.vType

                    ' A fresh array of 151 zeroes replaces whatever vType held before the reads.
                    .ResultsArray = New Double(150) {}

                    Dim getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)

                    getDatasetValues.GetScalarNumData(DataElementNum.FrequencyMax1, .MaxAmpFreq1_111)
                    getDatasetValues.GetScalarNumData(DataElementNum.FrequencyMax2, .MaxAmpFreq2_112)
                    getDatasetValues.GetScalarNumData(DataElementNum.FrequencyMax3, .MaxAmpFreq3_113)
                    ' The status is read into the field, not the property, so the setter's
                    ' substitution of Slip 2 and Speed 4 does not run. The following lines then
                    ' read the stored Speed, the slip status and Slip.
                    getDatasetValues.GetLCStatus(DataElementNum.SystemSpeed, _speed_lc_status)
                    getDatasetValues.GetScalarNumData(DataElementNum.SystemSpeed, Speed)
                    getDatasetValues.GetLCStatus(DataElementNum.EstimatedSlip, Slip_lc_status)
                    getDatasetValues.GetScalarNumData(DataElementNum.EstimatedSlip, Slip)
                    getDatasetValues.GetScalarNumData(DataElementNum.RunningSpeedRotorFrequency, FPFreq)
                    ' SpeedAmpA, SpeedAmpB and SpeedAmpC are loaded from the RunningSpeedSideband1
                    ' to 3 Frequency elements.
                    getDatasetValues.GetScalarNumData(DataElementNum.RunningSpeedSideband1Frequency, SpeedAmpA)
                    getDatasetValues.GetScalarNumData(DataElementNum.RunningSpeedSideband2Frequency, SpeedAmpB)
                    getDatasetValues.GetScalarNumData(DataElementNum.RunningSpeedSideband3Frequency, SpeedAmpC)

                    getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentT1, .CurrentTotRMS1_32)
                    getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentT2, .CurrentTotRMS2_36)
                    getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentT3, .CurrentTotRMS3_40)

                    getDatasetValues.GetScalarNumData(DataElementNum.PercentFLC, PctFLA)
                    getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentImbalance, .CurrentTotRMSImbal_106)

                End With
            Catch ex As Exception
                Throw
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Spectrum and time-domain holders. Each constructor passes its own fixed arguments to
        ''' ResultsBaseClass, and their members are plain properties that this class never fills.
        ''' </summary>
        Public Class clsRotEvalSpectrum
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("01", 1, 4)
            End Sub

            Public Property MaxAmp1_Spectrum As Single
            Public Property MaxAmp2_Spectrum As Single
            Public Property MaxAmp3_Spectrum As Single
            Public Property MaxAmpFreq1_Spectrum As Single
            Public Property CurrentTotRMS1_Spectrum As Single
            Public Property CurrentTotRMS2_Spectrum As Single
            Public Property CurrentTotRMS3_Spectrum As Single
            Public Property StandardDeviation As Single
            Public Property MeanFigure As Single
            Public Property SynchSpeed As Single
            Public Property ModifiedSpeed As Single
        End Class

        Public Class clsRotEvalTimeDomain
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("02", 0, 7)
            End Sub

            Public Property CurrentTotRMS1_TimeDomain As Single
            Public Property CurrentTotRMS2_TimeDomain As Single
            Public Property CurrentTotRMS3_TimeDomain As Single
            Public Property CurrentTotRMSAvg_TimeDomain As Single
            Public Property CurrentTotRMSImbal_TimeDomain As Single
        End Class
    End Class

    ''' <summary>
    ''' Holds demodulation settings, results and band-alarm data. Speed has a guarded setter, the
    ''' spectrum object carries plot-mode settings, and GetEventNumData and GetScalarData load
    ''' values from the test DataSet.
    ''' </summary>
    Public Class clsDemodulation

        ''' <summary>
        ''' Created once and exposed read-only, so callers add and remove IDs on this same list; it
        ''' is never Nothing.
        ''' </summary>
        Private _deletedBandAlarmIDs As List(Of Integer) = New List(Of Integer)

        Private _speed As Single

        ''' <summary>
        '''     * this needs to update speed default value
        '''     * (setup default form>user default>speed drop-down list) if
        '''     * speed from a currently deleted or existing data
        ''' </summary>
        Public Property Speed As Single
            Set(value As Single)
                _speed = value

                ' A speed of zero or below sets Speed_lc_status to 1. A later positive speed does
                ' not reset it, so the status stays 1 until it is assigned directly.
                If _speed <= 0 Then
                    Me.Speed_lc_status = 1
                End If

                Debug.WriteLine(String.Format("Demod.Speed changed to: {0}", _speed))
            End Set
            Get
                Return _speed
            End Get
        End Property

        Public Property Spec As clsDemodSpectrum = New clsDemodSpectrum
        Public Property TD As clsDemodTimeDomain = New clsDemodTimeDomain
        Public Property SampFreq As Single
        Public Property SampNum As Long
        Public Property SampFreqFactor As Single
        Public Property CarrierFreq As Integer

        Public ReadOnly Property DeletedBandAlarmIds As List(Of Integer)
            Get
                Return _deletedBandAlarmIDs
            End Get
        End Property


        Public Property CurrentScaleFactorA As Double
        Public Property ProbeSetting As Integer
        Public Property CurrentTransformer As Single
        Public Property NPOperatingSpeed As Integer

        Public Property CurrentRMS_1 As Single


        ''' <summary>
        ''' A plain property here, without the side effects of clsRotorEvaluation.Speed_lc_status;
        ''' only the Speed setter changes it implicitly.
        ''' </summary>
        Public Property Speed_lc_status As Integer = 0

        Public Property BelmemexTechTypeId As Integer = 0

        Public Property PctFLA As Single

        Public Property LoadVar As Single

        ''' <summary>
        '''     below is not stored in the database
        ''' </summary>
        Public Property MaxLoadVar As Single

        Public Property defaultBandAlarmCount As Short

        ''' <summary>
        ''' Starts as an empty DataSet, not Nothing, so it can be read before any band alarms are
        ''' loaded.
        ''' </summary>
        Public Property dsBandAlarms As DataSet = New DataSet

        Public Property rawData As Array

        Public Property dsDemodSpectrumData As DataSet

        Public Property RangeRefID As Short

        Public Property Range As Integer

        Public Property DemodData As Array

        Public Property dbDemodData As Array

        Public Property CurrentData As Array

        ''' <summary>
        '''     xpoint data for chart
        ''' </summary>
        Public Property m_xPointData As Array

        Public Property NPOperatingSpeed_pendingSave As Boolean = False

        ''' <summary>
        ''' Loads event settings into this object. NPOperatingSpeed comes from
        ''' UserEnteredOperatingSpeed here and again in GetScalarData, so whichever method runs last
        ''' decides its value.
        ''' </summary>
        Public Function GetEventNumData(ByRef atd As ActiveTestData) As Boolean
            Dim getDatasetValues As DatasetValueRetriever
            Try

                getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)
                getDatasetValues.GetEventNumData(DataElementNum.ProbeSetting, ProbeSetting)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentTransformerRatio, CurrentTransformer)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorA, CurrentScaleFactorA)
                getDatasetValues.GetEventNumData(DataElementNum.CarrierFrequency, SampFreq)
                getDatasetValues.GetEventNumData(DataElementNum.CarrierSamplingRate, SampNum)
                getDatasetValues.GetEventNumData(DataElementNum.EventInformation, CarrierFreq)
                getDatasetValues.GetEventNumData(DataElementNum.UserEnteredOperatingSpeed, NPOperatingSpeed)

                Dim Bars As Single
                getDatasetValues.GetEventNumData(DataElementNum.RotorBarCount, Bars)
            Catch ex As Exception
                Throw
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Loads speed, load variation, maximum load variation, percent full-load current,
        ''' operating speed and phase-1 RMS current from the same DataSet. Failures propagate, so
        ''' the result is True or an exception.
        ''' </summary>
        Public Function GetScalarData(ByRef atd As ActiveTestData) As Boolean
            Dim getDatasetValues As DatasetValueRetriever
            Try
                getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)
                ' Speed is assigned through its setter, so a value at or below zero sets
                ' Speed_lc_status to 1. The next line then writes the stored status of the speed,
                ' and that value is the one that remains.
                getDatasetValues.GetScalarNumData(DataElementNum.SystemSpeed, Speed)
                getDatasetValues.GetScalarNumDataLCStatus(DataElementNum.SystemSpeed, Speed_lc_status)
                getDatasetValues.GetScalarNumData(DataElementNum.LoadVar, LoadVar)
                getDatasetValues.GetScalarNumData(DataElementNum.MaxLoadVar, MaxLoadVar)
                getDatasetValues.GetScalarNumData(DataElementNum.PercentFLC, PctFLA)
                getDatasetValues.GetScalarNumData(DataElementNum.UserEnteredOperatingSpeed, NPOperatingSpeed)
                getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentT1, CurrentRMS_1)
            Catch ex As Exception
                Throw
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Spectrum state for demodulation: plot and speed mode, recalculation flags, alarm and
        ''' peak DataSets, and derived speeds. Everything keeps its type default except the two
        ''' modes set in the constructor.
        ''' </summary>
        Public Class clsDemodSpectrum
            Inherits ResultsBaseClass

            ''' <summary>
            ''' This field is to check whether a form was open before.
            ''' </summary>
            Private _loadedOnceBefore As Boolean


            ''' <summary>
            ''' Wraps _loadedOnceBefore, which starts False; no member of this class sets it.
            ''' </summary>
            Property LoadedOnceBefore As Boolean
                Get
                    Return _loadedOnceBefore
                End Get
                Set(value As Boolean)
                    _loadedOnceBefore = value
                End Set
            End Property

            Public Sub New()
                MyBase.New("01", 1, 0)
                ' LinearPlot and SpeedMode_Hz are Short values of 1 narrowed into Byte properties,
                ' so PlotMode and Speed_CurrentMode both start at 1.
                PlotMode = LinearPlot
                Speed_CurrentMode = SpeedMode_Hz
            End Sub


            Public Property bPercentFLADetectsNPChange As Boolean
            Public Property bReCalcPeaks As Boolean
            Public Property bNPSpeedChanged As Boolean

            Public Property bPercentFLAAbove150 As Boolean

            Public Property PlotMode As Byte
            Public Property Speed_CurrentMode As Byte
            Public Property PolePassSpeed As Single

            Public Property MechanicalSpeed As Single
            Public Property ReflectedSpeed As Single


            Public Property SpaAlarm As DataSet

            Public Property SpaAlarmDef As DataSet


            Public Property SpaPeak As DataSet

            Public Property SpaPeakDef As DataSet

            Public Property CalcDemodfreq As Single

            Public Property calcPolePassFreq As Single


            Public Property SyncSpeed As Single

            Public Property ModifiedSpeed As Single


            Public Property fpSpeed As Single
            Public Property spSpeedFq As Single
            Public Property fpSpeedFq As Single
            Public Property spSpeedPk As Single
            Public Property fpSpeedPk As Single
            ''' <summary>
            ''' A second name for dsChartXML: reading or writing either one sees the same DataSet.
            ''' </summary>
            Public Property dsChart As DataSet
                Get
                    Return dsChartXML
                End Get
                Set(value As DataSet)
                    dsChartXML = value
                End Set
            End Property

            ''' <summary>
            ''' Fixed codes exposed as read-only instance properties: LinearPlot 1 and dBPlot 2 for
            ''' PlotMode, SpeedMode_Hz 1 and SpeedMode_RMS 2 for Speed_CurrentMode. Both pairs use 1
            ''' and 2, so a stored mode value only makes sense next to the property it came from.
            ''' </summary>
            Public ReadOnly Property LinearPlot As Short
                Get
                    Return CShort(1)
                End Get
            End Property

            Public ReadOnly Property dBPlot As Short
                Get
                    Return CShort(2)
                End Get
            End Property

            Public ReadOnly Property SpeedMode_Hz As Short
                Get
                    Return CShort(1)
                End Get
            End Property

            Public ReadOnly Property SpeedMode_RMS As Short
                Get
                    Return CShort(2)
                End Get
            End Property

            Public Property fpSpeedPkRaw As Double
            Public Property spSpeedPkRaw As Double
        End Class

        Public Class clsDemodTimeDomain
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("02", 0, 0)
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Holds power-quality settings and results, with eight result holders built eagerly.
    ''' GetEventNumData fills this object's settings. GetScalarData writes most results into
    ''' atd.com.vType, a few into Me, and two through atd.power.
    ''' </summary>
    Public Class clsPower
        ''' <summary>
        ''' Seven singles, indices 0 to 6; ChannelAverages returns and replaces this array by
        ''' reference.
        ''' </summary>
        Private _channelAverages(6) As Single
        Public Property Phasor As clsPowerPhasor = New clsPowerPhasor
        Public Property Instant As clsPowerInstant = New clsPowerInstant
        Public Property Pw_FFT As clsPowerFFT = New clsPowerFFT
        Public Property pw_Harm As clsPowerHarmonics = New clsPowerHarmonics
        Public Property TD As clsPowerTD = New clsPowerTD
        Public Property vc_FFT As clsVCFFT = New clsVCFFT
        Public Property vc_Harm As clsVCHarmonics = New clsVCHarmonics
        Public Property Results As clsPowerResults = New clsPowerResults
        Public Property BelmemexTechTypeId As Integer = 0
        Public Property SampFreq As Single
        Public Property SampNum As Long
        Public Property SampFreqFactor As Single
        Public Property CarrierFreq As Single
        Public Property PotentialTransformer As Single
        Public Property PhaseConfiguration As Integer
        Public Property PhaseAngle As Integer
        Public Property MissingCurrents As Integer
        Public Property CurrentScaleFactorA As Double
        Public Property CurrentScaleFactorB As Double
        Public Property CurrentScaleFactorC As Double

        Public Property VoltageScaleFactorA As Double
        Public Property VoltageScaleFactorB As Double
        Public Property VoltageScaleFactorC As Double

        Public Property Current_OffSet As Single = 0.0 ' set a defualt value
        Public Property Voltage_OffSet As Single = 0.0
        Public Property CurrentTransformer As Single
        Public Property PhaseRotationSeq As Integer
        Public Property ProbeSetting As Integer


#Region " below is not stored in the Database "

        Public Property PercentFullLoadHP As Single

        Public Property PercentFullLoadAmp As Single

        Public Property EstimatedSpeed As Single

        Public Property EstimatedTorque As Single

        Public Property DifferentialCurrent As Single

        Public Property RawData As Array

        Public Property JCCRawData As Array

        Public Property m_AdjustedRawData As Array
#End Region

        Public Property ChannelAverages As Single()
            Get
                Return _channelAverages
            End Get
            Set(value As Single())
                _channelAverages = value
            End Set
        End Property

        ''' <summary>
        ''' Loads event settings, both offsets included, into this object's own properties; like the
        ''' other loaders it returns True or throws.
        ''' </summary>
        Public Function GetEventNumData(ByRef atd As ActiveTestData) As Boolean


            Try
                Dim getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)

                getDatasetValues.GetEventNumData(DataElementNum.PotentialTransformerRatio, PotentialTransformer)
                getDatasetValues.GetEventNumData(DataElementNum.PhaseConfiguration, PhaseConfiguration)
                getDatasetValues.GetEventNumData(DataElementNum.StartRotationAngle, PhaseAngle)
                getDatasetValues.GetEventNumData(DataElementNum.MissingCurrents, MissingCurrents)
                getDatasetValues.GetEventNumData(DataElementNum.VoltageScaleFactorA, VoltageScaleFactorA)
                getDatasetValues.GetEventNumData(DataElementNum.VoltageScaleFactorB, VoltageScaleFactorB)
                getDatasetValues.GetEventNumData(DataElementNum.VoltageScaleFactorC, VoltageScaleFactorC)
                getDatasetValues.GetEventNumData(DataElementNum.ProbeSetting, ProbeSetting)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentTransformerRatio, CurrentTransformer)
                getDatasetValues.GetEventNumData(DataElementNum.CarrierFrequency, SampFreq)
                getDatasetValues.GetEventNumData(DataElementNum.CarrierSamplingRate, SampNum)
                getDatasetValues.GetEventNumData(DataElementNum.EventInformation, CarrierFreq)
                getDatasetValues.GetEventNumData(DataElementNum.PhaseRotationSequence, PhaseRotationSeq)

                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorA, CurrentScaleFactorA)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorB, CurrentScaleFactorB)
                getDatasetValues.GetEventNumData(DataElementNum.CurrentScaleFactorC, CurrentScaleFactorC)

                'Offsets for HVM
                getDatasetValues.GetEventNumData(DataElementNum.CurrentOffset, Current_OffSet)

                getDatasetValues.GetEventNumData(DataElementNum.VoltageOffset, Voltage_OffSet)

            Catch ex As Exception
                Throw
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Resets vType.ResultsArray and records the technology type from the first scalar row,
        ''' then loads voltage, current, power, impedance and sequence values. Most go into vType
        ''' members. PercentFullLoadHP, EstimatedSpeed, EstimatedTorque and PercentFullLoadAmp go to
        ''' Me, and DifferentialCurrent and BelmemexTechTypeId go to atd.power.
        ''' </summary>
        Public Function GetScalarData(ByRef atd As ActiveTestData) As Boolean

            Dim dr() As DataRow
            Try
                With atd.com.vType

                    .ResultsArray = New Double(150) {}

                    ' Select with an empty filter returns every row, and only the first is used.
                    ' With no rows or a DBNull value, BelmemexTechTypeId keeps its previous value.
                    dr = atd.com.m_TestDataDataSet.Tables("q_belmemex_test_scalar_data").Select("")

                    If dr.Length > 0 Then
                        If dr(0)("belmemex_tech_type_id") IsNot DBNull.Value Then
                            ' Written through atd.power, so it updates the instance stored in the
                            ' ActiveTestData even if the method runs on another clsPower; the
                            ' value is converted implicitly to Integer.
                            atd.power.BelmemexTechTypeId = dr(0)("belmemex_tech_type_id")
                        End If
                    End If

                    Dim getDatasetValues = New DatasetValueRetriever(atd.com.m_TestDataDataSet)

                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_FundRMS1, .VoltLtLFundRMS1_0)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_FundRMS2, .VoltLtLFundRMS2_4)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_FundRMS3, .VoltLtLFundRMS3_8)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_FundRMSAvg, .VoltLtLFundRMSavg_12)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_FundRMSImbalance, .VoltLtLFundRMSImbal_13)
                    getDatasetValues.GetScalarNumData(DataElementNum.VoltageUnbalanceDeratingFactor, .VoltUnbalDeratFact_15)

                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_Crest1, .VoltLtLCrest1_2)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_Crest2, .VoltLtLCrest2_6)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_Crest3, .VoltLtLCrest3_10)

                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_THD1, .VoltLtLTHD1_3)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_THD2, .VoltLtLTHD2_7)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_THD3, .VoltLtLTHD3_11)

                    getDatasetValues.GetScalarNumData(DataElementNum.HarmonicVoltageFactor, .HarmonicVoltageFactor_14)
                    getDatasetValues.GetScalarNumData(DataElementNum.HarmonicDeratingFactor, .HarmonicDeratingFactor_16)

                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_FundRMS1, .VoltLtNFundRMS1_17)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_FundRMS2, .VoltLtNFundRMS2_21)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_FundRMS3, .VoltLtNFundRMS3_25)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_FundRMSAvg, .VoltLtNFundRMSavg_29)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_FundRMSImbalance, .VoltLtNFundRMSImbal_30)

                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_Crest1, .VoltLtNCrest1_19)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_Crest2, .VoltLtNCrest2_23)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_Crest3, .VoltLtNCrest3_27)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_THD1, .VoltLtNTHD1_20)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_THD2, .VoltLtNTHD2_24)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_THD3, .VoltLtNTHD3_28)

                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentFund1, .CurrentFundRMS1_31)
                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentFund2, .CurrentFundRMS2_35)
                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentFund3, .CurrentFundRMS3_39)
                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentFundAvg, .CurrentFundRMSavg_43)
                    ' CurrentFundRMSImbal_47 is filled from RMSModifiedCurrentImbalance, the same
                    ' element that clsEccentricity and clsRotorEvaluation use for their imbalance
                    ' values.
                    getDatasetValues.GetScalarNumData(DataElementNum.RMSModifiedCurrentImbalance, .CurrentFundRMSImbal_47)

                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentCrest1, .CurrentCrest1_33)
                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentCrest2, .CurrentCrest2_37)
                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentCrest3, .CurrentCrest3_41)

                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentTHD1, .CurrentTHD1_34)
                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentTHD2, .CurrentTHD2_38)
                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentTHD3, .CurrentTHD3_42)

                    getDatasetValues.GetScalarNumData(DataElementNum.KW_Phase1, .KW_Phase1_57)
                    getDatasetValues.GetScalarNumData(DataElementNum.KW_Phase2, .KW_Phase2_61)
                    getDatasetValues.GetScalarNumData(DataElementNum.KW_Phase3, .KW_Phase3_65)
                    getDatasetValues.GetScalarNumData(DataElementNum.Total_kW, .KW_PhaseTotal_69)


                    getDatasetValues.GetScalarNumData(DataElementNum.KVAR_Phase1, .KVAR_Phase1_58)
                    getDatasetValues.GetScalarNumData(DataElementNum.KVAR_Phase2, .KVAR_Phase2_62)
                    getDatasetValues.GetScalarNumData(DataElementNum.KVAR_Phase3, .KVAR_Phase3_66)
                    getDatasetValues.GetScalarNumData(DataElementNum.Total_kvar, .KVAR_PhaseTotal_70)

                    getDatasetValues.GetScalarNumData(DataElementNum.KVA_Phase1, .KVA_Phase1_59)
                    getDatasetValues.GetScalarNumData(DataElementNum.KVA_Phase2, .KVA_Phase2_63)
                    getDatasetValues.GetScalarNumData(DataElementNum.KVA_Phase3, .KVA_Phase3_67)
                    getDatasetValues.GetScalarNumData(DataElementNum.Total_kVA, .KVA_PhaseTotal_71)

                    getDatasetValues.GetScalarNumData(DataElementNum.PowerFactor1, .PF_Phase1_60)
                    getDatasetValues.GetScalarNumData(DataElementNum.PowerFactor2, .PF_Phase2_64)
                    getDatasetValues.GetScalarNumData(DataElementNum.PowerFactor3, .PF_Phase3_68)
                    getDatasetValues.GetScalarNumData(DataElementNum.AvgPowerFactor, .PF_PhaseAverage_72)

                    getDatasetValues.GetScalarNumData(DataElementNum.ApproxEfficiency, .ApproxEfficiency_77)
                    getDatasetValues.GetScalarNumData(DataElementNum.OutputHP, .OutputHP_78)
                    getDatasetValues.GetScalarNumData(DataElementNum.PercentLoadFromHP, PercentFullLoadHP)
                    getDatasetValues.GetScalarNumData(DataElementNum.EstimatedSpeed, EstimatedSpeed)
                    getDatasetValues.GetScalarNumData(DataElementNum.EstimatedTorque, EstimatedTorque)

                    getDatasetValues.GetScalarNumData(DataElementNum.AvgImpedanceImbalance, .ImpedenceImbalance_101)
                    getDatasetValues.GetScalarNumData(DataElementNum.Z1_Magnitude, .ImpSelMag_Pos_93)
                    getDatasetValues.GetScalarNumData(DataElementNum.Z2_Magnitude, .ImpSelMag_Neg_97)
                    getDatasetValues.GetScalarNumData(DataElementNum.Z0_Magnitude, .ImpSelMag_Zero_89)
                    getDatasetValues.GetScalarNumData(DataElementNum.Zm1_Magnitude, .ImpMutMag_Pos_95)
                    getDatasetValues.GetScalarNumData(DataElementNum.Zm2_Magnitude, .ImpMutMag_Neg_99)
                    getDatasetValues.GetScalarNumData(DataElementNum.Zm0_Magnitude, .ImpMutMag_Zero_91)

                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_RMSPos, .VoltLtLPos_48)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_RMSNeg, .VoltLtLNeg_49)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoL_RMSZero, .VoltLtLZero_50)

                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_RMSPos, .VoltLtNPos_51)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_RMSNeg, .VoltLtNNeg_52)
                    getDatasetValues.GetScalarNumData(DataElementNum.LtoN_RMSZero, .VoltLtNZero_53)

                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentSymmetricalPositive, .CurrentPos_54)
                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentSymmetricalNegtive, .CurrentNeg_55)
                    getDatasetValues.GetScalarNumData(DataElementNum.CurrentSymmetricalZero, .CurrentZero_56)

                    getDatasetValues.GetScalarNumData(DataElementNum.PercentFLC, PercentFullLoadAmp)

                    getDatasetValues.GetScalarNumData(DataElementNum.NotchFilteredCzero, .currentzero())
                    'Raw Current  sum current

                    getDatasetValues.GetScalarNumData(DataElementNum.RMSUnmodifiedVoltage, atd.com.vType.VoltLtLTotRMS1_1)
                    ' RMSUnmodifiedVoltage fills VoltLtLTotRMS1_1, RMSUnmodifiedCurrent fills
                    ' CurrentTotRMS1_32 and SumCurrent fills CurrentTotRMS2_36; clsPowerTD reads
                    ' these same members back. Inside the With block, atd.com.vType is the same
                    ' object as the leading dot.
                    getDatasetValues.GetScalarNumData(DataElementNum.RMSUnmodifiedCurrent, atd.com.vType.CurrentTotRMS1_32)

                    getDatasetValues.GetScalarNumData(DataElementNum.SumCurrent, atd.com.vType.CurrentTotRMS2_36)
                    getDatasetValues.GetScalarNumData(DataElementNum.DifferentialCurrent, atd.power.DifferentialCurrent)

                End With
            Catch ex As Exception
                Throw
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Phasor holder; DisplayData wraps a plain field with no conversion.
        ''' </summary>
        Public Class clsPowerPhasor
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("16", 0, 0)
            End Sub

            Private _displayData As Array

            Public Property DisplayData As Array
                Get
                    Return _displayData
                End Get
                Set(value As Array)
                    _displayData = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Instant, harmonics and results holders add no members of their own and differ only in
        ''' the arguments they pass to ResultsBaseClass.
        ''' </summary>
        Public Class clsPowerInstant
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("15", 0, 2)
            End Sub
        End Class

        ''' <summary>
        ''' FFT holder whose m_xPointData has a two-dimensional Double backing, so assignments are
        ''' converted to Double(,) as in clsEccentricity.
        ''' </summary>
        Public Class clsPowerFFT
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("04", 1, 0)
            End Sub

            Private _xPointData_Val As Double(,)

            Public Property m_xPointData As Array
                Get
                    Return _xPointData_Val
                End Get
                Set(value As Array)
                    _xPointData_Val = value
                End Set
            End Property
        End Class

        Public Class clsPowerHarmonics
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("05", 0, 0)
            End Sub
        End Class

        Public Class clsPowerTD
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("01", 0, 0)
            End Sub

            ''' <summary>
            ''' Indexed properties that each read one member from the object passed in. The
            ''' parameter is Object, so the access is late-bound and a missing member fails only at
            ''' run time. As the Default property, td(vType) returns CurrentTotRMS1_32.
            ''' </summary>
            Default Public ReadOnly Property m_CurrentTotRMS1(ByVal vtype As Object) As Double
                Get
                    Return vtype.CurrentTotRMS1_32
                End Get
            End Property

            ReadOnly Property m_CurrentTotRMS2(ByVal vtype As Object) As Double
                Get
                    Return vtype.CurrentTotRMS2_36
                End Get
            End Property

            ReadOnly Property m_CurrentTotRMS3(ByVal vtype As Object) As Double
                Get
                    Return vtype.CurrentTotRMS3_40
                End Get
            End Property

            ReadOnly Property m_VoltLtNTotRMS1(ByVal vtype As Object) As Double
                Get
                    Return vtype.VoltLtNTotRMS1_18
                End Get
            End Property

            ReadOnly Property m_VoltLtNTotRMS2(ByVal vtype As Object) As Double
                Get
                    Return vtype.VoltLtNTotRMS2_22
                End Get
            End Property

            ReadOnly Property m_VoltLtNTotRMS3(ByVal vtype As Object) As Double
                Get
                    Return vtype.VoltLtNTotRMS3_26
                End Get
            End Property

            ReadOnly Property m_VoltLtLTotRMS1(ByVal vtype As Object) As Double
                Get
                    Return vtype.VoltLtLTotRMS1_1
                End Get
            End Property

            ReadOnly Property m_VoltLtLTotRMS2(ByVal vtype As Object) As Double
                Get
                    Return vtype.VoltLtLTotRMS2_5
                End Get
            End Property

            ReadOnly Property m_VoltLtLTotRMS3(ByVal vtype As Object) As Double
                Get
                    Return vtype.VoltLtLTotRMS3_9
                End Get
            End Property

        End Class

        Public Class clsVCFFT
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("02", 1, 2)
            End Sub

            Private _xPointData_Val As Double(,)

            Public Property m_xPointData As Array
                Get
                    Return _xPointData_Val
                End Get
                Set(value As Array)
                    _xPointData_Val = value
                End Set
            End Property
        End Class

        Public Class clsVCHarmonics
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("03", 0, 2)
            End Sub
        End Class

        Public Class clsPowerResults
            Inherits ResultsBaseClass

            Public Sub New()
                MyBase.New("14", 0, 0)
            End Sub
        End Class
    End Class
End Class
End Namespace
