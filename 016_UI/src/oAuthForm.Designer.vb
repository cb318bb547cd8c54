<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class oAuthForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(oAuthForm))
        Me.proc1Label = New System.Windows.Forms.Label()
        Me.urlConnectionTestTB = New System.Windows.Forms.TextBox()
        Me.oAuthValidationTB = New System.Windows.Forms.TextBox()
        Me.proc2Label = New System.Windows.Forms.Label()
        Me.statusTB = New System.Windows.Forms.TextBox()
        Me.closeBtn = New System.Windows.Forms.Button()
        Me.pinLoginBtn = New System.Windows.Forms.Button()
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.loadPinPanelBtn = New System.Windows.Forms.Button()
        Me.pinCloseBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.emailTB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pinTB = New System.Windows.Forms.TextBox()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'proc1Label
        '
        resources.ApplyResources(Me.proc1Label, "proc1Label")
        Me.proc1Label.Name = "proc1Label"
        '
        'urlConnectionTestTB
        '
        Me.urlConnectionTestTB.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.urlConnectionTestTB, "urlConnectionTestTB")
        Me.urlConnectionTestTB.Name = "urlConnectionTestTB"
        Me.urlConnectionTestTB.ReadOnly = True
        '
        'oAuthValidationTB
        '
        resources.ApplyResources(Me.oAuthValidationTB, "oAuthValidationTB")
        Me.oAuthValidationTB.Name = "oAuthValidationTB"
        Me.oAuthValidationTB.ReadOnly = True
        '
        'proc2Label
        '
        resources.ApplyResources(Me.proc2Label, "proc2Label")
        Me.proc2Label.Name = "proc2Label"
        '
        'statusTB
        '
        resources.ApplyResources(Me.statusTB, "statusTB")
        Me.statusTB.Name = "statusTB"
        Me.statusTB.ReadOnly = True
        '
        'closeBtn
        '
        resources.ApplyResources(Me.closeBtn, "closeBtn")
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.UseVisualStyleBackColor = True
        '
        'pinLoginBtn
        '
        resources.ApplyResources(Me.pinLoginBtn, "pinLoginBtn")
        Me.pinLoginBtn.Name = "pinLoginBtn"
        Me.pinLoginBtn.UseVisualStyleBackColor = True
        '
        'mainSC
        '
        resources.ApplyResources(Me.mainSC, "mainSC")
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.mainSC.Name = "mainSC"
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.Controls.Add(Me.loadPinPanelBtn)
        Me.mainSC.Panel1.Controls.Add(Me.proc1Label)
        Me.mainSC.Panel1.Controls.Add(Me.urlConnectionTestTB)
        Me.mainSC.Panel1.Controls.Add(Me.closeBtn)
        Me.mainSC.Panel1.Controls.Add(Me.proc2Label)
        Me.mainSC.Panel1.Controls.Add(Me.statusTB)
        Me.mainSC.Panel1.Controls.Add(Me.oAuthValidationTB)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.Controls.Add(Me.pinLoginBtn)
        Me.mainSC.Panel2.Controls.Add(Me.pinCloseBtn)
        Me.mainSC.Panel2.Controls.Add(Me.Label1)
        Me.mainSC.Panel2.Controls.Add(Me.emailTB)
        Me.mainSC.Panel2.Controls.Add(Me.Label2)
        Me.mainSC.Panel2.Controls.Add(Me.pinTB)
        '
        'loadPinPanelBtn
        '
        resources.ApplyResources(Me.loadPinPanelBtn, "loadPinPanelBtn")
        Me.loadPinPanelBtn.Name = "loadPinPanelBtn"
        Me.loadPinPanelBtn.UseVisualStyleBackColor = True
        '
        'pinCloseBtn
        '
        resources.ApplyResources(Me.pinCloseBtn, "pinCloseBtn")
        Me.pinCloseBtn.Name = "pinCloseBtn"
        Me.pinCloseBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'emailTB
        '
        Me.emailTB.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.emailTB, "emailTB")
        Me.emailTB.Name = "emailTB"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'pinTB
        '
        resources.ApplyResources(Me.pinTB, "pinTB")
        Me.pinTB.Name = "pinTB"
        Me.pinTB.UseSystemPasswordChar = True
        '
        'oAuthForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.mainSC)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "oAuthForm"
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel1.PerformLayout()
        Me.mainSC.Panel2.ResumeLayout(False)
        Me.mainSC.Panel2.PerformLayout()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents proc1Label As Label
    Friend WithEvents urlConnectionTestTB As TextBox
    Friend WithEvents oAuthValidationTB As TextBox
    Friend WithEvents proc2Label As Label
    Friend WithEvents statusTB As TextBox
    Friend WithEvents closeBtn As Button
    Friend WithEvents pinLoginBtn As Button
    Friend WithEvents mainSC As SplitContainer
    Friend WithEvents Label1 As Label
    Friend WithEvents emailTB As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents pinTB As TextBox
    Friend WithEvents loadPinPanelBtn As Button
    Friend WithEvents pinCloseBtn As Button
End Class
