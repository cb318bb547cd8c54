' Declares the state and construction of a form that pairs a chart with spread grids for test data
' and spectrum values, plus window-function, view and save menus and chart context menus. The
' constructor hands the shared ReferenceObjects to the base ClsFormControlUtil, keeps its own
' copy, runs the designer setup, attaches the chart mouse handlers, and then builds an
' EccentricityGraphs helper and the "Charting" component reference from that same object. Dispose
' releases the designer container before the base class disposes the form.
#Region "Imports"

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Emax.belmemex.emax.charts
Imports FarPoint.Win
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Newtonsoft.Json
Imports System.Security.Principal
Imports Emax.belmemex.emax.calculations

#End Region ' Imports

Partial Public Class FormEccenSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    Friend assemblyLocation As String
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

#Region "Private Data Members"

    ''' <summary>
    ''' Starts as False, the Boolean default, until code elsewhere sets it.
    ''' </summary>
    Public isFormInitialize As Boolean

#Region "Test  and Alarms"

    Public SaveTestDataMenu As System.Windows.Forms.ToolStripMenuItem
    Public SaveChangedDataMenu As System.Windows.Forms.ToolStripMenuItem

#End Region

#Region "Filter Selection"

    Public funcRectangleMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcTriangularMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcSineMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcSineCubedMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcSineFourthMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcHammingMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcHanningMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcBlackmanMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcBlackmanHarris3aMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcBlackmanHarris3bMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcBlackmanHarris4aMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcBlackmanHarris4bMenu As System.Windows.Forms.ToolStripMenuItem

    Public funcGuassianMenu As System.Windows.Forms.ToolStripMenuItem

#End Region ' Window Function  Menu

#End Region ' Private Data Members

    Public PanelTop As System.Windows.Forms.Panel
    Public PanelRight As System.Windows.Forms.Panel
    Public PanelBottom As System.Windows.Forms.Panel

#Region "Context Menu for Graph "
    ''' <summary>
    ''' These menus are created at declaration, so they exist before the constructor body runs;
    ''' WithEvents lets Handles clauses bind to their events.
    ''' </summary>
    Public WithEvents showGraphMenu As New ContextMenu
    Public WithEvents showChartMessageMenu As New ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem

    Public WithEvents ctxtMenuRemoveMessage As New MenuItem
    Private gr_RMS_I1 As Short

    Private gr_RMS_I2 As Short
    Private gr_RMS_I3 As Short

    Private gr_FLA_I1 As Short
    Private gr_FLA_I2 As Short
    Private gr_FLA_I3 As Short
    Private gr_Speed As Short
    Private gr_EccFreq As Short

    Private _eccentricityAutoMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' These bounds are set at declaration, so they hold their starting values before any other
    ''' code reads them.
    ''' </summary>
    Private _upperBound As Integer = 3501
    Private _lowerBound As Integer = 599

    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents gridTestData As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridTestData_Sheet1 As FarPoint.Win.Spread.SheetView

    Friend WithEvents gridSpectrum As FarPoint.Win.Spread.FpSpread

    Friend WithEvents gridSpectrum_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    Private _refs As ReferenceObjects
    Private _eccenGraphs As EccentricityGraphs

    Private _pdoObj As Object
    Private _eccenObj As Eccen
    Private _chartingRef As Object
    Private _reportRef As Object
    Private _testSelectionRef As Object
    Private _childObj As Object
    Private _dialogInputResult As String

    'these variables are used to hold the cursors current name
    Private _cursorName As String
    Private _zeroValue As Double
    Private _firstAvailableSeries As Short
    Private _chartZoom As ChartZoom

    ''' <summary>
    ''' Created at declaration, so the list starts empty rather than Nothing.
    ''' </summary>
    Private _xListHarmonics As New List(Of Single)

    Dim cLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_I2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_I3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_I1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_I2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_I3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_Alarm As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_Alert As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_VLine As C1.Win.C1Chart.ChartDataSeries

#End Region

    Private ShowPatternsMenu As System.Windows.Forms.ToolStripMenuItem
    Private ShowMarkersMenu As System.Windows.Forms.ToolStripMenuItem

    Private HarmonicsMenu As System.Windows.Forms.ToolStripMenuItem
    Private rawDataButton As System.Windows.Forms.ToolStripMenuItem
    Private menuBar As New MenuStrip

    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpFunctions As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAddTables As System.Windows.Forms.Button
    Friend WithEvents cmdClearLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearTables As System.Windows.Forms.Button

#Region "Constants "

    ''' <summary>
    ''' These characters have codes 37 to 40, the same numbers as the Windows virtual-key codes for
    ''' Left, Up, Right and Down, so a key code cast to Char can be compared with them directly.
    ''' </summary>
    Private Const myLeft As Char = "%"c ' arrow key for cursor A left
    Private Const myRight As Char = "'"c ' arrow key for cursor A right
    Private Const myUp As Char = "&"c ' arrow kek for cursor A up
    Private Const myDown As Char = "("c ' arrow key for cursor A down

    ''' <summary>
    ''' Starts as Minimized rather than the enum default of Normal.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized

    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double

    Private prevY2Major As Double
    Private prevY2Minor As Double


    ''' <summary>
    ''' Tag strings kept as constants so every use compares against the same text.
    ''' </summary>
    Private Const HARMONICS_TAG As String = "HARMONICS"

    Private Const ECCEN_PEAKS_TAG As String = "ECCEN_PEAKS"

#End Region

    ''' <summary>
    ''' The refs argument is ByRef, but only the object it points to is stored and used.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        ' The field is set before the helper and component lookup below, so both read the same
        ' ReferenceObjects the base class received.
        _refs = refs
        InitializeComponent()
        ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
        ' These handlers are attached only after InitializeComponent, so the designer setup has
        ' already run when they are wired.
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        ' Built after the designer setup and handler wiring, and from the stored refs rather than
        ' the parameter.
        _eccenGraphs = New EccentricityGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True; on a finalizer call only
        ' the base disposal runs.
        If disposing Then
            ' The container can be Nothing when the designer added no components, so it is checked
            ' before Dispose.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base Dispose is called in both paths so the form's own handle and controls are
        ' released after the components.
        MyBase.Dispose(disposing)
    End Sub

End Class
