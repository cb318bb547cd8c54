Partial Class FormDataBase
    Inherits System.Windows.Forms.Form

    ' simply calls inherited Form.Dispose() to deal with any Form issues with .Net 2
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents backupBtn As System.Windows.Forms.Button
    Friend WithEvents lblDBConvertDiscription As System.Windows.Forms.Label
    Friend WithEvents lblDBConvert As System.Windows.Forms.Label
    Friend WithEvents updateDBBtn As System.Windows.Forms.Button
    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents gbDBOptions As System.Windows.Forms.GroupBox
    Friend WithEvents rbInitialDB As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents localDBLabel As System.Windows.Forms.Label
    Friend WithEvents dbDescription As System.Windows.Forms.Label
    Friend WithEvents diagnosticLabel As System.Windows.Forms.Label
    Friend WithEvents dbPathLabel As System.Windows.Forms.Label
    Friend WithEvents dbPathTB As System.Windows.Forms.TextBox
    Friend WithEvents convertDBBtn As System.Windows.Forms.Button
    Friend WithEvents attachDBBtn As System.Windows.Forms.Button
    Friend WithEvents detachDBBtn As System.Windows.Forms.Button
    Friend WithEvents diagnosticsBtn As System.Windows.Forms.Button
    Friend WithEvents localEditorBtn As System.Windows.Forms.Button
    Friend WithEvents errorLabel As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDataBase))
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.convertDBBtn = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.updateDBBtn = New System.Windows.Forms.Button()
        Me.backupBtn = New System.Windows.Forms.Button()
        Me.errorLabel = New System.Windows.Forms.Label()
        Me.localEditorBtn = New System.Windows.Forms.Button()
        Me.diagnosticsBtn = New System.Windows.Forms.Button()
        Me.detachDBBtn = New System.Windows.Forms.Button()
        Me.attachDBBtn = New System.Windows.Forms.Button()
        Me.dbPathLabel = New System.Windows.Forms.Label()
        Me.dbPathTB = New System.Windows.Forms.TextBox()
        Me.diagnosticLabel = New System.Windows.Forms.Label()
        Me.localDBLabel = New System.Windows.Forms.Label()
        Me.dbDescription = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDBConvertDiscription = New System.Windows.Forms.Label()
        Me.lblDBConvert = New System.Windows.Forms.Label()
        Me.gbDBOptions = New System.Windows.Forms.GroupBox()
        Me.rbInitialDB = New System.Windows.Forms.RadioButton()
        Me.PanelChild.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.gbDBOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.convertDBBtn)
        Me.PanelChild.Controls.Add(Me.Panel1)
        Me.PanelChild.Controls.Add(Me.Label3)
        Me.PanelChild.Controls.Add(Me.lblDBConvertDiscription)
        Me.PanelChild.Controls.Add(Me.lblDBConvert)
        Me.PanelChild.Controls.Add(Me.gbDBOptions)
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
        '
        'convertDBBtn
        '
        Me.convertDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.convertDBBtn, "convertDBBtn")
        Me.convertDBBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.convertDBBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.convertDBBtn.Name = "convertDBBtn"
        Me.convertDBBtn.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.updateDBBtn)
        Me.Panel1.Controls.Add(Me.backupBtn)
        Me.Panel1.Controls.Add(Me.errorLabel)
        Me.Panel1.Controls.Add(Me.localEditorBtn)
        Me.Panel1.Controls.Add(Me.diagnosticsBtn)
        Me.Panel1.Controls.Add(Me.detachDBBtn)
        Me.Panel1.Controls.Add(Me.attachDBBtn)
        Me.Panel1.Controls.Add(Me.dbPathLabel)
        Me.Panel1.Controls.Add(Me.dbPathTB)
        Me.Panel1.Controls.Add(Me.diagnosticLabel)
        Me.Panel1.Controls.Add(Me.localDBLabel)
        Me.Panel1.Controls.Add(Me.dbDescription)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'updateDBBtn
        '
        Me.updateDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.updateDBBtn, "updateDBBtn")
        Me.updateDBBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.updateDBBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.updateDBBtn.Name = "updateDBBtn"
        Me.updateDBBtn.UseVisualStyleBackColor = False
        '
        'backupBtn
        '
        Me.backupBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.backupBtn, "backupBtn")
        Me.backupBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.backupBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.backupBtn.Name = "backupBtn"
        Me.backupBtn.UseVisualStyleBackColor = False
        '
        'errorLabel
        '
        Me.errorLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.errorLabel, "errorLabel")
        Me.errorLabel.Name = "errorLabel"
        '
        'localEditorBtn
        '
        Me.localEditorBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.localEditorBtn, "localEditorBtn")
        Me.localEditorBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.localEditorBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.localEditorBtn.Name = "localEditorBtn"
        Me.localEditorBtn.UseVisualStyleBackColor = False
        '
        'diagnosticsBtn
        '
        Me.diagnosticsBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.diagnosticsBtn, "diagnosticsBtn")
        Me.diagnosticsBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.diagnosticsBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.diagnosticsBtn.Name = "diagnosticsBtn"
        Me.diagnosticsBtn.UseVisualStyleBackColor = False
        '
        'detachDBBtn
        '
        Me.detachDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.detachDBBtn, "detachDBBtn")
        Me.detachDBBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.detachDBBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.detachDBBtn.Name = "detachDBBtn"
        Me.detachDBBtn.UseVisualStyleBackColor = False
        '
        'attachDBBtn
        '
        resources.ApplyResources(Me.attachDBBtn, "attachDBBtn")
        Me.attachDBBtn.BackColor = System.Drawing.Color.WhiteSmoke
        Me.attachDBBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.attachDBBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.attachDBBtn.Name = "attachDBBtn"
        Me.attachDBBtn.UseVisualStyleBackColor = False
        '
        'dbPathLabel
        '
        resources.ApplyResources(Me.dbPathLabel, "dbPathLabel")
        Me.dbPathLabel.Name = "dbPathLabel"
        '
        'dbPathTB
        '
        resources.ApplyResources(Me.dbPathTB, "dbPathTB")
        Me.dbPathTB.Name = "dbPathTB"
        '
        'diagnosticLabel
        '
        Me.diagnosticLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.diagnosticLabel, "diagnosticLabel")
        Me.diagnosticLabel.Name = "diagnosticLabel"
        '
        'localDBLabel
        '
        resources.ApplyResources(Me.localDBLabel, "localDBLabel")
        Me.localDBLabel.Name = "localDBLabel"
        '
        'dbDescription
        '
        Me.dbDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.dbDescription, "dbDescription")
        Me.dbDescription.Name = "dbDescription"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblDBConvertDiscription
        '
        resources.ApplyResources(Me.lblDBConvertDiscription, "lblDBConvertDiscription")
        Me.lblDBConvertDiscription.Name = "lblDBConvertDiscription"
        '
        'lblDBConvert
        '
        Me.lblDBConvert.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.lblDBConvert, "lblDBConvert")
        Me.lblDBConvert.Name = "lblDBConvert"
        '
        'gbDBOptions
        '
        Me.gbDBOptions.Controls.Add(Me.rbInitialDB)
        resources.ApplyResources(Me.gbDBOptions, "gbDBOptions")
        Me.gbDBOptions.Name = "gbDBOptions"
        Me.gbDBOptions.TabStop = False
        '
        'rbInitialDB
        '
        Me.rbInitialDB.Checked = True
        resources.ApplyResources(Me.rbInitialDB, "rbInitialDB")
        Me.rbInitialDB.Name = "rbInitialDB"
        Me.rbInitialDB.TabStop = True
        '
        'FormDataBase
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormDataBase"
        Me.PanelChild.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.gbDBOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
