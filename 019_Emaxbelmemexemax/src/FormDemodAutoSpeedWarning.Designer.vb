<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDemodAutoSpeedWarning
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Friend WithEvents txtCurrentRMS As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkSpeedFromFP As System.Windows.Forms.CheckBox
    Friend WithEvents chkSpeedFromSP As System.Windows.Forms.CheckBox
    Friend WithEvents txtSpeedFromFP As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSpeedFromSP As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFLA As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNPSpeed As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrentTrans As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDemodAutoSpeedWarning))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdAccept = New System.Windows.Forms.Button()
        Me.txtCurrentRMS = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkSpeedFromFP = New System.Windows.Forms.CheckBox()
        Me.chkSpeedFromSP = New System.Windows.Forms.CheckBox()
        Me.txtSpeedFromFP = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSpeedFromSP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFLA = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNPSpeed = New System.Windows.Forms.TextBox()
        Me.lblCurrentTrans = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdAccept
        '
        resources.ApplyResources(Me.cmdAccept, "cmdAccept")
        Me.cmdAccept.Name = "cmdAccept"
        '
        'txtCurrentRMS
        '
        Me.txtCurrentRMS.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtCurrentRMS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtCurrentRMS, "txtCurrentRMS")
        Me.txtCurrentRMS.Name = "txtCurrentRMS"
        Me.txtCurrentRMS.ReadOnly = True
        Me.txtCurrentRMS.TabStop = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'chkSpeedFromFP
        '
        resources.ApplyResources(Me.chkSpeedFromFP, "chkSpeedFromFP")
        Me.chkSpeedFromFP.Name = "chkSpeedFromFP"
        '
        'chkSpeedFromSP
        '
        resources.ApplyResources(Me.chkSpeedFromSP, "chkSpeedFromSP")
        Me.chkSpeedFromSP.Name = "chkSpeedFromSP"
        '
        'txtSpeedFromFP
        '
        Me.txtSpeedFromFP.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtSpeedFromFP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtSpeedFromFP, "txtSpeedFromFP")
        Me.txtSpeedFromFP.Name = "txtSpeedFromFP"
        Me.txtSpeedFromFP.ReadOnly = True
        Me.txtSpeedFromFP.TabStop = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtSpeedFromSP
        '
        Me.txtSpeedFromSP.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtSpeedFromSP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtSpeedFromSP, "txtSpeedFromSP")
        Me.txtSpeedFromSP.Name = "txtSpeedFromSP"
        Me.txtSpeedFromSP.ReadOnly = True
        Me.txtSpeedFromSP.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtFLA
        '
        Me.txtFLA.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtFLA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtFLA, "txtFLA")
        Me.txtFLA.Name = "txtFLA"
        Me.txtFLA.ReadOnly = True
        Me.txtFLA.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtNPSpeed
        '
        Me.txtNPSpeed.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtNPSpeed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtNPSpeed, "txtNPSpeed")
        Me.txtNPSpeed.Name = "txtNPSpeed"
        Me.txtNPSpeed.ReadOnly = True
        Me.txtNPSpeed.TabStop = False
        '
        'lblCurrentTrans
        '
        resources.ApplyResources(Me.lblCurrentTrans, "lblCurrentTrans")
        Me.lblCurrentTrans.Name = "lblCurrentTrans"
        '
        'FormDemodAutoSpeedWarning
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.txtCurrentRMS)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkSpeedFromFP)
        Me.Controls.Add(Me.chkSpeedFromSP)
        Me.Controls.Add(Me.txtSpeedFromFP)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtSpeedFromSP)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFLA)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtNPSpeed)
        Me.Controls.Add(Me.lblCurrentTrans)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAccept)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDemodAutoSpeedWarning"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
