<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormTestSelectOriginal
    Inherits System.Windows.Forms.Form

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        PanelMain = New Panel()
        PanelAutoTest = New Panel()
        Me.cboAuto_5 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_4 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_3 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_2 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_1 = New System.Windows.Forms.ComboBox()
        Me.cboAuto_0 = New System.Windows.Forms.ComboBox()
        Me.lblStartsWithAuto = New System.Windows.Forms.Label()
        PanelSingleTest = New Panel()
        Me.lblStartsWithSingle = New System.Windows.Forms.Label()
        Me.cboSingle_0 = New System.Windows.Forms.ComboBox()
        PanelInrushPreTrigger = New Panel()
        Me.rtfTriggerLevel = New System.Windows.Forms.RichTextBox()
        Me.cboTriggerFactor = New System.Windows.Forms.ComboBox()
        Me.lblTriggerFactor = New System.Windows.Forms.Label()
        PanelInRushTop = New Panel()
        Me.cboTriggerLength = New System.Windows.Forms.ComboBox()
        Me.lblTriggerLength = New System.Windows.Forms.Label()
        Me.cboCaptureLength = New System.Windows.Forms.ComboBox()
        Me.lblCaptureLength = New System.Windows.Forms.Label()
        Me.cboChannel = New System.Windows.Forms.ComboBox()
        Me.lblChannel = New System.Windows.Forms.Label()
        Me.cboTriggerType = New System.Windows.Forms.ComboBox()
        Me.lblTriggerType = New System.Windows.Forms.Label()
        PanelPhaseSequence = New Panel()
        Me.cboPhaseDirection = New System.Windows.Forms.ComboBox()
        Me.lblPhaseSeqDirection = New System.Windows.Forms.Label()
        PanelPhaseConfig = New Panel()
        PanelPhToPhOptions = New Panel()
        Me.cboPhaseConfigMissing = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfigMissing = New System.Windows.Forms.Label()
        PanelPhaseCofigOptions = New Panel()
        PanelLnToNOptions = New Panel()
        Me.cboPhaseConfigAngle = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfigAngle = New System.Windows.Forms.Label()
        Me.cboPhaseConfig = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfiguration = New System.Windows.Forms.Label()
        PanelTransformers = New Panel()
        PanelPotentialTrans = New Panel()
        Me.txtPotentialTrans = New System.Windows.Forms.TextBox()
        Me.lblPotentialTrans = New System.Windows.Forms.Label()
        PanelCurrentTrans = New Panel()
        Me.txtCurrentTrans = New System.Windows.Forms.TextBox()
        Me.lblCurrentTrans = New System.Windows.Forms.Label()
        pnlCaptureType = New Panel()
        Me.cboxCaptureType = New System.Windows.Forms.ComboBox()
        Me.lblCaptureType = New System.Windows.Forms.Label()
        PanelPowerSource = New Panel()
        Me.cboCarrierFreq = New System.Windows.Forms.ComboBox()
        Me.lblCarrierFreq = New System.Windows.Forms.Label()
        PanelProbeSetting = New Panel()
        Me.cboProbeSetting = New System.Windows.Forms.ComboBox()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        PanelTestingOnly = New Panel()
        Me.UsingMTapPT = New CheckBox
        PanelMain.SuspendLayout()
        PanelAutoTest.SuspendLayout()
        PanelSingleTest.SuspendLayout()
        PanelInrushPreTrigger.SuspendLayout()
        PanelInRushTop.SuspendLayout()
        PanelPhaseSequence.SuspendLayout()
        PanelPhaseConfig.SuspendLayout()
        PanelPhToPhOptions.SuspendLayout()
        PanelPhaseCofigOptions.SuspendLayout()
        PanelLnToNOptions.SuspendLayout()
        PanelTransformers.SuspendLayout()
        PanelPotentialTrans.SuspendLayout()
        PanelCurrentTrans.SuspendLayout()
        pnlCaptureType.SuspendLayout()
        PanelPowerSource.SuspendLayout()
        PanelProbeSetting.SuspendLayout()
        PanelTestingOnly.SuspendLayout()
        SuspendLayout()
        ' 
        ' PanelMain
        ' 
        PanelMain.BackColor = SystemColors.Control
        PanelMain.Controls.Add(PanelAutoTest)
        PanelMain.Controls.Add(PanelSingleTest)
        PanelMain.Controls.Add(PanelInrushPreTrigger)
        PanelMain.Controls.Add(PanelInRushTop)
        PanelMain.Controls.Add(PanelPhaseSequence)
        PanelMain.Controls.Add(PanelPhaseConfig)
        PanelMain.Controls.Add(PanelTransformers)
        PanelMain.Controls.Add(pnlCaptureType)
        PanelMain.Controls.Add(PanelPowerSource)
        PanelMain.Controls.Add(PanelProbeSetting)
        PanelMain.Controls.Add(PanelTestingOnly)
        PanelMain.Dock = DockStyle.Fill
        PanelMain.Location = New Point(0, 0)
        PanelMain.Name = "PanelMain"
        PanelMain.Size = New Size(851, 579)
        PanelMain.TabIndex = 1
        ' 
        ' PanelAutoTest
        ' 
        PanelAutoTest.Controls.Add(Me.cboAuto_5)
        PanelAutoTest.Controls.Add(Me.cboAuto_4)
        PanelAutoTest.Controls.Add(Me.cboAuto_3)
        PanelAutoTest.Controls.Add(Me.cboAuto_2)
        PanelAutoTest.Controls.Add(Me.cboAuto_1)
        PanelAutoTest.Controls.Add(Me.cboAuto_0)
        PanelAutoTest.Controls.Add(Me.lblStartsWithAuto)
        PanelAutoTest.Dock = DockStyle.Top
        PanelAutoTest.Location = New Point(0, 384)
        PanelAutoTest.Name = "PanelAutoTest"
        PanelAutoTest.Size = New Size(851, 88)
        PanelAutoTest.TabIndex = 155
        ' 
        ' cboAuto_5
        ' 
        Me.cboAuto_5.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboAuto_5.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboAuto_5.ItemHeight = 15
        Me.cboAuto_5.Location = New Point(392, 58)
        Me.cboAuto_5.Name = "cboAuto_5"
        Me.cboAuto_5.Size = New Size(176, 23)
        Me.cboAuto_5.TabIndex = 153
        ' 
        ' cboAuto_4
        ' 
        Me.cboAuto_4.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboAuto_4.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboAuto_4.ItemHeight = 15
        Me.cboAuto_4.Location = New Point(208, 58)
        Me.cboAuto_4.Name = "cboAuto_4"
        Me.cboAuto_4.Size = New Size(176, 23)
        Me.cboAuto_4.TabIndex = 152
        ' 
        ' cboAuto_3
        ' 
        Me.cboAuto_3.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboAuto_3.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboAuto_3.ItemHeight = 15
        Me.cboAuto_3.Location = New Point(24, 58)
        Me.cboAuto_3.Name = "cboAuto_3"
        Me.cboAuto_3.Size = New Size(176, 23)
        Me.cboAuto_3.TabIndex = 151
        ' 
        ' cboAuto_2
        ' 
        Me.cboAuto_2.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboAuto_2.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboAuto_2.ItemHeight = 15
        Me.cboAuto_2.Location = New Point(392, 26)
        Me.cboAuto_2.Name = "cboAuto_2"
        Me.cboAuto_2.Size = New Size(176, 23)
        Me.cboAuto_2.TabIndex = 150
        ' 
        ' cboAuto_1
        ' 
        Me.cboAuto_1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboAuto_1.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboAuto_1.ItemHeight = 15
        Me.cboAuto_1.Location = New Point(208, 26)
        Me.cboAuto_1.Name = "cboAuto_1"
        Me.cboAuto_1.Size = New Size(176, 23)
        Me.cboAuto_1.TabIndex = 149
        ' 
        ' cboAuto_0
        ' 
        Me.cboAuto_0.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboAuto_0.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboAuto_0.ItemHeight = 15
        Me.cboAuto_0.Location = New Point(24, 26)
        Me.cboAuto_0.Name = "cboAuto_0"
        Me.cboAuto_0.Size = New Size(176, 23)
        Me.cboAuto_0.TabIndex = 148
        ' 
        ' lblStartsWithAuto
        ' 
        Me.lblStartsWithAuto.AutoSize = True
        Me.lblStartsWithAuto.Font = New Font("Arial Unicode MS", 9F)
        Me.lblStartsWithAuto.ImageAlign = ContentAlignment.MiddleRight
        Me.lblStartsWithAuto.ImeMode = ImeMode.NoControl
        Me.lblStartsWithAuto.Location = New Point(12, 4)
        Me.lblStartsWithAuto.Name = "lblStartsWithAuto"
        Me.lblStartsWithAuto.Size = New Size(66, 16)
        Me.lblStartsWithAuto.TabIndex = 147
        Me.lblStartsWithAuto.Text = "Starts With"
        Me.lblStartsWithAuto.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' PanelSingleTest
        ' 
        PanelSingleTest.Controls.Add(Me.lblStartsWithSingle)
        PanelSingleTest.Controls.Add(Me.cboSingle_0)
        PanelSingleTest.Dock = DockStyle.Top
        PanelSingleTest.Location = New Point(0, 358)
        PanelSingleTest.Name = "PanelSingleTest"
        PanelSingleTest.Size = New Size(851, 26)
        PanelSingleTest.TabIndex = 154
        ' 
        ' lblStartsWithSingle
        ' 
        Me.lblStartsWithSingle.AutoEllipsis = True
        Me.lblStartsWithSingle.AutoSize = True
        Me.lblStartsWithSingle.Font = New Font("Arial Unicode MS", 9F)
        Me.lblStartsWithSingle.ImageAlign = ContentAlignment.MiddleRight
        Me.lblStartsWithSingle.ImeMode = ImeMode.NoControl
        Me.lblStartsWithSingle.Location = New Point(12, 3)
        Me.lblStartsWithSingle.Name = "lblStartsWithSingle"
        Me.lblStartsWithSingle.RightToLeft = RightToLeft.Yes
        Me.lblStartsWithSingle.Size = New Size(66, 16)
        Me.lblStartsWithSingle.TabIndex = 149
        Me.lblStartsWithSingle.Text = "Starts With"
        Me.lblStartsWithSingle.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' cboSingle_0
        ' 
        Me.cboSingle_0.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboSingle_0.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboSingle_0.ItemHeight = 15
        Me.cboSingle_0.Location = New Point(224, 1)
        Me.cboSingle_0.Name = "cboSingle_0"
        Me.cboSingle_0.Size = New Size(160, 23)
        Me.cboSingle_0.TabIndex = 148
        ' 
        ' PanelInrushPreTrigger
        ' 
        PanelInrushPreTrigger.Controls.Add(Me.rtfTriggerLevel)
        PanelInrushPreTrigger.Controls.Add(Me.cboTriggerFactor)
        PanelInrushPreTrigger.Controls.Add(Me.lblTriggerFactor)
        PanelInrushPreTrigger.Dock = DockStyle.Top
        PanelInrushPreTrigger.Location = New Point(0, 332)
        PanelInrushPreTrigger.Name = "PanelInrushPreTrigger"
        PanelInrushPreTrigger.Size = New Size(851, 26)
        PanelInrushPreTrigger.TabIndex = 157
        ' 
        ' rtfTriggerLevel
        ' 
        Me.rtfTriggerLevel.BackColor = SystemColors.Control
        Me.rtfTriggerLevel.BorderStyle = BorderStyle.None
        Me.rtfTriggerLevel.Font = New Font("Arial Unicode MS", 9F)
        Me.rtfTriggerLevel.Location = New Point(299, 4)
        Me.rtfTriggerLevel.Multiline = False
        Me.rtfTriggerLevel.Name = "rtfTriggerLevel"
        Me.rtfTriggerLevel.ScrollBars = RichTextBoxScrollBars.None
        Me.rtfTriggerLevel.Size = New Size(304, 16)
        Me.rtfTriggerLevel.TabIndex = 155
        Me.rtfTriggerLevel.Text = "rtfTriggerLevel"
        ' 
        ' cboTriggerFactor
        ' 
        Me.cboTriggerFactor.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboTriggerFactor.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboTriggerFactor.ItemHeight = 15
        Me.cboTriggerFactor.Location = New Point(224, 1)
        Me.cboTriggerFactor.Name = "cboTriggerFactor"
        Me.cboTriggerFactor.Size = New Size(64, 23)
        Me.cboTriggerFactor.TabIndex = 152
        ' 
        ' lblTriggerFactor
        ' 
        Me.lblTriggerFactor.AutoEllipsis = True
        Me.lblTriggerFactor.AutoSize = True
        Me.lblTriggerFactor.Font = New Font("Arial Unicode MS", 9F)
        Me.lblTriggerFactor.ImageAlign = ContentAlignment.MiddleRight
        Me.lblTriggerFactor.ImeMode = ImeMode.NoControl
        Me.lblTriggerFactor.Location = New Point(41, 4)
        Me.lblTriggerFactor.Name = "lblTriggerFactor"
        Me.lblTriggerFactor.RightToLeft = RightToLeft.Yes
        Me.lblTriggerFactor.Size = New Size(84, 16)
        Me.lblTriggerFactor.TabIndex = 151
        Me.lblTriggerFactor.Text = "Trigger Factor"
        Me.lblTriggerFactor.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' PanelInRushTop
        ' 
        PanelInRushTop.Controls.Add(Me.cboTriggerLength)
        PanelInRushTop.Controls.Add(Me.lblTriggerLength)
        PanelInRushTop.Controls.Add(Me.cboCaptureLength)
        PanelInRushTop.Controls.Add(Me.lblCaptureLength)
        PanelInRushTop.Controls.Add(Me.cboChannel)
        PanelInRushTop.Controls.Add(Me.lblChannel)
        PanelInRushTop.Controls.Add(Me.cboTriggerType)
        PanelInRushTop.Controls.Add(Me.lblTriggerType)
        PanelInRushTop.Dock = DockStyle.Top
        PanelInRushTop.Location = New Point(0, 217)
        PanelInRushTop.Name = "PanelInRushTop"
        PanelInRushTop.Size = New Size(851, 115)
        PanelInRushTop.TabIndex = 156
        ' 
        ' cboTriggerLength
        ' 
        Me.cboTriggerLength.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboTriggerLength.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboTriggerLength.ItemHeight = 15
        Me.cboTriggerLength.Location = New Point(224, 88)
        Me.cboTriggerLength.Name = "cboTriggerLength"
        Me.cboTriggerLength.Size = New Size(64, 23)
        Me.cboTriggerLength.TabIndex = 152
        ' 
        ' lblTriggerLength
        ' 
        Me.lblTriggerLength.AutoEllipsis = True
        Me.lblTriggerLength.AutoSize = True
        Me.lblTriggerLength.Font = New Font("Arial Unicode MS", 9F)
        Me.lblTriggerLength.ImageAlign = ContentAlignment.MiddleRight
        Me.lblTriggerLength.ImeMode = ImeMode.NoControl
        Me.lblTriggerLength.Location = New Point(41, 90)
        Me.lblTriggerLength.Name = "lblTriggerLength"
        Me.lblTriggerLength.RightToLeft = RightToLeft.Yes
        Me.lblTriggerLength.Size = New Size(111, 16)
        Me.lblTriggerLength.TabIndex = 151
        Me.lblTriggerLength.Text = "Pre-Trigger Length"
        Me.lblTriggerLength.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' cboCaptureLength
        ' 
        Me.cboCaptureLength.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboCaptureLength.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboCaptureLength.ItemHeight = 15
        Me.cboCaptureLength.Location = New Point(224, 59)
        Me.cboCaptureLength.Name = "cboCaptureLength"
        Me.cboCaptureLength.Size = New Size(64, 23)
        Me.cboCaptureLength.TabIndex = 150
        ' 
        ' lblCaptureLength
        ' 
        Me.lblCaptureLength.AutoEllipsis = True
        Me.lblCaptureLength.AutoSize = True
        Me.lblCaptureLength.Font = New Font("Arial Unicode MS", 9F)
        Me.lblCaptureLength.ImageAlign = ContentAlignment.MiddleRight
        Me.lblCaptureLength.ImeMode = ImeMode.NoControl
        Me.lblCaptureLength.Location = New Point(41, 61)
        Me.lblCaptureLength.Name = "lblCaptureLength"
        Me.lblCaptureLength.RightToLeft = RightToLeft.Yes
        Me.lblCaptureLength.Size = New Size(93, 16)
        Me.lblCaptureLength.TabIndex = 149
        Me.lblCaptureLength.Text = "Capture Length"
        Me.lblCaptureLength.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' cboChannel
        ' 
        Me.cboChannel.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboChannel.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboChannel.ItemHeight = 15
        Me.cboChannel.Location = New Point(224, 30)
        Me.cboChannel.Name = "cboChannel"
        Me.cboChannel.Size = New Size(64, 23)
        Me.cboChannel.TabIndex = 148
        ' 
        ' lblChannel
        ' 
        Me.lblChannel.AutoEllipsis = True
        Me.lblChannel.AutoSize = True
        Me.lblChannel.Font = New Font("Arial Unicode MS", 9F)
        Me.lblChannel.ImageAlign = ContentAlignment.MiddleRight
        Me.lblChannel.ImeMode = ImeMode.NoControl
        Me.lblChannel.Location = New Point(41, 32)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.RightToLeft = RightToLeft.Yes
        Me.lblChannel.Size = New Size(55, 16)
        Me.lblChannel.TabIndex = 147
        Me.lblChannel.Text = "Channel"
        Me.lblChannel.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' cboTriggerType
        ' 
        Me.cboTriggerType.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboTriggerType.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboTriggerType.ItemHeight = 15
        Me.cboTriggerType.Location = New Point(224, 2)
        Me.cboTriggerType.Name = "cboTriggerType"
        Me.cboTriggerType.Size = New Size(160, 23)
        Me.cboTriggerType.TabIndex = 146
        ' 
        ' lblTriggerType
        ' 
        Me.lblTriggerType.AutoEllipsis = True
        Me.lblTriggerType.AutoSize = True
        Me.lblTriggerType.Font = New Font("Arial Unicode MS", 9F)
        Me.lblTriggerType.ImageAlign = ContentAlignment.MiddleRight
        Me.lblTriggerType.ImeMode = ImeMode.NoControl
        Me.lblTriggerType.Location = New Point(41, 4)
        Me.lblTriggerType.Name = "lblTriggerType"
        Me.lblTriggerType.RightToLeft = RightToLeft.Yes
        Me.lblTriggerType.Size = New Size(77, 16)
        Me.lblTriggerType.TabIndex = 145
        Me.lblTriggerType.Text = "Trigger Type"
        Me.lblTriggerType.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' PanelPhaseSequence
        ' 
        PanelPhaseSequence.BackColor = SystemColors.Control
        PanelPhaseSequence.Controls.Add(Me.cboPhaseDirection)
        PanelPhaseSequence.Controls.Add(Me.lblPhaseSeqDirection)
        PanelPhaseSequence.Dock = DockStyle.Top
        PanelPhaseSequence.Location = New Point(0, 191)
        PanelPhaseSequence.Name = "PanelPhaseSequence"
        PanelPhaseSequence.Padding = New Padding(5)
        PanelPhaseSequence.Size = New Size(851, 26)
        PanelPhaseSequence.TabIndex = 158
        ' 
        ' cboPhaseDirection
        ' 
        Me.cboPhaseDirection.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboPhaseDirection.Location = New Point(224, 3)
        Me.cboPhaseDirection.Name = "cboPhaseDirection"
        Me.cboPhaseDirection.Size = New Size(160, 21)
        Me.cboPhaseDirection.TabIndex = 152
        ' 
        ' lblPhaseSeqDirection
        ' 
        Me.lblPhaseSeqDirection.AutoEllipsis = True
        Me.lblPhaseSeqDirection.AutoSize = True
        Me.lblPhaseSeqDirection.Font = New Font("Arial Unicode MS", 9F)
        Me.lblPhaseSeqDirection.ImageAlign = ContentAlignment.MiddleRight
        Me.lblPhaseSeqDirection.ImeMode = ImeMode.NoControl
        Me.lblPhaseSeqDirection.Location = New Point(12, 4)
        Me.lblPhaseSeqDirection.Name = "lblPhaseSeqDirection"
        Me.lblPhaseSeqDirection.RightToLeft = RightToLeft.Yes
        Me.lblPhaseSeqDirection.Size = New Size(154, 16)
        Me.lblPhaseSeqDirection.TabIndex = 151
        Me.lblPhaseSeqDirection.Text = "Phase Sequence Direction"
        Me.lblPhaseSeqDirection.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' PanelPhaseConfig
        ' 
        PanelPhaseConfig.BackColor = SystemColors.Control
        PanelPhaseConfig.Controls.Add(PanelPhToPhOptions)
        PanelPhaseConfig.Controls.Add(PanelPhaseCofigOptions)
        PanelPhaseConfig.Controls.Add(Me.cboPhaseConfig)
        PanelPhaseConfig.Controls.Add(Me.lblPhaseConfiguration)
        PanelPhaseConfig.Dock = DockStyle.Top
        PanelPhaseConfig.Location = New Point(0, 137)
        PanelPhaseConfig.Name = "PanelPhaseConfig"
        PanelPhaseConfig.Padding = New Padding(5)
        PanelPhaseConfig.Size = New Size(851, 54)
        PanelPhaseConfig.TabIndex = 153
        ' 
        ' PanelPhToPhOptions
        ' 
        PanelPhToPhOptions.Controls.Add(Me.cboPhaseConfigMissing)
        PanelPhToPhOptions.Controls.Add(Me.lblPhaseConfigMissing)
        PanelPhToPhOptions.Location = New Point(0, 28)
        PanelPhToPhOptions.Name = "PanelPhToPhOptions"
        PanelPhToPhOptions.Size = New Size(358, 26)
        PanelPhToPhOptions.TabIndex = 153
        ' 
        ' cboPhaseConfigMissing
        ' 
        Me.cboPhaseConfigMissing.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboPhaseConfigMissing.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboPhaseConfigMissing.ItemHeight = 15
        Me.cboPhaseConfigMissing.Location = New Point(224, 2)
        Me.cboPhaseConfigMissing.Name = "cboPhaseConfigMissing"
        Me.cboPhaseConfigMissing.Size = New Size(88, 23)
        Me.cboPhaseConfigMissing.TabIndex = 148
        ' 
        ' lblPhaseConfigMissing
        ' 
        Me.lblPhaseConfigMissing.AutoSize = True
        Me.lblPhaseConfigMissing.Font = New Font("Arial Unicode MS", 9F)
        Me.lblPhaseConfigMissing.ImageAlign = ContentAlignment.MiddleRight
        Me.lblPhaseConfigMissing.ImeMode = ImeMode.NoControl
        Me.lblPhaseConfigMissing.Location = New Point(12, 4)
        Me.lblPhaseConfigMissing.Name = "lblPhaseConfigMissing"
        Me.lblPhaseConfigMissing.RightToLeft = RightToLeft.Yes
        Me.lblPhaseConfigMissing.Size = New Size(134, 16)
        Me.lblPhaseConfigMissing.TabIndex = 147
        Me.lblPhaseConfigMissing.Text = "lblPhaseConfigMissing"
        Me.lblPhaseConfigMissing.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' PanelPhaseCofigOptions
        ' 
        PanelPhaseCofigOptions.Controls.Add(PanelLnToNOptions)
        PanelPhaseCofigOptions.Location = New Point(392, 0)
        PanelPhaseCofigOptions.Name = "PanelPhaseCofigOptions"
        PanelPhaseCofigOptions.Size = New Size(350, 54)
        PanelPhaseCofigOptions.TabIndex = 158
        ' 
        ' PanelLnToNOptions
        ' 
        PanelLnToNOptions.BackColor = SystemColors.Control
        PanelLnToNOptions.Controls.Add(Me.cboPhaseConfigAngle)
        PanelLnToNOptions.Controls.Add(Me.lblPhaseConfigAngle)
        PanelLnToNOptions.Dock = DockStyle.Top
        PanelLnToNOptions.Font = New Font("Arial Unicode MS", 9.75F, FontStyle.Bold)
        PanelLnToNOptions.Location = New Point(0, 0)
        PanelLnToNOptions.Name = "PanelLnToNOptions"
        PanelLnToNOptions.Size = New Size(350, 26)
        PanelLnToNOptions.TabIndex = 152
        ' 
        ' cboPhaseConfigAngle
        ' 
        Me.cboPhaseConfigAngle.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboPhaseConfigAngle.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboPhaseConfigAngle.ItemHeight = 15
        Me.cboPhaseConfigAngle.Location = New Point(139, 2)
        Me.cboPhaseConfigAngle.Name = "cboPhaseConfigAngle"
        Me.cboPhaseConfigAngle.Size = New Size(88, 23)
        Me.cboPhaseConfigAngle.TabIndex = 159
        ' 
        ' lblPhaseConfigAngle
        ' 
        Me.lblPhaseConfigAngle.AutoEllipsis = True
        Me.lblPhaseConfigAngle.Font = New Font("Arial Unicode MS", 9F)
        Me.lblPhaseConfigAngle.ImageAlign = ContentAlignment.MiddleRight
        Me.lblPhaseConfigAngle.ImeMode = ImeMode.NoControl
        Me.lblPhaseConfigAngle.Location = New Point(17, 3)
        Me.lblPhaseConfigAngle.Name = "lblPhaseConfigAngle"
        Me.lblPhaseConfigAngle.RightToLeft = RightToLeft.Yes
        Me.lblPhaseConfigAngle.Size = New Size(117, 19)
        Me.lblPhaseConfigAngle.TabIndex = 158
        Me.lblPhaseConfigAngle.Text = "Phase Angle"
        Me.lblPhaseConfigAngle.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' cboPhaseConfig
        ' 
        Me.cboPhaseConfig.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboPhaseConfig.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboPhaseConfig.ItemHeight = 15
        Me.cboPhaseConfig.Location = New Point(224, 2)
        Me.cboPhaseConfig.Name = "cboPhaseConfig"
        Me.cboPhaseConfig.Size = New Size(160, 23)
        Me.cboPhaseConfig.TabIndex = 157
        ' 
        ' lblPhaseConfiguration
        ' 
        Me.lblPhaseConfiguration.AutoEllipsis = True
        Me.lblPhaseConfiguration.AutoSize = True
        Me.lblPhaseConfiguration.Font = New Font("Arial Unicode MS", 9F)
        Me.lblPhaseConfiguration.ImageAlign = ContentAlignment.MiddleRight
        Me.lblPhaseConfiguration.ImeMode = ImeMode.NoControl
        Me.lblPhaseConfiguration.Location = New Point(12, 4)
        Me.lblPhaseConfiguration.Name = "lblPhaseConfiguration"
        Me.lblPhaseConfiguration.RightToLeft = RightToLeft.Yes
        Me.lblPhaseConfiguration.Size = New Size(120, 16)
        Me.lblPhaseConfiguration.TabIndex = 156
        Me.lblPhaseConfiguration.Text = "Phase Configuration"
        Me.lblPhaseConfiguration.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' PanelTransformers
        ' 
        PanelTransformers.Controls.Add(PanelPotentialTrans)
        PanelTransformers.Controls.Add(PanelCurrentTrans)
        PanelTransformers.Dock = DockStyle.Top
        PanelTransformers.Location = New Point(0, 110)
        PanelTransformers.Name = "PanelTransformers"
        PanelTransformers.Size = New Size(851, 27)
        PanelTransformers.TabIndex = 159
        ' 
        ' PanelPotentialTrans
        ' 
        PanelPotentialTrans.BackColor = SystemColors.Control
        PanelPotentialTrans.Controls.Add(Me.txtPotentialTrans)
        PanelPotentialTrans.Controls.Add(Me.lblPotentialTrans)
        PanelPotentialTrans.Dock = DockStyle.Left
        PanelPotentialTrans.Location = New Point(296, 0)
        PanelPotentialTrans.Name = "PanelPotentialTrans"
        PanelPotentialTrans.Size = New Size(296, 27)
        PanelPotentialTrans.TabIndex = 33
        ' 
        ' txtPotentialTrans
        ' 
        Me.txtPotentialTrans.Font = New Font("Arial Unicode MS", 8.25F)
        Me.txtPotentialTrans.Location = New Point(224, 2)
        Me.txtPotentialTrans.Name = "txtPotentialTrans"
        Me.txtPotentialTrans.Size = New Size(64, 22)
        Me.txtPotentialTrans.TabIndex = 147
        Me.txtPotentialTrans.Text = "txtPotentialTrans"
        Me.txtPotentialTrans.TextAlign = HorizontalAlignment.Center
        ' 
        ' lblPotentialTrans
        ' 
        Me.lblPotentialTrans.AutoEllipsis = True
        Me.lblPotentialTrans.AutoSize = True
        Me.lblPotentialTrans.Font = New Font("Arial Unicode MS", 9F)
        Me.lblPotentialTrans.ImageAlign = ContentAlignment.MiddleRight
        Me.lblPotentialTrans.ImeMode = ImeMode.NoControl
        Me.lblPotentialTrans.Location = New Point(11, 4)
        Me.lblPotentialTrans.Name = "lblPotentialTrans"
        Me.lblPotentialTrans.RightToLeft = RightToLeft.Yes
        Me.lblPotentialTrans.Size = New Size(160, 16)
        Me.lblPotentialTrans.TabIndex = 145
        Me.lblPotentialTrans.Text = "Potential Transformer Scale"
        Me.lblPotentialTrans.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' PanelCurrentTrans
        ' 
        PanelCurrentTrans.BackColor = SystemColors.Control
        PanelCurrentTrans.Controls.Add(Me.txtCurrentTrans)
        PanelCurrentTrans.Controls.Add(Me.lblCurrentTrans)
        PanelCurrentTrans.Dock = DockStyle.Left
        PanelCurrentTrans.Location = New Point(0, 0)
        PanelCurrentTrans.Name = "PanelCurrentTrans"
        PanelCurrentTrans.Size = New Size(296, 27)
        PanelCurrentTrans.TabIndex = 32
        ' 
        ' txtCurrentTrans
        ' 
        Me.txtCurrentTrans.Font = New Font("Arial Unicode MS", 8.25F)
        Me.txtCurrentTrans.Location = New Point(224, 2)
        Me.txtCurrentTrans.Name = "txtCurrentTrans"
        Me.txtCurrentTrans.Size = New Size(64, 22)
        Me.txtCurrentTrans.TabIndex = 145
        Me.txtCurrentTrans.Text = "txtCurrentTrans"
        Me.txtCurrentTrans.TextAlign = HorizontalAlignment.Center
        ' 
        ' lblCurrentTrans
        ' 
        Me.lblCurrentTrans.AutoEllipsis = True
        Me.lblCurrentTrans.AutoSize = True
        Me.lblCurrentTrans.Font = New Font("Arial Unicode MS", 9F)
        Me.lblCurrentTrans.ImageAlign = ContentAlignment.MiddleRight
        Me.lblCurrentTrans.ImeMode = ImeMode.NoControl
        Me.lblCurrentTrans.Location = New Point(11, 4)
        Me.lblCurrentTrans.Name = "lblCurrentTrans"
        Me.lblCurrentTrans.RightToLeft = RightToLeft.Yes
        Me.lblCurrentTrans.Size = New Size(153, 16)
        Me.lblCurrentTrans.TabIndex = 143
        Me.lblCurrentTrans.Text = "Current Transformer Scale"
        Me.lblCurrentTrans.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' pnlCaptureType
        ' 
        pnlCaptureType.Controls.Add(Me.cboxCaptureType)
        pnlCaptureType.Controls.Add(Me.lblCaptureType)
        pnlCaptureType.Dock = DockStyle.Top
        pnlCaptureType.Location = New Point(0, 84)
        pnlCaptureType.Name = "pnlCaptureType"
        pnlCaptureType.Size = New Size(851, 26)
        pnlCaptureType.TabIndex = 31
        ' 
        ' cboxCaptureType
        ' 
        Me.cboxCaptureType.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboxCaptureType.FormattingEnabled = True
        Me.cboxCaptureType.Location = New Point(224, 2)
        Me.cboxCaptureType.Name = "cboxCaptureType"
        Me.cboxCaptureType.Size = New Size(121, 21)
        Me.cboxCaptureType.TabIndex = 1
        ' 
        ' lblCaptureType
        ' 
        Me.lblCaptureType.AutoSize = True
        Me.lblCaptureType.Font = New Font("Arial Unicode MS", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Me.lblCaptureType.Location = New Point(12, 5)
        Me.lblCaptureType.Name = "lblCaptureType"
        Me.lblCaptureType.Size = New Size(82, 16)
        Me.lblCaptureType.TabIndex = 0
        Me.lblCaptureType.Text = "Capture Type"
        ' 
        ' PanelPowerSource
        ' 
        PanelPowerSource.Controls.Add(Me.cboCarrierFreq)
        PanelPowerSource.Controls.Add(Me.lblCarrierFreq)
        PanelPowerSource.Dock = DockStyle.Top
        PanelPowerSource.Location = New Point(0, 58)
        PanelPowerSource.Name = "PanelPowerSource"
        PanelPowerSource.Size = New Size(851, 26)
        PanelPowerSource.TabIndex = 31
        ' 
        ' cboCarrierFreq
        ' 
        Me.cboCarrierFreq.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboCarrierFreq.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboCarrierFreq.ItemHeight = 15
        Me.cboCarrierFreq.Location = New Point(224, 2)
        Me.cboCarrierFreq.Name = "cboCarrierFreq"
        Me.cboCarrierFreq.Size = New Size(64, 23)
        Me.cboCarrierFreq.TabIndex = 142
        ' 
        ' lblCarrierFreq
        ' 
        Me.lblCarrierFreq.AutoEllipsis = True
        Me.lblCarrierFreq.AutoSize = True
        Me.lblCarrierFreq.Font = New Font("Arial Unicode MS", 9F)
        Me.lblCarrierFreq.ImageAlign = ContentAlignment.MiddleRight
        Me.lblCarrierFreq.ImeMode = ImeMode.NoControl
        Me.lblCarrierFreq.Location = New Point(12, 4)
        Me.lblCarrierFreq.Name = "lblCarrierFreq"
        Me.lblCarrierFreq.RightToLeft = RightToLeft.Yes
        Me.lblCarrierFreq.Size = New Size(85, 16)
        Me.lblCarrierFreq.TabIndex = 141
        Me.lblCarrierFreq.Text = "Power Source"
        Me.lblCarrierFreq.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' PanelProbeSetting
        ' 
        PanelProbeSetting.BackColor = SystemColors.Control
        PanelProbeSetting.Controls.Add(Me.cboProbeSetting)
        PanelProbeSetting.Controls.Add(Me.lblProbeSetting)
        PanelProbeSetting.Dock = DockStyle.Top
        PanelProbeSetting.Location = New Point(0, 32)
        PanelProbeSetting.Name = "PanelProbeSetting"
        PanelProbeSetting.Size = New Size(851, 26)
        PanelProbeSetting.TabIndex = 33
        ' 
        ' cboProbeSetting
        ' 
        Me.cboProbeSetting.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboProbeSetting.Font = New Font("Arial Unicode MS", 8.25F)
        Me.cboProbeSetting.ItemHeight = 15
        Me.cboProbeSetting.Location = New Point(224, 2)
        Me.cboProbeSetting.Name = "cboProbeSetting"
        Me.cboProbeSetting.Size = New Size(160, 23)
        Me.cboProbeSetting.TabIndex = 146
        ' 
        ' lblProbeSetting
        ' 
        Me.lblProbeSetting.AutoEllipsis = True
        Me.lblProbeSetting.AutoSize = True
        Me.lblProbeSetting.Font = New Font("Arial Unicode MS", 9F)
        Me.lblProbeSetting.ImageAlign = ContentAlignment.MiddleRight
        Me.lblProbeSetting.ImeMode = ImeMode.NoControl
        Me.lblProbeSetting.Location = New Point(12, 3)
        Me.lblProbeSetting.Name = "lblProbeSetting"
        Me.lblProbeSetting.RightToLeft = RightToLeft.Yes
        Me.lblProbeSetting.Size = New Size(92, 16)
        Me.lblProbeSetting.TabIndex = 145
        Me.lblProbeSetting.Text = "lblProbeSetting"
        Me.lblProbeSetting.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' PanelTestingOnly
        ' 
        PanelTestingOnly.Controls.Add(Me.UsingMTapPT)
        PanelTestingOnly.Dock = DockStyle.Top
        PanelTestingOnly.Location = New Point(0, 0)
        PanelTestingOnly.Name = "PanelTestingOnly"
        PanelTestingOnly.Size = New Size(851, 32)
        PanelTestingOnly.TabIndex = 39
        PanelTestingOnly.Visible = False
        ' 
        ' UsingMTapPT
        ' 
        UsingMTapPT.AutoSize = True
        UsingMTapPT.Font = New Font("Microsoft Sans Serif", 10F, FontStyle.Italic, GraphicsUnit.Point, CByte(0))
        UsingMTapPT.ImeMode = ImeMode.NoControl
        UsingMTapPT.Location = New Point(14, 6)
        UsingMTapPT.Name = "UsingMTapPT"
        UsingMTapPT.Size = New Size(154, 21)
        UsingMTapPT.TabIndex = 171
        UsingMTapPT.Text = "Use MTAP2 Voltage"
        UsingMTapPT.UseVisualStyleBackColor = True
        ' 
        ' FormTestSelectOriginal
        ' 
        Me.AccessibleRole = AccessibleRole.Window
        ClientSize = New Size(851, 579)
        Controls.Add(PanelMain)
        Me.Name = "FormTestSelectOriginal"
        PanelMain.ResumeLayout(False)
        PanelAutoTest.ResumeLayout(False)
        PanelAutoTest.PerformLayout()
        PanelSingleTest.ResumeLayout(False)
        PanelSingleTest.PerformLayout()
        PanelInrushPreTrigger.ResumeLayout(False)
        PanelInrushPreTrigger.PerformLayout()
        PanelInRushTop.ResumeLayout(False)
        PanelInRushTop.PerformLayout()
        PanelPhaseSequence.ResumeLayout(False)
        PanelPhaseSequence.PerformLayout()
        PanelPhaseConfig.ResumeLayout(False)
        PanelPhaseConfig.PerformLayout()
        PanelPhToPhOptions.ResumeLayout(False)
        PanelPhToPhOptions.PerformLayout()
        PanelPhaseCofigOptions.ResumeLayout(False)
        PanelLnToNOptions.ResumeLayout(False)
        PanelTransformers.ResumeLayout(False)
        PanelPotentialTrans.ResumeLayout(False)
        PanelPotentialTrans.PerformLayout()
        PanelCurrentTrans.ResumeLayout(False)
        PanelCurrentTrans.PerformLayout()
        pnlCaptureType.ResumeLayout(False)
        pnlCaptureType.PerformLayout()
        PanelPowerSource.ResumeLayout(False)
        PanelPowerSource.PerformLayout()
        PanelProbeSetting.ResumeLayout(False)
        PanelProbeSetting.PerformLayout()
        PanelTestingOnly.ResumeLayout(False)
        PanelTestingOnly.PerformLayout()
        ResumeLayout(False)
    End Sub

    Public WithEvents PanelMain As Panel
    Friend WithEvents PanelPowerSource As Panel
    Friend WithEvents cboCarrierFreq As ComboBox
    Friend WithEvents lblCarrierFreq As Label
    Friend WithEvents PanelProbeSetting As Panel
    Friend WithEvents cboProbeSetting As ComboBox
    Friend WithEvents lblProbeSetting As Label
    Friend WithEvents PanelTestingOnly As Panel
    Public WithEvents UsingMTapPT As CheckBox
    Friend WithEvents pnlCaptureType As Panel
    Friend WithEvents cboxCaptureType As ComboBox
    Friend WithEvents lblCaptureType As Label
    Friend WithEvents PanelAutoTest As Panel
    Friend WithEvents cboAuto_5 As ComboBox
    Friend WithEvents cboAuto_4 As ComboBox
    Friend WithEvents cboAuto_3 As ComboBox
    Friend WithEvents cboAuto_2 As ComboBox
    Friend WithEvents cboAuto_1 As ComboBox
    Friend WithEvents cboAuto_0 As ComboBox
    Friend WithEvents lblStartsWithAuto As Label
    Friend WithEvents PanelSingleTest As Panel
    Friend WithEvents lblStartsWithSingle As Label
    Friend WithEvents cboSingle_0 As ComboBox
    Friend WithEvents PanelInrushPreTrigger As Panel
    Friend WithEvents rtfTriggerLevel As RichTextBox
    Friend WithEvents cboTriggerFactor As ComboBox
    Friend WithEvents lblTriggerFactor As Label
    Friend WithEvents PanelInRushTop As Panel
    Friend WithEvents cboTriggerLength As ComboBox
    Friend WithEvents lblTriggerLength As Label
    Friend WithEvents cboCaptureLength As ComboBox
    Friend WithEvents lblCaptureLength As Label
    Friend WithEvents cboChannel As ComboBox
    Friend WithEvents lblChannel As Label
    Friend WithEvents cboTriggerType As ComboBox
    Friend WithEvents lblTriggerType As Label
    Friend WithEvents PanelPhaseSequence As Panel
    Friend WithEvents cboPhaseDirection As ComboBox
    Friend WithEvents lblPhaseSeqDirection As Label
    Friend WithEvents PanelPhaseConfig As Panel
    Friend WithEvents PanelPhToPhOptions As Panel
    Friend WithEvents cboPhaseConfigMissing As ComboBox
    Friend WithEvents lblPhaseConfigMissing As Label
    Friend WithEvents PanelPhaseCofigOptions As Panel
    Friend WithEvents PanelLnToNOptions As Panel
    Friend WithEvents cboPhaseConfigAngle As ComboBox
    Friend WithEvents lblPhaseConfigAngle As Label
    Friend WithEvents cboPhaseConfig As ComboBox
    Friend WithEvents lblPhaseConfiguration As Label
    Friend WithEvents PanelTransformers As Panel
    Friend WithEvents txtPotentialTrans As TextBox
    Friend WithEvents lblPotentialTrans As Label
    Friend WithEvents PanelCurrentTrans As Panel
    Friend WithEvents txtCurrentTrans As TextBox
    Friend WithEvents lblCurrentTrans As Label
    Friend WithEvents PanelPotentialTrans As Panel
End Class
