Namespace belmemex.report
Partial Class ReportSelection
    Inherits System.Windows.Forms.Form

    Friend WithEvents PanelDesignerDetailedReports As System.Windows.Forms.Panel
    Friend WithEvents ButtonPreview As System.Windows.Forms.Button
    Friend WithEvents ButtonPrintOnly As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents PanelRightMain As System.Windows.Forms.Panel
    Friend WithEvents PanelLeftMain As System.Windows.Forms.Panel
    Friend WithEvents PanelMainButtons As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButtonCreateNew As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDefault As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonReportsList As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBatchList As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTemplatesList As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxShowSelectedAssetType As System.Windows.Forms.CheckBox
    Friend WithEvents PanelTemplateSpread As System.Windows.Forms.Panel
    Friend WithEvents GroupBoxSelectBlank As System.Windows.Forms.GroupBox
    Friend WithEvents PanelTemplates As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonTypeSingle As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTypeBatch As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTypeMultiple As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxRefreshData As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxReportType As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxAssetType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelAssetType As System.Windows.Forms.Label
    Friend WithEvents ButtonTemplate12 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents ButtonTemplate21 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents ButtonTemplate22 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents ButtonTemplate11 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents ButtonTemplate10 As Crownwood.DotNetMagic.Controls.ButtonWithStyle
    Friend WithEvents CheckBoxShowSelectedAsset As System.Windows.Forms.CheckBox
    Friend WithEvents fpsTemplateSelectionContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ConMnuSetAsDefault As System.Windows.Forms.MenuItem
    Friend WithEvents ConMnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents ConMnuDelete As System.Windows.Forms.MenuItem
End Class
End Namespace
