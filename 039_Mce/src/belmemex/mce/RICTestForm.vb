' Runs a rotor influence check on a motor: the rotor is stepped through angular positions, and the
' form keeps three phase-pair readings per position, charts them, flags over-range values and
' judges the rotor pattern. DiagnosticSetup derives the sweep span from the nameplate pole count,
' and FillOutDataGrid sizes the grid, TestValues and Tested to match, so every change of span or
' increment rebuilds and clears those arrays. LocalLIREccenCheck reduces the tested rows to mean,
' standard deviation and deviation factor, and sets the LIR and ECN flags shown on the form.
' Over-range limits are reloaded for each selected test frequency. Closing goes through SaveTest,
' which can veto the close, and FormClosed then finishes the run through MCERun; the read-only RIC
' properties expose the state of the form that SaveTest hands to the saver.
Imports ZenroLin.Mce.test
Imports ZenroLin
Imports System.Windows.Forms
Imports System.Drawing
Imports belmemex.util

Namespace belmemex.mce
''' <summary>
''' Implements IFormStackable by forwarding Show and CloseFormStackable to the ordinary Form
''' methods, so a stacking host can open and close it like any other form.
''' </summary>
Public Class RICTestForm
  Inherits Form
  Implements ZenroLin.Simplified.IFormStackable

  Const DEFAULT_RESOLUTION As Integer = 3

#Region " Define variables "

  ''' <summary>
  ''' Declared as Object, so calls such as saveChartToFileDialog, chartzoom and SliderScroll are
  ''' bound at run time and only fail when they execute.
  ''' </summary>
  Dim TestSelection, charting As Object

  ''' <summary>
  ''' Each array has three elements, indices 0 to 2; ShowXYPlotMenu_Click tests GraphInfoXY(2)
  ''' against "PhToPh".
  ''' </summary>
  Dim GraphInfoXY(2), GraphInfoP(2) As String
  Dim AssetSiteId, AssetName, AssetUUID As String
  Dim SeverityName As String
  Dim SeverityColor As Integer
  Dim _HealthLevelID As Integer
  Dim BelmemexAssetSectionName, BelmemexTechClassName, AgentName, AssetLocation, BaselineDateTime As String
  Dim TestDataTemplate As DataSet
  Dim GMTDateTime As String
  Dim DisplayDateTime As String
  Dim IsBaseline As Boolean
  Dim BelmemexAssetSectionId As Integer
  Dim TestTypeId As Integer
  Dim belmemex_asset_type_id As Integer
  Dim _AA As Object
  Dim ExceptionDataSet As DataSet
  Dim OverRangeDataSet As DataSet
  Dim AAsettingsByAsset, AAsettingsGlobal As DataSet
  Dim BaseLineTestData As DataSet
  Dim _baselineExists As Boolean

  ''' <summary>
  ''' Measurement-location type ids for the three resistances and the three computed figures; the
  ''' figure ids are passed to AddAlertAlarm and ResolutionFormatter in LocalLIREccenCheck.
  ''' </summary>
  Private belmemex_mloc_type_idRes12, belmemex_mloc_type_idRes13, belmemex_mloc_type_idRes23, belmemex_mloc_type_idStanDev, belmemex_mloc_type_idAveInd, belmemex_mloc_type_idDevFact As Integer
  Private belmemex_mloc_over_idRes12, belmemex_mloc_over_idRes13, belmemex_mloc_over_idRes23, belmemex_mloc_over_idStanDev, belmemex_mloc_over_idAveInd, belmemex_mloc_over_idDevFact As Integer
  ''' <summary>
  ''' Data status per figure: LocalLIREccenCheck sets the figure statuses to 2 when any tested value
  ''' is over range and to 0 otherwise.
  ''' </summary>
  Private DataStatus_Res12, DataStatus_Res13, DataStatus_Res23, DataStatus_StanDev, DataStatus_AveInd, DataStatus_DevFact As Integer
  Private LCStatus_StanDev, LCStatus_AveInd, LCStatus_DevFact As Integer
  ''' <summary>
  ''' Upper plot limits per phase pair for the current test frequency, loaded by
  ''' cboxFrequency_SelectionChangeCommited; each is only compared when its OverExists flag is True.
  ''' </summary>
  Private OverRangePlotValue_Ind12, OverRangePlotValue_Ind13, OverRangePlotValue_Ind23 As Single
  Private OverExists_Ind12, OverExists_Ind13, OverExists_Ind23 As Boolean

  Private MCERun As IMCERun
  Private MCEOn As Boolean
  Private ResisPH12 As Single
  Private ResisPH13 As Single
  Private ResisPH23 As Single
  Private Bal_of_Inductance As Single
  Private StandardDeviation, DeviationFactor, AvInductance As Double
  Private NamePlateRPM As Single
  Private NamePlateFreq As Integer
  ''' <summary>
  ''' RIC is the sweep span in degrees (360 / poles, or 360 after EndTest extends the test), deg is
  ''' the current step, and DefRICIncrement is that step rounded to two decimals, which
  ''' FillOutDataGrid uses to size the grid.
  ''' </summary>
  Private RIC, deg, DefRICIncrement As Single
  ''' <summary>
  ''' TestRow is the row being tested or viewed, PreviousRow the row HighLightRow last painted, and
  ''' MaxRow the number of angular positions; the sheet itself always has one extra row.
  ''' </summary>
  Private TestRow, PreviousRow, MaxRow, TestSelected As Integer
  ''' <summary>
  ''' Only CalValue is declared here; the arrays below are sized by FillOutDataGrid.
  ''' </summary>
  Private CalValue() As Single
  ''' <summary>
  ''' Sized (3, MaxRow - 1); indices 0 to 2 of the first dimension hold the three phase-pair
  ''' readings of a row, and the loops in EndTest copy all four entries.
  ''' </summary>
  Private TestValues(,) As Single
  ''' <summary>
  ''' Marks which rows hold readings; every statistic in this form skips rows whose flag is False.
  ''' </summary>
  Private Tested() As Boolean
  Private TestsCompleted As Integer
  ''' <summary>
  ''' While FirstTest or InTest is set, grid clicks are ignored; SaveTest only prompts and closes
  ''' the port when FirstTest is False.
  ''' </summary>
  Private FirstTest, InTest As Boolean
  Private ScaleFactor As Single
  Private ActualScale, InitialScale As String
  Private UnitID As Integer
  Private TestFreq As Integer
  Private grp_main As Byte = 0
  Private m_dsChart As DataSet
  Private m_as_db_site As String
  Private m_as_db_id As String
  Private m_as_type_code As String
  Private TestLocID As Integer

  ''' <summary>
  ''' Chart group indexes: 0 is the primary group holding the data series, 1 the secondary legend
  ''' group.
  ''' </summary>
  Dim ChGroup_Prm As Byte = 0
  Dim ChGroup_Sec As Byte = 1
  Private gridNamePlate As FarPoint.Win.Spread.FpSpread
  ''' <summary>
  ''' Set by LocalLIREccenCheck from the LIR/Eccen verdict and exposed through RICLIR and RICECN.
  ''' </summary>
  Private LIR, ECN As Boolean
  ''' <summary>
  ''' Once a save succeeds, SaveTest returns True at once, so a later close does not ask again.
  ''' </summary>
  Private IsSaved As Boolean

  Private _simplifiedTestButton As System.Windows.Forms.Button
  Private _refBelmeMexTestTextDS As DataSet
  ''' <summary>
  ''' Passed to MCERun.FinishTest when the form has closed.
  ''' </summary>
  Private _logTestCompleted As Boolean = True
  ''' <summary>
  ''' Decimal places handed to ResolutionFormatter when the deviation factor and average inductance
  ''' are shown.
  ''' </summary>
  Private Res12DP, Res13DP, Res23DP, DeviationFactorDP, AverageDP As Integer
#End Region

#Region " References "
  ''' <summary>
  ''' Supplies the UI, assembly location and Pdo objects; the UI and pdo properties have no declared
  ''' type, so their members are also bound at run time.
  ''' </summary>
  Private references As ReferenceObjects
  Private ReadOnly Property UI
    Get
      Return references.UI
    End Get
  End Property
  Private ReadOnly Property ASsemblyLocation() As String
    Get
      Return references.Location
    End Get
  End Property
  Private ReadOnly Property pdo
    Get
      Return references.Pdo
    End Get
  End Property
#End Region

#Region " Properties "
  ''' <summary>
  ''' Read-only views of the asset, setup and computed results; SaveTest passes the form itself to
  ''' SaveRICTest, so these are what that call can read from it.
  ''' </summary>
  Public ReadOnly Property RICAssetSiteId() As String
    Get
      Return AssetSiteId
    End Get
  End Property
  Public ReadOnly Property RICAssetUUID() As String
    Get
      Return AssetUUID
    End Get
  End Property
  Public ReadOnly Property RICGMTDateTime() As String
    Get
      Return GMTDateTime
    End Get
  End Property
  Public ReadOnly Property RICBelmemexAssetSectionId() As Integer
    Get
      Return BelmemexAssetSectionId
    End Get
  End Property
  Public ReadOnly Property RICBelmemexTechClassName() As String
    Get
      Return BelmemexTechClassName
    End Get
  End Property
  ''' <summary>
  ''' Returns the constant 1 whatever the form's state.
  ''' </summary>
  Public ReadOnly Property RICBelmemexTechClassId() As Integer
    Get
      Return 1
    End Get
  End Property
  Public ReadOnly Property RICTestTypeId() As Integer
    Get
      Return TestTypeId
    End Get
  End Property
  Public ReadOnly Property RICUnitID() As Integer
    Get
      Return UnitID
    End Get
  End Property
  Public ReadOnly Property RICIsBaseline() As Boolean
    Get
      Return IsBaseline
    End Get
  End Property
  Public ReadOnly Property RICAgentName() As String
    Get
      Return AgentName
    End Get
  End Property
  Public ReadOnly Property RICDefRICIncrement() As Single
    Get
      Return DefRICIncrement
    End Get
  End Property
  Public ReadOnly Property RICTestFreq() As Integer
    Get
      Return TestFreq
    End Get
  End Property
  Public ReadOnly Property RICResisPH12() As Single
    Get
      Return ResisPH12
    End Get
  End Property
  Public ReadOnly Property RICResisPH13() As Single
    Get
      Return ResisPH13
    End Get
  End Property
  Public ReadOnly Property RICResisPH23() As Single
    Get
      Return ResisPH23
    End Get
  End Property
  ''' <summary>
  ''' DeviationFactor is a Double field, so this conversion to Single drops precision beyond Single;
  ''' RICAvInductance does the same.
  ''' </summary>
  Public ReadOnly Property RICDeviationFactor() As Single
    Get
      Return DeviationFactor
    End Get
  End Property
  Public ReadOnly Property RICAvInductance() As Single
    Get
      Return AvInductance
    End Get
  End Property
  Public ReadOnly Property RICLIR() As Boolean
    Get
      Return LIR
    End Get
  End Property
  Public ReadOnly Property RICECN() As Boolean
    Get
      Return ECN
    End Get
  End Property
  Public ReadOnly Property GetTestLocID As Integer
    Get
      Return TestLocID
    End Get
  End Property

  ''' <summary>
  ''' Limit-check statuses for the computed figures: 1 when LocalLIREccenCheck found any over-range
  ''' reading, 0 otherwise.
  ''' </summary>
  Public ReadOnly Property RICDeviationFactor_LCStatus() As Integer
    Get
      Return LCStatus_DevFact
    End Get
  End Property
  Public ReadOnly Property RICAvInductance_LCStatus() As Integer
    Get
      Return LCStatus_AveInd
    End Get
  End Property
  Public ReadOnly Property RICStandardDeviation_LCStatus() As Integer
    Get
      Return LCStatus_StanDev
    End Get
  End Property

  ''' <summary>
  ''' Data statuses for the computed figures: 2 when LocalLIREccenCheck found any over-range
  ''' reading, 0 otherwise.
  ''' </summary>
  Public ReadOnly Property RICDeviationFactor_DataStatus() As Integer
    Get
      Return DataStatus_DevFact
    End Get
  End Property
  Public ReadOnly Property RICAvInductance_DataStatus() As Integer
    Get
      Return DataStatus_AveInd
    End Get
  End Property
  Public ReadOnly Property RICStandardDeviation_DataStatus() As Integer
    Get
      Return DataStatus_StanDev
    End Get
  End Property

#End Region

#Region " Constructor "
  Private testSetup As RICTestSetup
  ''' <summary>
  ''' The references are stored before InitializeComponent, so the UI, pdo and location properties
  ''' are usable as soon as the designer code has run.
  ''' </summary>
  Sub New(ByRef referenceObject As ReferenceObjects, _testSetup As RICTestSetup)

    Me.references = referenceObject

    testSetup = _testSetup

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub
#End Region

  ''' <summary>
  ''' Records this form's hash code as the selected open form, together with the selection group
  ''' name, so the shared UI knows which window is active.
  ''' </summary>
  Protected Overrides Sub OnGotFocus(e As EventArgs)
    UI.openFormData.selectedForm = Me.GetHashCode
    UI.activeFormSelectionGroup = Mce.name
    MyBase.OnGotFocus(e)
  End Sub
  ''' <summary>
  ''' The close is vetoed whenever SaveTest returns False (user cancel, failed save or an
  ''' exception); only a permitted close removes the form from the open-form registry, keyed by the
  ''' same hash code OnGotFocus uses.
  ''' </summary>
  Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
    If Not SaveTest() Then
      e.Cancel = True
    Else
      UI.openFormData.removeForm(Me.GetHashCode)
    End If
  End Sub

#Region " PRINT CHART "

  ''' <summary>
  ''' Close can be cancelled by OnClosing, so Dispose only runs if the form really went away, which
  ''' Visible being False shows.
  ''' </summary>
  Private Sub Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Me.Close()
    If Not Me.Visible Then
      MyBase.Dispose()
    End If
  End Sub
  ''' <summary>
  ''' Only exports after at least one completed test and never during a test run.
  ''' </summary>
  Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If TestsCompleted > 0 And InTest = False Then
      Dim TestName As String = Me.Text
      ' A title such as "RIC | Motor A" splits into two parts and yields "Motor A"; a title
      ' without exactly one bar is used whole.
      Dim p As String() = TestName.Split(New Char() {"|"c})
      If p.Length = 2 Then
        TestName = p(1).Trim()
      End If
      Dim lblIm As String = ChartImbalance.Header.Text
      Dim lblI As String = ChartInductance.Header.Text

      ' The test name is appended to both chart headers only for the export; the original texts
      ' are put back right after the save dialog.
      ChartImbalance.Header.Text += " " & TestName
      ChartImbalance.Header.Visible = True
      ChartInductance.Header.Text += " " & TestName
      ChartInductance.Header.Visible = True
      charting.saveChartToFileDialog(ChartInductance, TestName, ChartImbalance, "_Imbalance")

      ChartImbalance.Header.Text = lblIm
      ChartInductance.Header.Text = lblI

    End If
  End Sub
  Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Print(False)
  End Sub
  Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Print(True)
  End Sub
  Private Sub ShowStdDeviationMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    SetStdDev()
  End Sub
  Private Sub ShowPatternsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ChartInductance.Refresh()
    ChartImbalance.Refresh()
    ChartLegend.Refresh()
  End Sub
  Private Sub ShowMarkersMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ChartInductance.Refresh()
    ChartImbalance.Refresh()
    ChartLegend.Refresh()
  End Sub
  ''' <summary>
  ''' In phase-to-phase mode, series and standard-deviation visibility is reapplied from the check
  ''' boxes before the panel is shown.
  ''' </summary>
  Private Sub ShowXYPlotMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If GraphInfoXY(2) = "PhToPh" Then
      SetSeries12()
      SetSeries13()
      SetSeries23()
      SetStdDev()
    End If
    PanelIndGraph.Visible = True
    Me.calcChartHeight()
  End Sub
  Private Sub ShowPolarMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    PanelImbGraph.Visible = True
    Me.calcChartHeight()
  End Sub

  Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
    With menuitem
      If .Checked = True Then
        .Checked = False
      Else
        .Checked = True
      End If
    End With
  End Sub
  ''' <summary>
  ''' Checked sets Display 0 on the XY, polar and legend series; unchecked sets 1 on the two plot
  ''' series and 2 on the legend series, so the legend uses a different hidden value than the plots.
  ''' SetSeries13 and SetSeries23 follow the same rule.
  ''' </summary>
  Private Sub SetSeries12()
    Dim Disp As Integer
    Dim DispLeg As Integer
    If chk12.Checked = True Then
      Disp = 0
      DispLeg = 0
    Else
      Disp = 1
      DispLeg = 2
    End If
    Me.cLineXYInd_12.Display = Disp
    Me.cLinePolarInd_12.Display = Disp
    Me.cLinelegendInd_12.Display = DispLeg
  End Sub
  Private Sub SetSeries13()
    Dim Disp As Integer
    Dim DispLeg As Integer
    If chk13.Checked = True Then
      Disp = 0
      DispLeg = 0
    Else
      Disp = 1
      DispLeg = 2
    End If
    Me.cLineXYInd_13.Display = Disp
    Me.cLinePolarInd_13.Display = Disp
    Me.cLineLegendInd_13.Display = DispLeg
  End Sub
  Private Sub SetSeries23()
    Dim Disp As Integer
    Dim DispLeg As Integer
    If chk23.Checked = True Then
      Disp = 0
      DispLeg = 0
    Else
      Disp = 1
      DispLeg = 2
    End If
    Me.cLineXYInd_23.Display = Disp
    Me.cLinePolarInd_23.Display = Disp
    Me.cLineLegendInd_23.Display = DispLeg
  End Sub
  ''' <summary>
  ''' All four standard-deviation series get Display 0 unconditionally, so the menu item never hides
  ''' them.
  ''' </summary>
  Private Sub SetStdDev()
    Dim Disp As Integer
    Disp = 0
    Me.cLineXY3StdDev.Display = Disp
    Me.cLineXY4StdDev.Display = Disp
    Me.cLinePolar3StdDev.Display = Disp
    Me.cLinePolar4StdDev.Display = Disp
  End Sub
  Private Sub calcChartHeight()
  End Sub
#End Region

#Region " RIC Test Functions "


  Private cLineXYInd_12 As C1.Win.C1Chart.ChartDataSeries
  Private cLineXYInd_13 As C1.Win.C1Chart.ChartDataSeries
  Private cLineXYInd_23 As C1.Win.C1Chart.ChartDataSeries
  Private cLineXY3StdDev As C1.Win.C1Chart.ChartDataSeries
  Private cLineXY4StdDev As C1.Win.C1Chart.ChartDataSeries
  Private cLineXYIndImbalance As C1.Win.C1Chart.ChartDataSeries
  Private cLinePolarIndImbalance As C1.Win.C1Chart.ChartDataSeries
  Private cLinePolarInd_12 As C1.Win.C1Chart.ChartDataSeries
  Private cLinePolarInd_13 As C1.Win.C1Chart.ChartDataSeries
  Private cLinePolarInd_23 As C1.Win.C1Chart.ChartDataSeries
  Private cLinePolar3StdDev As C1.Win.C1Chart.ChartDataSeries
  Private cLinePolar4StdDev As C1.Win.C1Chart.ChartDataSeries
  Private cLinelegendInd_12 As C1.Win.C1Chart.ChartDataSeries
  Private cLineLegendInd_13 As C1.Win.C1Chart.ChartDataSeries
  Private cLineLegendInd_23 As C1.Win.C1Chart.ChartDataSeries
  Private cLineLegendIndImbalance As C1.Win.C1Chart.ChartDataSeries

  Private cLine_Ind12 As C1.Win.C1Chart.ChartDataSeries
  Private cLine_Ind31 As C1.Win.C1Chart.ChartDataSeries
  Private cLine_Ind23 As C1.Win.C1Chart.ChartDataSeries
  Private cLineVerticle_Ind As C1.Win.C1Chart.ChartDataSeries
  Private cLineVerticle_Imb As C1.Win.C1Chart.ChartDataSeries

  ''' <summary>
  ''' Mirrors the data series into the legend chart: the first three inductance series into the
  ''' primary legend group and the first imbalance series into the secondary group, then points the
  ''' legend fields at those copies so the SetSeries toggles also reach the legend.
  ''' </summary>
  Private Sub InitiateChartLegend()
    Dim FirstSeries As C1.Win.C1Chart.ChartDataSeriesCollection = Me.ChartInductance.ChartGroups(ChGroup_Prm).ChartData.SeriesList
    Dim SecondSeries As C1.Win.C1Chart.ChartDataSeriesCollection = Me.ChartImbalance.ChartGroups(ChGroup_Prm).ChartData.SeriesList

    ' Trims the legend's primary group to exactly three series, one per phase pair; the charts
    ' need at least three primary legend series and one secondary series for the indexing below.
    While Me.ChartLegend.ChartGroups(ChGroup_Prm).ChartData.SeriesList.Count > 3
      Me.ChartLegend.ChartGroups(ChGroup_Prm).ChartData.SeriesList.RemoveAt(Me.ChartLegend.ChartGroups(ChGroup_Prm).ChartData.SeriesList.Count - 1)
    End While
    Dim LegendXY As C1.Win.C1Chart.ChartDataSeriesCollection = Me.ChartLegend.ChartGroups(ChGroup_Prm).ChartData.SeriesList
    Dim LegendImbal As C1.Win.C1Chart.ChartDataSeriesCollection = Me.ChartLegend.ChartGroups(ChGroup_Sec).ChartData.SeriesList

    ' Runs before the copy loop, so whatever it changes on the inductance series is included in
    ' the copied styles.
    charting.SetMarkerUse(Me.ChartInductance, ChGroup_Prm, 0, 3, True)
    Dim indexSeries As Integer
    For indexSeries = 0 To 2
      LegendXY(indexSeries).LineStyle = FirstSeries(indexSeries).LineStyle
      LegendXY(indexSeries).SymbolStyle = FirstSeries(indexSeries).SymbolStyle
      LegendXY(indexSeries).Display = FirstSeries(indexSeries).Display
      LegendXY(indexSeries).Label = FirstSeries(indexSeries).Label
      LegendXY(indexSeries).LegendEntry = FirstSeries(indexSeries).LegendEntry
    Next indexSeries

    LegendImbal(0).LineStyle = SecondSeries(0).LineStyle
    LegendImbal(0).SymbolStyle = SecondSeries(0).SymbolStyle
    LegendImbal(0).Display = SecondSeries(0).Display
    LegendImbal(0).Label = SecondSeries(0).Label
    LegendImbal(0).LegendEntry = SecondSeries(0).LegendEntry

    Me.cLinelegendInd_12 = LegendXY(0)
    Me.cLineLegendInd_13 = LegendXY(1)
    Me.cLineLegendInd_23 = LegendXY(2)
    Me.cLineLegendIndImbalance = LegendImbal(0)
    ChartLegend.Visible = True
  End Sub

#End Region

#Region " RIC Test Controls "

  ''' <summary>
  ''' Every activation re-ticks all three phase boxes; any exception here is swallowed.
  ''' </summary>
  Private Sub RICData_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    Try
      chk12.Checked = True
      chk13.Checked = True
      chk23.Checked = True
    Catch
    End Try
  End Sub
  ''' <summary>
  ''' Runs only after OnClosing has allowed the close, i.e. after SaveTest succeeded or the user
  ''' declined to save.
  ''' </summary>
  Private Sub RICTest_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    MCERun.FinishTest(GMTDateTime, _logTestCompleted)
  End Sub
  Private Sub RICTest_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    calcChartHeight()
  End Sub

  ''' <summary>
  ''' Also wired to the simplified-mode button by AddInitialSimplifiedControls, so both buttons
  ''' start the same test.
  ''' </summary>
  Private Sub ButtonTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTest.Click
    RunTest()
  End Sub

  ''' <summary>
  ''' True as soon as any entry equals the OverRange status; an empty array gives False.
  ''' </summary>
  Private Function isCheckOverangeByDataStatus(status As Integer()) As Boolean
    For i As Integer = 0 To status.Length - 1
      If status(i) = ConstantsEntities.DATA_STATUS.OverRange Then
        Return True
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' The number is parsed via the invariant-culture helper and printed with three decimals, e.g.
  ''' "2.5" becomes 2.500, using the current culture's separator for output.
  ''' </summary>
  Private Function TurnDoubleToThreeDecimalString(number As String) As String
    Return CDbl(MultiLang.ParseNumberToInvariantCulture(number)).ToString("F3")
  End Function

  ''' <summary>
  ''' Only acts on M-series hardware: it logs the activity, shorts the supply through MCERun,
  ''' returning that call's status through ExecutionStatus, and then waits out the discharge while a
  ''' progress bar advances.
  ''' </summary>
  Public Function MagneticDischarge(ByRef ExecutionStatus As Integer, Optional ByVal MagneticDischargeTime As Integer = 10) As Boolean
    Try
      If UI.isMseries Then
        Dim i As Integer
        ' The logged duration is in milliseconds, so the default 10 seconds logs 10000.
        MCERun.LogData("TestActivity",
                       "<Name>MagneticDischarge</Name><Duration>" & (MagneticDischargeTime * 1000).ToString & "</Duration>")
        lblTestProgress.Text = MultiLang.TranslateFormat("Magnetic Field Discharge - {0} seconds", MagneticDischargeTime.ToString)
        lblIndvTests.Text = MultiLang.Translate("Discharge Progress")
        ProgressBar1.Visible = True
        lblIndvTests.Visible = True
        ExecutionStatus = MCERun.SupplyShort(ASsemblyLocation, UI.ActiveSelection.isPractice)
        ProgressBar1.Value = 0
        ' Two ticks per second at 500 ms each: 10 seconds gives a maximum of 20 and 20 pauses,
        ' keeping the wait and the bar in step.
        ProgressBar1.Maximum = MagneticDischargeTime * 2
        For i = 1 To (MagneticDischargeTime * 2)
          ClsUtil.pause(500)
          ProgressBar1.Increment(1)
        Next
        ProgressBar1.Visible = False
        lblIndvTests.Visible = False
        Return True
      End If
    Catch ex As Exception
      Debug.DisplayError(ex, "Error in RICTest.MagneticDischarge()")
    End Try
  End Function

  ''' <summary>
  ''' Clicks are ignored before the first test and during a test. Sheet row n maps to test row n,
  ''' and the extra last sheet row is never selected.
  ''' </summary>
  Private Sub DataGrid_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid.MouseUp
    If FirstTest Or InTest Then Exit Sub

    Dim row As Integer = DataGrid.ActiveSheet.ActiveCell.Row.Index
    If row < 0 Or row >= MaxRow Then
      Exit Sub
    Else
      ' TestRow is set before the repaint because HighLightRow paints from PreviousRow to TestRow
      ' and the cursor lines read the X value at TestRow.
      TestRow = row
      HighLightRow()
      MoveVerticleLineForBothGraphs()
    End If
  End Sub

  ''' <summary>
  ''' Rejects only increments at or above RIC here, restoring the shown step; any change rebuilds
  ''' the grid, which clears all readings.
  ''' </summary>
  Private Sub cboValIncr_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboValIncr.SelectedIndexChanged
    Dim Newdeg As Single = cboValIncr.Text
    If Newdeg >= RIC Then
      MessageBox.Show(MultiLang.TranslateFormat("Increment must be less than {0} degrees", RIC), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
      cboValIncr.Text = Format(Me.deg, "#0.00")
      Exit Sub
    End If

    If deg = Newdeg Then Exit Sub
    deg = Newdeg
    ' Round-trips through a "#0.00" string to round the step to two decimals, e.g. 2.2222 becomes
    ' "2.22" and then 2.22.
    deg = Format(deg, "#0.00")
    DefRICIncrement = Format(deg, "#0.00")
    FillOutDataGrid()
    lblValIncr.Text = Format(Me.deg, "#0.00")
  End Sub

  ''' <summary>
  ''' Commits a typed increment on Enter; an unparsable text throws on the implicit conversion and
  ''' is caught, restoring the previous step.
  ''' </summary>
  Private Sub cboValIncr_ReturnIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboValIncr.KeyUp
    If e.KeyCode <> Keys.Enter Then Exit Sub
    Dim Newdeg As Single
    Try
      Newdeg = cboValIncr.Text
    Catch ex As Exception
      MessageBox.Show(MultiLang.Translate("Please enter a valid number."), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
      cboValIncr.Text = Format(deg, "#0.00")
      Exit Sub
    End Try
    ' The step must lie strictly between 0 and RIC.
    If Newdeg <= 0 Or Newdeg >= RIC Then
      MessageBox.Show(MultiLang.TranslateFormat("Increment must be less than {0} degrees", RIC), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
      cboValIncr.Text = Format(deg, "#0.00")
      Exit Sub
    End If

    If Me.deg = Newdeg Then Exit Sub
    Me.deg = Newdeg
    Me.deg = Format(Me.deg, "#0.00")
    DefRICIncrement = Format(deg, "#0.00")
    FillOutDataGrid()
    Me.lblValIncr.Text = Format(Me.deg, "#0.00")
  End Sub
  ''' <summary>
  ''' 1200 is always offered and 300 only on M-series hardware; TestFreq starts at 1200 to match
  ''' index 0.
  ''' </summary>
  Private Sub FillFrequencyComboBox()

    Me.cboxFrequency.Items.Add(1200)
    If UI.isMseries Then
      Me.cboxFrequency.Items.Add(300)
    End If
    Me.TestFreq = 1200
    ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so the
    ' frequency-specific over-range limits are not loaded here.
    Me.cboxFrequency.SelectedIndex = 0
  End Sub
#End Region

#Region " RIC Test Methods"
  ''' <summary>
  ''' Builds a DataTable.Select filter on the "overrange_list" table with every value quoted, e.g.
  ''' class 1, type 5, location type 12, reference 1200, boundary "U" gives "...
  ''' belmemex_mloc_type_id = '12'  And ref_value = '1200' And boundary = 'U'".
  ''' </summary>
  Private Function GetOverrangeRows(ByVal techClassId As Integer, ByVal techTypeId As Integer, ByVal mlocTypeId As Integer, ByVal refValue As Integer, ByVal boundary As String) As DataRow()
    Dim rowFilter As String
    rowFilter = String.Format("belmemex_tech_class_id = '{0}' And belmemex_tech_type_id = '{1}' And belmemex_mloc_type_id = '{2}' ", techClassId, techTypeId, mlocTypeId)
    ' A refValue of 0 leaves out the ref_value condition, so rows for every reference value match.
    If refValue = 0 Then
      rowFilter = String.Format("{0} And boundary = '{1}'", rowFilter, boundary)
    Else
      rowFilter = String.Format("{0} And ref_value = '{1}' And boundary = '{2}'", rowFilter, refValue, boundary)
    End If
    Return OverRangeDataSet.Tables("overrange_list").Select(rowFilter)
  End Function

  ''' <summary>
  ''' In simplified mode a replacement Begin Test button goes onto the shared simple panel with the
  ''' same click handler, and the form's own button is hidden; this must run before
  ''' SetTestButtonEnabledState, which then uses that button.
  ''' </summary>
  Private Sub AddInitialSimplifiedControls()
    Dim isSimplified As Boolean = UI.RunningInSimplified
    If isSimplified Then
      _simplifiedTestButton = New System.Windows.Forms.Button
      _simplifiedTestButton.Text = MultiLang.Translate("Begin Test")
      _simplifiedTestButton.Width = 120

      _simplifiedTestButton.Tag = New SimplifiedButtonTag("Begin Test", SimplifiedIconSelection.Start, Nothing)

      AddHandler _simplifiedTestButton.Click, AddressOf ButtonTest_Click
      UI.AddButtonToSimplePanel(_simplifiedTestButton, Me.GetHashCode)
      ButtonTest.Visible = False
    End If
  End Sub

  ''' <summary>
  ''' Enabling also focuses the test button so Enter starts the next step; the simplified button is
  ''' kept in the same state.
  ''' </summary>
  Private Sub SetTestButtonEnabledState(isEnabled As Boolean)
    ButtonTest.Enabled = isEnabled
    If isEnabled Then
      ButtonTest.Focus()
      Me.ActiveControl = ButtonTest
    End If
    If UI.runningInSimplified Then
      _simplifiedTestButton.Enabled = isEnabled
    End If
  End Sub

  ''' <summary>
  ''' Moves the cursor line on both charts to the X value of point TestRow in each chart's first
  ''' primary series, so that series must have at least TestRow + 1 points.
  ''' </summary>
  Private Sub MoveVerticleLineForBothGraphs()
    MoveVerticleLine(ChartInductance, cLineVerticle_Ind, CType(ChartInductance.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0).X(TestRow), Single), GraphSliderInductance, cboScaleInductance.SelectedIndex)
    MoveVerticleLine(ChartImbalance, cLineVerticle_Imb, CType(ChartImbalance.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0).X(TestRow), Single), GraphSliderImbalance, cboScaleImbalance.SelectedIndex)
  End Sub
  ''' <summary>
  ''' Sets the sweep span to one pole pitch and the default step to a eighteenth of it, then
  ''' rebuilds the grid.
  ''' </summary>
  Private Sub DiagnosticSetup()

    'asset poles need to be calculated here
    Dim Poles As Integer = General.CalculatePoleNumber(NamePlateFreq, NamePlateRPM)

    ' With fewer than two poles the step becomes 0 and RIC keeps its current value.
    If Poles < 2 Then
      deg = 0
    Else
      ' For example 4 poles give RIC = 90 and a step of 5, so FillOutDataGrid makes 19 rows from 0
      ' to 90 degrees.
      RIC = CType(360 / Poles, Single)
      deg = CType(RIC / 18, Single)
    End If

    deg = Format(deg, "#0.00")
    DefRICIncrement = Format(deg, "#0.00")
    FillOutDataGrid()

  End Sub

  ''' <summary>
  ''' The sheet has one active row, so it is moved to the previous row to clear its colour and then
  ''' to TestRow to highlight it, leaving TestRow active.
  ''' </summary>
  Private Sub HighLightRow()

    With DataGrid.ActiveSheet
      .ActiveRowIndex = PreviousRow
      .ActiveRow.BackColor = Color.White
      .ActiveRowIndex = TestRow
      .ActiveRow.BackColor = Color.LightSteelBlue
      PreviousRow = TestRow

    End With

  End Sub

  ''' <summary>
  ''' Offers steps of 0.5 strictly below RIC, e.g. RIC 90 lists 0.50 up to 89.50 (179 entries).
  ''' </summary>
  Private Sub FillIncrBox()
    Dim Val As Single = 0.5
    While Val < Me.RIC
      cboValIncr.Items.Add(Format(Val, "#0.00"))
      Val += 0.5
    End While
    cboValIncr.Text = Format(deg, "#0.00")

  End Sub

  ''' <summary>
  ''' Sizes the grid to the current span and step, relabels the angle column and clears all
  ''' readings.
  ''' </summary>
  Private Sub FillOutDataGrid()

    Dim BeginDeg As Single = 0
    Dim EndDeg As Single = RIC
    Dim InitialDeg As Single = DefRICIncrement
    Dim higherRowCount As Integer = DataGrid.ActiveSheet.RowCount
    ' Counts both end points: RIC 90 with step 5 gives 90 / 5 + 1 = 19 positions; the sheet is
    ' kept one row longer than that.
    Dim MaxRowNew As Integer = ((EndDeg - BeginDeg) / InitialDeg) + 1

    ' Rows are removed from or added at the end one at a time until the sheet has MaxRowNew + 1
    ' rows.
    If higherRowCount > MaxRowNew + 1 Then
      While DataGrid.ActiveSheet.RowCount > MaxRowNew + 1
        DataGrid.ActiveSheet.RemoveRows(higherRowCount - 1, 1)
        higherRowCount = DataGrid.ActiveSheet.RowCount
      End While
    ElseIf higherRowCount < MaxRowNew + 1 Then
      While DataGrid.ActiveSheet.RowCount < MaxRowNew + 1
        DataGrid.ActiveSheet.AddRows(higherRowCount, 1)
        higherRowCount = DataGrid.ActiveSheet.RowCount
      End While
    End If

    ' ReDim without Preserve discards every reading and tested flag, which is why EndTest copies
    ' them out before calling this.
    ReDim Tested(MaxRowNew - 1)
    Dim j As Integer
    For j = 0 To (MaxRowNew - 1)
      DataGrid.ActiveSheet.Cells(j, 0).Text = Format(j * InitialDeg, "#0.0")
      Tested(j) = False
    Next

    ' Scrolls back to the top-left cell except for a full 360-degree sweep.
    If RIC <> 360 Then
      DataGrid.ShowCell(0, 0, 0, 0, FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)
    End If

    ' MaxRow is only updated after the arrays are rebuilt, so MaxRow and the array bounds agree
    ' once this returns.
    ReDim TestValues(3, MaxRowNew - 1)
    MaxRow = MaxRowNew

  End Sub

  ''' <summary>
  ''' Classifies one reading and records an alert/alarm when needed; the test frequency is used as
  ''' the reference value unless useTestFrequencyAsRefValue is False.
  ''' </summary>
  Private Sub CheckValue(ByRef DataStatus As Integer, ByRef belmemex_mloc_over_id As Integer, ByVal BelmeMexMlocTypeID As Integer, ByRef RawData As Single, Optional ByRef DisplayText As String = "", Optional ByRef DisplayColor As Integer = 0, Optional ByRef LCStatus As Integer = 0, Optional table_name As String = "mevent_num_data", Optional useTestFrequencyAsRefValue As Boolean = True)
    Dim tech_type_id As Integer = GetBelmemexTechTypeId.CurrentTester
    Dim ref_value As Integer = 0
    If useTestFrequencyAsRefValue Then ref_value = TestFreq
    ' A zero LCStatus means no limit result yet, so the shared over-range check fills DataStatus,
    ' the display text and colour, and LCStatus copies the result; any other LCStatus forces the
    ' OverRange status.
    If LCStatus = 0 Then
      ClsUtil.CheckForOverRange(DisplayText, DisplayColor, BelmeMexMlocTypeID, RawData, OverRangeDataSet, ref_value, tech_type_id, DataStatus, -1)
      LCStatus = DataStatus
    Else
      DataStatus = ConstantsEntities.DATA_STATUS.OverRange
    End If
    ' Not binds tighter than Or, so the alert is added when the reading is not over range, or when
    ' LCStatus equals the AlertAlarm status.
    If Not DataStatus = ConstantsEntities.DATA_STATUS.OverRange Or LCStatus = ConstantsEntities.LIMITS_STATUS.AlertAlarm Then
      AddAlertAlarm(RawData, belmemex_mloc_over_id, DisplayText, DisplayColor, DataStatus, BelmeMexMlocTypeID, LCStatus, table_name)
    End If
  End Sub

  ''' <summary>
  ''' Classifies a reading against the rotor over-range rows with no reference value: DataStatus
  ''' ends as 2 when a boundary is hit and as 0 otherwise.
  ''' </summary>
  Private Sub CheckForOverRange(ByRef DataStatus As Integer, ByRef belmemex_mloc_over_id As Integer, ByRef DisplayVal As String, ByRef DisplayColor As Integer, ByVal BelmeMexMlocTypeID As Integer, ByRef RawData As Single, Optional ByVal belmemex_tech_type_id As Integer = ConstantsEntities.DIAG_TECH_TYPE.ExcitationPolar, Optional table_name As String = "mevent_num_data")

    ' 1 is only an interim value and is replaced before every return.
    DataStatus = 1
    Dim Value As Single
    Dim belmemex_mloc_id As Integer
    Dim selFilter As String
    Dim foundRows() As System.Data.DataRow

    selFilter = String.Format("belmemex_mloc_type_id='{0}'", BelmeMexMlocTypeID)
    ' Requires at least one template row for this location type; indexing the empty result throws
    ' otherwise.
    belmemex_mloc_id = TestDataTemplate.Tables(table_name).Select(selFilter)(0).Item("belmemex_mloc_id")

    ' The upper boundary is tested first; a reading at or above ovr_value is replaced by the row's
    ' plot_value, and its id, display text and colour are returned.
    foundRows = GetOverrangeRows(ConstantsEntities.DIAG_TECH_CLASS.Rotor, belmemex_tech_type_id, BelmeMexMlocTypeID, 0, "U")
    If foundRows.Length > 0 Then
      Value = foundRows(0).Item("ovr_value")
      If RawData >= Value Then
        RawData = foundRows(0).Item("plot_value")
        belmemex_mloc_over_id = foundRows(0).Item("belmemex_mloc_ovr_id")
        DataStatus = 2
        DisplayVal = foundRows(0).Item("display")
        DisplayColor = General.convertRGBStringToInteger(foundRows(0).Item("display_color"))
        Exit Sub
      End If
    End If

    ' Only reached when the upper boundary did not apply; readings at or below the lower ovr_value
    ' are handled the same way.
    foundRows = GetOverrangeRows(ConstantsEntities.DIAG_TECH_CLASS.Rotor, belmemex_tech_type_id, BelmeMexMlocTypeID, 0, "L")
    If foundRows.Length > 0 Then
      Value = foundRows(0).Item("ovr_value")
      If RawData <= Value Then
        RawData = foundRows(0).Item("plot_value")
        belmemex_mloc_over_id = foundRows(0).Item("belmemex_mloc_ovr_id")
        DataStatus = 2
        DisplayVal = foundRows(0).Item("display")
        DisplayColor = General.convertRGBStringToInteger(foundRows(0).Item("display_color"))
        Exit Sub
      End If
    End If

    ' Neither boundary row exists or matched.
    DataStatus = 0

  End Sub

  ''' <summary>
  ''' Runs the pattern analysis and fills the result labels; the out-of-range scan comes first
  ''' because any hit replaces the numeric results with alert handling.
  ''' </summary>
  Private Sub LocalLIREccenCheck()
#Region "Conditional checks for LIR and Ecc1"
    Dim reportstr As String
    Dim LCString As String = ""
    Dim StdString As String = ""
    Dim AveIndStr As String = ""

    ' This scan uses the limits loaded for the current frequency, so it depends on
    ' cboxFrequency_SelectionChangeCommited having run.
    Dim OverExists As Boolean = DoesTestContainOutOfRange()
    reportstr = LIREccenCheck(TestValues, DeviationFactor, StandardDeviation, AvInductance)

    ' On any over-range reading all three figures get status 1/2 and go to AddAlertAlarm with
    ' empty display strings instead of formatted numbers.
    If OverExists Then
      LCStatus_StanDev = 1
      LCStatus_AveInd = 1
      LCStatus_DevFact = 1
      DataStatus_DevFact = 2
      DataStatus_StanDev = 2
      DataStatus_AveInd = 2
      AddAlertAlarm(DeviationFactor, belmemex_mloc_over_idDevFact, LCString, 0, DataStatus_DevFact, belmemex_mloc_type_idDevFact, LCStatus_DevFact)
      AddAlertAlarm(StandardDeviation, belmemex_mloc_over_idStanDev, StdString, 0, DataStatus_StanDev, belmemex_mloc_type_idStanDev, LCStatus_StanDev)
      AddAlertAlarm(AvInductance, belmemex_mloc_over_idAveInd, AveIndStr, 0, DataStatus_AveInd, belmemex_mloc_type_idAveInd, LCStatus_AveInd)
    Else
      LCStatus_StanDev = 0
      LCStatus_AveInd = 0
      LCStatus_DevFact = 0
      DataStatus_DevFact = 0
      DataStatus_StanDev = 0
      DataStatus_AveInd = 0
      ' Deviation factor and average use the resolution formatter with three as the last argument;
      ' the standard deviation is fixed at three decimals.
      LCString = ResolutionFormatter.FormatValueForResolution(DeviationFactor, belmemex_mloc_type_idDevFact, DeviationFactorDP, TestFreq, 3)
      StdString = Format(StandardDeviation, "0.000")
      AveIndStr = ResolutionFormatter.FormatValueForResolution(AvInductance, belmemex_mloc_type_idAveInd, AverageDP, TestFreq, 3)
    End If

    Me.lblValStd.Text = StdString
    Me.lblValDevFact.Text = LCString
    Me.lblValAverage.Text = AveIndStr
    Dim lbackColor As System.Drawing.Color = New System.Drawing.Color
    Dim foundRows() As System.Data.DataRow = Nothing
    ' A warning colour is taken from the "True" row of the reference text table, whose
    ' display_color is parsed as comma-separated red, green and blue parts such as "255,0,0".
    If Not _refBelmeMexTestTextDS Is Nothing Then
      If reportstr.ToUpper = "LIR" Or reportstr.ToUpper = "ECCEN" Then
        foundRows = _refBelmeMexTestTextDS.Tables(0).Select("text_name='True'")
        If foundRows.Length > 0 Then
          Dim colors As String() = foundRows(0)("display_color").ToString.Split(","c)
          lbackColor = System.Drawing.Color.FromArgb(CInt(colors(0)), CInt(colors(1)), CInt(colors(2)))
        Else
          foundRows = Nothing
        End If
      End If
    End If
    ' The verdict sets exactly one of LIR and ECN, or clears both and hides the warning label.
    If InStr(1, reportstr, "LIR") > 0 Then
      lblTestError.Visible = True
      lblTestError.Text = MultiLang.Translate("* Possible Low Influence Rotor *")
      If Not foundRows Is Nothing Then
        lblTestError.BackColor = lbackColor
      End If
      LIR = True
    ElseIf InStr(1, reportstr, "Eccen") > 0 Then
      lblTestError.Visible = True
      lblTestError.Text = MultiLang.Translate("* Possible Eccentricity Or Concentric Wound Motor *")
      If Not foundRows Is Nothing Then
        lblTestError.BackColor = lbackColor
      End If
      ECN = True
    Else
      lblTestError.Visible = False
      LIR = False
      ECN = False
    End If
#End Region
  End Sub

  ''' <summary>
  ''' Reduces the tested rows to a verdict: "LIR", "Eccen" or empty. It also returns the deviation
  ''' factor, standard deviation and mean through its ByRef arguments; DeviationFactor and
  ''' MeanFigure are scaled by the same Mult band.
  ''' </summary>
  Public Function LIREccenCheck(ByVal TestValues(,) As Single, ByRef DeviationFactor As Single, ByRef StandardDeviation As Double, ByRef MeanFigure As Double) As String
    Dim j As Long

    Dim maxAvg As Double
    Dim minAvg As Double
    Dim NewMax As Double
    Dim NewMin As Double
    Dim ind12 As Double
    Dim ind23 As Double
    Dim ind31 As Double
    Dim maxIndAvg As Double
    Dim minIndAvg As Double

    Dim DeltaDeg As Single
    Dim DeltaVal As Boolean
    Dim DeltaIndex As Double

    Dim RunningMax12 As Double
    Dim RunningMin12 As Double
    Dim RunningAvg12 As Double
    Dim RunningAvg23 As Double
    Dim RunningAvg31 As Double

    Dim NumToAverage As Long

    Dim RefDeg As Integer

    Dim RangeTemp As Double
    Dim ResultString As String = ""

    Dim RpmLimit, AbsPolRelRun1, AbsPolRelRun2, PctPolRelRun1 As Double
    Dim NamePlateRPMMagnitude As Integer
    Dim NamePlateRPMMagnitudeIsEven As Integer

    ' The fixed thresholds end up as RPM limit 20, run-1 absolute 5, run-2 absolute 20 (0 is
    ' replaced) and run-1 percent 15 (0 is replaced).
    DeltaIndex = 1
    RpmLimit = 20
    AbsPolRelRun1 = 5
    AbsPolRelRun2 = 0
    PctPolRelRun1 = 0

    If RpmLimit = 0 Then RpmLimit = 40 'id like to set this to the name plate rpm
    If AbsPolRelRun1 = 0 Then AbsPolRelRun1 = 5 'id like to set this to the abs polarity difference run 1 variable
    If AbsPolRelRun2 = 0 Then AbsPolRelRun2 = 20 'perhaps reset this to default value
    If PctPolRelRun1 = 0 Then PctPolRelRun1 = 15 'id like to set this to the %polarity difference run 1 variable

    If NamePlateRPM > 0 Then
      ' RefDeg is the pole pitch in degrees from the nameplate speed, rounded down to an even pole
      ' count: 1780 rpm gives Int(4.04) = 4 and 90 degrees, and 2400 rpm gives 3, made even as 2,
      ' and 180 degrees.
      NamePlateRPMMagnitude = Int(7200 / NamePlateRPM) 'starting the NamePlateRPMMagnitude variable to relate to the inputted rpm
      NamePlateRPMMagnitudeIsEven = NamePlateRPMMagnitude Mod 2
      If NamePlateRPMMagnitudeIsEven = 1 Then NamePlateRPMMagnitude = NamePlateRPMMagnitude - 1
      If NamePlateRPMMagnitude > 0 Then RefDeg = Int(360 / NamePlateRPMMagnitude) 'calculate the degree resolution of the inductive balance
    End If

    ' Both extremes are seeded with the average of row 0, whether or not row 0 was tested.
    maxAvg = (TestValues(0, 0) + TestValues(1, 0) + TestValues(2, 0)) / 3
    minAvg = (TestValues(0, 0) + TestValues(1, 0) + TestValues(2, 0)) / 3
    RangeTemp = 0
    RunningMax12 = 0
    RunningMin12 = 0
    RunningAvg12 = 0
    RunningAvg23 = 0
    RunningAvg31 = 0
    NumToAverage = 0
    ' For each tested row: the spread between its three phases is summed, each phase is summed
    ' separately, and the highest and lowest three-phase averages are tracked.
    For j = 0 To MaxRow - 1 'number of tests
      If Tested(j) Then 'check if the test is tested
        NumToAverage += 1
        NewMax = TestValues(0, j)
        NewMin = TestValues(0, j)
        If (TestValues(1, j) > NewMax) Then NewMax = TestValues(1, j)
        If (TestValues(2, j) > NewMax) Then NewMax = TestValues(2, j)
        If (TestValues(1, j) < NewMin) Then NewMin = TestValues(1, j) 'check for max and min
        If (TestValues(2, j) < NewMin) Then NewMin = TestValues(2, j)
        If ((TestValues(0, j) + TestValues(1, j) + TestValues(2, j)) / 3) > maxAvg Then maxAvg = CType((TestValues(0, j) + TestValues(1, j) + TestValues(2, j)) / 3, Double)
        If ((TestValues(0, j) + TestValues(1, j) + TestValues(2, j)) / 3) < minAvg Then minAvg = CType((TestValues(0, j) + TestValues(1, j) + TestValues(2, j)) / 3, Double) 'calculate max and min average values
        RangeTemp = RangeTemp + NewMax - NewMin
        RunningAvg12 += TestValues(0, j)
        RunningAvg23 += TestValues(1, j)
        RunningAvg31 += TestValues(2, j)
        ' Angle of this row, e.g. row 18 with a 5-degree step is 90 degrees.
        DeltaDeg = j * DefRICIncrement

        ' True when the remainder against RefDeg has dropped below the previous row's remainder,
        ' i.e. the sweep just crossed a pole pitch; at 90 degrees with RefDeg 90 the remainder 0
        ' is below the previous 85. The phase averages are then snapshotted from the running sums.
        ' With RefDeg 0 the floating-point Mod gives NaN, so no snapshot is taken and the averages
        ' stay 0.
        DeltaVal = DeltaDeg Mod RefDeg < DeltaIndex And DeltaDeg > 0
        If DeltaVal Then
          ind12 = RunningAvg12 / NumToAverage
          ind23 = RunningAvg23 / NumToAverage
          ind31 = RunningAvg31 / NumToAverage
        End If
        ' Updated only on tested rows, so the next comparison is against the last tested position.
        DeltaIndex = DeltaDeg Mod RefDeg
      End If
    Next j
    ' Mean phase spread per tested row; with no tested rows this is 0 / 0, which gives NaN, but
    ' the verdict below needs more than eight tested rows.
    RangeTemp /= NumToAverage
    ' Spread between the three phase averages taken at the last pole-pitch crossing.
    maxIndAvg = ind12
    minIndAvg = ind12
    If maxIndAvg < ind23 Then maxIndAvg = ind23 'find max and min average
    If maxIndAvg < ind31 Then maxIndAvg = ind31
    If minIndAvg > ind23 Then minIndAvg = ind23
    If minIndAvg > ind31 Then minIndAvg = ind31

    ' Mean and standard deviation come from the shared calculator over the tested rows of the
    ' three phases; the Mult band below is chosen from the mean as it stands after this call.
    ClsCalc.CalcStdDev(TestValues, Me.Tested, MeanFigure, StandardDeviation, 3, MaxRow)
    ' Mult scales with the mean inductance: a mean of 120 falls in the below-250 band, so Mult is
    ' 0.1 and a standard deviation of 0.8 gives a deviation factor of 8; means of 5000 and above
    ' keep 25.
    Dim Mult As Double = 25
    If MeanFigure < 10 Then
      Mult = 0.005
    ElseIf MeanFigure < 50 Then
      Mult = 0.01
    ElseIf MeanFigure < 100 Then
      Mult = 0.05
    ElseIf MeanFigure < 250 Then
      Mult = 0.1
    ElseIf MeanFigure < 500 Then
      Mult = 0.5
    ElseIf MeanFigure < 1000 Then
      Mult = 1
    ElseIf MeanFigure < 1500 Then
      Mult = 2.5
    ElseIf MeanFigure < 2500 Then
      Mult = 5
    ElseIf MeanFigure < 3500 Then
      Mult = 10
    ElseIf MeanFigure < 5000 Then
      Mult = 25
    End If

    DeviationFactor = CType(StandardDeviation / Mult, Single)
    'end test evaluation of the generated data
    ' perform LIR and eccentricity calculations
    'Lir and Eccen checks for 12-rotor diagnostic
    If (NumToAverage > 8) Then
      ' Eccentricity is flagged when the spread of the row averages exceeds 20% of the mean phase
      ' spread, or the spread of the phase averages exceeds 15% of it.
      If (AbsPolRelRun2 / 100 * RangeTemp < maxAvg - minAvg) Then ResultString = "Eccen"
      If (PctPolRelRun1 / 100 * RangeTemp < maxIndAvg - minIndAvg) Then ResultString = "Eccen"
      ' Checked last, so LIR wins over Eccen: with Mult 0.1, readings between 126 and 130 give 40,
      ' which is not under 20, while a total range of 1.5 gives 15 and marks LIR.
      If ((FindMax() - FindMin()) / Mult < RpmLimit) Then ResultString = "LIR"
    Else
      ResultString = ""
    End If

    LIREccenCheck = ResultString

  End Function

  ''' <summary>
  ''' Returns False to keep the form open (cancel, failed save or exception) and True when closing
  ''' may go on.
  ''' </summary>
  Private Function SaveTest() As Boolean
    If IsSaved Then
      Return True
    End If
    Dim i As Integer
    Try
      ' The save prompt only appears once a test has run; No skips saving but still shuts the
      ' port.
      If FirstTest = False Then
        Dim SaveDg As DialogResult
        SaveDg = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"),
                                 MultiLang.Translate("Save Test Data"),
                                 MessageBoxButtons.YesNoCancel,
                                 MessageBoxIcon.Warning)
        ' Cancel re-enables testing and vetoes the close.
        If SaveDg = DialogResult.Cancel Then
          SetTestButtonEnabledState(True)
          Return False
        ElseIf SaveDg = DialogResult.Yes Then
          ' The close box and test button stay disabled while the saver runs, so the form cannot
          ' be closed or retested mid-save.
          ClsUtil.DisableX(Me)
          SetTestButtonEnabledState(False)
          Dim saver As New ClsSaveMCEData(references)
          Me.Cursor = Cursors.WaitCursor
          saver.setParentForm = Me
          ' The saver receives the readings, the tested flags, the row count and the form itself.
          Dim SaveSuccess As Boolean = saver.SaveRICTest(TestValues, Tested, MaxRow, Me)
          Me.Cursor = Cursors.Default
          If SaveSuccess Then

            MessageBox.Show(MultiLang.Translate("Save Completed"), MultiLang.Translate("Save Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            saver.createTestMessage(UI.activeSelection.asset.asset_org_site,
                                    UI.activeSelection.asset.asset_UUID,
                                    BelmemexAssetSectionId,
                                    TestTypeId,
                                    AssetName)
            ' The success message and test notification come before the flag is set; a failed save
            ' re-enables the close box and keeps the form open.
            IsSaved = True
          Else
            MessageBox.Show(MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ClsUtil.EnableX(Me)
            Return False
          End If
        End If
      End If

      ' The comm port is only closed when a test was actually run; MCEOn is cleared with it.
      If InTest OrElse MCEOn Then
        ClsUtil.DisableX(Me)
        SetTestButtonEnabledState(False)
        If FirstTest = False Then
          i = MCERun.CloseCommport(UI.ActiveSelection.isPractice)
          MCEOn = False
        End If
        ClsUtil.EnableX(Me)
      End If

    Catch ex As Exception
      ' Any exception restores the cursor, the close box and the test button so the user can
      ' retry, and keeps the form open.
      Me.Cursor = Cursors.Default
      ClsUtil.EnableX(Me)
      SetTestButtonEnabledState(True)
      Debug.DisplayError(ex, "Error in RICTest.SaveTest()")
      Return False
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Shows the optional message; unless the user cancelled the power-on, a de-energized motor check
  ''' is run and the instrument is marked off before controls are re-enabled.
  ''' </summary>
  Private Sub TestStartError(Optional ByVal msgCaption As String = Nothing, Optional ByVal PowerOnCancelledByUser As Boolean = False)
    If Not msgCaption Is Nothing Then
      MessageBox.Show(msgCaption, MultiLang.Translate("Test Cancelled"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End If
    If Not PowerOnCancelledByUser Then
      MCERun.DeEnergizedCheck(7, ASsemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, True)
      MCEOn = False
    End If
    ClsUtil.EnableX(Me)
    SetTestButtonEnabledState(True)
    ClsUtil.EnableX(Me)
  End Sub

  ''' <summary>
  ''' Largest reading over the three phases of tested rows; FindMin mirrors it for the smallest.
  ''' </summary>
  Private Function FindMax() As Single
    Dim i, j As Integer
    Dim ctPhase As Integer = 3
    ' Seeded from row 0, phase 0, even when that row was not tested.
    Dim Max As Single = TestValues(0, 0)
    For i = 0 To MaxRow - 1
      If Tested(i) Then
        For j = 0 To ctPhase - 1
          If Max < TestValues(j, i) Then Max = TestValues(j, i)
        Next j
      End If
    Next i
    Return Max
  End Function

  Private Function FindMin() As Single
    Dim i, j As Integer
    Dim ctPhase As Integer = 3
    Dim Min As Single = TestValues(0, 0)
    For i = 0 To MaxRow - 1
      If Tested(i) Then
        For j = 0 To ctPhase - 1
          If Min > TestValues(j, i) Then Min = TestValues(j, i)
        Next
      End If
    Next
    Return Min
  End Function

  ''' <summary>
  ''' Called at the end of a sweep: below a full turn it offers to extend the grid to 360 degrees
  ''' while keeping the readings taken so far, otherwise it announces the end of the test.
  ''' </summary>
  Private Sub EndTest()
    ' Number of steps in a full turn, e.g. Int(360 / 5) = 72; a 90-degree sweep ending at row 18
    ' is below that and is offered the extension.
    Dim MaxCheck As Integer = Int(360 / DefRICIncrement)
    If TestRow < MaxCheck Then
      Dim Response As DialogResult
      Dim ChangeDeg As Integer = 360
      Response = MessageBox.Show(Me, MultiLang.TranslateFormat("End of recommended test.{0}{1}Do you want to continue to {2} degrees?", Chr(13), Chr(10), ChangeDeg),
                                 MultiLang.Translate("Rotor Influence Check"),
                                 MessageBoxButtons.YesNo,
                                 MessageBoxIcon.Question)
      If Response = DialogResult.Yes Then
        ' FillOutDataGrid clears both arrays, so the readings and flags are copied out first and
        ' restored into the first PreviousMaxRow rows afterwards.
        Dim TempValues(3, MaxRow - 1) As Single
        Dim TempTested(MaxRow - 1) As Boolean
        Dim i, j As Integer
        Dim PreviousMaxRow As Integer = MaxRow

        For i = 0 To PreviousMaxRow - 1
          TempTested(i) = Tested(i)
          For j = 0 To 3
            TempValues(j, i) = TestValues(j, i)
          Next
        Next

        ' Setting RIC to 360 makes the rebuilt grid span a full turn, e.g. 73 rows with a 5-degree
        ' step.
        RIC = ChangeDeg
        FillOutDataGrid()

        For i = 0 To PreviousMaxRow - 1
          Tested(i) = TempTested(i)
          For j = 0 To 3
            TestValues(j, i) = TempValues(j, i)
          Next
        Next

        ' The count is the number of rows after the current one, e.g. 73 - 18 - 1 = 54 for the
        ' 90-to-360 example.
        AddAdditionlTestPoints(MaxRow - TestRow - 1)

        TestRow += 1
        HighLightRow()
      Else
        ' Declining in practice mode unticks test-and-continue.
        If UI.ActiveSelection.isPractice Then
          chkTestAndContinue.Checked = False
        End If
      End If
    Else
      If UI.ActiveSelection.isPractice Then
        chkTestAndContinue.Checked = False
      End If
      MessageBox.Show(MultiLang.Translate("End of test."), MultiLang.Translate("Rotor Influence Check"), MessageBoxButtons.OK)
      ClsUtil.EnableX(Me)
    End If
  End Sub

  ''' <summary>
  ''' Each phase is compared only with its own limit, and only when that limit exists.
  ''' </summary>
  Private Function DoesRowContainOutOfRange(ByVal row As Integer) As Boolean
    DoesRowContainOutOfRange = False
    If OverExists_Ind12 = True Then
      If TestValues(0, row) >= OverRangePlotValue_Ind12 Then
        DoesRowContainOutOfRange = True
      End If
    End If
    If OverExists_Ind13 = True Then
      If TestValues(1, row) >= OverRangePlotValue_Ind13 Then
        DoesRowContainOutOfRange = True
      End If
    End If
    If OverExists_Ind23 = True Then
      If TestValues(2, row) >= OverRangePlotValue_Ind23 Then
        DoesRowContainOutOfRange = True
      End If
    End If
  End Function

  ''' <summary>
  ''' Scans tested rows only; each of the three readings is compared with every limit that exists,
  ''' so a row counts when any reading reaches any of the three plot values.
  ''' </summary>
  Private Function DoesTestContainOutOfRange() As Boolean

    Dim j, k As Integer

    DoesTestContainOutOfRange = False
    For j = 0 To MaxRow - 1
      If Tested(j) Then
        For k = 0 To 2
          If OverExists_Ind12 = True Then
            If TestValues(k, j) >= OverRangePlotValue_Ind12 Then
              DoesTestContainOutOfRange = True
            End If
          End If
          If OverExists_Ind13 = True Then
            If TestValues(k, j) >= OverRangePlotValue_Ind13 Then
              DoesTestContainOutOfRange = True
            End If
          End If
          If OverExists_Ind23 = True Then
            If TestValues(k, j) >= OverRangePlotValue_Ind23 Then
              DoesTestContainOutOfRange = True
            End If
          End If
        Next k
      End If
    Next j

  End Function

#Region " Scaling "

  ''' <summary>
  ''' Takes the plot_value of the first matching row as the limit.
  ''' </summary>
  Private Sub getOverangeValFromDataRows(rows As DataRow(),
                                         ByRef overRangeVal As Single,
                                         ByRef overRangeExists As Boolean)
    If rows.Length > 0 Then
      overRangeExists = True
      overRangeVal = CType(rows(0).Item("plot_value"), Single)
    Else
      ' With no rows the flag is cleared and the previous limit value is left as it was.
      overRangeExists = False
    End If
  End Sub

  ''' <summary>
  ''' The scale index and slider go to the charting helper, which zooms the X axis of the primary
  ''' group; the imbalance handlers do the same for the other chart.
  ''' </summary>
  Private Sub cboScaleInductance_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScaleInductance.SelectedIndexChanged
    charting.chartzoom(ChartInductance.ChartArea.AxisX, ChartInductance.ChartGroups(ChGroup_Prm), cboScaleInductance.SelectedIndex, GraphSliderInductance)
  End Sub

  ''' <summary>
  ''' Scrolls the zoomed X axis of the inductance chart to follow the slider.
  ''' </summary>
  Private Sub GraphSliderInductance_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphSliderInductance.ValueChanged
    charting.SliderScroll(ChartInductance.ChartArea.AxisX, ChartInductance.ChartGroups(ChGroup_Prm), GraphSliderInductance)
  End Sub
  Private Sub GraphSliderImbalance_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphSliderImbalance.ValueChanged
    charting.SliderScroll(ChartImbalance.ChartArea.AxisX, ChartImbalance.ChartGroups(ChGroup_Prm), GraphSliderImbalance)
  End Sub

  Private Sub cboScaleImbalance_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScaleImbalance.SelectedIndexChanged
    charting.chartzoom(ChartImbalance.ChartArea.AxisX, ChartImbalance.ChartGroups(ChGroup_Prm), cboScaleImbalance.SelectedIndex, GraphSliderImbalance)
  End Sub

#End Region

  ''' <summary>
  ''' The key is swallowed when the charting helper rejects it, with 3 and 2 decimal places as its
  ''' limits.
  ''' </summary>
  Private Sub cboValIncr_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboValIncr.KeyPress
    Dim decimalPlaces As Integer = 2
    e.Handled = Not charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, decimalPlaces)
  End Sub
  ''' <summary>
  ''' Same validation as the Enter handler, so leaving the box also commits or restores the step.
  ''' </summary>
  Private Sub cboValIncr_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboValIncr.LostFocus
    Dim Newdeg As Single
    Try
      Newdeg = cboValIncr.Text
    Catch ex As Exception
      MessageBox.Show(MultiLang.Translate("Please enter a valid number."), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
      cboValIncr.Text = Format(deg, "#0.00")
      Exit Sub
    End Try
    ' Out-of-range steps restore the previous value rather than rebuilding the grid.
    If Newdeg <= 0 Or Newdeg >= RIC Then
      MessageBox.Show(MultiLang.TranslateFormat("Increment must be less than {0} degrees", RIC), MultiLang.Translate("RIC Test"), MessageBoxButtons.OK)
      cboValIncr.Text = Format(Me.deg, "#0.00")
      Exit Sub
    End If

    If deg = Newdeg Then Exit Sub
    deg = Newdeg
    deg = Format(deg, "#0.00")
    DefRICIncrement = Format(deg, "#0.00")
    FillOutDataGrid()
    lblValIncr.Text = Format(Me.deg, "#0.00")
  End Sub

#End Region


  ''' <summary>
  ''' Pending messages are processed first so the focus set on the test button takes effect once the
  ''' form is shown.
  ''' </summary>
  Private Sub RICTest_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Application.DoEvents()
    Me.ActiveControl = ButtonTest
    ButtonTest.Focus()
  End Sub

  Public Sub CloseFormStackable() Implements Simplified.IFormStackable.CloseFormStackable
    Me.Close()
  End Sub

  ''' <summary>
  ''' Shadows exists so the interface's Show maps to the ordinary Form.Show.
  ''' </summary>
  Public Shadows Sub Show() Implements Simplified.IFormStackable.Show
    MyBase.Show()
  End Sub

  ''' <summary>
  ''' Runs only on a user's choice, not when FillFrequencyComboBox sets the index.
  ''' </summary>
  Private Sub cboxFrequency_SelectionChangeCommited(sender As Object, e As EventArgs) Handles cboxFrequency.SelectionChangeCommitted
    ' The item is 1200 or 300 and becomes the reference value for limit lookups.
    TestFreq = cboxFrequency.SelectedItem
    Dim foundRows() As System.Data.DataRow
    foundRows = GetOverrangeRows(ConstantsEntities.DIAG_TECH_CLASS.Rotor, GetBelmemexTechTypeId.CurrentTester, ConstantsEntities.MLOC_TYPES.Inductance12, TestFreq, "U")
    ' Upper limits of the three inductance location types are reloaded for the chosen frequency;
    ' these feed the out-of-range scans that decide whether LocalLIREccenCheck shows numbers or
    ' alerts.
    getOverangeValFromDataRows(foundRows, OverRangePlotValue_Ind12, OverExists_Ind12)
    foundRows = GetOverrangeRows(ConstantsEntities.DIAG_TECH_CLASS.Rotor, GetBelmemexTechTypeId.CurrentTester, ConstantsEntities.MLOC_TYPES.Inductance13, TestFreq, "U")
    getOverangeValFromDataRows(foundRows, OverRangePlotValue_Ind13, OverExists_Ind13)
    foundRows = GetOverrangeRows(ConstantsEntities.DIAG_TECH_CLASS.Rotor, GetBelmemexTechTypeId.CurrentTester, ConstantsEntities.MLOC_TYPES.Inductance23, TestFreq, "U")
    getOverangeValFromDataRows(foundRows, OverRangePlotValue_Ind23, OverExists_Ind23)
  End Sub

End Class
End Namespace
