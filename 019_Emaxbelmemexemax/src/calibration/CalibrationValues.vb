' Loads probe calibration scale factors into the active test data objects for demodulation,
' eccentricity, inrush, rotor evaluation and power tests. Each loader chooses a source. P-series
' units and cable mode go through PreModularCalValues, and other setups go through
' ModularCalValues.GetChangedCurrentValues, which is also given the common default probe setting.
' Several loaders skip the lookup unless probe_changed is set. The eccentricity, rotor evaluation
' and power loaders then apply the phase-swap index from the common data, so the swap must follow
' the load. A False return means a calibration lookup failed and every later step, including any
' swap, was skipped.
Namespace calibration
    Public Class CalibrationValues
        ''' <summary>
        ''' Holds the shared references; the loaders read Location from it, and some also read the
        ''' UI object and the active selection to pass to the calibration sources.
        ''' </summary>
        Dim _refs As ReferenceObjects
#Region "Constructors"
        ''' <summary>
        ''' Only the reference is copied, so reassigning the caller's variable later does not affect
        ''' this instance, while changes to the shared object's members are seen here.
        ''' </summary>
        Public Sub New(ByRef references As ReferenceObjects)
            _refs = references
        End Sub
#End Region 'Constructors

        ''' <summary>
        ''' Only channel A's current scale factor is an ATD field among the lookup's outputs; the
        ''' other outputs go to locals scoped to the probe_changed block. With probe_changed False
        ''' it returns True without a lookup, and unlike the eccentricity and rotor loaders no phase
        ''' swap follows.
        ''' </summary>
        Public Function LoadDemodCalValuesIntoATD(ByVal probe_changed As Boolean, ByRef demod_atd As ZenroLin.belmemex.emax.ActiveTestData.clsDemodulation, _
                                                  ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim is_pseries As Boolean = DataTechType.IsPSeries(common_atd, _refs.UI)
            Dim success As Boolean
            If demod_atd.ProbeSetting <> common_atd.defProbeSetting Then
                success = False
            Else
                success = True
            End If
            If probe_changed Then
                Dim offset_current_sf!
                ' Scale defaults to 1 and offset to 0 before the call; these locals go out of
                ' scope when the block ends.
                Dim scale_current_sf_offset! = 1.0F, offset_current_sf_offset! = 0.0F, included_in_cal As Boolean = False
                ' P-series or cable mode selects the pre-modular source. For example, a
                ' non-P-series unit in any mode other than Cable falls to the modular call, which
                ' also receives defProbeSetting.
                If is_pseries Or common_atd.m_Mode = ZenroLin.belmemex.emax.Mode.Cable Then
                    success = PreModularCalValues.getCurrentCalValue(_refs.UI, _refs.Location, is_pseries, demod_atd.ProbeSetting, demod_atd.CurrentScaleFactorA, offset_current_sf, offset_current_sf_offset, scale_current_sf_offset, included_in_cal)
                    If Not success Then Return False
                Else
                    success = ModularCalValues.GetChangedCurrentValues(_refs.Location, demod_atd.ProbeSetting, common_atd.defProbeSetting, demod_atd.CurrentScaleFactorA, offset_current_sf, offset_current_sf_offset, scale_current_sf_offset, False)
                    If Not success Then Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Ignores probe_changed and the unit type and always uses the modular lookup for phases A,
        ''' B and C with a fixed scale argument of 1.0. The swap runs only when that lookup
        ''' succeeds, so a failure leaves the values unswapped.
        ''' </summary>
        Public Function LoadChangedEccentricityCalValuesIntoATD(ByVal probe_changed As Boolean, ByRef eccent_atd As ZenroLin.belmemex.emax.ActiveTestData.clsEccentricity, _
                                                              ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim success As Boolean
            success = ModularCalValues.GetChangedCurrentValues(_refs.Location, eccent_atd.ProbeSetting, common_atd.defProbeSetting, eccent_atd.CurrentScaleFactorA, eccent_atd.CurrentScaleFactorB, eccent_atd.CurrentScaleFactorC, 1.0F, False)
            If success Then

                ' The swap comes after the lookup so that it rearranges the factors the lookup
                ' just produced.
                SignalModification.SwapTwoEccentricityCalibrationValues(common_atd.PhaseSwapSignalIndex, eccent_atd)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Unlike LoadChangedEccentricityCalValuesIntoATD, the swap here also runs when
        ''' probe_changed is False, acting on whatever factors the data already holds. A failed
        ''' lookup returns before the swap.
        ''' </summary>
        Public Function LoadEccentricityCalValuesIntoATD(ByVal probe_changed As Boolean, ByRef eccent_atd As ZenroLin.belmemex.emax.ActiveTestData.clsEccentricity, _
                                                         ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim is_pseries As Boolean = DataTechType.IsPSeries(common_atd, _refs.UI)
            If probe_changed Then
                Dim success As Boolean
                If is_pseries Or common_atd.m_Mode = ZenroLin.belmemex.emax.Mode.Cable Then
                    Dim scale_sf! = 1.0F, included_in_cal As Boolean = False
                    success = PreModularCalValues.getCurrentCalValue(_refs.UI, _refs.Location, is_pseries, eccent_atd.ProbeSetting, eccent_atd.CurrentScaleFactorA, eccent_atd.CurrentScaleFactorB, eccent_atd.CurrentScaleFactorC, scale_sf, included_in_cal)
                    If Not success Then Return False
                Else
                    Dim scale_sf! = 1.0F
                    success = ModularCalValues.GetChangedCurrentValues(_refs.Location, eccent_atd.ProbeSetting, common_atd.defProbeSetting, eccent_atd.CurrentScaleFactorA, eccent_atd.CurrentScaleFactorB, eccent_atd.CurrentScaleFactorC, scale_sf, False)
                    If Not success Then Return False
                End If
            End If
            SignalModification.SwapTwoEccentricityCalibrationValues(common_atd.PhaseSwapSignalIndex, eccent_atd)
            Return True
        End Function

        ''' <summary>
        ''' When probe_changed is set, the source is chosen in three steps: the tech component's
        ''' Modular flag first, then the hardware capability, then the P-series or cable test. No
        ''' phase swap is applied to inrush data.
        ''' </summary>
        Public Function LoadInrushCalValuesIntoATD(ByVal probe_changed As Boolean, ByRef inrush_atd As ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp, _
                                                   ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim is_pseries As Boolean = DataTechType.IsPSeries(common_atd, _refs.UI)
            If probe_changed Then
                Dim success As Boolean
                ' Reads the Modular column of the first row of the active selection's emax table
                ' through late binding; an empty table makes Rows(0) throw instead of returning
                ' False.
                If _refs.ActiveSelection.TechComponent.Tables("emax").Rows(0).Item("Modular") = 1 Then
                    ' Modular-series hardware takes the power lookup, which covers voltage and
                    ' current factors plus both offsets; other hardware loads only the current
                    ' factors and Current_OffSet.
                    If EmaxInterface.GetHadwareCapabilities.IsModularSeries Then
                        Dim included_in_cal As Boolean = False
                        With inrush_atd
                            success = PreModularCalValues.getPowerCalValue(_refs.UI, _refs.Location, .ProbeSetting, .VoltageScaleFactorA, .VoltageScaleFactorB, .VoltageScaleFactorC, .CurrentScaleFactorA, .CurrentScaleFactorB, .CurrentScaleFactorC, .Current_OffSet, .Voltage_OffSet, included_in_cal)
                            If Not success Then Return False
                        End With
                    Else
                        success = PreModularCalValues.getCurrentCalValue(_refs.UI, _refs.Location, is_pseries, inrush_atd.ProbeSetting, inrush_atd.CurrentScaleFactorA, inrush_atd.CurrentScaleFactorB, inrush_atd.CurrentScaleFactorC, inrush_atd.Current_OffSet, True)
                        If Not success Then Return False
                    End If
                Else
                    If is_pseries Or common_atd.m_Mode = ZenroLin.belmemex.emax.Mode.Cable Then
                        ' Here -1.0F is passed in the position where the modular-table branch
                        ' passes Current_OffSet, so the data's current offset is not supplied on
                        ' this path.
                        success = PreModularCalValues.getCurrentCalValue(_refs.UI, _refs.Location, is_pseries, inrush_atd.ProbeSetting, inrush_atd.CurrentScaleFactorA, inrush_atd.CurrentScaleFactorB, inrush_atd.CurrentScaleFactorC, -1.0F, True)
                        If Not success Then Return False
                    Else
                        Dim scale_sf! = 1.0F
                        success = ModularCalValues.GetChangedCurrentValues(_refs.Location, inrush_atd.ProbeSetting, common_atd.defProbeSetting, inrush_atd.CurrentScaleFactorA, inrush_atd.CurrentScaleFactorB, inrush_atd.CurrentScaleFactorC, scale_sf, False)
                        If Not success Then Return False
                    End If
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Gated on the data's probe setting differing from the common default, and probe_changed
        ''' is not read. For example, an equal setting returns True with nothing loaded. A differing
        ''' setting on a non-P-series unit outside cable mode delegates to
        ''' LoadChangedInrushCalValues.
        ''' </summary>
        Public Function LoadInrushSixChannelCalValuesIntoATD(ByVal probe_changed As Boolean, ByRef inrush_atd As ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp, _
                                                             ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim is_pseries As Boolean = DataTechType.IsPSeries(common_atd, _refs.UI)
            Dim success As Boolean
            If inrush_atd.ProbeSetting <> common_atd.defProbeSetting Then
                If is_pseries Or common_atd.m_Mode = ZenroLin.belmemex.emax.Mode.Cable Then
                    ' Inside the P-series or cable branch, the hardware check applies the same
                    ' power-versus-current split as in LoadInrushCalValuesIntoATD.
                    If EmaxInterface.GetHadwareCapabilities.IsModularSeries Then
                        Dim included_in_cal As Boolean = False
                        With inrush_atd
                            success = PreModularCalValues.getPowerCalValue(_refs.UI, _refs.Location, .ProbeSetting, .VoltageScaleFactorA, .VoltageScaleFactorB, .VoltageScaleFactorC, .CurrentScaleFactorA, .CurrentScaleFactorB, .CurrentScaleFactorC, .Current_OffSet, .Voltage_OffSet, included_in_cal)
                            If Not success Then Return False
                        End With
                    Else
                        success = PreModularCalValues.getCurrentCalValue(_refs.UI, _refs.Location, is_pseries, inrush_atd.ProbeSetting, inrush_atd.CurrentScaleFactorA, inrush_atd.CurrentScaleFactorB, inrush_atd.CurrentScaleFactorC, inrush_atd.Current_OffSet, True)
                        If Not success Then Return False
                    End If
                Else
                    If Not LoadChangedInrushCalValues(inrush_atd, common_atd) Then Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Modular lookup of the three current scale factors with a fixed 1.0 scale argument; like
        ''' the other inrush loaders, it applies no phase swap.
        ''' </summary>
        Public Function LoadChangedInrushCalValues(ByRef inrush_atd As ZenroLin.belmemex.emax.ActiveTestData.clsInRushStartUp, ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim success As Boolean
            success = ModularCalValues.GetChangedCurrentValues(_refs.Location, inrush_atd.ProbeSetting, common_atd.defProbeSetting, inrush_atd.CurrentScaleFactorA, inrush_atd.CurrentScaleFactorB, inrush_atd.CurrentScaleFactorC, 1.0F, False)
            If Not success Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Uses the same source choice as the eccentricity loader, but the pre-modular call also
        ''' passes Current_OffSet. The rotor-evaluation swap runs whether or not probe_changed was
        ''' set and is skipped only when a lookup fails.
        ''' </summary>
        Public Function LoadRotorEvalCalValuesIntoATD(ByVal probe_changed As Boolean, ByRef rotEval_atd As ZenroLin.belmemex.emax.ActiveTestData.clsRotorEvaluation, _
                                                      ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim is_pseries As Boolean = DataTechType.IsPSeries(common_atd, _refs.UI)
            Dim success As Boolean
            If probe_changed Then
                If is_pseries Or common_atd.m_Mode = ZenroLin.belmemex.emax.Mode.Cable Then
                    Dim included_in_cal As Boolean = False
                    success = PreModularCalValues.getCurrentCalValue(_refs.UI, _refs.Location, is_pseries, rotEval_atd.ProbeSetting, rotEval_atd.CurrentScaleFactorA, rotEval_atd.CurrentScaleFactorB, rotEval_atd.CurrentScaleFactorC, rotEval_atd.Current_OffSet, included_in_cal)
                    If Not success Then Return False
                Else
                    Dim scale_sf! = 1.0F
                    success = ModularCalValues.GetChangedCurrentValues(_refs.Location, rotEval_atd.ProbeSetting, common_atd.defProbeSetting, rotEval_atd.CurrentScaleFactorA, rotEval_atd.CurrentScaleFactorB, rotEval_atd.CurrentScaleFactorC, scale_sf, False)
                    If Not success Then Return False
                End If
            End If
            SignalModification.SwapTwoRotorEvaluationCalibrationValues(common_atd.PhaseSwapSignalIndex, rotEval_atd)
            Return True
        End Function
        ''' <summary>
        ''' Always runs the modular lookup and swaps only on success; on failure it returns False
        ''' with the values unswapped.
        ''' </summary>
        Public Function LoadChangedRotorEvalCalValuesIntoAtd(ByRef rotEval_atd As ZenroLin.belmemex.emax.ActiveTestData.clsRotorEvaluation, ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim success As Boolean
            success = ModularCalValues.GetChangedCurrentValues(_refs.Location, rotEval_atd.ProbeSetting, common_atd.defProbeSetting, rotEval_atd.CurrentScaleFactorA, rotEval_atd.CurrentScaleFactorB, rotEval_atd.CurrentScaleFactorC, 1.0F, False)
            If success Then
                SignalModification.SwapTwoRotorEvaluationCalibrationValues(common_atd.PhaseSwapSignalIndex, rotEval_atd)
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' probe_changed is not consulted, so values are reloaded on every call. P-series units
        ''' (from EmaxCal.xml) and cable mode (from the tester) load the pre-modular power
        ''' calibration, as the other loaders do.
        ''' </summary>
        Public Function LoadPowerCalValuesIntoATD(ByVal probe_changed As Boolean, ByRef power_atd As ZenroLin.belmemex.emax.ActiveTestData.clsPower, _
                                                  ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim is_pseries As Boolean = DataTechType.IsPSeries(common_atd, _refs.UI)
            ' The pre-modular branch swaps directly, and the modular branch relies on
            ' LoadChangedPowerCalValuesIntoAtd to swap. Each path therefore applies the swap once,
            ' and only after a successful load.
            If is_pseries Or common_atd.m_Mode = ZenroLin.belmemex.emax.Mode.Cable Then
                ' getPowerCalValue's last argument tells it a P-series unit.
                Dim included_in_cal As Boolean = is_pseries
                If Not PreModularCalValues.getPowerCalValue(_refs.UI, _refs.Location, power_atd.ProbeSetting, power_atd.VoltageScaleFactorA, power_atd.VoltageScaleFactorB, power_atd.VoltageScaleFactorC, power_atd.CurrentScaleFactorA, power_atd.CurrentScaleFactorB, power_atd.CurrentScaleFactorC, power_atd.Current_OffSet, power_atd.Voltage_OffSet, included_in_cal) Then Return False
                SignalModification.SwapTwoPowerCalibrationValues(common_atd.PhaseSwapSignalIndex, power_atd)
            Else
                If Not LoadChangedPowerCalValuesIntoAtd(power_atd, common_atd) Then Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Only the three current factors are passed to the modular lookup; the voltage factors and
        ''' both offsets in power_atd are left untouched by this method.
        ''' </summary>
        Public Function LoadChangedPowerCalValuesIntoAtd(ByRef power_atd As ZenroLin.belmemex.emax.ActiveTestData.clsPower, ByRef common_atd As ZenroLin.belmemex.emax.ActiveTestData.clsCommon) As Boolean
            Dim success As Boolean
            success = ModularCalValues.GetChangedCurrentValues(_refs.Location, power_atd.ProbeSetting, common_atd.defProbeSetting, power_atd.CurrentScaleFactorA, power_atd.CurrentScaleFactorB, power_atd.CurrentScaleFactorC, 1.0F, False)
            If success Then
                SignalModification.SwapTwoPowerCalibrationValues(common_atd.PhaseSwapSignalIndex, power_atd)
                Return True
            End If
            Return False
        End Function
    End Class
End Namespace
