<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormModelAA
    Inherits global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormModelAA))
        Me.TabControlMotorSection = New System.Windows.Forms.TabControl()
        Me.LabelEu2 = New System.Windows.Forms.Label()
        Me.LabelEu3 = New System.Windows.Forms.Label()
        Me.LabelEu8 = New System.Windows.Forms.Label()
        Me.LabelEu1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmAbove5 = New System.Windows.Forms.TextBox()
        Me.LabelEu7 = New System.Windows.Forms.Label()
        Me.TextBoxAlertAbove1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CautionLabel = New System.Windows.Forms.Label()
        Me.LabelEu4 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelAlarm = New System.Windows.Forms.Label()
        Me.TextBoxAlarmAbovePercent7 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlarmBelow6 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertBelow2 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertAbovePercent3 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelEu6 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmBelowPercent8 = New System.Windows.Forms.TextBox()
        Me.LabelEu5 = New System.Windows.Forms.Label()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.PanelNP = New System.Windows.Forms.Panel()
        Me.contentSC = New System.Windows.Forms.SplitContainer()
        Me.bodySC = New System.Windows.Forms.SplitContainer()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBoxAlertBelowPercent4 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.containerSC = New System.Windows.Forms.SplitContainer()
        CType(Me.contentSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.contentSC.Panel1.SuspendLayout()
        Me.contentSC.Panel2.SuspendLayout()
        Me.contentSC.SuspendLayout()
        CType(Me.bodySC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.bodySC.Panel1.SuspendLayout()
        Me.bodySC.Panel2.SuspendLayout()
        Me.bodySC.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.containerSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.containerSC.Panel2.SuspendLayout()
        Me.containerSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControlMotorSection
        '
        resources.ApplyResources(Me.TabControlMotorSection, "TabControlMotorSection")
        Me.TabControlMotorSection.Name = "TabControlMotorSection"
        Me.TabControlMotorSection.SelectedIndex = 0
        '
        'LabelEu2
        '
        resources.ApplyResources(Me.LabelEu2, "LabelEu2")
        Me.LabelEu2.Name = "LabelEu2"
        '
        'LabelEu3
        '
        resources.ApplyResources(Me.LabelEu3, "LabelEu3")
        Me.LabelEu3.Name = "LabelEu3"
        '
        'LabelEu8
        '
        resources.ApplyResources(Me.LabelEu8, "LabelEu8")
        Me.LabelEu8.Name = "LabelEu8"
        '
        'LabelEu1
        '
        resources.ApplyResources(Me.LabelEu1, "LabelEu1")
        Me.LabelEu1.Name = "LabelEu1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBoxAlarmAbove5
        '
        resources.ApplyResources(Me.TextBoxAlarmAbove5, "TextBoxAlarmAbove5")
        Me.TextBoxAlarmAbove5.Name = "TextBoxAlarmAbove5"
        '
        'LabelEu7
        '
        resources.ApplyResources(Me.LabelEu7, "LabelEu7")
        Me.LabelEu7.Name = "LabelEu7"
        '
        'TextBoxAlertAbove1
        '
        resources.ApplyResources(Me.TextBoxAlertAbove1, "TextBoxAlertAbove1")
        Me.TextBoxAlertAbove1.Name = "TextBoxAlertAbove1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'CautionLabel
        '
        resources.ApplyResources(Me.CautionLabel, "CautionLabel")
        Me.CautionLabel.Name = "CautionLabel"
        '
        'LabelEu4
        '
        resources.ApplyResources(Me.LabelEu4, "LabelEu4")
        Me.LabelEu4.Name = "LabelEu4"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageList1, "ImageList1")
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'LabelAlarm
        '
        resources.ApplyResources(Me.LabelAlarm, "LabelAlarm")
        Me.LabelAlarm.Name = "LabelAlarm"
        '
        'TextBoxAlarmAbovePercent7
        '
        resources.ApplyResources(Me.TextBoxAlarmAbovePercent7, "TextBoxAlarmAbovePercent7")
        Me.TextBoxAlarmAbovePercent7.Name = "TextBoxAlarmAbovePercent7"
        '
        'TextBoxAlarmBelow6
        '
        resources.ApplyResources(Me.TextBoxAlarmBelow6, "TextBoxAlarmBelow6")
        Me.TextBoxAlarmBelow6.Name = "TextBoxAlarmBelow6"
        '
        'TextBoxAlertBelow2
        '
        resources.ApplyResources(Me.TextBoxAlertBelow2, "TextBoxAlertBelow2")
        Me.TextBoxAlertBelow2.Name = "TextBoxAlertBelow2"
        '
        'TextBoxAlertAbovePercent3
        '
        resources.ApplyResources(Me.TextBoxAlertAbovePercent3, "TextBoxAlertAbovePercent3")
        Me.TextBoxAlertAbovePercent3.Name = "TextBoxAlertAbovePercent3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'LabelEu6
        '
        resources.ApplyResources(Me.LabelEu6, "LabelEu6")
        Me.LabelEu6.Name = "LabelEu6"
        '
        'TextBoxAlarmBelowPercent8
        '
        resources.ApplyResources(Me.TextBoxAlarmBelowPercent8, "TextBoxAlarmBelowPercent8")
        Me.TextBoxAlarmBelowPercent8.Name = "TextBoxAlarmBelowPercent8"
        '
        'LabelEu5
        '
        resources.ApplyResources(Me.LabelEu5, "LabelEu5")
        Me.LabelEu5.Name = "LabelEu5"
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        '
        'PanelNP
        '
        Me.PanelNP.BackColor = System.Drawing.Color.White
        Me.PanelNP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.PanelNP, "PanelNP")
        Me.PanelNP.Name = "PanelNP"
        '
        'contentSC
        '
        resources.ApplyResources(Me.contentSC, "contentSC")
        Me.contentSC.Name = "contentSC"
        '
        'contentSC.Panel1
        '
        Me.contentSC.Panel1.Controls.Add(Me.TabControlMotorSection)
        '
        'contentSC.Panel2
        '
        Me.contentSC.Panel2.Controls.Add(Me.PanelNP)
        '
        'bodySC
        '
        resources.ApplyResources(Me.bodySC, "bodySC")
        Me.bodySC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.bodySC.Name = "bodySC"
        '
        'bodySC.Panel1
        '
        Me.bodySC.Panel1.Controls.Add(Me.contentSC)
        '
        'bodySC.Panel2
        '
        Me.bodySC.Panel2.Controls.Add(Me.ButtonOK)
        Me.bodySC.Panel2.Controls.Add(Me.ButtonApply)
        Me.bodySC.Panel2.Controls.Add(Me.ButtonExit)
        Me.bodySC.Panel2.Controls.Add(Me.GroupBox1)
        Me.bodySC.Panel2.Controls.Add(Me.GroupBox2)
        '
        'ButtonApply
        '
        resources.ApplyResources(Me.ButtonApply, "ButtonApply")
        Me.ButtonApply.Name = "ButtonApply"
        '
        'ButtonExit
        '
        resources.ApplyResources(Me.ButtonExit, "ButtonExit")
        Me.ButtonExit.Name = "ButtonExit"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelEu7)
        Me.GroupBox1.Controls.Add(Me.LabelEu3)
        Me.GroupBox1.Controls.Add(Me.LabelEu8)
        Me.GroupBox1.Controls.Add(Me.LabelEu4)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBoxAlarmAbovePercent7)
        Me.GroupBox1.Controls.Add(Me.TextBoxAlertAbovePercent3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBoxAlarmBelowPercent8)
        Me.GroupBox1.Controls.Add(Me.TextBoxAlertBelowPercent4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TextBoxAlertBelowPercent4
        '
        resources.ApplyResources(Me.TextBoxAlertBelowPercent4, "TextBoxAlertBelowPercent4")
        Me.TextBoxAlertBelowPercent4.Name = "TextBoxAlertBelowPercent4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelEu5)
        Me.GroupBox2.Controls.Add(Me.LabelEu6)
        Me.GroupBox2.Controls.Add(Me.LabelEu2)
        Me.GroupBox2.Controls.Add(Me.LabelEu1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.TextBoxAlarmAbove5)
        Me.GroupBox2.Controls.Add(Me.TextBoxAlertAbove1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.TextBoxAlarmBelow6)
        Me.GroupBox2.Controls.Add(Me.TextBoxAlertBelow2)
        Me.GroupBox2.Controls.Add(Me.LabelAlarm)
        Me.GroupBox2.Controls.Add(Me.CautionLabel)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'containerSC
        '
        resources.ApplyResources(Me.containerSC, "containerSC")
        Me.containerSC.Name = "containerSC"
        '
        'containerSC.Panel2
        '
        Me.containerSC.Panel2.Controls.Add(Me.bodySC)
        '
        'FormModelAA
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.containerSC)
        Me.Name = "FormModelAA"
        Me.contentSC.Panel1.ResumeLayout(False)
        Me.contentSC.Panel2.ResumeLayout(False)
        CType(Me.contentSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.contentSC.ResumeLayout(False)
        Me.bodySC.Panel1.ResumeLayout(False)
        Me.bodySC.Panel2.ResumeLayout(False)
        CType(Me.bodySC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.bodySC.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.containerSC.Panel2.ResumeLayout(False)
        CType(Me.containerSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.containerSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControlMotorSection As TabControl
    Friend WithEvents LabelEu2 As Label
    Friend WithEvents LabelEu3 As Label
    Friend WithEvents LabelEu8 As Label
    Friend WithEvents LabelEu1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBoxAlarmAbove5 As TextBox
    Friend WithEvents LabelEu7 As Label
    Friend WithEvents TextBoxAlertAbove1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents CautionLabel As Label
    Friend WithEvents LabelEu4 As Label
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Label1 As Label
    Friend WithEvents LabelAlarm As Label
    Friend WithEvents TextBoxAlarmAbovePercent7 As TextBox
    Friend WithEvents TextBoxAlarmBelow6 As TextBox
    Friend WithEvents TextBoxAlertBelow2 As TextBox
    Friend WithEvents TextBoxAlertAbovePercent3 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents LabelEu6 As Label
    Friend WithEvents TextBoxAlarmBelowPercent8 As TextBox
    Friend WithEvents LabelEu5 As Label
    Friend WithEvents ButtonOK As Button
    Friend WithEvents PanelNP As Panel
    Friend WithEvents contentSC As SplitContainer
    Friend WithEvents bodySC As SplitContainer
    Friend WithEvents ButtonApply As Button
    Friend WithEvents ButtonExit As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TextBoxAlertBelowPercent4 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents containerSC As SplitContainer
End Class
