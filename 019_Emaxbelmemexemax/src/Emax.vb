' Keeps recalibrated test data and on-screen views in step. It also reads test definitions from an
' XML file and builds chart legends. Each DisplayUpdater routine follows the same path: pick
' default or probe calibration, load it into the shared ActiveTestData (or have a calculation
' object recompute from it), then rescale or recompute the stored values. Last, it refreshes every
' form registered in atd.com.FormList and the matching corrected display. EmaxDefinition loads its
' XML once in the constructor, and both lookups query that in-memory DataSet. ChartLegend needs
' its charting object to set up the legend groups before it copies series styles across.
Imports Emax.belmemex.emax.calculations
Imports belmemex.util
Imports Emax.belmemex.emax.calibration
Imports belmemex.util.clsCalcs
Imports System.Globalization
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Public Class DisplayUpdater


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stops early without refreshing anything if the calibration values cannot be loaded. Any
    ''' exception is caught and discarded, so callers get no sign of failure.
    ''' </summary>
    Public Shared Sub UpdateDemod(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, ByVal assemblyLocation As String)
        Try
            Dim uiRef As Object = atd.GetUIRef
            Dim useDefault As Boolean = False
            ' useDefault becomes True only when the demod probe setting differs from the common
            ' default probe setting.
            If (atd.demod.ProbeSetting = atd.com.defProbeSetting) Then
                useDefault = False
            Else
                useDefault = True
            End If
            Dim cv As CalibrationValues = New CalibrationValues(ReferenceObjects.CreateReferenceObject(uiRef))
            If (Not cv.LoadDemodCalValuesIntoATD(useDefault, atd.demod, atd.com)) Then
                Return

            End If
            ' A zero CurrentRMS_1 is left as it is, and PctFLA is only recomputed when there is a
            ' nonzero current to base it on.
            If (atd.demod.CurrentRMS_1 <> 0) Then
                atd.demod.CurrentRMS_1 = DemodCalculations.CalcCurrentRMS_1(atd)
                atd.demod.PctFLA = DemodCalculations.CalcPctFLA(atd)
            End If

            ' Column 1 of each FormList row holds a form object or Nothing, and DisplayChanged is
            ' called on it late-bound so every open view redraws from the updated data.
            Dim ShadowFormList As Object(,) = atd.com.FormList
            Dim i As Integer
            For i = 0 To ShadowFormList.GetUpperBound(0)
                If (ShadowFormList(i, 1) IsNot Nothing) Then
                    ShadowFormList(i, 1).DisplayChanged()
                End If
            Next
            Dim sdd As New SaveDemodData(atd)
            sdd.Update_Demod_CorrectedDisplay()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False if the power recalculation reports failure or anything throws, and True only
    ''' after the corrected display and all registered forms have been refreshed.
    ''' </summary>
    Public Shared Function UpdatePower(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, Optional ByVal PowerType As Short = 1) As Boolean
        Try

            Dim uiRef As Object = atd.GetUIRef
            Dim useDefault As Boolean = False
            If (Not (atd.power.ProbeSetting = atd.com.defProbeSetting)) Then
                useDefault = True
            End If
            ' Power takes both the UI reference objects and the test data, and
            ' RecalculateCalcPower works from the calibration choice plus PowerType, which
            ' defaults to 1.
            Dim p As New Power(ReferenceObjects.CreateReferenceObject(uiRef), atd)


            Dim bl As Boolean =
                    p.RecalculateCalcPower(useDefault, PowerType)
            If Not bl Then Return False

            Dim spd As New SavePowerData(atd)
            spd.Update_Power_CorrectedDisplay()
            Dim ShadowFormList As Object(,) = atd.com.FormList
            Dim i As Integer
            For i = 0 To ShadowFormList.GetUpperBound(0)
                If (ShadowFormList(i, 1) IsNot Nothing) Then
                    ShadowFormList(i, 1).DisplayChanged()
                End If
            Next

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unlike the demod and power routines, the corrected display and forms are refreshed whatever
    ''' RecalculateCalcSpectrum returns. Errors are shown through Debug.DisplayError instead of
    ''' being swallowed.
    ''' </summary>
    Public Shared Sub UpdateEccen(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, ByVal isFormInitialized As Boolean)
        Try
            Dim uiRef As Object = atd.GetUIRef
            Dim useDefault As Boolean = False
            If (Not (atd.eccen.ProbeSetting = atd.com.defProbeSetting)) Then
                useDefault = True
            End If
            Dim e As New Eccen(ReferenceObjects.CreateReferenceObject(uiRef), atd)
            Dim bl As Boolean
            bl = e.RecalculateCalcSpectrum(useDefault, isFormInitialized)

            Dim sed As New SaveEccentricityData(atd)
            sed.Update_Eccen_CorrectedDisplay()
            Dim ShadowFormList As Object(,) = atd.com.FormList
            Dim i As Integer
            For i = 0 To ShadowFormList.GetUpperBound(0)
                If (ShadowFormList(i, 1) IsNot Nothing) Then
                    ShadowFormList(i, 1).DisplayChanged()
                End If
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Any nonzero powerType is passed on as True. If an exception is shown through
    ''' Debug.DisplayError, the function ends without a Return and so yields False.
    ''' </summary>
    Public Shared Function UpdateRotEval(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, ByVal isFormInitialized As Boolean, ByVal powerType As Integer) As Boolean
        Try
            Dim uiRef As Object = atd.GetUIRef
            Dim useDefault As Boolean = False
            If (Not (atd.RotEval.ProbeSetting = atd.com.defProbeSetting)) Then
                useDefault = True
            End If
            Dim re As New RotEval(ReferenceObjects.CreateReferenceObject(uiRef), atd)
            Dim bl As Boolean
            bl = re.RecalculateCalcSpectrum(useDefault, (Not powerType = 0), 1)
            If Not bl Then
                Return bl
            End If
            Dim sr As New SaveRotorEvaluationData(atd)
            sr.Update_RotEval_CorrectedDisplay()
            Dim ShadowFormList As Object(,) = atd.com.FormList
            Dim i As Integer
            For i = 0 To ShadowFormList.GetUpperBound(0)
                If (ShadowFormList(i, 1) IsNot Nothing) Then
                    ShadowFormList(i, 1).DisplayChanged()
                End If
            Next
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Function


    ''' <summary>
    ''' Moved code from six channel inrush chart to here to make it more portable to java.
    ''' It is tightly coupled with the ui and which makes it challenging because of that.
    ''' </summary>
    Public Shared Sub UpdateSixChannelInRush(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData,
        ByVal assemblyLocation As String)
        ' Declared outside the Try so the reference is set before any calibration work starts.
        Dim uiRef As Object = Nothing
        Try
            uiRef = atd.GetUIRef

            ' Old scales are taken from the factors present before the calibration load below.
            ' Channel 0, 1 or 2 selects phase A, B or C, and any other value leaves the factor at
            ' 0.
            Dim prevCalScaleWf As Single
            Dim prevCalScaleWfR As Single

            Select Case atd.inrush.Channel
                Case = 0
                    prevCalScaleWf = CSng(atd.inrush.CurrentScaleFactorA)
                    prevCalScaleWfR = CSng(atd.inrush.VoltageScaleFactorA)
                Case = 1
                    prevCalScaleWf = CSng(atd.inrush.CurrentScaleFactorB)
                    prevCalScaleWfR = CSng(atd.inrush.VoltageScaleFactorB)
                Case = 2
                    prevCalScaleWf = CSng(atd.inrush.CurrentScaleFactorC)
                    prevCalScaleWfR = CSng(atd.inrush.VoltageScaleFactorC)
            End Select
            ' A scale is the transformer ratio divided by the channel factor. For example, a
            ' previous transformer of 100 with factor 2 gives 50.
            prevCalScaleWf = atd.inrush.PreviousCurrentTransformer / prevCalScaleWf
            prevCalScaleWfR = atd.inrush.PreviousPotentialTransformer / prevCalScaleWfR

            Dim useDefault As Boolean = False
            If Not atd.inrush.ProbeSetting = atd.com.defProbeSetting Then useDefault = True
            Dim cv As CalibrationValues =
                    New CalibrationValues(ReferenceObjects.CreateReferenceObject(uiRef))
            ' If loading fails the routine exits, so neither raw nor RMS data is rescaled and the
            ' corrected display is not updated.
            If Not cv.LoadInrushSixChannelCalValuesIntoATD(useDefault, atd.inrush, atd.com) Then Exit Sub

            Dim scaleWf As Single
            Dim scaleWfR As Single

            ' New scales use SelectedChannel and the freshly loaded factors and transformer
            ' values, so a channel change and a calibration change are handled by the same
            ' rescale.
            Select Case atd.inrush.SelectedChannel
                Case = 0
                    scaleWf = CSng(atd.inrush.CurrentScaleFactorA)
                    scaleWfR = CSng(atd.inrush.VoltageScaleFactorA)
                Case = 1
                    scaleWf = CSng(atd.inrush.CurrentScaleFactorB)
                    scaleWfR = CSng(atd.inrush.VoltageScaleFactorB)
                Case = 2
                    scaleWf = CSng(atd.inrush.CurrentScaleFactorC)
                    scaleWfR = CSng(atd.inrush.VoltageScaleFactorC)
            End Select
            ' Continuing the example, a transformer of 200 with factor 2 gives 100. A sample of 5
            ' then becomes 5 / 50 * 100 = 10, undoing the old scale before applying the new one.
            scaleWf = atd.inrush.CurrentTransformer / scaleWf
            scaleWfR = atd.inrush.PotentialTransformer / scaleWfR

            ' Errors while rescaling are swallowed by this inner Try, so the corrected display is
            ' still refreshed with whatever data was stored.
            Try
                If atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.ThreeChannel Then
                    ' Each channel array is copied, so the writes below leave OriginalRawData
                    ' as captured and every recalibration starts from it.
                    Dim adjustedData As Object() = atd.inrush.OriginalRawData.Select(Function(channel) channel.Clone).ToArray()
                    Dim i As Integer
                    ' The loop length comes from channel 0, so all six channel arrays must be at
                    ' least that long. Odd indexes 1, 3 and 5 carry current and use the current
                    ' scale, while even indexes 0, 2 and 4 carry voltage and use the voltage
                    ' scale.
                    For i = 0 To adjustedData(0).length - 1
                        adjustedData(1)(i) = adjustedData(1)(i) / prevCalScaleWf * scaleWf
                        adjustedData(3)(i) = adjustedData(3)(i) / prevCalScaleWf * scaleWf
                        adjustedData(5)(i) = adjustedData(5)(i) / prevCalScaleWf * scaleWf
                        adjustedData(0)(i) = adjustedData(0)(i) / prevCalScaleWfR * scaleWfR
                        adjustedData(2)(i) = adjustedData(2)(i) / prevCalScaleWfR * scaleWfR
                        adjustedData(4)(i) = adjustedData(4)(i) / prevCalScaleWfR * scaleWfR
                    Next
                    atd.inrush.AdjustedRawDataSixChannel = CType((adjustedData).Clone, Object())

                    'so adjusted data is on the screen...now adjust rms data...
                    Dim adjustedRMS() As Array = atd.inrush.defSixChannelRmsData.Select(Function(channel) CType(channel.Clone, Array)).ToArray()
                    Dim k As Integer
                    For k = 0 To adjustedRMS(0).Length - 1
                        adjustedRMS(1)(k) = adjustedRMS(1)(k) / prevCalScaleWf * scaleWf
                        adjustedRMS(3)(k) = adjustedRMS(3)(k) / prevCalScaleWf * scaleWf
                        adjustedRMS(5)(k) = adjustedRMS(5)(k) / prevCalScaleWf * scaleWf
                        adjustedRMS(0)(k) = adjustedRMS(0)(k) / prevCalScaleWfR * scaleWfR
                        adjustedRMS(2)(k) = adjustedRMS(2)(k) / prevCalScaleWfR * scaleWfR
                        adjustedRMS(4)(k) = adjustedRMS(4)(k) / prevCalScaleWfR * scaleWfR
                    Next
                    atd.inrush.SixChannelRmsData = CType(adjustedRMS.Clone, Array())
                Else
                    ' In the other modes only a single raw array exists, so only the current scale
                    ' is applied, starting again from atd.com.defRawData.
                    Dim adjustedData As Single() = CType(atd.com.defRawData.Clone, Single())
                    Dim i As Integer
                    For i = 0 To adjustedData.GetUpperBound(0)
                        adjustedData(i) = adjustedData(i) / prevCalScaleWf * scaleWf
                    Next
                    atd.inrush.RawData = adjustedData
                End If
            Catch
            End Try

            Dim isrs As New SaveInRushData(atd)
            isrs.Update_InRush_CorrectedDisplay()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Moved code from inrush chart to here to make it more portable to java.
    ''' It is tightly coupled with the ui and which makes it challenging because of that.
    ''' </summary>
    Public Shared Sub UpdateInRush(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData,
                                   ByVal assemblyLocation As String)
        ' Unlike the six-channel version, the previous current scale comes from the common default
        ' factors and defCurrentTransScale, not from the inrush fields.
        Try
            Dim uiRef As Object = atd.GetUIRef

            Dim prevCalScaleC As Single
            Select Case atd.inrush.Channel
                Case = 0
                    prevCalScaleC = CSng(atd.com.defCSFactorA)
                Case = 1
                    prevCalScaleC = CSng(atd.com.defCSFactorB)
                Case = 2
                    prevCalScaleC = CSng(atd.com.defCSFactorC)
            End Select
            prevCalScaleC = atd.com.defCurrentTransScale / prevCalScaleC

            Dim useDefault As Boolean = False
            If Not atd.inrush.ProbeSetting = atd.com.defProbeSetting Then
                useDefault = True
            End If
            Dim cv As CalibrationValues =
                    New CalibrationValues(ReferenceObjects.CreateReferenceObject(uiRef))
            ' A failed load exits before any values change, and forms and the corrected display
            ' are left unrefreshed.
            If Not cv.LoadInrushCalValuesIntoATD(useDefault, atd.inrush, atd.com) Then Exit Sub
            Dim scaleC As Single
            Select Case atd.inrush.SelectedChannel
                Case = 0
                    scaleC = CSng(atd.inrush.CurrentScaleFactorA)
                Case = 1
                    scaleC = CSng(atd.inrush.CurrentScaleFactorB)
                Case = 2
                    scaleC = CSng(atd.inrush.CurrentScaleFactorC)
            End Select
            scaleC = atd.inrush.CurrentTransformer / scaleC
            ' The current RMS values, peak amplitude and start amplitude all get the same
            ' divide-by-old, multiply-by-new rescale so they stay consistent with one another.
            Dim points As Single() = CType(atd.inrush.RMSData, Single())
            Dim i As Integer : For i = 0 To points.GetUpperBound(0)
                points(i) = points(i) / prevCalScaleC * scaleC
            Next
            atd.inrush.RMSData = points
            atd.inrush.m_PeakAmp = (atd.inrush.m_PeakAmp / prevCalScaleC) * scaleC
            atd.inrush.StartAmp = (atd.inrush.StartAmp / prevCalScaleC) * scaleC
            ' Here the forms are refreshed before the corrected display, the reverse of the
            ' six-channel routine's order.
            Dim ShadowFormList As Object(,) = atd.com.FormList
            For i = 0 To ShadowFormList.GetUpperBound(0)
                If Not ShadowFormList(i, 1) Is Nothing Then
                    ShadowFormList(i, 1).DisplayChanged()
                End If
            Next
            Dim isrs As New SaveInRushData(atd)
            isrs.Update_InRush_CorrectedDisplay()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class


Public Class EmaxDefinition
    ''' <summary>
    ''' Read from a "Req" subfolder of the folder passed to the constructor.
    ''' </summary>
    Private Const FILE_NAME As String = "EmaxDef.xml"
    Private _dsTestDef As New DataSet()

    ''' <summary>
    ''' ReadXml runs inside the constructor without a Try, so a missing or malformed file throws to
    ''' whoever creates the object.
    ''' </summary>
    Public Sub New(ByVal dll_file_location As String)
        _dsTestDef.ReadXml(System.IO.Path.Combine(dll_file_location, "Req", FILE_NAME))
    End Sub

    ''' <summary>
    ''' Fills a 3 x N array with one column per matching test: row 0 is TestTypeID, row 1 SampNum
    ''' and row 2 SampFreqFactor, the numbers normalised through MultiLang. On any error the user is
    ''' told and the function returns the default False.
    ''' </summary>
    Public Function GetTestDefArray(ByRef emax_test_def_array As String(,), ByVal test_types_array() As String) As Boolean
        Try
            Dim filter_string As String = ""
            Dim test_type As String
            ' Builds an OR filter such as "TestTypeID = 3 OR TestTypeID = 7". Values are inserted
            ' unquoted, so each entry must be numeric text. An empty array leaves the filter
            ' empty, and DataTable.Select then returns every row.
            For Each test_type In test_types_array
                If filter_string <> "" Then
                    filter_string += " OR "
                End If
                filter_string += "TestTypeID = " & test_type
            Next
            Dim rows() As DataRow
            rows = _dsTestDef.Tables("Test").Select(filter_string)
            ' Passing ByRef lets ReDim replace the caller's array. With no matching rows the
            ' second dimension is sized -1, giving an empty result.
            ReDim emax_test_def_array(2, rows.Length - 1)
            Dim index As Integer
            For index = 0 To rows.Length - 1
                emax_test_def_array(0, index) = CType(rows(index).Item("TestTypeID"), String)
                emax_test_def_array(1, index) =
                    MultiLang.ParseNumberToString(
                        MultiLang.ParseNumberToInvariantCulture(rows(index).Item("SampNum")))
                emax_test_def_array(2, index) =
                    MultiLang.ParseNumberToString(
                        MultiLang.ParseNumberToInvariantCulture(rows(index).Item("SampFreqFactor")))
            Next
            Return True
        Catch ex As Exception
            InformUser.ProgramError("Invalid EMAX Test Definition Information", MultiLang.Translate("EMAX Calibration"))
        End Try
    End Function


    ''' <summary>
    ''' Only the first row matching the test type is used. If nothing matches, rows(0) throws, the
    ''' user is told, and False is returned with the ByRef outputs partly or wholly unset.
    ''' </summary>
    Public Function GetTestDef(ByVal test_type_id As Integer, ByRef samp_num As Long, ByRef samp_freq_factor As Single, Optional ByRef test_name As String = "") As Boolean
        Dim rtn_val As Boolean = False
        Try
            Dim rows() As DataRow
            rows = _dsTestDef.Tables("Test").Select("TestTypeID = " + test_type_id.ToString)
            ' SampNum is parsed as an invariant-culture Single and then converted to the Long
            ' output.
            samp_num = Single.Parse(rows(0).Item("SampNum"), CultureInfo.InvariantCulture)
            samp_freq_factor = Single.Parse(rows(0).Item("SampFreqFactor"), CultureInfo.InvariantCulture)
            test_name = rows(0).Item("TestName")
            rtn_val = True
        Catch ex As Exception
            InformUser.ProgramError(MultiLang.Translate("Invalid EMAX Test Definition Information"), MultiLang.Translate("EMAX Calibration"))
        End Try
        Return rtn_val
    End Function

End Class

Public Class ChartLegend

    ''' <summary>
    ''' Held as Object so InitializeChartLegends is called late-bound. The caller must pass an
    ''' object that exposes that method.
    ''' </summary>
    Private _charting As Object

    Public Sub New(ByRef chartingRef As Object)
        _charting = chartingRef
    End Sub

    ''' <summary>
    ''' Prm and Sec are chart group indexes shared by the main chart and the legend chart.
    ''' PrmGroupCount and SecGroupCount are the number of leading series copied from each group.
    ''' </summary>
    Public Sub Create(mainchart As C1.Win.C1Chart.C1Chart, chartLegend As C1.Win.C1Chart.C1Chart, Prm As Integer, Sec As Integer, PrmGroupCount As Integer, SecGroupCount As Integer)
        Try
            Dim chartLegendTemp As New C1.Win.C1Chart.C1Chart
            ' The legend groups are initialised first so that legend series exist at every index
            ' the loops below write to.
            _charting.InitializeChartLegends(chartLegend, Prm, PrmGroupCount, SecGroupCount)
            Dim pSeries As C1.Win.C1Chart.ChartDataSeriesCollection = mainchart.ChartGroups(Prm).ChartData.SeriesList
            Dim sSeries As C1.Win.C1Chart.ChartDataSeriesCollection = mainchart.ChartGroups(Sec).ChartData.SeriesList
            Dim pLegendSeries As C1.Win.C1Chart.ChartDataSeriesCollection = chartLegend.ChartGroups(Prm).ChartData.SeriesList
            Dim sLegendSeries As C1.Win.C1Chart.ChartDataSeriesCollection = chartLegend.ChartGroups(Sec).ChartData.SeriesList
            Dim i As Int16
            For i = 0 To PrmGroupCount - 1
                ' Line style, symbols and label come from the main chart series at the same index.
                ' Thickness is forced to 1 and each series is shown as a legend entry whatever its
                ' display state on the main chart.
                pLegendSeries(i).LineStyle = pSeries(i).LineStyle
                pLegendSeries(i).LineStyle.Thickness = 1
                pLegendSeries(i).SymbolStyle = pSeries(i).SymbolStyle
                pLegendSeries(i).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                pLegendSeries(i).Label = pSeries(i).Label
                pLegendSeries(i).LegendEntry = True
            Next

            For i = 0 To SecGroupCount - 1
                sLegendSeries(i).LineStyle = sSeries(i).LineStyle
                sLegendSeries(i).LineStyle.Thickness = 1
                sLegendSeries(i).SymbolStyle = sSeries(i).SymbolStyle
                sLegendSeries(i).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                sLegendSeries(i).Label = sSeries(i).Label
                sLegendSeries(i).LegendEntry = True
            Next


        Catch ex As Exception
            ' Exceptions are rethrown to the caller instead of being handled here.
            Throw ex
        End Try


    End Sub

End Class
