Partial Class FormTestSelectSimple
    Inherits System.Windows.Forms.Form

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
        Me.cboPhaseConfigMissing = New System.Windows.Forms.ComboBox()
        Me.PanelPhaseCofigOptions = New System.Windows.Forms.Panel()
        Me.PanelPhToPhOptions = New System.Windows.Forms.Panel()
        Me.PanelLnToNOptions = New System.Windows.Forms.Panel()
        Me.cboPhaseConfigAngle = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfigAngle = New System.Windows.Forms.Label()
        Me.lblPhaseConfigMissing = New System.Windows.Forms.Label()
        Me.cboPhaseConfig = New System.Windows.Forms.ComboBox()
        Me.lblPhaseConfiguration = New System.Windows.Forms.Label()
        Me.PanelTransformers = New System.Windows.Forms.Panel()
        Me.PanelPotentialTrans = New System.Windows.Forms.Panel()
        Me.txtPotentialTrans = New System.Windows.Forms.TextBox()
        Me.lblPotentialTrans = New System.Windows.Forms.Label()
        Me.PanelCurrentTrans = New System.Windows.Forms.Panel()
        Me.txtCurrentTrans = New System.Windows.Forms.TextBox()
        Me.lblCurrentTrans = New System.Windows.Forms.Label()
        Me.pnlCaptureType = New System.Windows.Forms.Panel()
        Me.cboxCaptureType = New System.Windows.Forms.ComboBox()
        Me.lblCaptureType = New System.Windows.Forms.Label()
        Me.PanelPowerSource = New System.Windows.Forms.Panel()
        Me.cboCarrierFreq = New System.Windows.Forms.ComboBox()
        Me.lblCarrierFreq = New System.Windows.Forms.Label()
        Me.PanelProbeSetting = New System.Windows.Forms.Panel()
        Me.cboProbeSetting = New System.Windows.Forms.ComboBox()
        Me.lblProbeSetting = New System.Windows.Forms.Label()
        Me.PanelTestingOnly = New System.Windows.Forms.Panel()
        Me.UsingMTapPT1 = New System.Windows.Forms.CheckBox()
        Me.PanelMain.SuspendLayout()
        Me.PanelAutoTest.SuspendLayout()
        Me.PanelSingleTest.SuspendLayout()
        Me.PanelInrushPreTrigger.SuspendLayout()
        Me.PanelInRushTop.SuspendLayout()
        Me.PanelPhaseSequence.SuspendLayout()
        Me.PanelPhaseConfig.SuspendLayout()
        Me.PanelPhaseCofigOptions.SuspendLayout()
        Me.PanelLnToNOptions.SuspendLayout()
        Me.PanelTransformers.SuspendLayout()
        Me.PanelPotentialTrans.SuspendLayout()
        Me.PanelCurrentTrans.SuspendLayout()
        Me.pnlCaptureType.SuspendLayout()
        Me.PanelPowerSource.SuspendLayout()
        Me.PanelProbeSetting.SuspendLayout()
        Me.PanelTestingOnly.SuspendLayout()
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
        Me.PanelMain.Controls.Add(Me.pnlCaptureType)
        Me.PanelMain.Controls.Add(Me.PanelPowerSource)
        Me.PanelMain.Controls.Add(Me.PanelProbeSetting)
        Me.PanelMain.Controls.Add(Me.PanelTestingOnly)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelMain.Location = New System.Drawing.Point(0, 0)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(1177, 776)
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
        Me.PanelAutoTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelAutoTest.Location = New System.Drawing.Point(0, 596)
        Me.PanelAutoTest.Name = "PanelAutoTest"
        Me.PanelAutoTest.Size = New System.Drawing.Size(1177, 100)
        Me.PanelAutoTest.TabIndex = 156
        '
        'cboAuto_5
        '
        Me.cboAuto_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAuto_5.ItemHeight = 20
        Me.cboAuto_5.Location = New System.Drawing.Point(559, 59)
        Me.cboAuto_5.Name = "cboAuto_5"
        Me.cboAuto_5.Size = New System.Drawing.Size(250, 28)
        Me.cboAuto_5.TabIndex = 153
        '
        'cboAuto_4
        '
        Me.cboAuto_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAuto_4.ItemHeight = 20
        Me.cboAuto_4.Location = New System.Drawing.Point(303, 59)
        Me.cboAuto_4.Name = "cboAuto_4"
        Me.cboAuto_4.Size = New System.Drawing.Size(250, 28)
        Me.cboAuto_4.TabIndex = 152
        '
        'cboAuto_3
        '
        Me.cboAuto_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAuto_3.ItemHeight = 20
        Me.cboAuto_3.Location = New System.Drawing.Point(47, 59)
        Me.cboAuto_3.Name = "cboAuto_3"
        Me.cboAuto_3.Size = New System.Drawing.Size(250, 28)
        Me.cboAuto_3.TabIndex = 151
        '
        'cboAuto_2
        '
        Me.cboAuto_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAuto_2.ItemHeight = 20
        Me.cboAuto_2.Location = New System.Drawing.Point(559, 27)
        Me.cboAuto_2.Name = "cboAuto_2"
        Me.cboAuto_2.Size = New System.Drawing.Size(250, 28)
        Me.cboAuto_2.TabIndex = 150
        '
        'cboAuto_1
        '
        Me.cboAuto_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAuto_1.ItemHeight = 20
        Me.cboAuto_1.Location = New System.Drawing.Point(303, 27)
        Me.cboAuto_1.Name = "cboAuto_1"
        Me.cboAuto_1.Size = New System.Drawing.Size(250, 28)
        Me.cboAuto_1.TabIndex = 149
        '
        'cboAuto_0
        '
        Me.cboAuto_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAuto_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboAuto_0.ItemHeight = 20
        Me.cboAuto_0.Location = New System.Drawing.Point(47, 27)
        Me.cboAuto_0.Name = "cboAuto_0"
        Me.cboAuto_0.Size = New System.Drawing.Size(250, 28)
        Me.cboAuto_0.TabIndex = 148
        '
        'lblStartsWithAuto
        '
        Me.lblStartsWithAuto.AutoSize = True
        Me.lblStartsWithAuto.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartsWithAuto.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblStartsWithAuto.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStartsWithAuto.Location = New System.Drawing.Point(8, 4)
        Me.lblStartsWithAuto.Name = "lblStartsWithAuto"
        Me.lblStartsWithAuto.Size = New System.Drawing.Size(99, 20)
        Me.lblStartsWithAuto.TabIndex = 147
        Me.lblStartsWithAuto.Text = "Starts With"
        Me.lblStartsWithAuto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelSingleTest
        '
        Me.PanelSingleTest.Controls.Add(Me.lblStartsWithSingle)
        Me.PanelSingleTest.Controls.Add(Me.cboSingle_0)
        Me.PanelSingleTest.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSingleTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelSingleTest.Location = New System.Drawing.Point(0, 550)
        Me.PanelSingleTest.Name = "PanelSingleTest"
        Me.PanelSingleTest.Size = New System.Drawing.Size(1177, 46)
        Me.PanelSingleTest.TabIndex = 155
        '
        'lblStartsWithSingle
        '
        Me.lblStartsWithSingle.AutoEllipsis = True
        Me.lblStartsWithSingle.AutoSize = True
        Me.lblStartsWithSingle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartsWithSingle.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblStartsWithSingle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStartsWithSingle.Location = New System.Drawing.Point(12, 9)
        Me.lblStartsWithSingle.Name = "lblStartsWithSingle"
        Me.lblStartsWithSingle.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblStartsWithSingle.Size = New System.Drawing.Size(99, 20)
        Me.lblStartsWithSingle.TabIndex = 149
        Me.lblStartsWithSingle.Text = "Starts With"
        Me.lblStartsWithSingle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboSingle_0
        '
        Me.cboSingle_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSingle_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSingle_0.ItemHeight = 20
        Me.cboSingle_0.Location = New System.Drawing.Point(282, 6)
        Me.cboSingle_0.Name = "cboSingle_0"
        Me.cboSingle_0.Size = New System.Drawing.Size(222, 28)
        Me.cboSingle_0.TabIndex = 148
        '
        'PanelInrushPreTrigger
        '
        Me.PanelInrushPreTrigger.Controls.Add(Me.rtfTriggerLevel)
        Me.PanelInrushPreTrigger.Controls.Add(Me.cboTriggerFactor)
        Me.PanelInrushPreTrigger.Controls.Add(Me.lblTriggerFactor)
        Me.PanelInrushPreTrigger.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelInrushPreTrigger.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelInrushPreTrigger.Location = New System.Drawing.Point(0, 504)
        Me.PanelInrushPreTrigger.Name = "PanelInrushPreTrigger"
        Me.PanelInrushPreTrigger.Size = New System.Drawing.Size(1177, 46)
        Me.PanelInrushPreTrigger.TabIndex = 158
        '
        'rtfTriggerLevel
        '
        Me.rtfTriggerLevel.BackColor = System.Drawing.SystemColors.Control
        Me.rtfTriggerLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfTriggerLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfTriggerLevel.Location = New System.Drawing.Point(419, 4)
        Me.rtfTriggerLevel.Multiline = False
        Me.rtfTriggerLevel.Name = "rtfTriggerLevel"
        Me.rtfTriggerLevel.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtfTriggerLevel.Size = New System.Drawing.Size(304, 25)
        Me.rtfTriggerLevel.TabIndex = 155
        Me.rtfTriggerLevel.Text = "rtfTriggerLevel"
        '
        'cboTriggerFactor
        '
        Me.cboTriggerFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTriggerFactor.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTriggerFactor.ItemHeight = 20
        Me.cboTriggerFactor.Location = New System.Drawing.Point(282, 1)
        Me.cboTriggerFactor.Name = "cboTriggerFactor"
        Me.cboTriggerFactor.Size = New System.Drawing.Size(126, 28)
        Me.cboTriggerFactor.TabIndex = 152
        '
        'lblTriggerFactor
        '
        Me.lblTriggerFactor.AutoEllipsis = True
        Me.lblTriggerFactor.AutoSize = True
        Me.lblTriggerFactor.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTriggerFactor.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTriggerFactor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTriggerFactor.Location = New System.Drawing.Point(41, 4)
        Me.lblTriggerFactor.Name = "lblTriggerFactor"
        Me.lblTriggerFactor.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblTriggerFactor.Size = New System.Drawing.Size(122, 20)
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
        Me.PanelInRushTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelInRushTop.Location = New System.Drawing.Point(0, 355)
        Me.PanelInRushTop.Name = "PanelInRushTop"
        Me.PanelInRushTop.Size = New System.Drawing.Size(1177, 149)
        Me.PanelInRushTop.TabIndex = 157
        '
        'cboTriggerLength
        '
        Me.cboTriggerLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTriggerLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTriggerLength.ItemHeight = 20
        Me.cboTriggerLength.Location = New System.Drawing.Point(282, 103)
        Me.cboTriggerLength.Name = "cboTriggerLength"
        Me.cboTriggerLength.Size = New System.Drawing.Size(126, 28)
        Me.cboTriggerLength.TabIndex = 152
        '
        'lblTriggerLength
        '
        Me.lblTriggerLength.AutoEllipsis = True
        Me.lblTriggerLength.AutoSize = True
        Me.lblTriggerLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTriggerLength.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTriggerLength.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTriggerLength.Location = New System.Drawing.Point(47, 106)
        Me.lblTriggerLength.Name = "lblTriggerLength"
        Me.lblTriggerLength.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblTriggerLength.Size = New System.Drawing.Size(159, 20)
        Me.lblTriggerLength.TabIndex = 151
        Me.lblTriggerLength.Text = "Pre-Trigger Length"
        Me.lblTriggerLength.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboCaptureLength
        '
        Me.cboCaptureLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCaptureLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCaptureLength.ItemHeight = 20
        Me.cboCaptureLength.Location = New System.Drawing.Point(282, 69)
        Me.cboCaptureLength.Name = "cboCaptureLength"
        Me.cboCaptureLength.Size = New System.Drawing.Size(126, 28)
        Me.cboCaptureLength.TabIndex = 150
        '
        'lblCaptureLength
        '
        Me.lblCaptureLength.AutoEllipsis = True
        Me.lblCaptureLength.AutoSize = True
        Me.lblCaptureLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaptureLength.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCaptureLength.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCaptureLength.Location = New System.Drawing.Point(47, 72)
        Me.lblCaptureLength.Name = "lblCaptureLength"
        Me.lblCaptureLength.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCaptureLength.Size = New System.Drawing.Size(134, 20)
        Me.lblCaptureLength.TabIndex = 149
        Me.lblCaptureLength.Text = "Capture Length"
        Me.lblCaptureLength.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboChannel
        '
        Me.cboChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboChannel.ItemHeight = 20
        Me.cboChannel.Location = New System.Drawing.Point(282, 35)
        Me.cboChannel.Name = "cboChannel"
        Me.cboChannel.Size = New System.Drawing.Size(126, 28)
        Me.cboChannel.TabIndex = 148
        '
        'lblChannel
        '
        Me.lblChannel.AutoEllipsis = True
        Me.lblChannel.AutoSize = True
        Me.lblChannel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChannel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblChannel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblChannel.Location = New System.Drawing.Point(47, 38)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblChannel.Size = New System.Drawing.Size(75, 20)
        Me.lblChannel.TabIndex = 147
        Me.lblChannel.Text = "Channel"
        Me.lblChannel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboTriggerType
        '
        Me.cboTriggerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTriggerType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTriggerType.ItemHeight = 20
        Me.cboTriggerType.Location = New System.Drawing.Point(282, 1)
        Me.cboTriggerType.Name = "cboTriggerType"
        Me.cboTriggerType.Size = New System.Drawing.Size(222, 28)
        Me.cboTriggerType.TabIndex = 146
        '
        'lblTriggerType
        '
        Me.lblTriggerType.AutoEllipsis = True
        Me.lblTriggerType.AutoSize = True
        Me.lblTriggerType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTriggerType.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTriggerType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTriggerType.Location = New System.Drawing.Point(47, 4)
        Me.lblTriggerType.Name = "lblTriggerType"
        Me.lblTriggerType.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblTriggerType.Size = New System.Drawing.Size(108, 20)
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
        Me.PanelPhaseSequence.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelPhaseSequence.Location = New System.Drawing.Point(0, 309)
        Me.PanelPhaseSequence.Name = "PanelPhaseSequence"
        Me.PanelPhaseSequence.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelPhaseSequence.Size = New System.Drawing.Size(1177, 46)
        Me.PanelPhaseSequence.TabIndex = 159
        '
        'cboPhaseDirection
        '
        Me.cboPhaseDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhaseDirection.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPhaseDirection.Location = New System.Drawing.Point(282, 8)
        Me.cboPhaseDirection.Name = "cboPhaseDirection"
        Me.cboPhaseDirection.Size = New System.Drawing.Size(222, 28)
        Me.cboPhaseDirection.TabIndex = 152
        '
        'lblPhaseSeqDirection
        '
        Me.lblPhaseSeqDirection.AutoEllipsis = True
        Me.lblPhaseSeqDirection.AutoSize = True
        Me.lblPhaseSeqDirection.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhaseSeqDirection.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPhaseSeqDirection.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPhaseSeqDirection.Location = New System.Drawing.Point(12, 11)
        Me.lblPhaseSeqDirection.Name = "lblPhaseSeqDirection"
        Me.lblPhaseSeqDirection.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPhaseSeqDirection.Size = New System.Drawing.Size(222, 20)
        Me.lblPhaseSeqDirection.TabIndex = 151
        Me.lblPhaseSeqDirection.Text = "Phase Sequence Direction"
        Me.lblPhaseSeqDirection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelPhaseConfig
        '
        Me.PanelPhaseConfig.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPhaseConfig.Controls.Add(Me.cboPhaseConfigMissing)
        Me.PanelPhaseConfig.Controls.Add(Me.PanelPhaseCofigOptions)
        Me.PanelPhaseConfig.Controls.Add(Me.lblPhaseConfigMissing)
        Me.PanelPhaseConfig.Controls.Add(Me.cboPhaseConfig)
        Me.PanelPhaseConfig.Controls.Add(Me.lblPhaseConfiguration)
        Me.PanelPhaseConfig.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPhaseConfig.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelPhaseConfig.Location = New System.Drawing.Point(0, 221)
        Me.PanelPhaseConfig.Name = "PanelPhaseConfig"
        Me.PanelPhaseConfig.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelPhaseConfig.Size = New System.Drawing.Size(1177, 88)
        Me.PanelPhaseConfig.TabIndex = 154
        '
        'cboPhaseConfigMissing
        '
        Me.cboPhaseConfigMissing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhaseConfigMissing.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPhaseConfigMissing.ItemHeight = 20
        Me.cboPhaseConfigMissing.Location = New System.Drawing.Point(282, 47)
        Me.cboPhaseConfigMissing.Name = "cboPhaseConfigMissing"
        Me.cboPhaseConfigMissing.Size = New System.Drawing.Size(116, 28)
        Me.cboPhaseConfigMissing.TabIndex = 148
        '
        'PanelPhaseCofigOptions
        '
        Me.PanelPhaseCofigOptions.Controls.Add(Me.PanelPhToPhOptions)
        Me.PanelPhaseCofigOptions.Controls.Add(Me.PanelLnToNOptions)
        Me.PanelPhaseCofigOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelPhaseCofigOptions.Location = New System.Drawing.Point(535, 0)
        Me.PanelPhaseCofigOptions.Name = "PanelPhaseCofigOptions"
        Me.PanelPhaseCofigOptions.Size = New System.Drawing.Size(364, 85)
        Me.PanelPhaseCofigOptions.TabIndex = 158
        '
        'PanelPhToPhOptions
        '
        Me.PanelPhToPhOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelPhToPhOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelPhToPhOptions.Location = New System.Drawing.Point(0, 44)
        Me.PanelPhToPhOptions.Name = "PanelPhToPhOptions"
        Me.PanelPhToPhOptions.Size = New System.Drawing.Size(364, 41)
        Me.PanelPhToPhOptions.TabIndex = 153
        '
        'PanelLnToNOptions
        '
        Me.PanelLnToNOptions.BackColor = System.Drawing.SystemColors.Control
        Me.PanelLnToNOptions.Controls.Add(Me.cboPhaseConfigAngle)
        Me.PanelLnToNOptions.Controls.Add(Me.lblPhaseConfigAngle)
        Me.PanelLnToNOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelLnToNOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelLnToNOptions.Location = New System.Drawing.Point(0, 0)
        Me.PanelLnToNOptions.Name = "PanelLnToNOptions"
        Me.PanelLnToNOptions.Size = New System.Drawing.Size(364, 43)
        Me.PanelLnToNOptions.TabIndex = 152
        '
        'cboPhaseConfigAngle
        '
        Me.cboPhaseConfigAngle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhaseConfigAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPhaseConfigAngle.ItemHeight = 20
        Me.cboPhaseConfigAngle.Location = New System.Drawing.Point(225, 6)
        Me.cboPhaseConfigAngle.Name = "cboPhaseConfigAngle"
        Me.cboPhaseConfigAngle.Size = New System.Drawing.Size(116, 28)
        Me.cboPhaseConfigAngle.TabIndex = 159
        '
        'lblPhaseConfigAngle
        '
        Me.lblPhaseConfigAngle.AutoEllipsis = True
        Me.lblPhaseConfigAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhaseConfigAngle.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPhaseConfigAngle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPhaseConfigAngle.Location = New System.Drawing.Point(24, 3)
        Me.lblPhaseConfigAngle.Name = "lblPhaseConfigAngle"
        Me.lblPhaseConfigAngle.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPhaseConfigAngle.Size = New System.Drawing.Size(168, 32)
        Me.lblPhaseConfigAngle.TabIndex = 158
        Me.lblPhaseConfigAngle.Text = "Phase Angle"
        Me.lblPhaseConfigAngle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPhaseConfigMissing
        '
        Me.lblPhaseConfigMissing.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhaseConfigMissing.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPhaseConfigMissing.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPhaseConfigMissing.Location = New System.Drawing.Point(12, 52)
        Me.lblPhaseConfigMissing.Name = "lblPhaseConfigMissing"
        Me.lblPhaseConfigMissing.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPhaseConfigMissing.Size = New System.Drawing.Size(254, 23)
        Me.lblPhaseConfigMissing.TabIndex = 147
        Me.lblPhaseConfigMissing.Text = "lblPhaseConfigMissing"
        Me.lblPhaseConfigMissing.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboPhaseConfig
        '
        Me.cboPhaseConfig.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPhaseConfig.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPhaseConfig.ItemHeight = 20
        Me.cboPhaseConfig.Location = New System.Drawing.Point(282, 2)
        Me.cboPhaseConfig.Name = "cboPhaseConfig"
        Me.cboPhaseConfig.Size = New System.Drawing.Size(222, 28)
        Me.cboPhaseConfig.TabIndex = 157
        '
        'lblPhaseConfiguration
        '
        Me.lblPhaseConfiguration.AutoEllipsis = True
        Me.lblPhaseConfiguration.AutoSize = True
        Me.lblPhaseConfiguration.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhaseConfiguration.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPhaseConfiguration.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPhaseConfiguration.Location = New System.Drawing.Point(12, 5)
        Me.lblPhaseConfiguration.Name = "lblPhaseConfiguration"
        Me.lblPhaseConfiguration.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPhaseConfiguration.Size = New System.Drawing.Size(172, 20)
        Me.lblPhaseConfiguration.TabIndex = 156
        Me.lblPhaseConfiguration.Text = "Phase Configuration"
        Me.lblPhaseConfiguration.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelTransformers
        '
        Me.PanelTransformers.Controls.Add(Me.PanelPotentialTrans)
        Me.PanelTransformers.Controls.Add(Me.PanelCurrentTrans)
        Me.PanelTransformers.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTransformers.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelTransformers.Location = New System.Drawing.Point(0, 175)
        Me.PanelTransformers.Name = "PanelTransformers"
        Me.PanelTransformers.Size = New System.Drawing.Size(1177, 46)
        Me.PanelTransformers.TabIndex = 160
        '
        'PanelPotentialTrans
        '
        Me.PanelPotentialTrans.BackColor = System.Drawing.SystemColors.Control
        Me.PanelPotentialTrans.Controls.Add(Me.txtPotentialTrans)
        Me.PanelPotentialTrans.Controls.Add(Me.lblPotentialTrans)
        Me.PanelPotentialTrans.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPotentialTrans.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelPotentialTrans.Location = New System.Drawing.Point(387, 0)
        Me.PanelPotentialTrans.Name = "PanelPotentialTrans"
        Me.PanelPotentialTrans.Size = New System.Drawing.Size(790, 46)
        Me.PanelPotentialTrans.TabIndex = 33
        '
        'txtPotentialTrans
        '
        Me.txtPotentialTrans.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPotentialTrans.Location = New System.Drawing.Point(373, 10)
        Me.txtPotentialTrans.Name = "txtPotentialTrans"
        Me.txtPotentialTrans.Size = New System.Drawing.Size(84, 26)
        Me.txtPotentialTrans.TabIndex = 147
        Me.txtPotentialTrans.Text = "txtPotentialTrans"
        Me.txtPotentialTrans.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPotentialTrans
        '
        Me.lblPotentialTrans.AutoEllipsis = True
        Me.lblPotentialTrans.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPotentialTrans.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPotentialTrans.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPotentialTrans.Location = New System.Drawing.Point(108, 4)
        Me.lblPotentialTrans.Name = "lblPotentialTrans"
        Me.lblPotentialTrans.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblPotentialTrans.Size = New System.Drawing.Size(232, 39)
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
        Me.PanelCurrentTrans.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelCurrentTrans.Location = New System.Drawing.Point(0, 0)
        Me.PanelCurrentTrans.Name = "PanelCurrentTrans"
        Me.PanelCurrentTrans.Size = New System.Drawing.Size(387, 46)
        Me.PanelCurrentTrans.TabIndex = 32
        '
        'txtCurrentTrans
        '
        Me.txtCurrentTrans.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCurrentTrans.Location = New System.Drawing.Point(282, 10)
        Me.txtCurrentTrans.Name = "txtCurrentTrans"
        Me.txtCurrentTrans.Size = New System.Drawing.Size(64, 26)
        Me.txtCurrentTrans.TabIndex = 145
        Me.txtCurrentTrans.Text = "txtCurrentTrans"
        Me.txtCurrentTrans.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCurrentTrans
        '
        Me.lblCurrentTrans.AutoEllipsis = True
        Me.lblCurrentTrans.AutoSize = True
        Me.lblCurrentTrans.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentTrans.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCurrentTrans.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCurrentTrans.Location = New System.Drawing.Point(12, 13)
        Me.lblCurrentTrans.Name = "lblCurrentTrans"
        Me.lblCurrentTrans.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCurrentTrans.Size = New System.Drawing.Size(221, 20)
        Me.lblCurrentTrans.TabIndex = 143
        Me.lblCurrentTrans.Text = "Current Transformer Scale"
        Me.lblCurrentTrans.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlCaptureType
        '
        Me.pnlCaptureType.Controls.Add(Me.cboxCaptureType)
        Me.pnlCaptureType.Controls.Add(Me.lblCaptureType)
        Me.pnlCaptureType.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCaptureType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlCaptureType.Location = New System.Drawing.Point(0, 129)
        Me.pnlCaptureType.Name = "pnlCaptureType"
        Me.pnlCaptureType.Size = New System.Drawing.Size(1177, 46)
        Me.pnlCaptureType.TabIndex = 153
        '
        'cboxCaptureType
        '
        Me.cboxCaptureType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxCaptureType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboxCaptureType.ItemHeight = 20
        Me.cboxCaptureType.Location = New System.Drawing.Point(282, 6)
        Me.cboxCaptureType.Name = "cboxCaptureType"
        Me.cboxCaptureType.Size = New System.Drawing.Size(126, 28)
        Me.cboxCaptureType.TabIndex = 142
        '
        'lblCaptureType
        '
        Me.lblCaptureType.AutoEllipsis = True
        Me.lblCaptureType.AutoSize = True
        Me.lblCaptureType.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaptureType.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCaptureType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCaptureType.Location = New System.Drawing.Point(12, 9)
        Me.lblCaptureType.Name = "lblCaptureType"
        Me.lblCaptureType.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCaptureType.Size = New System.Drawing.Size(116, 20)
        Me.lblCaptureType.TabIndex = 141
        Me.lblCaptureType.Text = "Capture Type"
        Me.lblCaptureType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelPowerSource
        '
        Me.PanelPowerSource.Controls.Add(Me.cboCarrierFreq)
        Me.PanelPowerSource.Controls.Add(Me.lblCarrierFreq)
        Me.PanelPowerSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelPowerSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelPowerSource.Location = New System.Drawing.Point(0, 83)
        Me.PanelPowerSource.Name = "PanelPowerSource"
        Me.PanelPowerSource.Size = New System.Drawing.Size(1177, 46)
        Me.PanelPowerSource.TabIndex = 30
        '
        'cboCarrierFreq
        '
        Me.cboCarrierFreq.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCarrierFreq.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCarrierFreq.ItemHeight = 20
        Me.cboCarrierFreq.Location = New System.Drawing.Point(282, 6)
        Me.cboCarrierFreq.Name = "cboCarrierFreq"
        Me.cboCarrierFreq.Size = New System.Drawing.Size(126, 28)
        Me.cboCarrierFreq.TabIndex = 142
        '
        'lblCarrierFreq
        '
        Me.lblCarrierFreq.AutoEllipsis = True
        Me.lblCarrierFreq.AutoSize = True
        Me.lblCarrierFreq.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCarrierFreq.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCarrierFreq.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCarrierFreq.Location = New System.Drawing.Point(12, 9)
        Me.lblCarrierFreq.Name = "lblCarrierFreq"
        Me.lblCarrierFreq.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblCarrierFreq.Size = New System.Drawing.Size(120, 20)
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
        Me.PanelProbeSetting.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelProbeSetting.Location = New System.Drawing.Point(0, 37)
        Me.PanelProbeSetting.Name = "PanelProbeSetting"
        Me.PanelProbeSetting.Size = New System.Drawing.Size(1177, 46)
        Me.PanelProbeSetting.TabIndex = 33
        '
        'cboProbeSetting
        '
        Me.cboProbeSetting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProbeSetting.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboProbeSetting.ItemHeight = 20
        Me.cboProbeSetting.Location = New System.Drawing.Point(282, 3)
        Me.cboProbeSetting.Name = "cboProbeSetting"
        Me.cboProbeSetting.Size = New System.Drawing.Size(222, 28)
        Me.cboProbeSetting.TabIndex = 146
        '
        'lblProbeSetting
        '
        Me.lblProbeSetting.AutoEllipsis = True
        Me.lblProbeSetting.AutoSize = True
        Me.lblProbeSetting.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProbeSetting.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProbeSetting.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblProbeSetting.Location = New System.Drawing.Point(12, 3)
        Me.lblProbeSetting.Name = "lblProbeSetting"
        Me.lblProbeSetting.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblProbeSetting.Size = New System.Drawing.Size(132, 20)
        Me.lblProbeSetting.TabIndex = 145
        Me.lblProbeSetting.Text = "lblProbeSetting"
        Me.lblProbeSetting.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelTestingOnly
        '
        Me.PanelTestingOnly.Controls.Add(Me.UsingMTapPT1)
        Me.PanelTestingOnly.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTestingOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelTestingOnly.Location = New System.Drawing.Point(0, 0)
        Me.PanelTestingOnly.Name = "PanelTestingOnly"
        Me.PanelTestingOnly.Size = New System.Drawing.Size(1177, 37)
        Me.PanelTestingOnly.TabIndex = 39
        Me.PanelTestingOnly.Visible = False
        '
        'UsingMTapPT1
        '
        Me.UsingMTapPT1.AutoSize = True
        Me.UsingMTapPT1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsingMTapPT1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.UsingMTapPT1.Location = New System.Drawing.Point(14, 5)
        Me.UsingMTapPT1.Name = "UsingMTapPT1"
        Me.UsingMTapPT1.Size = New System.Drawing.Size(145, 28)
        Me.UsingMTapPT1.TabIndex = 171
        Me.UsingMTapPT1.Text = "Use MTap PT"
        Me.UsingMTapPT1.UseVisualStyleBackColor = True
        '
        'FormTestSelectSimple
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.ClientSize = New System.Drawing.Size(1177, 776)
        Me.Controls.Add(Me.PanelMain)
        Me.Name = "FormTestSelectSimple"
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
        Me.PanelLnToNOptions.ResumeLayout(False)
        Me.PanelTransformers.ResumeLayout(False)
        Me.PanelPotentialTrans.ResumeLayout(False)
        Me.PanelPotentialTrans.PerformLayout()
        Me.PanelCurrentTrans.ResumeLayout(False)
        Me.PanelCurrentTrans.PerformLayout()
        Me.pnlCaptureType.ResumeLayout(False)
        Me.pnlCaptureType.PerformLayout()
        Me.PanelPowerSource.ResumeLayout(False)
        Me.PanelPowerSource.PerformLayout()
        Me.PanelProbeSetting.ResumeLayout(False)
        Me.PanelProbeSetting.PerformLayout()
        Me.PanelTestingOnly.ResumeLayout(False)
        Me.PanelTestingOnly.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PanelMain As Panel
    Friend WithEvents PanelPowerSource As Panel
    Friend WithEvents cboCarrierFreq As ComboBox
    Friend WithEvents lblCarrierFreq As Label
    Friend WithEvents PanelProbeSetting As Panel
    Friend WithEvents cboProbeSetting As ComboBox
    Friend WithEvents lblProbeSetting As Label
    Friend WithEvents PanelTestingOnly As Panel
    Public WithEvents UsingMTapPT1 As CheckBox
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
    Friend WithEvents cboPhaseConfigMissing As ComboBox
    Friend WithEvents PanelPhaseCofigOptions As Panel
    Friend WithEvents PanelPhToPhOptions As Panel
    Friend WithEvents PanelLnToNOptions As Panel
    Friend WithEvents cboPhaseConfigAngle As ComboBox
    Friend WithEvents lblPhaseConfigAngle As Label
    Friend WithEvents lblPhaseConfigMissing As Label
    Friend WithEvents cboPhaseConfig As ComboBox
    Friend WithEvents lblPhaseConfiguration As Label
    Friend WithEvents PanelTransformers As Panel
    Friend WithEvents PanelPotentialTrans As Panel
    Friend WithEvents txtPotentialTrans As TextBox
    Friend WithEvents lblPotentialTrans As Label
    Friend WithEvents PanelCurrentTrans As Panel
    Friend WithEvents txtCurrentTrans As TextBox
    Friend WithEvents lblCurrentTrans As Label
End Class
