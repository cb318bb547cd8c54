<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimplifiedControlPanel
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
        Me.components = New System.ComponentModel.Container()
        Me.buttonFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnNotes = New System.Windows.Forms.Button()
        Me.btnComposeMessage = New System.Windows.Forms.Button()
        Me.BackBtnLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnGoBack = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.pnlAuxButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnData = New System.Windows.Forms.Button()
        Me.btnFaultZone = New System.Windows.Forms.Button()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.buttonFlowLayoutPanel.SuspendLayout()
        Me.BackBtnLayoutPanel.SuspendLayout()
        Me.pnlAuxButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonFlowLayoutPanel
        '
        Me.buttonFlowLayoutPanel.Controls.Add(Me.btnNotes)
        Me.buttonFlowLayoutPanel.Controls.Add(Me.btnComposeMessage)
        Me.buttonFlowLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.buttonFlowLayoutPanel.Name = "buttonFlowLayoutPanel"
        Me.buttonFlowLayoutPanel.Size = New System.Drawing.Size(252, 95)
        Me.buttonFlowLayoutPanel.TabIndex = 0
        '
        'btnNotes
        '
        Me.btnNotes.Location = New System.Drawing.Point(3, 3)
        Me.btnNotes.Name = "btnNotes"
        Me.btnNotes.Size = New System.Drawing.Size(120, 92)
        Me.btnNotes.TabIndex = 0
        Me.btnNotes.Text = "Message Center"
        Me.btnNotes.UseVisualStyleBackColor = True
        '
        'btnComposeMessage
        '
        Me.btnComposeMessage.Location = New System.Drawing.Point(129, 3)
        Me.btnComposeMessage.Name = "btnComposeMessage"
        Me.btnComposeMessage.Size = New System.Drawing.Size(120, 92)
        Me.btnComposeMessage.TabIndex = 1
        Me.btnComposeMessage.Text = "Compose Msg"
        Me.btnComposeMessage.UseVisualStyleBackColor = True
        '
        'BackBtnLayoutPanel
        '
        Me.BackBtnLayoutPanel.Controls.Add(Me.btnGoBack)
        Me.BackBtnLayoutPanel.Controls.Add(Me.btnExit)
        Me.BackBtnLayoutPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BackBtnLayoutPanel.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.BackBtnLayoutPanel.Location = New System.Drawing.Point(927, 0)
        Me.BackBtnLayoutPanel.Name = "BackBtnLayoutPanel"
        Me.BackBtnLayoutPanel.Size = New System.Drawing.Size(134, 102)
        Me.BackBtnLayoutPanel.TabIndex = 0
        '
        'btnGoBack
        '
        Me.btnGoBack.BackColor = System.Drawing.Color.Gold
        Me.btnGoBack.Location = New System.Drawing.Point(11, 3)
        Me.btnGoBack.Name = "btnGoBack"
        Me.btnGoBack.Size = New System.Drawing.Size(120, 92)
        Me.btnGoBack.TabIndex = 0
        Me.btnGoBack.Text = "Go Back"
        Me.btnGoBack.UseVisualStyleBackColor = False
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.Transparent
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.ForeColor = System.Drawing.Color.Black
        Me.btnExit.Location = New System.Drawing.Point(11, 101)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(120, 92)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'pnlAuxButtons
        '
        Me.pnlAuxButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAuxButtons.Controls.Add(Me.btnData)
        Me.pnlAuxButtons.Controls.Add(Me.btnFaultZone)
        Me.pnlAuxButtons.Controls.Add(Me.btnTest)
        Me.pnlAuxButtons.Location = New System.Drawing.Point(251, 0)
        Me.pnlAuxButtons.Name = "pnlAuxButtons"
        Me.pnlAuxButtons.Size = New System.Drawing.Size(670, 97)
        Me.pnlAuxButtons.TabIndex = 1
        '
        'btnData
        '
        Me.btnData.Location = New System.Drawing.Point(3, 3)
        Me.btnData.Name = "btnData"
        Me.btnData.Size = New System.Drawing.Size(120, 92)
        Me.btnData.TabIndex = 0
        Me.btnData.Text = "Test History"
        Me.btnData.UseVisualStyleBackColor = True
        '
        'btnFaultZone
        '
        Me.btnFaultZone.Location = New System.Drawing.Point(129, 3)
        Me.btnFaultZone.Name = "btnFaultZone"
        Me.btnFaultZone.Size = New System.Drawing.Size(120, 92)
        Me.btnFaultZone.TabIndex = 1
        Me.btnFaultZone.Text = "FaultZone"
        Me.btnFaultZone.UseVisualStyleBackColor = True
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(255, 3)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(120, 92)
        Me.btnTest.TabIndex = 2
        Me.btnTest.Text = "Test"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'SimplifiedControlPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlAuxButtons)
        Me.Controls.Add(Me.BackBtnLayoutPanel)
        Me.Controls.Add(Me.buttonFlowLayoutPanel)
        Me.Name = "SimplifiedControlPanel"
        Me.Size = New System.Drawing.Size(1061, 102)
        Me.buttonFlowLayoutPanel.ResumeLayout(False)
        Me.BackBtnLayoutPanel.ResumeLayout(False)
        Me.pnlAuxButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents buttonFlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BackBtnLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents pnlAuxButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnNotes As System.Windows.Forms.Button
    Friend WithEvents btnComposeMessage As System.Windows.Forms.Button
    Friend WithEvents btnData As System.Windows.Forms.Button
    Friend WithEvents btnFaultZone As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents btnGoBack As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
End Class
