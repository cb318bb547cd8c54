''' <summary>
''' Accepts an ID typed into a text box that lets through only numeric characters and backspace.
''' Pressing Enter is swallowed and sets the form's DialogResult to OK, which ends a ShowDialog
''' call. EnteredMtapId reads or presets the box's text.
''' </summary>
Public Class MtapManualEntry
    Public Property EnteredMtapId As String
        Get
            Return tboxMtapId.Text
        End Get
        Set(value As String)
            tboxMtapId.Text = value
        End Set
    End Property

    Private Sub tboxMtapId_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tboxMtapId.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Back
                e.Handled = False
            Case ControlChars.Cr
                e.Handled = True
                Me.DialogResult = DialogResult.OK
            Case Else
                If Not Char.IsNumber(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub
End Class
