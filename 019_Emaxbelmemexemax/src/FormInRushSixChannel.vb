' Holds the member state of a six-channel inrush form, which inherits ClsFormControlUtil and
' implements ISaveTestData. It keeps calculation, graph and chart-data helper objects, save-range
' bounds, cursor selection, menu items and previous axis values. Most controls come in parallel
' sets, one set for the RMS chart and one for the raw chart, each with its own chart, scroll bar,
' scale combo, legend and vertical cursor series. Per-phase check boxes and On/Off button pairs
' are repeated for each set.
Imports Emax.belmemex.emax.calculations
Imports Emax.BelmemexClassLibrary
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports C1.Win.C1Chart
Imports ZenroLinVB
Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json
Imports System.ComponentModel

Partial Public Class FormInRushSixChannel
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region "Members"
    ''' <summary>
    ''' Public, so code outside this class can read or set it, not only the form itself.
    ''' </summary>
    Public isFormInitialize As Boolean
    Dim _refs As ReferenceObjects
    ''' <summary>
    ''' These three fields are typed As Object, so any member call on them is late-bound and
    ''' resolved at run time. A misspelled or missing member fails only when that line runs, not at
    ''' compile time.
    ''' </summary>
    Dim _pdo As Object
    Dim _charting As Object
    Dim _report As Object
    Dim inrushCalcs As calculations.InRush
    Dim _inrushGraphs As InRushGraphs

    ''' <summary>
    ''' Both fields share one helper type but are separate instances, so the RMS data and the
    ''' time-domain data can be held independently of each other.
    ''' </summary>
    Private _rmsHelper As SixChannelInrushChartDataHelper
    Private _timeDomainHelper As SixChannelInrushChartDataHelper

    ''' <summary>
    ''' The save range is kept as a minimum and maximum pair in Single. Single holds about seven
    ''' significant digits, so positions far from zero lose fine resolution.
    ''' </summary>
    Private _minXSaveLocation As Single
    Private _maxXSaveLocation As Single

    Private _cursorName As String
    ''' <summary>
    ''' A 64-bit Long, wider than the Integer index types that many WinForms and charting APIs take,
    ''' so passing it to them needs a narrowing conversion.
    ''' </summary>
    Private _selectedXPoint As Long

#End Region

#Region "Menu"
    Friend assemblyLocation As String
    Friend gridNamePlate As FpSpread
    ''' <summary>
    ''' Each chart has its own cursor series, so moving or removing one does not affect the other.
    ''' </summary>
    Dim _verticalCursor As ChartDataSeries
    Dim _verticalCursorRMS As ChartDataSeries
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private _showPatternsMenu As ToolStripMenuItem
    Private _showMarkersMenu As ToolStripMenuItem
    ''' <summary>
    ''' A Single, whereas HScrollBar.Value is an Integer. Moving a value between the two converts
    ''' it, and fractional parts do not survive the trip into the scroll bar.
    ''' </summary>
    Private _scrollerValueRaw As Single
#End Region

#Region "Declarations"

    ''' <summary>
    ''' With WithEvents, Handles clauses can bind to these controls. Assigning a new object to such
    ''' a field detaches the handlers from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents TabControl As System.Windows.Forms.TabControl

    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage

    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage

    Friend WithEvents pnlNameplate As System.Windows.Forms.Panel

    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label

    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label

    Friend WithEvents chart As C1.Win.C1Chart.C1Chart

    Friend WithEvents scrollBarRaw As System.Windows.Forms.HScrollBar

    Friend WithEvents cboScale As System.Windows.Forms.ComboBox

    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart

    Friend WithEvents mainMenu As MenuStrip

    Friend WithEvents lblTime As System.Windows.Forms.Label

    Friend WithEvents scrollBarRMS As System.Windows.Forms.HScrollBar

    Friend WithEvents cboScaleRMS As System.Windows.Forms.ComboBox

    Friend WithEvents chartRMS As C1.Win.C1Chart.C1Chart

    Friend WithEvents cmdEnd As System.Windows.Forms.Button

    Friend WithEvents grpFunctions As System.Windows.Forms.GroupBox

    Friend WithEvents chkVerticle As System.Windows.Forms.CheckBox

    Friend WithEvents cmdAddTables As System.Windows.Forms.Button

    Friend WithEvents cmdClearLabels As System.Windows.Forms.Button

    Friend WithEvents cmdAddLabels As System.Windows.Forms.Button

    Friend WithEvents cmdAddBoth As System.Windows.Forms.Button

    Friend WithEvents cmdClearBoth As System.Windows.Forms.Button

    Friend WithEvents cmdClearTables As System.Windows.Forms.Button

    Friend WithEvents cboTolerance As System.Windows.Forms.ComboBox

    Friend WithEvents lblTolerance As System.Windows.Forms.Label

    Friend WithEvents cmdFindPeak As System.Windows.Forms.Button

    Friend WithEvents cmdRight As System.Windows.Forms.Button

    Friend WithEvents cmdLeft As System.Windows.Forms.Button

    Friend WithEvents cmdStart As System.Windows.Forms.Button

    Friend WithEvents gridSpectrum As FpSpread
    ''' <summary>
    ''' Each FpSpread grid is paired with a SheetView field for its sheet, so cell access can go
    ''' straight to the sheet.
    ''' </summary>
    Friend WithEvents gridSpectrum_Sheet1 As SheetView
    Friend WithEvents gridDuration As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridDuration_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tboxResolution As System.Windows.Forms.TextBox

    Friend WithEvents Label9 As System.Windows.Forms.Label

    Friend WithEvents gboxSaveRange As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button

    Friend WithEvents Label10 As System.Windows.Forms.Label

    Friend WithEvents cboSaveLength As System.Windows.Forms.ComboBox

    Friend WithEvents chartLegendRMS As C1.Win.C1Chart.C1Chart


    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents comboBoxSelectedChannel As ComboBox
    ''' <summary>
    ''' Six check boxes, one for current and one for voltage on each of three phases. The cboxRaw
    ''' set below mirrors them for the raw chart.
    ''' </summary>
    Friend WithEvents cboxVoltage3 As CheckBox
    Friend WithEvents cboxCurrent3 As CheckBox
    Friend WithEvents cboxVoltage2 As CheckBox
    Friend WithEvents cboxCurrent2 As CheckBox
    Friend WithEvents cboxVoltage1 As CheckBox
    Friend WithEvents cboxCurrent1 As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cboxRawVoltage3 As CheckBox
    Friend WithEvents cboxRawCurrent3 As CheckBox
    Friend WithEvents cboxRawVoltage2 As CheckBox
    Friend WithEvents cboxRawCurrent2 As CheckBox
    Friend WithEvents cboxRawVoltage1 As CheckBox
    Friend WithEvents cboxRawCurrent1 As CheckBox
    Friend WithEvents gboxDev As GroupBox
    Friend WithEvents spreadTimeDomain As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spreadTimeDomain_Sheet1 As FarPoint.Win.Spread.SheetView
    ''' <summary>
    ''' On and Off buttons come in six pairs: one pair per phase, plus phase-to-phase, voltage and
    ''' current. The btnRaw set repeats the same six pairs.
    ''' </summary>
    Friend WithEvents btnTogglePhase3Off As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhase2Off As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhase1Off As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhaseToPhaseOff As System.Windows.Forms.Button
    Friend WithEvents btnToggleVoltageOff As System.Windows.Forms.Button
    Friend WithEvents btnToggleCurrentOff As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhase3On As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhase2On As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhase1On As System.Windows.Forms.Button
    Friend WithEvents btnTogglePhaseToPhaseOn As System.Windows.Forms.Button
    Friend WithEvents btnToggleVoltageOn As System.Windows.Forms.Button
    Friend WithEvents btnToggleCurrentOn As System.Windows.Forms.Button
    Friend WithEvents fraPhase3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The line-to-line boxes follow the cycle 1to2, 2to3, 3to1, so each pair of phases appears
    ''' exactly once across the three phase frames.
    ''' </summary>
    Friend WithEvents cbVoltage3to1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbVoltage3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCurrent3 As System.Windows.Forms.CheckBox
    Friend WithEvents fraPhase2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbVoltage2to3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbVoltage2 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCurrent2 As System.Windows.Forms.CheckBox
    Friend WithEvents fraPhase1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbVoltage1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbCurrent1 As System.Windows.Forms.CheckBox
    Friend WithEvents cbVoltage1to2 As System.Windows.Forms.CheckBox
    Friend WithEvents ImageList2 As ImageList
    ''' <summary>
    ''' ImageList2 is a component rather than a control. In the usual WinForms layout, such
    ''' components are added to an IContainer like this one so they are disposed along with the
    ''' form.
    ''' </summary>
    Private components As IContainer
    Friend WithEvents btnRawTogglePhase3Off As Button
    Friend WithEvents btnRawTogglePhase2Off As Button
    Friend WithEvents btnRawTogglePhase1Off As Button
    Friend WithEvents btnRawTogglePhaseToPhaseOff As Button
    Friend WithEvents btnRawToggleVoltageOff As Button
    Friend WithEvents btnRawToggleCurrentOff As Button
    Friend WithEvents btnRawTogglePhase3On As Button
    Friend WithEvents btnRawTogglePhase2On As Button
    Friend WithEvents btnRawTogglePhase1On As Button
    Friend WithEvents btnRawTogglePhaseToPhaseOn As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cbRawVoltage1 As CheckBox
    Friend WithEvents cbRawCurrent1 As CheckBox
    Friend WithEvents cbRawVoltage1to2 As CheckBox
    Friend WithEvents btnRawToggleVoltageOn As Button
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents cbRawVoltage2to3 As CheckBox
    Friend WithEvents cbRawVoltage2 As CheckBox
    Friend WithEvents cbRawCurrent2 As CheckBox
    Friend WithEvents btnRawToggleCurrentOn As Button
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents cbRawVoltage3to1 As CheckBox
    Friend WithEvents cbRawVoltage3 As CheckBox
    Friend WithEvents cbRawCurrent3 As CheckBox
#End Region

    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    ''' <summary>
    ''' Six Doubles give one major and one minor previous value for each of the X, Y and Y2 axes.
    ''' </summary>
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double
End Class
