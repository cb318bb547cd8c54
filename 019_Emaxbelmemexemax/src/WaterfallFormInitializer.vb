' Builds and opens a waterfall graph window for a set of selected test dates.
' DisplayWaterfallGraph turns the dates into ActiveTestData entries, each filled by
' InitActiveTestDataForDate from the stored references and an ATDRetriever query. It then picks
' the window class from the test type. A retrieval-started event comes first, and the Finally
' block always raises the finished event, even after an error or for an unsupported test type.
Imports C1.Win.C1Chart
Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports Emax.FW.abstractions
Imports Emax.FW.concrete
Imports Emax.WindowControl
Public Class WaterfallFormInitializer
    Private refs As ReferenceObjects
    Public Sub New(ByRef references As ReferenceObjects)
        Me.refs = references
    End Sub

    ''' <summary>
    ''' args is read late-bound, so it must expose selectedDates and TestTypeId at run time; a
    ''' missing member throws and is reported by the Catch.
    ''' </summary>
    Public Sub DisplayWaterfallGraph(args As Object)
        Try
            Global.belmemex.util.events.DataAccessEvents.RaiseDataRetrievalStarted(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs(Global.belmemex.util.MultiLang.Translate("Building graph...")))

            Dim atdList As List(Of ActiveTestData) = GenerateATDListForSelectedDates(args.selectedDates)
            ' The window receives a new ReferenceObjects built from the stored UI reference, while
            ' the data entries use the stored references directly.
            Dim ref As ReferenceObjects = ReferenceObjects.CreateReferenceObject(refs.UI)

            Select Case CType(args.TestTypeId, BelmemexTestTypes)
                Case BelmemexTestTypes.Rotor_Evaluation
                    Dim form As New RotorEvalWaterfall(ref, atdList)
                    form.Show(False)
                Case BelmemexTestTypes.InRush_Current
                    ' Only the first entry's capture type chooses between the six-channel and
                    ' standard inrush windows; with no retrieved dates, indexing entry 0 throws
                    ' and the Catch reports it.
                    If atdList(0).inrush.CaptureType = eInRushCaptureType.SixChannelInRush Then
                        Dim form As New InrushWaterfallSixChannel(ref, atdList)
                        form.Show(False)
                    Else
                        Dim form As New InrushWaterfall(ref, atdList)
                        form.Show(False)
                    End If
                Case BelmemexTestTypes.Demodulation
                    Dim form As New DemodWaterfall(ref, atdList)
                    form.Show(False)
                Case BelmemexTestTypes.Eccentricity
                    Dim form As New EccentricityWaterfall(ref, atdList)
                    form.Show(False)
                Case BelmemexTestTypes.SweptSignalForFilterATD
                    Dim form As New PowerFFTWaterfall(ref, atdList)
                    form.Show(False)
                Case Else
                    InformUser.Info(Global.belmemex.util.MultiLang.Translate("Waterfall is not available for the selected test."), Global.belmemex.util.MultiLang.Translate("Not Available"))
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            Global.belmemex.util.events.DataAccessEvents.RaiseDataRetrievalFinished(New Global.belmemex.util.events.DataAccessEvents.DataAccessEventArgs(Global.belmemex.util.MultiLang.Translate("Finished building graph.")))
        End Try
    End Sub

    Private Function GenerateATDListForSelectedDates(dateList As List(Of String)) As List(Of ActiveTestData)
        Dim atdList As New List(Of ActiveTestData)
        ' Keeps one entry per date in the given order. A date whose retrieval fails adds
        ' no entry, so the list length can be less than the date count.
        For Each d As String In dateList
            Dim atd As ActiveTestData = InitActiveTestDataForDate(d)
            If atd IsNot Nothing Then
                atdList.Add(atd)
            End If
        Next
        Return atdList
    End Function


    ''' <summary>
    ''' Every call makes its own entry and retriever, with messages hidden and online mode set
    ''' before the query; Nothing is returned when the query reports failure.
    ''' </summary>
    Private Function InitActiveTestDataForDate(gmtTestDate As String) As ActiveTestData
        Dim atd As New ActiveTestData
        atd.com.isMsgHide = True
        atd.setUiRef(refs.UI)
        atd.assemblyLocation = refs.Location
        atd.setpdoRef(refs.Pdo)
        atd.com.m_Mode = Mode.Online

        Dim ad As New ATDRetriever(refs)

        If Not ad.GetCommonActiveDataOnDate(atd, gmtTestDate) Then
            Return Nothing
        End If

        Return atd
    End Function
End Class
