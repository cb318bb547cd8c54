Imports belmemex.util

Namespace belmemex.assetmanager.simplified
''' <summary>
''' The on-screen number pad of the station tester (DisplayOnScreenKeyboard): digits, decimal point,
''' back space and clear into tboxInput; OK gives the number as InputNumber. The constructor's text is
''' the value shown first.
''' </summary>
Public Class FormNumbers
    Inherits Form

    Public ReadOnly tboxInput As New TextBox With {.Left = 10, .Top = 10, .Width = 190, .TextAlign = HorizontalAlignment.Right}

    Public Sub New(ByVal initial_value As String)
        Text = MultiLang.Translate("Enter a Number")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(210, 250)
        tboxInput.Text = initial_value
        Controls.Add(tboxInput)
        Dim keys() As String = {"7", "8", "9", "4", "5", "6", "1", "2", "3", "0", ".", "<"}
        For i = 0 To keys.Length - 1
            Dim key As New Button With {.Text = keys(i), .Width = 60, .Height = 40, .Left = 10 + (i Mod 3) * 65, .Top = 40 + (i \ 3) * 45}
            AddHandler key.Click, AddressOf key_Click
            Controls.Add(key)
        Next
        Dim ok As New Button With {.Text = MultiLang.Translate("OK"), .Left = 10, .Top = 220, .Width = 92, .DialogResult = DialogResult.OK}
        Dim cancel As New Button With {.Text = MultiLang.Translate("Cancel"), .Left = 108, .Top = 220, .Width = 92, .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {ok, cancel})
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    ''' <summary>The typed number (the current culture's form); 0 when the text is no number.</summary>
    Public ReadOnly Property InputNumber As Double
        Get
            Return MultiLang.ParseNumberToInvariantCulture(tboxInput.Text)
        End Get
    End Property

    Private Sub key_Click(sender As Object, e As EventArgs)
        Dim key As String = CType(sender, Button).Text
        If key = "<" Then
            If tboxInput.Text.Length > 0 Then tboxInput.Text = tboxInput.Text.Substring(0, tboxInput.Text.Length - 1)
        ElseIf key = "." Then
            If Not tboxInput.Text.Contains(".") Then tboxInput.Text &= "."
        Else
            If tboxInput.Text = "0" Then tboxInput.Text = ""
            tboxInput.Text &= key
        End If
    End Sub
End Class
End Namespace
