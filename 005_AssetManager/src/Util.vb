' Small string and number helpers used by the history grid and related code: trimming path
' segments, turning "r,g,b" colour text into an RGB integer, building a decimal format mask and
' testing whether a value parses as a number.
Option Explicit On

Imports belmemex.util

Public Class Util

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Drops the last numnerOfStepsBack path segments. For example, a\b\c\d with "1" splits into
    ''' four parts, loops i from 0 to 2 and gives a\b\c; with "0" the whole path comes back.
    ''' </summary>
    Public Function chopTopOfPath(path As String, numnerOfStepsBack As String) As String
        Dim path_parts As String() = path.Split(System.IO.Path.DirectorySeparatorChar)

        Dim i As Integer
        Dim new_path As String = ""
        For i = 0 To path_parts.Length - (CDbl(numnerOfStepsBack) + 1)
            If i > 0 Then new_path &= System.IO.Path.DirectorySeparatorChar
            new_path &= path_parts(i)
        Next

        If new_path Is Nothing Then
            Return Nothing
        Else
            Return new_path
        End If

    End Function


    'convert RGB string "255,0,0" in registry to integer used by vb System.Color.RGB(r,g,b)
    Public Function convertRGBStringToInteger(display_color As String) As Integer

        Dim a_array() As String = Split(display_color, ",")

        Dim ia As Integer = CInt(a_array(0))
        Dim ja As Integer = CInt(a_array(1))
        Dim ka As Integer = CInt(a_array(2))
        Return RGB(ia, ja, ka)

    End Function

    'Added to support the decimals setting in the user registry.
    Public Function trimToDecimalPosition(ByVal number As Integer) As String
        Dim format As String = "#."

        For i As Integer = 1 To number
            format += "#"
        Next

        Return format
    End Function

    ''' <summary>
    ''' Returns True when the value, after culture parsing, converts with CDbl, and False on any
    ''' exception.
    ''' </summary>
    Public Function isNumeric(value As Object) As Boolean

        Try
            Dim n = CDbl(MultiLang.ParseNumberToInvariantCulture(value))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
