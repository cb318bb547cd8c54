' Declares the instance state of a partial form class that derives from ClsFormControlUtil and
' implements ISaveTestData. This includes chart data series, menus, FarPoint spreadsheet grids,
' panels, buttons and option controls. It also keeps Short column indexes, a speed multiplier and
' previous axis spacing values for the life of each instance. WithEvents fields let methods
' declared with Handles receive these controls' events.
Imports C1.Win.C1Chart
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.charts
Imports Newtonsoft.Json
Imports Belmemex
Imports System.Drawing.Drawing2D

Partial Public Class FormDemodSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Reference-type fields such as this one are Nothing until assigned.
    ''' </summary>
    Private _refs As ReferenceObjects
    Private _demodGraphs As DemodGraphs
    Friend assemblyLocation As String
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Public and False by default, so outside code can read or change it.
    ''' </summary>
    Public isFormInitialize As Boolean
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private _reCalcMenu As ToolStripMenuItem
    Private _reCalcOriginalMenu As ToolStripMenuItem
    ''' <summary>
    ''' Built by As New when the instance is created, so it exists before any other code runs.
    ''' </summary>
    Private _menuBar As New MenuStrip
    ''' <summary>
    ''' Typed as Object, so any instance fits, but its members need a cast or late binding.
    ''' </summary>
    Private _chartingObj, _reportObj As Object
    Private _demodCalculations As Demod
    Private _chartLineChart_Spectrum, _chartLineChart_VLine, _chartLineChart_HLine As ChartDataSeries

    Private _gridAlarmsSelectedCol As Short
    ''' <summary>
    ''' Starts at 1, not 0, so multiplying by it leaves a value unchanged until it is reassigned.
    ''' </summary>
    Private _speedmultiplier As Short = 1
    ''' <summary>
    ''' Each _gr field starts at 0, so before assignment it holds the same value as a real zero.
    ''' </summary>
    Private _grNum_Poles As Short
    Private _grFLA As Short
    Private _grLoadVar As Short
    Private _grMaxVar As Short
    Private _grSpeed As Short
    Private _grHCursorAmp As Short
    Private _grVCursorHZ As Short
    Private _grVCursorRPM As Short
    Private _grAmpAtVCursor As Short
    Private _grPolePass As Short
    Private _grMechanical As Short
    Private _grReflected As Short
    Private _selected_range As Integer
    Private _speedJustUpdated As Boolean
    Private _chartZoom As ChartZoom
    Private _bandAlarms As BandAlarms
    Private _demodCharts As DemodCharts
    Private _ampSelected As AmplitudeType
    ''' <summary>
    ''' Because of WithEvents, assigning a new object detaches Handles methods from the old one and
    ''' attaches them to the new one.
    ''' </summary>
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Public WithEvents PanelTop As Panel
    Public WithEvents PanelRight As Panel
    Public WithEvents PanelBottom As Panel
    Public WithEvents showGraphMenu As ContextMenu
    ''' <summary>
    ''' As New creates this item with the form, so its Handles methods are wired immediately.
    ''' </summary>
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem
    Friend WithEvents GridAlarms As FarPoint.Win.Spread.FpSpread
    Friend WithEvents GridAlarms_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents GridCursor As FarPoint.Win.Spread.FpSpread
    Friend WithEvents GridCursor_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ConditionCodeControl1 As healthLevelControl

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents chkVertical As CheckBox
    Friend WithEvents chkHorizontal As CheckBox
    Friend WithEvents cboTol As ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdSnaper As Button
    Friend WithEvents cboYmove As ComboBox
    Friend WithEvents cmdRight As Button
    Friend WithEvents cmdDown As Button
    Friend WithEvents cmdLeft As Button
    Friend WithEvents cmdUp As Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents optDB As RadioButton
    Friend WithEvents optLinear As RadioButton
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents CboScale As ComboBox
    Friend WithEvents Splitter1 As Splitter
    Friend WithEvents ScrollHChart As HScrollBar
    Friend WithEvents PanelMiddle As Panel
    Friend WithEvents PanelChart As Panel
    Friend WithEvents PanelSelectGraph As Panel
    Friend WithEvents PanelNamePlate As Panel
    Friend WithEvents PanelCursorGrid As Panel
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents PanelGridAlarms As Panel
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents cmdDeleteBand As Button
    Friend WithEvents cmdEditBand As Button
    Friend WithEvents cmdAddband As Button

    Private LastWindowState As FormWindowState
    ''' <summary>
    ''' These Doubles start at 0 and keep their last stored value between calls.
    ''' </summary>
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double
End Class
