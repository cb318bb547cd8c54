' A form that runs one high-voltage discharge or voltage check when its start timer fires. Callers
' set the public fields before the timer fires, and FormInitialize supplies the default mode,
' tolerance and comm-error value. The Tick handler passes these fields to
' modMCERun.ModHVDischarge, stores the returned status in ExecutionStatus and hides the form.
' DefInstance gives one shared instance that is created again after the old one is disposed.
Option Strict Off
Option Explicit On
Friend Class frmHVDischarge
    Inherits System.Windows.Forms.Form
    
    Public Enum DischargeFunction As Integer
        Voltage_Discharge = 0
        Voltage_Check = 1
    End Enum

    Private Shared m_vb6FormDefInstance As frmHVDischarge
    Private Shared m_InitializingDefInstance As Boolean

    Public commErrorVoltageValue As Single
    Public DisChargeMode As Short
    Public ExecutionStatus As Short

    'Discharge voltage
    Public DisVolt As Single
    'Discharge time
    Public DisTime As Short
    Public FilePath As String
    Public IsPractice As Boolean
    Public VoltageTolerance As Single
    ''' <summary>
    ''' This fixed scale is handed unchanged to ModHVDischarge; nothing else in this form reads it.
    ''' </summary>
    Const countsPerVolt As Single = 53687100

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            ' DefInstance sets this flag while it builds a new form, so that instance becomes the
            ' shared default.
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Shared Property DefInstance() As frmHVDischarge
        Get
            ' A disposed default, such as one from a closed form, is replaced, so callers never
            ' get a dead form.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmHVDischarge()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmHVDischarge)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the mode, tolerance (15) and comm-error value (-9999) are reset; DisVolt, DisTime,
    ''' FilePath and IsPractice keep whatever the caller set.
    ''' </summary>
    Public Sub FormInitialize()
        DisChargeMode = DischargeFunction.Voltage_Discharge
        VoltageTolerance = 15
        commErrorVoltageValue = -9999
    End Sub

    Private Sub frmHVDischarge_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Activated
    End Sub

    Private Sub frmHVDischarge_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Closed
    End Sub

    Private Sub TimerHVStart_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerHVStart.Tick
        ' Disabling the timer before the call means each enabling runs the discharge only once.
        TimerHVStart.Enabled = False
        ExecutionStatus = modMCERun.ModHVDischarge(DisVolt, DisChargeMode, DisTime, FilePath, VoltageTolerance, countsPerVolt, IsPractice)
        ' After every run the comm-error value goes back to -9999, the same value FormInitialize
        ' sets.
        commErrorVoltageValue = -9999
        Me.Hide()
    End Sub
End Class
