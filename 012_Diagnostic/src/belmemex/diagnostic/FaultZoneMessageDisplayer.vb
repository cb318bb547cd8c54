' Shows a fault zone's messages as one read-only text in a fixed-size dialog, with a Close button
' that also answers Enter.
Namespace belmemex.diagnostic

''' <summary>A fault zone's recommendations or descriptions, one paragraph a message, in a read-only dialog.</summary>
Public Class FaultZoneMessageDisplayer
    Inherits Form

    Private ReadOnly _text As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .BackColor = Drawing.SystemColors.Window}
    Private ReadOnly _close As New Button With {.Dock = DockStyle.Bottom, .Text = Global.belmemex.util.MultiLang.Translate("Close"), .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = Global.belmemex.util.MultiLang.Translate("Fault Zone")
        ClientSize = New Drawing.Size(480, 320)
        Controls.Add(_text)
        Controls.Add(_close)
        AcceptButton = _close
    End Sub

    Public Sub loadMessage(ByVal messages As List(Of String))
        ' A Nothing list gives an empty text; messages "A" and "B" give "A", a blank line, then
        ' "B".
        _text.Text = String.Join(Environment.NewLine & Environment.NewLine, If(messages, New List(Of String)))
    End Sub
End Class

End Namespace
