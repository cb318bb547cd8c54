' Declares the fields, controls and constructor for a form that charts an eccentricity spectrum
' next to grids for spectrum values, test data and nameplate data, with menu items named after
' window functions and buttons for labels, tables and peaks. The constructor passes refs to the
' base class, stores the active test data and builds the designer controls. Only after that does
' it attach the chart mouse handlers. It then creates the EccentricityGraphs helper and looks up
' the Charting component, both from the same refs. Dispose releases the designer container before
' the base class cleans up.
Option Strict Off
Option Explicit On


Imports C1.Win.C1Chart
Imports C1.Win.C1Chart.l10n
Imports C1.Win.C1Chart.Localization
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.emax.constants
Imports ZenroLin.Simplified

Imports System.Data.SqlClient
Imports System.Collections.Concurrent

Partial Public Class EccentricitySpectrumForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    Implements IFormStackable
#Region "vars"

    ''' <summary>
    ''' The same ReferenceObjects given to the base constructor; the graph helper and the Charting
    ''' lookup both draw on it.
    ''' </summary>
    Private _refs As ReferenceObjects
    Private _eccenGraphs As EccentricityGraphs
    Friend assemblyLocation As String

    Private _pdoRef As Object
    Private _eccenRef As Global.Emax.belmemex.emax.calculations.Eccen
    Private _chartingRef As Object
    Private _reportRef As Object
    Private _testSelectionRef As Object
    Private _childRef As Object

    Private _dialogInputResult As String
    Private _cursorName As String
    Private _zeroValue As Double
    Private _firstAvailableSeries As Short
    ''' <summary>
    ''' Created along with the form, so it is an empty list rather than Nothing until something
    ''' reassigns it.
    ''' </summary>
    Private _xListHarmonics As List(Of Single) = New List(Of Single)
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    Private _chartZoom As charts.ChartZoom

    Private cLinelegend_I1 As ChartDataSeries
    Private cLinelegend_I2 As ChartDataSeries
    Private cLinelegend_I3 As ChartDataSeries
    Private cLineChart_I1 As ChartDataSeries
    Private cLineChart_I2 As ChartDataSeries
    Private cLineChart_I3 As ChartDataSeries
    Private cLineChart_Alarm As ChartDataSeries
    Private cLineChart_Alert As ChartDataSeries
    Private cLineChart_VLine As ChartDataSeries

    Public WithEvents showGraphMenu As New ContextMenu
    Public WithEvents showChartMessageMenu As New ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem
    Public WithEvents ctxtMenuRemoveMessage As New MenuItem

    Public isFormInitialize As Boolean

    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    Private HarmonicsMenu As ToolStripMenuItem
    Private rawDataButton As ToolStripMenuItem
    Public funcRectangleMenu As ToolStripMenuItem
    Public funcTriangularMenu As ToolStripMenuItem
    Public funcSineMenu As ToolStripMenuItem
    Public funcSineCubedMenu As ToolStripMenuItem
    Public funcSineFourthMenu As ToolStripMenuItem
    Public funcHammingMenu As ToolStripMenuItem
    Public funcHanningMenu As ToolStripMenuItem
    Public funcBlackmanMenu As ToolStripMenuItem
    Public funcBlackmanHarris3aMenu As ToolStripMenuItem
    Public funcBlackmanHarris3bMenu As ToolStripMenuItem
    Public funcBlackmanHarris4aMenu As ToolStripMenuItem
    Public funcBlackmanHarris4bMenu As ToolStripMenuItem
    Public funcGuassianMenu As ToolStripMenuItem
    Public PanelBottom As Panel

    Private menuBar As MenuStrip = New MenuStrip()

    Friend WithEvents gridTestData As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridTestData_Sheet1 As FarPoint.Win.Spread.SheetView

#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Both parameters are ByRef but are only read here. VB requires MyBase.New to be the first
    ''' statement, so refs reaches the base class before this form keeps its own copy.
    ''' </summary>
    Public Sub New(ByRef activeTestData As ActiveTestData, ByRef refs As ReferenceObjects)
        MyBase.New(refs)

        _refs = refs
        Me.atd = activeTestData


        ''This call is required by the Windows Form Designer.
        InitializeComponent()
        ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
        ' These handlers are added after InitializeComponent because chart is created there.
        ' AddHandler on a chart that is still Nothing would throw.
        AddHandler chart.MouseMove, AddressOf chart_MouseMove

        ''Add any initialization after the InitializeComponent() call.

        _eccenGraphs = New EccentricityGraphs(_refs)

        ' GetComponentRef's result is kept as Object, so later calls made through _chartingRef are
        ' late-bound, which Option Strict Off allows.
        _chartingRef = _refs.GetComponentRef("Charting")


    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Contained components are released only on explicit disposal. When disposing is False,
        ' only the base class runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private _gridRMSI1 As Short
    Private _gridRMSI2 As Short
    Private _gridRMSI3 As Short
    Private _gridFLAI1 As Short
    Private _gridFLAI2 As Short
    Private _gridFLAI3 As Short
    Private _gridSpeed As Short
    Private _gridEccFreq As Short

    Private _eccentricityAutoMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Default bounds before anything changes them: 599 to 3501, a span of 2902.
    ''' </summary>
    Private _upperBound As Integer = 3501
    Private _lowerBound As Integer = 599

    ''' <summary>
    ''' ChrW turns each code into a Char constant, so comparisons against these constants are made
    ''' with characters, not Keys enum values.
    ''' </summary>
    Private Const myLeft As Char = ChrW(37)
    Private Const myRight As Char = ChrW(39)
    Private Const myUp As Char = ChrW(38)
    Private Const myDown As Char = ChrW(40)

    ''' <summary>
    ''' Tag text is kept in constants so that code setting a tag and code matching it share one
    ''' spelling.
    ''' </summary>
    Private Const HARMONICS_TAG As String = "HARMONICS"
    Private Const ECCEN_PEAKS_TAG As String = "ECCEN_PEAKS"

    Friend WithEvents gridSpectrum As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridSpectrum_Sheet1 As FarPoint.Win.Spread.SheetView

    Friend WithEvents grpFunctions As GroupBox
    Friend WithEvents cmdAddTables As Button
    Friend WithEvents cmdClearLabels As Button
    Friend WithEvents cmdAddLabels As Button
    Friend WithEvents cmdAddBoth As Button
    Friend WithEvents cmdClearBoth As Button
    Friend WithEvents cmdClearTables As Button
    Friend WithEvents cmdFindPeak As Button
    Friend WithEvents cboTolerance As ComboBox
    Friend WithEvents lblTolerance As System.Windows.Forms.Label
    Friend WithEvents cmdRight As Button
    Friend WithEvents cmdLeft As Button

#End Region

End Class
