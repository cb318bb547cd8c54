' Holds the shared state of a form that derives from ClsFormControlUtil and implements
' IFormStackable and ISaveTestData: calculation, chart and report objects, cursor and scroll
' positions, menu items and grids of checkboxes.
Imports Emax.belmemex.emax.calculations
Imports C1.Win.C1Chart
Imports System.ComponentModel
Imports Emax.Util
Imports ZenroLin.Simplified

Imports ZenroLinVB
Imports C1.Win.C1Report
Imports FarPoint.Win.Spread.CellType
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class SixChannelInRushForm
    Inherits ClsFormControlUtil
    Implements IFormStackable
    Implements ISaveTestData

    ''' <summary>
    ''' Public, so other code can read or set it, and False until something assigns it.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Typed as Object, so any member use needs a cast or late binding.
    ''' </summary>
    Private _pdo As Object            ' as tangible object
    Private _charting As Object              ' charting control 
    Private _report As Object
    Private inrushCalcs As calculations.InRush
    Private _inrushGraphs As InRushGraphs
    Private _rmsHelper As SixChannelInrushChartDataHelper
    Private _timeDomainHelper As SixChannelInrushChartDataHelper
    ''' <summary>
    ''' Single-precision values, 0 until assigned.
    ''' </summary>
    Private _minXSaveLocation As Single
    Private _maxXSaveLocation As Single
    Private _cursorName As String
    Private _selectedXPoint As Long
    Friend assemblyLocation As String
    Dim _verticalCursor As ChartDataSeries      'vertical cursor in seconds
    Dim _verticalCursorRMS As ChartDataSeries   'vertical cursor in CyclesBase
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private _showPatternsMenu As ToolStripMenuItem
    Private _showMarkersMenu As ToolStripMenuItem
    Private _scrollerValueRaw As Single

    ''' <summary>
    ''' Two-dimensional arrays declared without bounds, so each holds Nothing until it is sized or
    ''' assigned.
    ''' </summary>
    Private _channelDisplayArray(,) As CheckBox
    Private _channelDisplayArrayRaw(,) As CheckBox
End Class
