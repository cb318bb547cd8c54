Partial Class formConversionInfo

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbNewDB As System.Windows.Forms.RadioButton
    Friend WithEvents rbWinvisConvertdb As System.Windows.Forms.RadioButton
    Friend WithEvents cbStandAlone As System.Windows.Forms.CheckBox
    Friend WithEvents gbStandAlone As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUserPassword As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbNewDB = New System.Windows.Forms.RadioButton()
        Me.rbWinvisConvertdb = New System.Windows.Forms.RadioButton()
        Me.cbStandAlone = New System.Windows.Forms.CheckBox()
        Me.gbStandAlone = New System.Windows.Forms.GroupBox()
        Me.txtUserPassword = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.gbStandAlone.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbNewDB)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 58)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Conversion Type"
        '
        'rbNewDB
        '
        Me.rbNewDB.Checked = True
        Me.rbNewDB.Location = New System.Drawing.Point(14, 19)
        Me.rbNewDB.Name = "rbNewDB"
        Me.rbNewDB.Size = New System.Drawing.Size(156, 24)
        Me.rbNewDB.TabIndex = 0
        Me.rbNewDB.TabStop = True
        Me.rbNewDB.Text = "Newdb"
        '
        'rbWinvisConvertdb
        '
        Me.rbWinvisConvertdb.Enabled = False
        Me.rbWinvisConvertdb.Location = New System.Drawing.Point(200, 31)
        Me.rbWinvisConvertdb.Name = "rbWinvisConvertdb"
        Me.rbWinvisConvertdb.Size = New System.Drawing.Size(156, 24)
        Me.rbWinvisConvertdb.TabIndex = 1
        Me.rbWinvisConvertdb.Text = "WinvisConvertdb"
        '
        'cbStandAlone
        '
        Me.cbStandAlone.Location = New System.Drawing.Point(19, 93)
        Me.cbStandAlone.Name = "cbStandAlone"
        Me.cbStandAlone.Size = New System.Drawing.Size(272, 24)
        Me.cbStandAlone.TabIndex = 2
        Me.cbStandAlone.Text = "Stand Alone"
        '
        'gbStandAlone
        '
        Me.gbStandAlone.Controls.Add(Me.txtUserPassword)
        Me.gbStandAlone.Controls.Add(Me.Label3)
        Me.gbStandAlone.Controls.Add(Me.txtServerName)
        Me.gbStandAlone.Controls.Add(Me.Label2)
        Me.gbStandAlone.Location = New System.Drawing.Point(24, 123)
        Me.gbStandAlone.Name = "gbStandAlone"
        Me.gbStandAlone.Size = New System.Drawing.Size(400, 97)
        Me.gbStandAlone.TabIndex = 3
        Me.gbStandAlone.TabStop = False
        Me.gbStandAlone.Text = "For Stand Alone"
        '
        'txtUserPassword
        '
        Me.txtUserPassword.Location = New System.Drawing.Point(100, 61)
        Me.txtUserPassword.Name = "txtUserPassword"
        Me.txtUserPassword.Size = New System.Drawing.Size(250, 20)
        Me.txtUserPassword.TabIndex = 3
        Me.txtUserPassword.UseSystemPasswordChar = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(18, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "User Password"
        '
        'txtServerName
        '
        Me.txtServerName.Location = New System.Drawing.Point(100, 19)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(250, 20)
        Me.txtServerName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(18, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Server Name"
        '
        'cancelBtn
        '
        Me.cancelBtn.Location = New System.Drawing.Point(257, 231)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(117, 29)
        Me.cancelBtn.TabIndex = 4
        Me.cancelBtn.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(103, 231)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(117, 29)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'formConversionInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(454, 272)
        Me.ControlBox = False
        Me.Controls.Add(Me.rbWinvisConvertdb)
        Me.Controls.Add(Me.cancelBtn)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbStandAlone)
        Me.Controls.Add(Me.cbStandAlone)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "formConversionInfo"
        Me.Text = "Database Conversion"
        Me.GroupBox1.ResumeLayout(False)
        Me.gbStandAlone.ResumeLayout(False)
        Me.gbStandAlone.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
