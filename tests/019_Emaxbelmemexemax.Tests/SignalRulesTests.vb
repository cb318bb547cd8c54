''' <summary>
''' The rules a capture goes through before the calculations: counts to volts and amps (RawDataAdjustment),
''' and the user's corrections, swapped and inverted channels (SignalModification).
''' </summary>
Public Class SignalRulesTests
    Private Shared ReadOnly Adjustment As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.RawDataAdjustment")
    Private Shared ReadOnly Signals As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.SignalModification")
    Private Const RotorEvaluation As Integer = 14
    Private Const DynamicEccentricity As Integer = 110

    Private Shared Function Invoke(type As Type, method As String, args As Object()) As Object
        Dim candidates = type.GetMethods().Where(Function(m) m.Name = method AndAlso m.GetParameters().Length >= args.Length).ToList()
        Dim target = candidates.First()
        Dim full(target.GetParameters().Length - 1) As Object
        For i = 0 To full.Length - 1
            full(i) = If(i < args.Length, args(i), Type.Missing)
        Next
        Dim result = target.Invoke(Nothing, Reflection.BindingFlags.OptionalParamBinding, Nothing, full, Nothing)
        For i = 0 To args.Length - 1
            args(i) = full(i)
        Next
        Return result
    End Function

    <Fact>
    Public Sub PowerCounts_PlusTheOffset_TimesTransformerOverScale_ChannelByChannel()
        ' One sample: V1, I1, V2, I2, V3, I3 in counts.
        Dim raw As Integer() = {1000, 200, 1010, 210, 1020, 220}
        Dim args As Object() = {raw, Nothing, 10.0, 5.0, 2.0, 100.0, 50.0, 20.0, CSng(5), CSng(2), CSng(10), CSng(20)}
        Assert.True(CBool(Invoke(Adjustment, "AdjustPowerData", args)))
        Dim adjusted = CType(args(1), Double())
        ' Volts: (count + 20) * PT 2 / scale (counts a volt); amps: (count + 10) * CT 5 / scale (counts an amp), as the in-rush code scales.
        Dim expected = {(1000 + 20) * 2 / 10, (200 + 10) * 5 / 100, (1010 + 20) * 2 / 5, (210 + 10) * 5 / 50, (1020 + 20) * 2 / 2, (220 + 10) * 5 / 20}
        For i = 0 To 5
            Assert.Equal(expected(i), adjusted(i), 9)
        Next
    End Sub

    <Fact>
    Public Sub Correction_SwapsTwoCurrents_AndInvertsTheOneChosen()
        ' Three samples of Ia, Ib, Ic.
        Dim data As Array = New Integer() {1, 2, 3, 11, 12, 13, 21, 22, 23}
        Dim swap_args As Object() = {RotorEvaluation, 2, data}
        Assert.True(CBool(Invoke(Signals, "Swap2Signals", swap_args)))
        Assert.Equal(New Integer() {1, 3, 2, 11, 13, 12, 21, 23, 22}, CType(swap_args(2), Integer()))

        Dim invert_args As Object() = {RotorEvaluation, swap_args(2), 1}
        Assert.True(CBool(Invoke(Signals, "InvertSelectedSignals", invert_args)))
        Assert.Equal(New Integer() {-1, 3, 2, -11, 13, 12, -21, 23, 22}, CType(invert_args(1), Integer()))
    End Sub

    <Fact>
    Public Sub Correction_OnADynamicEccentricityCapture_InvertsTheChosenCurrentOnly()
        ' Two samples of V1, Ia, V2, Ib, V3, Ic, the layout the formatter gives this test type.
        Dim data As Array = New Integer() {100, 1, 200, 2, 300, 3, 110, 11, 210, 12, 310, 13}
        Dim invert_args As Object() = {DynamicEccentricity, data, 1}
        Assert.True(CBool(Invoke(Signals, "InvertSelectedSignals", invert_args)))
        Assert.Equal(New Integer() {100, -1, 200, 2, 300, 3, 110, -11, 210, 12, 310, 13}, CType(invert_args(1), Integer()))
    End Sub

    <Fact>
    Public Sub DcSweep_SavedCurrentSamples_AreReadBackInOrder()
        ' The current channel (type 23) of a saved DC sweep (test type 203), as the saved test is reloaded.
        Dim saved As New DataSet
        Dim table = saved.Tables.Add("q_belmemex_test_raw_data")
        table.Columns.Add("belmemex_mloc_type_id", GetType(Integer))
        table.Columns.Add("raw_data", GetType(Object))
        table.Rows.Add(23, New Single() {10, 20, 30})
        Dim args As Object() = {saved, Nothing, 203}
        ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.RawDataFormatter").GetMethod("FomatPowerRawData").Invoke(Nothing, args)
        Assert.Equal(New Integer() {10, 20, 30}, CType(args(1), Integer()))
    End Sub
End Class
