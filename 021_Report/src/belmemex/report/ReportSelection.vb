' Declares the state of a Windows Forms dialog: datasets, spreadsheet sheet views, option
' controls, selection values and flags for printing, preview and template editing. The constructor
' builds the controls through InitializeComponent. Dispose releases the shared component container
' and then the base form.
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports FarPoint.Win.Spread
Imports belmemex.data
Imports belmemex.util
Imports Report.belmemex.util

Namespace belmemex.report

Partial Public Class ReportSelection
    Inherits System.Windows.Forms.Form

    Private _initialWordTemplateLoad As Boolean
    Private _wordOptionsLoader As WordReportOptionsPanelLoader
    ''' <summary>
    ''' Shared, so every instance of this form class reads and writes this one slot.
    ''' </summary>
    Private Shared myInstance As ReportSelection
    Friend assemblyLocation As String
    Protected formContentDS As DataSet
    Protected TemplateSavePath As String
    Protected TemplateDefPath As String
    Protected assemblyLoc As String
    ''' <summary>
    ''' These three flags all start False for each new instance.
    ''' </summary>
    Private _printInProgress As Boolean = False
    Private _printIsCancelled As Boolean = False
    Private _editExistingTemplate As Boolean = False
    Private _previewFromDesigner As Boolean = False
    Private _pdo As Object
    Private _ui As Object
    Private _refObjects As ReferenceObjects
    Private _openFormData As OpenFormData
    ''' <summary>
    ''' Created along with each instance, so it is never Nothing at first, unlike the DataSet fields
    ''' left without an initializer.
    ''' </summary>
    Private _menuBar As New MenuStrip()
    Private _trackDate As Date
    ''' <summary>
    ''' CStr(-1) gives the string "-1", so the field starts with that text rather than Nothing or an
    ''' empty string.
    ''' </summary>
    Private _selectedAssetTypeCode As String = CStr(-1)
    ''' <summary>
    ''' The translation runs once, as each form instance is constructed, so the message uses the
    ''' language in effect at that moment.
    ''' </summary>
    Private _selectAssetFromBottomErrorMessage As String = Global.belmemex.util.MultiLang.Translate("Please select an asset type from the bottom spread sheet.")
    Private _fps2SingleSelectAssetType As String
    Private _fps2MultiSelectAssetTypeList As String()
    Private _dsAssetTypeList As DataSet
    Private _dsTemplateDef As DataSet
    Private _dsTemplateDefSelect As DataSet
    Private _dsTopSpread As New DataSet()
    Private _multiSelectedRows As DataRow()
    Private _ssTemplateSelection As FarPoint.Win.Spread.SheetView
    Private _ssTemplateSelection2 As FarPoint.Win.Spread.SheetView
    Private _panelSelectionCollection As Panel()
    ''' <summary>
    ''' Starts as OpenDesigner until code assigns another action.
    ''' </summary>
    Private _action As actionToTake = actionToTake.OpenDesigner
    ''' <summary>
    ''' Starts True for each new instance of the form.
    ''' </summary>
    Private _initialLoad As Boolean = True
    Private _label As Label
    Private _alldatesRB As RadioButton
    Private _selmotorsRB As RadioButton
    Private _motorselGB As GroupBox
    Private _descl As Label
    Private _submitBox As TextBox
    Private _dateselGB As GroupBox
    Private _nameselGB As GroupBox
    Private _selnameUserIDRB As RadioButton
    Private _selnameCircuitRB As RadioButton
    Private _selnameNameRB As RadioButton
    Private _noteCB As CheckBox
    Private _todatel As Label
    Private _allmotorsRB As RadioButton
    Private _submitl As Label
    Private _fromdatel As Label
    Public seldatesRB As RadioButton
    Public nameCB As ComboBox
    Public diagnoteCB As CheckBox

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls, and assigning a new object to the
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents reportLB As ListBox
    Friend WithEvents Panel3 As Panel
    Friend WithEvents PanelTopFPS As Panel
    Friend WithEvents ButtonRefresh As Button
    Friend WithEvents ButtonDesign As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents fps2TemplateSelection As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fps2TemplateSelection_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents fpsTemplateSelection As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpsTemplateSelection_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents topSC As SplitContainer
    Friend WithEvents controlSC As SplitContainer
    Friend WithEvents lblStatus As Label
    Public WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ButtonEdit As Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents toDTP As DateTimePicker
    Friend WithEvents fromDTP As DateTimePicker
    Private WithEvents descTA As TextBox
    Private WithEvents descBox As TextBox
    Friend WithEvents cbShowColor As CheckBox
    Friend WithEvents PanelDefaultReports As Panel

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Managed resources are released only when disposing is True.
        If disposing Then
            ' The container can be Nothing if no component was ever placed in it.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether or not disposing is True, so the form's own cleanup still
        ' happens.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
