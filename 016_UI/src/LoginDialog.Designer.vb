<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginDialog
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents flowPanelLayouts As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblAnalystDisplayMode As System.Windows.Forms.Label
    Friend WithEvents cboxAnalystDisplayMode As System.Windows.Forms.ComboBox
    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents LabelModel As Label
    Friend WithEvents LblModelCaption As Label
    Friend WithEvents LabelAppMode As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents LabelLicensedTo As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents authModeLabel As Label
    Friend WithEvents cboAuthenticationMode As ComboBox
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents lblLoginName As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents tboxLoginName As System.Windows.Forms.TextBox
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents cancelProgramButton As System.Windows.Forms.Button
    Friend WithEvents cboxServer As System.Windows.Forms.ComboBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents tboxPassword As System.Windows.Forms.TextBox
    Friend WithEvents cboxLoginMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblLoginMode As System.Windows.Forms.Label
    Friend WithEvents cboxTestingMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblTestingMode As System.Windows.Forms.Label
    Friend WithEvents btnAttachDifferentDB As System.Windows.Forms.Button
    Friend WithEvents lblSite As System.Windows.Forms.Label
    Friend WithEvents tboxSiteName As System.Windows.Forms.Label
    Friend WithEvents cboxLanguageSelection As System.Windows.Forms.ComboBox
    Friend WithEvents lblLanguageSelection As System.Windows.Forms.Label
    Friend WithEvents cboxDisplayMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblDisplayMode As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginDialog))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cboxDisplayMode = New System.Windows.Forms.ComboBox()
        Me.lblDisplayMode = New System.Windows.Forms.Label()
        Me.tboxSiteName = New System.Windows.Forms.Label()
        Me.lblSite = New System.Windows.Forms.Label()
        Me.btnAttachDifferentDB = New System.Windows.Forms.Button()
        Me.cboxLanguageSelection = New System.Windows.Forms.ComboBox()
        Me.cboxTestingMode = New System.Windows.Forms.ComboBox()
        Me.lblLanguageSelection = New System.Windows.Forms.Label()
        Me.lblTestingMode = New System.Windows.Forms.Label()
        Me.cboxLoginMode = New System.Windows.Forms.ComboBox()
        Me.lblLoginMode = New System.Windows.Forms.Label()
        Me.cboxServer = New System.Windows.Forms.ComboBox()
        Me.cancelProgramButton = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.tboxPassword = New System.Windows.Forms.TextBox()
        Me.tboxLoginName = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblLoginName = New System.Windows.Forms.Label()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.flowPanelLayouts = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblAnalystDisplayMode = New System.Windows.Forms.Label()
        Me.cboxAnalystDisplayMode = New System.Windows.Forms.ComboBox()
        Me.authModeLabel = New System.Windows.Forms.Label()
        Me.cboAuthenticationMode = New System.Windows.Forms.ComboBox()
        Me.Version = New System.Windows.Forms.Label()
        Me.LabelModel = New System.Windows.Forms.Label()
        Me.LblModelCaption = New System.Windows.Forms.Label()
        Me.LabelAppMode = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelLicensedTo = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flowPanelLayouts.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'cboxDisplayMode
        '
        resources.ApplyResources(Me.cboxDisplayMode, "cboxDisplayMode")
        Me.cboxDisplayMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxDisplayMode.Name = "cboxDisplayMode"
        '
        'lblDisplayMode
        '
        resources.ApplyResources(Me.lblDisplayMode, "lblDisplayMode")
        Me.lblDisplayMode.Name = "lblDisplayMode"
        '
        'tboxSiteName
        '
        Me.tboxSiteName.BackColor = System.Drawing.Color.Transparent
        Me.tboxSiteName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.tboxSiteName, "tboxSiteName")
        Me.tboxSiteName.Name = "tboxSiteName"
        '
        'lblSite
        '
        resources.ApplyResources(Me.lblSite, "lblSite")
        Me.lblSite.Name = "lblSite"
        '
        'btnAttachDifferentDB
        '
        resources.ApplyResources(Me.btnAttachDifferentDB, "btnAttachDifferentDB")
        Me.btnAttachDifferentDB.BackColor = System.Drawing.Color.White
        Me.btnAttachDifferentDB.Name = "btnAttachDifferentDB"
        Me.btnAttachDifferentDB.UseVisualStyleBackColor = False
        '
        'cboxLanguageSelection
        '
        resources.ApplyResources(Me.cboxLanguageSelection, "cboxLanguageSelection")
        Me.cboxLanguageSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxLanguageSelection.Name = "cboxLanguageSelection"
        '
        'cboxTestingMode
        '
        resources.ApplyResources(Me.cboxTestingMode, "cboxTestingMode")
        Me.cboxTestingMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxTestingMode.Name = "cboxTestingMode"
        '
        'lblLanguageSelection
        '
        resources.ApplyResources(Me.lblLanguageSelection, "lblLanguageSelection")
        Me.lblLanguageSelection.Name = "lblLanguageSelection"
        '
        'lblTestingMode
        '
        resources.ApplyResources(Me.lblTestingMode, "lblTestingMode")
        Me.lblTestingMode.Name = "lblTestingMode"
        '
        'cboxLoginMode
        '
        resources.ApplyResources(Me.cboxLoginMode, "cboxLoginMode")
        Me.cboxLoginMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxLoginMode.Name = "cboxLoginMode"
        '
        'lblLoginMode
        '
        resources.ApplyResources(Me.lblLoginMode, "lblLoginMode")
        Me.lblLoginMode.Name = "lblLoginMode"
        '
        'cboxServer
        '
        resources.ApplyResources(Me.cboxServer, "cboxServer")
        Me.cboxServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxServer.Name = "cboxServer"
        '
        'cancelProgramButton
        '
        resources.ApplyResources(Me.cancelProgramButton, "cancelProgramButton")
        Me.cancelProgramButton.BackColor = System.Drawing.Color.White
        Me.cancelProgramButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelProgramButton.Name = "cancelProgramButton"
        Me.cancelProgramButton.UseVisualStyleBackColor = False
        '
        'okButton
        '
        resources.ApplyResources(Me.okButton, "okButton")
        Me.okButton.BackColor = System.Drawing.Color.White
        Me.okButton.Name = "okButton"
        Me.okButton.UseVisualStyleBackColor = False
        '
        'tboxPassword
        '
        Me.tboxPassword.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.tboxPassword, "tboxPassword")
        Me.tboxPassword.Name = "tboxPassword"
        '
        'tboxLoginName
        '
        Me.tboxLoginName.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.tboxLoginName, "tboxLoginName")
        Me.tboxLoginName.Name = "tboxLoginName"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'lblLoginName
        '
        resources.ApplyResources(Me.lblLoginName, "lblLoginName")
        Me.lblLoginName.Name = "lblLoginName"
        '
        'lblServer
        '
        resources.ApplyResources(Me.lblServer, "lblServer")
        Me.lblServer.Name = "lblServer"
        '
        'flowPanelLayouts
        '
        resources.ApplyResources(Me.flowPanelLayouts, "flowPanelLayouts")
        Me.flowPanelLayouts.BackColor = System.Drawing.Color.Gold
        Me.flowPanelLayouts.Controls.Add(Me.lblLoginMode)
        Me.flowPanelLayouts.Controls.Add(Me.cboxLoginMode)
        Me.flowPanelLayouts.Controls.Add(Me.lblTestingMode)
        Me.flowPanelLayouts.Controls.Add(Me.cboxTestingMode)
        Me.flowPanelLayouts.Controls.Add(Me.lblLanguageSelection)
        Me.flowPanelLayouts.Controls.Add(Me.cboxLanguageSelection)
        Me.flowPanelLayouts.Controls.Add(Me.lblDisplayMode)
        Me.flowPanelLayouts.Controls.Add(Me.cboxDisplayMode)
        Me.flowPanelLayouts.Controls.Add(Me.lblAnalystDisplayMode)
        Me.flowPanelLayouts.Controls.Add(Me.cboxAnalystDisplayMode)
        Me.flowPanelLayouts.Controls.Add(Me.authModeLabel)
        Me.flowPanelLayouts.Controls.Add(Me.cboAuthenticationMode)
        Me.flowPanelLayouts.Name = "flowPanelLayouts"
        '
        'lblAnalystDisplayMode
        '
        resources.ApplyResources(Me.lblAnalystDisplayMode, "lblAnalystDisplayMode")
        Me.lblAnalystDisplayMode.Name = "lblAnalystDisplayMode"
        '
        'cboxAnalystDisplayMode
        '
        Me.cboxAnalystDisplayMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboxAnalystDisplayMode, "cboxAnalystDisplayMode")
        Me.cboxAnalystDisplayMode.FormattingEnabled = True
        Me.cboxAnalystDisplayMode.Name = "cboxAnalystDisplayMode"
        '
        'authModeLabel
        '
        resources.ApplyResources(Me.authModeLabel, "authModeLabel")
        Me.authModeLabel.Name = "authModeLabel"
        '
        'cboAuthenticationMode
        '
        Me.cboAuthenticationMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboAuthenticationMode, "cboAuthenticationMode")
        Me.cboAuthenticationMode.FormattingEnabled = True
        Me.cboAuthenticationMode.Name = "cboAuthenticationMode"
        '
        'Version
        '
        resources.ApplyResources(Me.Version, "Version")
        Me.Version.BackColor = System.Drawing.Color.Transparent
        Me.Version.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Version.Name = "Version"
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
        'LabelLicensedTo
        '
        resources.ApplyResources(Me.LabelLicensedTo, "LabelLicensedTo")
        Me.LabelLicensedTo.Name = "LabelLicensedTo"
        Me.LabelLicensedTo.UseMnemonic = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.PictureBox1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Goldenrod
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.tboxSiteName)
        Me.Panel3.Controls.Add(Me.btnAttachDifferentDB)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.lblLoginName)
        Me.FlowLayoutPanel1.Controls.Add(Me.tboxLoginName)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblPassword)
        Me.FlowLayoutPanel1.Controls.Add(Me.tboxPassword)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblServer)
        Me.FlowLayoutPanel1.Controls.Add(Me.cboxServer)
        Me.FlowLayoutPanel1.Controls.Add(Me.lblSite)
        Me.FlowLayoutPanel1.Controls.Add(Me.Panel3)
        resources.ApplyResources(Me.FlowLayoutPanel1, "FlowLayoutPanel1")
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        '
        'LoginDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.Gold
        Me.CancelButton = Me.cancelProgramButton
        Me.ControlBox = False
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.cancelProgramButton)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.Version)
        Me.Controls.Add(Me.LabelModel)
        Me.Controls.Add(Me.LblModelCaption)
        Me.Controls.Add(Me.LabelAppMode)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LabelLicensedTo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.flowPanelLayouts)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginDialog"
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flowPanelLayouts.ResumeLayout(False)
        Me.flowPanelLayouts.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
