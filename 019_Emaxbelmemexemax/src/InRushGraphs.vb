' Configures C1Chart controls to display inrush test data in three layouts: a raw time-domain
' view, a single RMS trace, and a six-channel view that pairs a raw chart with an RMS chart. Each
' public method follows the same order. The late-bound charting component builds the series. A
' series is appended and the cursors are initialized. A legend is drawn into a separate legend
' chart. Finally the X axis is zoomed to a scale index from the test spec and the Y axis
' annotation is formatted. Option Strict Off lets the Object-typed charting reference be called
' late-bound.
Option Strict Off
Imports System.Data.SqlClient
Imports C1.Win.C1Chart
Imports ZenroLin
Imports System.IO
Imports System.Math
Imports System.Windows.Forms
Public Class InRushGraphs

#Region " Class Level Declarations "
    Dim _refs As ReferenceObjects
    Dim _chartLegend As ChartLegend
    ''' <summary>
    ''' Obtained from the reference objects as an untyped Object, so its members are resolved only
    ''' at run time and a missing member fails only when called.
    ''' </summary>
    Dim _chartingRef As Object

#End Region

#Region " Class Constructor "

    ''' <summary>
    ''' The legend helper is built on the same charting component that the graph methods use.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        _refs = refs
        _chartingRef = _refs.GetComponentRef("Charting")
        _chartLegend = New ChartLegend(_chartingRef)
    End Sub

#End Region

#Region " Public Methods "

    Public Function TimeDomain(ByRef chart As C1.Win.C1Chart.C1Chart,
                               ByRef chartLegend As C1.Win.C1Chart.C1Chart,
                               ByRef atd As zenrolin.belmemex.emax.ActiveTestData) As Boolean
        Try
            Dim curGrpPrm As Byte = atd.inrush.Spec.chGroup_Prm
            Dim curGrpSec As Byte = atd.inrush.Spec.chGroup_Sec
            ' The chart's Tag carries the trend scale and is converted implicitly; a Tag of
            ' Nothing becomes 0.
            Dim msTrend_Scale As Integer = chart.Tag
            _chartingRef.GraphStartUpSixChannelRawData(chart, atd, msTrend_Scale)
            ' Appends a series after the raw-data series exist, so it must follow the startup call
            ' above.
            chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList.AddNewSeries()
            _chartingRef.InitializeCursors(chart, curGrpPrm, True, False, atd.inrush.Spec.chGroup_Prm, 3, -1)
            With atd.inrush.Spec
                ' Index of the last series, including the one just appended; a Count of zero gives
                ' -1, and then the loop does not run.
                Dim nSeries As Int32 = chart.ChartGroups(curGrpPrm).ChartData.SeriesList.Count - 1
                For k = 0 To nSeries
                    chart.ChartGroups(curGrpPrm).ChartData.SeriesList(k).Display = SeriesDisplayEnum.Show
                Next
                _chartLegend.Create(chart, chartLegend, curGrpPrm, curGrpSec, 3, 3)
                ' The time-domain view zooms with the raw scale index, unlike InRush, which uses
                ' ScaleIndex.
                _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(curGrpPrm), .ScaleIndexRaw)
                _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)
            End With
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function InRush(ByRef chart As C1.Win.C1Chart.C1Chart,
                               ByRef chartLegend As C1.Win.C1Chart.C1Chart,
                               ByRef atd As zenrolin.belmemex.emax.ActiveTestData) As Boolean
        Try
            Dim curGrpPrm As Byte = atd.inrush.Spec.chGroup_Prm
            Dim curGrpSec As Byte = atd.inrush.Spec.chGroup_Sec
            _chartingRef.GraphStartUp(chart, curGrpPrm,
                                      atd.inrush.SampNum, atd.inrush.SampFreq, atd.inrush.SampFreqFactor,
                                      atd.inrush.SelectedChannel, atd.inrush.RMSData, atd.com.m_TestTypeId)
            _chartingRef.InitializeCursors(chart, curGrpPrm, True, False, atd.inrush.Spec.chGroup_Prm, 1, -1)
            With atd.inrush.Spec
                ' Only series 1 is forced visible, so GraphStartUp must have created at least two
                ' series in the primary group.
                chart.ChartGroups(curGrpPrm).ChartData.SeriesList(1).Display = SeriesDisplayEnum.Show
                _chartLegend.Create(chart, chartLegend, curGrpPrm, curGrpSec, 1, 0)
                _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(curGrpPrm), .ScaleIndex)
                _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)
            End With
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function SixChannelInRush(ByRef chart As C1.Win.C1Chart.C1Chart,
                               ByRef chartLegend As C1.Win.C1Chart.C1Chart,
                               ByRef rmsChart As C1.Win.C1Chart.C1Chart,
                               ByRef rmsChartLegend As C1.Win.C1Chart.C1Chart,
                               ByRef atd As zenrolin.belmemex.emax.ActiveTestData) As Boolean
        Try
            Dim curGrpPrm As Byte = atd.inrush.Spec.chGroup_Prm
            Dim curGrpSec As Byte = atd.inrush.Spec.chGroup_Sec
            ' The RMS chart is built first, with group 0 used directly rather than the spec's
            ' primary group.
            _chartingRef.GraphStartUpSixChannelRMS(rmsChart, atd, 1)
            rmsChart.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
            ' Index of the series just added; for example, six existing series plus one gives a
            ' Count of 7 and an index of 6.
            Dim indexRms As Integer = (rmsChart.ChartGroups(0).ChartData.SeriesList.Count - 1)
            _chartingRef.InitializeCursors(rmsChart, 0, True, False, 0, indexRms, -1)
            _chartingRef.GraphStartUpSixChannelRawData(chart, atd, 4)
            chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList.AddNewSeries()
            ' The count is read from group 0 while the series was added to the primary group, so
            ' this is the new series only when chGroup_Prm is 0.
            Dim index As Integer = (chart.ChartGroups(0).ChartData.SeriesList.Count - 1)
            _chartingRef.InitializeCursors(chart, 0, True, False, 0, index, -1)
            _chartLegend.Create(rmsChart, rmsChartLegend, curGrpPrm, curGrpSec, 3, 3)
            ' Both legends take the same channel groups and differ only in their last argument, 3
            ' for RMS and 6 for raw.
            _chartLegend.Create(chart, chartLegend, curGrpPrm, curGrpSec, 3, 6)
            With atd.inrush.Spec
                _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(curGrpPrm), .ScaleIndexRaw)
                _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)
                ' The RMS chart zooms with ScaleIndex while the raw chart above uses
                ' ScaleIndexRaw.
                _chartingRef.ChartZoom(rmsChart.ChartArea.AxisX, rmsChart.ChartGroups(curGrpPrm), .ScaleIndex)
                _chartingRef.SetAxisAnnoFormat(rmsChart.ChartArea.AxisY)
            End With
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
