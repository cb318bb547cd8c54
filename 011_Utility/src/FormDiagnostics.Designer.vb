<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormDiagnostics
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDiagnostics))
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.runScanBtn = New System.Windows.Forms.Button()
        Me.cancelScanBtn = New System.Windows.Forms.Button()
        Me.repairDBBtn = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.descLabel = New System.Windows.Forms.Label()
        Me.resultsGB = New System.Windows.Forms.GroupBox()
        Me.scanAssetLabel = New System.Windows.Forms.Label()
        Me.resultsLabel = New System.Windows.Forms.Label()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.resultsLB = New System.Windows.Forms.ListBox()
        Me.diagnosticLabel = New System.Windows.Forms.Label()
        Me.diagnosticPB = New System.Windows.Forms.ProgressBar()
        Me.PanelChild.SuspendLayout()
        Me.resultsGB.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.runScanBtn)
        Me.PanelChild.Controls.Add(Me.cancelScanBtn)
        Me.PanelChild.Controls.Add(Me.repairDBBtn)
        Me.PanelChild.Controls.Add(Me.Label2)
        Me.PanelChild.Controls.Add(Me.descLabel)
        Me.PanelChild.Controls.Add(Me.resultsGB)
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
        '
        'runScanBtn
        '
        Me.runScanBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.runScanBtn, "runScanBtn")
        Me.runScanBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.runScanBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.runScanBtn.Name = "runScanBtn"
        Me.runScanBtn.UseVisualStyleBackColor = False
        '
        'cancelScanBtn
        '
        Me.cancelScanBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.cancelScanBtn, "cancelScanBtn")
        Me.cancelScanBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.cancelScanBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.cancelScanBtn.Name = "cancelScanBtn"
        Me.cancelScanBtn.UseVisualStyleBackColor = False
        '
        'repairDBBtn
        '
        Me.repairDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.repairDBBtn, "repairDBBtn")
        Me.repairDBBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.repairDBBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.repairDBBtn.Name = "repairDBBtn"
        Me.repairDBBtn.UseVisualStyleBackColor = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'descLabel
        '
        resources.ApplyResources(Me.descLabel, "descLabel")
        Me.descLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.descLabel.Name = "descLabel"
        '
        'resultsGB
        '
        Me.resultsGB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.resultsGB.Controls.Add(Me.scanAssetLabel)
        Me.resultsGB.Controls.Add(Me.resultsLabel)
        Me.resultsGB.Controls.Add(Me.statusLabel)
        Me.resultsGB.Controls.Add(Me.resultsLB)
        Me.resultsGB.Controls.Add(Me.diagnosticLabel)
        Me.resultsGB.Controls.Add(Me.diagnosticPB)
        resources.ApplyResources(Me.resultsGB, "resultsGB")
        Me.resultsGB.Name = "resultsGB"
        Me.resultsGB.TabStop = False
        '
        'scanAssetLabel
        '
        resources.ApplyResources(Me.scanAssetLabel, "scanAssetLabel")
        Me.scanAssetLabel.Name = "scanAssetLabel"
        '
        'resultsLabel
        '
        resources.ApplyResources(Me.resultsLabel, "resultsLabel")
        Me.resultsLabel.Name = "resultsLabel"
        '
        'statusLabel
        '
        Me.statusLabel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.statusLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.statusLabel, "statusLabel")
        Me.statusLabel.Name = "statusLabel"
        '
        'resultsLB
        '
        Me.resultsLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.resultsLB.FormattingEnabled = True
        resources.ApplyResources(Me.resultsLB, "resultsLB")
        Me.resultsLB.Name = "resultsLB"
        '
        'diagnosticLabel
        '
        resources.ApplyResources(Me.diagnosticLabel, "diagnosticLabel")
        Me.diagnosticLabel.Name = "diagnosticLabel"
        '
        'diagnosticPB
        '
        Me.diagnosticPB.ForeColor = System.Drawing.Color.Green
        resources.ApplyResources(Me.diagnosticPB, "diagnosticPB")
        Me.diagnosticPB.Name = "diagnosticPB"
        '
        'FormDiagnostics
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormDiagnostics"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.resultsGB.ResumeLayout(False)
        Me.resultsGB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PanelChild As Panel
    Friend WithEvents diagnosticPB As ProgressBar
    Friend WithEvents diagnosticLabel As Label
    Friend WithEvents resultsGB As GroupBox
    Friend WithEvents descLabel As Label
    Friend WithEvents statusLabel As Label
    Friend WithEvents resultsLB As ListBox
    Friend WithEvents resultsLabel As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents scanAssetLabel As Label
    Friend WithEvents repairDBBtn As Button
    Friend WithEvents cancelScanBtn As Button
    Friend WithEvents runScanBtn As Button
End Class
