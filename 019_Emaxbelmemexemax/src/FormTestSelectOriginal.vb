''' <summary>
''' Hands the designer-built controls of a test-selection form to code that only knows the
''' IFormTestSelect interface, so that code can read and set combo boxes, labels, panels, text boxes
''' and a check box without depending on this concrete form. Nearly every member is a private
''' explicit implementation that returns the designer field of the same name, while CaptureType and
''' PanelCaptureType are public and map to fields named differently. Pretest checks are passed on to
''' the Controller field, so that field must be assigned before RunPretestChecks is called. The
''' constructor builds the controls first and only then sets one translated caption.
''' </summary>
Public Class FormTestSelectOriginal
    Implements IFormTestSelect

    ''' <summary>
    ''' InitializeComponent must run before anything touches a control, because the designer fields
    ''' stay Nothing until it creates them; the caption line below would throw a
    ''' NullReferenceException if moved above it. Only lblStartsWithAuto receives a translated
    ''' caption here, with "Starts With" passed as the key to MultiLang.Translate.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblStartsWithAuto.Text = Global.belmemex.util.MultiLang.Translate("Starts With")

    End Sub


    ''' <summary>
    ''' Declaring an interface implementation Private in Visual Basic means the member can be
    ''' reached only through an IFormTestSelect reference, never through a FormTestSelectOriginal
    ''' reference. Code that holds the form itself uses the designer fields directly, and code that
    ''' holds the interface goes through these getters, so every property in this group follows the
    ''' same pattern.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_cboAuto_0 As ComboBox Implements IFormTestSelect.cboAuto_0
        Get
            ' The getter returns whatever the field holds at the moment of the call, so renaming
            ' or removing the designer control means this line, and the matching getters below,
            ' must be changed to match.
            Return cboAuto_0
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_1 As ComboBox Implements IFormTestSelect.cboAuto_1
        Get
            Return cboAuto_1
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_2 As ComboBox Implements IFormTestSelect.cboAuto_2
        Get
            Return cboAuto_2
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_3 As ComboBox Implements IFormTestSelect.cboAuto_3
        Get
            Return cboAuto_3
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_4 As ComboBox Implements IFormTestSelect.cboAuto_4
        Get
            Return cboAuto_4
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_5 As ComboBox Implements IFormTestSelect.cboAuto_5
        Get
            Return cboAuto_5
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboCaptureLength As ComboBox Implements IFormTestSelect.cboCaptureLength
        Get
            Return cboCaptureLength
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboCarrierFreq As ComboBox Implements IFormTestSelect.cboCarrierFreq
        Get
            Return cboCarrierFreq
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboChannel As ComboBox Implements IFormTestSelect.cboChannel
        Get
            Return cboChannel
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboPhaseConfig As ComboBox Implements IFormTestSelect.cboPhaseConfig
        Get
            Return cboPhaseConfig
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboPhaseConfigAngle As ComboBox Implements IFormTestSelect.cboPhaseConfigAngle
        Get
            Return cboPhaseConfigAngle
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboPhaseConfigMissing As ComboBox Implements IFormTestSelect.cboPhaseConfigMissing
        Get
            Return cboPhaseConfigMissing
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboPhaseDirection As ComboBox Implements IFormTestSelect.cboPhaseDirection
        Get
            Return cboPhaseDirection
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboProbeSetting As ComboBox Implements IFormTestSelect.cboProbeSetting
        Get
            Return cboProbeSetting
        End Get
    End Property

    ''' <summary>
    ''' Only index 0 of the single-test combos appears in this interface, while the automatic-test
    ''' combos run from cboAuto_0 to cboAuto_5.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_cboSingle_0 As ComboBox Implements IFormTestSelect.cboSingle_0
        Get
            Return cboSingle_0
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboTriggerFactor As ComboBox Implements IFormTestSelect.cboTriggerFactor
        Get
            Return cboTriggerFactor
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboTriggerLength As ComboBox Implements IFormTestSelect.cboTriggerLength
        Get
            Return cboTriggerLength
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboTriggerType As ComboBox Implements IFormTestSelect.cboTriggerType
        Get
            Return cboTriggerType
        End Get
    End Property

    ''' <summary>
    ''' The labels are exposed next to their combo boxes, so interface callers can change a caption
    ''' or visibility alongside the setting it describes.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_lblCaptureLength As Label Implements IFormTestSelect.lblCaptureLength
        Get
            Return lblCaptureLength
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblCarrierFreq As Label Implements IFormTestSelect.lblCarrierFreq
        Get
            Return lblCarrierFreq
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblChannel As Label Implements IFormTestSelect.lblChannel
        Get
            Return lblChannel
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblCurrentTrans As Label Implements IFormTestSelect.lblCurrentTrans
        Get
            Return lblCurrentTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPhaseConfigAngle As Label Implements IFormTestSelect.lblPhaseConfigAngle
        Get
            Return lblPhaseConfigAngle
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPhaseConfigMissing As Label Implements IFormTestSelect.lblPhaseConfigMissing
        Get
            Return lblPhaseConfigMissing
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPhaseConfiguration As Label Implements IFormTestSelect.lblPhaseConfiguration
        Get
            Return lblPhaseConfiguration
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPhaseSeqDirection As Label Implements IFormTestSelect.lblPhaseSeqDirection
        Get
            Return lblPhaseSeqDirection
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPotentialTrans As Label Implements IFormTestSelect.lblPotentialTrans
        Get
            Return lblPotentialTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblProbeSetting As Label Implements IFormTestSelect.lblProbeSetting
        Get
            Return lblProbeSetting
        End Get
    End Property

    ''' <summary>
    ''' This is the label whose text the constructor sets from the translation, so any caller that
    ''' writes Text through this property replaces that translated caption.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_lblStartsWithAuto As Label Implements IFormTestSelect.lblStartsWithAuto
        Get
            Return lblStartsWithAuto
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblStartsWithSingle As Label Implements IFormTestSelect.lblStartsWithSingle
        Get
            Return lblStartsWithSingle
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblTriggerFactor As Label Implements IFormTestSelect.lblTriggerFactor
        Get
            Return lblTriggerFactor
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblTriggerLength As Label Implements IFormTestSelect.lblTriggerLength
        Get
            Return lblTriggerLength
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblTriggerType As Label Implements IFormTestSelect.lblTriggerType
        Get
            Return lblTriggerType
        End Get
    End Property

    ''' <summary>
    ''' Each panel is returned as the live instance on the form, so a change such as Visible or
    ''' Enabled made through the interface takes effect on this form at once.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_PanelAutoTest As Panel Implements IFormTestSelect.PanelAutoTest
        Get
            Return PanelAutoTest
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelCurrentTrans As Panel Implements IFormTestSelect.PanelCurrentTrans
        Get
            Return PanelCurrentTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelInrushPreTrigger As Panel Implements IFormTestSelect.PanelInrushPreTrigger
        Get
            Return PanelInrushPreTrigger
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelInRushTop As Panel Implements IFormTestSelect.PanelInRushTop
        Get
            Return PanelInRushTop
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelLnToNOptions As Panel Implements IFormTestSelect.PanelLnToNOptions
        Get
            Return PanelLnToNOptions
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPhaseCofigOptions As Panel Implements IFormTestSelect.PanelPhaseCofigOptions
        Get
            Return PanelPhaseCofigOptions
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPhaseConfig As Panel Implements IFormTestSelect.PanelPhaseConfig
        Get
            Return PanelPhaseConfig
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPhaseSequence As Panel Implements IFormTestSelect.PanelPhaseSequence
        Get
            Return PanelPhaseSequence
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPhToPhOptions As Panel Implements IFormTestSelect.PanelPhToPhOptions
        Get
            Return PanelPhToPhOptions
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPotentialTrans As Panel Implements IFormTestSelect.PanelPotentialTrans
        Get
            Return PanelPotentialTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPowerSource As Panel Implements IFormTestSelect.PanelPowerSource
        Get
            Return PanelPowerSource
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelProbeSetting As Panel Implements IFormTestSelect.PanelProbeSetting
        Get
            Return PanelProbeSetting
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelSingleTest As Panel Implements IFormTestSelect.PanelSingleTest
        Get
            Return PanelSingleTest
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelTestingOnly As Panel Implements IFormTestSelect.PanelTestingOnly
        Get
            Return PanelTestingOnly
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelTransformers As Panel Implements IFormTestSelect.PanelTransformers
        Get
            Return PanelTransformers
        End Get
    End Property

    ''' <summary>
    ''' Visual Basic requires the property type to match the interface member exactly, which is why
    ''' this one is declared as RichTextBox while the transformer entries below are plain TextBox.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_rtfTriggerLevel As RichTextBox Implements IFormTestSelect.rtfTriggerLevel
        Get
            Return rtfTriggerLevel
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_txtCurrentTrans As TextBox Implements IFormTestSelect.txtCurrentTrans
        Get
            Return txtCurrentTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_txtPotentialTrans As TextBox Implements IFormTestSelect.txtPotentialTrans
        Get
            Return txtPotentialTrans
        End Get
    End Property

    ''' <summary>
    ''' PanelMain is exposed in the same private way as the other panels, so it too is reached only
    ''' through the interface.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_PanelMain As Panel Implements IFormTestSelect.PanelMain
        Get
            Return PanelMain
        End Get
    End Property

    ''' <summary>
    ''' Shadows lets this member keep the name IsDisposed while also implementing the interface
    ''' member. It returns the base form's value unchanged, so the answer is the same whether the
    ''' caller holds the form or the interface.
    ''' </summary>
    Public Shadows ReadOnly Property IsDisposed As Boolean Implements IFormTestSelect.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>The controller this view was made for; it sets itself here and holds the checks.</summary>
    Public Controller As FormTestSelectController

    ''' <summary>
    ''' The form holds no check logic of its own; the result comes entirely from the controller.
    ''' </summary>
    Public Function RunPretestChecks() As Boolean Implements IFormTestSelect.RunPretestChecks

        ' If Controller has not been assigned, this line raises a NullReferenceException rather
        ' than returning False, so the controller must be wired in before any caller asks for the
        ' checks.
        Return Controller.RunPretestChecks()

    End Function

    ''' <summary>
    ''' This is the only CheckBox in the interface, and callers read or set its checked state
    ''' through the live control.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_UsingMTapPT As CheckBox Implements IFormTestSelect.UsingMTapPT
        Get
            Return UsingMTapPT
        End Get
    End Property

    ''' <summary>
    ''' This property is Public and its name differs from its field cboxCaptureType, so it can be
    ''' reached through both the class and the interface, unlike the private getters above.
    ''' </summary>
    Public ReadOnly Property CaptureType As ComboBox Implements IFormTestSelect.CaptureType
        Get
            Return cboxCaptureType
        End Get
    End Property

    ''' <summary>
    ''' The public name PanelCaptureType maps to the field pnlCaptureType, so a search for the
    ''' interface name will not find the designer field.
    ''' </summary>
    Public ReadOnly Property PanelCaptureType As Panel Implements IFormTestSelect.PanelCaptureType
        Get
            Return pnlCaptureType
        End Get
    End Property

    ''' <summary>
    ''' The capture-type label goes back to the private pattern, so code holding the concrete form
    ''' reaches it through the field lblCaptureType instead.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_lblCaptureType As Label Implements IFormTestSelect.lblCaptureType
        Get
            Return lblCaptureType
        End Get
    End Property
End Class
