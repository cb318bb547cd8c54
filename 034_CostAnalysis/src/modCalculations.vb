' Turns motor nameplate and measured values into load, torque, efficiency, power factor, current,
' energy cost and payback figures, each function a stateless formula over its arguments.
' Parameters line up so results feed one another: shaft kW feeds input kW and load fraction,
' square-root efficiency scales usage and demand charges, two annual costs give savings, and
' savings with total cost give payback and capital recovery. Most results pass through TestRange
' so zero divisors yield 0 rather than NaN.
Imports System.Math
Module modCalculations
    Public Function calcShaftOutputKW(ByVal outputHP As Double) As Double
        ' 0.746 kW per horsepower, so 10 HP gives 7.46 kW.
        calcShaftOutputKW = 0.746 * outputHP
    End Function
    Public Function calcKWInput(ByVal fullLoadkWShaftOutput As Double, ByVal FLEfficiency As Double) As Double
        ' Efficiency is a fraction: 7.46 kW at 0.9 gives about 8.29 kW; zero efficiency gives
        ' positive infinity, which TestRange keeps.
        calcKWInput = TestRange(fullLoadkWShaftOutput / FLEfficiency)
    End Function
    Public Function calcPercentFullLoad(ByVal nameplateOutputShaft As Double, ByVal outputShaftMeasured As Double) As Double
        ' Yields a fraction, not a percent: 5.6 measured over 7.46 nameplate gives about 0.75.
        calcPercentFullLoad = TestRange(outputShaftMeasured / nameplateOutputShaft)
    End Function
    Public Function calcEstimated_Efficiency(ByVal FLEfficiency As Double, ByVal Effeciency As Double) As Double
        Dim rVal As Double
        rVal = FLEfficiency / Effeciency
        calcEstimated_Efficiency = TestRange(rVal)
    End Function
    Public Function calcTorque(ByVal outputHP As Double, ByVal speed As Double) As Double
        ' 5252 relates horsepower and rpm to lb-ft torque: 10 HP at 1750 rpm gives about 30.0.
        calcTorque = TestRange(outputHP * 5252.0# / speed)
    End Function
    Public Function calcTorqueExisting(ByVal percentFullLoad As Double, ByVal outputHP As Double, ByVal speedNameplate As Double) As Double
        ' Same formula scaled by load fraction: 0.75 of the 30.0 example gives about 22.5.
        calcTorqueExisting = TestRange(percentFullLoad * outputHP * 5252.0# / speedNameplate)
    End Function
    Public Function calcAnnualEnergyUsage(ByVal totalHours As Double, ByVal totalKW As Double, Optional ByVal sqrRootEfficiency As Double = 1.0#) As Double
        ' The factor defaults to 1, giving plain hours times kW: 8760 h at 8.29 kW is about 72,620
        ' kWh.
        calcAnnualEnergyUsage = totalHours * sqrRootEfficiency * totalKW
    End Function
    Public Function calcAnnualDemandCharges(ByVal totalKW As Double, ByVal monthlyDemand As Double, ByVal peakDemandMonths As Double, Optional ByVal sqrRootEfficiency As Double = 1.0#) As Double
        ' 8.29 kW at 10 per kW-month over 12 months gives 994.8.
        calcAnnualDemandCharges = (totalKW * sqrRootEfficiency) * monthlyDemand * peakDemandMonths
    End Function
    Public Function calcTotalAnnualEnergyCost(ByVal annEnergyUsage As Double, ByVal energyPrice As Double, ByVal annualDemand As Double) As Double
        calcTotalAnnualEnergyCost = annEnergyUsage * energyPrice + annualDemand
    End Function
    Public Function calcFinalCostOfMotor(ByVal cost As Double, ByVal discount As Double) As Double
        ' Discount is a fraction: 1000 with 0.2 gives 800.
        calcFinalCostOfMotor = cost * (1 - discount)
    End Function
    Public Function calcSquareRootEfficiency(ByVal percFullLoad As Double, ByVal FLEfficiency As Double) As Double
        ' Load 0.64 and efficiency 0.9 give 0.8 × 0.9 = 0.72.
        calcSquareRootEfficiency = Pow(percFullLoad, 0.5#) * FLEfficiency
    End Function
    Public Function calcAnnualEnergySavings(ByVal existingTotalAnnEnergyCost As Double, ByVal replacementTotalAnnEnergyCost As Double) As Double
        ' Positive when the replacement costs less per year.
        calcAnnualEnergySavings = existingTotalAnnEnergyCost - replacementTotalAnnEnergyCost
    End Function
    Public Function calcTotalCost(ByVal finalCost As Double, ByVal removalOrInstallCost As Double, ByVal rebate As Double, ByVal misc As Double) As Double
        calcTotalCost = finalCost + removalOrInstallCost - rebate + misc
    End Function
    Public Function calcSimplePayback(ByVal totalCost As Double, ByVal annEnergySavings As Double) As Single
        ' Zero savings returns 0 instead of dividing.
        If annEnergySavings = 0 Then
            Return 0
        End If

        'The Simple Payback Period is calculated using the following simple formula:
        'Number of years to recover the cost of the investment = Total cost / Annual energy savings
        'If the value of the Simple Payback Period is negative, the field is set to zero.

        Dim s As Single = totalCost / annEnergySavings

        ' Negative whenever exactly one of cost and savings is negative.
        If s < 0 Then
            Return 0
        End If

        s = TestRange(s)
        Return s
    End Function
    Public Function calcCapitalRecovery(ByVal annEnergySavings As Double, ByVal interestRate As Double, ByVal totalCost As Double) As Double
        '********************
        '1.	Calculate the Capital Recovery Fraction F which is   F= (D/(D-(B*total_costs)))
        '2.	Calculate the value n using the equation n =  ( ( ln[F] / ln[1+B])).
        '       Note: If an error occurs, n will be set to 0.
        '*********************

        Dim F As Double
        Dim n As Object

        Try
            ' With savings 500, rate 0.05 and cost 1500, F = 500/425 ≈ 1.176.
            F = (annEnergySavings / (annEnergySavings - interestRate * totalCost))
            ' Continuing, ln 1.176 / ln 1.05 ≈ 3.33 years. Double division does not throw: a zero
            ' rate gives 0/0, and a negative F gives NaN, both becoming 0 in TestRange; a zero
            ' denominator in F gives infinity, which is kept.
            n = ((Log(F)) / (Log(1 + interestRate)))

            ' Comparing NaN is false, so NaN skips this and reaches TestRange.
            If n < 0 Then
                Return 0
            End If

            n = TestRange(n)
        Catch ex As Exception
            Return 0.0#
        End Try

        Return n
    End Function
    Public Function calcEstimated_PowerFactor(ByVal nameplateVoltage As Double, ByVal nameplatePowerFactor As Double, ByVal estFLKwShaftOutput As Double, ByVal estFLkWInput As Double, ByVal estVoltage As Double) As Double
        Dim estVoltVar As Double
        ' Fractional deviation from nameplate: 440 V against 460 V gives about -0.0435.
        estVoltVar = (estVoltage - nameplateVoltage) / nameplateVoltage

        Dim frac2 As Double
        ' At nameplate voltage the polynomial reduces to -0.0005.
        frac2 = 3.0861 * Pow(estVoltVar, 5) + 47.63 * Pow(estVoltVar, 4) + 0.5916 * Pow(estVoltVar, 3) - 3.487 * Pow(estVoltVar, 2) - 0.7635 * estVoltVar - 0.0005

        Dim result As Double

        ' At nameplate voltage this is the efficiency-style ratio times power factor plus 0.0295.
        result = nameplatePowerFactor * estFLKwShaftOutput / estFLkWInput + frac2 + 0.03

        result = TestRange(result)
        calcEstimated_PowerFactor = result
    End Function
    Public Function calcEstimated_FullLoadKWInput(ByVal nameplateVoltage As Double, ByVal nameplateFLEfficiency As Single, ByVal estFLKWShaftOutput As Double, ByVal estVoltage As Double) As Double
        Dim estVoltVar As Double
        estVoltVar = (estVoltage - nameplateVoltage) / nameplateVoltage

        'this formula was found on the canmet tab
        Dim frac1 As Double
        ' At nameplate voltage this is -0.0008, cancelling the +0.0008 below so the nameplate
        ' efficiency is used unchanged.
        frac1 = 2.2312 * Pow(estVoltVar, 5) + 31.169 * Pow(estVoltVar, 4) - 1.342 * Pow(estVoltVar, 3) - 2.1103 * Pow(estVoltVar, 2) + 0.0791 * estVoltVar - 0.0008

        Dim result As Double
        result = estFLKWShaftOutput / (nameplateFLEfficiency + 0.0008 + frac1)

        result = TestRange(result)
        calcEstimated_FullLoadKWInput = result
    End Function
    Public Function calcEstimated_CurrentFLA(ByVal estFLKWInput As Double, ByVal estPowerFactor As Single, ByVal estVoltage As Double) As Double
        ' Three-phase current: 8.29 kW, power factor 0.85, 460 V gives about 12.2 A.
        calcEstimated_CurrentFLA = ((1000 * (estFLKWInput / estPowerFactor)) / (Sqrt(3) * estVoltage))
        calcEstimated_CurrentFLA = TestRange(calcEstimated_CurrentFLA)
    End Function
    Public Function calcEstimated_Speed(ByVal ratedSpeed As Double, ByVal synchronousSpeed As Single, ByVal estPercentFullLoad As Single) As Double
        ' Linear slip interpolation: synchronous 1800, rated 1750, load 0.5 gives 1775 rpm; not
        ' passed through TestRange.
        calcEstimated_Speed = synchronousSpeed - (synchronousSpeed - ratedSpeed) * estPercentFullLoad
    End Function
    Public Function calcEstimated_FullLoadEfficiency(ByVal nameplateVoltage As Double, ByVal nameplateEfficiency As Double, ByVal nameplateSpeed As Double, ByVal estSpeed As Double, ByVal estVoltage As Double) As Double
        Dim estVoltVar As Single
        estVoltVar = (estVoltage - nameplateVoltage) / nameplateVoltage

        Dim frac1 As Double
        frac1 = 2.2312 * Pow(estVoltVar, 5) + 31.169 * Pow(estVoltVar, 4) - 1.342 * Pow(estVoltVar, 3) - 2.1103 * Pow(estVoltVar, 2) + 0.0791 * estVoltVar - 0.0008

        Dim result

        ' Log10 of the speed ratio is 0 at equal speeds, leaving nameplate efficiency plus the
        ' voltage terms; Abs keeps Pow from NaN on negative logs, and a zero estimated speed
        ' drives the result to negative infinity, which TestRange returns as 0.
        result = nameplateEfficiency - nameplateEfficiency * Pow(Abs(Log10(Abs(estSpeed / nameplateSpeed))), 0.482) + 0.0008 + frac1

        result = TestRange(result)
        calcEstimated_FullLoadEfficiency = result
    End Function
    Public Function calcEstimated_Torque(ByVal nameplateOutputHP As Double, ByVal nameplateSpeed As Double, ByVal estSpeed As Double, ByVal estPercentFullLoad As Double) As Double
        ' The divisor is nameplate speed squared over estimated speed; at equal speeds this
        ' matches calcTorqueExisting.
        calcEstimated_Torque = TestRange(estPercentFullLoad * nameplateOutputHP * 5252.0# / (nameplateSpeed / estSpeed * nameplateSpeed))
    End Function
    Public Function calcNameplate_VoltageVariation(ByVal nameplateVoltage As Double, ByVal estVoltage As Double) As Single
        ' The Double result is narrowed to Single on return.
        calcNameplate_VoltageVariation = TestRange((estVoltage - nameplateVoltage) / nameplateVoltage)
    End Function
    Public Function calcEstimated_FullLoadKWShaftOutput(ByVal estOutputShaftHP As Double) As Double
        calcEstimated_FullLoadKWShaftOutput = 0.746 * estOutputShaftHP
    End Function

    ''' <summary>
    ''' NaN and negative infinity become 0, positive infinity is kept, and every finite value,
    ''' negative included, passes unchanged.
    ''' </summary>
    Public Function TestRange(ByVal num As Double) As Double
        If Double.IsNaN(num) Then
            Return 0.0
        ElseIf Double.IsNegativeInfinity(num) Then
            Return 0.0
        ElseIf Double.IsPositiveInfinity(num) Then
            Return Double.PositiveInfinity
        End If

        Return num
    End Function
End Module
