Namespace belmemex.report
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WordReportOptionsPanelLoader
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WordReportOptionsPanelLoader))
        Me.activeTestTypeLV = New System.Windows.Forms.ListView()
        Me.assetTypeLB = New System.Windows.Forms.Label()
        Me.wordTemplateDisplayerPanel = New System.Windows.Forms.Panel()
        Me.removeTemplateBT = New System.Windows.Forms.Button()
        Me.loadTemplateBT = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lastTestDateRB = New System.Windows.Forms.RadioButton()
        Me.selectTestDateRB = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.userDefinedRB = New System.Windows.Forms.RadioButton()
        Me.belmemexDefaultTemplateRB = New System.Windows.Forms.RadioButton()
        Me.createReportBT = New System.Windows.Forms.Button()
        Me.wordTemplateDisplayerPanel.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'activeTestTypeLV
        '
        Me.activeTestTypeLV.Location = New System.Drawing.Point(9, 56)
        Me.activeTestTypeLV.Name = "activeTestTypeLV"
        Me.activeTestTypeLV.Size = New System.Drawing.Size(640, 238)
        Me.activeTestTypeLV.TabIndex = 0
        Me.activeTestTypeLV.UseCompatibleStateImageBehavior = False
        '
        'assetTypeLB
        '
        Me.assetTypeLB.AutoSize = True
        Me.assetTypeLB.Location = New System.Drawing.Point(6, 30)
        Me.assetTypeLB.Name = "assetTypeLB"
        Me.assetTypeLB.Size = New System.Drawing.Size(89, 13)
        Me.assetTypeLB.TabIndex = 2
        Me.assetTypeLB.Text = "Asset Type Label"
        '
        'wordTemplateDisplayerPanel
        '
        Me.wordTemplateDisplayerPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wordTemplateDisplayerPanel.Controls.Add(Me.removeTemplateBT)
        Me.wordTemplateDisplayerPanel.Controls.Add(Me.loadTemplateBT)
        Me.wordTemplateDisplayerPanel.Controls.Add(Me.GroupBox3)
        Me.wordTemplateDisplayerPanel.Controls.Add(Me.GroupBox2)
        Me.wordTemplateDisplayerPanel.Controls.Add(Me.GroupBox1)
        Me.wordTemplateDisplayerPanel.Controls.Add(Me.createReportBT)
        Me.wordTemplateDisplayerPanel.Location = New System.Drawing.Point(12, 12)
        Me.wordTemplateDisplayerPanel.Name = "wordTemplateDisplayerPanel"
        Me.wordTemplateDisplayerPanel.Size = New System.Drawing.Size(671, 527)
        Me.wordTemplateDisplayerPanel.TabIndex = 3
        '
        'removeTemplateBT
        '
        Me.removeTemplateBT.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.removeTemplateBT.Location = New System.Drawing.Point(22, 479)
        Me.removeTemplateBT.Name = "removeTemplateBT"
        Me.removeTemplateBT.Size = New System.Drawing.Size(119, 45)
        Me.removeTemplateBT.TabIndex = 10
        Me.removeTemplateBT.Text = "Delete Template"
        Me.removeTemplateBT.UseVisualStyleBackColor = True
        '
        'loadTemplateBT
        '
        Me.loadTemplateBT.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.loadTemplateBT.Location = New System.Drawing.Point(403, 479)
        Me.loadTemplateBT.Name = "loadTemplateBT"
        Me.loadTemplateBT.Size = New System.Drawing.Size(119, 45)
        Me.loadTemplateBT.TabIndex = 9
        Me.loadTemplateBT.Text = "Upload Template"
        Me.loadTemplateBT.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.assetTypeLB)
        Me.GroupBox3.Controls.Add(Me.activeTestTypeLV)
        Me.GroupBox3.Location = New System.Drawing.Point(13, 139)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(655, 300)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Template Selection"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lastTestDateRB)
        Me.GroupBox2.Controls.Add(Me.selectTestDateRB)
        Me.GroupBox2.Location = New System.Drawing.Point(246, 18)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(221, 100)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Test Date  Options"
        '
        'lastTestDateRB
        '
        Me.lastTestDateRB.AutoSize = True
        Me.lastTestDateRB.Checked = True
        Me.lastTestDateRB.Location = New System.Drawing.Point(16, 30)
        Me.lastTestDateRB.Name = "lastTestDateRB"
        Me.lastTestDateRB.Size = New System.Drawing.Size(100, 17)
        Me.lastTestDateRB.TabIndex = 6
        Me.lastTestDateRB.TabStop = True
        Me.lastTestDateRB.Text = "Last Test Dates"
        Me.lastTestDateRB.UseVisualStyleBackColor = True
        '
        'selectTestDateRB
        '
        Me.selectTestDateRB.AutoSize = True
        Me.selectTestDateRB.Location = New System.Drawing.Point(16, 53)
        Me.selectTestDateRB.Name = "selectTestDateRB"
        Me.selectTestDateRB.Size = New System.Drawing.Size(110, 17)
        Me.selectTestDateRB.TabIndex = 7
        Me.selectTestDateRB.TabStop = True
        Me.selectTestDateRB.Text = "Select Test Dates"
        Me.selectTestDateRB.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.userDefinedRB)
        Me.GroupBox1.Controls.Add(Me.belmemexDefaultTemplateRB)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 18)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Template Type"
        '
        'userDefinedRB
        '
        Me.userDefinedRB.AutoSize = True
        Me.userDefinedRB.Location = New System.Drawing.Point(23, 30)
        Me.userDefinedRB.Name = "userDefinedRB"
        Me.userDefinedRB.Size = New System.Drawing.Size(139, 17)
        Me.userDefinedRB.TabIndex = 4
        Me.userDefinedRB.Text = "User Defined Templates"
        Me.userDefinedRB.UseVisualStyleBackColor = True
        '
        'belmemexDefaultTemplateRB
        '
        Me.belmemexDefaultTemplateRB.AutoSize = True
        Me.belmemexDefaultTemplateRB.Location = New System.Drawing.Point(23, 53)
        Me.belmemexDefaultTemplateRB.Name = "belmemexDefaultTemplateRB"
        Me.belmemexDefaultTemplateRB.Size = New System.Drawing.Size(143, 17)
        Me.belmemexDefaultTemplateRB.TabIndex = 5
        Me.belmemexDefaultTemplateRB.Text = "BelmeMex Default Templates"
        Me.belmemexDefaultTemplateRB.UseVisualStyleBackColor = True
        '
        'createReportBT
        '
        Me.createReportBT.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.createReportBT.Location = New System.Drawing.Point(528, 479)
        Me.createReportBT.Name = "createReportBT"
        Me.createReportBT.Size = New System.Drawing.Size(134, 45)
        Me.createReportBT.TabIndex = 3
        Me.createReportBT.Text = "Create Report"
        Me.createReportBT.UseVisualStyleBackColor = True
        '
        'WordReportOptionsPanelLoader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 551)
        Me.Controls.Add(Me.wordTemplateDisplayerPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "WordReportOptionsPanelLoader"
        Me.Text = "WordReportOptionsPanelLoader"
        Me.wordTemplateDisplayerPanel.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents activeTestTypeLV As System.Windows.Forms.ListView
    Friend WithEvents assetTypeLB As System.Windows.Forms.Label
    Friend WithEvents wordTemplateDisplayerPanel As Panel
    Friend WithEvents createReportBT As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents lastTestDateRB As RadioButton
    Friend WithEvents selectTestDateRB As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents userDefinedRB As RadioButton
    Friend WithEvents belmemexDefaultTemplateRB As RadioButton
    Friend WithEvents loadTemplateBT As Button
    Friend WithEvents removeTemplateBT As Button
End Class
End Namespace
