' Declares the fields of a partial form class derived from belmemex.util.BelmemexForm: Boolean
' flags, DataSets, tab and list references, ID strings, and the designer-created WinForms
' controls. The declarations hold no logic. Each field starts at its type's default (False or
' Nothing) when the form is constructed, and keeps that value until some statement assigns it. The
' imports bring the FarPoint Spread, C1 chart and Json.NET namespaces into scope for the class.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.SheetView
Imports C1.Win.C1Chart
Imports AssetManager.UserInterface
Imports Newtonsoft.Json
Imports System.ComponentModel

Namespace belmemex.assetmanager
Partial Public Class FormManageModels
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Typed as Object, so any member call on it is late-bound and needs Option Strict Off or an
    ''' explicit cast before it compiles.
    ''' </summary>
    Private _charting As Object

    ''' <summary>
    ''' These flags start False, and nothing in the declarations sets them, so any code that relies
    ''' on them being True must assign them first.
    ''' </summary>
    Private _AADataSetUpdated As Boolean
    Private _TSDataSetUpdated As Boolean
    Private _FZDataSetUpdated As Boolean

    ''' <summary>
    ''' Both start False; a value of True persists until it is explicitly reset, so any path that
    ''' sets one must also clear it, including on exceptions.
    ''' </summary>
    Private _inTextBoxSetup As Boolean
    Private _inMinMaxCheck As Boolean

    Private _MlocDescDataSetUpdated As Boolean
    Private _readOnly As Boolean
    Private _singleMode As Boolean
    Private _isSelected As Boolean

    Private _globalAADataSet As DataSet 'Contains default Global values for Alarm/Alert levels
    Private _UserAADataSet As DataSet 'Contains Models/Alarm/Alert not Asset Specific 

    ''' <summary>
    ''' Every DataSet field is Nothing until assigned, so reading Tables or Rows on one before it is
    ''' loaded throws a NullReferenceException.
    ''' </summary>
    Private _dsFZText As DataSet
    Private _dsFZTextDef As DataSet
    Private _dsFZList As DataSet
    Private _dsMlocDesc As DataSet
    Private _dsMlocDescDef As DataSet
    Private _dsMlocList As DataSet
    Private _dsTestSetup As DataSet
    Private _dsTestSetupForTabs As DataSet ', contains the test setup and Alarm/Alert levels
    Private _dsAssetList As DataSet 'Gets the Asset list from the Model

    Private _dsAssetType As DataSet 'Gets the Asset list from the BelmemexAsset_Type

    Private _dsTechSummary As DataSet

    Private _tabsDataSet As DataSet

    ''' <summary>
    ''' These are plain fields, not WithEvents, so Handles clauses cannot bind to them; events on
    ''' these tab controls need AddHandler, and reassigning the field does not move any handlers.
    ''' </summary>
    Private _TabControlBoxAA As TabControl
    Private _TabControlBoxTS As TabControl

    ''' <summary>
    ''' Nothing until a value is assigned, so code reading it must handle the no-selection case.
    ''' </summary>
    Private _treeViewSelectedNodeTag As TreeViewTag

    ''' <summary>
    ''' The ListView and its key are separate fields, so whatever updates one must update the other
    ''' to keep them consistent; both start as Nothing.
    ''' </summary>
    Private _currentlyAASelectedListView As ListView
    Private _currentlyAASelectedListViewKey As String

    Private _siteCode As String

    ''' <summary>
    ''' All ID fields are Strings that start as Nothing, not as an empty string, so comparisons or
    ''' concatenations must allow for Nothing.
    ''' </summary>
    Private _belmemexASClassID As String
    Private _belmemexASTypeID As String

    Private _tsBELMEMEXTechClassId As String
    Private _tsTestTypeID As String
    Private _tsPDMAASSectId As String

    'set restricted color for sites meant for restricted access

    Private _navigationIL As ImageList

    Private _assetInterface As AssetInterface

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to each of these controls; assigning a new control to
    ''' such a field detaches the handlers from the old instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents topPanel As System.Windows.Forms.Panel
    Friend WithEvents TextBoxDateCreated As System.Windows.Forms.TextBox
    Friend WithEvents LabelDateCreated As System.Windows.Forms.Label
    Friend WithEvents TextBoxCreatedBy As System.Windows.Forms.TextBox
    Friend WithEvents LabelCreatedBy As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TreeViewLeft As System.Windows.Forms.TreeView
    Friend WithEvents TabPageModels As System.Windows.Forms.TabPage
    Friend WithEvents TextBoxModelName As System.Windows.Forms.TextBox
    Friend WithEvents LabelModelName As System.Windows.Forms.Label
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    ''' <summary>
    ''' A ToolBarButton has no Click event of its own; clicks on addAssetTBB, refreshTBB and
    ''' removeModelTBB arrive through ToolBar1.ButtonClick, where e.Button tells them apart.
    ''' </summary>
    Friend WithEvents addAssetTBB As System.Windows.Forms.ToolBarButton
    Friend WithEvents ButtonResetAssetAA As System.Windows.Forms.Button
    Friend WithEvents ButtonResetAssetTS As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonAssign As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelEu7 As System.Windows.Forms.Label
    Friend WithEvents LabelEu3 As System.Windows.Forms.Label
    Friend WithEvents LabelEu8 As System.Windows.Forms.Label
    Friend WithEvents LabelEu4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAlarmAbovePercent7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlertAbovePercent3 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAlarmBelowPercent8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlertBelowPercent4 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelEu5 As System.Windows.Forms.Label
    Friend WithEvents LabelEu6 As System.Windows.Forms.Label
    Friend WithEvents LabelEu2 As System.Windows.Forms.Label
    Friend WithEvents LabelEu1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAlarmAbove5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlertAbove1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxAlarmBelow6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlertBelow2 As System.Windows.Forms.TextBox
    Friend WithEvents LabelAlarm As System.Windows.Forms.Label
    Friend WithEvents CautionLabel As System.Windows.Forms.Label
    Friend WithEvents refreshTBB As System.Windows.Forms.ToolBarButton
    Friend WithEvents removeModelTBB As System.Windows.Forms.ToolBarButton
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents tpAA As System.Windows.Forms.TabPage
    Friend WithEvents tpTS As System.Windows.Forms.TabPage
    Friend WithEvents tpFZ As System.Windows.Forms.TabPage
    Friend WithEvents tpMloc As System.Windows.Forms.TabPage
    Friend WithEvents PanelAALevels As System.Windows.Forms.Panel
    Friend WithEvents PanelTSLevels As System.Windows.Forms.Panel
    Friend WithEvents PanelFZText As System.Windows.Forms.Panel
    Friend WithEvents PanelMlocText As System.Windows.Forms.Panel
    Friend WithEvents PanelFZList As System.Windows.Forms.Panel
    Friend WithEvents PanelMlocList As System.Windows.Forms.Panel
    Friend WithEvents lblFZDesc As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblMlocDesc As System.Windows.Forms.Label
    ''' <summary>
    ''' RichTextBox keeps both Text and Rtf, so whether formatting is kept depends on which of the
    ''' two properties is read or written.
    ''' </summary>
    Friend WithEvents rtbMlocDesc As System.Windows.Forms.RichTextBox
    Friend WithEvents lblFZCaution As System.Windows.Forms.Label
    Friend WithEvents rtbFZCaution As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbFZSevere As System.Windows.Forms.RichTextBox
    Friend WithEvents lblFZSevere As System.Windows.Forms.Label
    Friend WithEvents rtbFZDesc As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Both ListViews show columns only when View is Details, and the ColumnHeader fields below are
    ''' the headers that can be added to them.
    ''' </summary>
    Friend WithEvents lvFZ As System.Windows.Forms.ListView
    Friend WithEvents lvMlocDesc As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tpAssets As System.Windows.Forms.TabPage
    Friend WithEvents pnlAssets As System.Windows.Forms.Panel
    Friend WithEvents pnlAssetControls As System.Windows.Forms.Panel
    Friend WithEvents pnlAssetList As System.Windows.Forms.Panel
    Friend WithEvents lvAssetList As System.Windows.Forms.ListView
    ''' <summary>
    ''' This is the older ContextMenu class; it is attached through a control's ContextMenu
    ''' property, not ContextMenuStrip.
    ''' </summary>
    Friend WithEvents contextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents PanelAATabControl As System.Windows.Forms.Panel
    Friend WithEvents PanelTSTabControl As System.Windows.Forms.Panel
    Friend WithEvents testSetupSC As System.Windows.Forms.SplitContainer
    Friend WithEvents testSetupBottomSC As System.Windows.Forms.SplitContainer
    Friend WithEvents testLocationPanel As System.Windows.Forms.Panel
    Friend WithEvents testLocBtn As System.Windows.Forms.Button
    Friend WithEvents modelSettingsSC As System.Windows.Forms.SplitContainer
    Friend WithEvents bodySC As System.Windows.Forms.SplitContainer
    Friend WithEvents containerSC As System.Windows.Forms.SplitContainer
    Friend WithEvents aaSC As System.Windows.Forms.SplitContainer
    Friend WithEvents panelNP As Panel
    Friend WithEvents testLocationCB As ComboBox

#Region "Construct and Destruct"

#End Region


End Class
End Namespace
