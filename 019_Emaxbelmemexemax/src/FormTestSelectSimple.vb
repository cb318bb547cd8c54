' Exposes the form's controls to other code through the IFormTestSelect interface, so that code
' can fill, show, hide and read the view through the interface instead of the form class. Nearly
' every member is a read-only property that hands back one control created by InitializeComponent.
' Three interface names map to fields with different names: UsingMTapPT returns UsingMTapPT1,
' CaptureType returns cboxCaptureType and PanelCaptureType returns pnlCaptureType. The one piece
' of behaviour, RunPretestChecks, is passed on to the public Controller field, so that field must
' be set before the check is run.
Imports belmemex.common
Imports belmemex.emax.console
Imports belmemex.util

Public Class FormTestSelectSimple

    Implements IFormTestSelect

    ''' <summary>
    ''' InitializeComponent must come first, because lblStartsWithAuto is Nothing until it has run,
    ''' and setting its Text earlier would throw. Only this one label is translated here. Every
    ''' other caption keeps the text set when the controls were built, unless other code changes it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.lblStartsWithAuto.Text = MultiLang.Translate("Starts With")
    End Sub

    ''' <summary>
    ''' These interface members are declared Private, so they can be reached only through an
    ''' IFormTestSelect reference and do not clash with the form's own control fields of the same
    ''' name. Each getter returns the live control itself, because a ComboBox is a reference type.
    ''' Adding items or changing SelectedIndex through the interface therefore changes what the form
    ''' shows.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_cboAuto_0 As ComboBox Implements IFormTestSelect.cboAuto_0
        Get
            Return Me.cboAuto_0
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_1 As ComboBox Implements IFormTestSelect.cboAuto_1
        Get
            Return Me.cboAuto_1
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_2 As ComboBox Implements IFormTestSelect.cboAuto_2
        Get
            Return Me.cboAuto_2
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_3 As ComboBox Implements IFormTestSelect.cboAuto_3
        Get
            Return Me.cboAuto_3
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_4 As ComboBox Implements IFormTestSelect.cboAuto_4
        Get
            Return Me.cboAuto_4
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboAuto_5 As ComboBox Implements IFormTestSelect.cboAuto_5
        Get
            Return Me.cboAuto_5
        End Get
    End Property

    ''' <summary>
    ''' The capture, carrier, channel, phase, probe and trigger combo boxes below follow the same
    ''' pattern. The interface name matches the field name, so a caller uses the same name it would
    ''' see on the form.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_cboCaptureLength As ComboBox Implements IFormTestSelect.cboCaptureLength
        Get
            Return Me.cboCaptureLength
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboCarrierFreq As ComboBox Implements IFormTestSelect.cboCarrierFreq
        Get
            Return Me.cboCarrierFreq
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboChannel As ComboBox Implements IFormTestSelect.cboChannel
        Get
            Return Me.cboChannel
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboPhaseConfig As ComboBox Implements IFormTestSelect.cboPhaseConfig
        Get
            Return Me.cboPhaseConfig
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboPhaseConfigAngle As ComboBox Implements IFormTestSelect.cboPhaseConfigAngle
        Get
            Return Me.cboPhaseConfigAngle
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboPhaseConfigMissing As ComboBox Implements IFormTestSelect.cboPhaseConfigMissing
        Get
            Return Me.cboPhaseConfigMissing
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboPhaseDirection As ComboBox Implements IFormTestSelect.cboPhaseDirection
        Get
            Return Me.cboPhaseDirection
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboProbeSetting As ComboBox Implements IFormTestSelect.cboProbeSetting
        Get
            Return Me.cboProbeSetting
        End Get
    End Property

    ''' <summary>
    ''' The interface has a single-test combo box at index 0 only, next to six auto-test combo boxes
    ''' at indexes 0 to 5.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_cboSingle_0 As ComboBox Implements IFormTestSelect.cboSingle_0
        Get
            Return Me.cboSingle_0
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboTriggerFactor As ComboBox Implements IFormTestSelect.cboTriggerFactor
        Get
            Return Me.cboTriggerFactor
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboTriggerLength As ComboBox Implements IFormTestSelect.cboTriggerLength
        Get
            Return Me.cboTriggerLength
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_cboTriggerType As ComboBox Implements IFormTestSelect.cboTriggerType
        Get
            Return Me.cboTriggerType
        End Get
    End Property

    ''' <summary>
    ''' The labels are returned as objects, not as their text. A caller can therefore change Text,
    ''' Visible or other properties of the real label, which lets it relabel a field to match the
    ''' chosen options.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_lblCaptureLength As Label Implements IFormTestSelect.lblCaptureLength
        Get
            Return Me.lblCaptureLength
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblCarrierFreq As Label Implements IFormTestSelect.lblCarrierFreq
        Get
            Return Me.lblCarrierFreq
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblChannel As Label Implements IFormTestSelect.lblChannel
        Get
            Return Me.lblChannel
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblCurrentTrans As Label Implements IFormTestSelect.lblCurrentTrans
        Get
            Return Me.lblCurrentTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPhaseConfigAngle As Label Implements IFormTestSelect.lblPhaseConfigAngle
        Get
            Return Me.lblPhaseConfigAngle
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPhaseConfigMissing As Label Implements IFormTestSelect.lblPhaseConfigMissing
        Get
            Return Me.lblPhaseConfigMissing
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPhaseConfiguration As Label Implements IFormTestSelect.lblPhaseConfiguration
        Get
            Return Me.lblPhaseConfiguration
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPhaseSeqDirection As Label Implements IFormTestSelect.lblPhaseSeqDirection
        Get
            Return Me.lblPhaseSeqDirection
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblPotentialTrans As Label Implements IFormTestSelect.lblPotentialTrans
        Get
            Return Me.lblPotentialTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblProbeSetting As Label Implements IFormTestSelect.lblProbeSetting
        Get
            Return Me.lblProbeSetting
        End Get
    End Property

    ''' <summary>
    ''' The interface also exposes lblStartsWithAuto, which the constructor has already translated.
    ''' Text written through this property replaces that translation.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_lblStartsWithAuto As Label Implements IFormTestSelect.lblStartsWithAuto
        Get
            Return Me.lblStartsWithAuto
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblStartsWithSingle As Label Implements IFormTestSelect.lblStartsWithSingle
        Get
            Return Me.lblStartsWithSingle
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblTriggerFactor As Label Implements IFormTestSelect.lblTriggerFactor
        Get
            Return Me.lblTriggerFactor
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblTriggerLength As Label Implements IFormTestSelect.lblTriggerLength
        Get
            Return Me.lblTriggerLength
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_lblTriggerType As Label Implements IFormTestSelect.lblTriggerType
        Get
            Return Me.lblTriggerType
        End Get
    End Property

    ''' <summary>
    ''' Each panel getter returns the container itself, so toggling Visible or Enabled through the
    ''' interface shows, hides, enables or disables every control inside that panel together.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_PanelAutoTest As Panel Implements IFormTestSelect.PanelAutoTest
        Get
            Return Me.PanelAutoTest
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelCurrentTrans As Panel Implements IFormTestSelect.PanelCurrentTrans
        Get
            Return Me.PanelCurrentTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelInrushPreTrigger As Panel Implements IFormTestSelect.PanelInrushPreTrigger
        Get
            Return Me.PanelInrushPreTrigger
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelInRushTop As Panel Implements IFormTestSelect.PanelInRushTop
        Get
            Return Me.PanelInRushTop
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelLnToNOptions As Panel Implements IFormTestSelect.PanelLnToNOptions
        Get
            Return Me.PanelLnToNOptions
        End Get
    End Property

    ''' <summary>
    ''' The interface name PanelPhaseCofigOptions is spelt as it stands in IFormTestSelect and on
    ''' the form field. Renaming either one alone breaks the Implements clause.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_PanelPhaseCofigOptions As Panel Implements IFormTestSelect.PanelPhaseCofigOptions
        Get
            Return Me.PanelPhaseCofigOptions
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPhaseConfig As Panel Implements IFormTestSelect.PanelPhaseConfig
        Get
            Return Me.PanelPhaseConfig
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPhaseSequence As Panel Implements IFormTestSelect.PanelPhaseSequence
        Get
            Return Me.PanelPhaseSequence
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPhToPhOptions As Panel Implements IFormTestSelect.PanelPhToPhOptions
        Get
            Return Me.PanelPhToPhOptions
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPotentialTrans As Panel Implements IFormTestSelect.PanelPotentialTrans
        Get
            Return Me.PanelPotentialTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelPowerSource As Panel Implements IFormTestSelect.PanelPowerSource
        Get
            Return Me.PanelPowerSource
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelProbeSetting As Panel Implements IFormTestSelect.PanelProbeSetting
        Get
            Return Me.PanelProbeSetting
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelSingleTest As Panel Implements IFormTestSelect.PanelSingleTest
        Get
            Return Me.PanelSingleTest
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelTestingOnly As Panel Implements IFormTestSelect.PanelTestingOnly
        Get
            Return Me.PanelTestingOnly
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_PanelTransformers As Panel Implements IFormTestSelect.PanelTransformers
        Get
            Return Me.PanelTransformers
        End Get
    End Property

    ''' <summary>
    ''' The trigger level is the only RichTextBox in the interface. Callers get its rich-text
    ''' members, such as formatted text, which a plain TextBox does not offer.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_rtfTriggerLevel As RichTextBox Implements IFormTestSelect.rtfTriggerLevel
        Get
            Return Me.rtfTriggerLevel
        End Get
    End Property

    ''' <summary>
    ''' The two transformer text boxes return the controls themselves. Any value the user types is
    ''' read later from Text, and no parsing or validation happens in this class.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_txtCurrentTrans As TextBox Implements IFormTestSelect.txtCurrentTrans
        Get
            Return Me.txtCurrentTrans
        End Get
    End Property

    Private ReadOnly Property IFormTestSelect_txtPotentialTrans As TextBox Implements IFormTestSelect.txtPotentialTrans
        Get
            Return Me.txtPotentialTrans
        End Get
    End Property

    ''' <summary>
    ''' PanelMain is the outer container. Hiding it hides every panel placed inside it, whatever the
    ''' Visible setting of those inner panels.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_PanelMain As Panel Implements IFormTestSelect.PanelMain
        Get
            Return Me.PanelMain
        End Get
    End Property

    ''' <summary>
    ''' Form.IsDisposed cannot be overridden, so Shadows declares a new member with the same name to
    ''' satisfy the interface. It returns the base value unchanged. Code holding only an
    ''' IFormTestSelect can check this before touching controls, because many operations on a
    ''' disposed control throw ObjectDisposedException.
    ''' </summary>
    Public Shadows ReadOnly Property IsDisposed As Boolean Implements IFormTestSelect.IsDisposed
        Get
            Return MyBase.IsDisposed
        End Get
    End Property

    ''' <summary>The controller this view was made for; it sets itself here and holds the checks.</summary>
    Public Controller As FormTestSelectController

    ''' <summary>
    ''' The form holds no check logic and returns whatever the controller decides. If Controller is
    ''' still Nothing when this runs, the call throws NullReferenceException, so the field has to be
    ''' assigned before any caller reaches this method.
    ''' </summary>
    Public Function RunPretestChecks() As Boolean Implements IFormTestSelect.RunPretestChecks
        Return Controller.RunPretestChecks()
    End Function

    ''' <summary>
    ''' Unlike most members here, this one is Public, so it can be reached from the form type as
    ''' well as through the interface. The interface name UsingMTapPT differs from the designer
    ''' field UsingMTapPT1, so renaming the check box only needs a change on the return line.
    ''' </summary>
    Public ReadOnly Property UsingMTapPT As CheckBox Implements IFormTestSelect.UsingMTapPT
        Get
            Return Me.UsingMTapPT1
        End Get
    End Property

    ''' <summary>
    ''' The interface name CaptureType hides the field name cboxCaptureType. Callers use the
    ''' interface name, while the form keeps its own naming.
    ''' </summary>
    Public ReadOnly Property CaptureType As ComboBox Implements IFormTestSelect.CaptureType
        Get
            Return Me.cboxCaptureType
        End Get
    End Property

    ''' <summary>
    ''' This is the container for the capture-type controls. Hiding it through this property hides
    ''' the combo box and its label together.
    ''' </summary>
    Public ReadOnly Property PanelCaptureType As Panel Implements IFormTestSelect.PanelCaptureType
        Get
            Return Me.pnlCaptureType
        End Get
    End Property

    ''' <summary>
    ''' This member goes back to the private, explicit pattern, so the capture-type label can be
    ''' reached only through the interface, unlike the three public capture members above it.
    ''' </summary>
    Private ReadOnly Property IFormTestSelect_lblCaptureType As Label Implements IFormTestSelect.lblCaptureType
        Get
            Return Me.lblCaptureType
        End Get
    End Property

End Class
