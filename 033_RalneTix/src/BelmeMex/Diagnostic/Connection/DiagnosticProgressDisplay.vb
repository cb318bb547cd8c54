' A small fixed dialog with no control box that shows a diagnostic run's progress as a message and
' a bar. Start shows the window, SetProgressDisplayMinMax sets the bar's range and the step size,
' IncrementProgressDisplay moves the bar one step, and Complete fills the bar and closes the
' window.
Namespace BelmeMex.Diagnostic.Connection

    ''' <summary>
    ''' The progress window of a diagnostic run: a message and a bar that moves one step for
    ''' each test.
    ''' </summary>
    Public Class DiagnosticProgressDisplay
        Inherits Form
        Implements IDiagnosticDisplay

        Private _message As New Label
        Private _progress As New ProgressBar
        Private _stepSize As Integer = 1

        Public Sub New()
            Text = "Running Diagnostic"
            FormBorderStyle = FormBorderStyle.FixedDialog
            ControlBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(360, 70)
            _message.SetBounds(10, 10, 340, 20)
            _progress.SetBounds(10, 36, 340, 20)
            Controls.Add(_message)
            Controls.Add(_progress)
        End Sub

        Public Sub Start(ByVal message As String) Implements IDiagnosticDisplay.Start
            Show()
            ShowMessage(message)
        End Sub

        Public Sub SetProgressDisplayMinMax(ByVal minValue As Integer, ByVal maxValue As Integer, ByVal steps As Integer) Implements IDiagnosticDisplay.SetProgressDisplayMinMax
            _progress.Minimum = minValue
            _progress.Maximum = maxValue
            _progress.Value = minValue
            ' Integer division: min 0, max 100 and 7 steps give 14, so seven increments reach 98
            ' and only Complete fills the bar. Steps of zero or fewer count as 1.
            _stepSize = (maxValue - minValue) \ Math.Max(steps, 1)
        End Sub

        Public Sub IncrementProgressDisplay(ByVal message As String) Implements IDiagnosticDisplay.IncrementProgressDisplay
            ' Capped at Maximum, because a ProgressBar throws when Value goes past it.
            _progress.Value = Math.Min(_progress.Value + _stepSize, _progress.Maximum)
            ShowMessage(message)
        End Sub

        Public Sub Complete(ByVal message As String) Implements IDiagnosticDisplay.Complete
            _progress.Value = _progress.Maximum
            ShowMessage(message)
            Close()
        End Sub

        Private Sub ShowMessage(ByVal message As String)
            _message.Text = message
            ' Refresh repaints now, so the new text shows without waiting for the message loop.
            Refresh()
        End Sub

    End Class

End Namespace
