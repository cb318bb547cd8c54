<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInsufficientData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInsufficientData))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tbPowerFactor = New System.Windows.Forms.TextBox()
        Me.tbEfficiency = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.serviceFactorCBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gboxInputs = New System.Windows.Forms.GroupBox()
        Me.gboxInputs.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'tbPowerFactor
        '
        resources.ApplyResources(Me.tbPowerFactor, "tbPowerFactor")
        Me.tbPowerFactor.Name = "tbPowerFactor"
        Me.tbPowerFactor.Tag = "6"
        '
        'tbEfficiency
        '
        resources.ApplyResources(Me.tbEfficiency, "tbEfficiency")
        Me.tbEfficiency.Name = "tbEfficiency"
        Me.tbEfficiency.Tag = "11"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.Label1.Tag = ""
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.Label2.Tag = ""
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.Label3.Tag = ""
        '
        'serviceFactorCBox
        '
        resources.ApplyResources(Me.serviceFactorCBox, "serviceFactorCBox")
        Me.serviceFactorCBox.FormattingEnabled = True
        Me.serviceFactorCBox.Name = "serviceFactorCBox"
        Me.serviceFactorCBox.Tag = "12"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gboxInputs
        '
        Me.gboxInputs.Controls.Add(Me.Label2)
        Me.gboxInputs.Controls.Add(Me.tbPowerFactor)
        Me.gboxInputs.Controls.Add(Me.tbEfficiency)
        Me.gboxInputs.Controls.Add(Me.serviceFactorCBox)
        Me.gboxInputs.Controls.Add(Me.Label1)
        Me.gboxInputs.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.gboxInputs, "gboxInputs")
        Me.gboxInputs.Name = "gboxInputs"
        Me.gboxInputs.TabStop = False
        '
        'FormInsufficientData
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gboxInputs)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "FormInsufficientData"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.gboxInputs.ResumeLayout(False)
        Me.gboxInputs.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tbPowerFactor As System.Windows.Forms.TextBox
    Friend WithEvents tbEfficiency As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents serviceFactorCBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gboxInputs As System.Windows.Forms.GroupBox
End Class
