<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashScreen))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelActivatedTech = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelLicensedTo = New System.Windows.Forms.Label()
        Me.LabelAppMode = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelModel = New System.Windows.Forms.Label()
        Me.LblModelCaption = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.Version = New System.Windows.Forms.Label()
        Me.updateStatusLabel = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PanelActivatedTech
        '
        resources.ApplyResources(Me.PanelActivatedTech, "PanelActivatedTech")
        Me.PanelActivatedTech.Name = "PanelActivatedTech"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'LabelLicensedTo
        '
        resources.ApplyResources(Me.LabelLicensedTo, "LabelLicensedTo")
        Me.LabelLicensedTo.Name = "LabelLicensedTo"
        Me.LabelLicensedTo.UseMnemonic = False
        '
        'LabelAppMode
        '
        resources.ApplyResources(Me.LabelAppMode, "LabelAppMode")
        Me.LabelAppMode.Name = "LabelAppMode"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'LabelModel
        '
        resources.ApplyResources(Me.LabelModel, "LabelModel")
        Me.LabelModel.Name = "LabelModel"
        '
        'LblModelCaption
        '
        resources.ApplyResources(Me.LblModelCaption, "LblModelCaption")
        Me.LblModelCaption.Name = "LblModelCaption"
        '
        'LabelStatus
        '
        resources.ApplyResources(Me.LabelStatus, "LabelStatus")
        Me.LabelStatus.Name = "LabelStatus"
        '
        'Version
        '
        resources.ApplyResources(Me.Version, "Version")
        Me.Version.BackColor = System.Drawing.Color.Transparent
        Me.Version.Name = "Version"
        '
        'updateStatusLabel
        '
        resources.ApplyResources(Me.updateStatusLabel, "updateStatusLabel")
        Me.updateStatusLabel.Name = "updateStatusLabel"
        '
        'SplashScreen
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gold
        Me.ControlBox = False
        Me.Controls.Add(Me.updateStatusLabel)
        Me.Controls.Add(Me.Version)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.LabelModel)
        Me.Controls.Add(Me.LblModelCaption)
        Me.Controls.Add(Me.LabelAppMode)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LabelLicensedTo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PanelActivatedTech)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PanelActivatedTech As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelLicensedTo As System.Windows.Forms.Label
    Friend WithEvents LabelAppMode As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelModel As System.Windows.Forms.Label
    Friend WithEvents LblModelCaption As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents updateStatusLabel As System.Windows.Forms.Label
End Class
