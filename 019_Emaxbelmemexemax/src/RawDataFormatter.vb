''' <summary>
''' Turns per-channel Single arrays stored in a DataSet into one interleaved Integer array, with one
''' group of values per sample. Both methods read channels through DatasetValueRetriever.GetRawData,
''' size RawData from a channel's upper bound, and write each channel into its fixed slot at sample
''' * group size + slot. Values are converted with CInt, which rounds halves to even and throws on
''' values outside Integer range. A channel that is Nothing leaves its slots at the zero that ReDim
''' gives them, and when no size can be found RawData is left as the caller passed it.
''' FomatCurrentRawData builds Ia, Ib, Ic triples; FomatPowerRawData builds V1, Ia, V2, Ib, V3, Ic
''' sextets, or a plain current copy for DC sweeps.
''' </summary>
Public Class RawDataFormatter

    Public Shared Sub FomatCurrentRawData(ByRef TestData As DataSet, ByRef RawData() As Integer)
        Dim CurrentA() As Single = Nothing
        Dim CurrentB() As Single = Nothing
        Dim CurrentC() As Single = Nothing

        Dim DSR = New DatasetValueRetriever(TestData)
        DSR.GetRawData(DataSetDataTypeId.CurrentA, CurrentA)
        DSR.GetRawData(DataSetDataTypeId.CurrentB, CurrentB)
        DSR.GetRawData(DataSetDataTypeId.CurrentC, CurrentC)

        ' CurrentA alone sets the sample count; CurrentB and CurrentC are read up to the same
        ' upper bound, so they must hold at least as many samples.
        If Not CurrentA Is Nothing Then
            Dim u_bound As Int64 = UBound(CurrentA)
            Dim step_num As Integer = 3

            ' Three slots per sample: with 2 samples UBound is 1, so RawData gets 6 elements laid
            ' out Ia0, Ib0, Ic0, Ia1, Ib1, Ic1, and sample 1's Ic lands at 1*3+2 = 5.
            ReDim RawData(((u_bound + 1) * 3) - 1)

            If Not CurrentA Is Nothing Then
                For i As Integer = 0 To u_bound
                    RawData(i * step_num + 0) = CInt(CurrentA(i))  'Ia
                Next
            End If

            If Not CurrentB Is Nothing Then
                For i As Integer = 0 To u_bound
                    RawData(i * step_num + 1) = CInt(CurrentB(i))  'Ib
                Next
            End If

            If Not CurrentC Is Nothing Then
                For i As Integer = 0 To u_bound
                    RawData(i * step_num + 2) = CInt(CurrentC(i))  'Ic
                Next
            End If
        End If

        CurrentA = Nothing
        CurrentB = Nothing
        CurrentC = Nothing
    End Sub

    Public Shared Sub FomatPowerRawData(TestData As DataSet, ByRef RawData() As Integer, Optional testType As Integer = TestTypes.Startup)
        Dim arraySizeUBound As Int64

        Dim Voltage1() As Single = Nothing 'pdmavbl.vbl
        Dim CurrentA() As Single = Nothing
        Dim Voltage2() As Single = Nothing 'pdmavbl.vbl2
        Dim CurrentB() As Single = Nothing
        Dim Voltage3() As Single = Nothing 'pdmavbl.vbl3
        Dim CurrentC() As Single = Nothing

        Dim DSR = New DatasetValueRetriever(TestData)
        Select Case (testType)
            Case TestTypes.Startup, TestTypes.DynamicEccentricity, TestTypes.UnbalancedVoltage
                DSR.GetRawData(DataSetDataTypeId.Voltage1, Voltage1)
                DSR.GetRawData(DataSetDataTypeId.Voltage2, Voltage2)
                DSR.GetRawData(DataSetDataTypeId.Voltage3, Voltage3)
                DSR.GetRawData(DataSetDataTypeId.CurrentA, CurrentA)
                DSR.GetRawData(DataSetDataTypeId.CurrentB, CurrentB)
                DSR.GetRawData(DataSetDataTypeId.CurrentC, CurrentC)
            ' DC sweep output is CurrentA alone, copied one value per element with no
            ' interleaving, and the method returns before the six-channel sizing below.
            Case TestTypes.DCSweep
                DSR.GetRawData(DataSetDataTypeId.CurrentA, CurrentA)

                If Not CurrentA Is Nothing Then
                    ReDim RawData(UBound(CurrentA) + 1 - 1)

                    For i As Integer = 0 To UBound(CurrentA)
                        RawData(i) = CInt(CurrentA(i))
                    Next
                End If
                Exit Sub
            Case Else
                DSR.GetRawData(DataSetDataTypeId.Voltage1, Voltage1)
                DSR.GetRawData(DataSetDataTypeId.Voltage2, Voltage2)
                DSR.GetRawData(DataSetDataTypeId.Voltage3, Voltage3)
                DSR.GetRawData(DataSetDataTypeId.CurrentA, CurrentA)
                DSR.GetRawData(DataSetDataTypeId.CurrentB, CurrentB)
                DSR.GetRawData(DataSetDataTypeId.CurrentC, CurrentC)
        End Select

        ' Takes the sample count from the first present channel in slot order V1, Ia, V2, Ib, V3,
        ' Ic. The test is > 0, so a one-sample channel (UBound 0) is passed over, and if every
        ' channel is missing or single-sample nothing is written.
        For i As Integer = 0 To 5
            If (arraySizeUBound > 0) Then Exit For
            Select Case i
                Case 0
                    If Not Voltage1 Is Nothing Then arraySizeUBound = UBound(Voltage1)
                Case 1
                    If Not CurrentA Is Nothing Then arraySizeUBound = UBound(CurrentA)
                Case 2
                    If Not Voltage2 Is Nothing Then arraySizeUBound = UBound(Voltage2)
                Case 3
                    If Not CurrentB Is Nothing Then arraySizeUBound = UBound(CurrentB)
                Case 4
                    If Not Voltage3 Is Nothing Then arraySizeUBound = UBound(Voltage3)
                Case 5
                    If Not CurrentC Is Nothing Then arraySizeUBound = UBound(CurrentC)
            End Select
        Next i

        If (arraySizeUBound > 0) Then
            Dim step_num As Integer = 6
            ' Six slots per sample: with 3 samples UBound is 2, giving 18 elements, and sample 2's
            ' CurrentB goes to 2*6+3 = 15. Each present channel is read up to this bound.
            ReDim RawData(((arraySizeUBound + 1) * 6) - 1)

            If Not Voltage1 Is Nothing Then
                For i As Integer = 0 To arraySizeUBound
                    RawData(i * step_num + 0) = CInt(Voltage1(i))
                Next
            End If

            If Not CurrentA Is Nothing Then
                For i As Integer = 0 To arraySizeUBound
                    RawData(i * step_num + 1) = CInt(CurrentA(i))
                Next
            End If

            If Not Voltage2 Is Nothing Then
                For i As Integer = 0 To arraySizeUBound
                    RawData(i * step_num + 2) = CInt(Voltage2(i))
                Next
            End If

            If Not CurrentB Is Nothing Then
                For i As Integer = 0 To arraySizeUBound
                    RawData(i * step_num + 3) = CInt(CurrentB(i))
                Next
            End If

            If Not Voltage3 Is Nothing Then
                For i As Integer = 0 To arraySizeUBound
                    RawData(i * step_num + 4) = CInt(Voltage3(i))
                Next
            End If

            If Not CurrentC Is Nothing Then
                For i As Integer = 0 To arraySizeUBound
                    RawData(i * step_num + 5) = CInt(CurrentC(i))
                Next
            End If
        End If

        Voltage1 = Nothing 'pdmavbl.vbl
        CurrentA = Nothing
        Voltage2 = Nothing 'pdmavbl.vbl2
        CurrentB = Nothing
        Voltage3 = Nothing 'pdmavbl.vbl3
        CurrentC = Nothing

    End Sub

End Class
