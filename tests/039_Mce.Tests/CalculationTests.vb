''' <summary>
''' The calculations the MCE tests rest on, from component "1"'s own classes, against values worked
''' out by hand: temperature correction, imbalance, PI/DA smoothing and ratios.
''' </summary>
Public Class CalculationTests
    Private ReadOnly _mce As New McePart

    Private Function ToGroundCorrected(megohms As Single, celsius As Single) As Single
        Dim args() As Object = {megohms, 0.0F, celsius, "", False}
        _mce.CallShared("Mce.belmemex.mce.ResistanceCalculations", "CalculateResToGNDCorrected", args)
        Return CSng(args(1))
    End Function

    <Fact>
    Public Sub ResistanceToGround_IsCorrectedTo40Degrees_DoublingEvery10Degrees()
        ' 100 MΩ measured at 50 °C: 100 × 2^((50 - 40) / 10) = 200.
        Assert.Equal(200.0F, ToGroundCorrected(100, 50))
        ' At 30 °C: 100 × 2^-1 = 50 (below 100 kept to one decimal).
        Assert.Equal(50.0F, ToGroundCorrected(100, 30))
        ' At 45 °C: 100 × 2^0.5 = 141.42, whole megohms from 100 to 500: 141.
        Assert.Equal(141.0F, ToGroundCorrected(100, 45))
        ' From 1000 up in hundreds: 1000 × 2^(20.5/10) = 4141.1 → 4100.
        Assert.Equal(4100.0F, ToGroundCorrected(1000, 60.5))
        ' Exactly 40 °C leaves the reading as it is.
        Assert.Equal(123.456F, ToGroundCorrected(123.456F, 40))
    End Sub

    <Fact>
    Public Sub PhaseToPhaseResistance_IsCorrectedWithTheCopperConstant_ToTheSectionsWindingTemperature()
        ' Section 3 (cold winding 25 °C): 10 Ω at 20 °C × (234.5 + 25) / (234.5 + 20) = 10.1965.
        Dim args() As Object = {10.0F, 0.0F, 20.0F, 3}
        _mce.CallShared("Mce.belmemex.mce.ResistanceCalculations", "CalculateResPhToPhCorrected", args)
        Assert.Equal(10.1965, CDbl(args(1)), 3)
        ' Other sections (40 °C): 10 × 274.5 / 254.5 = 10.7859.
        args = {10.0F, 0.0F, 20.0F, 1}
        _mce.CallShared("Mce.belmemex.mce.ResistanceCalculations", "CalculateResPhToPhCorrected", args)
        Assert.Equal(10.7859, CDbl(args(1)), 3)
    End Sub

    <Fact>
    Public Sub Imbalance_IsTheLargestDeviationFromTheMean_InPercent()
        ' Mean of 10, 10.5, 9.5 is 10; the first largest deviation (10.5) is 0.5, 5 %.
        Assert.Equal(5.0F, CSng(_mce.CallShared("Mce.ClsCalc", "calc_imbalance", 10.0F, 10.5F, 9.5F)), 3)
        ' 12, 12, 15: mean 13, largest deviation 2 → 15.385 %.
        Assert.Equal(15.385F, CSng(_mce.CallShared("Mce.ClsCalc", "calc_imbalance", 12.0F, 12.0F, 15.0F)), 3)
        ' Balanced phases: 0 %; no reading at all: the marker 999.9 instead of a division by zero.
        Assert.Equal(0.0F, CSng(_mce.CallShared("Mce.ClsCalc", "calc_imbalance", 7.0F, 7.0F, 7.0F)))
        Assert.Equal(999.9F, CSng(_mce.CallShared("Mce.ClsCalc", "calc_imbalance", 0.0F, 0.0F, 0.0F)))
    End Sub

    <Fact>
    Public Sub PIReadings_AreSmoothedFrom20000Megohms_AndLeftAsTheyAreBelow()
        Dim readings() As Single = {1000.0F, 1200.0F, 30000.0F, 31000.0F, 32000.0F}
        Dim started As Boolean = False
        Dim count As Integer = 0
        Dim smoothed As New List(Of Single)
        For i As Integer = 0 To readings.Length - 1
            Dim args() As Object = {i, readings, started, count}
            smoothed.Add(CSng(_mce.CallShared("Mce.ClsCalc", "PiDaAveraging", args)))
            started = CBool(args(2))
            count = CInt(args(3))
        Next
        ' Below 20000 MΩ a reading stands alone.
        Assert.Equal(1000.0F, smoothed(0))
        Assert.Equal(1200.0F, smoothed(1))
        ' From 20000 on the newest readings are averaged (weight 1 each for the five newest):
        ' (30000 + 31000) / 2 and (30000 + 31000 + 32000) / 3.
        Assert.Equal(30500.0F, smoothed(3))
        Assert.Equal(31000.0F, smoothed(4))
    End Sub

    <Fact>
    Public Sub PolarizationIndexAndDARatio_AreTheSmoothedReadingRatios()
        ' The PI run of the DC combo test: row 1 of the results holds the smoothed readings, one
        ' every 5 s: index 5 is 30 s, 11 is 60 s, 119 is 600 s.
        Dim refs As ReferenceObjects = ReferenceObjects.CreateReferenceObject(_mce.Form)
        Dim store As Object = Activator.CreateInstance(_mce.TypeOf_("Mce.belmemex.mce.MceTestDataStore"))
        Dim results(1, 119) As Single
        results(1, 5) = 800
        results(1, 11) = 1000
        results(1, 119) = 2500
        store.TestResults = results
        Dim updater As Object = Activator.CreateInstance(_mce.TypeOf_("Mce.belmemex.mce.TestStatusUpdater"))
        Dim pi As Object = Activator.CreateInstance(_mce.TypeOf_("Mce.belmemex.mce.PolarizationIndexTest"), refs, updater)
        pi.GetType.GetField("_data", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(pi, store)

        Invoke(pi, "CalcDARatio")
        Invoke(pi, "CalcPIIndex")

        ' DA = R(60 s) / R(30 s) = 1000 / 800; PI = R(600 s) / R(60 s) = 2500 / 1000.
        Assert.Equal(1.25, CDbl(store.FinalDARatio), 3)
        Assert.Equal(2.5, CDbl(store.FinalPolarIndex), 3)

        ' A run that did not complete passes its data status on instead of a ratio.
        store.PIDataStatus = 3
        Invoke(pi, "CalcPIIndex")
        Assert.Equal("3", CStr(store.FinalPolarIndex))
    End Sub

End Class
