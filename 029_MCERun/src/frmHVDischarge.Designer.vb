<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHVDischarge
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents lblcountdown As System.Windows.Forms.PictureBox
    Public WithEvents picLED As System.Windows.Forms.PictureBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents lblDisVolt As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblMessageCheck As System.Windows.Forms.Label
    Friend WithEvents TimerHVStart As System.Windows.Forms.Timer
    Public WithEvents FunctionLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHVDischarge))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.lblcountdown = New System.Windows.Forms.PictureBox()
    Me.picLED = New System.Windows.Forms.PictureBox()
    Me.Picture1 = New System.Windows.Forms.PictureBox()
    Me.lblDisVolt = New System.Windows.Forms.Label()
    Me.FunctionLabel = New System.Windows.Forms.Label()
    Me.lblMessageCheck = New System.Windows.Forms.Label()
    Me.TimerHVStart = New System.Windows.Forms.Timer(Me.components)
    CType(Me.lblcountdown, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.picLED, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lblcountdown
    '
    Me.lblcountdown.BackColor = System.Drawing.Color.White
    Me.lblcountdown.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblcountdown.ForeColor = System.Drawing.SystemColors.WindowText
    resources.ApplyResources(Me.lblcountdown, "lblcountdown")
    Me.lblcountdown.Name = "lblcountdown"
    Me.lblcountdown.TabStop = False
    '
    'picLED
    '
    Me.picLED.BackColor = System.Drawing.Color.White
    Me.picLED.Cursor = System.Windows.Forms.Cursors.Default
    Me.picLED.ForeColor = System.Drawing.SystemColors.WindowText
    resources.ApplyResources(Me.picLED, "picLED")
    Me.picLED.Name = "picLED"
    Me.picLED.TabStop = False
    '
    'Picture1
    '
    Me.Picture1.BackColor = System.Drawing.Color.White
    Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
    resources.ApplyResources(Me.Picture1, "Picture1")
    Me.Picture1.Name = "Picture1"
    Me.Picture1.TabStop = False
    '
    'lblDisVolt
    '
    Me.lblDisVolt.BackColor = System.Drawing.Color.Transparent
    Me.lblDisVolt.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblDisVolt.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.lblDisVolt, "lblDisVolt")
    Me.lblDisVolt.Name = "lblDisVolt"
    '
    'FunctionLabel
    '
    Me.FunctionLabel.BackColor = System.Drawing.Color.White
    Me.FunctionLabel.Cursor = System.Windows.Forms.Cursors.Default
    Me.FunctionLabel.ForeColor = System.Drawing.SystemColors.ControlText
    resources.ApplyResources(Me.FunctionLabel, "FunctionLabel")
    Me.FunctionLabel.Name = "FunctionLabel"
    '
    'lblMessageCheck
    '
    resources.ApplyResources(Me.lblMessageCheck, "lblMessageCheck")
    Me.lblMessageCheck.Name = "lblMessageCheck"
    '
    'TimerHVStart
    '
    '
    'frmHVDischarge
    '
    resources.ApplyResources(Me, "$this")
    Me.BackColor = System.Drawing.Color.White
    Me.ControlBox = False
    Me.Controls.Add(Me.lblMessageCheck)
    Me.Controls.Add(Me.lblcountdown)
    Me.Controls.Add(Me.picLED)
    Me.Controls.Add(Me.Picture1)
    Me.Controls.Add(Me.lblDisVolt)
    Me.Controls.Add(Me.FunctionLabel)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.ForeColor = System.Drawing.SystemColors.WindowText
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmHVDischarge"
    CType(Me.lblcountdown, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.picLED, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub
End Class
