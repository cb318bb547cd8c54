<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAssetAA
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelAlarm As System.Windows.Forms.Label
    Friend WithEvents CautionLabel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents TabControlMotorSection As System.Windows.Forms.TabControl
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TextBoxAlarmBelow6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlertBelow2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlarmAbove5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlertAbove1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlarmAbovePercent7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlertAbovePercent3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlarmBelowPercent8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxAlertBelowPercent4 As System.Windows.Forms.TextBox
    Friend WithEvents LabelEu1 As System.Windows.Forms.Label
    Friend WithEvents LabelEu2 As System.Windows.Forms.Label
    Friend WithEvents LabelEu6 As System.Windows.Forms.Label
    Friend WithEvents LabelEu5 As System.Windows.Forms.Label
    Friend WithEvents LabelEu4 As System.Windows.Forms.Label
    Friend WithEvents LabelEu8 As System.Windows.Forms.Label
    Friend WithEvents LabelEu3 As System.Windows.Forms.Label
    Friend WithEvents LabelEu7 As System.Windows.Forms.Label
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents PanelNP As System.Windows.Forms.Panel
    Friend WithEvents resetAAFromModelBtn As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAssetAA))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PanelNP = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TabControlMotorSection = New System.Windows.Forms.TabControl()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.resetAAFromModelBtn = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelEu7 = New System.Windows.Forms.Label()
        Me.LabelEu3 = New System.Windows.Forms.Label()
        Me.LabelEu8 = New System.Windows.Forms.Label()
        Me.LabelEu4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmAbovePercent7 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertAbovePercent3 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmBelowPercent8 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertBelowPercent4 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LabelEu5 = New System.Windows.Forms.Label()
        Me.LabelEu6 = New System.Windows.Forms.Label()
        Me.LabelEu2 = New System.Windows.Forms.Label()
        Me.LabelEu1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmAbove5 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertAbove1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBoxAlarmBelow6 = New System.Windows.Forms.TextBox()
        Me.TextBoxAlertBelow2 = New System.Windows.Forms.TextBox()
        Me.LabelAlarm = New System.Windows.Forms.Label()
        Me.CautionLabel = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.Control
        Me.Panel4.Controls.Add(Me.PanelNP)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'PanelNP
        '
        Me.PanelNP.BackColor = System.Drawing.Color.White
        Me.PanelNP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.PanelNP, "PanelNP")
        Me.PanelNP.Name = "PanelNP"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Desktop
        Me.Panel2.Controls.Add(Me.TabControlMotorSection)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'TabControlMotorSection
        '
        resources.ApplyResources(Me.TabControlMotorSection, "TabControlMotorSection")
        Me.TabControlMotorSection.Name = "TabControlMotorSection"
        Me.TabControlMotorSection.SelectedIndex = 0
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.Controls.Add(Me.resetAAFromModelBtn)
        Me.Panel3.Controls.Add(Me.ButtonOK)
        Me.Panel3.Controls.Add(Me.ButtonApply)
        Me.Panel3.Controls.Add(Me.ButtonExit)
        Me.Panel3.Controls.Add(Me.GroupBox1)
        Me.Panel3.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'resetAAFromModelBtn
        '
        resources.ApplyResources(Me.resetAAFromModelBtn, "resetAAFromModelBtn")
        Me.resetAAFromModelBtn.Name = "resetAAFromModelBtn"
        Me.resetAAFromModelBtn.Tag = ""
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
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
        'LabelEu7
        '
        resources.ApplyResources(Me.LabelEu7, "LabelEu7")
        Me.LabelEu7.Name = "LabelEu7"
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
        'LabelEu4
        '
        resources.ApplyResources(Me.LabelEu4, "LabelEu4")
        Me.LabelEu4.Name = "LabelEu4"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBoxAlarmAbovePercent7
        '
        resources.ApplyResources(Me.TextBoxAlarmAbovePercent7, "TextBoxAlarmAbovePercent7")
        Me.TextBoxAlarmAbovePercent7.Name = "TextBoxAlarmAbovePercent7"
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
        'TextBoxAlarmBelowPercent8
        '
        resources.ApplyResources(Me.TextBoxAlarmBelowPercent8, "TextBoxAlarmBelowPercent8")
        Me.TextBoxAlarmBelowPercent8.Name = "TextBoxAlarmBelowPercent8"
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
        'LabelEu5
        '
        resources.ApplyResources(Me.LabelEu5, "LabelEu5")
        Me.LabelEu5.Name = "LabelEu5"
        '
        'LabelEu6
        '
        resources.ApplyResources(Me.LabelEu6, "LabelEu6")
        Me.LabelEu6.Name = "LabelEu6"
        '
        'LabelEu2
        '
        resources.ApplyResources(Me.LabelEu2, "LabelEu2")
        Me.LabelEu2.Name = "LabelEu2"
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
        'LabelAlarm
        '
        resources.ApplyResources(Me.LabelAlarm, "LabelAlarm")
        Me.LabelAlarm.Name = "LabelAlarm"
        '
        'CautionLabel
        '
        resources.ApplyResources(Me.CautionLabel, "CautionLabel")
        Me.CautionLabel.Name = "CautionLabel"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageList1, "ImageList1")
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'FormAssetAA
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "FormAssetAA"
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
