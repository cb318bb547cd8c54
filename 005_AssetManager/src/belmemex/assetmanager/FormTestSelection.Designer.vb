Namespace belmemex.assetmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTestSelection
    Inherits Global.belmemex.util.BelmemexForm

    Friend WithEvents panel2SC As System.Windows.Forms.SplitContainer
    Friend WithEvents panel2BottomSC As System.Windows.Forms.SplitContainer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelForms As System.Windows.Forms.Panel
    Friend WithEvents ButtonTest As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents BtnTestLoc As System.Windows.Forms.Button
    Friend WithEvents BottonSave As System.Windows.Forms.Button
    Friend WithEvents ButtonReset As System.Windows.Forms.Button
    Friend WithEvents cboTestLocation As System.Windows.Forms.ComboBox
    Friend WithEvents TabTechClass As System.Windows.Forms.TabControl
    Friend WithEvents TabSection As System.Windows.Forms.TabControl
    Friend WithEvents ListTestType As System.Windows.Forms.ListBox
    Friend WithEvents FormTestSelection As System.Windows.Forms.Form
    Friend WithEvents PanelNP As System.Windows.Forms.Panel
    Friend WithEvents pnlSelection As System.Windows.Forms.Panel
    Friend WithEvents rtbPreTestNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents resetAssetTSBtn As System.Windows.Forms.Button
    Friend WithEvents lblAssetName As Label
    Friend WithEvents testSetupSC As SplitContainer
    Friend WithEvents lblTestLocation As Label
    Friend WithEvents ConditionCodeControl1 As healthLevelControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTestSelection))
        Me.lblAssetName = New System.Windows.Forms.Label()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.testSetupSC = New System.Windows.Forms.SplitContainer()
        Me.lblTestLocation = New System.Windows.Forms.Label()
        Me.cboTestLocation = New System.Windows.Forms.ComboBox()
        Me.BtnTestLoc = New System.Windows.Forms.Button()
        Me.PanelForms = New System.Windows.Forms.Panel()
        Me.resetAssetTSBtn = New System.Windows.Forms.Button()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.BottonSave = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonTest = New System.Windows.Forms.Button()
        Me.ConditionCodeControl1 = New healthLevelControl()
        Me.PanelNP = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnlSelection = New System.Windows.Forms.Panel()
        Me.panel2SC = New System.Windows.Forms.SplitContainer()
        Me.ListTestType = New System.Windows.Forms.ListBox()
        Me.TabSection = New System.Windows.Forms.TabControl()
        Me.TabTechClass = New System.Windows.Forms.TabControl()
        Me.rtbPreTestNotes = New System.Windows.Forms.RichTextBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.panel2BottomSC = New System.Windows.Forms.SplitContainer()
        Me.PanelBottom.SuspendLayout()
        CType(Me.testSetupSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.testSetupSC.Panel1.SuspendLayout()
        Me.testSetupSC.Panel2.SuspendLayout()
        Me.testSetupSC.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlSelection.SuspendLayout()
        CType(Me.panel2SC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panel2SC.Panel1.SuspendLayout()
        Me.panel2SC.Panel2.SuspendLayout()
        Me.panel2SC.SuspendLayout()
        CType(Me.panel2BottomSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panel2BottomSC.Panel1.SuspendLayout()
        Me.panel2BottomSC.Panel2.SuspendLayout()
        Me.panel2BottomSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblAssetName
        '
        resources.ApplyResources(Me.lblAssetName, "lblAssetName")
        Me.lblAssetName.AutoEllipsis = True
        Me.lblAssetName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAssetName.Name = "lblAssetName"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'PanelBottom
        '
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.testSetupSC)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'testSetupSC
        '
        Me.testSetupSC.BackColor = System.Drawing.SystemColors.Control
        Me.testSetupSC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.testSetupSC, "testSetupSC")
        Me.testSetupSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.testSetupSC.Name = "testSetupSC"
        '
        'testSetupSC.Panel1
        '
        Me.testSetupSC.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.testSetupSC.Panel1.Controls.Add(Me.lblTestLocation)
        Me.testSetupSC.Panel1.Controls.Add(Me.cboTestLocation)
        Me.testSetupSC.Panel1.Controls.Add(Me.BtnTestLoc)
        '
        'testSetupSC.Panel2
        '
        Me.testSetupSC.Panel2.Controls.Add(Me.PanelForms)
        '
        'lblTestLocation
        '
        resources.ApplyResources(Me.lblTestLocation, "lblTestLocation")
        Me.lblTestLocation.Name = "lblTestLocation"
        '
        'cboTestLocation
        '
        Me.cboTestLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboTestLocation, "cboTestLocation")
        Me.cboTestLocation.Name = "cboTestLocation"
        '
        'BtnTestLoc
        '
        resources.ApplyResources(Me.BtnTestLoc, "BtnTestLoc")
        Me.BtnTestLoc.Name = "BtnTestLoc"
        '
        'PanelForms
        '
        Me.PanelForms.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.PanelForms, "PanelForms")
        Me.PanelForms.Name = "PanelForms"
        '
        'resetAssetTSBtn
        '
        resources.ApplyResources(Me.resetAssetTSBtn, "resetAssetTSBtn")
        Me.resetAssetTSBtn.Name = "resetAssetTSBtn"
        Me.resetAssetTSBtn.Tag = ""
        '
        'ButtonReset
        '
        resources.ApplyResources(Me.ButtonReset, "ButtonReset")
        Me.ButtonReset.Name = "ButtonReset"
        '
        'BottonSave
        '
        resources.ApplyResources(Me.BottonSave, "BottonSave")
        Me.BottonSave.Name = "BottonSave"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'ButtonTest
        '
        resources.ApplyResources(Me.ButtonTest, "ButtonTest")
        Me.ButtonTest.Name = "ButtonTest"
        '
        'ConditionCodeControl1
        '
        resources.ApplyResources(Me.ConditionCodeControl1, "ConditionCodeControl1")
        Me.ConditionCodeControl1.AssetDS = Nothing
        Me.ConditionCodeControl1.HealthColor = System.Drawing.Color.Empty
        Me.ConditionCodeControl1.HealthLevelID = 0
        Me.ConditionCodeControl1.HealthName = Nothing
        Me.ConditionCodeControl1.Name = "ConditionCodeControl1"
        Me.ConditionCodeControl1.References = Nothing
        Me.ConditionCodeControl1.SelectedAsset = Nothing
        '
        'PanelNP
        '
        resources.ApplyResources(Me.PanelNP, "PanelNP")
        Me.PanelNP.BackColor = System.Drawing.Color.White
        Me.PanelNP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelNP.Name = "PanelNP"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pnlSelection)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'pnlSelection
        '
        Me.pnlSelection.Controls.Add(Me.panel2SC)
        resources.ApplyResources(Me.pnlSelection, "pnlSelection")
        Me.pnlSelection.Name = "pnlSelection"
        '
        'panel2SC
        '
        resources.ApplyResources(Me.panel2SC, "panel2SC")
        Me.panel2SC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.panel2SC.Name = "panel2SC"
        '
        'panel2SC.Panel1
        '
        Me.panel2SC.Panel1.Controls.Add(Me.TabTechClass)
        '
        'panel2SC.Panel2
        '
        Me.panel2SC.Panel2.Controls.Add(Me.panel2BottomSC)
        '
        'ListTestType
        '
        Me.ListTestType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.ListTestType, "ListTestType")
        Me.ListTestType.Name = "ListTestType"
        '
        'TabSection
        '
        resources.ApplyResources(Me.TabSection, "TabSection")
        Me.TabSection.Multiline = True
        Me.TabSection.Name = "TabSection"
        Me.TabSection.SelectedIndex = 0
        '
        'TabTechClass
        '
        resources.ApplyResources(Me.TabTechClass, "TabTechClass")
        Me.TabTechClass.Name = "TabTechClass"
        Me.TabTechClass.SelectedIndex = 0
        '
        'rtbPreTestNotes
        '
        Me.rtbPreTestNotes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.rtbPreTestNotes, "rtbPreTestNotes")
        Me.rtbPreTestNotes.Name = "rtbPreTestNotes"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        '
        'panel2BottomSC
        '
        resources.ApplyResources(Me.panel2BottomSC, "panel2BottomSC")
        Me.panel2BottomSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.panel2BottomSC.Name = "panel2BottomSC"
        '
        'panel2BottomSC.Panel1
        '
        Me.panel2BottomSC.Panel1.Controls.Add(Me.TabSection)
        '
        'panel2BottomSC.Panel2
        '
        Me.panel2BottomSC.Panel2.Controls.Add(Me.ListTestType)
        '
        'FormTestSelection
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.resetAssetTSBtn)
        Me.Controls.Add(Me.ConditionCodeControl1)
        Me.Controls.Add(Me.ButtonTest)
        Me.Controls.Add(Me.BottonSave)
        Me.Controls.Add(Me.ButtonReset)
        Me.Controls.Add(Me.lblAssetName)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.rtbPreTestNotes)
        Me.Controls.Add(Me.PanelNP)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.PanelBottom)
        Me.Menu = Me.MainMenu1
        Me.Name = "FormTestSelection"
        Me.PanelBottom.ResumeLayout(False)
        Me.testSetupSC.Panel1.ResumeLayout(False)
        Me.testSetupSC.Panel1.PerformLayout()
        Me.testSetupSC.Panel2.ResumeLayout(False)
        CType(Me.testSetupSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.testSetupSC.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlSelection.ResumeLayout(False)
        Me.panel2SC.Panel1.ResumeLayout(False)
        Me.panel2SC.Panel2.ResumeLayout(False)
        CType(Me.panel2SC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panel2SC.ResumeLayout(False)
        Me.panel2BottomSC.Panel1.ResumeLayout(False)
        Me.panel2BottomSC.Panel2.ResumeLayout(False)
        CType(Me.panel2BottomSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panel2BottomSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
