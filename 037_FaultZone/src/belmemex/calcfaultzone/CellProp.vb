Namespace belmemex.calcfaultzone
''' <summary>
''' How one fault zone condition is shown: its severity rank, caption, background and text colours
''' (Win32 colour integers) and whether the text is bold. getSeverityCaption fills it.
''' </summary>
Public Class CellProp
    Public severity As Integer
    Public caption As String
    Public bgColor As Integer
    Public fgColor As Integer
    Public isBold As Boolean
End Class
End Namespace
