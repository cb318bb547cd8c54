Partial Class MCEGoldRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MCEGoldRibbon))
        Me.MCEGoldTabAddIn = Me.Factory.CreateRibbonTab()
        Me.motorType = Me.Factory.CreateRibbonGroup()
        Me.motorTypeDropDown = Me.Factory.CreateRibbonDropDown()
        Me.sectionTypeDropDown = Me.Factory.CreateRibbonDropDown()
        Me.groupImages = Me.Factory.CreateRibbonGroup()
        Me.techClassDropDown = Me.Factory.CreateRibbonDropDown()
        Me.testTypeDropDown = Me.Factory.CreateRibbonDropDown()
        Me.Separator1 = Me.Factory.CreateRibbonSeparator()
        Me.chartTypeDropDown = Me.Factory.CreateRibbonDropDown()
        Me.availableSelectionDropDown = Me.Factory.CreateRibbonDropDown()
        Me.zoomOptionsDropDown = Me.Factory.CreateRibbonDropDown()
        Me.Separator2 = Me.Factory.CreateRibbonSeparator()
        Me.insertImgBtn = Me.Factory.CreateRibbonButton()
        Me.Separator3 = Me.Factory.CreateRibbonSeparator()
        Me.testTextFieldsDropDown = Me.Factory.CreateRibbonDropDown()
        Me.insertTestTBBtn = Me.Factory.CreateRibbonButton()
        Me.nameplateType = Me.Factory.CreateRibbonGroup()
        Me.groupTypeDropDown = Me.Factory.CreateRibbonDropDown()
        Me.namePlateTypeDropDown = Me.Factory.CreateRibbonDropDown()
        Me.insertNPTBBtn = Me.Factory.CreateRibbonButton()
        Me.Group1 = Me.Factory.CreateRibbonGroup()
        Me.agentFieldDropDown = Me.Factory.CreateRibbonDropDown()
        Me.insertAgentTBBtn = Me.Factory.CreateRibbonButton()
        Me.Separator4 = Me.Factory.CreateRibbonSeparator()
        Me.legendOptionsDropDown = Me.Factory.CreateRibbonDropDown()
        Me.MCEGoldTabAddIn.SuspendLayout()
        Me.motorType.SuspendLayout()
        Me.groupImages.SuspendLayout()
        Me.nameplateType.SuspendLayout()
        Me.Group1.SuspendLayout()
        '
        'MCEGoldTabAddIn
        '
        Me.MCEGoldTabAddIn.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.MCEGoldTabAddIn.Groups.Add(Me.motorType)
        Me.MCEGoldTabAddIn.Groups.Add(Me.groupImages)
        Me.MCEGoldTabAddIn.Groups.Add(Me.nameplateType)
        Me.MCEGoldTabAddIn.Groups.Add(Me.Group1)
        Me.MCEGoldTabAddIn.Label = "MCEGold"
        Me.MCEGoldTabAddIn.Name = "MCEGoldTabAddIn"
        '
        'motorType
        '
        Me.motorType.Items.Add(Me.motorTypeDropDown)
        Me.motorType.Items.Add(Me.sectionTypeDropDown)
        Me.motorType.Label = "Motor Type"
        Me.motorType.Name = "motorType"
        '
        'motorTypeDropDown
        '
        Me.motorTypeDropDown.Label = "Motor Type"
        Me.motorTypeDropDown.Name = "motorTypeDropDown"
        '
        'sectionTypeDropDown
        '
        Me.sectionTypeDropDown.Label = "Section Type"
        Me.sectionTypeDropDown.Name = "sectionTypeDropDown"
        '
        'groupImages
        '
        Me.groupImages.Items.Add(Me.techClassDropDown)
        Me.groupImages.Items.Add(Me.testTypeDropDown)
        Me.groupImages.Items.Add(Me.Separator1)
        Me.groupImages.Items.Add(Me.chartTypeDropDown)
        Me.groupImages.Items.Add(Me.availableSelectionDropDown)
        Me.groupImages.Items.Add(Me.Separator2)
        Me.groupImages.Items.Add(Me.legendOptionsDropDown)
        Me.groupImages.Items.Add(Me.zoomOptionsDropDown)
        Me.groupImages.Items.Add(Me.Separator4)
        Me.groupImages.Items.Add(Me.insertImgBtn)
        Me.groupImages.Items.Add(Me.Separator3)
        Me.groupImages.Items.Add(Me.testTextFieldsDropDown)
        Me.groupImages.Items.Add(Me.insertTestTBBtn)
        Me.groupImages.Label = "Test Data"
        Me.groupImages.Name = "groupImages"
        '
        'techClassDropDown
        '
        Me.techClassDropDown.Label = "Tech Class"
        Me.techClassDropDown.Name = "techClassDropDown"
        '
        'testTypeDropDown
        '
        Me.testTypeDropDown.Label = "Test Type"
        Me.testTypeDropDown.Name = "testTypeDropDown"
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        '
        'chartTypeDropDown
        '
        Me.chartTypeDropDown.Label = "Chart Type"
        Me.chartTypeDropDown.Name = "chartTypeDropDown"
        '
        'availableSelectionDropDown
        '
        Me.availableSelectionDropDown.Label = "Selections"
        Me.availableSelectionDropDown.Name = "availableSelectionDropDown"
        '
        'zoomOptionsDropDown
        '
        Me.zoomOptionsDropDown.Label = "Zoom"
        Me.zoomOptionsDropDown.Name = "zoomOptionsDropDown"
        '
        'Separator2
        '
        Me.Separator2.Name = "Separator2"
        '
        'insertImgBtn
        '
        Me.insertImgBtn.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.insertImgBtn.Image = CType(resources.GetObject("insertImgBtn.Image"), System.Drawing.Image)
        Me.insertImgBtn.Label = "Insert Image"
        Me.insertImgBtn.Name = "insertImgBtn"
        Me.insertImgBtn.ShowImage = True
        Me.insertImgBtn.SuperTip = "Insert Graph"
        '
        'Separator3
        '
        Me.Separator3.Name = "Separator3"
        '
        'testTextFieldsDropDown
        '
        Me.testTextFieldsDropDown.Label = "Fields"
        Me.testTextFieldsDropDown.Name = "testTextFieldsDropDown"
        '
        'insertTestTBBtn
        '
        Me.insertTestTBBtn.Image = My.Resources.Resources._15
        Me.insertTestTBBtn.Label = "Insert Field"
        Me.insertTestTBBtn.Name = "insertTestTBBtn"
        Me.insertTestTBBtn.ShowImage = True
        '
        'nameplateType
        '
        Me.nameplateType.Items.Add(Me.groupTypeDropDown)
        Me.nameplateType.Items.Add(Me.namePlateTypeDropDown)
        Me.nameplateType.Items.Add(Me.insertNPTBBtn)
        Me.nameplateType.Label = "Nameplate"
        Me.nameplateType.Name = "nameplateType"
        '
        'groupTypeDropDown
        '
        Me.groupTypeDropDown.Label = "Group Type"
        Me.groupTypeDropDown.Name = "groupTypeDropDown"
        '
        'namePlateTypeDropDown
        '
        Me.namePlateTypeDropDown.Label = "Field"
        Me.namePlateTypeDropDown.Name = "namePlateTypeDropDown"
        '
        'insertNPTBBtn
        '
        Me.insertNPTBBtn.Image = My.Resources.Resources._15
        Me.insertNPTBBtn.Label = "Insert Field"
        Me.insertNPTBBtn.Name = "insertNPTBBtn"
        Me.insertNPTBBtn.ShowImage = True
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.agentFieldDropDown)
        Me.Group1.Items.Add(Me.insertAgentTBBtn)
        Me.Group1.Label = "Agent"
        Me.Group1.Name = "Group1"
        '
        'agentFieldDropDown
        '
        Me.agentFieldDropDown.Label = "Field"
        Me.agentFieldDropDown.Name = "agentFieldDropDown"
        '
        'insertAgentTBBtn
        '
        Me.insertAgentTBBtn.Image = My.Resources.Resources._15
        Me.insertAgentTBBtn.Label = "Insert Field"
        Me.insertAgentTBBtn.Name = "insertAgentTBBtn"
        Me.insertAgentTBBtn.ShowImage = True
        '
        'Separator4
        '
        Me.Separator4.Name = "Separator4"
        '
        'legendOptionsDropDown
        '
        Me.legendOptionsDropDown.Label = "Legend"
        Me.legendOptionsDropDown.Name = "legendOptionsDropDown"
        '
        'MCEGoldRibbon
        '
        Me.Name = "MCEGoldRibbon"
        Me.RibbonType = "Microsoft.Word.Document"
        Me.Tabs.Add(Me.MCEGoldTabAddIn)
        Me.MCEGoldTabAddIn.ResumeLayout(False)
        Me.MCEGoldTabAddIn.PerformLayout()
        Me.motorType.ResumeLayout(False)
        Me.motorType.PerformLayout()
        Me.groupImages.ResumeLayout(False)
        Me.groupImages.PerformLayout()
        Me.nameplateType.ResumeLayout(False)
        Me.nameplateType.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()

    End Sub

    Friend WithEvents MCEGoldTabAddIn As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents groupImages As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents insertImgBtn As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents motorTypeDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents testTextFieldsDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents insertTestTBBtn As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents sectionTypeDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents techClassDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents Separator1 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents testTypeDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents chartTypeDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents Separator2 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents availableSelectionDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents motorType As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Separator3 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents nameplateType As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents groupTypeDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents namePlateTypeDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents insertNPTBBtn As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents agentFieldDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents insertAgentTBBtn As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents zoomOptionsDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents legendOptionsDropDown As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents Separator4 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
End Class
