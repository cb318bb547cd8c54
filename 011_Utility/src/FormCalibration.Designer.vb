<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCalibration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents PanelChild As System.Windows.Forms.Panel
    Friend WithEvents lblEmaxCalDiscription As System.Windows.Forms.Label
    Friend WithEvents lblMCECalDiscription As System.Windows.Forms.Label
    Friend WithEvents lblEmaxCal As System.Windows.Forms.Label
    Friend WithEvents lblMCECal As System.Windows.Forms.Label
    Friend WithEvents txtMCECalLoc As System.Windows.Forms.TextBox
    Friend WithEvents txtEmaxCalLoc As System.Windows.Forms.TextBox
    Friend WithEvents btnChangeMCECalLoc As System.Windows.Forms.Button
    Friend WithEvents btnChangeEmaxCalLoc As System.Windows.Forms.Button
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents emaxConvertBtn As System.Windows.Forms.Button
    Friend WithEvents mceConvertBtn As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCalibration))
        Me.PanelChild = New System.Windows.Forms.Panel()
        Me.emaxConvertBtn = New System.Windows.Forms.Button()
        Me.mceConvertBtn = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnChangeEmaxCalLoc = New System.Windows.Forms.Button()
        Me.btnChangeMCECalLoc = New System.Windows.Forms.Button()
        Me.txtEmaxCalLoc = New System.Windows.Forms.TextBox()
        Me.txtMCECalLoc = New System.Windows.Forms.TextBox()
        Me.lblEmaxCalDiscription = New System.Windows.Forms.Label()
        Me.lblMCECalDiscription = New System.Windows.Forms.Label()
        Me.lblEmaxCal = New System.Windows.Forms.Label()
        Me.lblMCECal = New System.Windows.Forms.Label()
        Me.PanelChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelChild
        '
        Me.PanelChild.BackColor = System.Drawing.Color.White
        Me.PanelChild.Controls.Add(Me.emaxConvertBtn)
        Me.PanelChild.Controls.Add(Me.mceConvertBtn)
        Me.PanelChild.Controls.Add(Me.Label2)
        Me.PanelChild.Controls.Add(Me.label1)
        Me.PanelChild.Controls.Add(Me.btnChangeEmaxCalLoc)
        Me.PanelChild.Controls.Add(Me.btnChangeMCECalLoc)
        Me.PanelChild.Controls.Add(Me.txtEmaxCalLoc)
        Me.PanelChild.Controls.Add(Me.txtMCECalLoc)
        Me.PanelChild.Controls.Add(Me.lblEmaxCalDiscription)
        Me.PanelChild.Controls.Add(Me.lblMCECalDiscription)
        Me.PanelChild.Controls.Add(Me.lblEmaxCal)
        Me.PanelChild.Controls.Add(Me.lblMCECal)
        resources.ApplyResources(Me.PanelChild, "PanelChild")
        Me.PanelChild.Name = "PanelChild"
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
        'FormCalibration
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelChild)
        Me.Name = "FormCalibration"
        Me.PanelChild.ResumeLayout(False)
        Me.PanelChild.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
