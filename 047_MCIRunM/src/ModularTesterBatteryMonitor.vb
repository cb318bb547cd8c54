Option Compare Text
Imports System.Windows.Forms
Imports Util
Imports System.IO
Imports System.Runtime.InteropServices

Public Class ModularTesterBatteryMonitor
    Public Delegate Function DiagnosticDelegate(ByRef Message As String) As Boolean
    Public Event DischargeMotorEvent()
    Private _driver As ClsMCIRun
    Private _uiRef As Object
    Private _mcePath As String

    ''' <summary>
    ''' Constructs the battery monitor by requiring parent MCIRun reference for critical 
    ''' battery values and the UIrefrence to reload the mce config 
    ''' </summary>
    ''' <param name="driver"></param>
    ''' <param name="uiRef"></param>
    Public Sub New(ByRef driver As ClsMCIRun, ByRef uiRef As Object)
        If Not driver Is Nothing Then
            _driver = driver
        Else
            Throw New ArgumentNullException("MCIRunM cannot be null when setting up a monitor")
        End If
        If Not uiRef Is Nothing Then
            _uiRef = uiRef
        Else
            Throw New ArgumentNullException("UIRef is null in ModularBatteryTesterMonitor")
        End If

        ' _uiRef is typed Object, so this call is late-bound and only fails at run time if the
        ' member is missing.
        Dim MCEAssemblyLoc As String = _uiRef.getComponentAssemblyLocation("MCIRunM")
        _mcePath = Path.Combine(MCEAssemblyLoc, "Req", "mcecfg.xml")

        'This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' UpdateBatteryStatus - fetches battery data from mseries module through _driver 
    ''' reference and shows the remaining charge and gauge colour.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function UpdateBatteryStatus(Optional ByRef TestTimeRemaining As Integer = 1) As Boolean
        'Return indicatating tester is about to die 
        Dim BatteryRanOut As Boolean
        Try
            ' Any exception in this block is caught below, so the method then shows the status as
            ' not available and returns True.
            With _driver.BatteryStatus
                Dim p As Integer = .PercentRemaining
                Dim t As Integer = .Temperature
                ' The TimeSpan constructor takes hours, minutes and seconds, so TimeToEmpty is
                ' read as minutes.
                Dim e As TimeSpan = New TimeSpan(0, .TimeToEmpty, 0)

                BatteryLabel.Text = p.ToString() & "%"
                ' Under 1 percent the tester counts as exhausted. Otherwise TimeToEmpty times 60
                ' is compared with TestTimeRemaining; for example, 5 minutes gives 300.
                If p < 1.0 Then
                    BatteryStatusBar.Value = 0
                    'Flag to the ModularTestRunUI this battery needs to be replaced
                    BatteryRanOut = True
                Else
                    'UI return collection
                    BatteryStatusBar.Value = p

                    'UI Battery Exhaustion Comparision
                    BatteryRanOut = (.TimeToEmpty * 60) < TestTimeRemaining
                End If

                BatteryStatusBar.ForeColor = .FuelGaugeColor
            End With
        Catch ex As Exception
            BatteryLabel.Text = "Not Available"
            BatteryStatusBar.Value = 0
            BatteryRanOut = True
            Application.DoEvents()
        End Try

        Return BatteryRanOut
    End Function

    ''' <summary>
    ''' DisableAllButtons - makes sure all controls are disabled 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisableAllButtons()
        Me.Enabled = False
    End Sub
    ''' <summary>
    ''' EnableAllButtons - makes sure all controls are enabled
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EnableAllButtons()
        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' Event handler to determine if tester circuit is shorted
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeEnergizeMotorCheck_Click(sender As Object, e As EventArgs) Handles btnDeEnergizedMotorCheck.Click
        Dim resultStatus As eCaptureStatus
        Dim message As String = ""
        Dim silent As Boolean = False
        ' Power is switched off only when power-on returns Complete.
        resultStatus = _driver.MCEPowerOn(816, message, silent)
        If resultStatus = eCaptureStatus.Complete Then
            resultStatus = _driver.MCEPowerOff(silent)
        End If
    End Sub

    ''' <summary>
    ''' Standard click event handling for BatteryLabel.Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BatteryLabel_Click(sender As Object, e As EventArgs) Handles BatteryLabel.Click
        ' The whole control is disabled while the battery is queried, so no toolbar item can be
        ' clicked meanwhile.
        DisableAllButtons()
        _driver.ComboBoxGreenOff(False)
        _driver.ComboBoxRedOff(False)

        If _driver.GetBatteryStatus(True) Then
            UpdateBatteryStatus()
        Else
            BatteryLabel.Text = "Not Available"
            BatteryLabel.BackColor = Color.Red
            BatteryStatusBar.BackColor = Color.Red
            BatteryStatusBar.Value = 0
        End If
        EnableAllButtons()

    End Sub

    ''' <summary>
    ''' Discharges motor by de-energizing then discharging with low voltage 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DischargeMotor_Click(sender As Object, e As EventArgs)

        DisableAllButtons()
        Cursor = Cursors.WaitCursor
        ' The override is set only around DeEnergizeMotorCheck and cleared right after, so later
        ' calls run without it.
        If _driver.PreDischargeDeEnergizeOn Then
            _driver.DeEnergizeOverrideOn = True
        End If

        Dim DeEnergizedSuccess As Boolean = _driver.DeEnergizeMotorCheck(Enums.MceDischargeMode, _mcePath)

        If _driver.PreDischargeDeEnergizeOn Then
            _driver.DeEnergizeOverrideOn = False
        End If

        'Reference properties to show voltage form
        If DeEnergizedSuccess Then
            ' The voltage form flag is raised only for the discharge call, and discharge runs only
            ' after the de-energize check succeeds.
            _driver.ShowVoltageStatusForm = True
            _driver.DischargeMotor(Enums.RtgDischargeMode, _mcePath)
            _driver.ShowVoltageStatusForm = False
        End If
        UpdateBatteryStatus()
        Cursor = Cursors.Default
        EnableAllButtons()

    End Sub

End Class
