Namespace belmemex.assetmanager
Partial Class FormEAC_EAMTestSchedulesStatus
    Inherits Global.belmemex.util.BelmemexForm

    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents btnSave As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnCancelTest As Button
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEAC_EAMTestSchedulesStatus))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.EAMName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EAMID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TestStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.test_mode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnCancelTest = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EAMName, Me.EAMID, Me.TestStatus, Me.test_mode})
        resources.ApplyResources(Me.DataGridView1, "DataGridView1")
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        '
        'EAMName
        '
        Me.EAMName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EAMName.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.EAMName, "EAMName")
        Me.EAMName.Name = "EAMName"
        Me.EAMName.ReadOnly = True
        '
        'EAMID
        '
        Me.EAMID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        resources.ApplyResources(Me.EAMID, "EAMID")
        Me.EAMID.Name = "EAMID"
        Me.EAMID.ReadOnly = True
        '
        'TestStatus
        '
        Me.TestStatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        resources.ApplyResources(Me.TestStatus, "TestStatus")
        Me.TestStatus.Name = "TestStatus"
        Me.TestStatus.ReadOnly = True
        '
        'test_mode
        '
        resources.ApplyResources(Me.test_mode, "test_mode")
        Me.test_mode.Name = "test_mode"
        Me.test_mode.ReadOnly = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Gold
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.Name = "lblTitle"
        '
        'btnCancelTest
        '
        resources.ApplyResources(Me.btnCancelTest, "btnCancelTest")
        Me.btnCancelTest.Name = "btnCancelTest"
        Me.btnCancelTest.UseVisualStyleBackColor = True
        '
        'FormEAC_EAMTestSchedulesStatus
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnCancelTest)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "FormEAC_EAMTestSchedulesStatus"
        Me.TopMost = True
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents EAMName As DataGridViewTextBoxColumn
    Friend WithEvents EAMID As DataGridViewTextBoxColumn
    Friend WithEvents TestStatus As DataGridViewTextBoxColumn
    Friend WithEvents test_mode As DataGridViewTextBoxColumn
End Class
End Namespace
