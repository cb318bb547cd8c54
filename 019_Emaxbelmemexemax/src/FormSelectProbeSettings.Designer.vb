Partial Class FormSelectProbeSettings
    Inherits ClsFormControlUtil

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelMessage As Global.System.Windows.Forms.Panel
    Friend WithEvents PanelProbeSetting As Global.System.Windows.Forms.Panel
    Friend WithEvents PanelCmdButtons As Global.System.Windows.Forms.Panel
    Friend WithEvents lblProbeSetting As Global.System.Windows.Forms.Label
    Friend WithEvents cboProbeSetting As Global.System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As Global.System.Windows.Forms.Button
    Friend WithEvents cmdCancel As Global.System.Windows.Forms.Button
    Friend WithEvents lblPrompt As Global.System.Windows.Forms.Label
    Friend WithEvents cmdSaveContinue As Global.System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelectProbeSettings))
        Me.PanelMessage = New System.Windows.Forms.Panel()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.PanelProbeSetting = New System.Windows.Forms.Panel()
        Me.cboProbeSetting = New System.Windows.Forms.ComboBox()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelCmdButtons = New System.Windows.Forms.Panel()
        Me.cmdSaveContinue = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.PanelMessage.SuspendLayout()
        Me.PanelProbeSetting.SuspendLayout()
        Me.PanelCmdButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelMessage
        '
        Me.PanelMessage.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMessage.Controls.Add(Me.lblPrompt)
        resources.ApplyResources(Me.PanelMessage, "PanelMessage")
        Me.PanelMessage.Name = "PanelMessage"
        '
        'lblPrompt
        '
        resources.ApplyResources(Me.lblPrompt, "lblPrompt")
        Me.lblPrompt.Name = "lblPrompt"
        '
        'PanelProbeSetting
        '
        Me.PanelProbeSetting.BackColor = System.Drawing.SystemColors.Control
        Me.PanelProbeSetting.Controls.Add(Me.cboProbeSetting)
        Me.PanelProbeSetting.Controls.Add(Me.lblProbeSetting)
        resources.ApplyResources(Me.PanelProbeSetting, "PanelProbeSetting")
        Me.PanelProbeSetting.Name = "PanelProbeSetting"
        '
        'cboProbeSetting
        '
        resources.ApplyResources(Me.cboProbeSetting, "cboProbeSetting")
        Me.cboProbeSetting.Name = "cboProbeSetting"
        '
        'lblProbeSetting
        '
        resources.ApplyResources(Me.lblProbeSetting, "lblProbeSetting")
        Me.lblProbeSetting.Name = "lblProbeSetting"
        '
        'PanelCmdButtons
        '
        Me.PanelCmdButtons.BackColor = System.Drawing.SystemColors.Control
        Me.PanelCmdButtons.Controls.Add(Me.cmdSaveContinue)
        Me.PanelCmdButtons.Controls.Add(Me.cmdCancel)
        Me.PanelCmdButtons.Controls.Add(Me.cmdOK)
        resources.ApplyResources(Me.PanelCmdButtons, "PanelCmdButtons")
        Me.PanelCmdButtons.Name = "PanelCmdButtons"
        '
        'cmdSaveContinue
        '
        resources.ApplyResources(Me.cmdSaveContinue, "cmdSaveContinue")
        Me.cmdSaveContinue.Name = "cmdSaveContinue"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'FormSelectProbeSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelCmdButtons)
        Me.Controls.Add(Me.PanelProbeSetting)
        Me.Controls.Add(Me.PanelMessage)
        Me.Name = "FormSelectProbeSettings"
        Me.PanelMessage.ResumeLayout(False)
        Me.PanelProbeSetting.ResumeLayout(False)
        Me.PanelCmdButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
