Imports belmemex.util

Namespace belmemex.assetmanager
''' <summary>
''' The modal notice FormSiteNavigator shows while it waits for a PdMAEYE task it queued. It closes
''' itself once the task's answer has come in (the segment's receivedCurrentTask, set by the
''' navigator's receiveBusMessage, which also stops the navigator's completion timer); the
''' navigator's time-out timer closes it when the wait times out.
''' </summary>
Public Class formAwaitingTask
    Inherits Form

    Private _ui As Object
    Private WithEvents _timerReceived As New Timer With {.Interval = 500}

    Public Sub New(ByRef ui As Object)
        _ui = ui
        Text = MultiLang.Translate("PdMAEYE")
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 80)
        Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                                     .Text = MultiLang.Translate("Waiting for the controller to finish the task...")})
        _timerReceived.Start()
    End Sub

    Private Sub _timerReceived_Tick(sender As Object, e As EventArgs) Handles _timerReceived.Tick
        If _ui.activeSelection.segment.receivedCurrentTask Then
            _timerReceived.Stop()
            Close()
        End If
    End Sub
End Class
End Namespace
