Namespace belmemex.util

    ''' <summary>A message dialog with an OK button whose text can run long (it scrolls): FormInitialize(message), then ShowDialog.</summary>
    Public Class FormOKMessageBox
        Inherits Form

        Private ReadOnly _text As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
        Private ReadOnly _ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}

        Public Sub New()
            Text = MultiLang.Translate("Message")
            ClientSize = New System.Drawing.Size(400, 220)
            Controls.Add(_text)
            Controls.Add(_ok)
            AcceptButton = _ok
            _ok.Text = MultiLang.Translate("OK")
        End Sub

        ''' <summary>The message: one text, or its lines.</summary>
        Public Sub FormInitialize(ByVal message As Object)
            If TypeOf message Is String() Then
                _text.Lines = CType(message, String())
            Else
                _text.Text = CStr(message)
            End If
        End Sub
    End Class

End Namespace
