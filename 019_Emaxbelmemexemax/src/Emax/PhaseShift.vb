' Looks for a phase shift in logged power data and records it through a late-bound logger.
' LogPhaseShift passes an XML string of PowerData elements to DetectPhaseShift, which parses them
' into PowerData samples and scans consecutive pairs on each of the six channels.
' MeasurePhaseShift finds falling zero crossings and keeps the last crossing index per channel in
' an array owned by DetectPhaseShift. It reports a shift when the spacing between two crossings
' differs from 204.8 samples by more than 3. The first shift found ends the scan, and
' LogPhaseShift writes its channel, angle and crossing indices as a PhaseShift log node.
Imports Emax.belmemex.emax
Namespace Global.Emax
Public Class PhaseShift
    ''' <summary>
    ''' Lists channels in the same order as the Channel names in LogPhaseShift and the channelIndex
    ''' branches in MeasurePhaseShift.
    ''' </summary>
    Enum ChannelID
        V1
        V2
        V3
        C1
        C2
        C3
    End Enum

    ''' <summary>
    ''' Late-bound logger; StartLogNode, LogData and FinishLogNode are resolved at run time.
    ''' </summary>
    Private _OnLine
    Public Result As String = ""
    Public Status As String = "No Status"
    Public ReadOnly Property OnLine
        Get
            Return _OnLine
        End Get
    End Property
    Public Sub New(ByRef OnLine)
        _OnLine = OnLine
    End Sub
    ''' <summary>
    ''' Returns True whenever detection finishes without an exception, whether or not a shift was
    ''' found; a shift is logged as one PhaseShift node with its tag, channel name, angle and
    ''' one-based crossing indices.
    ''' </summary>
    Public Function LogPhaseShift(ByRef XmlDataTag As String, ByRef XmlData As String) As Boolean
        Dim Succeeded As Boolean = False
        Try
            Dim Channel As String() = {"V1", "V2", "V3", "C1", "C2", "C3"}
            Dim g As Integer = 0
            ' For the tag PowerData1 an empty PhaseShift node is written first, before any
            ' detection result.
            If XmlDataTag = "PowerData1" Then
                OnLine.StartLogNode("PhaseShift")
                OnLine.FinishLogNode("PhaseShift")
            End If
            Dim PhaseShift As Single
            Dim Crossing_Zero_Channel As Integer, _FirstCross As Integer, _SecondCross As Integer
            If DetectPhaseShift(XmlData, PhaseShift, Crossing_Zero_Channel, _FirstCross, _SecondCross) Then
                OnLine.StartLogNode("PhaseShift")
                OnLine.LogData("DataTag", XmlDataTag)
                OnLine.LogData("Channel", Channel(Crossing_Zero_Channel))
                OnLine.LogData("Shift", PhaseShift)
                ' Indices are kept zero-based and logged one-based.
                OnLine.LogData("FirstCrossIndex", _FirstCross + 1)
                OnLine.LogData("SecondCrossIndex", _SecondCross + 1)
                OnLine.FinishLogNode("PhaseShift")
            End If
            Succeeded = True
        Catch ex As Exception
            Console.WriteLine("The process failed: {0}", ex.ToString())
        End Try
        Return Succeeded
    End Function
    Function DetectPhaseShift(ByRef XmlData As String, ByRef PhaseShift As Single, ByRef Channel As Integer, ByRef FirstCross As Integer, ByRef SecondCross As Integer) As Boolean
        Dim xmlDoc As New Xml.XmlDocument()
        ' Setting the resolver to Nothing stops the parser from fetching external resources
        ' referenced by the XML.
        xmlDoc.XmlResolver = Nothing
        DetectPhaseShift = False
        Try
            xmlDoc.LoadXml(XmlData)
            ' Each PowerData element becomes one sample; its V1 to C3 children are read by name,
            ' other children are ignored, and a missing child leaves that value at 0.
            Dim NodeList As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("PowerData")
            Dim Num As Integer = 0
            Dim LogSet As PowerData() = {New PowerData}
            ' Holds at most 12288 samples; a document with more PowerData elements throws an index
            ' error, which is printed and rethrown.
            ReDim LogSet(12287)
            For Each xmlNod As Xml.XmlNode In NodeList
                Dim PowerDataNodes As Xml.XmlNodeList = xmlNod.ChildNodes
                LogSet(Num) = New PowerData
                For Each xmlChild As Xml.XmlNode In PowerDataNodes
                    Select Case xmlChild.Name
                        Case "V1"
                            LogSet(Num).V1 = CSng(xmlChild.InnerText)
                        Case "V2"
                            LogSet(Num).V2 = CSng(xmlChild.InnerText)
                        Case "V3"
                            LogSet(Num).V3 = CSng(xmlChild.InnerText)
                        Case "C1"
                            LogSet(Num).C1 = CSng(xmlChild.InnerText)
                        Case "C2"
                            LogSet(Num).C2 = CSng(xmlChild.InnerText)
                        Case "C3"
                            LogSet(Num).C3 = CSng(xmlChild.InnerText)
                    End Select
                Next
                Num += 1
            Next

            Dim g As Integer
            ' Last falling zero crossing per channel, -1 meaning none yet; shared across the whole
            ' scan through MeasurePhaseShift's ByRef parameter.
            Dim FirstCrossArray(5) As Integer
            For g = 0 To 5
                FirstCrossArray(g) = -1
            Next
            PhaseShift = 0.0!
            Dim i, ch, M As Integer
            ' Stops one sample early because MeasurePhaseShift also reads sample i+1; with fewer
            ' than two samples the loop does not run and the result is False.
            M = Num - 2
            ' Samples outer, channels inner, so the first reported shift is the earliest in time,
            ' with V1 first on a tie.
            For i = 0 To M
                For ch = 0 To 5
                    If MeasurePhaseShift(LogSet, i, FirstCrossArray(ch), ch, PhaseShift, FirstCross, SecondCross) Then

                        Channel = ch
                        DetectPhaseShift = True
                        Exit Function
                    End If
                Next
            Next
        Catch ex As Exception

            Console.WriteLine(ex.Message)
            Throw
        End Try
    End Function
    ''' <summary>
    ''' A falling crossing is a positive value followed by zero or a negative one. The first
    ''' crossing on a channel only records its index. Each later one measures the spacing from the
    ''' previous crossing and then becomes the new reference, whether or not a shift is reported.
    ''' </summary>
    Function MeasurePhaseShift(ByRef PowerDataPoints As PowerData(), ByVal currentSampleIndex As Integer, ByRef crossingZeroIndex As Integer, ByRef channelIndex As Integer, ByRef PhaseShift As Single, ByRef FirstCross As Integer, ByRef SecondCross As Integer) As Boolean
        Dim currentPowerData As PowerData = PowerDataPoints(currentSampleIndex)
        Dim nextPowerData As PowerData = PowerDataPoints(currentSampleIndex + 1)
        MeasurePhaseShift = False
        Dim currentValue, nextValue As Single
        If channelIndex = 0 Then
            currentValue = currentPowerData.V1
            nextValue = nextPowerData.V1
        ElseIf channelIndex = 1 Then
            currentValue = currentPowerData.V2
            nextValue = nextPowerData.V2
        ElseIf channelIndex = 2 Then
            currentValue = currentPowerData.V3
            nextValue = nextPowerData.V3
        ElseIf channelIndex = 3 Then
            currentValue = currentPowerData.C1
            nextValue = nextPowerData.C1
        ElseIf channelIndex = 4 Then
            currentValue = currentPowerData.C2
            nextValue = nextPowerData.C2
        ElseIf channelIndex = 5 Then
            currentValue = currentPowerData.C3
            nextValue = nextPowerData.C3
        Else
            ' A channel index outside 0 to 5 returns False without reading any value.
            Exit Function
        End If
        If currentValue > 0 And nextValue <= 0 Then
            If crossingZeroIndex = -1 Then
                crossingZeroIndex = currentSampleIndex
            Else
                Dim delta As Single = currentSampleIndex - crossingZeroIndex
                FirstCross = crossingZeroIndex
                SecondCross = currentSampleIndex
                crossingZeroIndex = currentSampleIndex
                ' Example: crossings at 10 and 220 give delta 210 and a difference of 5.2, above
                ' the tolerance of 3, so PhaseShift = 5.2 / 204.8 * 360 = 9.140625 degrees.
                ' Spacings from 202 to 207 report nothing, and the sign is positive when the
                ' spacing exceeds 204.8.
                Dim AbsPhaseChange As Single = delta - 204.8!
                If Math.Abs(AbsPhaseChange) > 3 Then
                    PhaseShift = AbsPhaseChange / 204.8! * 360
                    MeasurePhaseShift = True
                Else

                End If
            End If
        Else

        End If
    End Function
End Class
''' <summary>
''' Holds one sample of all six channels; DetectPhaseShift uses the empty constructor and sets only
''' the channel values, so Index stays 0 there.
''' </summary>
Public Class PowerData
    Public Index As Integer
    Public V1, V2, V3, C1, C2, C3 As Single
    Sub New(_Index As Integer, _V1 As Single, _V2 As Single, _V3 As Single, _C1 As Single, _C2 As Single, _C3 As Single)
        Index = _Index
        V1 = _V1
        V2 = _V2
        V3 = _V3
        C1 = _C1
        C2 = _C2
        C3 = _C3
    End Sub
    Sub New()

    End Sub
End Class

End Namespace
