' Partial declaration of a form's shared state; it holds fields only, and the methods that use
' them live in other parts of the class. It keeps chart series and spreadsheet rows per signal,
' from I1–I3 and V1–V3 to V12, V23 and V13, plus menu items, panels, plot-mode codes and the
' previous major and minor unit values of the X, Y and Y2 axes.
Imports Emax.belmemex.emax.common
Imports Emax.belmemex.emax.charting
Imports Emax.belmemex.emax.calculations

Imports System.Math
Imports System.Data.OleDb
Imports C1.Win.C1Chart.Interaction
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Windows.Forms
Imports C1.Win.C1Chart
Imports C1.Win.C1Chart.Label
Imports FarPoint.Win
Imports C1.Win.C1Report
Imports C1.Win
Imports ZenroLin
Imports Util
Imports ZenroLinVB
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FormVCFFT
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Having no initializer, it starts as False when the form is created.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _refs As ReferenceObjects
    Private _powerGraphs As PowerGraphs
    ''' <summary>
    ''' Typed as Object, so every member access through it and the next three fields is late-bound
    ''' and checked only at run time.
    ''' </summary>
    Private Pdo As Object
    Private _chartingRef As Object
    Private Report As Object
    Private TestSelection As Object
    ''' <summary>
    ''' The Global prefix makes the name resolve from the root namespace, so a closer type or
    ''' namespace called Power or Emax cannot capture it.
    ''' </summary>
    Private power As Global.Emax.belmemex.emax.calculations.Power
    Private CursorName As String
    Private DialogInputResult As String
    ''' <summary>
    ''' Starts at 0, as firstAvailableSeries below does.
    ''' </summary>
    Private selectedPoint As Long
    Private firstAvailableSeries As Short
    Friend assemblyLocation As String
    Friend gridNamePlate As FpSpread
    Private cLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_I2 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_I3 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V1 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V2 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V3 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V12 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V23 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V13 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_VLine As C1.Win.C1Chart.ChartDataSeries
    Private cRow_I1 As FarPoint.Win.Spread.Row
    Private cRow_I2 As FarPoint.Win.Spread.Row
    Private cRow_I3 As FarPoint.Win.Spread.Row
    Private cRow_V1 As FarPoint.Win.Spread.Row
    Private cRow_V2 As FarPoint.Win.Spread.Row
    Private cRow_V3 As FarPoint.Win.Spread.Row
    Private cRow_V12 As FarPoint.Win.Spread.Row
    Private cRow_V23 As FarPoint.Win.Spread.Row
    Private cRow_V13 As FarPoint.Win.Spread.Row
    Private PlotMode As Integer
    ''' <summary>
    ''' PlotMode is an Integer, so either Short code widens into it with no conversion.
    ''' </summary>
    Private Const LinearPlot As Short = 1
    Private Const dBPlot As Short = 2

    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    Private HarmonicsMenu As ToolStripMenuItem
    Private rawDataButton As ToolStripMenuItem
    ''' <summary>
    ''' With WithEvents, Handles clauses elsewhere in the class attach to whatever object the field
    ''' holds; assigning a new object moves those handlers to it.
    ''' </summary>
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Public WithEvents PanelTop As System.Windows.Forms.Panel
    Public WithEvents PanelRight As System.Windows.Forms.Panel
    Public WithEvents PanelBottom As System.Windows.Forms.Panel
    Public WithEvents showGraphMenu As ContextMenu
    ''' <summary>
    ''' As New creates the MenuItem while the form is being constructed, so the field holds an
    ''' object even before any designer setup code runs.
    ''' </summary>
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Friend WithEvents GridCursor As FpSpread
    Friend WithEvents GridCursor_Sheet1 As SheetView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    Public WithEvents ctxtMenuShowAll As New MenuItem

    ''' <summary> Windows Forms Designer requires this line, do not remove or move</summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These six fields keep the earlier unit values of the X, Y and Y2 axes, one major and one
    ''' minor value for each.
    ''' </summary>
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double
End Class
