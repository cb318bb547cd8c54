<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmNetworkSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNetworkSetup))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.chkRefTables = New System.Windows.Forms.CheckBox()
        Me.gbAction = New System.Windows.Forms.GroupBox()
        Me.optNew = New System.Windows.Forms.RadioButton()
        Me.optContinue = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.okBtn = New System.Windows.Forms.Button()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtDB = New System.Windows.Forms.TextBox()
        Me.lblserver = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lbldb = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.gbAction.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkRefTables)
        Me.SplitContainer1.Panel1.Controls.Add(Me.gbAction)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtServer)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtUsername)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtPassword)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtDB)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblserver)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblUserName)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblPassword)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lbldb)
        Me.SplitContainer1.Size = New System.Drawing.Size(375, 356)
        Me.SplitContainer1.SplitterDistance = 145
        Me.SplitContainer1.TabIndex = 0
        '
        'chkRefTables
        '
        Me.chkRefTables.BackColor = System.Drawing.Color.White
        Me.chkRefTables.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkRefTables.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRefTables.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkRefTables.Location = New System.Drawing.Point(28, 116)
        Me.chkRefTables.Name = "chkRefTables"
        Me.chkRefTables.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkRefTables.Size = New System.Drawing.Size(201, 17)
        Me.chkRefTables.TabIndex = 17
        Me.chkRefTables.Text = "Fill Reference Tables"
        Me.chkRefTables.UseVisualStyleBackColor = False
        '
        'gbAction
        '
        Me.gbAction.BackColor = System.Drawing.Color.White
        Me.gbAction.Controls.Add(Me.optNew)
        Me.gbAction.Controls.Add(Me.optContinue)
        Me.gbAction.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbAction.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbAction.Location = New System.Drawing.Point(12, 12)
        Me.gbAction.Name = "gbAction"
        Me.gbAction.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.gbAction.Size = New System.Drawing.Size(273, 88)
        Me.gbAction.TabIndex = 16
        Me.gbAction.TabStop = False
        Me.gbAction.Text = "Choose Action"
        '
        'optNew
        '
        Me.optNew.BackColor = System.Drawing.Color.White
        Me.optNew.Checked = True
        Me.optNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.optNew.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optNew.Location = New System.Drawing.Point(16, 24)
        Me.optNew.Name = "optNew"
        Me.optNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optNew.Size = New System.Drawing.Size(241, 17)
        Me.optNew.TabIndex = 4
        Me.optNew.TabStop = True
        Me.optNew.Text = "New Conversion"
        Me.optNew.UseVisualStyleBackColor = False
        '
        'optContinue
        '
        Me.optContinue.BackColor = System.Drawing.Color.White
        Me.optContinue.Cursor = System.Windows.Forms.Cursors.Default
        Me.optContinue.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optContinue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optContinue.Location = New System.Drawing.Point(16, 48)
        Me.optContinue.Name = "optContinue"
        Me.optContinue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optContinue.Size = New System.Drawing.Size(225, 17)
        Me.optContinue.TabIndex = 14
        Me.optContinue.TabStop = True
        Me.optContinue.Text = "Continue Previous Conversion"
        Me.optContinue.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Orange
        Me.Panel1.Controls.Add(Me.cancelBtn)
        Me.Panel1.Controls.Add(Me.okBtn)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 148)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(371, 55)
        Me.Panel1.TabIndex = 18
        '
        'cancelBtn
        '
        Me.cancelBtn.BackColor = System.Drawing.Color.White
        Me.cancelBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.cancelBtn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cancelBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cancelBtn.Location = New System.Drawing.Point(264, 18)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cancelBtn.Size = New System.Drawing.Size(75, 25)
        Me.cancelBtn.TabIndex = 9
        Me.cancelBtn.Text = "Cancel"
        Me.cancelBtn.UseVisualStyleBackColor = False
        '
        'okBtn
        '
        Me.okBtn.BackColor = System.Drawing.Color.White
        Me.okBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.okBtn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.okBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.okBtn.Location = New System.Drawing.Point(154, 18)
        Me.okBtn.Name = "okBtn"
        Me.okBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.okBtn.Size = New System.Drawing.Size(75, 25)
        Me.okBtn.TabIndex = 8
        Me.okBtn.Text = "OK"
        Me.okBtn.UseVisualStyleBackColor = False
        '
        'txtServer
        '
        Me.txtServer.AcceptsReturn = True
        Me.txtServer.BackColor = System.Drawing.Color.White
        Me.txtServer.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtServer.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtServer.Location = New System.Drawing.Point(116, 76)
        Me.txtServer.MaxLength = 0
        Me.txtServer.Name = "txtServer"
        Me.txtServer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtServer.Size = New System.Drawing.Size(137, 20)
        Me.txtServer.TabIndex = 16
        Me.txtServer.Text = "dbserver.example\sqlinstance"
        '
        'txtUsername
        '
        Me.txtUsername.AcceptsReturn = True
        Me.txtUsername.BackColor = System.Drawing.Color.White
        Me.txtUsername.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUsername.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsername.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUsername.Location = New System.Drawing.Point(116, 12)
        Me.txtUsername.MaxLength = 0
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUsername.Size = New System.Drawing.Size(137, 20)
        Me.txtUsername.TabIndex = 10
        Me.txtUsername.Text = "sa"
        '
        'txtPassword
        '
        Me.txtPassword.AcceptsReturn = True
        Me.txtPassword.BackColor = System.Drawing.Color.White
        Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassword.Location = New System.Drawing.Point(116, 44)
        Me.txtPassword.MaxLength = 0
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassword.Size = New System.Drawing.Size(137, 20)
        Me.txtPassword.TabIndex = 11
        Me.txtPassword.Text = "YOUR_PASSWORD"
        '
        'txtDB
        '
        Me.txtDB.AcceptsReturn = True
        Me.txtDB.BackColor = System.Drawing.Color.White
        Me.txtDB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDB.Location = New System.Drawing.Point(116, 108)
        Me.txtDB.MaxLength = 0
        Me.txtDB.Name = "txtDB"
        Me.txtDB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDB.Size = New System.Drawing.Size(137, 20)
        Me.txtDB.TabIndex = 12
        Me.txtDB.Text = "TargetDb_Local"
        '
        'lblserver
        '
        Me.lblserver.AccessibleName = "lbldb"
        Me.lblserver.BackColor = System.Drawing.Color.White
        Me.lblserver.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblserver.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblserver.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblserver.Location = New System.Drawing.Point(25, 76)
        Me.lblserver.Name = "lblserver"
        Me.lblserver.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblserver.Size = New System.Drawing.Size(74, 17)
        Me.lblserver.TabIndex = 17
        Me.lblserver.Text = "Server:"
        '
        'lblUserName
        '
        Me.lblUserName.BackColor = System.Drawing.Color.White
        Me.lblUserName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserName.Location = New System.Drawing.Point(25, 12)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserName.Size = New System.Drawing.Size(74, 17)
        Me.lblUserName.TabIndex = 15
        Me.lblUserName.Text = "Username:"
        '
        'lblPassword
        '
        Me.lblPassword.BackColor = System.Drawing.Color.White
        Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPassword.Location = New System.Drawing.Point(25, 44)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassword.Size = New System.Drawing.Size(74, 17)
        Me.lblPassword.TabIndex = 14
        Me.lblPassword.Text = "Password:"
        '
        'lbldb
        '
        Me.lbldb.AccessibleName = "lbldb"
        Me.lbldb.BackColor = System.Drawing.Color.White
        Me.lbldb.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbldb.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldb.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbldb.Location = New System.Drawing.Point(25, 108)
        Me.lbldb.Name = "lbldb"
        Me.lbldb.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbldb.Size = New System.Drawing.Size(74, 17)
        Me.lbldb.TabIndex = 13
        Me.lbldb.Text = "Database:"
        '
        'frmNetworkSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(375, 356)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmNetworkSetup"
        Me.Text = "Netowrk Setup Options"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.gbAction.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As SplitContainer
    Public WithEvents chkRefTables As CheckBox
    Public WithEvents gbAction As GroupBox
    Public WithEvents optNew As RadioButton
    Public WithEvents optContinue As RadioButton
    Public WithEvents txtServer As TextBox
    Public WithEvents txtUsername As TextBox
    Public WithEvents txtPassword As TextBox
    Public WithEvents txtDB As TextBox
    Public WithEvents lblserver As Label
    Public WithEvents lblUserName As Label
    Public WithEvents lblPassword As Label
    Public WithEvents lbldb As Label
    Friend WithEvents Panel1 As Panel
    Public WithEvents cancelBtn As Button
    Public WithEvents okBtn As Button
End Class
