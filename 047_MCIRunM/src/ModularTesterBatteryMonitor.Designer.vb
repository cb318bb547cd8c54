<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModularTesterBatteryMonitor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModularTesterBatteryMonitor))
        Me.ContainerStrip = New System.Windows.Forms.ToolStrip()
        Me.BatteryStatusBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.BatteryLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnDeEnergizedMotorCheck = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ContainerStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContainerStrip
        '
        Me.ContainerStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ContainerStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BatteryStatusBar, Me.BatteryLabel, Me.ToolStripSeparator1, Me.btnDeEnergizedMotorCheck, Me.ToolStripSeparator2})
        Me.ContainerStrip.Location = New System.Drawing.Point(0, 0)
        Me.ContainerStrip.Name = "ContainerStrip"
        Me.ContainerStrip.Size = New System.Drawing.Size(897, 29)
        Me.ContainerStrip.TabIndex = 1
        Me.ContainerStrip.Text = "Tester Monitor"
        '
        'BatteryStatusBar
        '
        Me.BatteryStatusBar.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.BatteryStatusBar.ForeColor = System.Drawing.Color.DarkOliveGreen
        Me.BatteryStatusBar.Name = "BatteryStatusBar"
        Me.BatteryStatusBar.Size = New System.Drawing.Size(100, 26)
        Me.BatteryStatusBar.Step = 1
        Me.BatteryStatusBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'BatteryLabel
        '
        Me.BatteryLabel.AutoToolTip = True
        Me.BatteryLabel.Name = "BatteryLabel"
        Me.BatteryLabel.Size = New System.Drawing.Size(79, 26)
        Me.BatteryLabel.Text = "Battery Status"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 29)
        '
        'btnDeEnergizedMotorCheck
        '
        Me.btnDeEnergizedMotorCheck.AutoToolTip = False
        Me.btnDeEnergizedMotorCheck.BackColor = System.Drawing.SystemColors.Control
        Me.btnDeEnergizedMotorCheck.Image = CType(resources.GetObject("btnDeEnergizedMotorCheck.Image"), System.Drawing.Image)
        Me.btnDeEnergizedMotorCheck.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeEnergizedMotorCheck.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDeEnergizedMotorCheck.Name = "btnDeEnergizedMotorCheck"
        Me.btnDeEnergizedMotorCheck.Size = New System.Drawing.Size(176, 26)
        Me.btnDeEnergizedMotorCheck.Text = "De-Energized Voltage Check"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 29)
        '
        'ModularTesterBatteryMonitor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.ContainerStrip)
        Me.Name = "ModularTesterBatteryMonitor"
        Me.Size = New System.Drawing.Size(897, 29)
        Me.ContainerStrip.ResumeLayout(False)
        Me.ContainerStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContainerStrip As ToolStrip
    Friend WithEvents BatteryStatusBar As ToolStripProgressBar
    Friend WithEvents btnDeEnergizedMotorCheck As ToolStripButton
    Friend WithEvents BatteryLabel As ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
End Class
