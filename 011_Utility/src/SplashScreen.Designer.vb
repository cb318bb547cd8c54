<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashScreen))
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.mainPB = New System.Windows.Forms.PictureBox()
        Me.headerPB = New System.Windows.Forms.PictureBox()
        CType(Me.mainPB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.headerPB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'statusLabel
        '
        resources.ApplyResources(Me.statusLabel, "statusLabel")
        Me.statusLabel.Name = "statusLabel"
        '
        'mainPB
        '
        Me.mainPB.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.mainPB, "mainPB")
        Me.mainPB.Name = "mainPB"
        Me.mainPB.TabStop = False
        '
        'headerPB
        '
        resources.ApplyResources(Me.headerPB, "headerPB")
        Me.headerPB.Name = "headerPB"
        Me.headerPB.TabStop = False
        '
        'SplashScreen
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Orange
        Me.ControlBox = False
        Me.Controls.Add(Me.headerPB)
        Me.Controls.Add(Me.mainPB)
        Me.Controls.Add(Me.statusLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        CType(Me.mainPB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.headerPB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents statusLabel As System.Windows.Forms.Label
    Friend WithEvents mainPB As System.Windows.Forms.PictureBox
    Friend WithEvents headerPB As System.Windows.Forms.PictureBox
End Class
