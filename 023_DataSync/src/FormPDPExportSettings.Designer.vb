<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPDPExportSettings
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPDPExportSettings))
        Me.testTypeCLB = New System.Windows.Forms.CheckedListBox()
        Me.saveBtn = New System.Windows.Forms.Button()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.chaeckAllTestCB = New System.Windows.Forms.CheckBox()
        Me.testSourceCB = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.maxDataUsageTB = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.maxDataUsageLimitCB = New System.Windows.Forms.CheckBox()
        Me.getLastTestsCB = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.getLastTestTB = New System.Windows.Forms.TextBox()
        Me.getBaseLineOnlyCB = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.testTechTypeCB = New System.Windows.Forms.ComboBox()
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.testPriorityCB = New System.Windows.Forms.ComboBox()
        Me.changePriorityBtn = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'testTypeCLB
        '
        Me.testTypeCLB.FormattingEnabled = True
        resources.ApplyResources(Me.testTypeCLB, "testTypeCLB")
        Me.testTypeCLB.Name = "testTypeCLB"
        '
        'saveBtn
        '
        resources.ApplyResources(Me.saveBtn, "saveBtn")
        Me.saveBtn.Name = "saveBtn"
        Me.saveBtn.UseVisualStyleBackColor = True
        '
        'cancelBtn
        '
        resources.ApplyResources(Me.cancelBtn, "cancelBtn")
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'chaeckAllTestCB
        '
        resources.ApplyResources(Me.chaeckAllTestCB, "chaeckAllTestCB")
        Me.chaeckAllTestCB.Name = "chaeckAllTestCB"
        Me.chaeckAllTestCB.UseVisualStyleBackColor = True
        '
        'testSourceCB
        '
        Me.testSourceCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.testSourceCB.FormattingEnabled = True
        resources.ApplyResources(Me.testSourceCB, "testSourceCB")
        Me.testSourceCB.Name = "testSourceCB"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'maxDataUsageTB
        '
        resources.ApplyResources(Me.maxDataUsageTB, "maxDataUsageTB")
        Me.maxDataUsageTB.Name = "maxDataUsageTB"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'maxDataUsageLimitCB
        '
        resources.ApplyResources(Me.maxDataUsageLimitCB, "maxDataUsageLimitCB")
        Me.maxDataUsageLimitCB.Name = "maxDataUsageLimitCB"
        Me.maxDataUsageLimitCB.UseVisualStyleBackColor = True
        '
        'getLastTestsCB
        '
        resources.ApplyResources(Me.getLastTestsCB, "getLastTestsCB")
        Me.getLastTestsCB.Name = "getLastTestsCB"
        Me.getLastTestsCB.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'getLastTestTB
        '
        resources.ApplyResources(Me.getLastTestTB, "getLastTestTB")
        Me.getLastTestTB.Name = "getLastTestTB"
        '
        'getBaseLineOnlyCB
        '
        resources.ApplyResources(Me.getBaseLineOnlyCB, "getBaseLineOnlyCB")
        Me.getBaseLineOnlyCB.Name = "getBaseLineOnlyCB"
        Me.getBaseLineOnlyCB.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'testTechTypeCB
        '
        Me.testTechTypeCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.testTechTypeCB.FormattingEnabled = True
        resources.ApplyResources(Me.testTechTypeCB, "testTechTypeCB")
        Me.testTechTypeCB.Name = "testTechTypeCB"
        '
        'mainSC
        '
        resources.ApplyResources(Me.mainSC, "mainSC")
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.mainSC.Name = "mainSC"
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.GroupBox2)
        Me.mainSC.Panel1.Controls.Add(Me.GroupBox1)
        Me.mainSC.Panel1.Controls.Add(Me.Label4)
        Me.mainSC.Panel1.Controls.Add(Me.testTechTypeCB)
        Me.mainSC.Panel1.Controls.Add(Me.getBaseLineOnlyCB)
        Me.mainSC.Panel1.Controls.Add(Me.testSourceCB)
        Me.mainSC.Panel1.Controls.Add(Me.getLastTestsCB)
        Me.mainSC.Panel1.Controls.Add(Me.Label1)
        Me.mainSC.Panel1.Controls.Add(Me.Label2)
        Me.mainSC.Panel1.Controls.Add(Me.getLastTestTB)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.saveBtn)
        Me.mainSC.Panel2.Controls.Add(Me.cancelBtn)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.maxDataUsageLimitCB)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.maxDataUsageTB)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.testPriorityCB)
        Me.GroupBox1.Controls.Add(Me.changePriorityBtn)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.chaeckAllTestCB)
        Me.GroupBox1.Controls.Add(Me.testTypeCLB)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'testPriorityCB
        '
        Me.testPriorityCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.testPriorityCB.FormattingEnabled = True
        resources.ApplyResources(Me.testPriorityCB, "testPriorityCB")
        Me.testPriorityCB.Name = "testPriorityCB"
        '
        'changePriorityBtn
        '
        resources.ApplyResources(Me.changePriorityBtn, "changePriorityBtn")
        Me.changePriorityBtn.Name = "changePriorityBtn"
        Me.changePriorityBtn.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'FormPDPExportSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.mainSC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "FormPDPExportSettings"
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel1.PerformLayout()
        Me.mainSC.Panel2.ResumeLayout(False)
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents testTypeCLB As CheckedListBox
    Friend WithEvents saveBtn As Button
    Friend WithEvents cancelBtn As Button
    Friend WithEvents chaeckAllTestCB As CheckBox
    Friend WithEvents testSourceCB As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents maxDataUsageTB As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents maxDataUsageLimitCB As CheckBox
    Friend WithEvents getLastTestsCB As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents getLastTestTB As TextBox
    Friend WithEvents getBaseLineOnlyCB As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents testTechTypeCB As ComboBox
    Friend WithEvents mainSC As SplitContainer
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents changePriorityBtn As Button
    Friend WithEvents testPriorityCB As ComboBox
End Class
