<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDBUpdate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDBUpdate))
        Me.updateDBBtn = New System.Windows.Forms.Button()
        Me.currentInsertLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.currentUpdateLabel = New System.Windows.Forms.Label()
        Me.currentStructureLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.detailStatusLabel = New System.Windows.Forms.Label()
        Me.currentDBLabel = New System.Windows.Forms.Label()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.closeBtn = New System.Windows.Forms.Button()
        Me.cancelBtn = New System.Windows.Forms.Button()
        Me.mainSC = New System.Windows.Forms.SplitContainer()
        Me.backupDBCB = New System.Windows.Forms.CheckBox()
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSC.Panel1.SuspendLayout()
        Me.mainSC.Panel2.SuspendLayout()
        Me.mainSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'updateDBBtn
        '
        Me.updateDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.updateDBBtn, "updateDBBtn")
        Me.updateDBBtn.Name = "updateDBBtn"
        Me.updateDBBtn.UseVisualStyleBackColor = False
        '
        'currentInsertLabel
        '
        resources.ApplyResources(Me.currentInsertLabel, "currentInsertLabel")
        Me.currentInsertLabel.Name = "currentInsertLabel"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'currentUpdateLabel
        '
        resources.ApplyResources(Me.currentUpdateLabel, "currentUpdateLabel")
        Me.currentUpdateLabel.Name = "currentUpdateLabel"
        '
        'currentStructureLabel
        '
        resources.ApplyResources(Me.currentStructureLabel, "currentStructureLabel")
        Me.currentStructureLabel.Name = "currentStructureLabel"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'detailStatusLabel
        '
        resources.ApplyResources(Me.detailStatusLabel, "detailStatusLabel")
        Me.detailStatusLabel.Name = "detailStatusLabel"
        '
        'currentDBLabel
        '
        resources.ApplyResources(Me.currentDBLabel, "currentDBLabel")
        Me.currentDBLabel.Name = "currentDBLabel"
        '
        'statusLabel
        '
        resources.ApplyResources(Me.statusLabel, "statusLabel")
        Me.statusLabel.Name = "statusLabel"
        '
        'closeBtn
        '
        Me.closeBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.closeBtn, "closeBtn")
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.UseVisualStyleBackColor = False
        '
        'cancelBtn
        '
        Me.cancelBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.cancelBtn, "cancelBtn")
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.UseVisualStyleBackColor = False
        '
        'mainSC
        '
        resources.ApplyResources(Me.mainSC, "mainSC")
        Me.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.mainSC.Name = "mainSC"
        '
        'mainSC.Panel1
        '
        Me.mainSC.Panel1.BackColor = System.Drawing.Color.White
        Me.mainSC.Panel1.Controls.Add(Me.backupDBCB)
        Me.mainSC.Panel1.Controls.Add(Me.currentDBLabel)
        Me.mainSC.Panel1.Controls.Add(Me.currentInsertLabel)
        Me.mainSC.Panel1.Controls.Add(Me.statusLabel)
        Me.mainSC.Panel1.Controls.Add(Me.Label6)
        Me.mainSC.Panel1.Controls.Add(Me.detailStatusLabel)
        Me.mainSC.Panel1.Controls.Add(Me.currentUpdateLabel)
        Me.mainSC.Panel1.Controls.Add(Me.Label2)
        Me.mainSC.Panel1.Controls.Add(Me.currentStructureLabel)
        '
        'mainSC.Panel2
        '
        Me.mainSC.Panel2.BackColor = System.Drawing.Color.Orange
        Me.mainSC.Panel2.Controls.Add(Me.cancelBtn)
        Me.mainSC.Panel2.Controls.Add(Me.updateDBBtn)
        Me.mainSC.Panel2.Controls.Add(Me.closeBtn)
        '
        'backupDBCB
        '
        resources.ApplyResources(Me.backupDBCB, "backupDBCB")
        Me.backupDBCB.Name = "backupDBCB"
        Me.backupDBCB.UseVisualStyleBackColor = True
        '
        'FormDBUpdate
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.mainSC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDBUpdate"
        Me.mainSC.Panel1.ResumeLayout(False)
        Me.mainSC.Panel1.PerformLayout()
        Me.mainSC.Panel2.ResumeLayout(False)
        CType(Me.mainSC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents updateDBBtn As Button
    Friend WithEvents currentInsertLabel As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents currentUpdateLabel As Label
    Friend WithEvents currentStructureLabel As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents detailStatusLabel As Label
    Friend WithEvents currentDBLabel As Label
    Friend WithEvents statusLabel As Label
    Friend WithEvents closeBtn As Button
    Friend WithEvents cancelBtn As Button
    Friend WithEvents mainSC As SplitContainer
    Friend WithEvents backupDBCB As CheckBox
End Class
