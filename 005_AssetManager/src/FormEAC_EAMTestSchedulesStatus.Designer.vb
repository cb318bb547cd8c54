<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEAC_EAMTestSchedulesStatus
    Inherits Global.belmemex.util.BelmemexForm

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.EAMName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EAMID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TestStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TestSchedule = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NextTest = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NextTestType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TestMode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateTimeStart = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateTimeEnd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TestInterval = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SaveInterval = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EAMName, Me.EAMID, Me.TestStatus, Me.TestSchedule, Me.NextTest, Me.NextTestType, Me.TestMode, Me.DateTimeStart, Me.DateTimeEnd, Me.TestInterval, Me.SaveInterval})
        Me.DataGridView1.Location = New System.Drawing.Point(6, 38)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(1243, 360)
        Me.DataGridView1.TabIndex = 168
        '
        'EAMName
        '
        Me.EAMName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EAMName.DefaultCellStyle = DataGridViewCellStyle1
        Me.EAMName.HeaderText = "EAMName"
        Me.EAMName.Name = "EAMName"
        Me.EAMName.Width = 83
        '
        'EAMID
        '
        Me.EAMID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.EAMID.HeaderText = "EAMID"
        Me.EAMID.Name = "EAMID"
        Me.EAMID.Width = 66
        '
        'TestStatus
        '
        Me.TestStatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.TestStatus.HeaderText = "Test Status"
        Me.TestStatus.Name = "TestStatus"
        Me.TestStatus.Width = 79
        '
        'TestSchedule
        '
        Me.TestSchedule.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.TestSchedule.HeaderText = "Test Schedule"
        Me.TestSchedule.Name = "TestSchedule"
        Me.TestSchedule.Width = 93
        '
        'NextTest
        '
        Me.NextTest.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.NextTest.HeaderText = "Next Test"
        Me.NextTest.Name = "NextTest"
        Me.NextTest.Width = 72
        '
        'NextTestType
        '
        Me.NextTestType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.NextTestType.HeaderText = "Next Test Type"
        Me.NextTestType.Name = "NextTestType"
        Me.NextTestType.Width = 96
        '
        'TestMode
        '
        Me.TestMode.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.TestMode.HeaderText = "Test Mode"
        Me.TestMode.Name = "TestMode"
        Me.TestMode.Width = 77
        '
        'DateTimeStart
        '
        Me.DateTimeStart.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DateTimeStart.HeaderText = "Dat/Time Start"
        Me.DateTimeStart.Name = "DateTimeStart"
        Me.DateTimeStart.Width = 94
        '
        'DateTimeEnd
        '
        Me.DateTimeEnd.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DateTimeEnd.HeaderText = "Date/Time End"
        Me.DateTimeEnd.Name = "DateTimeEnd"
        Me.DateTimeEnd.Width = 96
        '
        'TestInterval
        '
        Me.TestInterval.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.TestInterval.HeaderText = "Test Interval"
        Me.TestInterval.Name = "TestInterval"
        Me.TestInterval.Width = 84
        '
        'SaveInterval
        '
        Me.SaveInterval.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.SaveInterval.HeaderText = "Save Interval"
        Me.SaveInterval.Name = "SaveInterval"
        Me.SaveInterval.Width = 87
        '
        'btnSave
        '
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(1022, 422)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(128, 42)
        Me.btnSave.TabIndex = 167
        Me.btnSave.Text = "Create New Schedule"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(1156, 422)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(93, 42)
        Me.btnClose.TabIndex = 166
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Gold
        Me.Button1.Location = New System.Drawing.Point(6, 422)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 42)
        Me.Button1.TabIndex = 169
        Me.Button1.Text = "VIEW NETWORK USAGE"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(7, 0)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(258, 24)
        Me.lblTitle.TabIndex = 165
        Me.lblTitle.Text = "PdMAEYE Test Schedule Status"
        '
        'FormEAC_EAMTestScheduleStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1267, 485)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "FormEAC_EAMTestScheduleStatus"
        Me.Text = "FormEAC_EAMTestScheduleStatus"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents EAMName As DataGridViewTextBoxColumn
    Friend WithEvents EAMID As DataGridViewTextBoxColumn
    Friend WithEvents TestStatus As DataGridViewTextBoxColumn
    Friend WithEvents TestSchedule As DataGridViewTextBoxColumn
    Friend WithEvents NextTest As DataGridViewTextBoxColumn
    Friend WithEvents NextTestType As DataGridViewTextBoxColumn
    Friend WithEvents TestMode As DataGridViewTextBoxColumn
    Friend WithEvents DateTimeStart As DataGridViewTextBoxColumn
    Friend WithEvents DateTimeEnd As DataGridViewTextBoxColumn
    Friend WithEvents TestInterval As DataGridViewTextBoxColumn
    Friend WithEvents SaveInterval As DataGridViewTextBoxColumn
    Friend WithEvents btnSave As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents lblTitle As Label
End Class
