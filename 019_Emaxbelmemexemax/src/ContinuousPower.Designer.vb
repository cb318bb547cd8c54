Partial Class ContinuousPower
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents testTimer As System.Windows.Forms.Timer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTick As System.Windows.Forms.Label

    Friend WithEvents listBoxStatusHistory As System.Windows.Forms.ListBox
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContinuousPower))
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.listBoxStatusHistory = New System.Windows.Forms.ListBox()
        Me.lblTick = New System.Windows.Forms.Label()
        Me.testTimer = New System.Windows.Forms.Timer(Me.components)
        Me.lblTestCount = New System.Windows.Forms.Label()
        Me.lblAssetName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboxCounterEnabled = New System.Windows.Forms.CheckBox()
        Me.btnLeft = New System.Windows.Forms.Button()
        Me.btnRight = New System.Windows.Forms.Button()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnStop
        '
        Me.btnStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(133, 398)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(115, 46)
        Me.btnStop.TabIndex = 0
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStart.Location = New System.Drawing.Point(12, 398)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(115, 46)
        Me.btnStart.TabIndex = 1
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(571, 398)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(115, 46)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'TrackBar1
        '
        Me.TrackBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TrackBar1.LargeChange = 6
        Me.TrackBar1.Location = New System.Drawing.Point(62, 103)
        Me.TrackBar1.Maximum = 120
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(468, 45)
        Me.TrackBar1.TabIndex = 3
        Me.TrackBar1.TickFrequency = 3
        Me.TrackBar1.Value = 20
        '
        'listBoxStatusHistory
        '
        Me.listBoxStatusHistory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listBoxStatusHistory.FormattingEnabled = True
        Me.listBoxStatusHistory.Location = New System.Drawing.Point(12, 154)
        Me.listBoxStatusHistory.Name = "listBoxStatusHistory"
        Me.listBoxStatusHistory.Size = New System.Drawing.Size(674, 225)
        Me.listBoxStatusHistory.TabIndex = 4
        '
        'lblTick
        '
        Me.lblTick.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTick.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTick.Location = New System.Drawing.Point(586, 104)
        Me.lblTick.Name = "lblTick"
        Me.lblTick.Size = New System.Drawing.Size(100, 44)
        Me.lblTick.TabIndex = 5
        Me.lblTick.Text = "Label1"
        Me.lblTick.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'testTimer
        '
        '
        'lblTestCount
        '
        Me.lblTestCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTestCount.AutoSize = True
        Me.lblTestCount.Location = New System.Drawing.Point(295, 415)
        Me.lblTestCount.Name = "lblTestCount"
        Me.lblTestCount.Size = New System.Drawing.Size(16, 13)
        Me.lblTestCount.TabIndex = 6
        Me.lblTestCount.Text = "---"
        '
        'lblAssetName
        '
        Me.lblAssetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAssetName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAssetName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssetName.Location = New System.Drawing.Point(12, 9)
        Me.lblAssetName.Name = "lblAssetName"
        Me.lblAssetName.Size = New System.Drawing.Size(674, 51)
        Me.lblAssetName.TabIndex = 7
        Me.lblAssetName.Text = "<< Asset Name >>"
        Me.lblAssetName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Testing Interval (seconds)"
        '
        'cboxCounterEnabled
        '
        Me.cboxCounterEnabled.AutoSize = True
        Me.cboxCounterEnabled.Checked = True
        Me.cboxCounterEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cboxCounterEnabled.Location = New System.Drawing.Point(430, 415)
        Me.cboxCounterEnabled.Name = "cboxCounterEnabled"
        Me.cboxCounterEnabled.Size = New System.Drawing.Size(105, 17)
        Me.cboxCounterEnabled.TabIndex = 9
        Me.cboxCounterEnabled.Text = "Counter Enabled"
        Me.cboxCounterEnabled.UseVisualStyleBackColor = True
        '
        'btnLeft
        '
        Me.btnLeft.Location = New System.Drawing.Point(12, 104)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(44, 44)
        Me.btnLeft.TabIndex = 10
        Me.btnLeft.Text = "<"
        Me.btnLeft.UseVisualStyleBackColor = True
        '
        'btnRight
        '
        Me.btnRight.Location = New System.Drawing.Point(536, 104)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(44, 44)
        Me.btnRight.TabIndex = 11
        Me.btnRight.Text = ">"
        Me.btnRight.UseVisualStyleBackColor = True
        '
        'ContinuousPower
        '
        Me.ClientSize = New System.Drawing.Size(698, 456)
        Me.Controls.Add(Me.btnRight)
        Me.Controls.Add(Me.btnLeft)
        Me.Controls.Add(Me.cboxCounterEnabled)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblAssetName)
        Me.Controls.Add(Me.lblTestCount)
        Me.Controls.Add(Me.lblTick)
        Me.Controls.Add(Me.listBoxStatusHistory)
        Me.Controls.Add(Me.TrackBar1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnStop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ContinuousPower"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblTestCount As System.Windows.Forms.Label
    Friend WithEvents lblAssetName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents cboxCounterEnabled As System.Windows.Forms.CheckBox

End Class
