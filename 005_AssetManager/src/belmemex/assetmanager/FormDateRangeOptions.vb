' Asks for a from/to date and time. The caller shows it modally and reads min and max after it
' closes with OK. Both buttons close the form through their DialogResult.
Imports belmemex.util

Namespace belmemex.assetmanager
''' <summary>The date range of the tests a PdMAEYE history asks its controller for (min and max, local time).</summary>
Public Class FormDateRangeOptions
    Inherits Form

    ''' <summary>
    ''' The custom format shows minutes, but Value keeps the seconds it was given.
    ''' </summary>
    Private ReadOnly _minPicker As New DateTimePicker With {.Left = 90, .Top = 12, .Width = 200, .Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm"}
    Private ReadOnly _maxPicker As New DateTimePicker With {.Left = 90, .Top = 42, .Width = 200, .Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm"}

    Public Sub New()
        Text = MultiLang.Translate("Date Range")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(304, 110)
        ' The defaults are computed when the form is built: the 30 days before it opens, up to
        ' that moment.
        _minPicker.Value = Now.AddDays(-30)
        _maxPicker.Value = Now
        Dim ok As New Button With {.Text = MultiLang.Translate("OK"), .Left = 134, .Top = 76, .DialogResult = DialogResult.OK}
        Dim cancel As New Button With {.Text = MultiLang.Translate("Cancel"), .Left = 215, .Top = 76, .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {New Label With {.Left = 12, .Top = 15, .Text = MultiLang.Translate("From")}, _minPicker,
                                         New Label With {.Left = 12, .Top = 45, .Text = MultiLang.Translate("To")}, _maxPicker, ok, cancel})
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    ''' <summary>
    ''' Returns the picker value unchanged, in local time.
    ''' </summary>
    Public ReadOnly Property min As DateTime
        Get
            Return _minPicker.Value
        End Get
    End Property

    Public ReadOnly Property max As DateTime
        Get
            Return _maxPicker.Value
        End Get
    End Property
End Class
End Namespace
