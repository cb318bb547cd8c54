Imports Emax.belmemex.emax
Namespace Global.Emax
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestLoopDelaySplashScreen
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
   Friend WithEvents TimeRemaining As System.Windows.Forms.Label
   Friend WithEvents Version As System.Windows.Forms.Label
   Friend WithEvents Copyright As System.Windows.Forms.Label
   Friend WithEvents MainLayoutPanel As System.Windows.Forms.TableLayoutPanel
   Friend WithEvents DetailsLayoutPanel As System.Windows.Forms.TableLayoutPanel

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
       Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Dim ContinueLooping As System.Windows.Forms.Button
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TestLoopDelaySplashScreen))
      Me.MainLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
      Me.DetailsLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
      Me.Version = New System.Windows.Forms.Label()
      Me.Copyright = New System.Windows.Forms.Label()
      Me.TimeRemaining = New System.Windows.Forms.Label()
      Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
      ContinueLooping = New System.Windows.Forms.Button()
      Me.MainLayoutPanel.SuspendLayout()
      Me.DetailsLayoutPanel.SuspendLayout()
      Me.SuspendLayout()
      '
      'ContinueLooping
      '
      ContinueLooping.Location = New System.Drawing.Point(3, 221)
      ContinueLooping.Name = "ContinueLooping"
      ContinueLooping.Size = New System.Drawing.Size(237, 79)
      ContinueLooping.TabIndex = 2
      ContinueLooping.Text = "&Continue Looping"
      ContinueLooping.UseVisualStyleBackColor = True
      AddHandler ContinueLooping.Click, Sub(s As Object, e As System.EventArgs) Me.ContinueLooping_MouseClick(s, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
      '
      'MainLayoutPanel
      '
      Me.MainLayoutPanel.BackgroundImage = CType(resources.GetObject("MainLayoutPanel.BackgroundImage"), System.Drawing.Image)
      Me.MainLayoutPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
      Me.MainLayoutPanel.ColumnCount = 2
      Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 243.0!))
      Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
      Me.MainLayoutPanel.Controls.Add(Me.DetailsLayoutPanel, 1, 1)
      Me.MainLayoutPanel.Controls.Add(Me.TimeRemaining, 1, 0)
      Me.MainLayoutPanel.Controls.Add(ContinueLooping, 0, 1)
      Me.MainLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
      Me.MainLayoutPanel.Location = New System.Drawing.Point(0, 0)
      Me.MainLayoutPanel.Name = "MainLayoutPanel"
      Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 218.0!))
      Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
      Me.MainLayoutPanel.Size = New System.Drawing.Size(496, 303)
      Me.MainLayoutPanel.TabIndex = 0
      '
      'DetailsLayoutPanel
      '
      Me.DetailsLayoutPanel.Anchor = System.Windows.Forms.AnchorStyles.None
      Me.DetailsLayoutPanel.BackColor = System.Drawing.Color.Transparent
      Me.DetailsLayoutPanel.ColumnCount = 1
      Me.DetailsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 247.0!))
      Me.DetailsLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 142.0!))
      Me.DetailsLayoutPanel.Controls.Add(Me.Version, 0, 0)
      Me.DetailsLayoutPanel.Controls.Add(Me.Copyright, 0, 1)
      Me.DetailsLayoutPanel.Location = New System.Drawing.Point(246, 221)
      Me.DetailsLayoutPanel.Name = "DetailsLayoutPanel"
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
      Me.DetailsLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
      Me.DetailsLayoutPanel.Size = New System.Drawing.Size(247, 79)
      Me.DetailsLayoutPanel.TabIndex = 1
      '
      'Version
      '
      Me.Version.Anchor = System.Windows.Forms.AnchorStyles.None
      Me.Version.BackColor = System.Drawing.Color.Transparent
      Me.Version.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Version.Location = New System.Drawing.Point(3, 9)
      Me.Version.Name = "Version"
      Me.Version.Size = New System.Drawing.Size(241, 20)
      Me.Version.TabIndex = 1
      Me.Version.Text = "Version {0}.{1:00}"
      '
      'Copyright
      '
      Me.Copyright.Anchor = System.Windows.Forms.AnchorStyles.None
      Me.Copyright.BackColor = System.Drawing.Color.Transparent
      Me.Copyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Copyright.Location = New System.Drawing.Point(3, 39)
      Me.Copyright.Name = "Copyright"
      Me.Copyright.Size = New System.Drawing.Size(241, 40)
      Me.Copyright.TabIndex = 2
      Me.Copyright.Text = "Copyright"
      '
      'TimeRemaining
      '
      Me.TimeRemaining.Anchor = System.Windows.Forms.AnchorStyles.None
      Me.TimeRemaining.BackColor = System.Drawing.Color.Transparent
      Me.TimeRemaining.Font = New System.Drawing.Font("Microsoft Sans Serif", 150.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.TimeRemaining.ForeColor = System.Drawing.Color.Lime
      Me.TimeRemaining.Location = New System.Drawing.Point(246, 3)
      Me.TimeRemaining.Name = "TimeRemaining"
      Me.TimeRemaining.Size = New System.Drawing.Size(247, 212)
      Me.TimeRemaining.TabIndex = 0
      Me.TimeRemaining.Text = "0"
      Me.TimeRemaining.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'Timer1
      '
      Me.Timer1.Enabled = True
      '
      'TestLoopDelaySplashScreen
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(496, 303)
      Me.ControlBox = False
      Me.Controls.Add(Me.MainLayoutPanel)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "TestLoopDelaySplashScreen"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.MainLayoutPanel.ResumeLayout(False)
      Me.DetailsLayoutPanel.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
End Namespace
