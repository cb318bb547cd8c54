Namespace belmemex.accountmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSetPassword
    Inherits clsAccountManagerUtil

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents lblConfPassword As System.Windows.Forms.Label
    Friend WithEvents lblNewPassword As System.Windows.Forms.Label
    Friend WithEvents txtConfPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtNewPassWord As System.Windows.Forms.TextBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents PanelLabel As System.Windows.Forms.Panel
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelTopDescription As System.Windows.Forms.Panel
    Friend WithEvents LabelTopDescription As System.Windows.Forms.Label
    Friend WithEvents PasswordErrorProvider As System.Windows.Forms.ErrorProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetPassword))
        Me.lblConfPassword = New System.Windows.Forms.Label()
        Me.lblNewPassword = New System.Windows.Forms.Label()
        Me.txtConfPassword = New System.Windows.Forms.TextBox()
        Me.txtNewPassWord = New System.Windows.Forms.TextBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.PanelLabel = New System.Windows.Forms.Panel()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelTopDescription = New System.Windows.Forms.Panel()
        Me.LabelTopDescription = New System.Windows.Forms.Label()
        Me.PasswordErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.PanelMain.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelTopDescription.SuspendLayout()
        CType(Me.PasswordErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblConfPassword
        '
        resources.ApplyResources(Me.lblConfPassword, "lblConfPassword")
        Me.lblConfPassword.Name = "lblConfPassword"
        '
        'lblNewPassword
        '
        resources.ApplyResources(Me.lblNewPassword, "lblNewPassword")
        Me.lblNewPassword.Name = "lblNewPassword"
        '
        'txtConfPassword
        '
        resources.ApplyResources(Me.txtConfPassword, "txtConfPassword")
        Me.txtConfPassword.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtConfPassword.Name = "txtConfPassword"
        '
        'txtNewPassWord
        '
        resources.ApplyResources(Me.txtNewPassWord, "txtNewPassWord")
        Me.txtNewPassWord.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtNewPassWord.Name = "txtNewPassWord"
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'ButtonApply
        '
        resources.ApplyResources(Me.ButtonApply, "ButtonApply")
        Me.ButtonApply.Name = "ButtonApply"
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        '
        'PanelLabel
        '
        resources.ApplyResources(Me.PanelLabel, "PanelLabel")
        Me.PanelLabel.Name = "PanelLabel"
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.lblConfPassword)
        Me.PanelMain.Controls.Add(Me.txtNewPassWord)
        Me.PanelMain.Controls.Add(Me.txtConfPassword)
        Me.PanelMain.Controls.Add(Me.lblNewPassword)
        Me.PanelMain.Controls.Add(Me.ButtonOK)
        Me.PanelMain.Controls.Add(Me.ButtonApply)
        Me.PanelMain.Controls.Add(Me.ButtonCancel)
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.PanelTopDescription)
        Me.PanelTop.Controls.Add(Me.PanelLabel)
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Name = "PanelTop"
        '
        'PanelTopDescription
        '
        Me.PanelTopDescription.Controls.Add(Me.LabelTopDescription)
        resources.ApplyResources(Me.PanelTopDescription, "PanelTopDescription")
        Me.PanelTopDescription.Name = "PanelTopDescription"
        '
        'LabelTopDescription
        '
        resources.ApplyResources(Me.LabelTopDescription, "LabelTopDescription")
        Me.LabelTopDescription.Name = "LabelTopDescription"
        '
        'PasswordErrorProvider
        '
        Me.PasswordErrorProvider.BlinkRate = 0
        Me.PasswordErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.PasswordErrorProvider.ContainerControl = Me
        '
        'frmSetPassword
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetPassword"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.PanelMain.ResumeLayout(False)
        Me.PanelMain.PerformLayout()
        Me.PanelTop.ResumeLayout(False)
        Me.PanelTopDescription.ResumeLayout(False)
        CType(Me.PasswordErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
