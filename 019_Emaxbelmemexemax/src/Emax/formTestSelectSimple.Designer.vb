Imports Emax.belmemex.emax
Namespace Global.Emax
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTestSelectSimple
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
        Me.PanelMain = New System.Windows.Forms.Panel()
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
        Me.PanelPhaseSequence = New System.Windows.Forms.Panel()
        Me.cboPhaseDirection = New System.Windows.Forms.ComboBox()
        Me.lblPhaseSeqDirection = New System.Windows.Forms.Label()
        Me.PanelPhaseConfig = New System.Windows.Forms.Panel()
        Me.PanelPhaseCofigOptions = New System.Windows.Forms.Panel()
        Me.PanelPhToPhOptions = New System.Windows.Forms.Panel()
        Me.cboPhaseConfigMissing = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfigMissing = New System.Windows.Forms.Label()
        Me.PanelLnToNOptions = New System.Windows.Forms.Panel()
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
        Me.PanelPowerSource = New System.Windows.Forms.Panel()
        Me.cboCarrierFreq = New System.Windows.Forms.ComboBox()
        Me.lblCarrierFreq = New System.Windows.Forms.Label()
        Me.PanelProbeSetting = New System.Windows.Forms.Panel()
        Me.cboProbeSetting = New System.Windows.Forms.ComboBox()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelTestingOnly = New System.Windows.Forms.Panel()
        Me.DeltaConnection = New System.Windows.Forms.RadioButton()
        Me.crbWyeConnection = New System.Windows.Forms.RadioButton()
        Me.FrequencyLabel = New System.Windows.Forms.Label()
        Me.cnudFrequency = New System.Windows.Forms.NumericUpDown()
        Me.cboxVariable = New System.Windows.Forms.CheckBox()
        Me.PanelMain.SuspendLayout()
        Me.PanelAutoTest.SuspendLayout()
        Me.PanelSingleTest.SuspendLayout()
        Me.PanelInrushPreTrigger.SuspendLayout()
        Me.PanelInRushTop.SuspendLayout()
        Me.PanelPhaseSequence.SuspendLayout()
        Me.PanelPhaseConfig.SuspendLayout()
        Me.PanelPhaseCofigOptions.SuspendLayout()
        Me.PanelPhToPhOptions.SuspendLayout()
        Me.PanelLnToNOptions.SuspendLayout()
        Me.PanelTransformers.SuspendLayout()
        Me.PanelPotentialTrans.SuspendLayout()
        Me.PanelCurrentTrans.SuspendLayout()
        Me.PanelPowerSource.SuspendLayout()
        Me.PanelProbeSetting.SuspendLayout()
        Me.PanelTestingOnly.SuspendLayout()
        CType(Me.cnudFrequency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelMain
        '
        Me.PanelMain.BackColor = System.Drawing.SystemColors.Control
        Me.PanelMain.Controls.Add(Me.PanelAutoTest)
        Me.PanelMain.Controls.Add(Me.PanelSingleTest)
        Me.PanelMain.Controls.Add(Me.PanelInrushPreTrigger)
        Me.PanelMain.Controls.Add(Me.PanelInRushTop)
        Me.PanelMain.Controls.Add(Me.PanelPhaseSequence)
        Me.PanelMain.Controls.Add(Me.PanelPhaseConfig)
        Me.PanelMain.Controls.Add(Me.PanelTransformers)
        Me.PanelMain.Controls.Add(Me.PanelPowerSource)
        Me.PanelMain.Controls.Add(Me.PanelProbeSetting)
        Me.PanelMain.Controls.Add(Me.PanelTestingOnly)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Location = New System.Drawing.Point(0, 0)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(1008, 671)
        Me.PanelMain.TabIndex = 1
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
        Me.PanelAutoTest.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAutoTest.Location = New System.Drawing.Point(0, 322)
        Me.PanelAutoTest.Name = "PanelAutoTest"
        Me.PanelAutoTest.Size = New System.Drawing.Size(1008, 88)
        Me.PanelAutoTest.TabIndex = 38
        '
        'cboAuto_5
        '
        Me.cboAuto_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_5.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboAuto_5.ItemHeight = 15
        Me.cboAuto_5.Location = New System.Drawing.Point(392, 58)
        Me.cboAuto_5.Name = "cboAuto_5"
        Me.cboAuto_5.Size = New System.Drawing.Size(176, 23)
        Me.cboAuto_5.TabIndex = 153
        '
        'cboAuto_4
        '
        Me.cboAuto_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_4.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboAuto_4.ItemHeight = 15
        Me.cboAuto_4.Location = New System.Drawing.Point(208, 58)
        Me.cboAuto_4.Name = "cboAuto_4"
        Me.cboAuto_4.Size = New System.Drawing.Size(176, 23)
        Me.cboAuto_4.TabIndex = 152
        '
        'cboAuto_3
        '
        Me.cboAuto_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_3.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboAuto_3.ItemHeight = 15
        Me.cboAuto_3.Location = New System.Drawing.Point(24, 58)
        Me.cboAuto_3.Name = "cboAuto_3"
        Me.cboAuto_3.Size = New System.Drawing.Size(176, 23)
        Me.cboAuto_3.TabIndex = 151
        '
        'cboAuto_2
        '
        Me.cboAuto_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_2.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboAuto_2.ItemHeight = 15
        Me.cboAuto_2.Location = New System.Drawing.Point(392, 26)
        Me.cboAuto_2.Name = "cboAuto_2"
        Me.cboAuto_2.Size = New System.Drawing.Size(176, 23)
        Me.cboAuto_2.TabIndex = 150
        '
        'cboAuto_1
        '
        Me.cboAuto_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_1.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboAuto_1.ItemHeight = 15
        Me.cboAuto_1.Location = New System.Drawing.Point(208, 26)
        Me.cboAuto_1.Name = "cboAuto_1"
        Me.cboAuto_1.Size = New System.Drawing.Size(176, 23)
        Me.cboAuto_1.TabIndex = 149
        '
        'cboAuto_0
        '
        Me.cboAuto_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_0.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboAuto_0.ItemHeight = 15
        Me.cboAuto_0.Location = New System.Drawing.Point(24, 26)
        Me.cboAuto_0.Name = "cboAuto_0"
        Me.cboAuto_0.Size = New System.Drawing.Size(176, 23)
        Me.cboAuto_0.TabIndex = 148
        '
        'lblStartsWithAuto
        '
        Me.lblStartsWithAuto.AutoSize = True
        Me.lblStartsWithAuto.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblStartsWithAuto.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblStartsWithAuto.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStartsWithAuto.Location = New System.Drawing.Point(12, 4)
        Me.lblStartsWithAuto.Name = "lblStartsWithAuto"
        Me.lblStartsWithAuto.Size = New System.Drawing.Size(66, 16)
        Me.lblStartsWithAuto.TabIndex = 147
        Me.lblStartsWithAuto.Text = "Starts With"
        Me.lblStartsWithAuto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelSingleTest
        '
        Me.PanelSingleTest.Controls.Add(Me.lblStartsWithSingle)
        Me.PanelSingleTest.Controls.Add(Me.cboSingle_0)
        Me.PanelSingleTest.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSingleTest.Location = New System.Drawing.Point(0, 296)
        Me.PanelSingleTest.Name = "PanelSingleTest"
        Me.PanelSingleTest.Size = New System.Drawing.Size(1008, 26)
        Me.PanelSingleTest.TabIndex = 37
        '
        'lblStartsWithSingle
        '
        Me.lblStartsWithSingle.AutoEllipsis = True
        Me.lblStartsWithSingle.AutoSize = True
        Me.lblStartsWithSingle.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblStartsWithSingle.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblStartsWithSingle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStartsWithSingle.Location = New System.Drawing.Point(12, 3)
        Me.lblStartsWithSingle.Name = "lblStartsWithSingle"
        Me.lblStartsWithSingle.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblStartsWithSingle.Size = New System.Drawing.Size(66, 16)
        Me.lblStartsWithSingle.TabIndex = 149
        Me.lblStartsWithSingle.Text = "Starts With"
        Me.lblStartsWithSingle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSingle_0
        '
        Me.cboSingle_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSingle_0.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboSingle_0.ItemHeight = 15
        Me.cboSingle_0.Location = New System.Drawing.Point(224, 1)
        Me.cboSingle_0.Name = "cboSingle_0"
        Me.cboSingle_0.Size = New System.Drawing.Size(160, 23)
        Me.cboSingle_0.TabIndex = 148
        '
        'PanelInrushPreTrigger
        '
        Me.PanelInrushPreTrigger.Controls.Add(Me.rtfTriggerLevel)
        Me.PanelInrushPreTrigger.Controls.Add(Me.cboTriggerFactor)
        Me.PanelInrushPreTrigger.Controls.Add(Me.lblTriggerFactor)
        Me.PanelInrushPreTrigger.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelInrushPreTrigger.Location = New System.Drawing.Point(0, 270)
        Me.PanelInrushPreTrigger.Name = "PanelInrushPreTrigger"
        Me.PanelInrushPreTrigger.Size = New System.Drawing.Size(1008, 26)
        Me.PanelInrushPreTrigger.TabIndex = 150
        '
        'rtfTriggerLevel
        '
        Me.rtfTriggerLevel.BackColor = System.Drawing.SystemColors.Control
        Me.rtfTriggerLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfTriggerLevel.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.rtfTriggerLevel.Location = New System.Drawing.Point(299, 4)
        Me.rtfTriggerLevel.Multiline = False
        Me.rtfTriggerLevel.Name = "rtfTriggerLevel"
        Me.rtfTriggerLevel.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtfTriggerLevel.Size = New System.Drawing.Size(304, 16)
        Me.rtfTriggerLevel.TabIndex = 155
        Me.rtfTriggerLevel.Text = "rtfTriggerLevel"
        '
        'cboTriggerFactor
        '
        Me.cboTriggerFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTriggerFactor.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboTriggerFactor.ItemHeight = 15
        Me.cboTriggerFactor.Location = New System.Drawing.Point(224, 1)
        Me.cboTriggerFactor.Name = "cboTriggerFactor"
        Me.cboTriggerFactor.Size = New System.Drawing.Size(64, 23)
        Me.cboTriggerFactor.TabIndex = 152
        '
        'lblTriggerFactor
        '
        Me.lblTriggerFactor.AutoEllipsis = True
        Me.lblTriggerFactor.AutoSize = True
        Me.lblTriggerFactor.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblTriggerFactor.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTriggerFactor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTriggerFactor.Location = New System.Drawing.Point(41, 4)
        Me.lblTriggerFactor.Name = "lblTriggerFactor"
        Me.lblTriggerFactor.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblTriggerFactor.Size = New System.Drawing.Size(84, 16)
        Me.lblTriggerFactor.TabIndex = 151
        Me.lblTriggerFactor.Text = "Trigger Factor"
        Me.lblTriggerFactor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.PanelInRushTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelInRushTop.Location = New System.Drawing.Point(0, 156)
        Me.PanelInRushTop.Name = "PanelInRushTop"
        Me.PanelInRushTop.Size = New System.Drawing.Size(1008, 114)
        Me.PanelInRushTop.TabIndex = 149
        '
        'cboTriggerLength
        '
        Me.cboTriggerLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTriggerLength.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboTriggerLength.ItemHeight = 15
        Me.cboTriggerLength.Location = New System.Drawing.Point(224, 88)
        Me.cboTriggerLength.Name = "cboTriggerLength"
        Me.cboTriggerLength.Size = New System.Drawing.Size(64, 23)
        Me.cboTriggerLength.TabIndex = 152
        '
        'lblTriggerLength
        '
        Me.lblTriggerLength.AutoEllipsis = True
        Me.lblTriggerLength.AutoSize = True
        Me.lblTriggerLength.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblTriggerLength.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTriggerLength.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTriggerLength.Location = New System.Drawing.Point(41, 90)
        Me.lblTriggerLength.Name = "lblTriggerLength"
        Me.lblTriggerLength.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblTriggerLength.Size = New System.Drawing.Size(111, 16)
        Me.lblTriggerLength.TabIndex = 151
        Me.lblTriggerLength.Text = "Pre-Trigger Length"
        Me.lblTriggerLength.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCaptureLength
        '
        Me.cboCaptureLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCaptureLength.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboCaptureLength.ItemHeight = 15
        Me.cboCaptureLength.Location = New System.Drawing.Point(224, 59)
        Me.cboCaptureLength.Name = "cboCaptureLength"
        Me.cboCaptureLength.Size = New System.Drawing.Size(64, 23)
        Me.cboCaptureLength.TabIndex = 150
        '
        'lblCaptureLength
        '
        Me.lblCaptureLength.AutoEllipsis = True
        Me.lblCaptureLength.AutoSize = True
        Me.lblCaptureLength.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblCaptureLength.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCaptureLength.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCaptureLength.Location = New System.Drawing.Point(41, 61)
        Me.lblCaptureLength.Name = "lblCaptureLength"
        Me.lblCaptureLength.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCaptureLength.Size = New System.Drawing.Size(93, 16)
        Me.lblCaptureLength.TabIndex = 149
        Me.lblCaptureLength.Text = "Capture Length"
        Me.lblCaptureLength.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboChannel
        '
        Me.cboChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboChannel.ItemHeight = 15
        Me.cboChannel.Location = New System.Drawing.Point(224, 30)
        Me.cboChannel.Name = "cboChannel"
        Me.cboChannel.Size = New System.Drawing.Size(64, 23)
        Me.cboChannel.TabIndex = 148
        '
        'lblChannel
        '
        Me.lblChannel.AutoEllipsis = True
        Me.lblChannel.AutoSize = True
        Me.lblChannel.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblChannel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblChannel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblChannel.Location = New System.Drawing.Point(41, 32)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblChannel.Size = New System.Drawing.Size(55, 16)
        Me.lblChannel.TabIndex = 147
        Me.lblChannel.Text = "Channel"
        Me.lblChannel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboTriggerType
        '
        Me.cboTriggerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTriggerType.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboTriggerType.ItemHeight = 15
        Me.cboTriggerType.Location = New System.Drawing.Point(224, 2)
        Me.cboTriggerType.Name = "cboTriggerType"
        Me.cboTriggerType.Size = New System.Drawing.Size(160, 23)
        Me.cboTriggerType.TabIndex = 146
        '
        'lblTriggerType
        '
        Me.lblTriggerType.AutoEllipsis = True
        Me.lblTriggerType.AutoSize = True
        Me.lblTriggerType.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblTriggerType.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTriggerType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTriggerType.Location = New System.Drawing.Point(41, 4)
        Me.lblTriggerType.Name = "lblTriggerType"
        Me.lblTriggerType.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblTriggerType.Size = New System.Drawing.Size(77, 16)
        Me.lblTriggerType.TabIndex = 145
        Me.lblTriggerType.Text = "Trigger Type"
        Me.lblTriggerType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelPhaseSequence
        '
        Me.PanelPhaseSequence.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPhaseSequence.Controls.Add(Me.cboPhaseDirection)
        Me.PanelPhaseSequence.Controls.Add(Me.lblPhaseSeqDirection)
        Me.PanelPhaseSequence.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPhaseSequence.Location = New System.Drawing.Point(0, 130)
        Me.PanelPhaseSequence.Name = "PanelPhaseSequence"
        Me.PanelPhaseSequence.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelPhaseSequence.Size = New System.Drawing.Size(1008, 26)
        Me.PanelPhaseSequence.TabIndex = 151
        '
        'cboPhaseDirection
        '
        Me.cboPhaseDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhaseDirection.Location = New System.Drawing.Point(224, 3)
        Me.cboPhaseDirection.Name = "cboPhaseDirection"
        Me.cboPhaseDirection.Size = New System.Drawing.Size(160, 21)
        Me.cboPhaseDirection.TabIndex = 152
        '
        'lblPhaseSeqDirection
        '
        Me.lblPhaseSeqDirection.AutoEllipsis = True
        Me.lblPhaseSeqDirection.AutoSize = True
        Me.lblPhaseSeqDirection.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblPhaseSeqDirection.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPhaseSeqDirection.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPhaseSeqDirection.Location = New System.Drawing.Point(12, 4)
        Me.lblPhaseSeqDirection.Name = "lblPhaseSeqDirection"
        Me.lblPhaseSeqDirection.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPhaseSeqDirection.Size = New System.Drawing.Size(154, 16)
        Me.lblPhaseSeqDirection.TabIndex = 151
        Me.lblPhaseSeqDirection.Text = "Phase Sequence Direction"
        Me.lblPhaseSeqDirection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelPhaseConfig
        '
        Me.PanelPhaseConfig.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPhaseConfig.Controls.Add(Me.PanelPhaseCofigOptions)
        Me.PanelPhaseConfig.Controls.Add(Me.cboPhaseConfig)
        Me.PanelPhaseConfig.Controls.Add(Me.lblPhaseConfiguration)
        Me.PanelPhaseConfig.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPhaseConfig.Location = New System.Drawing.Point(0, 104)
        Me.PanelPhaseConfig.Name = "PanelPhaseConfig"
        Me.PanelPhaseConfig.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelPhaseConfig.Size = New System.Drawing.Size(1008, 26)
        Me.PanelPhaseConfig.TabIndex = 34
        '
        'PanelPhaseCofigOptions
        '
        Me.PanelPhaseCofigOptions.Controls.Add(Me.PanelPhToPhOptions)
        Me.PanelPhaseCofigOptions.Controls.Add(Me.PanelLnToNOptions)
        Me.PanelPhaseCofigOptions.Location = New System.Drawing.Point(392, 0)
        Me.PanelPhaseCofigOptions.Name = "PanelPhaseCofigOptions"
        Me.PanelPhaseCofigOptions.Size = New System.Drawing.Size(287, 27)
        Me.PanelPhaseCofigOptions.TabIndex = 158
        '
        'PanelPhToPhOptions
        '
        Me.PanelPhToPhOptions.Controls.Add(Me.cboPhaseConfigMissing)
        Me.PanelPhToPhOptions.Controls.Add(Me.lblPhaseConfigMissing)
        Me.PanelPhToPhOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPhToPhOptions.Location = New System.Drawing.Point(0, 26)
        Me.PanelPhToPhOptions.Name = "PanelPhToPhOptions"
        Me.PanelPhToPhOptions.Size = New System.Drawing.Size(287, 24)
        Me.PanelPhToPhOptions.TabIndex = 153
        '
        'cboPhaseConfigMissing
        '
        Me.cboPhaseConfigMissing.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboPhaseConfigMissing.ItemHeight = 15
        Me.cboPhaseConfigMissing.Location = New System.Drawing.Point(120, 2)
        Me.cboPhaseConfigMissing.Name = "cboPhaseConfigMissing"
        Me.cboPhaseConfigMissing.Size = New System.Drawing.Size(88, 23)
        Me.cboPhaseConfigMissing.TabIndex = 148
        Me.cboPhaseConfigMissing.Text = "cboMissing"
        '
        'lblPhaseConfigMissing
        '
        Me.lblPhaseConfigMissing.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblPhaseConfigMissing.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPhaseConfigMissing.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPhaseConfigMissing.Location = New System.Drawing.Point(8, 6)
        Me.lblPhaseConfigMissing.Name = "lblPhaseConfigMissing"
        Me.lblPhaseConfigMissing.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPhaseConfigMissing.Size = New System.Drawing.Size(104, 16)
        Me.lblPhaseConfigMissing.TabIndex = 147
        Me.lblPhaseConfigMissing.Text = "lblPhaseConfigMissing"
        Me.lblPhaseConfigMissing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelLnToNOptions
        '
        Me.PanelLnToNOptions.BackColor = System.Drawing.SystemColors.Control
        Me.PanelLnToNOptions.Controls.Add(Me.cboPhaseConfigAngle)
        Me.PanelLnToNOptions.Controls.Add(Me.lblPhaseConfigAngle)
        Me.PanelLnToNOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelLnToNOptions.Font = New System.Drawing.Font("Arial Unicode MS", 9.75!, System.Drawing.FontStyle.Bold)
        Me.PanelLnToNOptions.Location = New System.Drawing.Point(0, 0)
        Me.PanelLnToNOptions.Name = "PanelLnToNOptions"
        Me.PanelLnToNOptions.Size = New System.Drawing.Size(287, 26)
        Me.PanelLnToNOptions.TabIndex = 152
        '
        'cboPhaseConfigAngle
        '
        Me.cboPhaseConfigAngle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhaseConfigAngle.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboPhaseConfigAngle.ItemHeight = 15
        Me.cboPhaseConfigAngle.Location = New System.Drawing.Point(126, 2)
        Me.cboPhaseConfigAngle.Name = "cboPhaseConfigAngle"
        Me.cboPhaseConfigAngle.Size = New System.Drawing.Size(85, 23)
        Me.cboPhaseConfigAngle.TabIndex = 159
        '
        'lblPhaseConfigAngle
        '
        Me.lblPhaseConfigAngle.AutoEllipsis = True
        Me.lblPhaseConfigAngle.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblPhaseConfigAngle.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPhaseConfigAngle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPhaseConfigAngle.Location = New System.Drawing.Point(3, 4)
        Me.lblPhaseConfigAngle.Name = "lblPhaseConfigAngle"
        Me.lblPhaseConfigAngle.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPhaseConfigAngle.Size = New System.Drawing.Size(117, 19)
        Me.lblPhaseConfigAngle.TabIndex = 158
        Me.lblPhaseConfigAngle.Text = "Phase Angle"
        Me.lblPhaseConfigAngle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboPhaseConfig
        '
        Me.cboPhaseConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhaseConfig.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboPhaseConfig.ItemHeight = 15
        Me.cboPhaseConfig.Location = New System.Drawing.Point(224, 2)
        Me.cboPhaseConfig.Name = "cboPhaseConfig"
        Me.cboPhaseConfig.Size = New System.Drawing.Size(160, 23)
        Me.cboPhaseConfig.TabIndex = 157
        '
        'lblPhaseConfiguration
        '
        Me.lblPhaseConfiguration.AutoEllipsis = True
        Me.lblPhaseConfiguration.AutoSize = True
        Me.lblPhaseConfiguration.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblPhaseConfiguration.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPhaseConfiguration.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPhaseConfiguration.Location = New System.Drawing.Point(12, 4)
        Me.lblPhaseConfiguration.Name = "lblPhaseConfiguration"
        Me.lblPhaseConfiguration.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPhaseConfiguration.Size = New System.Drawing.Size(120, 16)
        Me.lblPhaseConfiguration.TabIndex = 156
        Me.lblPhaseConfiguration.Text = "Phase Configuration"
        Me.lblPhaseConfiguration.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelTransformers
        '
        Me.PanelTransformers.Controls.Add(Me.PanelPotentialTrans)
        Me.PanelTransformers.Controls.Add(Me.PanelCurrentTrans)
        Me.PanelTransformers.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTransformers.Location = New System.Drawing.Point(0, 78)
        Me.PanelTransformers.Name = "PanelTransformers"
        Me.PanelTransformers.Size = New System.Drawing.Size(1008, 26)
        Me.PanelTransformers.TabIndex = 152
        '
        'PanelPotentialTrans
        '
        Me.PanelPotentialTrans.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPotentialTrans.Controls.Add(Me.txtPotentialTrans)
        Me.PanelPotentialTrans.Controls.Add(Me.lblPotentialTrans)
        Me.PanelPotentialTrans.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPotentialTrans.Location = New System.Drawing.Point(293, 0)
        Me.PanelPotentialTrans.Name = "PanelPotentialTrans"
        Me.PanelPotentialTrans.Size = New System.Drawing.Size(715, 26)
        Me.PanelPotentialTrans.TabIndex = 33
        '
        'txtPotentialTrans
        '
        Me.txtPotentialTrans.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.txtPotentialTrans.Location = New System.Drawing.Point(226, 2)
        Me.txtPotentialTrans.Name = "txtPotentialTrans"
        Me.txtPotentialTrans.Size = New System.Drawing.Size(84, 22)
        Me.txtPotentialTrans.TabIndex = 147
        Me.txtPotentialTrans.Text = "txtPotentialTrans"
        Me.txtPotentialTrans.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPotentialTrans
        '
        Me.lblPotentialTrans.AutoEllipsis = True
        Me.lblPotentialTrans.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblPotentialTrans.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPotentialTrans.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPotentialTrans.Location = New System.Drawing.Point(0, 4)
        Me.lblPotentialTrans.Name = "lblPotentialTrans"
        Me.lblPotentialTrans.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPotentialTrans.Size = New System.Drawing.Size(223, 21)
        Me.lblPotentialTrans.TabIndex = 145
        Me.lblPotentialTrans.Text = "Potential Transformer Scale"
        Me.lblPotentialTrans.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelCurrentTrans
        '
        Me.PanelCurrentTrans.BackColor = System.Drawing.SystemColors.Control
        Me.PanelCurrentTrans.Controls.Add(Me.txtCurrentTrans)
        Me.PanelCurrentTrans.Controls.Add(Me.lblCurrentTrans)
        Me.PanelCurrentTrans.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelCurrentTrans.Location = New System.Drawing.Point(0, 0)
        Me.PanelCurrentTrans.Name = "PanelCurrentTrans"
        Me.PanelCurrentTrans.Size = New System.Drawing.Size(293, 26)
        Me.PanelCurrentTrans.TabIndex = 32
        '
        'txtCurrentTrans
        '
        Me.txtCurrentTrans.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.txtCurrentTrans.Location = New System.Drawing.Point(224, 2)
        Me.txtCurrentTrans.Name = "txtCurrentTrans"
        Me.txtCurrentTrans.Size = New System.Drawing.Size(64, 22)
        Me.txtCurrentTrans.TabIndex = 145
        Me.txtCurrentTrans.Text = "txtCurrentTrans"
        Me.txtCurrentTrans.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCurrentTrans
        '
        Me.lblCurrentTrans.AutoEllipsis = True
        Me.lblCurrentTrans.AutoSize = True
        Me.lblCurrentTrans.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblCurrentTrans.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCurrentTrans.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCurrentTrans.Location = New System.Drawing.Point(11, 4)
        Me.lblCurrentTrans.Name = "lblCurrentTrans"
        Me.lblCurrentTrans.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCurrentTrans.Size = New System.Drawing.Size(153, 16)
        Me.lblCurrentTrans.TabIndex = 143
        Me.lblCurrentTrans.Text = "Current Transformer Scale"
        Me.lblCurrentTrans.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelPowerSource
        '
        Me.PanelPowerSource.Controls.Add(Me.cboCarrierFreq)
        Me.PanelPowerSource.Controls.Add(Me.lblCarrierFreq)
        Me.PanelPowerSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPowerSource.Location = New System.Drawing.Point(0, 52)
        Me.PanelPowerSource.Name = "PanelPowerSource"
        Me.PanelPowerSource.Size = New System.Drawing.Size(1008, 26)
        Me.PanelPowerSource.TabIndex = 30
        '
        'cboCarrierFreq
        '
        Me.cboCarrierFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCarrierFreq.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboCarrierFreq.ItemHeight = 15
        Me.cboCarrierFreq.Location = New System.Drawing.Point(224, 2)
        Me.cboCarrierFreq.Name = "cboCarrierFreq"
        Me.cboCarrierFreq.Size = New System.Drawing.Size(64, 23)
        Me.cboCarrierFreq.TabIndex = 142
        '
        'lblCarrierFreq
        '
        Me.lblCarrierFreq.AutoEllipsis = True
        Me.lblCarrierFreq.AutoSize = True
        Me.lblCarrierFreq.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblCarrierFreq.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCarrierFreq.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCarrierFreq.Location = New System.Drawing.Point(12, 4)
        Me.lblCarrierFreq.Name = "lblCarrierFreq"
        Me.lblCarrierFreq.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCarrierFreq.Size = New System.Drawing.Size(85, 16)
        Me.lblCarrierFreq.TabIndex = 141
        Me.lblCarrierFreq.Text = "Power Source"
        Me.lblCarrierFreq.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelProbeSetting
        '
        Me.PanelProbeSetting.BackColor = System.Drawing.SystemColors.Control
        Me.PanelProbeSetting.Controls.Add(Me.cboProbeSetting)
        Me.PanelProbeSetting.Controls.Add(Me.lblProbeSetting)
        Me.PanelProbeSetting.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelProbeSetting.Location = New System.Drawing.Point(0, 26)
        Me.PanelProbeSetting.Name = "PanelProbeSetting"
        Me.PanelProbeSetting.Size = New System.Drawing.Size(1008, 26)
        Me.PanelProbeSetting.TabIndex = 33
        '
        'cboProbeSetting
        '
        Me.cboProbeSetting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProbeSetting.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!)
        Me.cboProbeSetting.ItemHeight = 15
        Me.cboProbeSetting.Location = New System.Drawing.Point(224, 2)
        Me.cboProbeSetting.Name = "cboProbeSetting"
        Me.cboProbeSetting.Size = New System.Drawing.Size(160, 23)
        Me.cboProbeSetting.TabIndex = 146
        '
        'lblProbeSetting
        '
        Me.lblProbeSetting.AutoEllipsis = True
        Me.lblProbeSetting.AutoSize = True
        Me.lblProbeSetting.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!)
        Me.lblProbeSetting.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProbeSetting.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProbeSetting.Location = New System.Drawing.Point(12, 3)
        Me.lblProbeSetting.Name = "lblProbeSetting"
        Me.lblProbeSetting.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblProbeSetting.Size = New System.Drawing.Size(92, 16)
        Me.lblProbeSetting.TabIndex = 145
        Me.lblProbeSetting.Text = "lblProbeSetting"
        Me.lblProbeSetting.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelTestingOnly
        '
        Me.PanelTestingOnly.Controls.Add(Me.DeltaConnection)
        Me.PanelTestingOnly.Controls.Add(Me.crbWyeConnection)
        Me.PanelTestingOnly.Controls.Add(Me.FrequencyLabel)
        Me.PanelTestingOnly.Controls.Add(Me.cnudFrequency)
        Me.PanelTestingOnly.Controls.Add(Me.cboxVariable)
        Me.PanelTestingOnly.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTestingOnly.Location = New System.Drawing.Point(0, 0)
        Me.PanelTestingOnly.Name = "PanelTestingOnly"
        Me.PanelTestingOnly.Size = New System.Drawing.Size(1008, 26)
        Me.PanelTestingOnly.TabIndex = 39
        Me.PanelTestingOnly.Visible = False
        '
        'DeltaConnection
        '
        Me.DeltaConnection.AutoSize = True
        Me.DeltaConnection.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DeltaConnection.Location = New System.Drawing.Point(409, 4)
        Me.DeltaConnection.Name = "DeltaConnection"
        Me.DeltaConnection.Size = New System.Drawing.Size(107, 17)
        Me.DeltaConnection.TabIndex = 151
        Me.DeltaConnection.TabStop = True
        Me.DeltaConnection.Text = "Delta Connection"
        Me.DeltaConnection.UseVisualStyleBackColor = True
        '
        'crbWyeConnection
        '
        Me.crbWyeConnection.AutoSize = True
        Me.crbWyeConnection.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.crbWyeConnection.Location = New System.Drawing.Point(299, 5)
        Me.crbWyeConnection.Name = "crbWyeConnection"
        Me.crbWyeConnection.Size = New System.Drawing.Size(104, 17)
        Me.crbWyeConnection.TabIndex = 150
        Me.crbWyeConnection.TabStop = True
        Me.crbWyeConnection.Text = "Wye Connection"
        Me.crbWyeConnection.UseVisualStyleBackColor = True
        '
        'FrequencyLabel
        '
        Me.FrequencyLabel.AutoSize = True
        Me.FrequencyLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.FrequencyLabel.Location = New System.Drawing.Point(236, 7)
        Me.FrequencyLabel.Name = "FrequencyLabel"
        Me.FrequencyLabel.Size = New System.Drawing.Size(57, 13)
        Me.FrequencyLabel.TabIndex = 148
        Me.FrequencyLabel.Text = "Frequency"
        '
        'cnudFrequency
        '
        Me.cnudFrequency.DecimalPlaces = 1
        Me.cnudFrequency.Location = New System.Drawing.Point(176, 4)
        Me.cnudFrequency.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.cnudFrequency.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.cnudFrequency.Name = "cnudFrequency"
        Me.cnudFrequency.Size = New System.Drawing.Size(54, 20)
        Me.cnudFrequency.TabIndex = 147
        Me.cnudFrequency.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cboxVariable
        '
        Me.cboxVariable.AutoSize = True
        Me.cboxVariable.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cboxVariable.Location = New System.Drawing.Point(109, 6)
        Me.cboxVariable.Name = "cboxVariable"
        Me.cboxVariable.Size = New System.Drawing.Size(64, 17)
        Me.cboxVariable.TabIndex = 146
        Me.cboxVariable.Text = "Variable"
        Me.cboxVariable.UseVisualStyleBackColor = True
        '
        'FormTestSelectSimple
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 671)
        Me.Controls.Add(Me.PanelMain)
        Me.Name = "FormTestSelectSimple"
        Me.Text = "FormTestSelectSimple"
        Me.PanelMain.ResumeLayout(False)
        Me.PanelAutoTest.ResumeLayout(False)
        Me.PanelAutoTest.PerformLayout()
        Me.PanelSingleTest.ResumeLayout(False)
        Me.PanelSingleTest.PerformLayout()
        Me.PanelInrushPreTrigger.ResumeLayout(False)
        Me.PanelInrushPreTrigger.PerformLayout()
        Me.PanelInRushTop.ResumeLayout(False)
        Me.PanelInRushTop.PerformLayout()
        Me.PanelPhaseSequence.ResumeLayout(False)
        Me.PanelPhaseSequence.PerformLayout()
        Me.PanelPhaseConfig.ResumeLayout(False)
        Me.PanelPhaseConfig.PerformLayout()
        Me.PanelPhaseCofigOptions.ResumeLayout(False)
        Me.PanelPhToPhOptions.ResumeLayout(False)
        Me.PanelLnToNOptions.ResumeLayout(False)
        Me.PanelTransformers.ResumeLayout(False)
        Me.PanelPotentialTrans.ResumeLayout(False)
        Me.PanelPotentialTrans.PerformLayout()
        Me.PanelCurrentTrans.ResumeLayout(False)
        Me.PanelCurrentTrans.PerformLayout()
        Me.PanelPowerSource.ResumeLayout(False)
        Me.PanelPowerSource.PerformLayout()
        Me.PanelProbeSetting.ResumeLayout(False)
        Me.PanelProbeSetting.PerformLayout()
        Me.PanelTestingOnly.ResumeLayout(False)
        Me.PanelTestingOnly.PerformLayout()
        CType(Me.cnudFrequency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PanelMain As Panel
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
    Friend WithEvents PanelPhaseCofigOptions As Panel
    Friend WithEvents PanelPhToPhOptions As Panel
    Friend WithEvents cboPhaseConfigMissing As ComboBox
    Friend WithEvents lblPhaseConfigMissing As Label
    Friend WithEvents PanelLnToNOptions As Panel
    Friend WithEvents cboPhaseConfigAngle As ComboBox
    Friend WithEvents lblPhaseConfigAngle As Label
    Friend WithEvents cboPhaseConfig As ComboBox
    Friend WithEvents lblPhaseConfiguration As Label
    Friend WithEvents PanelTransformers As Panel
    Friend WithEvents PanelPotentialTrans As Panel
    Friend WithEvents txtPotentialTrans As TextBox
    Friend WithEvents lblPotentialTrans As Label
    Friend WithEvents PanelCurrentTrans As Panel
    Friend WithEvents txtCurrentTrans As TextBox
    Friend WithEvents lblCurrentTrans As Label
    Friend WithEvents PanelPowerSource As Panel
    Friend WithEvents cboCarrierFreq As ComboBox
    Friend WithEvents lblCarrierFreq As Label
    Friend WithEvents PanelProbeSetting As Panel
    Friend WithEvents cboProbeSetting As ComboBox
    Friend WithEvents lblProbeSetting As Label
    Friend WithEvents PanelTestingOnly As Panel
    Friend WithEvents DeltaConnection As RadioButton
    Friend WithEvents crbWyeConnection As RadioButton
    Friend WithEvents FrequencyLabel As Label
    Friend WithEvents cnudFrequency As NumericUpDown
    Friend WithEvents cboxVariable As CheckBox
End Class
End Namespace
