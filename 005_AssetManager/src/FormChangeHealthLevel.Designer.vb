<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormChangeHealthLevel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormChangeHealthLevel))
        Me.btnNormal = New System.Windows.Forms.Button()
        Me.btnWarning = New System.Windows.Forms.Button()
        Me.btnObserve = New System.Windows.Forms.Button()
        Me.btnCritical = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnUpdateHealth = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblCurrentCC = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblSelectedCC = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnNormal
        '
        Me.btnNormal.BackColor = System.Drawing.Color.Lime
        Me.btnNormal.FlatAppearance.BorderColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.btnNormal, "btnNormal")
        Me.btnNormal.Name = "btnNormal"
        Me.btnNormal.Tag = "0"
        Me.btnNormal.UseVisualStyleBackColor = False
        '
        'btnWarning
        '
        Me.btnWarning.BackColor = System.Drawing.Color.Yellow
        Me.btnWarning.FlatAppearance.BorderColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.btnWarning, "btnWarning")
        Me.btnWarning.Name = "btnWarning"
        Me.btnWarning.Tag = "5"
        Me.btnWarning.UseVisualStyleBackColor = False
        '
        'btnObserve
        '
        Me.btnObserve.BackColor = System.Drawing.Color.Blue
        Me.btnObserve.FlatAppearance.BorderColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.btnObserve, "btnObserve")
        Me.btnObserve.ForeColor = System.Drawing.Color.White
        Me.btnObserve.Name = "btnObserve"
        Me.btnObserve.Tag = "1"
        Me.btnObserve.UseVisualStyleBackColor = False
        '
        'btnCritical
        '
        Me.btnCritical.BackColor = System.Drawing.Color.Red
        Me.btnCritical.FlatAppearance.BorderColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.btnCritical, "btnCritical")
        Me.btnCritical.ForeColor = System.Drawing.Color.White
        Me.btnCritical.Name = "btnCritical"
        Me.btnCritical.Tag = "10"
        Me.btnCritical.UseVisualStyleBackColor = False
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnUpdateHealth
        '
        resources.ApplyResources(Me.btnUpdateHealth, "btnUpdateHealth")
        Me.btnUpdateHealth.Name = "btnUpdateHealth"
        Me.btnUpdateHealth.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblCurrentCC)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblCurrentCC
        '
        Me.lblCurrentCC.BackColor = System.Drawing.Color.White
        Me.lblCurrentCC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblCurrentCC, "lblCurrentCC")
        Me.lblCurrentCC.Name = "lblCurrentCC"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblSelectedCC)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'lblSelectedCC
        '
        Me.lblSelectedCC.BackColor = System.Drawing.Color.White
        Me.lblSelectedCC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblSelectedCC, "lblSelectedCC")
        Me.lblSelectedCC.Name = "lblSelectedCC"
        '
        'FormChangeHealthLevel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnNormal)
        Me.Controls.Add(Me.btnWarning)
        Me.Controls.Add(Me.btnObserve)
        Me.Controls.Add(Me.btnCritical)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnUpdateHealth)
        Me.Name = "FormChangeHealthLevel"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnNormal As Button
    Friend WithEvents btnWarning As Button
    Friend WithEvents btnObserve As Button
    Friend WithEvents btnCritical As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents btnUpdateHealth As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lblSelectedCC As Label
    Friend WithEvents lblCurrentCC As Label
End Class
