' Draws demodulation results onto C1Chart controls by passing every plotting step to a charting
' component fetched by name from ReferenceObjects. Calls on that component go through an Object
' reference, so they bind at run time. TimeDomain and Spectrum each plot the data first and then
' adjust the view. Both return True on success and rethrow any exception, so neither returns
' False.
Imports C1.Win.C1Chart
Imports System.Math
Imports BELMEMEX_VB
Public Class DemodGraphs

#Region "Variable Declarations"
    Dim _refs As ReferenceObjects
    Dim _chartLegend As ChartLegend
    Dim _chartingRef As Object
#End Region

#Region "Constructors and Destructors"
    Public Sub New(ByRef refs As ReferenceObjects)
        _refs = refs
        ' Because this reference is late-bound, a member missing from the component fails only
        ' when it is called.
        _chartingRef = _refs.GetComponentRef("Charting")
        ' The legend helper shares the same charting component.
        _chartLegend = New ChartLegend(_chartingRef)
    End Sub
#End Region

#Region "Public Methods"
    Public Function TimeDomain(ByRef chart As C1Chart, ByRef chartLegend As C1Chart, ByRef atd As ZenroLin.belmemex.emax.ActiveTestData) As Boolean


        Try
            Dim chGroup_Prm As Byte = atd.demod.TD.chGroup_Prm ' primary channel
            Dim chGroup_Sec As Byte = atd.demod.TD.chGroup_Sec


            ' graph result data
            If chartLegend Is Nothing Then
                ' Because chartLegend is ByRef, the caller's variable receives this new chart.
                chartLegend = New C1Chart()
            End If
            ' Plotting comes first, since the zoom and centering below read the primary group's
            ' ChartData.
            _chartingRef.GraphDemodTimeDomain(chart, atd.demod.TD.chGroup_Prm, atd.demod.CurrentData, atd.demod.Range, atd.demod.SampNum, atd.demod.SampFreq, atd.demod.SampFreqFactor)

            _chartLegend.Create(chart, chartLegend, chGroup_Prm, chGroup_Sec, 1, 0)


            ' zoom in time domain graph
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroup_Prm), atd.demod.TD.ScaleIndex)


            ' center at time t = 0
            _chartingRef.CenterAxisOnPoint(chart, chart.ChartGroups(chGroup_Prm).ChartData.MaxX, chGroup_Prm, 0)
            _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)


            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function Spectrum(ByRef chart As C1Chart, ByRef atd As ZenroLin.belmemex.emax.ActiveTestData) As Boolean
        Try

            Dim chGroup_Prm As Byte = atd.demod.Spec.chGroup_Prm
            Dim chGroup_Sec As Byte = atd.demod.Spec.chGroup_Sec
            _chartingRef.GraphDemodSpectrum(chart, chGroup_Prm, atd.demod.Range, atd.demod.SampNum, atd.demod.SampFreq, atd.demod.SampFreqFactor, atd.demod.DemodData, atd.com.m_TestTypeId)


            ' Cursors, zoom and Y-scale matching all act on the plotted spectrum, so they follow
            ' the plot call.
            _chartingRef.InitializeCursors(chart, atd.demod.Spec.chGroup_Prm, True, True, atd.demod.Spec.chGroup_Prm, 1, 2)


            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroup_Prm), atd.demod.Spec.ScaleIndex)


            _chartingRef.MatchYScales(chart)
            _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
