Namespace belmemex.assetmanager.simplified
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormTestSelectionSimple
    Inherits Global.belmemex.util.BelmemexForm

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents controlPanelContainer As SplitContainer
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TechComboBox As ComboBox
    Friend WithEvents btnShopMeasurements As Button
    Friend WithEvents lblVoltage As Label
    Friend WithEvents lblTemp As Label
    Friend WithEvents lblStationSettings As Label
    Friend WithEvents pnlNameplate As Panel
    Friend WithEvents ImageList As ImageList

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTestSelectionSimple))
        Me.controlPanelContainer = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TechComboBox = New System.Windows.Forms.ComboBox()
        Me.pnlNameplate = New System.Windows.Forms.Panel()
        Me.btnShopMeasurements = New System.Windows.Forms.Button()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.lblVoltage = New System.Windows.Forms.Label()
        Me.lblTemp = New System.Windows.Forms.Label()
        Me.lblStationSettings = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ConditionCodeControl1 = New healthLevelControl()
        CType(Me.controlPanelContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.controlPanelContainer.Panel1.SuspendLayout()
        Me.controlPanelContainer.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'controlPanelContainer
        '
        resources.ApplyResources(Me.controlPanelContainer, "controlPanelContainer")
        Me.controlPanelContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.controlPanelContainer.Name = "controlPanelContainer"
        '
        'controlPanelContainer.Panel1
        '
        Me.controlPanelContainer.Panel1.Controls.Add(Me.GroupBox1)
        '
        'controlPanelContainer.Panel2
        '
        Me.controlPanelContainer.Panel2.BackColor = System.Drawing.SystemColors.Control
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TechComboBox)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TechComboBox
        '
        Me.TechComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.TechComboBox, "TechComboBox")
        Me.TechComboBox.FormattingEnabled = True
        Me.TechComboBox.Name = "TechComboBox"
        '
        'pnlNameplate
        '
        resources.ApplyResources(Me.pnlNameplate, "pnlNameplate")
        Me.pnlNameplate.BackColor = System.Drawing.Color.White
        Me.pnlNameplate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNameplate.Name = "pnlNameplate"
        '
        'btnShopMeasurements
        '
        resources.ApplyResources(Me.btnShopMeasurements, "btnShopMeasurements")
        Me.btnShopMeasurements.ImageList = Me.ImageList
        Me.btnShopMeasurements.Name = "btnShopMeasurements"
        Me.btnShopMeasurements.UseVisualStyleBackColor = True
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "settings_64.png")
        '
        'lblVoltage
        '
        resources.ApplyResources(Me.lblVoltage, "lblVoltage")
        Me.lblVoltage.Name = "lblVoltage"
        '
        'lblTemp
        '
        resources.ApplyResources(Me.lblTemp, "lblTemp")
        Me.lblTemp.Name = "lblTemp"
        '
        'lblStationSettings
        '
        resources.ApplyResources(Me.lblStationSettings, "lblStationSettings")
        Me.lblStationSettings.ForeColor = System.Drawing.Color.Red
        Me.lblStationSettings.Name = "lblStationSettings"
        '
        'ConditionCodeControl1
        '
        resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
        Me.ConditionCodeControl1.AssetDS = Nothing
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.HealthLevelID = 0
        '
        'FormTestSelectionSimple
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ConditionCodeControl1)
        Me.Controls.Add(Me.pnlNameplate)
        Me.Controls.Add(Me.lblStationSettings)
        Me.Controls.Add(Me.lblVoltage)
        Me.Controls.Add(Me.lblTemp)
        Me.Controls.Add(Me.btnShopMeasurements)
        Me.Controls.Add(Me.controlPanelContainer)
        Me.Name = "FormTestSelectionSimple"
        Me.controlPanelContainer.Panel1.ResumeLayout(False)
        CType(Me.controlPanelContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.controlPanelContainer.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents ConditionCodeControl1 As healthLevelControl
End Class
End Namespace
