Namespace belmemex.assetmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEAMChannelTestSelection
    Inherits Global.belmemex.util.BelmemexForm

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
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
    Friend WithEvents pnlSelection As System.Windows.Forms.Panel
    Friend WithEvents rtbPreTestNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents resetAssetTSBtn As System.Windows.Forms.Button
    Friend WithEvents lblSegmentName As System.Windows.Forms.Label
    Friend WithEvents testSetupSC As System.Windows.Forms.SplitContainer
    Public WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents configSCMBtn As System.Windows.Forms.Button
    Friend WithEvents configSCMCB As System.Windows.Forms.CheckBox
    Friend WithEvents lblTestLocation As System.Windows.Forms.Label
    Friend WithEvents PanelPowerSource As System.Windows.Forms.Panel
    Friend WithEvents cboCarrierFreq As System.Windows.Forms.ComboBox
    Friend WithEvents lblCarrierFreq As System.Windows.Forms.Label
    Friend WithEvents PanelInrushPreTrigger2 As System.Windows.Forms.Panel
    Friend WithEvents rtfTriggerLevel As System.Windows.Forms.RichTextBox
    Friend WithEvents lblTriggerFactor As System.Windows.Forms.Label
    Friend WithEvents cboTriggerFactor As System.Windows.Forms.ComboBox
    Friend WithEvents PanelInRushTop2 As System.Windows.Forms.Panel
    Friend WithEvents cboPreTriggerLength As System.Windows.Forms.ComboBox
    Friend WithEvents lblTriggerType As System.Windows.Forms.Label
    Friend WithEvents lblTriggerLength As System.Windows.Forms.Label
    Friend WithEvents cboTriggerType As System.Windows.Forms.ComboBox
    Friend WithEvents cboCaptureLength As System.Windows.Forms.ComboBox
    Friend WithEvents lblChannel As System.Windows.Forms.Label
    Friend WithEvents lblCaptureLength As System.Windows.Forms.Label
    Friend WithEvents cboTriggerChannel As System.Windows.Forms.ComboBox
    Friend WithEvents PanelCaptureType2 As System.Windows.Forms.Panel
    Friend WithEvents cboCaptureType As System.Windows.Forms.ComboBox
    Friend WithEvents lblCaptureType As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEAMChannelTestSelection))
        Me.lblSegmentName = New System.Windows.Forms.Label()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.testSetupSC = New System.Windows.Forms.SplitContainer()
        Me.lblTestLocation = New System.Windows.Forms.Label()
        Me.cboTestLocation = New System.Windows.Forms.ComboBox()
        Me.BtnTestLoc = New System.Windows.Forms.Button()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.PanelInrushPreTrigger2 = New System.Windows.Forms.Panel()
        Me.rtfTriggerLevel = New System.Windows.Forms.RichTextBox()
        Me.lblTriggerFactor = New System.Windows.Forms.Label()
        Me.cboTriggerFactor = New System.Windows.Forms.ComboBox()
        Me.PanelInRushTop2 = New System.Windows.Forms.Panel()
        Me.cboPreTriggerLength = New System.Windows.Forms.ComboBox()
        Me.lblTriggerType = New System.Windows.Forms.Label()
        Me.lblTriggerLength = New System.Windows.Forms.Label()
        Me.cboTriggerType = New System.Windows.Forms.ComboBox()
        Me.cboCaptureLength = New System.Windows.Forms.ComboBox()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.lblCaptureLength = New System.Windows.Forms.Label()
        Me.cboTriggerChannel = New System.Windows.Forms.ComboBox()
        Me.PanelCaptureType2 = New System.Windows.Forms.Panel()
        Me.cboCaptureType = New System.Windows.Forms.ComboBox()
        Me.lblCaptureType = New System.Windows.Forms.Label()
        Me.PanelPowerSource = New System.Windows.Forms.Panel()
        Me.cboCarrierFreq = New System.Windows.Forms.ComboBox()
        Me.lblCarrierFreq = New System.Windows.Forms.Label()
        Me.configSCMCB = New System.Windows.Forms.CheckBox()
        Me.configSCMBtn = New System.Windows.Forms.Button()
        Me.resetAssetTSBtn = New System.Windows.Forms.Button()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.BottonSave = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonTest = New System.Windows.Forms.Button()
        Me.pnlSelection = New System.Windows.Forms.Panel()
        Me.ListTestType = New System.Windows.Forms.ListBox()
        Me.TabSection = New System.Windows.Forms.TabControl()
        Me.TabTechClass = New System.Windows.Forms.TabControl()
        Me.rtbPreTestNotes = New System.Windows.Forms.RichTextBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.PanelBottom.SuspendLayout()
        CType(Me.testSetupSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.testSetupSC.Panel1.SuspendLayout()
        Me.testSetupSC.Panel2.SuspendLayout()
        Me.testSetupSC.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelInrushPreTrigger2.SuspendLayout()
        Me.PanelInRushTop2.SuspendLayout()
        Me.PanelCaptureType2.SuspendLayout()
        Me.PanelPowerSource.SuspendLayout()
        Me.pnlSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSegmentName
        '
        resources.ApplyResources(Me.lblSegmentName, "lblSegmentName")
        Me.lblSegmentName.AutoEllipsis = True
        Me.lblSegmentName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSegmentName.Name = "lblSegmentName"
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
        Me.testSetupSC.Panel2.Controls.Add(Me.PanelMain)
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
        'PanelMain
        '
        Me.PanelMain.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMain.Controls.Add(Me.PanelInrushPreTrigger2)
        Me.PanelMain.Controls.Add(Me.PanelInRushTop2)
        Me.PanelMain.Controls.Add(Me.PanelCaptureType2)
        Me.PanelMain.Controls.Add(Me.PanelPowerSource)
        Me.PanelMain.Controls.Add(Me.configSCMCB)
        Me.PanelMain.Controls.Add(Me.configSCMBtn)
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'PanelInrushPreTrigger2
        '
        Me.PanelInrushPreTrigger2.Controls.Add(Me.rtfTriggerLevel)
        Me.PanelInrushPreTrigger2.Controls.Add(Me.lblTriggerFactor)
        Me.PanelInrushPreTrigger2.Controls.Add(Me.cboTriggerFactor)
        resources.ApplyResources(Me.PanelInrushPreTrigger2, "PanelInrushPreTrigger2")
        Me.PanelInrushPreTrigger2.Name = "PanelInrushPreTrigger2"
        '
        'rtfTriggerLevel
        '
        Me.rtfTriggerLevel.BackColor = System.Drawing.SystemColors.Control
        Me.rtfTriggerLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.rtfTriggerLevel, "rtfTriggerLevel")
        Me.rtfTriggerLevel.Name = "rtfTriggerLevel"
        '
        'lblTriggerFactor
        '
        Me.lblTriggerFactor.AutoEllipsis = True
        resources.ApplyResources(Me.lblTriggerFactor, "lblTriggerFactor")
        Me.lblTriggerFactor.Name = "lblTriggerFactor"
        '
        'cboTriggerFactor
        '
        Me.cboTriggerFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboTriggerFactor, "cboTriggerFactor")
        Me.cboTriggerFactor.Name = "cboTriggerFactor"
        '
        'PanelInRushTop2
        '
        Me.PanelInRushTop2.Controls.Add(Me.cboPreTriggerLength)
        Me.PanelInRushTop2.Controls.Add(Me.lblTriggerType)
        Me.PanelInRushTop2.Controls.Add(Me.lblTriggerLength)
        Me.PanelInRushTop2.Controls.Add(Me.cboTriggerType)
        Me.PanelInRushTop2.Controls.Add(Me.cboCaptureLength)
        Me.PanelInRushTop2.Controls.Add(Me.lblChannel)
        Me.PanelInRushTop2.Controls.Add(Me.lblCaptureLength)
        Me.PanelInRushTop2.Controls.Add(Me.cboTriggerChannel)
        resources.ApplyResources(Me.PanelInRushTop2, "PanelInRushTop2")
        Me.PanelInRushTop2.Name = "PanelInRushTop2"
        '
        'cboPreTriggerLength
        '
        Me.cboPreTriggerLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboPreTriggerLength, "cboPreTriggerLength")
        Me.cboPreTriggerLength.Name = "cboPreTriggerLength"
        '
        'lblTriggerType
        '
        Me.lblTriggerType.AutoEllipsis = True
        resources.ApplyResources(Me.lblTriggerType, "lblTriggerType")
        Me.lblTriggerType.Name = "lblTriggerType"
        '
        'lblTriggerLength
        '
        Me.lblTriggerLength.AutoEllipsis = True
        resources.ApplyResources(Me.lblTriggerLength, "lblTriggerLength")
        Me.lblTriggerLength.Name = "lblTriggerLength"
        '
        'cboTriggerType
        '
        Me.cboTriggerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboTriggerType, "cboTriggerType")
        Me.cboTriggerType.Name = "cboTriggerType"
        '
        'cboCaptureLength
        '
        Me.cboCaptureLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboCaptureLength, "cboCaptureLength")
        Me.cboCaptureLength.Name = "cboCaptureLength"
        '
        'lblChannel
        '
        Me.lblChannel.AutoEllipsis = True
        resources.ApplyResources(Me.lblChannel, "lblChannel")
        Me.lblChannel.Name = "lblChannel"
        '
        'lblCaptureLength
        '
        Me.lblCaptureLength.AutoEllipsis = True
        resources.ApplyResources(Me.lblCaptureLength, "lblCaptureLength")
        Me.lblCaptureLength.Name = "lblCaptureLength"
        '
        'cboTriggerChannel
        '
        Me.cboTriggerChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboTriggerChannel, "cboTriggerChannel")
        Me.cboTriggerChannel.Name = "cboTriggerChannel"
        '
        'PanelCaptureType2
        '
        Me.PanelCaptureType2.Controls.Add(Me.cboCaptureType)
        Me.PanelCaptureType2.Controls.Add(Me.lblCaptureType)
        resources.ApplyResources(Me.PanelCaptureType2, "PanelCaptureType2")
        Me.PanelCaptureType2.Name = "PanelCaptureType2"
        '
        'cboCaptureType
        '
        Me.cboCaptureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCaptureType.FormattingEnabled = True
        resources.ApplyResources(Me.cboCaptureType, "cboCaptureType")
        Me.cboCaptureType.Name = "cboCaptureType"
        '
        'lblCaptureType
        '
        resources.ApplyResources(Me.lblCaptureType, "lblCaptureType")
        Me.lblCaptureType.Name = "lblCaptureType"
        '
        'PanelPowerSource
        '
        Me.PanelPowerSource.Controls.Add(Me.cboCarrierFreq)
        Me.PanelPowerSource.Controls.Add(Me.lblCarrierFreq)
        resources.ApplyResources(Me.PanelPowerSource, "PanelPowerSource")
        Me.PanelPowerSource.Name = "PanelPowerSource"
        '
        'cboCarrierFreq
        '
        Me.cboCarrierFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboCarrierFreq, "cboCarrierFreq")
        Me.cboCarrierFreq.Name = "cboCarrierFreq"
        '
        'lblCarrierFreq
        '
        Me.lblCarrierFreq.AutoEllipsis = True
        resources.ApplyResources(Me.lblCarrierFreq, "lblCarrierFreq")
        Me.lblCarrierFreq.Name = "lblCarrierFreq"
        '
        'configSCMCB
        '
        resources.ApplyResources(Me.configSCMCB, "configSCMCB")
        Me.configSCMCB.Name = "configSCMCB"
        Me.configSCMCB.UseVisualStyleBackColor = True
        '
        'configSCMBtn
        '
        resources.ApplyResources(Me.configSCMBtn, "configSCMBtn")
        Me.configSCMBtn.Name = "configSCMBtn"
        Me.configSCMBtn.Tag = ""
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
        'pnlSelection
        '
        Me.pnlSelection.Controls.Add(Me.ListTestType)
        Me.pnlSelection.Controls.Add(Me.TabSection)
        Me.pnlSelection.Controls.Add(Me.TabTechClass)
        resources.ApplyResources(Me.pnlSelection, "pnlSelection")
        Me.pnlSelection.Name = "pnlSelection"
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
        'FormEAMChannelTestSelection
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlSelection)
        Me.Controls.Add(Me.resetAssetTSBtn)
        Me.Controls.Add(Me.ButtonTest)
        Me.Controls.Add(Me.BottonSave)
        Me.Controls.Add(Me.ButtonReset)
        Me.Controls.Add(Me.lblSegmentName)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.rtbPreTestNotes)
        Me.Controls.Add(Me.PanelBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Menu = Me.MainMenu1
        Me.Name = "FormEAMChannelTestSelection"
        Me.PanelBottom.ResumeLayout(False)
        Me.testSetupSC.Panel1.ResumeLayout(False)
        Me.testSetupSC.Panel1.PerformLayout()
        Me.testSetupSC.Panel2.ResumeLayout(False)
        CType(Me.testSetupSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.testSetupSC.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelMain.PerformLayout()
        Me.PanelInrushPreTrigger2.ResumeLayout(False)
        Me.PanelInrushPreTrigger2.PerformLayout()
        Me.PanelInRushTop2.ResumeLayout(False)
        Me.PanelInRushTop2.PerformLayout()
        Me.PanelCaptureType2.ResumeLayout(False)
        Me.PanelCaptureType2.PerformLayout()
        Me.PanelPowerSource.ResumeLayout(False)
        Me.PanelPowerSource.PerformLayout()
        Me.pnlSelection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
