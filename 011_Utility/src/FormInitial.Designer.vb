Partial Public Class FormInitial
    Inherits System.Windows.Forms.Form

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

    Public WithEvents PanelChild As System.Windows.Forms.SplitContainer
    Friend WithEvents lblMCECal As System.Windows.Forms.Label
    Friend WithEvents lblEmaxCal As System.Windows.Forms.Label
    Friend WithEvents gbDBOptions As System.Windows.Forms.GroupBox
    Friend WithEvents rbInitialDB As System.Windows.Forms.RadioButton
    Friend WithEvents rbConvertDB As System.Windows.Forms.RadioButton
    Friend WithEvents lblDBConvert As System.Windows.Forms.Label
    Friend WithEvents lblDBConvertDiscription As System.Windows.Forms.Label
    Friend WithEvents txtMCECalLoc As System.Windows.Forms.TextBox
    Friend WithEvents txtEmaxCalLoc As System.Windows.Forms.TextBox
    Friend WithEvents btnChangeMCECalLoc As System.Windows.Forms.Button
    Friend WithEvents btnChangeEmaxCalLoc As System.Windows.Forms.Button
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblEmaxCalDiscription As System.Windows.Forms.Label
    Friend WithEvents lblMCECalDiscription As System.Windows.Forms.Label
    Friend WithEvents mceConvertBtn As System.Windows.Forms.Button
    Friend WithEvents emaxConvertBtn As System.Windows.Forms.Button
    Friend WithEvents nextBtn As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInitial))
        Me.emaxConvertBtn = New System.Windows.Forms.Button()
        Me.mceConvertBtn = New System.Windows.Forms.Button()
        Me.nextBtn = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.gbDBOptions = New System.Windows.Forms.GroupBox()
        Me.rbInitialDB = New System.Windows.Forms.RadioButton()
        Me.rbConvertDB = New System.Windows.Forms.RadioButton()
        Me.lblDBConvert = New System.Windows.Forms.Label()
        Me.lblDBConvertDiscription = New System.Windows.Forms.Label()
        Me.lblEmaxCalDiscription = New System.Windows.Forms.Label()
        Me.lblMCECalDiscription = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnChangeEmaxCalLoc = New System.Windows.Forms.Button()
        Me.btnChangeMCECalLoc = New System.Windows.Forms.Button()
        Me.txtEmaxCalLoc = New System.Windows.Forms.TextBox()
        Me.txtMCECalLoc = New System.Windows.Forms.TextBox()
        Me.lblEmaxCal = New System.Windows.Forms.Label()
        Me.lblMCECal = New System.Windows.Forms.Label()
        Me.PanelChild = New System.Windows.Forms.SplitContainer()
        Me.gbDBOptions.SuspendLayout()
        CType(Me.PanelChild, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelChild.Panel1.SuspendLayout()
        Me.PanelChild.Panel2.SuspendLayout()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'emaxConvertBtn
        '
        Me.emaxConvertBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.emaxConvertBtn, "emaxConvertBtn")
        Me.emaxConvertBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.emaxConvertBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.emaxConvertBtn.Name = "emaxConvertBtn"
        Me.emaxConvertBtn.UseVisualStyleBackColor = False
        '
        'mceConvertBtn
        '
        Me.mceConvertBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.mceConvertBtn, "mceConvertBtn")
        Me.mceConvertBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.mceConvertBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.mceConvertBtn.Name = "mceConvertBtn"
        Me.mceConvertBtn.UseVisualStyleBackColor = False
        '
        'nextBtn
        '
        Me.nextBtn.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.nextBtn, "nextBtn")
        Me.nextBtn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.nextBtn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.nextBtn.Name = "nextBtn"
        Me.nextBtn.UseVisualStyleBackColor = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'gbDBOptions
        '
        Me.gbDBOptions.Controls.Add(Me.rbInitialDB)
        Me.gbDBOptions.Controls.Add(Me.rbConvertDB)
        resources.ApplyResources(Me.gbDBOptions, "gbDBOptions")
        Me.gbDBOptions.Name = "gbDBOptions"
        Me.gbDBOptions.TabStop = False
        '
        'rbInitialDB
        '
        resources.ApplyResources(Me.rbInitialDB, "rbInitialDB")
        Me.rbInitialDB.Name = "rbInitialDB"
        '
        'rbConvertDB
        '
        Me.rbConvertDB.Checked = True
        resources.ApplyResources(Me.rbConvertDB, "rbConvertDB")
        Me.rbConvertDB.Name = "rbConvertDB"
        Me.rbConvertDB.TabStop = True
        '
        'lblDBConvert
        '
        Me.lblDBConvert.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblDBConvert, "lblDBConvert")
        Me.lblDBConvert.Name = "lblDBConvert"
        '
        'lblDBConvertDiscription
        '
        resources.ApplyResources(Me.lblDBConvertDiscription, "lblDBConvertDiscription")
        Me.lblDBConvertDiscription.Name = "lblDBConvertDiscription"
        '
        'lblEmaxCalDiscription
        '
        resources.ApplyResources(Me.lblEmaxCalDiscription, "lblEmaxCalDiscription")
        Me.lblEmaxCalDiscription.Name = "lblEmaxCalDiscription"
        '
        'lblMCECalDiscription
        '
        resources.ApplyResources(Me.lblMCECalDiscription, "lblMCECalDiscription")
        Me.lblMCECalDiscription.Name = "lblMCECalDiscription"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'btnChangeEmaxCalLoc
        '
        resources.ApplyResources(Me.btnChangeEmaxCalLoc, "btnChangeEmaxCalLoc")
        Me.btnChangeEmaxCalLoc.Name = "btnChangeEmaxCalLoc"
        '
        'btnChangeMCECalLoc
        '
        resources.ApplyResources(Me.btnChangeMCECalLoc, "btnChangeMCECalLoc")
        Me.btnChangeMCECalLoc.Name = "btnChangeMCECalLoc"
        '
        'txtEmaxCalLoc
        '
        resources.ApplyResources(Me.txtEmaxCalLoc, "txtEmaxCalLoc")
        Me.txtEmaxCalLoc.Name = "txtEmaxCalLoc"
        Me.txtEmaxCalLoc.ReadOnly = True
        '
        'txtMCECalLoc
        '
        resources.ApplyResources(Me.txtMCECalLoc, "txtMCECalLoc")
        Me.txtMCECalLoc.Name = "txtMCECalLoc"
        Me.txtMCECalLoc.ReadOnly = True
        '
        'lblEmaxCal
        '
        Me.lblEmaxCal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblEmaxCal, "lblEmaxCal")
        Me.lblEmaxCal.Name = "lblEmaxCal"
        '
        'lblMCECal
        '
        Me.lblMCECal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblMCECal, "lblMCECal")
        Me.lblMCECal.Name = "lblMCECal"
        '
        'PanelChild
        '
        Me.PanelChild.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
        '
        'PanelChild.Panel1
        '
        Me.PanelChild.Panel1.BackColor = System.Drawing.Color.White
        Me.PanelChild.Panel1.Controls.Add(Me.emaxConvertBtn)
        Me.PanelChild.Panel1.Controls.Add(Me.label1)
        Me.PanelChild.Panel1.Controls.Add(Me.mceConvertBtn)
        Me.PanelChild.Panel1.Controls.Add(Me.lblMCECal)
        Me.PanelChild.Panel1.Controls.Add(Me.lblEmaxCal)
        Me.PanelChild.Panel1.Controls.Add(Me.lblEmaxCalDiscription)
        Me.PanelChild.Panel1.Controls.Add(Me.txtMCECalLoc)
        Me.PanelChild.Panel1.Controls.Add(Me.lblMCECalDiscription)
        Me.PanelChild.Panel1.Controls.Add(Me.txtEmaxCalLoc)
        Me.PanelChild.Panel1.Controls.Add(Me.Label2)
        Me.PanelChild.Panel1.Controls.Add(Me.btnChangeMCECalLoc)
        Me.PanelChild.Panel1.Controls.Add(Me.btnChangeEmaxCalLoc)
        '
        'PanelChild.Panel2
        '
        Me.PanelChild.Panel2.BackColor = System.Drawing.Color.White
        Me.PanelChild.Panel2.Controls.Add(Me.nextBtn)
        Me.PanelChild.Panel2.Controls.Add(Me.Label3)
        Me.PanelChild.Panel2.Controls.Add(Me.lblDBConvertDiscription)
        Me.PanelChild.Panel2.Controls.Add(Me.gbDBOptions)
        Me.PanelChild.Panel2.Controls.Add(Me.lblDBConvert)
        '
        'FormInitial
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormInitial"
        Me.gbDBOptions.ResumeLayout(False)
        Me.PanelChild.Panel1.ResumeLayout(False)
        Me.PanelChild.Panel1.PerformLayout()
        Me.PanelChild.Panel2.ResumeLayout(False)
        CType(Me.PanelChild, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelChild.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
