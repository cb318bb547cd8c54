''' <summary>
''' Windows Forms front end for a tester, reached through one CommChecker created in the
''' constructor. On load it connects and looks up the serial id, and it closes the form if
''' construction failed or no tester answers. The serial button refreshes the serial, battery
''' percent, temperature and time-to-empty labels while the form is disabled. Diagnostic buttons
''' hand a CommChecker method to a shared runner that shows any failure message. Closing turns off
''' the backlight and the tester USB.
''' </summary>
Public Class Form1

    Private _commCheck As CommChecker

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            ' If this throws, _commCheck stays Nothing, and Form1_Load and Form1_FormClosing both
            ' check for that before touching the tester.
            _commCheck = New CommChecker
            UpdateStatus("")
            DisplayError("")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnGetSerialNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetSerialNumber.Click
        Try
            Cursor = Cursors.WaitCursor
            UpdateStatus("Checking communication...")
            ClearFields()
            ' Disabling the form blocks new clicks while UpdateStatus and ClearFields call
            ' DoEvents during the tester calls, and Finally re-enables it even after an exception.
            Enabled = False
            If (_commCheck.GetSerialId(lblSerialNumber.Text)) Then
                ' Battery values are read only after a tester answers, so on failure the labels
                ' keep the dash set by ClearFields.
                UpdateBatteryStatus()
                UpdateStatus("Last Checked: " & DateTime.Now.ToShortTimeString)
            Else
                DisplayError("Failed to find tester.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Enabled = True
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub UpdateStatus(ByVal message As String)
        lblStatus.Text = message
        ' Pumps pending messages so the label repaints before the next tester call runs on the
        ' same thread.
        Application.DoEvents()
    End Sub

    Private Sub DisplayError(ByVal message As String)
        lblError.Text = message
        Application.DoEvents()
    End Sub

    Private Sub ClearFields()
        lblSerialNumber.Text = "-"
        lblPercentLeft.Text = "-"
        lblTemperature.Text = "-"
        lblTimeUntilEmpty.Text = "-"
        lblError.Text = ""
        Application.DoEvents()
    End Sub

    Private Sub UpdateBatteryStatus()
        Try
            ' A False result leaves the dash placeholders from ClearFields in place and shows the
            ' seating message instead.
            If (_commCheck.UpdateBatteryStatus()) Then
                lblPercentLeft.Text = _commCheck.BatteryPercentRemaining.ToString + "%"
                lblTemperature.Text = _commCheck.BatteryTemperature.ToString + " °F"
                lblTimeUntilEmpty.Text = _commCheck.BatteryTimeToEmpty.ToString
            Else
                DisplayError("Battery is depleted or incorrectly seated")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Construction failed, so there is no tester to shut down, and the close goes ahead
        ' normally.
        If _commCheck Is Nothing Then Return
        Try
            Enabled = False
            lblSerialNumber.Text = "Bye!"
            UpdateStatus("Shutting off the tester...")
            _commCheck.TurnOffBacklight("", False)
            _commCheck.TurnOffTesterUSB()
        Catch ex As Exception
            MessageBox.Show("Error in shutting down the tester!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Enabled = True
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Matches the CommChecker diagnostic methods passed with AddressOf, and a False result makes
    ''' RunDiagnosticEvent show whatever text the method left in Message.
    ''' </summary>
    Public Delegate Function DiagnosticDelegate(ByRef Message As String) As Boolean

    Private Sub RunDiagnosticEvent(ByRef DiagnosticEvent As DiagnosticDelegate)

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        Dim strMessage As String = ""
        If Not DiagnosticEvent.Invoke(strMessage) Then
            MsgBox(strMessage)
        End If
    End Sub

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        TabControl1.SelectedIndex = 0

        ' A failed constructor leaves no checker, so the form closes at once and Form1_FormClosing
        ' then returns early.
        If _commCheck Is Nothing Then
            Me.Close()
            Return
        End If

        _commCheck.ConnectTester()

        ' Only the success flag is used here, and when no tester answers the form closes, which
        ' also runs the tester shutdown in Form1_FormClosing.
        If (_commCheck.GetSerialId("")) Then
        Else
            Me.Close()
        End If

    End Sub

    Private Sub btnRtgSelfCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRtgSelfCheck.Click
        RunDiagnosticEvent(AddressOf _commCheck.RunResistanceToGroundSelfTest)
    End Sub

    Private Sub btnSwitchMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSwitchMove.Click
        RunDiagnosticEvent(AddressOf _commCheck.RunSwitchMoveTest)
    End Sub

    Private Sub btnMceLeadCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMceLeadCheck.Click
        RunDiagnosticEvent(AddressOf _commCheck.RunMceLeadCheckTest)
    End Sub

    Private Sub btnManifest_Click(sender As System.Object, e As System.EventArgs) Handles btnManifest.Click
        RunDiagnosticEvent(AddressOf _commCheck.GetTesterManifest)
    End Sub

    Private Sub btnEmaxSelfTest_Click(sender As System.Object, e As System.EventArgs) Handles btnEmaxSelfTest.Click
        RunDiagnosticEvent(AddressOf _commCheck.RunEmaxSelfTest)
    End Sub
End Class
