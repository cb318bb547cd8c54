''' <summary>
''' The P-series tester's command layer on its data port (opened by ModMCERun.ModOpenSerPort at 9600 baud, the port the
''' high-voltage supply commands share). Each command is one line ended by CR LF; the tester answers one line:
''' "OK" or "OK;&lt;values&gt;" when done, "FAIL;&lt;code&gt;" when not. Commands: POWER ON &lt;max volts&gt; (answer: unit id),
''' UNITID? (unit id), LEAD &lt;n&gt; (lead impedance, ohm), RES &lt;phase pair&gt; (resistance, ohm), IND &lt;phase pair&gt;,&lt;Hz&gt;
''' (inductance, mH), CAP &lt;lead&gt; (capacitance to ground, nF), COMBO GREEN|RED ON|OFF, COMBO SETUP|SHUTDOWN,
''' CHECKBAR (connected 1/0, ohm), SETUPBAR, SHORT. In practice mode nothing is sent.
''' </summary>
Module ModLowLevel
    ''' <summary>Status results: done; the value measured is conformed ("Good" data quality); the tester failed or did not answer.</summary>
    Public Const NoError As Short = 1
    Public Const ConformedCurrent As Short = 2
    Public Const ExternalError As Short = 3
    Private Const BadData As Short = 4
    ''' <summary>The unit id the tester answered to its last power-on (PSeriesUnitID); 0 before one.</summary>
    Public PoweredOnUnitID As Short

    ''' <summary>
    ''' Sends one command and reads the answer line for up to TimeOut seconds. True when it begins with OK; the values
    ''' after "OK;" are returned in Values. A FAIL answer or none gives False, with the answer in Values.
    ''' </summary>
    Function ModExchange(ByVal Command As String, ByRef Values As String, ByRef FilePath As String, Optional ByVal TimeOut As Short = 10) As Boolean
        Dim Message(0) As String
        Dim RetStr As String = ""
        Dim StartTime As DateTime = DateTime.Now
        Dim EndTime As DateTime = StartTime.AddSeconds(TimeOut)
        Dim MyTimer As Short = 50

        ' Drops anything left over so the answer is not mixed with older bytes.
        RetStr = dbc.Input
        RetStr = ""
        dbc.Output(Command & vbCrLf)
        Do
            Application.DoEvents()
            pause(MyTimer)
            RetStr = RetStr & dbc.Input
        Loop Until InStr(1, RetStr, vbLf) > 0 Or DateTime.Now >= EndTime

        If InStr(1, RetStr, vbLf) = 0 Then
            Message(0) = " ,            ,            , " & Command & ",  TimeOut Error, No CrLf -- RetVal Val, " & RetStr & NEWLINE(0)
            LogString(Message, FilePath, 1, False)
            Values = ""
            Return False
        End If
        RetStr = RetStr.Substring(0, InStr(1, RetStr, vbLf) - 1).TrimEnd(vbCr(0))
        Message(0) = " ,            ,            , " & Command & ",  CrLf Found -- TestTime, " & DateTime.Now.Subtract(StartTime).ToString & " RetVal Val: " & RetStr & NEWLINE(0)
        LogString(Message, FilePath, 1, False)

        If RetStr.StartsWith("OK") Then
            Values = If(RetStr.Length > 3, RetStr.Substring(3), "")
            Return True
        End If
        Values = RetStr
        Return False
    End Function

    Private Function Number(ByVal text As String) As Single
        Return Single.Parse(text.Trim(), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Opens the data port and powers the tester on; UnitID gives the maximum voltage and returns the unit (Z8) id.</summary>
    Function ModMCEPowerOn(ByRef CommPort As Short, ByRef UnitID As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        If IsPractice Then Return NoError
        Try
            If ModOpenSerPort(CommPort, IsPractice) <> NoError Then Return ExternalError
            Dim values As String = ""
            If Not ModExchange("POWER ON " & UnitID, values, FilePath) Then Return ExternalError
            UnitID = CShort(Number(values))
            PoweredOnUnitID = UnitID
            Return NoError
        Catch ex As Exception
            Debug.DisplayError(ex, "ModMCEPowerOn")
            Return ExternalError
        End Try
    End Function

    Function ModUnitIDCheck(ByRef zChipID As Long, Optional ByRef IsPractice As Boolean = False) As Short
        If IsPractice Then Return NoError
        Dim values As String = ""
        If Not ModExchange("UNITID?", values, "") Then Return ExternalError
        zChipID = CLng(Number(values))
        Return NoError
    End Function

    ''' <summary>Sends a measuring command; on OK the first value is the reading and DataQuality is conformed.</summary>
    Private Function Measure(ByVal Command As String, ByRef Reading As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, ByVal IsPractice As Boolean, ByVal PracticeValue As Single) As Short
        If IsPractice Then
            Reading = PracticeValue
            DataQuality = ConformedCurrent
            Return NoError
        End If
        Dim values As String = ""
        If Not ModExchange(Command, values, FilePath) Then
            DataQuality = BadData
            MessageText = belmemex.util.MultiLang.Translate("The tester did not complete: ") & Command & " " & values
            Return ExternalError
        End If
        Reading = Number(values.Split(","c)(0))
        DataQuality = ConformedCurrent
        Return NoError
    End Function

    Function ModLeadCheck(ByRef CalValue() As Single, ByRef Lead As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return Measure("LEAD " & Lead, TestValue, DataQuality, FilePath, MessageText, IsPractice, 0.5)
    End Function

    ''' <summary>Phase-to-phase resistance in ohm; ActualScale names the range it was read in, ScaleFactor converts ohm to it.</summary>
    Function ModCaptureResPhToPh(ByRef CalValue() As Single, ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String, ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim result As Short = Measure("RES " & PhToPh, TestValue, DataQuality, FilePath, MessageText, IsPractice, 1.0)
        If result = NoError Then
            ActualScale = If(TestValue < 1, "mOhm", If(TestValue < 1000, "Ohm", "kOhm"))
            If InitialScale = "" Then InitialScale = ActualScale
            ScaleFactor = If(TestValue < 1, 1000.0F, If(TestValue < 1000, 1.0F, 0.001F))
        End If
        Return result
    End Function

    Function ModCaptureIndPhToPh(ByRef CalValue() As Single, ByRef ResisVal As Single, ByRef PhToPh As Short, ByRef TestFreq As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False, Optional ByRef Owner As Object = Nothing) As Short
        Return Measure("IND " & PhToPh & "," & TestFreq, TestValue, DataQuality, FilePath, MessageText, IsPractice, 10.0)
    End Function

    Function ModCaptureCapToGND(ByRef CalValue() As Single, ByRef LeadNum As Short, ByRef CapValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False, Optional ByRef Owner As Object = Nothing) As Short
        Return Measure("CAP " & LeadNum, CapValue, DataQuality, FilePath, MessageText, IsPractice, 20.0)
    End Function

    Private Function Simple(ByVal Command As String, ByVal IsPractice As Boolean, Optional ByVal FilePath As String = "") As Short
        If IsPractice Then Return NoError
        Dim values As String = ""
        Return If(ModExchange(Command, values, FilePath), NoError, ExternalError)
    End Function

    Function ModComboBoxGreenOn(Optional ByRef IsPractice As Boolean = False) As Short
        Return Simple("COMBO GREEN ON", IsPractice)
    End Function

    Function ModComboBoxGreenOff(Optional ByRef IsPractice As Boolean = False) As Short
        Return Simple("COMBO GREEN OFF", IsPractice)
    End Function

    Function ModComboBoxRedOn(Optional ByRef IsPractice As Boolean = False) As Short
        Return Simple("COMBO RED ON", IsPractice)
    End Function

    Function ModComboBoxRedOff(Optional ByRef IsPractice As Boolean = False) As Short
        Return Simple("COMBO RED OFF", IsPractice)
    End Function

    Function ModComboBoxSetup(Optional ByRef IsPractice As Boolean = False) As Short
        Return Simple("COMBO SETUP", IsPractice)
    End Function

    Function ModComboBoxShutDown(Optional ByRef IsPractice As Boolean = False) As Short
        Return Simple("COMBO SHUTDOWN", IsPractice)
    End Function

    ''' <summary>Checks the lead bar: IsConnected and its impedance (ohm).</summary>
    Function ModLeadCheckBar(ByRef IsConnected As Boolean, ByRef returnValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        If IsPractice Then
            IsConnected = True
            DataQuality = ConformedCurrent
            Return NoError
        End If
        Dim values As String = ""
        If Not ModExchange("CHECKBAR", values, FilePath) Then
            DataQuality = BadData
            Return ExternalError
        End If
        Dim fields() As String = values.Split(","c)
        IsConnected = fields(0).Trim() = "1"
        returnValue = Number(fields(1))
        DataQuality = ConformedCurrent
        Return NoError
    End Function

    Function ModSetupCheckBar(ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim result As Short = Simple("SETUPBAR", IsPractice, FilePath)
        DataQuality = If(result = NoError, ConformedCurrent, BadData)
        Return result
    End Function

    ''' <summary>Shorts the high-voltage output to discharge it.</summary>
    Function ModSupplyShort(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return Simple("SHORT", IsPractice, FilePath)
    End Function
End Module
