' Shared, stateless arithmetic that compares an existing electric motor with a replacement. It
' turns horsepower into kW, estimates load, efficiency, power factor, current, speed and torque
' from nameplate and measured values, and then derives annual energy and demand cost, savings,
' payback and capital recovery. Many methods return 0 early when a divisor is zero or negative,
' and many results pass through TestRange, which maps NaN and negative infinity to 0 but lets
' positive infinity through. The voltage variation from CalculateVoltageVariation feeds the
' efficiency, power-factor and percent-FLA polynomials, and CalculateSynchronousSpeed feeds
' CalculateBaseEfficiency inside CalculateEfficiency. Results chain forward: kW input and
' square-root efficiency feed energy usage and demand, their costs feed savings, and savings feed
' payback and capital recovery.
Option Explicit On
 
Namespace belmemex.costanalysis
    Public Class AssetCalculations


        ''' <summary>
        ''' Converts horsepower to kW at 0.746 kW per hp, so 10 hp gives 7.46 kW; there is no range
        ''' test, so NaN input comes back as NaN.
        ''' </summary>
        Public Shared Function calcShaftOutputKW(ByVal outputHP As Double) As Double
            'per email on 7/26/2010
            Return 0.746 * outputHP
        End Function
        ''' <summary>
        ''' Efficiency is a fraction, so 7.46 kW at 0.92 needs about 8.11 kW of input; a zero or
        ''' negative efficiency returns 0 instead of dividing.
        ''' </summary>
        Public Shared Function calcKWInput(ByVal fullLoadkWShaftOutput As Double, ByVal FLEfficiency As Double) As Double
            If FLEfficiency <= 0 Then
                Return 0
            End If
            Return TestRange(fullLoadkWShaftOutput / FLEfficiency)
        End Function
        ''' <summary>
        ''' Gives load as a fraction of nameplate output, so 5 kW measured on a 10 kW nameplate is
        ''' 0.5; a nameplate of zero or less returns 0.
        ''' </summary>
        Public Shared Function calcPercentFullLoad(ByVal nameplateOutputShaft As Double, ByVal outputShaftMeasured As Double) As Double
            If nameplateOutputShaft <= 0 Then
                Return 0
            End If
            Return TestRange(outputShaftMeasured / nameplateOutputShaft)
        End Function
        ''' <summary>
        ''' Returns the ratio of full-load efficiency to the given efficiency, or 0 when the divisor
        ''' is zero or negative.
        ''' </summary>
        Public Shared Function calcEstimated_Efficiency(ByVal FLEfficiency As Double, ByVal Efficiency As Double) As Double
            If Efficiency <= 0 Then
                Return 0
            End If
            Return TestRange(FLEfficiency / Efficiency)
        End Function
        ''' <summary>
        ''' Uses torque = hp × 5252 / rpm, so 10 hp at 1750 rpm gives about 30.01; a speed of zero
        ''' or less returns 0.
        ''' </summary>
        Public Shared Function calcTorque(ByVal outputHP As Double, ByVal speed As Double) As Double
            If speed <= 0 Then
                Return 0
            End If
            Return TestRange((outputHP * 5252) / speed)
        End Function
        ''' <summary>
        ''' Applies the same torque formula scaled by load fraction, so 0.5 × 10 hp at 1750 rpm
        ''' gives about 15.01.
        ''' </summary>
        Public Shared Function calcTorqueExisting(ByVal percentFullLoad As Double, ByVal outputHP As Double, ByVal speedNameplate As Double) As Double
            If speedNameplate <= 0 Then
                Return 0
            End If
            Return TestRange((percentFullLoad * outputHP * 5252) / speedNameplate)
        End Function
        ''' <summary>
        ''' The optional factor defaults to 1, which leaves plain hours × kW; 8760 h at 8.11 kW
        ''' gives about 71,044 kWh. No input is checked.
        ''' </summary>
        Public Shared Function calcAnnualEnergyUsage(ByVal totalHours As Double, ByVal totalKW As Double, Optional ByVal sqrRootEfficiency As Double = 1) As Double
            Return totalHours * sqrRootEfficiency * totalKW
        End Function
        ''' <summary>
        ''' Computes kW × factor × demand price per kW-month × months charged; 8.11 kW at 10 per kW
        ''' for 12 months gives 973.2.
        ''' </summary>
        Public Shared Function calcAnnualDemandCharges(ByVal totalKW As Double, ByVal monthlyDemand As Double, ByVal peakDemandMonths As Double, Optional ByVal sqrRootEfficiency As Double = 1) As Double
            Return totalKW * sqrRootEfficiency * monthlyDemand * peakDemandMonths
        End Function
        ''' <summary>
        ''' Adds energy cost to demand charges; 71,044 kWh at 0.10 plus 973.2 gives about 8,077.6.
        ''' </summary>
        Public Shared Function calcTotalAnnualEnergyCost(ByVal annEnergyUsage As Double, ByVal energyPrice As Double, ByVal annualDemand As Double) As Double
            Return (annEnergyUsage * energyPrice) + annualDemand
        End Function
        ''' <summary>
        ''' The discount is a fraction, so 1000 at 0.2 gives 800; a discount of 1 gives 0 and
        ''' anything above 1 gives a negative cost.
        ''' </summary>
        Public Shared Function calcFinalCostOfMotor(ByVal cost As Double, ByVal discount As Double) As Double
            Return cost * (1.0# - discount)
        End Function
        ''' <summary>
        ''' Takes the square root of load and multiplies it by efficiency, so 0.25 load at 0.92
        ''' gives 0.46; a negative load raised to 0.5 gives NaN, and no range test is applied.
        ''' </summary>
        Public Shared Function calcSquareRootEfficiency(ByVal percFullLoad As Double, ByVal FLEfficiency As Double) As Double
            Return CType(CType(percFullLoad, Double) ^ (1 / 2), Double) * FLEfficiency
        End Function
        ''' <summary>
        ''' A positive result means the replacement's annual cost is lower than the existing
        ''' motor's.
        ''' </summary>
        Public Shared Function calcAnnualEnergySavings(ByVal existingTotalAnnEnergyCost As Double, ByVal replacementTotalAnnEnergyCost As Double) As Double
            Return existingTotalAnnEnergyCost - replacementTotalAnnEnergyCost
        End Function
        ''' <summary>
        ''' Rebate is subtracted and misc is added after purchase plus installation, so 800 + 200 -
        ''' 100 + 50 gives 950.
        ''' </summary>
        Public Shared Function calcTotalCost(ByVal finalCost As Double, ByVal removalOrInstallCost As Double, ByVal rebate As Double, ByVal misc As Double) As Double
            Return (finalCost + removalOrInstallCost) - rebate + misc
        End Function
        ''' <summary>
        ''' Returns a Single; zero savings returns 0 before dividing, and a negative ratio (cost or
        ''' savings below zero) also returns 0.
        ''' </summary>
        Public Shared Function calcSimplePayback(ByVal totalCost As Double, ByVal annEnergySavings As Double) As Single
            If annEnergySavings = 0 Then
                Return 0
            End If
            ' Divides in Double and narrows to Single, so 950 / 400 gives 2.375.
            Dim result As Single = totalCost / annEnergySavings
            If result < 0 Then
                Return 0
            End If
            ' TestRange works on Double, and its result is narrowed back to the Single return
            ' type.
            Return TestRange(result)
        End Function
        ''' <summary>
        ''' Gives periods to recover cost when money is discounted: 400 savings, 0.05 rate and 950
        ''' cost give ln(400 / 352.5) / ln(1.05), about 2.59.
        ''' </summary>
        Public Shared Function calcCapitalRecovery(ByVal annEnergySavings As Double, ByVal interestRate As Double, ByVal totalCost As Double) As Double
            Dim result As Double

            Try
                'From Task 4345
                'The equation is: ln(annual cost saving/(annual cost saving - discount rate *
                'total cost))/ln(1+discount rate)

                Dim numerator As Double = annEnergySavings / (annEnergySavings - (interestRate * totalCost))
                ' When rate × cost reaches or exceeds savings, the log argument is negative or
                ' infinite. A zero rate gives ln(1) / ln(1) = 0/0 = NaN, which fails the < 0 test,
                ' and TestRange then turns it into 0.
                Dim final As Object = Math.Log(numerator) / Math.Log(1 + interestRate)
                ' final is an Object, so this comparison is late-bound; negative results are
                ' reported as 0.
                If final < 0 Then
                    result = 0
                    Return result
                End If
                result = TestRange(CType(final, Double))
            Catch ex As Exception
                result = 0
            End Try
            Return result
        End Function
        Public Shared Function calcEstimated_PowerFactor(ByVal nameplateVoltage As Double, ByVal nameplatePowerFactor As Double, _
                                        ByVal estFLKwShaftOutput As Double, ByVal estFLkWInput As Double, ByVal estVoltage As Double) As Double

            'added check
            If nameplateVoltage <= 0 Then
                Return 0
            End If
            ' A fraction of nameplate voltage, so 440 V on a 460 V nameplate gives about -0.0435.
            Dim voltVariation As Double = (estVoltage - nameplateVoltage) / nameplateVoltage
            ' The polynomial gives -0.0005 at zero variation and about +0.026 at -0.0435, so
            ' undervoltage raises the estimate.
            Dim powerFactorVariation As Double = CalculatePowerFactorVariation(voltVariation)

            ' At nominal voltage, 0.85 × 7.46 / 8.11 - 0.0005 + 0.03 gives about 0.811. A zero kW
            ' input produces infinity, which TestRange keeps.
            Dim result As Double = (nameplatePowerFactor * estFLKwShaftOutput) / estFLkWInput + powerFactorVariation + 0.03
            Return TestRange(result)

        End Function
        Public Shared Function calcEstimated_FullLoadKWInput(ByVal nameplateVoltage As Double, ByVal nameplateFLEfficiency As Single, ByVal estFLKWShaftOutput As Double, 
                                                        ByVal estVoltage As Double) As Double
            'added check
            If nameplateVoltage <= 0 Then
                Return 0
            End If
            ' Divides shaft kW by nameplate efficiency plus 0.0008 plus the efficiency polynomial,
            ' which is 0 at nominal voltage. So 7.46 / 0.9208 gives about 8.10, while at 440 V on
            ' 460 V the polynomial subtracts about 0.0072.
            Dim voltVariation As Double = CalculateVoltageVariation(estVoltage, nameplateVoltage)
            'This section added 1/25/2016, as part of Task 9763
            Dim result As Double = estFLKWShaftOutput / (nameplateFLEfficiency + 0.0008 + CalculateEfficiencyVariation(voltVariation))
            Return TestRange(result)

        End Function
        ''' <summary>
        ''' No guard here: a zero nameplate voltage yields infinity or NaN rather than an exception,
        ''' so only the callers that check first avoid that.
        ''' </summary>
        Public Shared Function CalculateVoltageVariation(ByVal estimatedVoltage As Double, ByVal nameplateVoltage As Double) As Double
            Return (estimatedVoltage - nameplateVoltage) / nameplateVoltage
        End Function
        'Added new function 1/25/2016, as part of Task 9763
        Public Shared Function CalculateEfficiencyVariation(ByVal voltageVariation As Double)
            ' Has no declared return type, so it returns Object. The polynomial is exactly 0 at
            ' zero variation; at -0.0435 it comes to about -0.0072, lowering efficiency by roughly
            ' 0.7 points.
            Return 2.2312 * voltageVariation ^ 5 + 31.169 * voltageVariation ^ 4 - 1.342 * voltageVariation ^ 3 - 2.1103 * voltageVariation ^ 2 + 0.0791 * voltageVariation
        End Function
        ''' <summary>
        ''' Three-phase line current is 1000 × kW / PF / (√3 × V), so 8.10 kW at PF 0.81 and 460 V
        ''' gives about 12.55 A; a zero PF or voltage gives infinity, which is kept.
        ''' </summary>
        Public Shared Function calcEstimated_CurrentFLA(ByVal estFLKWInput As Double, ByVal estPowerFactor As Single, ByVal estVoltage As Double) As Double

            '1/29/2013 - formula was not taking 3 phases into effect; all numbers based on roughly 40 single phase motors.
            Dim result As Double = 1000.0# * (estFLKWInput / estPowerFactor) / (Math.Sqrt(3) * estVoltage)
            Return TestRange(result)

        End Function
        
        ''' <summary>
        ''' Returns a plain fraction with no guard, so 9 A of 12 A gives 0.75, and a zero nameplate
        ''' FLA gives infinity or NaN.
        ''' </summary>
        Public Shared Function calc_PercentFullLoadAmp(ByVal avgCurrent As Double, ByVal nameplateFLA As Double) As Double
            Dim result As Double = avgCurrent / nameplateFLA
            Return result
        End Function
        Public Shared Function calc_EstimatedFLASpeed(ByVal percentFullLoadAmps As Double, ByVal synchronousSpeed As Double, ByVal nameplateSpeed As Double) As Double

            ' Interpolates slip linearly, zero at 25 and full nameplate slip at 100, on a 0–100
            ' scale. With 1800 synchronous and 1750 nameplate rpm, 100 gives 1750 and 62.5 gives
            ' 1775; speed is an Object, so the test is late-bound.
            Dim speed As Object = ((percentFullLoadAmps - 25) * (synchronousSpeed - nameplateSpeed)) / 75
            If speed < 0 Then
                ' Below 25 the slip would be negative, so the speed is pinned one rpm under
                ' synchronous, for example 1799.
                Return synchronousSpeed - 1
            End If
            Dim result As Double = synchronousSpeed - speed
            Return result

        End Function
        'this just a guess; we need to know how it works
        Public Shared Function calc_OutputHP(ByVal calculatedEff As Double, ByVal inputKW As Double) As Double
            '06/24/12
            Return (calculatedEff / 100.0#) * inputKW / 0.74556
        End Function
        'in Motor Master, it calls this "Estimated Speed at Part Load"
        Public Shared Function calcEstimated_Speed(ByVal ratedSpeed As Double, ByVal synchronousSpeed As Single, ByVal estPercentFullLoad As Single) As Double
            'From fax dated 6/5/12
            Dim speed As Object = ((estPercentFullLoad * 100 - 25) * (synchronousSpeed - ratedSpeed)) / 75
            ' Load arrives as a fraction and is scaled by 100, so 0.5 with 1800/1750 rpm gives
            ' slip 16.67 and a speed of about 1783.33; any load under 0.25 returns synchronous
            ' speed minus one.
            If speed < 0 Then
                Return synchronousSpeed - 1
            End If
            Dim result As Double = synchronousSpeed - speed
            Return result

        End Function
        'Can be used for Existing and Replacement Assets
        'Calculates Estimated RA Slip Speed to raise slip speed to guarantee a speed for a motor when running at less than full load.
        'added 1/29/2013
        Public Shared Function CalculateEstimatedSlipSpeed(ByVal nameplateSpeedReplacement As Double, ByVal synchronousSpeed As Single, ByVal measuredHP As Double, ByVal nameplateHP As Double) As Double
            ' Scales nameplate slip by measured/nameplate hp, so 1800 - 50 × 5/10 gives 1775; a
            ' nameplate hp of zero is not guarded.
            Dim slipSpeed As Double = synchronousSpeed - ((synchronousSpeed - nameplateSpeedReplacement) * (measuredHP / nameplateHP))
            Return slipSpeed
        End Function
        Public Shared Function calcEstimated_FullLoadEfficiency(ByVal nameplateVoltage As Double, ByVal nameplateEfficiency As Double, ByVal nameplateSpeed As Double, ByVal estSpeed As Double, ByVal estVoltage As Double) As Double

            Dim voltVariation As Single = CType((estVoltage - nameplateVoltage) / nameplateVoltage, Single)
            Dim voltVariationSinglePrecision As Single

            ' Voltage variation is held in Single, so the polynomial below runs at single
            ' precision.
            voltVariationSinglePrecision = CType((estVoltage - nameplateVoltage) / nameplateVoltage, Single)
            ' Exponentiation binds before multiplication, so efficiency drops by efficiency ×
            ' |log10(speed ratio)|^0.482. Equal speeds leave it unchanged, while 1775/1750 at 0.92
            ' gives about 0.841.
            Dim speedVariation As Object = nameplateEfficiency - (nameplateEfficiency * Math.Abs(Math.Log10(Math.Abs(estSpeed / nameplateSpeed))) ^ 0.482)
            ' The +0.0008 and -0.0008 cancel, leaving the speed-adjusted efficiency plus the same
            ' polynomial as CalculateEfficiencyVariation.
            Dim result As Object = speedVariation + 0.0008 + (2.2312 * voltVariationSinglePrecision ^ 5 + 31.169 * voltVariationSinglePrecision ^ 4 - 1.342 * voltVariationSinglePrecision ^ 3 - 2.1103 * voltVariationSinglePrecision ^ 2 + 0.0791 * voltVariationSinglePrecision - 0.0008)

            ' The Object result is converted to Double when passed to TestRange.
            Return TestRange(result)

        End Function
        'following 1/24/2018 - Task #13968
        Public Shared Function calcEstimated_Torque(ByVal measuredHP As Double, ByVal estSpeed As Double) As Double
            ' Uses a non-short-circuit And, so both tests always run. When both are positive, 5 hp
            ' at 1775 rpm gives about 14.79.
            If measuredHP > 0 And estSpeed > 0 Then
                Dim Result As Double = (measuredHP * 5252D) / estSpeed
                Return Result
            End If
            ' -9999 marks invalid input here, unlike the 0 used by the other torque methods.
            Return -9999D
        End Function
        'Calculate Input voltage variation
        Public Shared Function calcNameplate_VoltageVariation(ByVal nameplateVoltage As Double, ByVal estVoltage As Double) As Single
            ' Narrowed to Single on return; a zero nameplate voltage gives ±infinity, or NaN
            ' turned into 0 when both voltages are zero.
            Dim voltVariation As Double = (estVoltage - nameplateVoltage) / nameplateVoltage
            Return TestRange(voltVariation)
        End Function
        'Calculate Estimated Output Shaft KW
        Public Shared Function calcEstimated_FullLoadKWShaftOutput(ByVal estOutputShaftHP As Double) As Double
            'mandated 25308
            Dim result As Double = 0.746 * estOutputShaftHP
            Return result
        End Function

        'ensures the value returned is a legitimate number
        Public Shared Function TestRange(ByVal num As Double) As Double
            ' Only NaN and negative infinity become 0; finite negatives pass unchanged and
            ' positive infinity is returned as is, so callers can still receive infinity.
            If Double.IsNaN(num) Then
                Return 0
            ElseIf Double.IsNegativeInfinity(num) Then
                Return 0
            ElseIf Double.IsPositiveInfinity(num) Then
                Return Double.PositiveInfinity
            Else
                Return num
            End If
        End Function

        'following 10/29/2015 - Task 20721
        Public Shared Function CalculateSynchronousSpeed(ByVal frequency As Single, ByVal ratedSpeed As Single) As Double

            'From looping routine in Excel-Motor-calcs - 10/06/15
            'If ratedSpeed => 3600 Exit procedure
            If ratedSpeed >= 3600 Then
                ' -1 is returned as a marker, and CalculateEfficiency passes it on as a
                ' synchronous speed without checking.
                Return -1
            End If

            'Variable declaration
            Dim numberOfMagneticPoles As Single = 0
            Dim closestEvenNumber As Single = 0
            Dim synchronousSpeed As Single = 0

            ' Pole count is 120 × frequency / rated speed, so 60 Hz at 1750 rpm gives about 4.11,
            ' floored to 4, giving 1800 rpm. Floor truncation keeps odd counts too, so 60 Hz at
            ' 1000 rpm gives 7 poles and about 1028.6 rpm.
            numberOfMagneticPoles = (120 * frequency) / ratedSpeed
            If numberOfMagneticPoles >= 2 Then
                closestEvenNumber = Math.Floor(numberOfMagneticPoles)

                If closestEvenNumber >= 2 Then
                    synchronousSpeed = (120 * frequency) / closestEvenNumber
                Else
                    Throw (New Exception(("The number of poles is less than 2. Check the Rated Speed and/or frequency of the asset")))
                End If
            Else
                ' Thrown when rated speed exceeds half of 120 × frequency, for example between
                ' 3000 and 3600 rpm at 50 Hz, or when it is negative.
                Throw (New Exception(("The number of poles is less than 2. Check the Rated Speed and/or frequency of the asset")))
            End If

            'Function exit
            Return synchronousSpeed

        End Function
        'following 10/05/2015 - Task 20406
        Public Shared Function CalculateEfficiency(ByVal frequency As Integer, ByVal nameplateSpeed As Double, ByVal estimated_OR_actualRPM As Double,
                                                   ByVal nameplateEfficiency As Single, ByVal nameplateVoltage As Double, ByVal estimatedVoltage As Double) As Double

            'From fax dated 10/05/15
            'E = [Em + ((0.000791 * V1) + (0.031169 * V2) - (0.01342 * V3) - (0.21103 * V4)) + 0.008] * [ (0.067779409 + (0.00000673101 * (1800 / Ns * rpm)) - (0.00000000005823280 * (1800 / Ns * rpm)^2) ) / ( 1 - (0.00096799 * (1800 / Ns * rpm)) + (0.000000229158 * (1800 / Ns * rpm)^2) )

            'Variable declaration
            Dim synchronousSpeed As Double = CalculateSynchronousSpeed(frequency, nameplateSpeed)
            ' The Integer frequency and Double speed are narrowed to Single parameters, and any
            ' exception from this call propagates to the caller.
            Dim voltageVariation As Double = CalculateVoltageVariation(estimatedVoltage, nameplateVoltage)
            Dim efficiencyVariation As Double = CalculateEfficiencyVariation(voltageVariation)
            Dim baseEfficiencyAtNameplateSpeed As Double = CalculateBaseEfficiency(nameplateSpeed, synchronousSpeed)
            Dim baseEfficiencyAtEstimatedSpeed As Double = CalculateBaseEfficiency(estimated_OR_actualRPM, synchronousSpeed)
            ' The estimate is (voltage variation + nameplate efficiency / base at nameplate speed)
            ' × base at estimated speed. At nameplate speed and nominal voltage it returns the
            ' nameplate efficiency.
            Dim EnEstDevBaseEfficiency As Double = (nameplateEfficiency / baseEfficiencyAtNameplateSpeed)
            Dim EstimatedEfficiency As Double = (efficiencyVariation + EnEstDevBaseEfficiency) * baseEfficiencyAtEstimatedSpeed

            'Function exit
            Return EstimatedEfficiency
        End Function

        Public Shared Function CalculateBaseEfficiency(ByVal estimatedSpeed As Double, ByVal synchronousSpeed As Double) As Double
            'From fax dated 10/05/15
            'base efficiency = [0.067779409 + (0.00000673101 * (1800 / Ns * rpm)) - (0.00000000005823280 * (1800 / Ns * rpm)^2)] / [ 1 - (0.00096799 * (1800 / Ns * rpm)) + (0.000000229158 * (1800 / Ns * rpm)^2) ]

            'Variable declaration
            Dim PN0 As Double = 0.067779409
            Dim PN1 As Double = -0.00096799
            Dim PN2 As Double = 0.0000673101
            Dim DN0 As Double = 0.000000229158
            Dim DN1 As Double = -0.00000005823280

            'Argument declaration
            Dim baseEfficiencyVar As Double = (PN0 + (PN2 * (1800 / synchronousSpeed * estimatedSpeed)) + (DN1 * (1800 / synchronousSpeed * estimatedSpeed) ^ 2)) / (1 + (PN1 * (1800 / synchronousSpeed * estimatedSpeed)) + (DN0 * (1800 / synchronousSpeed * estimatedSpeed) ^ 2))

            'Function exit
            Return baseEfficiencyVar
        End Function
        ''' <summary>
        ''' Evaluates the same rational function as CalculateBaseEfficiency, but takes synchronous
        ''' speed first and returns Object.
        ''' </summary>
        Private Shared Function CalculateBaseEfficiencyAtEstimatedSpeed(ByVal syncSpeed As Double, ByVal speed As Double)
            'From RUN MotorMaster 10/21/15
            'base efficiency at estimated speed = [0.067779409 + (0.00000673101 * (1800 / Ns*rpm)) - (0.00000000005823280 * (1800 / Ns*rpm)^2)] / [ 1 - (0.00096799 * (1800 / Ns*rpm)) + (0.000000229158 * (1800 / Ns*rpm)^2) ]

            'Variable declaration
            Dim PN0 As Double = 0.067779409
            Dim PN1 As Double = -0.00096799
            Dim PN2 As Double = 0.0000673101
            Dim DN0 As Double = 0.000000229158
            Dim DN1 As Double = -0.00000005823280

            'Argument declaration
            Dim baseEfficiencyVar As Double = (PN0 + (PN2 * (1800 / syncSpeed * speed)) + (DN1 * (1800 / syncSpeed * speed) ^ 2)) / (1 + (PN1 * (1800 / syncSpeed * speed)) + (DN0 * (1800 / syncSpeed * speed) ^ 2))

            'Function exit
            Return baseEfficiencyVar
        End Function
        ''' <summary>
        ''' Returns one term, coefficient × (1800 / Ns × speed)^power, of the speed polynomial in
        ''' the comment.
        ''' </summary>
        Private Shared Function CEffVar(ByVal coefficient As Double, ByVal synchronousspeed As Double, ByVal estimatedSpeed As Double, ByVal power As Integer) As Double
            'From Excel - 10/29/15
            'EffVar := (EC0 + (EC1*(1800*Speed/SyncSpd)) + (EC2*(1800*Speed/SyncSpd)^2) + (EC3*(1800*Speed/SyncSpd)^3));

            'Function exit
            Return (coefficient * ((1800 / synchronousspeed * estimatedSpeed) ^ power))
        End Function
        'following 10/28/2015 - Task 19878
        Public Shared Function CalculatePowerFactorBaseValue(ByVal nameplateSpeed As Double, ByVal synchronousSpeed As Double, Optional ByVal estimatedSpeedRA As Double = 0)
            'Variable declaration
            Static PF0 As Double = -0.22523526
            ' These are Static locals that are never reassigned, so they act as constants. The
            ' result is a degree-4 rational function of CPFVar, with even coefficients above and
            ' odd ones below; CPFVar runs eight times with identical arguments, and the method
            ' returns Object.
            Static PF1 As Double = -0.19161628
            Static PF2 As Double = -0.09051669
            Static PF3 As Double = -0.02837804
            Static PF4 As Double = 0.061875532
            Static PF5 As Double = 0.008305509
            Static PF6 As Double = -0.00953707
            Static PF7 As Double = -0.00046475
            Static PF8 As Double = 0.000457344

            'Argument declaration
            Dim powerFactorBase As Double = (PF0 + (PF2 * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA))) + (PF4 * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA)) * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA))) + (PF6 * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA) ^ 3)) + (PF8 * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA) ^ 4))) / (1 + (PF1 * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA))) + (PF3 * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA)) * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA))) + (PF5 * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA) ^ 3)) + (PF7 * (CPFVar(nameplateSpeed, synchronousSpeed, estimatedSpeedRA) ^ 4)))

            'Function exit
            Return powerFactorBase
        End Function
        Private Shared Function CPFVar(ByVal nameplateSpeed As Double, ByVal synchronousSpeed As Double, Optional ByVal estimatedSpeedReplacementAsset As Double = 0)
            'From Excel and email - 10/29/15
            If estimatedSpeedReplacementAsset = 0 Then
                ' With no estimated speed, nameplate speed cancels and this is ln(1750 × 1800 /
                ' Ns), which is ln 1750 (about 7.47) at 1800 rpm sync.
                Return (Math.Log((1750 / nameplateSpeed) * (1800 / synchronousSpeed) * nameplateSpeed))
            Else
                ' Otherwise the log is taken of 1750 × 1800 × estimated speed / (nameplate speed ×
                ' Ns); a zero or negative product gives -infinity or NaN.
                Return (Math.Log((1750 / nameplateSpeed) * (1800 / synchronousSpeed) * estimatedSpeedReplacementAsset))
            End If

        End Function
        ''' <summary>
        ''' A zero base gives infinity or NaN, since Double division does not throw.
        ''' </summary>
        Private Shared Function CalculatePFAdjustingValue(ByVal powerFactorNP As Double, ByVal powerFactorBaseValue As Double) As Double
            'From CalculatePowerFactor in Math module - 10/29/15

            'Function exit
            Return (powerFactorNP / powerFactorBaseValue)
        End Function
        ''' <summary>
        ''' Computes (nameplate PF / base) × base, which for a finite non-zero base returns the
        ''' nameplate PF up to rounding, for example 0.85. A base of zero or infinity yields NaN.
        ''' </summary>
        Public Shared Function CalculatePowerFactorFinalValue(ByVal pfNameplateRA As Double, ByVal nameplateSpeedRA As Double, ByVal syncSpeedRA As Double, ByVal estimatedSpeedRA As Double) As Double
            'From Math module - 10/29/15

            Dim final As Double = CalculatePFAdjustingValue(pfNameplateRA, CalculatePowerFactorBaseValue(nameplateSpeedRA, syncSpeedRA, estimatedSpeedRA)) * CalculatePowerFactorBaseValue(nameplateSpeedRA, syncSpeedRA, estimatedSpeedRA)
            'Function exit
            Return final
        End Function
        'following 10/12/2015 - Task 20829
        Public Shared Function CalculatePowerFactor(ByVal estimatedVoltage As Double, ByVal nameplateVoltage As Double, ByVal nameplatePF As Double, ByVal estKWOutput As Double, ByVal estKWInput As Double) As Double

            'From Excel sheet on 10/12/15
            'PF = PFnp * (motor shaft output kW / input kW) + PFVar + 0.04

            'Variable declaration
            Dim voltageVariation As Double = CalculateVoltageVariation(estimatedVoltage, nameplateVoltage)
            ' Uses the same variation polynomial as calcEstimated_PowerFactor but adds 0.04 and
            ' applies no voltage guard or TestRange, so nominal voltage with 0.85 × 7.46 / 8.11
            ' gives about 0.821.
            Dim PFVar = CalculatePowerFactorVariation(voltageVariation)

            'Argument declaration
            Dim PF As Double = nameplatePF * estKWOutput / estKWInput + PFVar + 0.04

            'Function exit
            Return PF
        End Function
        'following 10/14/2015 - Task 19974
        Public Shared Function CalculateEstimatedCurrentFLA(ByVal replacementAssetEstInputKW As Double, ByVal replacementAssetVoltage As Double, ByVal replacementAssetPF As Double, ByVal nameplateVoltage As Double)

            'From Excel sheet on 10/14/15
            'I cFLA = 1000*(1+%FLA)*(input kW/PF)/(√3*V)

            'Variable declaration
            Dim percentFullLoadAmps As Double = CalculatePercentFLA(CalculateVoltageVariation(replacementAssetVoltage, nameplateVoltage))

            'Argument declaration
            Dim currentFLA As Double = 1000 * (1 + percentFullLoadAmps) * (replacementAssetEstInputKW / replacementAssetPF) / (Math.Sqrt(3) * replacementAssetVoltage)

            'Function exit
            Return currentFLA
        End Function
        ''' <summary>
        ''' Equals -0.0005 at zero variation; at -0.0435 the linear term dominates and the total is
        ''' about +0.026.
        ''' </summary>
        Private Shared Function CalculatePowerFactorVariation(ByVal voltageVariation As Double) As Double

            'From Excel Sheet on 10/12/15
            'PFVar = (3.0861 * vv^5) + (47.63 * vv^4) + (0.5916 * vv^3) - (3.487 * vv^2) - (0.7635 * vv) - 0.0005

            Dim PFVar As Double = (3.0861 * voltageVariation ^ 5) + (47.63 * voltageVariation ^ 4) + (0.5916 * voltageVariation ^ 3) - (3.487 * voltageVariation ^ 2) - (0.7635 * voltageVariation) - 0.0005
            Return PFVar
        End Function
        ''' <summary>
        ''' The ±0.0009 terms cancel, so the result is 0 at nominal voltage. At -0.0435 it is about
        ''' 0.029, which CalculateEstimatedCurrentFLA applies as a 1.029 multiplier on current.
        ''' </summary>
        Private Shared Function CalculatePercentFLA(ByVal voltageVariation As Double) As Double

            'From Excel Sheet on 10/12/15
            '%FLA = 0.0009 + (4782.4 * vv^6) - (450.57 * vv^5) - (200.26 * vv^4) + (12.237 * vv^3) + (8.0182 * vv^2) - (0.3652 * vv) - 0.0009

            Dim PercFLA As Double = 0.0009 + (4782.4 * voltageVariation ^ 6) - (450.57 * voltageVariation ^ 5) - (200.26 * voltageVariation ^ 4) + (12.237 * voltageVariation ^ 3) + (8.0182 * voltageVariation ^ 2) - (0.3652 * voltageVariation) - 0.0009
            Return PercFLA
        End Function

    End Class
End Namespace
