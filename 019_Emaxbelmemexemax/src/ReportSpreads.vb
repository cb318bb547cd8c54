' Prepares the material for one spreadsheet section of a PDF report, chosen by a string ID. For
' some IDs a calculation object first runs against the ActiveTestData. clsEmaxSpreads.Getspread
' then fills a new FpSpread, and XmlReportCreator supplies a one-row info DataSet keyed by that
' view's FormID for the current test type. The pair comes back as a two-element Object array; any
' step that reports failure ends the call with Nothing.
Imports C1.C1Preview

Public Class ReportSpreads
    ''' <summary>
    ''' Returns Nothing when a calculation or Getspread returns False, or when an exception is
    ''' caught and displayed. An ID that matches no Case skips all work and returns the new,
    ''' unfilled spread paired with a Nothing DataSet.
    ''' </summary>
    Public Shared Function getSpreadForReport(ByVal spreadID As String, ByVal atd As ZenroLin.belmemex.emax.ActiveTestData) As Object()
        Try
            Dim uir = atd.GetUIRef
            Dim outputpath = atd.assemblyLocation
            Dim spreadToPDF As New FarPoint.Win.Spread.FpSpread
            Dim dsForReport As DataSet = Nothing
            Dim es As New clsEmaxSpreads
            ' The active test data is attached to the spread helper before any Getspread call in
            ' the Select.
            es.SetActiveTestData = atd
            Select Case spreadID
                Case "1101"
                    ' NPBars is copied from the common settings into the eccentricity spectrum
                    ' data before its spread is filled.
                    atd.eccen.Spec.NPBars = atd.com.m_NPBars
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.eccen.Spec.FormID(atd.com.m_TestTypeId))

                Case "1102"
                    ' Time-domain eccentricity values are calculated on each request, with a fresh
                    ' reference object built from atd's UI reference. A False result stops the
                    ' report with Nothing.
                    Dim eC As New calculations.Eccen(ReferenceObjects.CreateReferenceObject(uir), atd)
                    If Not eC.CalcEccenTimeDomain Then
                        Return Nothing
                    End If
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.eccen.TD.FormID(atd.com.m_TestTypeId))

                Case "1201"
                    'get all time domain inrush data from database
                    atd.inrush.SelectedChannel = atd.inrush.Channel    'get from database
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.inrush.Spec.FormID(atd.com.m_TestTypeId))

                Case "1301"
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.TD.FormID(atd.com.m_TestTypeId))

                Case "1302"
                    ' The voltage/current FFT is computed for 1302 before Getspread runs; 1303 and
                    ' the other power IDs run no calculation here.
                    Dim pc As New calculations.Power(ReferenceObjects.CreateReferenceObject(uir), atd)
                    If Not pc.Calc_vc_FFT Then
                        Return Nothing
                    End If
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.power.vc_FFT.FormID(atd.com.m_TestTypeId))

                Case "1303"
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.power.vc_Harm.FormID(atd.com.m_TestTypeId))

                Case "1304"
                    ' 1304 needs the power FFT computed the same way before its spread is filled.
                    Dim pw As New calculations.Power(ReferenceObjects.CreateReferenceObject(uir), atd)
                    If Not pw.Calc_pw_FFT Then
                        Return Nothing
                    End If
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.Pw_FFT.FormID(atd.com.m_TestTypeId))

                Case "1305"
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.power.pw_Harm.FormID(atd.com.m_TestTypeId))

                ' Both IDs share one branch and take their FormID from the power results data.
                Case "1314", "2114"
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.power.Results.FormID(atd.com.m_TestTypeId))

                Case "1315"
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.power.Instant.FormID(atd.com.m_TestTypeId))

                Case "1316"
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.power.Phasor.FormID(atd.com.m_TestTypeId))

                Case "1401"
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.RotEval.Spec.FormID(atd.com.m_TestTypeId))

                Case "1402"
                    ' RotEval is reached through its fully qualified Global name, and
                    ' CalcTimeDomain is called with 1. A False result ends the call with Nothing.
                    Dim rc As New Global.Emax.belmemex.emax.calculations.RotEval(ReferenceObjects.CreateReferenceObject(uir), atd)
                    If Not rc.CalcTimeDomain(1) Then
                        Return Nothing
                    End If
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.RotEval.TD.FormID(atd.com.m_TestTypeId))

                Case "1501"
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.demod.Spec.FormID(atd.com.m_TestTypeId))

                Case "1502"
                    If Not es.Getspread(spreadID, spreadToPDF) Then
                        Return Nothing
                    End If
                    dsForReport = XmlReportCreator.CreateBasicInfoXMLForReport(atd,
                        atd.demod.Spec.FormID(atd.com.m_TestTypeId))

            End Select
            ' Element 0 is always the FpSpread and element 1 the info DataSet.
            Return {spreadToPDF, dsForReport}
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
        Return Nothing
    End Function
End Class
