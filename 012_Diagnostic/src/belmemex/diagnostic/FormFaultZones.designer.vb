Namespace belmemex.diagnostic
Partial Class FormFaultZones
    Inherits ClsFormControlUtil

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelNP As System.Windows.Forms.Panel
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents lblValCond As System.Windows.Forms.Label
    Friend WithEvents lblCond As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents PanelGridFaultZone As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents lblTimeGenerated As System.Windows.Forms.Label
    Friend WithEvents lblTimeGeneratedVal As System.Windows.Forms.Label
    Friend WithEvents lblRecDesc As System.Windows.Forms.Label
    Friend WithEvents lblFaultZone As System.Windows.Forms.Label
    Friend WithEvents pnlMessage As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlMsg As System.Windows.Forms.Panel
    Friend WithEvents pnlMsgTop As System.Windows.Forms.Panel
    Friend WithEvents pnlMsgLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlMsgRight As System.Windows.Forms.Panel
    Friend WithEvents rtbRecDesc As System.Windows.Forms.RichTextBox
    Friend WithEvents PnlMsgBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlMsgText As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US", False)
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormFaultZones))
        Me.PanelRight = New System.Windows.Forms.Panel()
        Me.PanelNP = New System.Windows.Forms.Panel()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.lblValCond = New System.Windows.Forms.Label()
        Me.lblCond = New System.Windows.Forms.Label()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.pnlMsg = New System.Windows.Forms.Panel()
        Me.pnlMsgText = New System.Windows.Forms.Panel()
        Me.rtbRecDesc = New System.Windows.Forms.RichTextBox()
        Me.PnlMsgBottom = New System.Windows.Forms.Panel()
        Me.pnlMsgRight = New System.Windows.Forms.Panel()
        Me.pnlMsgLeft = New System.Windows.Forms.Panel()
        Me.pnlMsgTop = New System.Windows.Forms.Panel()
        Me.lblRecDesc = New System.Windows.Forms.Label()
        Me.lblFaultZone = New System.Windows.Forms.Label()
        Me.PanelGridFaultZone = New System.Windows.Forms.Panel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.lblTimeGeneratedVal = New System.Windows.Forms.Label()
        Me.lblTimeGenerated = New System.Windows.Forms.Label()
        Me.PanelRight.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.pnlMsg.SuspendLayout()
        Me.pnlMsgText.SuspendLayout()
        Me.pnlMsgTop.SuspendLayout()
        Me.PanelGridFaultZone.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelRight
        '
        Me.PanelRight.AutoScroll = True
        Me.PanelRight.BackColor = System.Drawing.Color.White
        Me.PanelRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRight.Controls.Add(Me.PanelNP)
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelRight.Location = New System.Drawing.Point(693, 0)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Size = New System.Drawing.Size(180, 710)
        Me.PanelRight.TabIndex = 99
        '
        'PanelNP
        '
        Me.PanelNP.DockPadding.All = 5
        Me.PanelNP.Location = New System.Drawing.Point(0, 0)
        Me.PanelNP.Name = "PanelNP"
        Me.PanelNP.Size = New System.Drawing.Size(175, 416)
        Me.PanelNP.TabIndex = 8
        '
        'PanelTop
        '
        Me.PanelTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTop.Controls.Add(Me.lblValCond)
        Me.PanelTop.Controls.Add(Me.lblCond)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.DockPadding.Bottom = 2
        Me.PanelTop.DockPadding.Left = 2
        Me.PanelTop.DockPadding.Right = 2
        Me.PanelTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(693, 30)
        Me.PanelTop.TabIndex = 100
        '
        'lblValCond
        '
        Me.lblValCond.BackColor = System.Drawing.SystemColors.Control
        Me.lblValCond.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblValCond.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValCond.Location = New System.Drawing.Point(104, 8)
        Me.lblValCond.Name = "lblValCond"
        Me.lblValCond.Size = New System.Drawing.Size(128, 16)
        Me.lblValCond.TabIndex = 148
        Me.lblValCond.Text = "lblValCond"
        Me.lblValCond.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCond
        '
        Me.lblCond.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCond.Location = New System.Drawing.Point(8, 8)
        Me.lblCond.Name = "lblCond"
        Me.lblCond.Size = New System.Drawing.Size(88, 16)
        Me.lblCond.TabIndex = 147
        Me.lblCond.Text = "Health Level"
        Me.lblCond.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelMain
        '
        Me.PanelMain.AutoScroll = True
        Me.PanelMain.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelMain.Controls.Add(Me.PanelGridFaultZone)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Location = New System.Drawing.Point(0, 30)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(193, 156)
        Me.PanelMain.TabIndex = 101
        '
        'pnlMsg
        '
        Me.pnlMsg.BackColor = System.Drawing.Color.White
        Me.pnlMsg.Controls.Add(Me.pnlMsgText)
        Me.pnlMsg.Controls.Add(Me.PnlMsgBottom)
        Me.pnlMsg.Controls.Add(Me.pnlMsgRight)
        Me.pnlMsg.Controls.Add(Me.pnlMsgLeft)
        Me.pnlMsg.Controls.Add(Me.pnlMsgTop)
        Me.pnlMsg.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMsg.Location = New System.Drawing.Point(0, 520)
        Me.pnlMsg.Name = "pnlMsg"
        Me.pnlMsg.Size = New System.Drawing.Size(691, 110)
        Me.pnlMsg.TabIndex = 2
        '
        'pnlMsgText
        '
        Me.pnlMsgText.Controls.Add(Me.rtbRecDesc)
        Me.pnlMsgText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMsgText.Location = New System.Drawing.Point(56, 32)
        Me.pnlMsgText.Name = "pnlMsgText"
        Me.pnlMsgText.Size = New System.Drawing.Size(611, 86)
        Me.pnlMsgText.TabIndex = 4
        '
        'rtbRecDesc
        '
        Me.rtbRecDesc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbRecDesc.Location = New System.Drawing.Point(0, 0)
        Me.rtbRecDesc.Name = "rtbRecDesc"
        Me.rtbRecDesc.ReadOnly = True
        Me.rtbRecDesc.Size = New System.Drawing.Size(611, 86)
        Me.rtbRecDesc.TabIndex = 7
        Me.rtbRecDesc.Text = ""
        '
        'PnlMsgBottom
        '
        Me.PnlMsgBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlMsgBottom.Location = New System.Drawing.Point(56, 118)
        Me.PnlMsgBottom.Name = "PnlMsgBottom"
        Me.PnlMsgBottom.Size = New System.Drawing.Size(611, 16)
        Me.PnlMsgBottom.TabIndex = 3
        '
        'pnlMsgRight
        '
        Me.pnlMsgRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlMsgRight.Location = New System.Drawing.Point(667, 32)
        Me.pnlMsgRight.Name = "pnlMsgRight"
        Me.pnlMsgRight.Size = New System.Drawing.Size(24, 102)
        Me.pnlMsgRight.TabIndex = 2
        '
        'pnlMsgLeft
        '
        Me.pnlMsgLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlMsgLeft.Location = New System.Drawing.Point(0, 32)
        Me.pnlMsgLeft.Name = "pnlMsgLeft"
        Me.pnlMsgLeft.Size = New System.Drawing.Size(56, 102)
        Me.pnlMsgLeft.TabIndex = 1
        '
        'pnlMsgTop
        '
        Me.pnlMsgTop.BackColor = System.Drawing.Color.White
        Me.pnlMsgTop.Controls.Add(Me.lblRecDesc)
        Me.pnlMsgTop.Controls.Add(Me.lblFaultZone)
        Me.pnlMsgTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMsgTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlMsgTop.Name = "pnlMsgTop"
        Me.pnlMsgTop.Size = New System.Drawing.Size(691, 32)
        Me.pnlMsgTop.TabIndex = 0
        '
        'lblRecDesc
        '
        Me.lblRecDesc.Location = New System.Drawing.Point(8, 8)
        Me.lblRecDesc.Name = "lblRecDesc"
        Me.lblRecDesc.Size = New System.Drawing.Size(96, 16)
        Me.lblRecDesc.TabIndex = 5
        '
        'lblFaultZone
        '
        Me.lblFaultZone.Location = New System.Drawing.Point(128, 8)
        Me.lblFaultZone.Name = "lblFaultZone"
        Me.lblFaultZone.Size = New System.Drawing.Size(296, 16)
        Me.lblFaultZone.TabIndex = 7
        '
        'PanelGridFaultZone
        '
        Me.PanelGridFaultZone.AutoScroll = True
        Me.PanelGridFaultZone.BackColor = System.Drawing.Color.White
        Me.PanelGridFaultZone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelGridFaultZone.DockPadding.All = 5
        Me.PanelGridFaultZone.Location = New System.Drawing.Point(0, 0)
        Me.PanelGridFaultZone.Name = "PanelGridFaultZone"
        Me.PanelGridFaultZone.Size = New System.Drawing.Size(191, 320)
        Me.PanelGridFaultZone.TabIndex = 1
        '
        'PanelBottom
        '
        Me.PanelBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottom.Controls.Add(Me.pnlMsg)
        Me.PanelBottom.Controls.Add(Me.lblTimeGeneratedVal)
        Me.PanelBottom.Controls.Add(Me.lblTimeGenerated)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 686)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(693, 134)
        Me.PanelBottom.TabIndex = 102
        '
        'lblTimeGeneratedVal
        '
        Me.lblTimeGeneratedVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeGeneratedVal.Location = New System.Drawing.Point(104, 115)
        Me.lblTimeGeneratedVal.Name = "lblTimeGeneratedVal"
        Me.lblTimeGeneratedVal.Size = New System.Drawing.Size(152, 16)
        Me.lblTimeGeneratedVal.TabIndex = 150
        Me.lblTimeGeneratedVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTimeGenerated
        '
        Me.lblTimeGenerated.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTimeGenerated.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeGenerated.Location = New System.Drawing.Point(8, 115)
        Me.lblTimeGenerated.Name = "lblTimeGenerated"
        Me.lblTimeGenerated.Size = New System.Drawing.Size(88, 16)
        Me.lblTimeGenerated.TabIndex = 149
        Me.lblTimeGenerated.Text = Global.belmemex.util.MultiLang.Translate("Last Updated:")
        Me.lblTimeGenerated.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FormFaultZones
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(870, 710)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelRight)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormFaultZones"
        Me.Text = Global.belmemex.util.MultiLang.Translate("Results")
        Me.PanelRight.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.pnlMsg.ResumeLayout(False)
        Me.pnlMsgText.ResumeLayout(False)
        Me.pnlMsgTop.ResumeLayout(False)
        Me.PanelGridFaultZone.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


End Class
End Namespace
