Imports System.Drawing

Namespace belmemex.util

    Partial Public Class General

        ''' <summary>The size a text takes when drawn with the font (whole pixels, rounded up; it widens to SizeF where a caller keeps one).</summary>
        Public Shared Function MeasureDisplayStringWidth(ByVal graphics As Graphics, ByVal text As String, ByVal font As Font) As Size
            If String.IsNullOrEmpty(text) Then Return Size.Empty
            Return Size.Ceiling(graphics.MeasureString(text, font))
        End Function

    End Class

End Namespace
