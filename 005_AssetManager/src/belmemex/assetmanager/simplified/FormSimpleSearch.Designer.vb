Namespace belmemex.assetmanager.simplified
Partial Class FormSimpleSearch
	Friend WithEvents btnSearch As System.Windows.Forms.Button
	Friend WithEvents tbSearchQuery As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents lvAssetList As System.Windows.Forms.ListView
	Friend WithEvents lblMessage As System.Windows.Forms.Label
	Friend WithEvents btnCreateAssetFromModel As System.Windows.Forms.Button
	Friend WithEvents cboxSitesList As System.Windows.Forms.ComboBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents rbAssetId As System.Windows.Forms.RadioButton
	Friend WithEvents rbAssetName As System.Windows.Forms.RadioButton
	Friend WithEvents btnCreateAsset As System.Windows.Forms.Button
	Friend WithEvents lblSearchLimitations As System.Windows.Forms.Label
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents PanelRightTop As Panel
	Friend WithEvents conditionLabel As Label
	Friend WithEvents labelGood As Label
	Friend WithEvents pnlNameplate As Panel
	Friend WithEvents ImageList As ImageList
	Private components As System.ComponentModel.IContainer
	Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
	Friend WithEvents ImageList48 As System.Windows.Forms.ImageList

	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSimpleSearch))
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.tbSearchQuery = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvAssetList = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.cboxSitesList = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbAssetId = New System.Windows.Forms.RadioButton()
        Me.rbAssetName = New System.Windows.Forms.RadioButton()
        Me.lblSearchLimitations = New System.Windows.Forms.Label()
        Me.PanelRightTop = New System.Windows.Forms.Panel()
        Me.conditionLabel = New System.Windows.Forms.Label()
        Me.labelGood = New System.Windows.Forms.Label()
        Me.pnlNameplate = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCreateAsset = New System.Windows.Forms.Button()
        Me.btnCreateAssetFromModel = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.ImageList48 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.PanelRightTop.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "add_48.png")
        '
        'tbSearchQuery
        '
        Me.tbSearchQuery.AcceptsReturn = True
        Me.tbSearchQuery.AcceptsTab = True
        resources.ApplyResources(Me.tbSearchQuery, "tbSearchQuery")
        Me.tbSearchQuery.Name = "tbSearchQuery"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lvAssetList
        '
        resources.ApplyResources(Me.lvAssetList, "lvAssetList")
        Me.lvAssetList.BackColor = System.Drawing.SystemColors.Info
        Me.lvAssetList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvAssetList.FullRowSelect = True
        Me.lvAssetList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvAssetList.HideSelection = False
        Me.lvAssetList.MultiSelect = False
        Me.lvAssetList.Name = "lvAssetList"
        Me.lvAssetList.UseCompatibleStateImageBehavior = False
        Me.lvAssetList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.ForeColor = System.Drawing.Color.Red
        Me.lblMessage.Name = "lblMessage"
        '
        'cboxSitesList
        '
        resources.ApplyResources(Me.cboxSitesList, "cboxSitesList")
        Me.cboxSitesList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxSitesList.FormattingEnabled = True
        Me.cboxSitesList.Name = "cboxSitesList"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.rbAssetId)
        Me.GroupBox1.Controls.Add(Me.rbAssetName)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'rbAssetId
        '
        resources.ApplyResources(Me.rbAssetId, "rbAssetId")
        Me.rbAssetId.Name = "rbAssetId"
        Me.rbAssetId.TabStop = True
        Me.rbAssetId.UseVisualStyleBackColor = True
        '
        'rbAssetName
        '
        resources.ApplyResources(Me.rbAssetName, "rbAssetName")
        Me.rbAssetName.Checked = True
        Me.rbAssetName.Name = "rbAssetName"
        Me.rbAssetName.TabStop = True
        Me.rbAssetName.UseVisualStyleBackColor = True
        '
        'lblSearchLimitations
        '
        resources.ApplyResources(Me.lblSearchLimitations, "lblSearchLimitations")
        Me.lblSearchLimitations.Name = "lblSearchLimitations"
        '
        'PanelRightTop
        '
        resources.ApplyResources(Me.PanelRightTop, "PanelRightTop")
        Me.PanelRightTop.BackColor = System.Drawing.Color.White
        Me.PanelRightTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRightTop.Controls.Add(Me.conditionLabel)
        Me.PanelRightTop.Controls.Add(Me.labelGood)
        Me.PanelRightTop.Name = "PanelRightTop"
        '
        'conditionLabel
        '
        resources.ApplyResources(Me.conditionLabel, "conditionLabel")
        Me.conditionLabel.Name = "conditionLabel"
        '
        'labelGood
        '
        Me.labelGood.BackColor = System.Drawing.Color.Transparent
        Me.labelGood.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.labelGood, "labelGood")
        Me.labelGood.Name = "labelGood"
        '
        'pnlNameplate
        '
        resources.ApplyResources(Me.pnlNameplate, "pnlNameplate")
        Me.pnlNameplate.BackColor = System.Drawing.SystemColors.Window
        Me.pnlNameplate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNameplate.Name = "pnlNameplate"
        '
        'FlowLayoutPanel1
        '
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Controls.Add(Me.btnCreateAsset)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnCreateAssetFromModel)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'btnCreateAsset
        '
        resources.ApplyResources(Me.btnCreateAsset, "btnCreateAsset")
        Me.btnCreateAsset.ImageList = Me.ImageList
        Me.btnCreateAsset.Name = "btnCreateAsset"
        Me.btnCreateAsset.UseVisualStyleBackColor = True
        '
        'btnCreateAssetFromModel
        '
        resources.ApplyResources(Me.btnCreateAssetFromModel, "btnCreateAssetFromModel")
        Me.btnCreateAssetFromModel.ImageList = Me.ImageList
        Me.btnCreateAssetFromModel.Name = "btnCreateAssetFromModel"
        Me.btnCreateAssetFromModel.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        resources.ApplyResources(Me.btnSearch, "btnSearch")
        Me.btnSearch.BackColor = System.Drawing.Color.LightSkyBlue
        Me.btnSearch.ImageList = Me.ImageList48
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'ImageList48
        '
        Me.ImageList48.ImageStream = CType(resources.GetObject("ImageList48.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList48.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList48.Images.SetKeyName(0, "search_36.png")
        '
        'FormSimpleSearch
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.PanelRightTop)
        Me.Controls.Add(Me.pnlNameplate)
        Me.Controls.Add(Me.lblSearchLimitations)
        Me.Controls.Add(Me.cboxSitesList)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lvAssetList)
        Me.Controls.Add(Me.tbSearchQuery)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnSearch)
        Me.Name = "FormSimpleSearch"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PanelRightTop.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub

End Class
End Namespace
