' Declares the state behind a current-spectrum chart form: Win32 message constants, references to
' helper objects, C1Chart data series for three current lines plus alarm, alert and marker lines,
' menu items for window functions, and the form's controls. Because this is a partial class that
' inherits ClsFormControlUtil and implements ISaveTestData, every part of the class shares these
' fields. The only logic here is a set of read-only properties that hand out menu items. Reference
' fields other than the two menu items created with New start as Nothing and must be assigned
' before they are used.
Imports C1.Win.C1Chart
Imports System.ComponentModel
Imports Emax.belmemex.emax.utility
Imports Emax.belmemex.emax.common
Imports Emax.belmemex.emax.charts
Imports Emax.belmemex.emax.calculations
Imports BelmemexTypes.TestTypes
Imports FarPoint.Win.Spread

Imports BelmemexTypes
Imports UnitConverter
Imports System.Windows.Forms
Imports Emax.belmemex.emax.report
Imports Newtonsoft.Json
Imports System.Drawing.Printing
Imports Emax.belmemex.emax.test
Imports ZenroLin

Partial Public Class FormCurrentSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData


#Region "Variables/Constants/References"
#Region "Window Message passing for on the fly"

    Friend assemblyLocation As String

    ''' <summary>
    ''' In Win32, &amp;HA1 (161) is sent for a left click outside the client area, with the hit-test
    ''' code in wParam; comparing that code with HTCLOSE tells a click on the close button apart
    ''' from other clicks on the frame.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1   'Used to detect when the SCW form has been clicked on. 
    Private Const HTCLOSE As Integer = 20 'Constant for clicking the close button.
    ''' <summary>
    ''' &amp;H10 is 16, the standard Win32 code for a close request; it is kept alongside the click
    ''' constants so a close can be raised or recognised in the same message handling.
    ''' </summary>
    Private Const WM_CLOSE As Integer = &H10 'Constant for closing a form.
    Private Const SWIRL_TAG As String = "SWIRL"
    Private Const HARMONICS_TAG As String = "HARMONIC"
    ''' <summary>
    ''' Unlike gridSpectrum and gridTestData, this grid is not declared WithEvents, so no Handles
    ''' clause can attach to it and any event wiring must use AddHandler.
    ''' </summary>
    Friend gridNamePlate As FpSpread

#End Region


    ''' <summary>
    ''' At class level Dim is the same as Private, so this field is as hidden as its neighbours.
    ''' </summary>
    Dim _refs As ReferenceObjects
    Private _rotEvalGraphs As RotorEvaluationGraphs
    ''' <summary>
    ''' These three are typed as Object, so members called on them cannot be checked at compile time
    ''' unless the value is first cast to a concrete type.
    ''' </summary>
    Private _chartingRef As Object
    Private _reportRef As Object
    Private _testSelection As Object
    Private _rotEvalCalculations As RotEval
    Private _inputSpeed As Integer
    Private _atdNPBars As Single


    Private _cursorName As String
    Private _firstAvailableSeries As Short
    Private _selectedPoint As Long

    'Chart Label Dataseries for legends
    Private _chartLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries
    Private _chartLinelegend_I2 As C1.Win.C1Chart.ChartDataSeries
    Private _chartLinelegend_I3 As C1.Win.C1Chart.ChartDataSeries


    'Chart Dataseries
    Private _chartLineChart_I1 As C1.Win.C1Chart.ChartDataSeries
    Private _chartLineChart_I2 As C1.Win.C1Chart.ChartDataSeries
    Private _chartLineChart_I3 As C1.Win.C1Chart.ChartDataSeries
    Private _chartLineChart_Alarm As C1.Win.C1Chart.ChartDataSeries
    Private _chartLineChart_Alert As C1.Win.C1Chart.ChartDataSeries
    Private _chartLineChart_Blue As C1.Win.C1Chart.ChartDataSeries
    Private _chartLineChart_VLine As C1.Win.C1Chart.ChartDataSeries
    Private _showPatternsMenu As ToolStripMenuItem
    Private _showMarkersMenu As ToolStripMenuItem
    Private _selectSpeedMenu As ToolStripMenuItem
    Private _harmonicsMenu As ToolStripMenuItem
    Private _saveTestDataMenu As ToolStripMenuItem
    Private _saveChangedDataMenu As ToolStripMenuItem
    Private _funcRectangleMenu As ToolStripMenuItem
    Private _funcTriangularMenu As ToolStripMenuItem
    Private _funcSineMenu As ToolStripMenuItem
    Private _funcSineCubedMenu As ToolStripMenuItem
    Private _funcSineFourthMenu As ToolStripMenuItem
    Private _funcHammingMenu As ToolStripMenuItem
    Private _funcHanningMenu As ToolStripMenuItem
    Private _funcBlackmanMenu As ToolStripMenuItem
    Private _funcBlackmanHarris3aMenu As ToolStripMenuItem
    Private _funcBlackmanHarris3bMenu As ToolStripMenuItem
    Private _funcBlackmanHarris4aMenu As ToolStripMenuItem
    Private _funcBlackmanHarris4bMenu As ToolStripMenuItem
    Private _funcGuassianMenu As ToolStripMenuItem

    ''' <summary>
    ''' RMS and FLA each keep one Short per current line, in the same I1 to I3 order as the chart
    ''' series.
    ''' </summary>
    Private _grRMS_I1 As Short
    Private _grRMS_I2 As Short
    Private _grRMS_I3 As Short
    Private _grFLA_I1 As Short
    Private _grFLA_I2 As Short
    Private _grFLA_I3 As Short
    Private _grSpeed As Short
    Private _grSlip As Short

    ''' <summary>
    ''' Each axis (X, Y and the second Y axis) keeps its own pair of major and minor Double values,
    ''' so the three axes can hold different spacings at the same time.
    ''' </summary>
    Private _prevXMajor As Double
    Private _prevXMinor As Double

    Private _prevYMajor As Double
    Private _prevYMinor As Double

    Private _prevY2Major As Double  'Added 11/18/2015
    Private _prevY2Minor As Double  'Added 11/18/2015


    Private _chartZoom As ChartZoom

#End Region

    Friend WithEvents cmdSelectSpeed As Button
    Friend WithEvents gridSpectrum As FpSpread
    Friend WithEvents gridSpectrum_Sheet1 As SheetView
    Friend WithEvents gridTestData As FarPoint.Win.Spread.FpSpread
    Friend WithEvents gridTestData_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnLineFrequency As Button
    Friend WithEvents btn5thHarmonic As Button
    Friend WithEvents cbSwirlEffect As CheckBox
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Public WithEvents PanelTop As Panel
    Public WithEvents PanelRight As Panel
    Public WithEvents PanelBottom As Panel
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' This item and the next are created with New where they are declared, so they exist before
    ''' any other setup code runs, while the other WithEvents fields stay Nothing until assigned;
    ''' because they are WithEvents, a Handles handler moves to the new object if the field is
    ''' reassigned.
    ''' </summary>
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents PanelMiddle As System.Windows.Forms.Panel
    Friend WithEvents grpFunctions As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAddTables As System.Windows.Forms.Button
    Friend WithEvents cmdClearLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddLabels As System.Windows.Forms.Button
    Friend WithEvents cmdAddBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearBoth As System.Windows.Forms.Button
    Friend WithEvents cmdClearTables As System.Windows.Forms.Button
    Friend WithEvents cmdFindPeak As System.Windows.Forms.Button
    Friend WithEvents cboTolerance As System.Windows.Forms.ComboBox
    Friend WithEvents lblTolerance As System.Windows.Forms.Label
    Friend WithEvents cmdRight As System.Windows.Forms.Button
    Friend WithEvents cmdLeft As System.Windows.Forms.Button
    Friend WithEvents grpShowLines As System.Windows.Forms.GroupBox
    Friend WithEvents chkI1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkI2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlarms As System.Windows.Forms.CheckBox
    Friend WithEvents ChartLegend As C1.Win.C1Chart.C1Chart
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents ScrollHChart As System.Windows.Forms.HScrollBar
    Friend WithEvents PanelChart As System.Windows.Forms.Panel
    Public WithEvents PanelChartTools As System.Windows.Forms.Panel
    Friend WithEvents PanelChartLegend As System.Windows.Forms.Panel
    Friend WithEvents PanelTestData As System.Windows.Forms.Panel
    Friend WithEvents PanelNamePlate As System.Windows.Forms.Panel
    Public WithEvents PanelGridSpectrum As System.Windows.Forms.Panel
    Friend WithEvents lblValProbeSetting As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' These accessors are ReadOnly, so other code can reach the menu item and change its
    ''' properties but cannot replace the field; until the field is assigned, the property returns
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property SaveTestDataMenu As ToolStripMenuItem
        Get
            Return _saveTestDataMenu
        End Get
    End Property
    Public ReadOnly Property SaveChangedDataMenu As ToolStripMenuItem
        Get
            Return _saveChangedDataMenu
        End Get
    End Property
    ''' <summary>
    ''' Of the window-function menu fields, only Triangular, Sine, SineCubed, SineFourth, Hamming
    ''' and Hanning get accessors here; the rectangle, Blackman, Blackman-Harris and Guassian items
    ''' can be reached only from inside the class.
    ''' </summary>
    Public ReadOnly Property funcTriangularMenu As ToolStripMenuItem
        Get
            Return _funcTriangularMenu
        End Get
    End Property
    Public ReadOnly Property funcSineMenu As ToolStripMenuItem
        Get
            Return _funcSineMenu
        End Get
    End Property
    Public ReadOnly Property funcSineCubedMenu As ToolStripMenuItem
        Get
            Return _funcSineCubedMenu
        End Get
    End Property
    Public ReadOnly Property funcSineFourthMenu As ToolStripMenuItem
        Get
            Return _funcSineFourthMenu
        End Get
    End Property
    Public ReadOnly Property funcHammingMenu As ToolStripMenuItem
        Get
            Return _funcHammingMenu
        End Get
    End Property
    Public ReadOnly Property funcHanningMenu As ToolStripMenuItem
        Get
            Return _funcHanningMenu
        End Get
    End Property

End Class
