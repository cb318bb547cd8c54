' Builds the header metadata and chart annotations that the six-channel inrush form's report
' reads, and wires the left and right buttons to the RMS cursor. AddReportInfo and AddChartInfo
' both write into the same spec dataset, atd.inrush.Spec.dsChartXML. Each of them catches its own
' exceptions and passes them to Debug.DisplayError, so neither one throws to its caller.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Emax.belmemex.emax.ActiveTestData.clsInRushStartUp
Imports Emax.belmemex.emax.ActiveTestForm.clsIRCapacitanceStartUp
Imports Emax.belmemex.emax.ActiveTestForm.clsIRPolarizationDepolarStartup

Partial Public Class SixChannelInRushForm
    Inherits ClsFormControlUtil

    Private Sub AddReportInfo()
        Try
            Dim dtReportInfo As DataTable
            ' The ReportInfo table must already exist in the dataset. If it is absent, the NewRow
            ' call below fails and control goes straight to the Catch.
            dtReportInfo = atd.inrush.Spec.dsChartXML.Tables("ReportInfo")
            ' The labels come from the first row of the DataAnalysis_Header table, where each
            ' column holds the display label for one header field.
            Dim reportInfoTable As DataSet = _report.getReportLabelDef()
            Dim reportInfoRow As DataRow
            ' Each block fills three columns: Name is the fixed key, Display_Name is the label,
            ' and Value is the data. Rows are appended in a fixed order (Title, TestName,
            ' Reporter, CreatedDate, TestDate, AssetName, AssetLocation).
            reportInfoRow = dtReportInfo.NewRow
            reportInfoRow.Item("Name") = "Title"
            reportInfoRow.Item("Display_Name") = reportInfoTable.Tables("DataAnalysis_Header").Rows(0).Item("Title") 'Needs to be an index so that it can be reordered
            Dim shortTitle = ReportTitle.Generate(assemblyLocation, atd.inrush.Spec.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' For example, a short title S, asset A and test time T give "S (A - T)".
            reportInfoRow.Item("Value") = shortTitle + " (" + atd.com.m_AssetName + " - " + atd.com.m_GMTDisplayTestDateTime + ")"
            dtReportInfo.Rows.Add(reportInfoRow)

            reportInfoRow = dtReportInfo.NewRow
            reportInfoRow.Item("Name") = "TestName"
            reportInfoRow.Item("Display_Name") = reportInfoTable.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            ' The TestName row uses the same generator and form ID as the Title row, but asks for
            ' the full title instead of the short one.
            reportInfoRow.Item("Value") = ReportTitle.Generate(assemblyLocation, atd.inrush.Spec.FormID(atd.com.m_TestTypeId), "FullTitle")
            dtReportInfo.Rows.Add(reportInfoRow)

            reportInfoRow = dtReportInfo.NewRow
            reportInfoRow.Item("Name") = "Reporter"
            reportInfoRow.Item("Display_Name") = reportInfoTable.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            reportInfoRow.Item("Value") = atd.com.m_AgentName
            dtReportInfo.Rows.Add(reportInfoRow)

            reportInfoRow = dtReportInfo.NewRow
            reportInfoRow.Item("Name") = "CreatedDate"
            reportInfoRow.Item("Display_Name") = reportInfoTable.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The created date is the current local date when the report is built, whereas the
            ' test date below uses the GMT display string of the test.
            reportInfoRow.Item("Value") = Format(Now, "MM/dd/yyyy")
            dtReportInfo.Rows.Add(reportInfoRow)

            reportInfoRow = dtReportInfo.NewRow
            reportInfoRow.Item("Name") = "TestDate"
            reportInfoRow.Item("Display_Name") = reportInfoTable.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            reportInfoRow.Item("Value") = atd.com.m_GMTDisplayTestDateTime
            dtReportInfo.Rows.Add(reportInfoRow)

            reportInfoRow = dtReportInfo.NewRow
            reportInfoRow.Item("Name") = "AssetName"
            reportInfoRow.Item("Display_Name") = reportInfoTable.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            reportInfoRow.Item("Value") = atd.com.m_AssetName
            dtReportInfo.Rows.Add(reportInfoRow)

            reportInfoRow = dtReportInfo.NewRow
            reportInfoRow.Item("Name") = "AssetLocation"
            reportInfoRow.Item("Display_Name") = reportInfoTable.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            reportInfoRow.Item("Value") = atd.com.m_AssetLocation
            dtReportInfo.Rows.Add(reportInfoRow)

        Catch ex As Exception
            ' A failure partway through keeps the rows already added, so the table can be left
            ' holding only some of the header rows.
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub AddChartInfo()
        Try
            ' The text currently shown in the probe-setting label and its value label is
            ' forwarded, so the chart info reflects whatever those labels display at the time of
            ' the call.
            _charting.AddChartInfo(atd.inrush.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        ' Both cursor buttons call MoveRMSCursor and differ only in the direction value they pass.
        MoveRMSCursor(inrush.MoveDirection.Left)
    End Sub

    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveRMSCursor(inrush.MoveDirection.Right)
    End Sub

End Class
