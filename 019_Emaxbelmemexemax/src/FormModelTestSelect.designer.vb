Partial Class FormModelTestSelect
    Inherits ClsFormControlUtil

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (components IsNot Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents panelCaptureType As System.Windows.Forms.Panel
    Friend WithEvents captureTypeCB As System.Windows.Forms.ComboBox
    Friend WithEvents lblCaptureType As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormModelTestSelect))
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.PanelTestingOnly = New System.Windows.Forms.Panel()
        Me.DeltaConnection = New System.Windows.Forms.RadioButton()
        Me.crbWyeConnection = New System.Windows.Forms.RadioButton()
        Me.FrequencyLabel = New System.Windows.Forms.Label()
        Me.cnudFrequency = New System.Windows.Forms.NumericUpDown()
        Me.cboxVariable = New System.Windows.Forms.CheckBox()
        Me.PanelAutoTest = New System.Windows.Forms.Panel()
        Me.cboAuto_5 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_4 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_3 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_2 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_1 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_0 = New System.Windows.Forms.ComboBox()
        Me.lblStartsWithAuto = New System.Windows.Forms.Label()
        Me.PanelSingleTest = New System.Windows.Forms.Panel()
        Me.lblStartsWithSingle = New System.Windows.Forms.Label()
        Me.cboSingle_0 = New System.Windows.Forms.ComboBox()
        Me.PanelInrushPreTrigger = New System.Windows.Forms.Panel()
        Me.rtfTriggerLevel = New System.Windows.Forms.RichTextBox()
        Me.cboTriggerFactor = New System.Windows.Forms.ComboBox()
        Me.lblTriggerFactor = New System.Windows.Forms.Label()
        Me.PanelInRushTop = New System.Windows.Forms.Panel()
        Me.cboTriggerLength = New System.Windows.Forms.ComboBox()
        Me.lblTriggerLength = New System.Windows.Forms.Label()
        Me.cboCaptureLength = New System.Windows.Forms.ComboBox()
        Me.lblCaptureLength = New System.Windows.Forms.Label()
        Me.cboChannel = New System.Windows.Forms.ComboBox()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.cboTriggerType = New System.Windows.Forms.ComboBox()
        Me.lblTriggerType = New System.Windows.Forms.Label()
        Me.panelCaptureType = New System.Windows.Forms.Panel()
        Me.captureTypeCB = New System.Windows.Forms.ComboBox()
        Me.lblCaptureType = New System.Windows.Forms.Label()
        Me.PanelPhaseConfig = New System.Windows.Forms.Panel()
        Me.cboPhaseConfigMissing = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfigMissing = New System.Windows.Forms.Label()
        Me.cboPhaseConfigAngle = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfigAngle = New System.Windows.Forms.Label()
        Me.cboPhaseConfig = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfiguration = New System.Windows.Forms.Label()
        Me.PanelTransformers = New System.Windows.Forms.Panel()
        Me.PanelPotentialTrans = New System.Windows.Forms.Panel()
        Me.txtPotentialTrans = New System.Windows.Forms.TextBox()
        Me.lblPotentialTrans = New System.Windows.Forms.Label()
        Me.PanelCurrentTrans = New System.Windows.Forms.Panel()
        Me.txtCurrentTrans = New System.Windows.Forms.TextBox()
        Me.lblCurrentTrans = New System.Windows.Forms.Label()
        Me.PanelPhaseSequence = New System.Windows.Forms.Panel()
        Me.cboPhaseDirection = New System.Windows.Forms.ComboBox()
        Me.lblPhaseSeqDirection = New System.Windows.Forms.Label()
        Me.PanelPowerSource = New System.Windows.Forms.Panel()
        Me.cboCarrierFreq = New System.Windows.Forms.ComboBox()
        Me.lblCarrierFreq = New System.Windows.Forms.Label()
        Me.PanelProbeSetting = New System.Windows.Forms.Panel()
        Me.cboProbeSetting = New System.Windows.Forms.ComboBox()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelMain.SuspendLayout()
        Me.PanelTestingOnly.SuspendLayout()
        CType(Me.cnudFrequency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelAutoTest.SuspendLayout()
        Me.PanelSingleTest.SuspendLayout()
        Me.PanelInrushPreTrigger.SuspendLayout()
        Me.PanelInRushTop.SuspendLayout()
        Me.panelCaptureType.SuspendLayout()
        Me.PanelPhaseConfig.SuspendLayout()
        Me.PanelTransformers.SuspendLayout()
        Me.PanelPotentialTrans.SuspendLayout()
        Me.PanelCurrentTrans.SuspendLayout()
        Me.PanelPhaseSequence.SuspendLayout()
        Me.PanelPowerSource.SuspendLayout()
        Me.PanelProbeSetting.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelMain
        '
        Me.PanelMain.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMain.Controls.Add(Me.PanelTestingOnly)
        Me.PanelMain.Controls.Add(Me.PanelAutoTest)
        Me.PanelMain.Controls.Add(Me.PanelSingleTest)
        Me.PanelMain.Controls.Add(Me.PanelInrushPreTrigger)
        Me.PanelMain.Controls.Add(Me.PanelInRushTop)
        Me.PanelMain.Controls.Add(Me.panelCaptureType)
        Me.PanelMain.Controls.Add(Me.PanelPhaseConfig)
        Me.PanelMain.Controls.Add(Me.PanelTransformers)
        Me.PanelMain.Controls.Add(Me.PanelPhaseSequence)
        Me.PanelMain.Controls.Add(Me.PanelPowerSource)
        Me.PanelMain.Controls.Add(Me.PanelProbeSetting)
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'PanelTestingOnly
        '
        Me.PanelTestingOnly.Controls.Add(Me.DeltaConnection)
        Me.PanelTestingOnly.Controls.Add(Me.crbWyeConnection)
        Me.PanelTestingOnly.Controls.Add(Me.FrequencyLabel)
        Me.PanelTestingOnly.Controls.Add(Me.cnudFrequency)
        Me.PanelTestingOnly.Controls.Add(Me.cboxVariable)
        resources.ApplyResources(Me.PanelTestingOnly, "PanelTestingOnly")
        Me.PanelTestingOnly.Name = "PanelTestingOnly"
        '
        'DeltaConnection
        '
        resources.ApplyResources(Me.DeltaConnection, "DeltaConnection")
        Me.DeltaConnection.Name = "DeltaConnection"
        Me.DeltaConnection.TabStop = True
        Me.DeltaConnection.UseVisualStyleBackColor = True
        '
        'crbWyeConnection
        '
        resources.ApplyResources(Me.crbWyeConnection, "crbWyeConnection")
        Me.crbWyeConnection.Name = "crbWyeConnection"
        Me.crbWyeConnection.TabStop = True
        Me.crbWyeConnection.UseVisualStyleBackColor = True
        '
        'FrequencyLabel
        '
        resources.ApplyResources(Me.FrequencyLabel, "FrequencyLabel")
        Me.FrequencyLabel.Name = "FrequencyLabel"
        '
        'cnudFrequency
        '
        Me.cnudFrequency.DecimalPlaces = 1
        resources.ApplyResources(Me.cnudFrequency, "cnudFrequency")
        Me.cnudFrequency.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.cnudFrequency.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.cnudFrequency.Name = "cnudFrequency"
        Me.cnudFrequency.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cboxVariable
        '
        resources.ApplyResources(Me.cboxVariable, "cboxVariable")
        Me.cboxVariable.Name = "cboxVariable"
        Me.cboxVariable.UseVisualStyleBackColor = True
        '
        'PanelAutoTest
        '
        Me.PanelAutoTest.Controls.Add(Me.cboAuto_5)
        Me.PanelAutoTest.Controls.Add(Me.cboAuto_4)
        Me.PanelAutoTest.Controls.Add(Me.cboAuto_3)
        Me.PanelAutoTest.Controls.Add(Me.cboAuto_2)
        Me.PanelAutoTest.Controls.Add(Me.cboAuto_1)
        Me.PanelAutoTest.Controls.Add(Me.cboAuto_0)
        Me.PanelAutoTest.Controls.Add(Me.lblStartsWithAuto)
        resources.ApplyResources(Me.PanelAutoTest, "PanelAutoTest")
        Me.PanelAutoTest.Name = "PanelAutoTest"
        '
        'cboAuto_5
        '
        Me.cboAuto_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboAuto_5, "cboAuto_5")
        Me.cboAuto_5.Name = "cboAuto_5"
        '
        'cboAuto_4
        '
        Me.cboAuto_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboAuto_4, "cboAuto_4")
        Me.cboAuto_4.Name = "cboAuto_4"
        '
        'cboAuto_3
        '
        Me.cboAuto_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboAuto_3, "cboAuto_3")
        Me.cboAuto_3.Name = "cboAuto_3"
        '
        'cboAuto_2
        '
        Me.cboAuto_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboAuto_2, "cboAuto_2")
        Me.cboAuto_2.Name = "cboAuto_2"
        '
        'cboAuto_1
        '
        Me.cboAuto_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboAuto_1, "cboAuto_1")
        Me.cboAuto_1.Name = "cboAuto_1"
        '
        'cboAuto_0
        '
        Me.cboAuto_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboAuto_0, "cboAuto_0")
        Me.cboAuto_0.Name = "cboAuto_0"
        '
        'lblStartsWithAuto
        '
        resources.ApplyResources(Me.lblStartsWithAuto, "lblStartsWithAuto")
        Me.lblStartsWithAuto.Name = "lblStartsWithAuto"
        '
        'PanelSingleTest
        '
        Me.PanelSingleTest.Controls.Add(Me.lblStartsWithSingle)
        Me.PanelSingleTest.Controls.Add(Me.cboSingle_0)
        resources.ApplyResources(Me.PanelSingleTest, "PanelSingleTest")
        Me.PanelSingleTest.Name = "PanelSingleTest"
        '
        'lblStartsWithSingle
        '
        Me.lblStartsWithSingle.AutoEllipsis = True
        resources.ApplyResources(Me.lblStartsWithSingle, "lblStartsWithSingle")
        Me.lblStartsWithSingle.Name = "lblStartsWithSingle"
        '
        'cboSingle_0
        '
        Me.cboSingle_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboSingle_0, "cboSingle_0")
        Me.cboSingle_0.Name = "cboSingle_0"
        '
        'PanelInrushPreTrigger
        '
        Me.PanelInrushPreTrigger.Controls.Add(Me.rtfTriggerLevel)
        Me.PanelInrushPreTrigger.Controls.Add(Me.cboTriggerFactor)
        Me.PanelInrushPreTrigger.Controls.Add(Me.lblTriggerFactor)
        resources.ApplyResources(Me.PanelInrushPreTrigger, "PanelInrushPreTrigger")
        Me.PanelInrushPreTrigger.Name = "PanelInrushPreTrigger"
        '
        'rtfTriggerLevel
        '
        Me.rtfTriggerLevel.BackColor = System.Drawing.SystemColors.Control
        Me.rtfTriggerLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.rtfTriggerLevel, "rtfTriggerLevel")
        Me.rtfTriggerLevel.Name = "rtfTriggerLevel"
        '
        'cboTriggerFactor
        '
        Me.cboTriggerFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboTriggerFactor, "cboTriggerFactor")
        Me.cboTriggerFactor.Name = "cboTriggerFactor"
        '
        'lblTriggerFactor
        '
        Me.lblTriggerFactor.AutoEllipsis = True
        resources.ApplyResources(Me.lblTriggerFactor, "lblTriggerFactor")
        Me.lblTriggerFactor.Name = "lblTriggerFactor"
        '
        'PanelInRushTop
        '
        Me.PanelInRushTop.Controls.Add(Me.cboTriggerLength)
        Me.PanelInRushTop.Controls.Add(Me.lblTriggerLength)
        Me.PanelInRushTop.Controls.Add(Me.cboCaptureLength)
        Me.PanelInRushTop.Controls.Add(Me.lblCaptureLength)
        Me.PanelInRushTop.Controls.Add(Me.cboChannel)
        Me.PanelInRushTop.Controls.Add(Me.lblChannel)
        Me.PanelInRushTop.Controls.Add(Me.cboTriggerType)
        Me.PanelInRushTop.Controls.Add(Me.lblTriggerType)
        resources.ApplyResources(Me.PanelInRushTop, "PanelInRushTop")
        Me.PanelInRushTop.Name = "PanelInRushTop"
        '
        'cboTriggerLength
        '
        Me.cboTriggerLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboTriggerLength, "cboTriggerLength")
        Me.cboTriggerLength.Name = "cboTriggerLength"
        '
        'lblTriggerLength
        '
        Me.lblTriggerLength.AutoEllipsis = True
        resources.ApplyResources(Me.lblTriggerLength, "lblTriggerLength")
        Me.lblTriggerLength.Name = "lblTriggerLength"
        '
        'cboCaptureLength
        '
        Me.cboCaptureLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboCaptureLength, "cboCaptureLength")
        Me.cboCaptureLength.Name = "cboCaptureLength"
        '
        'lblCaptureLength
        '
        Me.lblCaptureLength.AutoEllipsis = True
        resources.ApplyResources(Me.lblCaptureLength, "lblCaptureLength")
        Me.lblCaptureLength.Name = "lblCaptureLength"
        '
        'cboChannel
        '
        Me.cboChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboChannel, "cboChannel")
        Me.cboChannel.Name = "cboChannel"
        '
        'lblChannel
        '
        Me.lblChannel.AutoEllipsis = True
        resources.ApplyResources(Me.lblChannel, "lblChannel")
        Me.lblChannel.Name = "lblChannel"
        '
        'cboTriggerType
        '
        Me.cboTriggerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboTriggerType, "cboTriggerType")
        Me.cboTriggerType.Name = "cboTriggerType"
        '
        'lblTriggerType
        '
        Me.lblTriggerType.AutoEllipsis = True
        resources.ApplyResources(Me.lblTriggerType, "lblTriggerType")
        Me.lblTriggerType.Name = "lblTriggerType"
        '
        'panelCaptureType
        '
        Me.panelCaptureType.BackColor = System.Drawing.SystemColors.Control
        Me.panelCaptureType.Controls.Add(Me.captureTypeCB)
        Me.panelCaptureType.Controls.Add(Me.lblCaptureType)
        resources.ApplyResources(Me.panelCaptureType, "panelCaptureType")
        Me.panelCaptureType.Name = "panelCaptureType"
        '
        'captureTypeCB
        '
        Me.captureTypeCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.captureTypeCB, "captureTypeCB")
        Me.captureTypeCB.Name = "captureTypeCB"
        '
        'lblCaptureType
        '
        Me.lblCaptureType.AutoEllipsis = True
        resources.ApplyResources(Me.lblCaptureType, "lblCaptureType")
        Me.lblCaptureType.Name = "lblCaptureType"
        '
        'PanelPhaseConfig
        '
        Me.PanelPhaseConfig.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPhaseConfig.Controls.Add(Me.cboPhaseConfigMissing)
        Me.PanelPhaseConfig.Controls.Add(Me.cboPhaseConfigAngle)
        Me.PanelPhaseConfig.Controls.Add(Me.lblPhaseConfigMissing)
        Me.PanelPhaseConfig.Controls.Add(Me.lblPhaseConfigAngle)
        Me.PanelPhaseConfig.Controls.Add(Me.cboPhaseConfig)
        Me.PanelPhaseConfig.Controls.Add(Me.lblPhaseConfiguration)
        resources.ApplyResources(Me.PanelPhaseConfig, "PanelPhaseConfig")
        Me.PanelPhaseConfig.Name = "PanelPhaseConfig"
        '
        'cboPhaseConfigMissing
        '
        Me.cboPhaseConfigMissing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboPhaseConfigMissing, "cboPhaseConfigMissing")
        Me.cboPhaseConfigMissing.Name = "cboPhaseConfigMissing"
        '
        'lblPhaseConfigMissing
        '
        resources.ApplyResources(Me.lblPhaseConfigMissing, "lblPhaseConfigMissing")
        Me.lblPhaseConfigMissing.Name = "lblPhaseConfigMissing"
        '
        'cboPhaseConfigAngle
        '
        Me.cboPhaseConfigAngle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboPhaseConfigAngle, "cboPhaseConfigAngle")
        Me.cboPhaseConfigAngle.Name = "cboPhaseConfigAngle"
        '
        'lblPhaseConfigAngle
        '
        Me.lblPhaseConfigAngle.AutoEllipsis = True
        resources.ApplyResources(Me.lblPhaseConfigAngle, "lblPhaseConfigAngle")
        Me.lblPhaseConfigAngle.Name = "lblPhaseConfigAngle"
        '
        'cboPhaseConfig
        '
        Me.cboPhaseConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboPhaseConfig, "cboPhaseConfig")
        Me.cboPhaseConfig.Name = "cboPhaseConfig"
        '
        'lblPhaseConfiguration
        '
        Me.lblPhaseConfiguration.AutoEllipsis = True
        resources.ApplyResources(Me.lblPhaseConfiguration, "lblPhaseConfiguration")
        Me.lblPhaseConfiguration.Name = "lblPhaseConfiguration"
        '
        'PanelTransformers
        '
        Me.PanelTransformers.Controls.Add(Me.PanelPotentialTrans)
        Me.PanelTransformers.Controls.Add(Me.PanelCurrentTrans)
        resources.ApplyResources(Me.PanelTransformers, "PanelTransformers")
        Me.PanelTransformers.Name = "PanelTransformers"
        '
        'PanelPotentialTrans
        '
        Me.PanelPotentialTrans.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPotentialTrans.Controls.Add(Me.txtPotentialTrans)
        Me.PanelPotentialTrans.Controls.Add(Me.lblPotentialTrans)
        resources.ApplyResources(Me.PanelPotentialTrans, "PanelPotentialTrans")
        Me.PanelPotentialTrans.Name = "PanelPotentialTrans"
        '
        'txtPotentialTrans
        '
        resources.ApplyResources(Me.txtPotentialTrans, "txtPotentialTrans")
        Me.txtPotentialTrans.Name = "txtPotentialTrans"
        '
        'lblPotentialTrans
        '
        Me.lblPotentialTrans.AutoEllipsis = True
        resources.ApplyResources(Me.lblPotentialTrans, "lblPotentialTrans")
        Me.lblPotentialTrans.Name = "lblPotentialTrans"
        '
        'PanelCurrentTrans
        '
        Me.PanelCurrentTrans.BackColor = System.Drawing.SystemColors.Control
        Me.PanelCurrentTrans.Controls.Add(Me.txtCurrentTrans)
        Me.PanelCurrentTrans.Controls.Add(Me.lblCurrentTrans)
        resources.ApplyResources(Me.PanelCurrentTrans, "PanelCurrentTrans")
        Me.PanelCurrentTrans.Name = "PanelCurrentTrans"
        '
        'txtCurrentTrans
        '
        resources.ApplyResources(Me.txtCurrentTrans, "txtCurrentTrans")
        Me.txtCurrentTrans.Name = "txtCurrentTrans"
        '
        'lblCurrentTrans
        '
        Me.lblCurrentTrans.AutoEllipsis = True
        resources.ApplyResources(Me.lblCurrentTrans, "lblCurrentTrans")
        Me.lblCurrentTrans.Name = "lblCurrentTrans"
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
        Me.lblPhaseSeqDirection.AutoEllipsis = True
        resources.ApplyResources(Me.lblPhaseSeqDirection, "lblPhaseSeqDirection")
        Me.lblPhaseSeqDirection.Name = "lblPhaseSeqDirection"
        '
        'PanelPowerSource
        '
        Me.PanelPowerSource.Controls.Add(Me.cboCarrierFreq)
        Me.PanelPowerSource.Controls.Add(Me.lblCarrierFreq)
        resources.ApplyResources(Me.PanelPowerSource, "PanelPowerSource")
        Me.PanelPowerSource.Name = "PanelPowerSource"
        '
        'cboCarrierFreq
        '
        Me.cboCarrierFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboCarrierFreq, "cboCarrierFreq")
        Me.cboCarrierFreq.Name = "cboCarrierFreq"
        '
        'lblCarrierFreq
        '
        Me.lblCarrierFreq.AutoEllipsis = True
        resources.ApplyResources(Me.lblCarrierFreq, "lblCarrierFreq")
        Me.lblCarrierFreq.Name = "lblCarrierFreq"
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
        Me.lblProbeSetting.AutoEllipsis = True
        resources.ApplyResources(Me.lblProbeSetting, "lblProbeSetting")
        Me.lblProbeSetting.Name = "lblProbeSetting"
        '
        'FormModelTestSelect
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelMain)
        Me.Name = "FormModelTestSelect"
        Me.PanelMain.ResumeLayout(False)
        Me.PanelTestingOnly.ResumeLayout(False)
        Me.PanelTestingOnly.PerformLayout()
        CType(Me.cnudFrequency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelAutoTest.ResumeLayout(False)
        Me.PanelAutoTest.PerformLayout()
        Me.PanelSingleTest.ResumeLayout(False)
        Me.PanelSingleTest.PerformLayout()
        Me.PanelInrushPreTrigger.ResumeLayout(False)
        Me.PanelInrushPreTrigger.PerformLayout()
        Me.PanelInRushTop.ResumeLayout(False)
        Me.PanelInRushTop.PerformLayout()
        Me.panelCaptureType.ResumeLayout(False)
        Me.panelCaptureType.PerformLayout()
        Me.PanelPhaseConfig.ResumeLayout(False)
        Me.PanelPhaseConfig.PerformLayout()
        Me.PanelTransformers.ResumeLayout(False)
        Me.PanelPotentialTrans.ResumeLayout(False)
        Me.PanelPotentialTrans.PerformLayout()
        Me.PanelCurrentTrans.ResumeLayout(False)
        Me.PanelCurrentTrans.PerformLayout()
        Me.PanelPhaseSequence.ResumeLayout(False)
        Me.PanelPhaseSequence.PerformLayout()
        Me.PanelPowerSource.ResumeLayout(False)
        Me.PanelPowerSource.PerformLayout()
        Me.PanelProbeSetting.ResumeLayout(False)
        Me.PanelProbeSetting.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PanelMain As Panel
    Friend WithEvents PanelAutoTest As Panel
    Friend WithEvents lblStartsWithAuto As Label
    Friend WithEvents PanelSingleTest As Panel
    Friend WithEvents lblStartsWithSingle As Label
    Friend WithEvents PanelPhaseConfig As Panel
    Friend WithEvents cboPhaseConfig As ComboBox
    Friend WithEvents lblPhaseConfiguration As Label
    Friend WithEvents PanelPowerSource As Panel
    Friend WithEvents PanelTestingOnly As Panel
    Friend WithEvents PanelInrushPreTrigger As Panel
    Friend WithEvents rtfTriggerLevel As RichTextBox
    Friend WithEvents cboTriggerFactor As ComboBox
    Friend WithEvents lblTriggerFactor As Label
    Friend WithEvents PanelInRushTop As Panel
    Friend WithEvents PanelPhaseSequence As Panel
    Friend WithEvents cboPhaseDirection As ComboBox
    Friend WithEvents lblPhaseSeqDirection As Label
    Friend WithEvents cboCarrierFreq As ComboBox
    Friend WithEvents lblCarrierFreq As Label
    Friend WithEvents cboPhaseConfigMissing As ComboBox
    Friend WithEvents lblPhaseConfigMissing As Label
    Friend WithEvents cboPhaseConfigAngle As ComboBox
    Friend WithEvents lblPhaseConfigAngle As Label
    Friend WithEvents cboCaptureLength As ComboBox
    Friend WithEvents lblCaptureLength As Label
    Friend WithEvents cboChannel As ComboBox
    Friend WithEvents lblChannel As Label
    Friend WithEvents cboTriggerType As ComboBox
    Friend WithEvents lblTriggerType As Label
    Friend WithEvents PanelTransformers As Panel
    Friend WithEvents PanelCurrentTrans As Panel
    Friend WithEvents txtCurrentTrans As TextBox
    Friend WithEvents lblCurrentTrans As Label
    Friend WithEvents PanelProbeSetting As Panel
    Friend WithEvents cboProbeSetting As ComboBox
    Friend WithEvents lblProbeSetting As Label
    Friend WithEvents PanelPotentialTrans As Panel
    Friend WithEvents txtPotentialTrans As TextBox
    Friend WithEvents lblPotentialTrans As Label
    Friend WithEvents cboAuto_5 As ComboBox
    Friend WithEvents cboAuto_4 As ComboBox
    Friend WithEvents cboAuto_3 As ComboBox
    Friend WithEvents cboAuto_2 As ComboBox
    Friend WithEvents cboAuto_1 As ComboBox
    Friend WithEvents cboAuto_0 As ComboBox
    Friend WithEvents cboSingle_0 As ComboBox
    Friend WithEvents cboTriggerLength As ComboBox
    Friend WithEvents lblTriggerLength As Label
    Friend WithEvents DeltaConnection As RadioButton
    Friend WithEvents crbWyeConnection As RadioButton
    Friend WithEvents FrequencyLabel As Label
    Friend WithEvents cnudFrequency As NumericUpDown
    Friend WithEvents cboxVariable As CheckBox
End Class
