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

    ''' <summary>
    ''' Asked again on each tick until the notice has closed: a close asked while another modal window is up
    ''' (the answer's own message box) is not done.
    ''' </summary>
    Private Sub _timerReceived_Tick(sender As Object, e As EventArgs) Handles _timerReceived.Tick
        If _ui.activeSelection.segment.receivedCurrentTask Then Close()
    End Sub

    Private Sub formAwaitingTask_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        _timerReceived.Stop()
    End Sub
End Class
End Namespace
