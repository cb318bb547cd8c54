''' <summary>
''' Exposes a test-selection form's panels, combo boxes, text boxes, labels and a check box as
''' read-only properties. Other code can then read or change test options through those controls
''' without referring to the concrete form class. These options include phase configuration and
''' sequence, trigger settings, capture type and length, channel, carrier frequency, transformer
''' values and probe setting. The interface defines no setters or events; it only hands out
''' controls. IsDisposed and RunPretestChecks let a caller check that the form is still usable and
''' validate its entries before a test starts.
''' </summary>
Public Interface IFormTestSelect
    ReadOnly Property PanelMain As Panel
    ReadOnly Property PanelAutoTest As Panel
    ReadOnly Property lblStartsWithAuto As Label
    ReadOnly Property PanelSingleTest As Panel
    ReadOnly Property lblStartsWithSingle As Label
    ReadOnly Property PanelPhaseConfig As Panel
    ReadOnly Property PanelPhaseCofigOptions As Panel
    ReadOnly Property PanelPhToPhOptions As Panel
    ReadOnly Property PanelLnToNOptions As Panel
    ReadOnly Property cboPhaseConfig As ComboBox
    ReadOnly Property lblPhaseConfiguration As Label
    ReadOnly Property PanelPowerSource As Panel
    ReadOnly Property PanelTestingOnly As Panel
    ReadOnly Property PanelInrushPreTrigger As Panel
    ReadOnly Property PanelCaptureType As Panel
    ReadOnly Property rtfTriggerLevel As RichTextBox
    ReadOnly Property cboTriggerFactor As ComboBox
    ReadOnly Property lblTriggerFactor As Label
    ReadOnly Property PanelInRushTop As Panel
    ReadOnly Property PanelPhaseSequence As Panel
    ReadOnly Property cboPhaseDirection As ComboBox
    ReadOnly Property lblPhaseSeqDirection As Label
    ReadOnly Property cboCarrierFreq As ComboBox
    ReadOnly Property lblCarrierFreq As Label
    ReadOnly Property cboPhaseConfigMissing As ComboBox
    ReadOnly Property lblPhaseConfigMissing As Label
    ReadOnly Property cboPhaseConfigAngle As ComboBox
    ReadOnly Property lblPhaseConfigAngle As Label
    ReadOnly Property cboCaptureLength As ComboBox
    ReadOnly Property lblCaptureLength As Label
    ReadOnly Property cboChannel As ComboBox
    ReadOnly Property lblChannel As Label
    ReadOnly Property cboTriggerType As ComboBox
    ReadOnly Property lblTriggerType As Label
    ReadOnly Property PanelTransformers As Panel
    ReadOnly Property PanelCurrentTrans As Panel
    ReadOnly Property txtCurrentTrans As TextBox
    ReadOnly Property lblCurrentTrans As Label
    ReadOnly Property PanelProbeSetting As Panel
    ReadOnly Property cboProbeSetting As ComboBox
    ReadOnly Property lblProbeSetting As Label
    ReadOnly Property PanelPotentialTrans As Panel
    ReadOnly Property txtPotentialTrans As TextBox
    ReadOnly Property lblPotentialTrans As Label
    ''' <summary>
    ''' Six numbered auto-test combo boxes and one single-test combo box. Their index is the only
    ''' thing the interface uses to tell them apart.
    ''' </summary>
    ReadOnly Property cboAuto_5 As ComboBox
    ReadOnly Property cboAuto_4 As ComboBox
    ReadOnly Property cboAuto_3 As ComboBox
    ReadOnly Property cboAuto_2 As ComboBox
    ReadOnly Property cboAuto_1 As ComboBox
    ReadOnly Property cboAuto_0 As ComboBox
    ReadOnly Property cboSingle_0 As ComboBox
    ReadOnly Property cboTriggerLength As ComboBox
    ReadOnly Property lblTriggerLength As Label

    ''' <summary>
    ''' Check this before touching any control, because using a disposed control throws. A Form
    ''' implementer satisfies it with Form.IsDisposed.
    ''' </summary>
    ReadOnly Property IsDisposed As Boolean
    ''' <summary>
    ''' The interface fixes only a Boolean outcome; what is checked is up to the implementer.
    ''' </summary>
    Function RunPretestChecks() As Boolean
    ReadOnly Property CaptureType As ComboBox
    ReadOnly Property lblCaptureType As Label
    ''' <summary>The "using M-TAP PTs" check box of the Testing Only panel.</summary>
    ReadOnly Property UsingMTapPT As CheckBox
End Interface
