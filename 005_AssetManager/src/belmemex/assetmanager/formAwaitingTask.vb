Imports belmemex.util

Namespace belmemex.assetmanager
''' <summary>
''' The modal notice FormSiteNavigator shows while it waits for a PdMAEYE task it queued; the
''' navigator closes it when the task's answer comes in (receiveBusMessage) or the wait times out.
''' </summary>
Public Class formAwaitingTask
    Inherits Form

    Private _ui As Object

    Public Sub New(ByRef ui As Object)
        _ui = ui
        Text = MultiLang.Translate("PdMAEYE")
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 80)
        Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                                     .Text = MultiLang.Translate("Waiting for the controller to finish the task...")})
    End Sub
End Class
End Namespace
