' Defines the health-level numbers and a date picker that can hold "no date". The picker stores
' the caller's format in _format and _customFormat and passes them to the base control only while
' it holds a date. While empty, it shows a one-space custom format so the field looks blank, and
' Value returns DBNull. When the user changes the date (OnValueChanged), the picker leaves the
' empty state and restores the stored format.
Imports System.Drawing
Imports System.Windows.Forms

Namespace belmemex.util

    ''' <summary>Asset health levels, as lc_health_level_id holds them (the site-condition counts use the same numbers).</summary>
    Public Enum enumHealthLevel
        blanked = -2
        unassigned = 0
        severe = 2
        caution = 3
        observe = 4
        normal = 5
    End Enum

    ''' <summary>
    ''' A date-time picker whose Value may be DBNull (no date): it then shows a blank field and gives back DBNull.
    ''' </summary>
    Public Class clsDateTimePicker
        Inherits DateTimePicker

        ''' <summary>
        ''' True while the picker shows no date; the base Value still holds some date then, which
        ''' the Value getter hides behind DBNull.
        ''' </summary>
        Private _isNull As Boolean
        Private _format As DateTimePickerFormat = DateTimePickerFormat.Long
        Private _customFormat As String

        Public Shadows Property Format As DateTimePickerFormat
            Get
                Return _format
            End Get
            Set(value As DateTimePickerFormat)
                _format = value
                ' While empty, the base format must stay the blank custom format, so the new
                ' format is only stored here and applied once a date is set.
                If Not _isNull Then MyBase.Format = value
            End Set
        End Property

        Public Shadows Property CustomFormat As String
            Get
                Return _customFormat
            End Get
            Set(value As String)
                _customFormat = value
                If Not _isNull Then MyBase.CustomFormat = value
            End Set
        End Property

        Public Shadows Property Value As Object
            Get
                If _isNull Then Return DBNull.Value
                Return MyBase.Value
            End Get
            Set(value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    _isNull = True
                    ' A custom format of a single space renders the field blank without changing
                    ' the base Value.
                    MyBase.Format = DateTimePickerFormat.Custom
                    MyBase.CustomFormat = " "
                Else
                    _isNull = False
                    MyBase.Format = _format
                    MyBase.CustomFormat = _customFormat
                    ' CDate throws for a value that is neither a date nor convertible to one,
                    ' leaving _isNull already False.
                    MyBase.Value = CDate(value)
                End If
            End Set
        End Property

        Protected Overrides Sub OnValueChanged(eventargs As EventArgs)
            ' A user pick made while blank clears the empty state before listeners run, so a
            ' handler reading Value gets the date, not DBNull.
            If _isNull Then
                _isNull = False
                MyBase.Format = _format
                MyBase.CustomFormat = _customFormat
            End If
            MyBase.OnValueChanged(eventargs)
        End Sub
    End Class
End Namespace
