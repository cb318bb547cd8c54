Imports belmemex.util

Namespace belmemex.assetmanager
Partial Class FormManageTemplates
    Inherits BelmemexForm

    Private _assetOrgSiteVal As String
    Private _assetUUIDVal As String
    Private _columnHeader1 As New System.Windows.Forms.ColumnHeader()
    Private _listViewPtrList As New System.Collections.ArrayList()
    Private _currentlyAASelectedListView As System.Windows.Forms.ListView
    Private _currentlyAASelectedListViewKey As String
    Private _inTextBoxSetup As Boolean
    Private _inMinMaxCheck As Boolean
    Private _treeViewSelectedNodeTag As TreeViewTag
    Private _openFormData As Object
    Private _charting As Object
    Private _belmemexGAAID As String
    Private _tabControlBoxAA As System.Windows.Forms.TabControl
    Private _dsFZUpdated As Boolean
    Private _dsMlocDescUpdated As Boolean
    Private _AADataSetUpdated As Boolean
    Private _tabsDataSet As System.Data.DataSet
    Private _globalAATemplateDS As System.Data.DataSet
    Private _userAADataSet As System.Data.DataSet
    Private _dsFZText As System.Data.DataSet
    Private _dsFZTextDef As System.Data.DataSet
    Private _dsMlocDesc As System.Data.DataSet
    Private _dsMlocDescDef As System.Data.DataSet
    Private _dsFZList As System.Data.DataSet
    Private _dsMlocList As System.Data.DataSet
    Private _siteCode As String
    Private _agentUUID As String
    Private _agentOrgSite As String
    Private _assetInterface As AssetInterface
    Private _belmemexASClassID As String
    Private _belmemexASTypeID As String
    Private _isSelected As Boolean
    Private _externalTemplateID As String = ""
    Private _externalAssetType As String = ""
    Private _restrictedSiteColour As System.Drawing.Color = System.Drawing.Color.LightGray
    Private _navigationIL As System.Windows.Forms.ImageList
    Private WithEvents TxtBoxProvider As New System.Windows.Forms.ErrorProvider()

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)
        InitializeComponent()
        TxtBoxProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        TxtBoxProvider.Icon = My.Resources.InfoCircle
        TxtBoxProvider.SetError(TextBoxTemplateName, MultiLang.Translate("Invalid characters: ' "" < > | "))
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TextBoxDateCreated As System.Windows.Forms.TextBox
    Friend WithEvents LabelDateCreated As System.Windows.Forms.Label
    Friend WithEvents TextBoxCreatedBy As System.Windows.Forms.TextBox
    Friend WithEvents LabelCreatedBy As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TreeViewLeft As System.Windows.Forms.TreeView
    Friend WithEvents TabPageTemplates As System.Windows.Forms.TabPage
    Friend WithEvents TextBoxTemplateName As System.Windows.Forms.TextBox
    Friend WithEvents LabelTemplateName As System.Windows.Forms.Label
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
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
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents tpAA As System.Windows.Forms.TabPage
    Friend WithEvents tpFZ As System.Windows.Forms.TabPage
    Friend WithEvents tpMloc As System.Windows.Forms.TabPage
    Friend WithEvents PanelAALevels As System.Windows.Forms.Panel
    Friend WithEvents PanelFZText As System.Windows.Forms.Panel
    Friend WithEvents PanelMlocText As System.Windows.Forms.Panel
    Friend WithEvents PanelFZList As System.Windows.Forms.Panel
    Friend WithEvents PanelMlocList As System.Windows.Forms.Panel
    Friend WithEvents lblFZDesc As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblMlocDesc As System.Windows.Forms.Label
    Friend WithEvents rtbMlocDesc As System.Windows.Forms.RichTextBox
    Friend WithEvents lblFZCaution As System.Windows.Forms.Label
    Friend WithEvents rtbFZCaution As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbFZSevere As System.Windows.Forms.RichTextBox
    Friend WithEvents lblFZSevere As System.Windows.Forms.Label
    Friend WithEvents rtbFZDesc As System.Windows.Forms.RichTextBox
    Friend WithEvents lvFZ As System.Windows.Forms.ListView
    Friend WithEvents lvMlocDesc As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tpAssets As System.Windows.Forms.TabPage
    Friend WithEvents pnlAssets As System.Windows.Forms.Panel
    Friend WithEvents pnlAssetList As System.Windows.Forms.Panel
    Friend WithEvents lvAssetList As System.Windows.Forms.ListView
    Friend WithEvents PanelAATabControl As System.Windows.Forms.Panel
    Friend WithEvents containerSC As System.Windows.Forms.SplitContainer
    Friend WithEvents bodySC As System.Windows.Forms.SplitContainer
    Friend WithEvents templateSettingsSC As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlAssetControls As Panel
End Class
End Namespace
