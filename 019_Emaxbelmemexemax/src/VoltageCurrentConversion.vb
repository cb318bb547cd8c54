' Converts voltage or current magnitudes between linear values and decibels. There are
' single-value conversions in both directions, plus array overloads that apply the decibel
' conversion element by element. Results that cannot be computed come back as 0 instead of
' propagating.
Imports System.Math
Imports ZenroLin.belmemex.emax

Public Class VoltageCurrentConversion
    ''' <summary>
    ''' Computes log10(value) times DBScaleFactor using natural logs: value 100 with the default 20
    ''' gives 2 × 20 = 40. Zero gives −Infinity and negatives give NaN, and both return 0.
    ''' </summary>
    Public Shared Function ConvertToDecibelVC(value As Double, Optional DBScaleFactor As Integer = 20) As Double
        Try
            Dim ans As Double = Log(value)

            If Double.IsInfinity(ans) Or Double.IsNaN(ans) Then
                Return 0
            End If

            Return ans / Log(10) * DBScaleFactor
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
        Return 0
    End Function

    Public Shared Function ConvertArrayToDecibelVC(ByRef DataToConvert As Single(), ByRef returnData() As Single) As Boolean
        Try
            ' Size is the upper bound plus one, so an empty input yields an empty result. A
            ' Nothing input throws inside the Try, which returns False and leaves returnData
            ' untouched.
            Dim dataSize As Integer = DataToConvert.GetUpperBound(0) + 1
            Dim Arr(dataSize - 1) As Single   'return array of dB with dimension values the same as raw log scale data

            For i As Integer = 0 To dataSize - 1
                Arr(i) = ConvertToDecibelVC(DataToConvert(i))
            Next
            returnData = Arr

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Same conversion for Integer samples, each widened to Double before the logarithm.
    ''' </summary>
    Public Shared Function ConvertArrayToDecibelVC(ByRef DataToConvert As Integer(), ByRef returnData() As Single) As Boolean
        Try
            Dim dataSize As Integer = DataToConvert.GetUpperBound(0) + 1
            Dim Arr(dataSize - 1) As Single   'return array of dB with dimension values the same as raw log scale data

            For i As Integer = 0 To dataSize - 1
                Arr(i) = ConvertToDecibelVC(DataToConvert(i))
            Next
            returnData = Arr

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Inverse of ConvertToDecibelVC: 40 with factor 20 gives 10^2 = 100. Inputs of exactly 0,
    ''' infinity or NaN return 0 early and skip LogCalculation. Otherwise the result, or 0 after a
    ''' caught exception, is logged under DataMode.
    ''' </summary>
    Public Shared Function ConvertToLinearVC(value As Double, Optional DBScaleFactor As Integer = 20, Optional DataMode As Mode = Mode.Undefined) As Double
        Dim ex As Exception
        Try
            If value = 0 Or Double.IsInfinity(value) Or Double.IsNaN(value) Then
                Return 0
            End If

            ConvertToLinearVC = Pow(10, (value / DBScaleFactor))
        Catch ex
            Debug.DisplayError(ex, "")
        End Try
        EmaxCalculations.LogCalculation("ConvToLinearVC", ConvertToLinearVC, DataMode)
        Return ConvertToLinearVC
    End Function

End Class
