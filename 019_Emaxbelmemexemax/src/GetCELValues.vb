' Reads calibration coefficients and DC offsets, either through the online object of the "MCIRunM"
' component or from XML files in the assembly folder, and reads hardware settings from
' emaxcfg.xml. ModularCalValues looks up the probe's SGL_OUTPUT and MAXIMUM_PROBE_INPUT in
' emaxprb.xml, sets the Hybrid flag from the active selection, then asks the online object for
' values up to three times. PreModularCalValues picks a source by isPSeries: False goes through
' ModularCalValues, True takes the newest rows of EmaxCal.xml. findCalValueForAuto only checks
' that usable calibration data exists for the selected probe, and EmaxTechType maps the active
' selection to an integer id.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Windows.Forms
Imports System.Xml
Imports Emax
Imports Emax.belmemex
Imports Emax.belmemex.pri
Imports Emax.belmemex.sales
Imports Review
Imports System.Globalization
Imports belmemex.util

''' <summary>
''' Each device read here retries up to three times and counts as successful only when the online
''' object returns 1; results come back through the ByRef arguments passed on to it.
''' </summary>
Public Class ModularCalValues

    ''' <summary>
    ''' A missing probe row throws with a translated message. Parse failures and errors from the UI
    ''' or online object are not caught here, so they reach the caller.
    ''' </summary>
    Public Shared Function GetCurrentValues(ByRef UI As Object, ByVal assemblyLocation As String, ByVal IsPractice As Boolean, ByVal ProbeSetting As Integer, ByRef CalValC1 As Single, Optional ByRef CalValC2 As Single = 0, Optional ByRef CalValC3 As Single = 0, Optional ByRef Current_Offset As Single = 1, Optional ByVal IsInRushTest As Boolean = False) As Boolean
        Dim Probeds As New DataSet
        Dim probe_dr As DataRow()
        Dim ProbeFile As String

        Dim SGL_OUTPUT As Single
        Dim MAXIMUM_PROBE_INPUT As Single

        ProbeFile = Path.Combine(assemblyLocation, "emaxprb.xml")
        Probeds.ReadXml(ProbeFile)
        ' The integer is quoted into the filter as text, so ProbeSetting 3 gives "INT_PROBE_INDEX
        ' ='3'"; only the first matching row is used.
        probe_dr = Probeds.Tables("Probe_Output").Select("INT_PROBE_INDEX ='" & ProbeSetting & "'")
        If probe_dr.Length = 0 Then Throw New Exception(MultiLang.Translate("This selected probe does not exist on your probes list."))
        ' The invariant culture makes a value such as "0.1" parse the same under any regional
        ' decimal separator.
        SGL_OUTPUT = Single.Parse(probe_dr(0).Item("SGL_OUTPUT"), CultureInfo.InvariantCulture)
        MAXIMUM_PROBE_INPUT = Single.Parse(probe_dr(0).Item("MAXIMUM_PROBE_INPUT"), CultureInfo.InvariantCulture)

        Dim compRefEmax As Object = UI.getComponentRef("MCIRunM")

        ' Both branches below assign Hybrid, so a value left by an earlier selection is always
        ' replaced before the read.
        Dim obj As Object = compRefEmax.Online

        'Hybrid flag - if modular and comes from a PS50E
        If UI.activeSelection.TechComponent.tables("emax").rows(0).Item("Hybrid") = 1 Then
            obj.Hybrid = True
        Else
            obj.Hybrid = False
        End If

        Dim AttemptSucceeded As Boolean = False

        ' With SGL_OUTPUT zero or negative no read is attempted and the method returns False.
        If SGL_OUTPUT > 0 Then
            For attempts As Integer = 1 To 3
                If obj.GetCurrentValues(IsPractice, SGL_OUTPUT, CalValC1, CalValC2, CalValC3, Current_Offset, MAXIMUM_PROBE_INPUT, IsInRushTest) = 1 Then
                    AttemptSucceeded = True
                    Exit For
                End If
            Next
        End If

        Return AttemptSucceeded
    End Function

    ''' <summary>
    ''' Rescales existing current coefficients from probe OrgProbeSetting to probe ProbeSetting by
    ''' the ratio of their SGL_OUTPUT values. For example, original output 0.1, new output 0.01 and
    ''' CalValC1 50 give 50 * 0.1 = 5. This method returns True on every path: a missing file leaves
    ''' the values unchanged, and any exception shows a message and also returns True.
    ''' Current_Offset is never changed.
    ''' </summary>
    Public Shared Function GetChangedCurrentValues(ByVal assemblyLocation As String, ByVal ProbeSetting As Integer, ByVal OrgProbeSetting As Integer, ByRef CalValC1 As Single, Optional ByRef CalValC2 As Single = 0, Optional ByRef CalValC3 As Single = 0,
                                                   Optional ByRef Current_Offset As Single = 1, Optional ByVal IsInRushTest As Boolean = False) As Boolean
        Try
            Dim Probeds As New DataSet
            Dim probe_dr As DataRow()
            Dim ProbeFile As String

            Dim SGL_OUTPUT As Single
            Dim MAXIMUM_PROBE_INPUT As Single
            Dim OrgSGL_OUTPUT As Single
            Dim OrgMAXIMUM_PROBE_INPUT As Single
            ProbeFile = Path.Combine(assemblyLocation, "emaxprb.xml")
            If Not File.Exists(ProbeFile) Then Return True
            Probeds.ReadXml(Path.Combine(assemblyLocation, "emaxprb.xml"))
            probe_dr = Probeds.Tables("Probe_Output").Select("INT_PROBE_INDEX ='" & ProbeSetting & "'")
            ' A probe index with no row makes probe_dr(0) throw, which the Catch below reports.
            SGL_OUTPUT = Single.Parse(probe_dr(0).Item("SGL_OUTPUT"), CultureInfo.InvariantCulture)
            MAXIMUM_PROBE_INPUT = Single.Parse(probe_dr(0).Item("MAXIMUM_PROBE_INPUT"), CultureInfo.InvariantCulture)

            probe_dr = Probeds.Tables("Probe_Output").Select("INT_PROBE_INDEX ='" & OrgProbeSetting & "'")
            OrgSGL_OUTPUT = Single.Parse(probe_dr(0).Item("SGL_OUTPUT"), CultureInfo.InvariantCulture)
            OrgMAXIMUM_PROBE_INPUT = Single.Parse(probe_dr(0).Item("MAXIMUM_PROBE_INPUT"), CultureInfo.InvariantCulture)
            CalValC1 = CalValC1 * (SGL_OUTPUT / OrgSGL_OUTPUT)
            ' A zero C2 or C3 is left as zero; only nonzero coefficients are scaled.
            If CalValC2 <> 0 Then CalValC2 = CalValC2 * (SGL_OUTPUT / OrgSGL_OUTPUT)
            If CalValC3 <> 0 Then CalValC3 = CalValC3 * (SGL_OUTPUT / OrgSGL_OUTPUT)
            Return True
        Catch ex As Exception
            InformUser.ProgramError(MultiLang.Translate("Invalid EMAX Probes Information"), MultiLang.Translate("EMAX Probes Information"))
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Same retry pattern as GetCurrentValues, but no probe lookup is needed and any SGL_OUTPUT
    ''' check is absent, so at least one read is always attempted.
    ''' </summary>
    Public Shared Function GetVoltageValues(ByRef UI As Object, ByVal assemblyLocation As String, ByVal IsPractice As Boolean, ByRef CalValV1 As Single, Optional ByRef CalValV2 As Single = 0, Optional ByRef CalValV3 As Single = 0, Optional ByRef Voltage_Offset As Single = 1) As Boolean
        Dim compRefEmax As Object = UI.getComponentRef("MCIRunM")

        Dim obj As Object = compRefEmax.Online


        'Hybrid flag - if modular and comes from a PS50E
        If UI.activeSelection.TechComponent.tables("emax").rows(0).Item("Hybrid") = 1 Then
            obj.Hybrid = True
        Else
            obj.Hybrid = False
        End If

        Dim AttemptSucceeded As Boolean = False

        For attempts As Integer = 1 To 3
            If obj.GetVoltageValues(IsPractice, CalValV1, CalValV2, CalValV3, Voltage_Offset) = 1 Then
                AttemptSucceeded = True
                Exit For
            End If
        Next

        Return AttemptSucceeded
    End Function

End Class

Public Class PreModularCalValues
    ''' <summary>
    ''' Fills all voltage and current coefficients plus both offsets. It either returns True or
    ''' throws: a failed tester read shows a message and throws, and any other exception is
    ''' rethrown.
    ''' </summary>
    Public Shared Function getPowerCalValue(ByRef UI As Object, ByRef AssemblyLocation As String, ByVal ProbeSetting As Integer, ByRef CalValV1 As Single, ByRef CalValV2 As Single, ByRef CalValV3 As Single, ByRef CalValC1 As Single, ByRef CalValC2 As Single, ByRef CalValC3 As Single, ByRef Current_Offset As Single, ByRef Voltage_Offset As Single, ByRef isPSeries As Boolean) As Boolean
        Dim success As Boolean = True
        getPowerCalValue = False

        Try
            Dim IsPractice As Boolean = UI.ActiveSelection.isPractice
            Select Case isPSeries
                Case False
                    ' Or evaluates both sides, so the voltage read still runs when the current
                    ' read has already failed.
                    If Not ModularCalValues.GetCurrentValues(UI, AssemblyLocation, IsPractice, ProbeSetting, CalValC1, CalValC2, CalValC3, Current_Offset) Or Not ModularCalValues.GetVoltageValues(UI, AssemblyLocation, IsPractice, CalValV1, CalValV2, CalValV3, Voltage_Offset) Then
                        InformUser.ProgramError(MultiLang.Translate("Check Tester Connection."), MultiLang.Translate("EMAX Calibration"))
                        Throw New Exception
                    End If
                ' success is always True, so this case is the isPSeries True branch.
                Case success
                    Dim ds As New DataSet
                    Dim dr As DataRow()
                    Dim ic As CultureInfo = CultureInfo.InvariantCulture

                    ds.ReadXml(Path.Combine(AssemblyLocation, "EmaxCal.xml"))

                    ' Sorting DAT_DATE_TIME descending makes dr(0) the most recent power
                    ' calibration for this probe; no row makes dr(0) throw.
                    dr = ds.Tables("Power_Cal").Select("INT_PROBE_INDEX ='" & ProbeSetting & "'", "DAT_DATE_TIME DESC")

                    CalValC1 = Single.Parse(dr(0).Item("SGL_CAL_A"), ic)
                    CalValC2 = Single.Parse(dr(0).Item("SGL_CAL_B"), ic)
                    CalValC3 = Single.Parse(dr(0).Item("SGL_CAL_C"), ic)

                    ' Voltage and DC offset rows are not filtered by probe; the newest row overall
                    ' is used.
                    dr = ds.Tables("Voltage_Cal").Select("", "DAT_DATE_TIME DESC")

                    CalValV1 = Single.Parse(dr(0).Item("SGL_CAL_A"), ic)
                    CalValV2 = Single.Parse(dr(0).Item("SGL_CAL_B"), ic)
                    CalValV3 = Single.Parse(dr(0).Item("SGL_CAL_C"), ic)

                    dr = ds.Tables("DC_Offset").Select("", "DAT_DATE_TIME DESC")
                    Current_Offset = Single.Parse(dr(0).Item("Current"), ic)
                    Voltage_Offset = Single.Parse(dr(0).Item("Voltage"), ic)

            End Select

            getPowerCalValue = True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Current-only variant of getPowerCalValue. Here, unlike there, failures do not throw: a
    ''' failed tester read shows "Check Tester Connection." and returns False, and any exception,
    ''' including a missing probe row from GetCurrentValues, shows a calibration message and returns
    ''' False.
    ''' </summary>
    Public Shared Function getCurrentCalValue(ByRef UI As Object, ByRef AssemblyLocation As String, ByVal isPSeries As Boolean, ByVal ProbeSetting As Integer, ByRef CalValC1 As Single, Optional ByRef CalValC2 As Single = 0, Optional ByRef CalValC3 As Single = 0, Optional ByRef Current_Offset As Single = 1, Optional ByRef isInRushTest As Boolean = False) As Boolean
        Dim success As Boolean = True
        getCurrentCalValue = False

        Try
            Dim IsPractice As Boolean = UI.ActiveSelection.isPractice
            Select Case isPSeries
                Case False
                    ' isInRushTest is forwarded unchanged; the stored-file branch ignores it.
                    If Not ModularCalValues.GetCurrentValues(UI, AssemblyLocation, IsPractice, ProbeSetting, CalValC1, CalValC2, CalValC3, Current_Offset, isInRushTest) Then
                        InformUser.ProgramError(MultiLang.Translate("Check Tester Connection."), MultiLang.Translate("EMAX Calibration"))
                        Return False
                    End If
                Case success
                    Dim ds As New DataSet
                    Dim dr As DataRow()
                    Dim ic As CultureInfo = CultureInfo.InvariantCulture

                    ds.ReadXml(Path.Combine(AssemblyLocation, "EmaxCal.xml"))

                    dr = ds.Tables("Current_Cal").Select("INT_PROBE_INDEX ='" & ProbeSetting & "'", "DAT_DATE_TIME DESC")

                    CalValC1 = Single.Parse(dr(0).Item("SGL_CAL_A"), ic)
                    CalValC2 = Single.Parse(dr(0).Item("SGL_CAL_B"), ic)
                    CalValC3 = Single.Parse(dr(0).Item("SGL_CAL_C"), ic)


                    dr = ds.Tables("DC_Offset").Select("", "DAT_DATE_TIME DESC")
                    ' Only the Current column of the newest DC_Offset row is used here.
                    Current_Offset = Single.Parse(dr(0).Item("Current"), ic)

            End Select

            ' Reached whenever nothing throws and the tester read did not fail. A False from
            ' GetCurrentValues or an exception makes this method return False.
            getCurrentCalValue = True
        Catch ex As Exception
            InformUser.ProgramError(MultiLang.Translate("Invalid EMAX Calibration Information"), MultiLang.Translate("EMAX Calibration"))
        End Try
    End Function

    ''' <summary>
    ''' Answers whether calibration data for the auto test's probe is usable. The emax "Modular"
    ''' value picks the file: 0 reads EmaxCal.xml and requires Voltage_Cal, Power_Cal and
    ''' Current_Cal each to have a newest row with nonzero A, B and C. 1 reads emaxprb.xml and
    ''' requires only a Probe_Output row. Any other value reads nothing, matches no case and returns
    ''' the default False, as does any exception.
    ''' </summary>
    Public Shared Function findCalValueForAuto(ByVal ds As DataSet, ByVal assemblyLocation As String, ByRef ui As Object) As Boolean
        Try
            Dim selInd As Integer
            selInd = ui.activeSelection.TechComponent.tables("emax").rows(0).Item("Modular")
            Dim caldata As New DataSet
            Select Case selInd
                Case 0
                    caldata.ReadXml(Path.Combine(assemblyLocation, "EmaxCal.xml"))
                Case 1
                    caldata.ReadXml(Path.Combine(assemblyLocation, "emaxprb.xml"))
            End Select
            Dim dr As DataRow()
            Dim probeId As Integer
            ' The probe comes from the first row whose test_type_id is 16 or 18; no such row means
            ' False.
            dr = ds.Tables("q_belmemex_ts_probe").Select("test_type_id='16' OR test_type_id='18'")
            If dr.Length > 0 Then probeId = dr(0).Item("probe_id") Else Return False
            Select Case selInd
                Case 0
                    If caldata.Tables("Voltage_Cal") Is Nothing Then
                        Return False
                    Else
                        dr = caldata.Tables("Voltage_Cal").Select("", "DAT_DATE_TIME DESC")
                        If dr.Length = 0 Then
                            Return False
                        Else
                            If dr(0).Item("SGL_CAL_A") Is Nothing Or dr(0).Item("SGL_CAL_B") Is Nothing Or dr(0).Item("SGL_CAL_C") Is Nothing Then Return False
                            ' A zero coefficient counts as not calibrated. A value that cannot be
                            ' compared with zero throws, and the Catch turns that into False.
                            If dr(0).Item("SGL_CAL_A") = 0 Or dr(0).Item("SGL_CAL_B") = 0 Or dr(0).Item("SGL_CAL_C") = 0 Then Return False
                        End If
                    End If
                    If caldata.Tables("Power_Cal") Is Nothing Then
                        Return False
                    Else
                        ' Power and current rows are filtered by probe; the voltage row above is
                        ' not.
                        dr = caldata.Tables("Power_Cal").Select("INT_PROBE_INDEX = '" & probeId & "'", "DAT_DATE_TIME DESC")
                        If dr.Length = 0 Then
                            Return False
                        Else
                            If dr(0).Item("SGL_CAL_A") Is Nothing Or dr(0).Item("SGL_CAL_B") Is Nothing Or dr(0).Item("SGL_CAL_C") Is Nothing Then Return False
                            If dr(0).Item("SGL_CAL_A") = 0 Or dr(0).Item("SGL_CAL_B") = 0 Or dr(0).Item("SGL_CAL_C") = 0 Then Return False
                        End If
                    End If
                    If caldata.Tables("Current_Cal") Is Nothing Then
                        Return False
                    Else
                        dr = caldata.Tables("Current_Cal").Select("INT_PROBE_INDEX = '" & probeId & "'", "DAT_DATE_TIME DESC")
                        If dr.Length = 0 Then
                            Return False
                        Else
                            If dr(0).Item("SGL_CAL_A") Is Nothing Or dr(0).Item("SGL_CAL_B") Is Nothing Or dr(0).Item("SGL_CAL_C") Is Nothing Then Return False
                            If dr(0).Item("SGL_CAL_A") = 0 Or dr(0).Item("SGL_CAL_B") = 0 Or dr(0).Item("SGL_CAL_C") = 0 Then Return False
                        End If
                    End If
                    Return True
                Case 1
                    ' For modular hardware only the probe row's presence is checked; its values
                    ' are not validated.
                    dr = caldata.Tables("Probe_Output").Select("INT_PROBE_INDEX = '" & probeId & "'")
                    If dr.Length = 0 Then
                        Return False
                    Else
                        Return True
                    End If

            End Select

        Catch ex As Exception
            Return False
        End Try
    End Function

End Class

''' <summary>
''' Both methods read the first row of EMax_Hardware in the Req subfolder's emaxcfg.xml.
''' </summary>
Public Class EmaxConfiguration
    ''' <summary>
    ''' Sets Variable, then Frequency, then WyeConnection. If a later step throws, the earlier ByRef
    ''' values keep their new contents while the method reports an error and returns False.
    ''' </summary>
    Public Shared Function GetHardwareTypePlus(ByVal assembly_location As String, Optional ByRef return_variable As Boolean = False, Optional ByRef return_frequency As Single = 0, Optional ByRef wye_connection As Boolean = True) As Boolean
        Dim ds As New DataSet
        Dim dr As DataRow()
        Try
            ds.ReadXml(Path.Combine(assembly_location, "Req", "emaxcfg.xml"))
            dr = ds.Tables("EMax_Hardware").Select("")
            ' The cells are converted to Boolean by late binding, so text that is neither a
            ' Boolean nor a number throws and is reported below.
            return_variable = dr(0)("Variable")
            return_frequency = Single.Parse(dr(0)("Frequency"), CultureInfo.InvariantCulture)
            wye_connection = dr(0)("WyeConnection")
            Return True
        Catch ex As Exception
            InformUser.ProgramError("Invalid value", "Get Hardware Type Plus")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' A read error also returns False, so a caller cannot tell an error from a Release value of
    ''' False.
    ''' </summary>
    Public Shared Function GetReleaseStatus(ByVal assembly_location As String) As Boolean
        Dim ds As New DataSet
        Dim dr As DataRow()
        Try
            ds.ReadXml(Path.Combine(assembly_location, "Req", "emaxcfg.xml"))
            dr = ds.Tables("EMax_Hardware").Select("")
            Return dr(0)("Release")

        Catch ex As Exception
            InformUser.ProgramError("Invalid value", "Get Release Status")
            Return False
        End Try
    End Function
End Class

Public Class EmaxTechType
    ''' <summary>
    ''' An M-series UI returns 8 before the selection is examined. Otherwise Modular 1 gives 5, any
    ''' other value gives 2, and any exception, such as a missing emax table, gives 9.
    ''' </summary>
    Public Shared Function GetTechTypeId(ByRef ui_ref As Object) As Integer
        Try
            If ui_ref.isMseries Then Return 8
            Select Case ui_ref.activeSelection.TechComponent.tables("emax").rows(0).Item("Modular")
                Case 1
                    Return 5
            End Select

            Return 2
        Catch ex As Exception
            Return 9
        End Try
    End Function
End Class
