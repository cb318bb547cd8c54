<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormUpdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormUpdate))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.secSqlRB = New System.Windows.Forms.RadioButton()
        Me.secWinRB = New System.Windows.Forms.RadioButton()
        Me.serverTB = New System.Windows.Forms.TextBox()
        Me.databaseTB = New System.Windows.Forms.TextBox()
        Me.serverLabel = New System.Windows.Forms.Label()
        Me.databaseLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.passwordLabel = New System.Windows.Forms.Label()
        Me.logInLabel = New System.Windows.Forms.Label()
        Me.passwordTB = New System.Windows.Forms.TextBox()
        Me.logInTB = New System.Windows.Forms.TextBox()
        Me.updateButton = New System.Windows.Forms.Button()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.closeBtn = New System.Windows.Forms.Button()
        Me.currentDBLabel = New System.Windows.Forms.Label()
        Me.detailStatusLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.currentStructureLabel = New System.Windows.Forms.Label()
        Me.currentUpdateLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.currentInsertLabel = New System.Windows.Forms.Label()
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dirSelectionBtn = New System.Windows.Forms.Button()
        Me.queueCloseFormBtn = New System.Windows.Forms.Button()
        Me.queueStatusLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.queueDBUpdateTB = New System.Windows.Forms.TextBox()
        Me.cancelQueueBtn = New System.Windows.Forms.Button()
        Me.startQueueBtn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.fileSelectionBtn = New System.Windows.Forms.Button()
        Me.fileListTV = New System.Windows.Forms.TreeView()
        Me.treeViewImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.dbNodeMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveDBFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1.SuspendLayout()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        Me.dbNodeMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.secSqlRB)
        Me.GroupBox1.Controls.Add(Me.secWinRB)
        Me.GroupBox1.Location = New System.Drawing.Point(303, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(149, 67)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Authentication Type"
        '
        'secSqlRB
        '
        Me.secSqlRB.AutoSize = True
        Me.secSqlRB.Checked = True
        Me.secSqlRB.Location = New System.Drawing.Point(3, 14)
        Me.secSqlRB.Name = "secSqlRB"
        Me.secSqlRB.Size = New System.Drawing.Size(117, 17)
        Me.secSqlRB.TabIndex = 30
        Me.secSqlRB.TabStop = True
        Me.secSqlRB.Text = "SQL Authentication"
        Me.secSqlRB.UseVisualStyleBackColor = True
        '
        'secWinRB
        '
        Me.secWinRB.AutoSize = True
        Me.secWinRB.Location = New System.Drawing.Point(3, 40)
        Me.secWinRB.Name = "secWinRB"
        Me.secWinRB.Size = New System.Drawing.Size(140, 17)
        Me.secWinRB.TabIndex = 29
        Me.secWinRB.Text = "Windows Authentication"
        Me.secWinRB.UseVisualStyleBackColor = True
        '
        'serverTB
        '
        Me.serverTB.Location = New System.Drawing.Point(163, 46)
        Me.serverTB.Name = "serverTB"
        Me.serverTB.Size = New System.Drawing.Size(130, 20)
        Me.serverTB.TabIndex = 29
        '
        'databaseTB
        '
        Me.databaseTB.Location = New System.Drawing.Point(163, 78)
        Me.databaseTB.Name = "databaseTB"
        Me.databaseTB.Size = New System.Drawing.Size(130, 20)
        Me.databaseTB.TabIndex = 31
        '
        'serverLabel
        '
        Me.serverLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.serverLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.serverLabel.Location = New System.Drawing.Point(17, 46)
        Me.serverLabel.Name = "serverLabel"
        Me.serverLabel.Size = New System.Drawing.Size(125, 20)
        Me.serverLabel.TabIndex = 40
        Me.serverLabel.Text = "Server"
        '
        'databaseLabel
        '
        Me.databaseLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.databaseLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.databaseLabel.Location = New System.Drawing.Point(17, 78)
        Me.databaseLabel.Name = "databaseLabel"
        Me.databaseLabel.Size = New System.Drawing.Size(125, 20)
        Me.databaseLabel.TabIndex = 39
        Me.databaseLabel.Text = "Database"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(158, 20)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Server Information"
        '
        'passwordLabel
        '
        Me.passwordLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.passwordLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.passwordLabel.Location = New System.Drawing.Point(17, 138)
        Me.passwordLabel.Name = "passwordLabel"
        Me.passwordLabel.Size = New System.Drawing.Size(125, 20)
        Me.passwordLabel.TabIndex = 35
        Me.passwordLabel.Text = "Password"
        '
        'logInLabel
        '
        Me.logInLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.logInLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.logInLabel.Location = New System.Drawing.Point(17, 108)
        Me.logInLabel.Name = "logInLabel"
        Me.logInLabel.Size = New System.Drawing.Size(125, 20)
        Me.logInLabel.TabIndex = 34
        Me.logInLabel.Text = "Login"
        '
        'passwordTB
        '
        Me.passwordTB.Location = New System.Drawing.Point(163, 138)
        Me.passwordTB.Name = "passwordTB"
        Me.passwordTB.Size = New System.Drawing.Size(130, 20)
        Me.passwordTB.TabIndex = 33
        Me.passwordTB.UseSystemPasswordChar = True
        '
        'logInTB
        '
        Me.logInTB.Location = New System.Drawing.Point(163, 108)
        Me.logInTB.Name = "logInTB"
        Me.logInTB.Size = New System.Drawing.Size(130, 20)
        Me.logInTB.TabIndex = 32
        '
        'updateButton
        '
        Me.updateButton.Location = New System.Drawing.Point(306, 108)
        Me.updateButton.Name = "updateButton"
        Me.updateButton.Size = New System.Drawing.Size(110, 23)
        Me.updateButton.TabIndex = 43
        Me.updateButton.Text = "Run Update"
        Me.updateButton.UseVisualStyleBackColor = True
        '
        'statusLabel
        '
        Me.statusLabel.AutoSize = True
        Me.statusLabel.Location = New System.Drawing.Point(14, 204)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(43, 13)
        Me.statusLabel.TabIndex = 44
        Me.statusLabel.Text = "Status: "
        '
        'closeBtn
        '
        Me.closeBtn.Location = New System.Drawing.Point(306, 138)
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.Size = New System.Drawing.Size(110, 23)
        Me.closeBtn.TabIndex = 45
        Me.closeBtn.Text = "Close"
        Me.closeBtn.UseVisualStyleBackColor = True
        '
        'currentDBLabel
        '
        Me.currentDBLabel.AutoSize = True
        Me.currentDBLabel.Location = New System.Drawing.Point(14, 178)
        Me.currentDBLabel.Name = "currentDBLabel"
        Me.currentDBLabel.Size = New System.Drawing.Size(103, 13)
        Me.currentDBLabel.TabIndex = 46
        Me.currentDBLabel.Text = "Current DB Version :"
        '
        'detailStatusLabel
        '
        Me.detailStatusLabel.AutoSize = True
        Me.detailStatusLabel.Location = New System.Drawing.Point(40, 227)
        Me.detailStatusLabel.Name = "detailStatusLabel"
        Me.detailStatusLabel.Size = New System.Drawing.Size(16, 13)
        Me.detailStatusLabel.TabIndex = 47
        Me.detailStatusLabel.Text = "..."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(187, 178)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(10, 13)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "."
        '
        'currentStructureLabel
        '
        Me.currentStructureLabel.AutoSize = True
        Me.currentStructureLabel.Location = New System.Drawing.Point(160, 178)
        Me.currentStructureLabel.Name = "currentStructureLabel"
        Me.currentStructureLabel.Size = New System.Drawing.Size(23, 13)
        Me.currentStructureLabel.TabIndex = 49
        Me.currentStructureLabel.Text = "****"
        '
        'currentUpdateLabel
        '
        Me.currentUpdateLabel.AutoSize = True
        Me.currentUpdateLabel.Location = New System.Drawing.Point(199, 178)
        Me.currentUpdateLabel.Name = "currentUpdateLabel"
        Me.currentUpdateLabel.Size = New System.Drawing.Size(19, 13)
        Me.currentUpdateLabel.TabIndex = 50
        Me.currentUpdateLabel.Text = "***"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(221, 178)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(10, 13)
        Me.Label6.TabIndex = 51
        Me.Label6.Text = "."
        '
        'currentInsertLabel
        '
        Me.currentInsertLabel.AutoSize = True
        Me.currentInsertLabel.Location = New System.Drawing.Point(236, 178)
        Me.currentInsertLabel.Name = "currentInsertLabel"
        Me.currentInsertLabel.Size = New System.Drawing.Size(19, 13)
        Me.currentInsertLabel.TabIndex = 52
        Me.currentInsertLabel.Text = "***"
        '
        'mainSC
        '
        Me.mainSC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.mainSC.IsSplitterFixed = True
        Me.mainSC.Location = New System.Drawing.Point(0, 0)
        Me.mainSC.Name = "mainSC"
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.Label1)
        Me.mainSC.Panel1.Controls.Add(Me.currentInsertLabel)
        Me.mainSC.Panel1.Controls.Add(Me.logInTB)
        Me.mainSC.Panel1.Controls.Add(Me.Label6)
        Me.mainSC.Panel1.Controls.Add(Me.passwordTB)
        Me.mainSC.Panel1.Controls.Add(Me.currentUpdateLabel)
        Me.mainSC.Panel1.Controls.Add(Me.logInLabel)
        Me.mainSC.Panel1.Controls.Add(Me.currentStructureLabel)
        Me.mainSC.Panel1.Controls.Add(Me.passwordLabel)
        Me.mainSC.Panel1.Controls.Add(Me.Label2)
        Me.mainSC.Panel1.Controls.Add(Me.databaseLabel)
        Me.mainSC.Panel1.Controls.Add(Me.detailStatusLabel)
        Me.mainSC.Panel1.Controls.Add(Me.serverLabel)
        Me.mainSC.Panel1.Controls.Add(Me.currentDBLabel)
        Me.mainSC.Panel1.Controls.Add(Me.databaseTB)
        Me.mainSC.Panel1.Controls.Add(Me.closeBtn)
        Me.mainSC.Panel1.Controls.Add(Me.serverTB)
        Me.mainSC.Panel1.Controls.Add(Me.statusLabel)
        Me.mainSC.Panel1.Controls.Add(Me.GroupBox1)
        Me.mainSC.Panel1.Controls.Add(Me.updateButton)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.mainSC.Panel2.Controls.Add(Me.Label5)
        Me.mainSC.Panel2.Controls.Add(Me.dirSelectionBtn)
        Me.mainSC.Panel2.Controls.Add(Me.queueCloseFormBtn)
        Me.mainSC.Panel2.Controls.Add(Me.queueStatusLabel)
        Me.mainSC.Panel2.Controls.Add(Me.Label4)
        Me.mainSC.Panel2.Controls.Add(Me.queueDBUpdateTB)
        Me.mainSC.Panel2.Controls.Add(Me.cancelQueueBtn)
        Me.mainSC.Panel2.Controls.Add(Me.startQueueBtn)
        Me.mainSC.Panel2.Controls.Add(Me.Label3)
        Me.mainSC.Panel2.Controls.Add(Me.fileSelectionBtn)
        Me.mainSC.Panel2.Controls.Add(Me.fileListTV)
        Me.mainSC.Size = New System.Drawing.Size(959, 298)
        Me.mainSC.SplitterDistance = 499
        Me.mainSC.TabIndex = 53
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(267, 215)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 13)
        Me.Label5.TabIndex = 56
        Me.Label5.Text = "File Update Directory :"
        '
        'dirSelectionBtn
        '
        Me.dirSelectionBtn.Location = New System.Drawing.Point(392, 210)
        Me.dirSelectionBtn.Name = "dirSelectionBtn"
        Me.dirSelectionBtn.Size = New System.Drawing.Size(45, 23)
        Me.dirSelectionBtn.TabIndex = 55
        Me.dirSelectionBtn.Text = "..."
        Me.dirSelectionBtn.UseVisualStyleBackColor = True
        '
        'queueCloseFormBtn
        '
        Me.queueCloseFormBtn.Location = New System.Drawing.Point(326, 250)
        Me.queueCloseFormBtn.Name = "queueCloseFormBtn"
        Me.queueCloseFormBtn.Size = New System.Drawing.Size(110, 32)
        Me.queueCloseFormBtn.TabIndex = 53
        Me.queueCloseFormBtn.Text = "Close"
        Me.queueCloseFormBtn.UseVisualStyleBackColor = True
        '
        'queueStatusLabel
        '
        Me.queueStatusLabel.AutoSize = True
        Me.queueStatusLabel.Location = New System.Drawing.Point(17, 215)
        Me.queueStatusLabel.Name = "queueStatusLabel"
        Me.queueStatusLabel.Size = New System.Drawing.Size(16, 13)
        Me.queueStatusLabel.TabIndex = 52
        Me.queueStatusLabel.Text = "..."
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 20)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "DB Update Version"
        '
        'queueDBUpdateTB
        '
        Me.queueDBUpdateTB.Location = New System.Drawing.Point(95, 22)
        Me.queueDBUpdateTB.Name = "queueDBUpdateTB"
        Me.queueDBUpdateTB.Size = New System.Drawing.Size(130, 20)
        Me.queueDBUpdateTB.TabIndex = 50
        '
        'cancelQueueBtn
        '
        Me.cancelQueueBtn.Location = New System.Drawing.Point(169, 250)
        Me.cancelQueueBtn.Name = "cancelQueueBtn"
        Me.cancelQueueBtn.Size = New System.Drawing.Size(134, 32)
        Me.cancelQueueBtn.TabIndex = 49
        Me.cancelQueueBtn.Text = "Cancel Queue"
        Me.cancelQueueBtn.UseVisualStyleBackColor = True
        '
        'startQueueBtn
        '
        Me.startQueueBtn.Location = New System.Drawing.Point(20, 250)
        Me.startQueueBtn.Name = "startQueueBtn"
        Me.startQueueBtn.Size = New System.Drawing.Size(131, 32)
        Me.startQueueBtn.TabIndex = 48
        Me.startQueueBtn.Text = "Start Queue"
        Me.startQueueBtn.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(256, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(119, 13)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "File Update Selections :"
        '
        'fileSelectionBtn
        '
        Me.fileSelectionBtn.Location = New System.Drawing.Point(381, 22)
        Me.fileSelectionBtn.Name = "fileSelectionBtn"
        Me.fileSelectionBtn.Size = New System.Drawing.Size(45, 23)
        Me.fileSelectionBtn.TabIndex = 44
        Me.fileSelectionBtn.Text = "..."
        Me.fileSelectionBtn.UseVisualStyleBackColor = True
        '
        'fileListTV
        '
        Me.fileListTV.ImageIndex = 0
        Me.fileListTV.ImageList = Me.treeViewImageList
        Me.fileListTV.Location = New System.Drawing.Point(12, 51)
        Me.fileListTV.Name = "fileListTV"
        Me.fileListTV.SelectedImageIndex = 0
        Me.fileListTV.Size = New System.Drawing.Size(424, 156)
        Me.fileListTV.TabIndex = 0
        '
        'treeViewImageList
        '
        Me.treeViewImageList.ImageStream = CType(resources.GetObject("treeViewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.treeViewImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.treeViewImageList.Images.SetKeyName(0, "condition_unassigned.ico")
        Me.treeViewImageList.Images.SetKeyName(1, "condition_normal.ico")
        Me.treeViewImageList.Images.SetKeyName(2, "condition_severe.ico")
        Me.treeViewImageList.Images.SetKeyName(3, "condition_observe.ico")
        '
        'dbNodeMenu
        '
        Me.dbNodeMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveDBFileToolStripMenuItem})
        Me.dbNodeMenu.Name = "srcNodeMenu"
        Me.dbNodeMenu.Size = New System.Drawing.Size(139, 26)
        '
        'RemoveDBFileToolStripMenuItem
        '
        Me.RemoveDBFileToolStripMenuItem.Name = "RemoveDBFileToolStripMenuItem"
        Me.RemoveDBFileToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.RemoveDBFileToolStripMenuItem.Text = "Remove File"
        '
        'FormUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(959, 298)
        Me.ControlBox = False
        Me.Controls.Add(Me.mainSC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(492, 300)
        Me.Name = "FormUpdate"
        Me.Text = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel1.PerformLayout()
        Me.mainSC.Panel2.ResumeLayout(False)
        Me.mainSC.Panel2.PerformLayout()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.dbNodeMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents secSqlRB As System.Windows.Forms.RadioButton
    Friend WithEvents secWinRB As System.Windows.Forms.RadioButton
    Friend WithEvents serverTB As System.Windows.Forms.TextBox
    Friend WithEvents databaseTB As System.Windows.Forms.TextBox
    Friend WithEvents serverLabel As System.Windows.Forms.Label
    Friend WithEvents databaseLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents passwordLabel As System.Windows.Forms.Label
    Friend WithEvents logInLabel As System.Windows.Forms.Label
    Friend WithEvents passwordTB As System.Windows.Forms.TextBox
    Friend WithEvents logInTB As System.Windows.Forms.TextBox
    Friend WithEvents updateButton As System.Windows.Forms.Button
    Friend WithEvents statusLabel As System.Windows.Forms.Label
    Friend WithEvents closeBtn As System.Windows.Forms.Button
    Friend WithEvents currentDBLabel As System.Windows.Forms.Label
    Friend WithEvents detailStatusLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents currentStructureLabel As System.Windows.Forms.Label
    Friend WithEvents currentUpdateLabel As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents currentInsertLabel As System.Windows.Forms.Label
    Friend WithEvents mainSC As SplitContainer
    Friend WithEvents Label3 As Label
    Friend WithEvents fileSelectionBtn As Button
    Friend WithEvents fileListTV As TreeView
    Friend WithEvents startQueueBtn As Button
    Friend WithEvents cancelQueueBtn As Button
    Friend WithEvents treeViewImageList As ImageList
    Friend WithEvents Label4 As Label
    Friend WithEvents queueDBUpdateTB As TextBox
    Friend WithEvents queueStatusLabel As Label
    Friend WithEvents queueCloseFormBtn As Button
    Friend WithEvents dbNodeMenu As ContextMenuStrip
    Friend WithEvents RemoveDBFileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label5 As Label
    Friend WithEvents dirSelectionBtn As Button
End Class
