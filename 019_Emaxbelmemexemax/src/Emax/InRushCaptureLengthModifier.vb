' Trims the 1-second and 5-second entries from the test-select form's capture-length list when the
' current selections do not allow them. The public method reads the trigger type, capture type,
' hardware capabilities and active asset type through the stored form and UI object at the moment
' it runs. It therefore only gives the right list once those selections are in place. It only
' removes entries and never adds any back.
Imports Emax.belmemex.emax
Namespace Global.Emax
    Public Class InRushCaptureLengthModifier
        Private _form As belmemex.emax.IFormTestSelect
        Private _ui As Object
        Public Sub New(ByVal ui As Object, ByVal form As belmemex.emax.IFormTestSelect)
            _ui = ui
            _form = form
        End Sub

        Public Sub UpdateInrushCaptureLengthsForTestAndAssetTypes()
            Try
                Dim displayOneSecondCapureLengthForInrushTests As Boolean = ShouldDisplayOneSecondCaptureLength()
                Dim displayFiveSecondCapureLengthForInrushTests As Boolean = ShouldDisplayFiveSecondCaptureLength()
                ' Matches are gathered first and removed afterwards, so the indexed loop never
                ' runs against a list that is shrinking under it.
                Dim itemsToRemove As New List(Of Object)

                For i As Integer = 0 To _form.cboCaptureLength.Items.Count - 1
                    ' Each entry must be a ComboBox whose Text parses as a number; anything else
                    ' makes DirectCast or CDbl throw, and the Catch below passes that to
                    ' Debug.DisplayError.
                    Dim lengthItem As ComboBox = DirectCast(_form.cboCaptureLength.Items(i), ComboBox)
                    If Not displayFiveSecondCapureLengthForInrushTests AndAlso CDbl(lengthItem.Text) = 5 Then
                        itemsToRemove.Add(lengthItem)
                    End If

                    If Not displayOneSecondCapureLengthForInrushTests AndAlso CDbl(lengthItem.Text) = 1 Then
                        itemsToRemove.Add(lengthItem)
                    End If
                Next

                For Each item In itemsToRemove
                    Dim itemToRemove = item
                    _form.cboCaptureLength.Items.Remove(itemToRemove)
                Next

                ' Removing the selected entry leaves no selection (-1), so the first remaining
                ' entry is selected instead.
                If _form.cboCaptureLength.SelectedIndex < 0 Then
                    _form.cboCaptureLength.SelectedIndex = 0
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        ''' <summary>
        ''' The 1-second length needs everything the 5-second length needs, plus a trigger other
        ''' than index 0, so with that trigger the 5-second entry can stay while the 1-second one
        ''' goes.
        ''' </summary>
        Private Function ShouldDisplayOneSecondCaptureLength() As Boolean
            If IsManualTriggerType() Then
                Return False
            End If

            If CaptureTypeIsSixChannel() Then
                Return SectionTypeIsValidForSixChannel()
            End If

            Return False
        End Function

        Private Function ShouldDisplayFiveSecondCaptureLength() As Boolean
            If CaptureTypeIsSixChannel() Then
                Return SectionTypeIsValidForSixChannel()
            End If

            Return False
        End Function

        Private Function IsManualTriggerType() As Boolean
            If _form.cboTriggerType.SelectedIndex = 0 Then
                Return True
            End If

            Return False
        End Function

        Private Function CaptureTypeIsSixChannel() As Boolean
            If _form.CaptureType.SelectedIndex >= 1 Then
                Return True
            End If
            Return False
        End Function

        Private Function SectionTypeIsValidForSixChannel() As Boolean
            If belmemex.emax.EmaxInterface.GetHadwareCapabilities().SupportsSixChannelInrush() Then
                Dim validSections = New String() {"1", "5"}
                ' The asset type id is read late-bound from the UI object and must equal "1" or
                ' "5"; the hardware must also report six-channel inrush support.
                If Array.IndexOf(validSections, _ui.activeselection.asset.belmemex_as_type_id) > -1 Then
                    Return True
                End If
            End If
            Return False
        End Function

    End Class
End Namespace
