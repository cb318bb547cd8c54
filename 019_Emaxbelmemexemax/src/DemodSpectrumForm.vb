' Holds the state of a Windows form class that inherits ClsFormControlUtil and implements
' IFormStackable and ISaveTestData. It declares helper objects for calculations, charts, zoom and
' band alarms, three chart data series, two menu items, a set of 16-bit integer fields, and the
' controls the form uses. The fields declared WithEvents are the form's controls and menus, and
' their events can be wired through Handles clauses.
Imports C1.C1Report
Imports belmemex.Util
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.charts


Partial Public Class DemodSpectrumForm
    Inherits ClsFormControlUtil
    Implements ZenroLin.Simplified.IFormStackable, ISaveTestData


#Region "     Member Variables"
    Friend assemblyLocation As String
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    Public isFormInitialize As Boolean  'Boolean - indicates the form components are initialized
    Public SaveTestDataMenu As System.Windows.Forms.ToolStripMenuItem
    Public SaveChangedDataMenu As System.Windows.Forms.ToolStripMenuItem
    Private _refs As ReferenceObjects   'Collection of generic reference objects

    Private _demodGraphs As DemodGraphs
    Private _recalcMenu As ToolStripMenuItem
    Private _recalcOriginalMenu As ToolStripMenuItem

    ''' <summary>
    ''' Both fields are typed as Object, so any member call on them needs a cast or late binding.
    ''' </summary>
    Private _chartingObj As Object
    Private _reportObj As Object
    Private _demodCalculations As Global.Emax.belmemex.emax.calculations.Demod

    ''' <summary>
    ''' These three series are separate ChartDataSeries references, so each can be reached directly
    ''' rather than by an index into the chart's series collection.
    ''' </summary>
    Private _chartLineChart_Spectrum As C1.Win.C1Chart.ChartDataSeries
    Private _chartLineChart_VLine As C1.Win.C1Chart.ChartDataSeries
    Private _chartLineChart_HLine As C1.Win.C1Chart.ChartDataSeries

    Private _ampSelected As AmplitudeType

    ''' <summary>
    ''' Twelve Int16 fields start here, and each is a signed 16-bit value. Any value stored in them
    ''' must lie between -32768 and 32767, or the conversion overflows.
    ''' </summary>
    Private _grNum_Poles As Int16
    Private _grFLA As Int16
    Private _grLoadVar As Int16
    Private _grMaxVar As Int16
    Private _grSpeed As Int16
    Private _grHCursorAmp As Int16
    Private _grVCursorHZ As Int16
    Private _grVCursorRPM As Int16
    Private _grAmpAtVCursor As Int16
    Private _grPolePass As Int16
    Private _grMechanical As Int16
    Private _grReflected As Int16

    Private _chartZoom As Global.Emax.belmemex.emax.charts.ChartZoom
    Private _bandAlarms As BandAlarms
    Private _demodCharts As DemodCharts
#End Region

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, assigning a new object to one of these fields moves any Handles-bound
    ''' handlers from the old object to the new one. Setting the field to Nothing detaches them.
    ''' </summary>
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Public WithEvents PanelBottom As Panel
    Public WithEvents showGraphMenu As ContextMenu
    ''' <summary>
    ''' Each FpSpread control is paired with its own SheetView field, and the sheet fields give
    ''' direct access to the grid contents.
    ''' </summary>
    Friend WithEvents GridAlarms As FarPoint.Win.Spread.FpSpread
    Friend WithEvents GridAlarms_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents GridCursor As FarPoint.Win.Spread.FpSpread
    Friend WithEvents GridCursor_Sheet1 As FarPoint.Win.Spread.SheetView

    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents chkVertical As CheckBox
    Friend WithEvents chkHorizontal As CheckBox
    Friend WithEvents cboTol As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cmdSnaper As Button
    Friend WithEvents cboYmove As ComboBox
    Friend WithEvents cmdRight As Button
    Friend WithEvents cmdDown As Button
    Friend WithEvents cmdLeft As Button
    Friend WithEvents cmdUp As Button
    Friend WithEvents Label3 As Label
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
    Friend WithEvents lblValProbeSetting As Label
    Friend WithEvents lblProbeSetting As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents cmdDeleteBand As Button
    Friend WithEvents cmdEditBand As Button
    Friend WithEvents cmdAddband As Button
    Friend WithEvents rdoSwitchToHz As RadioButton
    Friend WithEvents rdoSwitchToRPM As RadioButton
    Friend WithEvents lblAmplitude As Label
    Friend WithEvents lblSpeed As Label
End Class
