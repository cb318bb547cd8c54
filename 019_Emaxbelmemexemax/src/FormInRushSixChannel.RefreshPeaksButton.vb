' Each Button3 click just calls RefreshRMSGridSpectrumPeakData, ignoring sender and event
' arguments.
Partial Public Class FormInRushSixChannel
    Inherits ClsFormControlUtil

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        RefreshRMSGridSpectrumPeakData()
    End Sub

End Class
