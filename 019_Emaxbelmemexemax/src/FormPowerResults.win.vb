Imports System.ComponentModel
Imports Emax.belmemex.plot
Imports Newtonsoft.Json
Imports System.Windows.Forms.DataVisualization.Charting
Imports Util

Partial Public Class FormPowerResults
  Inherits ClsFormControlUtil
  Implements ISaveTestData


  ''' <summary>
  ''' Field initializers run right after MyBase.New returns, so this menu strip exists before
  ''' InitializeComponent() runs.
  ''' </summary>
  Private _menuBar As New MenuStrip
  Friend WithEvents testCountPanel As Panel
  Friend WithEvents numberOfTestsNumLabel As System.Windows.Forms.Label
  Friend WithEvents numberOfTestsLabel As System.Windows.Forms.Label
  Friend WithEvents gridSequence_Sheet1 As FarPoint.Win.Spread.SheetView
  Friend WithEvents gridEfficiency_Sheet1 As FarPoint.Win.Spread.SheetView
  Friend WithEvents gridPower_Sheet1 As FarPoint.Win.Spread.SheetView
  Friend WithEvents gridImpedence_Sheet1 As FarPoint.Win.Spread.SheetView
  Friend WithEvents gridCurrent_Sheet1 As FarPoint.Win.Spread.SheetView
  Friend WithEvents SplitContainer1 As SplitContainer

  ''' <summary>
  ''' constructor for this form
  ''' </summary>
  ''' <param name="refs">the one and only reference object for this module</param>
  ''' <remarks></remarks>
  Public Sub New(ByRef refs As ReferenceObjects)
    ' In Visual Basic the base constructor call must be the first statement, so the base form
    ' receives refs before this form stores or uses it.
    MyBase.New(refs)
    ' This call is required by the Windows Form Designer.
    _refs = refs
    InitializeComponent()
    ' Must come after InitializeComponent(): until a grid field is assigned it is Nothing, and
    ' AddHandler on it would fail. All six grids share one handler, so the handler has to use
    ' its sender to tell which grid raised the move.
    AddHandler Me.gridCurrent.MouseMove, AddressOf grids_MouseMove
    AddHandler Me.gridPower.MouseMove, AddressOf grids_MouseMove
    AddHandler Me.gridEfficiency.MouseMove, AddressOf grids_MouseMove
    AddHandler Me.gridImpedence.MouseMove, AddressOf grids_MouseMove
    AddHandler Me.gridSequence.MouseMove, AddressOf grids_MouseMove
    AddHandler Me.gridVoltage.MouseMove, AddressOf grids_MouseMove

    ' Add any initialization after the InitializeComponent() call.
  End Sub

  ''' <summary>
  ''' Clean up any resources being used.
  ''' </summary>
  ''' <param name="disposing">
  ''' <c>true</c> if managed resources should be disposed; otherwise, <c>false</c>.
  ''' </param>
  ''' <remarks>Overrides Dispose to clean up the component list.</remarks>
  Protected Overrides Sub Dispose(disposing As Boolean)
    ' Managed members are released only on an explicit Dispose; from a finalizer other managed
    ' objects must not be touched.
    If disposing Then
      ' Stays Nothing when the form holds no designer components.
      If components IsNot Nothing Then
        components.Dispose()
      End If
    End If
    ' Runs whether or not disposing is true, so the base form always cleans up.
    MyBase.Dispose(disposing)
  End Sub

  ''' <summary>
  ''' Required by the Windows Form Designer
  ''' </summary>
  ''' <remarks></remarks>
  Private components As System.ComponentModel.IContainer
  Friend WithEvents PanelRight As System.Windows.Forms.Panel
  Friend WithEvents PanelTop As System.Windows.Forms.Panel
  Friend WithEvents PanelMain As System.Windows.Forms.Panel
End Class
