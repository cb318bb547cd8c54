Partial Class FormCorrectionsDialog
    Inherits ClsFormControlUtil

    'Overrides dispose so we can clean up the component list
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents txtCurrentTransformerScale As System.Windows.Forms.TextBox
    Friend WithEvents txtPotentialTransformerScale As System.Windows.Forms.TextBox
    Friend WithEvents PanelMessage As System.Windows.Forms.Panel
    Friend WithEvents PanelSwapSignal As System.Windows.Forms.Panel
    Friend WithEvents PanelInvertSignal As System.Windows.Forms.Panel
    Friend WithEvents PanelPhase As System.Windows.Forms.Panel
    Friend WithEvents PanelCurrentTrans As System.Windows.Forms.Panel
    Friend WithEvents PanelPotentialTrans As System.Windows.Forms.Panel
    Friend WithEvents PanelProbeSetting As System.Windows.Forms.Panel
    Friend WithEvents PanelPhaseConfig As System.Windows.Forms.Panel
    Friend WithEvents PanelPhaseSequence As System.Windows.Forms.Panel
    Friend WithEvents PanelCmdButtons As System.Windows.Forms.Panel
    Friend WithEvents lblSwapSignal As System.Windows.Forms.Label
    Friend WithEvents lblInvertSignal As System.Windows.Forms.Label
    Friend WithEvents lblCurrentTrans As System.Windows.Forms.Label
    Friend WithEvents lblPotentialTrans As System.Windows.Forms.Label
    Friend WithEvents lblProbeSetting As System.Windows.Forms.Label
    Friend WithEvents cboSwapSignal As System.Windows.Forms.ComboBox
    Friend WithEvents cboInvertSignal As System.Windows.Forms.ComboBox
    Friend WithEvents cboProbeSetting As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cboPhaseConfig As System.Windows.Forms.ComboBox
    Friend WithEvents lblPhaseConfiguration As System.Windows.Forms.Label
    Friend WithEvents cboMissing As Windows.Forms.ComboBox
    Friend WithEvents PanelLnToNOptions As Windows.Forms.Panel
    Friend WithEvents cboPhaseDirection As Windows.Forms.ComboBox
    Friend WithEvents lblPhaseSeqDirection As Windows.Forms.Label
    Friend WithEvents cmdReset As Windows.Forms.Button
    Friend WithEvents cboInRushPhase As Windows.Forms.ComboBox
    Friend WithEvents lblInRushPhase As Windows.Forms.Label
    Friend WithEvents cboPhaseConfigAngle As Windows.Forms.ComboBox
    Friend WithEvents lblPhaseConfigAngle As Windows.Forms.Label
    Friend WithEvents lblMissing As Windows.Forms.Label
    Friend WithEvents Option1 As Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCorrectionsDialog))
        Me.PanelMessage = New System.Windows.Forms.Panel()
        Me.PanelSwapSignal = New System.Windows.Forms.Panel()
        Me.cboSwapSignal = New System.Windows.Forms.ComboBox()
        Me.lblSwapSignal = New System.Windows.Forms.Label()
        Me.PanelInvertSignal = New System.Windows.Forms.Panel()
        Me.cboInvertSignal = New System.Windows.Forms.ComboBox()
        Me.lblInvertSignal = New System.Windows.Forms.Label()
        Me.PanelPhase = New System.Windows.Forms.Panel()
        Me.cboInRushPhase = New System.Windows.Forms.ComboBox()
        Me.lblInRushPhase = New System.Windows.Forms.Label()
        Me.PanelCurrentTrans = New System.Windows.Forms.Panel()
        Me.txtCurrentTransformerScale = New System.Windows.Forms.TextBox()
        Me.lblCurrentTrans = New System.Windows.Forms.Label()
        Me.PanelPotentialTrans = New System.Windows.Forms.Panel()
        Me.txtPotentialTransformerScale = New System.Windows.Forms.TextBox()
        Me.lblPotentialTrans = New System.Windows.Forms.Label()
        Me.PanelProbeSetting = New System.Windows.Forms.Panel()
        Me.cboProbeSetting = New System.Windows.Forms.ComboBox()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelPhaseConfig = New System.Windows.Forms.Panel()
        Me.PanelLnToNOptions = New System.Windows.Forms.Panel()
        Me.cboPhaseConfigAngle = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfigAngle = New System.Windows.Forms.Label()
        Me.lblMissing = New System.Windows.Forms.Label()
        Me.cboMissing = New System.Windows.Forms.ComboBox()
        Me.cboPhaseConfig = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfiguration = New System.Windows.Forms.Label()
        Me.PanelPhaseSequence = New System.Windows.Forms.Panel()
        Me.cboPhaseDirection = New System.Windows.Forms.ComboBox()
        Me.lblPhaseSeqDirection = New System.Windows.Forms.Label()
        Me.PanelCmdButtons = New System.Windows.Forms.Panel()
        Me.Option1 = New System.Windows.Forms.CheckBox()
        Me.cmdReset = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.PanelSwapSignal.SuspendLayout()
        Me.PanelInvertSignal.SuspendLayout()
        Me.PanelPhase.SuspendLayout()
        Me.PanelCurrentTrans.SuspendLayout()
        Me.PanelPotentialTrans.SuspendLayout()
        Me.PanelProbeSetting.SuspendLayout()
        Me.PanelPhaseConfig.SuspendLayout()
        Me.PanelLnToNOptions.SuspendLayout()
        Me.PanelPhaseSequence.SuspendLayout()
        Me.PanelCmdButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelMessage
        '
        Me.PanelMessage.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.PanelMessage, "PanelMessage")
        Me.PanelMessage.Name = "PanelMessage"
        '
        'PanelSwapSignal
        '
        Me.PanelSwapSignal.BackColor = System.Drawing.SystemColors.Control
        Me.PanelSwapSignal.Controls.Add(Me.cboSwapSignal)
        Me.PanelSwapSignal.Controls.Add(Me.lblSwapSignal)
        resources.ApplyResources(Me.PanelSwapSignal, "PanelSwapSignal")
        Me.PanelSwapSignal.Name = "PanelSwapSignal"
        '
        'cboSwapSignal
        '
        Me.cboSwapSignal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboSwapSignal, "cboSwapSignal")
        Me.cboSwapSignal.Name = "cboSwapSignal"
        '
        'lblSwapSignal
        '
        resources.ApplyResources(Me.lblSwapSignal, "lblSwapSignal")
        Me.lblSwapSignal.Name = "lblSwapSignal"
        '
        'PanelInvertSignal
        '
        Me.PanelInvertSignal.BackColor = System.Drawing.SystemColors.Control
        Me.PanelInvertSignal.Controls.Add(Me.cboInvertSignal)
        Me.PanelInvertSignal.Controls.Add(Me.lblInvertSignal)
        resources.ApplyResources(Me.PanelInvertSignal, "PanelInvertSignal")
        Me.PanelInvertSignal.Name = "PanelInvertSignal"
        '
        'cboInvertSignal
        '
        Me.cboInvertSignal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboInvertSignal, "cboInvertSignal")
        Me.cboInvertSignal.Name = "cboInvertSignal"
        '
        'lblInvertSignal
        '
        resources.ApplyResources(Me.lblInvertSignal, "lblInvertSignal")
        Me.lblInvertSignal.Name = "lblInvertSignal"
        '
        'PanelPhase
        '
        Me.PanelPhase.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPhase.Controls.Add(Me.cboInRushPhase)
        Me.PanelPhase.Controls.Add(Me.lblInRushPhase)
        resources.ApplyResources(Me.PanelPhase, "PanelPhase")
        Me.PanelPhase.Name = "PanelPhase"
        '
        'cboInRushPhase
        '
        Me.cboInRushPhase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboInRushPhase, "cboInRushPhase")
        Me.cboInRushPhase.Name = "cboInRushPhase"
        '
        'lblInRushPhase
        '
        resources.ApplyResources(Me.lblInRushPhase, "lblInRushPhase")
        Me.lblInRushPhase.Name = "lblInRushPhase"
        '
        'PanelCurrentTrans
        '
        Me.PanelCurrentTrans.BackColor = System.Drawing.SystemColors.Control
        Me.PanelCurrentTrans.Controls.Add(Me.txtCurrentTransformerScale)
        Me.PanelCurrentTrans.Controls.Add(Me.lblCurrentTrans)
        resources.ApplyResources(Me.PanelCurrentTrans, "PanelCurrentTrans")
        Me.PanelCurrentTrans.Name = "PanelCurrentTrans"
        '
        'txtCurrentTransformerScale
        '
        resources.ApplyResources(Me.txtCurrentTransformerScale, "txtCurrentTransformerScale")
        Me.txtCurrentTransformerScale.Name = "txtCurrentTransformerScale"
        '
        'lblCurrentTrans
        '
        resources.ApplyResources(Me.lblCurrentTrans, "lblCurrentTrans")
        Me.lblCurrentTrans.Name = "lblCurrentTrans"
        '
        'PanelPotentialTrans
        '
        Me.PanelPotentialTrans.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPotentialTrans.Controls.Add(Me.txtPotentialTransformerScale)
        Me.PanelPotentialTrans.Controls.Add(Me.lblPotentialTrans)
        resources.ApplyResources(Me.PanelPotentialTrans, "PanelPotentialTrans")
        Me.PanelPotentialTrans.Name = "PanelPotentialTrans"
        '
        'txtPotentialTransformerScale
        '
        resources.ApplyResources(Me.txtPotentialTransformerScale, "txtPotentialTransformerScale")
        Me.txtPotentialTransformerScale.Name = "txtPotentialTransformerScale"
        '
        'lblPotentialTrans
        '
        resources.ApplyResources(Me.lblPotentialTrans, "lblPotentialTrans")
        Me.lblPotentialTrans.Name = "lblPotentialTrans"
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
        Me.cboProbeSetting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboProbeSetting, "cboProbeSetting")
        Me.cboProbeSetting.Name = "cboProbeSetting"
        '
        'lblProbeSetting
        '
        resources.ApplyResources(Me.lblProbeSetting, "lblProbeSetting")
        Me.lblProbeSetting.Name = "lblProbeSetting"
        '
        'PanelPhaseConfig
        '
        Me.PanelPhaseConfig.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPhaseConfig.Controls.Add(Me.PanelLnToNOptions)
        Me.PanelPhaseConfig.Controls.Add(Me.lblMissing)
        Me.PanelPhaseConfig.Controls.Add(Me.cboMissing)
        Me.PanelPhaseConfig.Controls.Add(Me.cboPhaseConfig)
        Me.PanelPhaseConfig.Controls.Add(Me.lblPhaseConfiguration)
        resources.ApplyResources(Me.PanelPhaseConfig, "PanelPhaseConfig")
        Me.PanelPhaseConfig.Name = "PanelPhaseConfig"
        '
        'PanelLnToNOptions
        '
        Me.PanelLnToNOptions.BackColor = System.Drawing.SystemColors.Control
        Me.PanelLnToNOptions.Controls.Add(Me.cboPhaseConfigAngle)
        Me.PanelLnToNOptions.Controls.Add(Me.lblPhaseConfigAngle)
        resources.ApplyResources(Me.PanelLnToNOptions, "PanelLnToNOptions")
        Me.PanelLnToNOptions.Name = "PanelLnToNOptions"
        '
        'cboPhaseConfigAngle
        '
        Me.cboPhaseConfigAngle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboPhaseConfigAngle, "cboPhaseConfigAngle")
        Me.cboPhaseConfigAngle.Name = "cboPhaseConfigAngle"
        '
        'lblPhaseConfigAngle
        '
        resources.ApplyResources(Me.lblPhaseConfigAngle, "lblPhaseConfigAngle")
        Me.lblPhaseConfigAngle.Name = "lblPhaseConfigAngle"
        '
        'lblMissing
        '
        resources.ApplyResources(Me.lblMissing, "lblMissing")
        Me.lblMissing.Name = "lblMissing"
        '
        'cboMissing
        '
        Me.cboMissing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboMissing, "cboMissing")
        Me.cboMissing.Name = "cboMissing"
        '
        'cboPhaseConfig
        '
        Me.cboPhaseConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboPhaseConfig, "cboPhaseConfig")
        Me.cboPhaseConfig.Name = "cboPhaseConfig"
        '
        'lblPhaseConfiguration
        '
        resources.ApplyResources(Me.lblPhaseConfiguration, "lblPhaseConfiguration")
        Me.lblPhaseConfiguration.Name = "lblPhaseConfiguration"
        '
        'PanelPhaseSequence
        '
        Me.PanelPhaseSequence.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPhaseSequence.Controls.Add(Me.cboPhaseDirection)
        Me.PanelPhaseSequence.Controls.Add(Me.lblPhaseSeqDirection)
        resources.ApplyResources(Me.PanelPhaseSequence, "PanelPhaseSequence")
        Me.PanelPhaseSequence.Name = "PanelPhaseSequence"
        '
        'cboPhaseDirection
        '
        Me.cboPhaseDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboPhaseDirection, "cboPhaseDirection")
        Me.cboPhaseDirection.Name = "cboPhaseDirection"
        '
        'lblPhaseSeqDirection
        '
        resources.ApplyResources(Me.lblPhaseSeqDirection, "lblPhaseSeqDirection")
        Me.lblPhaseSeqDirection.Name = "lblPhaseSeqDirection"
        '
        'PanelCmdButtons
        '
        Me.PanelCmdButtons.BackColor = System.Drawing.SystemColors.Control
        Me.PanelCmdButtons.Controls.Add(Me.Option1)
        Me.PanelCmdButtons.Controls.Add(Me.cmdReset)
        Me.PanelCmdButtons.Controls.Add(Me.cmdCancel)
        Me.PanelCmdButtons.Controls.Add(Me.cmdApply)
        Me.PanelCmdButtons.Controls.Add(Me.cmdOK)
        resources.ApplyResources(Me.PanelCmdButtons, "PanelCmdButtons")
        Me.PanelCmdButtons.Name = "PanelCmdButtons"
        '
        'Option1
        '
        resources.ApplyResources(Me.Option1, "Option1")
        Me.Option1.Name = "Option1"
        '
        'cmdReset
        '
        resources.ApplyResources(Me.cmdReset, "cmdReset")
        Me.cmdReset.Name = "cmdReset"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdApply
        '
        resources.ApplyResources(Me.cmdApply, "cmdApply")
        Me.cmdApply.Name = "cmdApply"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'FormCorrectionsDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelCmdButtons)
        Me.Controls.Add(Me.PanelPhaseSequence)
        Me.Controls.Add(Me.PanelPhaseConfig)
        Me.Controls.Add(Me.PanelProbeSetting)
        Me.Controls.Add(Me.PanelPotentialTrans)
        Me.Controls.Add(Me.PanelCurrentTrans)
        Me.Controls.Add(Me.PanelPhase)
        Me.Controls.Add(Me.PanelInvertSignal)
        Me.Controls.Add(Me.PanelSwapSignal)
        Me.Controls.Add(Me.PanelMessage)
        Me.Name = "FormCorrectionsDialog"
        Me.PanelSwapSignal.ResumeLayout(False)
        Me.PanelSwapSignal.PerformLayout()
        Me.PanelInvertSignal.ResumeLayout(False)
        Me.PanelInvertSignal.PerformLayout()
        Me.PanelPhase.ResumeLayout(False)
        Me.PanelPhase.PerformLayout()
        Me.PanelCurrentTrans.ResumeLayout(False)
        Me.PanelCurrentTrans.PerformLayout()
        Me.PanelPotentialTrans.ResumeLayout(False)
        Me.PanelPotentialTrans.PerformLayout()
        Me.PanelProbeSetting.ResumeLayout(False)
        Me.PanelProbeSetting.PerformLayout()
        Me.PanelPhaseConfig.ResumeLayout(False)
        Me.PanelPhaseConfig.PerformLayout()
        Me.PanelLnToNOptions.ResumeLayout(False)
        Me.PanelPhaseSequence.ResumeLayout(False)
        Me.PanelCmdButtons.ResumeLayout(False)
        Me.PanelCmdButtons.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
