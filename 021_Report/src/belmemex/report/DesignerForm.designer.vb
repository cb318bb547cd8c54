Imports C1.Win.C1Chart
Imports belmemex.clsGlobal
Imports belmemex.util
Imports belmemex.util.belmemexSpecific.enumReportFonts
Imports belmemex.util.belmemexSpecific.enumXType
Imports belmemex.util.belmemexSpecific.enumEquipTypes
Imports belmemex.util.belmemexSpecific.enumTestTypes
Imports belmemex.util.belmemexSpecific.enumAool
Imports belmemex.util.methodInterfaceObjects
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.Extensibility
Imports GrapeCity.ActiveReports.Common
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.Design
Imports GrapeCity.ActiveReports.Extensibility.Designer
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.Collections
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing.Printing
Imports System
Imports System.Threading
Imports System.Windows.Forms

Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form

    Private _pdo As Object
    Private _reportSelection As Object
    Private _formReportSelection As ReportSelection
    Protected _templateSavePath As String
    Protected _templateLoadPath As String
    Protected _templatePath_System As String
    Protected _templatePath_SystemDefault As String
    Protected _templateDefPath As String
    Protected _templateDefDS As System.Data.DataSet
    Protected selectedtbb As String
    Protected okdrag As Boolean
    Protected pics As System.Collections.Hashtable
    Protected charts As System.Collections.Hashtable
    Private Const MAX_TEMPLATE_PAGES As Short = 2
    Private Const GENERIC_TYPE As Integer = -1
    Private Const TAG_TEXT As String = "[Text]"
    Private Const TAG_MESSAGE As String = "[Message]"
    Private Const TAG_REMARKS As String = "[Remarks]"
    Private Const TAG_IMAGE_WITH_NOTE As String = "[ImageWithNote]"
    Private Const TAG_IMAGE_NO_NOTE As String = "[ImageNoNote]"
    Private Const TAG_LAST_DIAGNOSTIC_MESSAGE As String = "[LastDiagnosticMessage]"
    Private Const TAG_NOTHING As String = "[Nothing]"
    Private Const TAG_NOT_NOTHING As String = "[!Nothing]"
    Private Const TAG_NOT_USER_DEFINED As String = "[!UserDefined]"
    Private Const TAG_NOT_CREATE_DATE As String = "[!CreateDate]"
    Private Const TAG_NOT_SUBMITTED_BY As String = "[!SubmittedBy]"
    Private Const TAG_NOT_ASSET_NAME As String = "[!AssetName]"
    Private Const TAG_NOT_USER_ASSET_ID As String = "[!UserAssetID]"
    Private Const TAG_NOT_REPORT_TITLE As String = "[!ReportTitle]"
    Private Const TAG_NOT_ASSET_LOCATION As String = "[!AssetLocation]"
    Private Const TAG_NOT_ASSET_CONDITION As String = "[!AssetCondition]"
    Private _dsSectionTypes As System.Data.DataSet
    Private _dsDistinctSectionTypeIDs As System.Data.DataSet
    Private _dsTestTypes As System.Data.DataSet
    Private _dsTestEventsByAssetList As System.Data.DataSet
    Private _selectedARCShape As GrapeCity.ActiveReports.SectionReportModel.Shape
    Private _selectedARCRtf As GrapeCity.ActiveReports.SectionReportModel.RichTextBox
    Private _selectedARCPicture As GrapeCity.ActiveReports.SectionReportModel.Picture
    Private _selectedARCValue As GrapeCity.ActiveReports.SectionReportModel.RichTextBox
    Private _selectedARCCaption As GrapeCity.ActiveReports.SectionReportModel.Label
    Private _pc1 As PanelControl
    Private _pc2 As PanelControl
    Private _pc3 As PanelControl
    Private _pc4 As PanelControl
    Private _pc5 As PanelControl
    Private _printThread As System.Threading.Thread
    Private _tgl1 As Crownwood.DotNetMagic.Controls.TabGroupLeaf
    Private _tgl2 As Crownwood.DotNetMagic.Controls.TabGroupLeaf
    Private _tgl3 As Crownwood.DotNetMagic.Controls.TabGroupLeaf
    Private _tgl4 As Crownwood.DotNetMagic.Controls.TabGroupLeaf
    Private _tgl5 As Crownwood.DotNetMagic.Controls.TabGroupLeaf
    Private _isDefaultCB As System.Windows.Forms.CheckBox
    Private tbbLine8 As System.Windows.Forms.ToolBarButton
    Private tbbViewGrid As System.Windows.Forms.ToolBarButton
    Private tbbReorderGroups As System.Windows.Forms.ToolBarButton
    Private tbbEditScript As System.Windows.Forms.ToolBarButton
    Private tbbLine9 As System.Windows.Forms.ToolBarButton
    Private tbbBold As System.Windows.Forms.ToolBarButton
    Private tbbItalic As System.Windows.Forms.ToolBarButton
    Private tbbUnderline As System.Windows.Forms.ToolBarButton
    Private tbbLine10 As System.Windows.Forms.ToolBarButton
    Private tbbAlignLeft As System.Windows.Forms.ToolBarButton
    Private tbbCenter As System.Windows.Forms.ToolBarButton
    Private tbbAlignRight As System.Windows.Forms.ToolBarButton
    Private tbbJustify As System.Windows.Forms.ToolBarButton
    Private tbbLine11 As System.Windows.Forms.ToolBarButton
    Private tbbBullets As System.Windows.Forms.ToolBarButton
    Private tbbDecreaseIndent As System.Windows.Forms.ToolBarButton
    Private tbbIncreaseIndent As System.Windows.Forms.ToolBarButton
    Private mnuMain As System.Windows.Forms.MainMenu
    Private mnuFile As System.Windows.Forms.MenuItem
    Private mnuSep1 As System.Windows.Forms.MenuItem
    Private mnuSep2 As System.Windows.Forms.MenuItem
    Private mnuSep3 As System.Windows.Forms.MenuItem
    Private imgReport As System.Windows.Forms.ImageList
    Private imgLayout As System.Windows.Forms.ImageList
    Private imgToolbox As System.Windows.Forms.ImageList
    Private panelTools As System.Windows.Forms.Panel
    Private panelDesigner As System.Windows.Forms.Panel
    Private panelProperties As System.Windows.Forms.Panel
    Private panelReportContents As System.Windows.Forms.Panel
    Private lblActiveReports As System.Windows.Forms.Label
    Private pgMain As System.Windows.Forms.PropertyGrid
    Private components As System.ComponentModel.IContainer
    Private ardReportExplorer As GrapeCity.ActiveReports.Design.ReportExplorer.ReportExplorer
    Friend WithEvents PanelToolbarPages As System.Windows.Forms.Panel

    Friend WithEvents tbbChart As System.Windows.Forms.ToolBarButton
    Private sptDesigner As System.Windows.Forms.Splitter

    Friend WithEvents RadioButtonFromNameplate As System.Windows.Forms.RadioButton
    Friend WithEvents LinkLabelInsertNameplate As System.Windows.Forms.LinkLabel

    Friend WithEvents CurrentDesigner As belmemexDesigner
    Friend WithEvents PanelPropertiesMain As System.Windows.Forms.Panel
    Friend WithEvents sptProperties As System.Windows.Forms.Splitter
    Friend WithEvents TabControlOptionsRight As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents Design As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents Options As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents TabControlOptionsLeft As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents TabPageDesignTools As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents TabControlDesignerPages As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents TabPage1 As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents PanelTopUserControls As System.Windows.Forms.Panel
    Friend WithEvents ImageListTemplates As System.Windows.Forms.ImageList
    Friend WithEvents PanelOptionsBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelOptionsMiddle As System.Windows.Forms.Panel
    Friend WithEvents LabelEditHeaderCaption As System.Windows.Forms.Label
    Friend WithEvents TextBoxEditHeaderCaption As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxEditHeaderValue As System.Windows.Forms.TextBox
    Friend WithEvents LabelEditHeaderValue As System.Windows.Forms.Label
    Friend WithEvents ComboBoxHeaderComboSelection As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHeaderComboSelection As System.Windows.Forms.Label
    Friend WithEvents LinkLableEditTextBoxInsertNote As System.Windows.Forms.LinkLabel
    Friend WithEvents RadioButtonEditPictureStretch As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonEditPictureZoom As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonEditPictureClip As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LinkLabelApply As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelEditChartInsertPicture As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolBarRichTextBox As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonBold As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonItalic As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButtonUnderline As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton15 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton16 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton17 As System.Windows.Forms.ToolBarButton
    Friend WithEvents PanelRichTextboxControls As System.Windows.Forms.Panel
    Friend WithEvents RichTextBoxShared As System.Windows.Forms.RichTextBox
    Friend WithEvents CheckBoxFullLine As System.Windows.Forms.CheckBox
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents LabelInsertPage As System.Windows.Forms.Label
    Friend WithEvents RadioButtonType2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonType3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonType4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonType5 As System.Windows.Forms.RadioButton
    Friend WithEvents PanelEditTextBoxTop As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonInsert12 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents ButtonInsert10 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents ButtonInsert11 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents ButtonInsert22 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents ButtonInsert21 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents ButtonRemovePage As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents TabbedGroupsOptions As Crownwood.DotNetMagic.Controls.TabbedGroups
    Friend WithEvents NumericUpDownTextAreaHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PanelCommentHeight As System.Windows.Forms.Panel
    Friend WithEvents PanelMOptionsSelectType As System.Windows.Forms.Panel
    Friend WithEvents PanelMOptionsHeader As System.Windows.Forms.Panel
    Friend WithEvents PanelMOptionsImageProperty As System.Windows.Forms.Panel
    Friend WithEvents PanelMOptionsPictureType As System.Windows.Forms.Panel
    Friend WithEvents PanelMOptionsTextBox As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonFromFile As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonFromData As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxTest As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxSection As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxType As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxDate As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAvailable As System.Windows.Forms.ComboBox
    Friend WithEvents LinkLabelOpenObject As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelInsertObject As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelResetObject As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelClearObject As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelInsertLastMessage As System.Windows.Forms.LinkLabel
    Friend WithEvents rtfRepDetails As System.Windows.Forms.RichTextBox
    Friend WithEvents rtfCurrentSelection As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelTopCurrentSelection As System.Windows.Forms.Panel
    Friend WithEvents PanelTopRptdetails As System.Windows.Forms.Panel

    Private result As GrapeCity.ActiveReports.Design.DesignerAction

End Class

End Namespace
