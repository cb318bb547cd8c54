Namespace belmemex.mce
''' <summary>
''' The classic (P-series) bar-to-bar test's members that its other files call and none of them
''' holds: the reading of the selected bar, the chart set-up and cursor, printing and pausing.
''' </summary>
Partial Class BarToBarTest

    Private _initialScale As String = ""
    Private _actualScale As String = ""

    Public Sub setReferences(ByVal refs As ReferenceObjects)
        References = refs
    End Sub

    ''' <summary>
    ''' Reads the resistance of the selected bar (CaptureResPhToPh, leads 1-2, the P-series tester's
    ''' reading; its driver has no CaptureBarToBarResPhToPh, which the M-series form uses), shows it in
    ''' its row and on the chart and moves to the next bar; the end of the bars asks whether to go
    ''' on (EndTest). With "test and continue" the bars are read one after another until the user
    ''' pauses.
    ''' </summary>
    Private Sub RunTest()
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        _inTest = True
        _isPaused = False
        ButtonPause.Enabled = _testAndContinue
        Try
            If _testsCompleted = 0 Then
                Dim unitId As Short = 0
                If _mceRunRef.MCEPowerOn(1, unitId, AssemblyLocation, isPractice) <> 1 Then
                    TestStartError(MultiLang.Translate("Could not communicate with tester"))
                    Exit Sub
                End If
                _unitID = unitId
            End If
            Do
                Dim value As Single = 0
                Dim quality As Short = 0
                Dim message As String = ""
                Dim mode As Short = If(_testsCompleted = 0, 1S, 2S)
                lblTestProgress.Text = MultiLang.TranslateFormat("Reading bar {0}", _testRow + 1)
                If _mceRunRef.CaptureResPhToPh(_calValue, mode, 12S, _scaleFactor, _initialScale, _actualScale, value, quality, AssemblyLocation, message, isPractice) <> 1 Then
                    TestStartError(If(message <> "", message, MultiLang.Translate("Could not communicate with tester")))
                    Exit Sub
                End If
                _testValues(_testRow) = value
                _tested(_testRow) = True
                _testsCompleted += 1
                DataGrid.ActiveSheet.Cells(_testRow + 1, 1).Text = ResolutionFormatter.FormatValueForResolution(value, 106, 3)
                _charting.GraphBarToBar_AddTestPoint(Chart, _chGroup_Prm, _testRow, value)
                If _testRow >= _barCount - 1 Then
                    EndTest()
                Else
                    _testRow += 1
                    HighLightRow()
                End If
                MoveVerticleLine()
                Application.DoEvents()
            Loop While _testAndContinue AndAlso Not _isPaused AndAlso _testRow < _barCount AndAlso Not _tested(_testRow)
            lblTestProgress.Text = MultiLang.Translate("Ready")
        Finally
            _inTest = False
            ButtonTest.Enabled = True
            ButtonExit.Enabled = True
            ButtonNewSpan.Enabled = True
            ButtonPause.Enabled = False
            _exitMenu.Visible = True
            EnableMenuBar()
        End Try
    End Sub

    ''' <summary>Starts the chart's bar series (one point a bar, the selected bar at 0) and its X axis.</summary>
    Private Sub StartUpCharts()
        _charting.GraphBarToBar_BeginTest(Chart, _chGroup_Prm, _barCount, _testRow)
    End Sub

    ''' <summary>Puts the chart's cursor line on the selected bar.</summary>
    Private Sub MoveVerticleLine()
        MCEGraphing.MoveVerticalLine(Chart, _testRow)
    End Sub

    Private Sub print(Optional ByVal preview As Boolean = False)
        MCEGraphing.PrintChart(Chart, Me.Text, preview)
    End Sub

    ''' <summary>Pause: stops a "test and continue" run after the bar being read.</summary>
    Private Sub ButtonPause_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPause.Click
        _isPaused = True
        ButtonPause.Enabled = False
    End Sub

End Class

''' <summary>The serial tester's connection, result and run codes as the simplified bar-to-bar test compares them (the tester's Short results).</summary>
Public Class ClsSerial
    Public Enum eConnectionStatus As Short
        Commit = 1
    End Enum
    Public Enum eReturnStatus As Short
        Complete = eCaptureStatus.Complete
        Abort = eCaptureStatus.TerminatedByUser
    End Enum
    Public Enum eExecutionStatus As Short
        Run = eCaptureStatus.Complete
    End Enum
End Class

Partial Public Class BarToBarTestForm

    ''' <summary>Starts the chart's bar series (one point a bar, the first at 0) and its X axis, as the classic test does.</summary>
    Private Sub StartUpCharts()
        _charting.GraphBarToBar_BeginTest(Chart, _chGroup_Prm, _barCount, _testRow)
    End Sub

    ''' <summary>Puts the chart's cursor line on the bar just read (grid row _testRow is bar index _testRow - 1).</summary>
    Private Sub MoveVerticleLine()
        MCEGraphing.MoveVerticalLine(Chart, _testRow - 1)
    End Sub

End Class

Partial Class BarToBarTestMSeries

    Public Sub setReferences(ByVal refs As ReferenceObjects)
        References = refs
    End Sub

    ''' <summary>Starts the chart's bar series (one point a bar, the first at 0) and its X axis, as the classic test does.</summary>
    Private Sub StartUpCharts()
        _charting.GraphBarToBar_BeginTest(Chart, _chGroup_Prm, _barCount, _testRow)
    End Sub

    Private Sub MoveVerticleLine()
        MCEGraphing.MoveVerticalLine(Chart, _testRow - 1)
    End Sub

End Class
End Namespace
