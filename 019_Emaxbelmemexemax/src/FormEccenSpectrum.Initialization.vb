' Sets up the eccentricity spectrum form and fills it from the active test data. The host first
' passes in references through the write-only setters and ActiveTestData. FormInitialize then
' builds the grids, menus, chart, scale and tolerance lists, and translations. Nearly every step
' reads atd, so ActiveTestData must be set before FormInitialize runs. FormInitialize stores chart
' series in fields so other members can show, hide or move them. Its last step,
' DisplayPeaksFromDataset, loads stored peak frequencies, looks up their amplitudes in the
' spectrum points, and centres the chart between two of them.
Imports System.ComponentModel
Imports C1.Win.C1Chart
Imports ZenroLin.belmemex.emax
Imports Newtonsoft.Json
Imports ZenroLinVB.ZenroLin
Imports FarPoint.Win.Spread
Imports belmemex.util
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.charts


Partial Public Class FormEccenSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Only stored here; FormInitialize passes it to SetReportTitle, so it must be set before that
    ''' call.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        _pdoObj = pdo
    End Sub

    Public WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)
            _reportRef = Value
        End Set
    End Property
    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal Value As Object)
            _testSelectionRef = Value
        End Set
    End Property

    ''' <summary>
    ''' FormInitialize and DisplayPeaksFromDataset read atd without a Nothing check, so assign this
    ''' first.
    ''' </summary>
    Public Property ActiveTestData() As ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ActiveTestData)
            atd = Value
        End Set
    End Property

    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get 'this means resizing window controls will be stopped
            Return True
        End Get
    End Property
    Public WriteOnly Property setCursorName() As String
        Set(ByVal Value As String)
            _cursorName = Value
        End Set
    End Property

    ''' <summary>
    ''' Records this form's hash code and group name in shared UI state, so other code can tell
    ''' which spectrum form is active.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Emax.name
    End Sub
    ''' <summary>
    ''' Returns True when every step finishes. Any exception goes to the caller, and steps that
    ''' already ran stay applied.
    ''' </summary>
    Public Function FormInitialize() As Boolean

        Try

            Spreads.defaultGridSetup(gridSpectrum, FarPoint.Win.Spread.OperationMode.[ReadOnly])

            Spreads.defaultGridSetup(gridTestData, FarPoint.Win.Spread.OperationMode.[ReadOnly])

            initMenu()

            AddContextMenus()
            ' Window selected and data displayed
            Call SpectrumWindowSetup.initWindowsFunction(Me, atd.eccen.WindowsFunction)


            _chartingRef = UI.getComponentRef("Charting")

            _chartZoom = New ChartZoom(_chartingRef)

            _eccenObj = New Eccen(ReferenceObjects.CreateReferenceObject(UI), atd)

            DisablePanelMessage()
            ' NPBars is copied now because the auto-menu check near the end reads it.
            atd.eccen.Spec.NPBars = atd.com.m_NPBars

            ' Speed is captured before the setup calls below, so the later comparison can tell
            ' whether any of them changed atd.eccen.Speed.
            Dim speed As Double = atd.eccen.Speed

            Call _eccenGraphs.Spectrum(chart, ChartLegend, atd)

            ' Caches series 0 to 4 and 6 of the primary chart group; series 5 is not cached. Those
            ' indexes only hold if _eccenGraphs.Spectrum created the series in this order.
            With chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
                cLineChart_I1 = .Item(0)
                cLineChart_I2 = .Item(1)
                cLineChart_I3 = .Item(2)
                cLineChart_Alarm = .Item(3)
                cLineChart_Alert = .Item(4)
                cLineChart_VLine = .Item(6)
            End With

            With ChartLegend.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
                cLinelegend_I1 = .Item(0)
                cLinelegend_I2 = .Item(1)
                cLinelegend_I3 = .Item(2)
            End With

            ' Index 0 is Full and indexes 1 to 7 are x 2 up to x 128, so ScaleIndex 3 shows "x 8".
            cboScale.Items.Add(MultiLang.Translate("Full"))
            For x = 1 To 7
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ x))
            Next

            cboScale.SelectedIndex = atd.eccen.Spec.ScaleIndex
            ' The slider gets the same ScaleIndex as the combo, so the scrollbar range matches the
            ' chosen zoom.
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.Spec.chGroup_Prm), ScrollHChart, atd.eccen.Spec.ScaleIndex)


            ' The list holds 3 to 21, so index 3 selects a tolerance of 6.
            For i = 3 To 21
                cboTolerance.Items.Add(i)
            Next
            cboTolerance.SelectedIndex = 3


            InitializeNamePlateData()
            Call DisplayGridTestData(True)
            Call DisplayGridSpectrum(True)

            'show traces
            chkI1.Checked = True : chkI2.Checked = True : chkI3.Checked = True : chkAlarms.Checked = True

            'hide traces (some old hold over form VB6)
            chkI2.Checked = False
            ' The net result is that I1 and alarms stay checked and I2 and I3 are unchecked.
            chkI3.Checked = False

            ' ProbeSetting is narrowed to Int16 before the display lookup against the server probe
            ' list.
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CType(atd.eccen.ProbeSetting, Int16), UI.activeSelection.dsServerProbes)

            SetReportTitle(assemblyLocation, atd.eccen.Spec, atd)

            ' A new empty dataset replaces any earlier chart dataset before the charting component
            ' fills it.
            atd.eccen.Spec.dsChartXML = New System.Data.DataSet("EccenSpectrum")
            _chartingRef.CreateChartDataSet(atd.eccen.Spec.dsChartXML)

            'When Speed is zero then diable the Verticle Line
            If atd.eccen.Speed = 0 Or atd.eccen.Speed_lc_status = LCStatus.Limited Then
                ' ChgSeriesStatus is called only in this branch; the Else branch just checks the
                ' box.
                chkVerticle.Checked = False
                Call ChgSeriesStatus(chkVerticle)
            Else
                chkVerticle.Checked = True
            End If

            ' If setup changed the speed, the new value is saved at once and the test is marked as
            ' saved.
            If Not speed = atd.eccen.Speed Then
                Dim s As New SaveEccentricityData(atd)
                s.Update_Eccen_SpeedChanged()
                FormControlSharedMethods.setDataSaved(atd, True)
            End If
            ' Set only after every step above has succeeded.
            isFormInitialize = True

            MultiLang.TranslateSpreadSheet(gridNamePlate)
            MultiLang.TranslateSpreadSheet(gridSpectrum)
            MultiLang.TranslateSpreadSheet(gridTestData)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            'Form ID needs to be set so that Graph is properly scaled.  When scaled graph, then focus needs to be set to proper plot (ActiveTestData.eccen.Spec.chGroup_Prm)
            FormId = atd.eccen.Spec.FormID(atd.com.m_TestTypeId)

            If atd.eccen.Spec.NPBars > 0 Then '	Called from Eccentricity Calc Screen.  If user selects an area with peaks, then maxOrder=0
                _eccentricityAutoMenuItem.Enabled = False
            Else
                _eccentricityAutoMenuItem.Enabled = True

            End If

            ' ConditionCodeControl1 is bound to the active asset from _refs; the third argument is
            ' passed as Nothing.
            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)

            ' Runs last because it needs the spectrum points, the plotted chart and
            ' cLineChart_VLine, all of which are set up above.
            DisplayPeaksFromDataset()

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Handles the four peak measurement types the same way. It takes the first matching scalar
    ''' row, reads data_value as Single, and keeps it only when positive. It then finds the nearest
    ''' point index with FindPoint and reads that point's amplitude. Errors are shown, not rethrown,
    ''' so FormInitialize still returns True.
    ''' </summary>
    Private Sub DisplayPeaksFromDataset()
        Try
            If atd.com.m_TestDataDataSet Is Nothing Then Exit Sub
            Dim rows = atd.com.m_TestDataDataSet.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id=49")
            If rows.Length > 0 Then
                Dim dRow = rows(0)
                ' A DBNull or non-numeric data_value makes this cast throw, and the Catch below
                ' handles it.
                Dim x = CType(dRow.Item("data_value"), Single)
                If x > 0 Then
                    atd.eccen.Peak1_NegThirdFreq = x
                    atd.eccen.Spec.NegThirdAmp_Point = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, atd.eccen.Peak1_NegThirdFreq, atd.com.m_Mode)
                    ' Row 1 of m_xPointData at the found index is taken as the peak amplitude.
                    atd.eccen.Peak1_NegThirdAmp = atd.eccen.m_xPointData(1, atd.eccen.Spec.NegThirdAmp_Point)
                End If


            End If

            rows = atd.com.m_TestDataDataSet.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id=135")
            If rows.Length > 0 Then
                Dim dRow = rows(0)
                Dim x = CType(dRow.Item("data_value"), Single)
                If x > 0 Then
                    atd.eccen.Peak2_NegFirstFreq = x
                    atd.eccen.Spec.NegFirstAmp_Point = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, atd.eccen.Peak2_NegFirstFreq, atd.com.m_Mode)
                    atd.eccen.Peak2_NegFirstAmp = atd.eccen.m_xPointData(1, atd.eccen.Spec.NegFirstAmp_Point)
                End If

            End If

            rows = atd.com.m_TestDataDataSet.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id=136")
            If rows.Length > 0 Then
                Dim dRow = rows(0)
                Dim x = CType(dRow.Item("data_value"), Single)
                If x > 0 Then
                    atd.eccen.Peak3_PosFirstFreq = x
                    atd.eccen.Spec.PosFirstAmp_Point = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, atd.eccen.Peak3_PosFirstFreq, atd.com.m_Mode)
                    atd.eccen.Peak3_PosFirstAmp = atd.eccen.m_xPointData(1, atd.eccen.Spec.PosFirstAmp_Point)
                End If

            End If

            rows = atd.com.m_TestDataDataSet.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id=167")
            If rows.Length > 0 Then
                Dim dRow = rows(0)
                Dim x = CType(dRow.Item("data_value"), Single)
                If x > 0 Then
                    atd.eccen.Peak4_PosThirdFreq = x
                    atd.eccen.Spec.PosThirdAmp_Point = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, atd.eccen.Peak4_PosThirdFreq, atd.com.m_Mode)
                    atd.eccen.Peak4_PosThirdAmp = atd.eccen.m_xPointData(1, atd.eccen.Spec.PosThirdAmp_Point)
                End If

            End If
            '   '''call the centre of to get the verticle line
            Dim ctrfreq = (atd.eccen.Peak2_NegFirstFreq + atd.eccen.Peak3_PosFirstFreq) / 2
            ' The centre is the mean of the negative and positive first-order peaks. For example,
            ' 58 and 62 give 60. If neither has a value, both are zero and this step is skipped. A
            ' frequency still set from earlier counts even when no row was found this time.
            If ctrfreq > 0 Then

                ' The points are plotted first, then the axis is centred on the midpoint and the
                ' vertical line is moved to it.
                _eccenGraphs.PlotPoints(atd, chart, atd.eccen.Spec.ScaleIndex, Nothing)
                _chartingRef.CenterAxisOnPoint(chart, ctrfreq, 0)
                _chartingRef.MoveVerticle(cLineChart_VLine, ctrfreq)

            End If



        Catch ex As System.Exception
            ' Errors are reported through Debug.DisplayError instead of being rethrown.
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub

End Class
