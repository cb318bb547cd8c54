' Builds a form of six spread grids plus menu and label fields, keeping the shared reference
' objects and the active test data given at construction. The constructor links the test data to
' the UI, runs the designer layout, then sends mouse movement over all six grids to one shared
' handler.
Imports System.ComponentModel
Imports FarPoint.Win.Spread
Imports System.Drawing.Printing
Imports BelmemexTypes
Imports ZenroLin.Simplified
Imports ZenroLin.belmemex.emax

Partial Public Class PowerResultsForm
	Inherits ClsFormControlUtil
	Implements ISaveTestData
	Implements IFormStackable

	Private _refs As ReferenceObjects
	Private dsAATemplateData As DataSet
	Private defFont As Font
	Private DialogInputResult As String
	Friend assemblyLocation As String
	Friend gridNamePlate As FpSpread

	Private menuBar As New MenuStrip
	Public SaveTestDataMenu As ToolStripMenuItem
	Public SaveChangedDataMenu As ToolStripMenuItem
	Public WithEvents ViewMenu As ToolStripMenuItem
	Public isFormInitialize As Boolean

	Public Sub New(ByRef refs As ReferenceObjects, ByRef testData As ZenroLin.belmemex.emax.ActiveTestData)
		MyBase.New(refs)
		_refs = refs
		atd = testData
		' The test data gets its UI reference before any controls are built.
		atd.setUiRef(_refs.UI)
		InitializeComponent()
		' Handlers are attached only after InitializeComponent so each grid field points at a
		' created control; AddHandler on an unassigned field would throw.
		AddHandler gridCurrent.MouseMove, AddressOf Me.grids_MouseMove
		AddHandler gridPower.MouseMove, AddressOf Me.grids_MouseMove
		AddHandler gridEfficiency.MouseMove, AddressOf Me.grids_MouseMove
		AddHandler gridImpedence.MouseMove, AddressOf Me.grids_MouseMove
		AddHandler gridSequence.MouseMove, AddressOf Me.grids_MouseMove
		AddHandler gridVoltage.MouseMove, AddressOf Me.grids_MouseMove
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			' The container stays Nothing when the designer added no components, so it is checked
			' first.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base class is disposed whether or not disposing is True.
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents PanelMain As System.Windows.Forms.Panel
	Friend WithEvents gridSequence As FpSpread
	Friend WithEvents gridSequence_Sheet1 As SheetView
	Friend WithEvents gridEfficiency As FpSpread
	Friend WithEvents gridEfficiency_Sheet1 As SheetView
	Friend WithEvents gridPower As FpSpread
	Friend WithEvents gridPower_Sheet1 As SheetView
	Friend WithEvents gridImpedence As FpSpread
	Friend WithEvents gridImpedence_Sheet1 As SheetView
	Friend WithEvents gridCurrent As FpSpread
	Friend WithEvents gridCurrent_Sheet1 As SheetView
	Friend WithEvents gridVoltage As FpSpread
	Friend WithEvents gridVoltage_Sheet1 As SheetView
	Friend WithEvents lblValProbeSetting As Label
	Friend WithEvents lblProbeSetting As Label
	Public WithEvents BaselineMenu As ToolStripMenuItem

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer


End Class
