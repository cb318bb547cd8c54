Imports belmemex.util

Namespace belmemex.datasync.calibraton

    ''' <summary>
    ''' The MCE testers' calibration files kept on the database (belmemex_calibration_values through the data layer): the
    ''' list of testers and their calibration dates, and a local calibration file written to it, one row a tester.
    ''' </summary>
    Public Class MceDatabaseCalibrationFile

        Private ReadOnly _pdl As Object

        Public Sub New(ByVal pdl As Object)
            _pdl = pdl
        End Sub

        ''' <summary>The calibrations on the database (q_belmemex_cal_val_list), all testers or one.</summary>
        Public Function GetCalFileSummaryList(Optional ByVal tester_id As String = Nothing) As DataSet
            If tester_id Is Nothing Then Return _pdl.getCalibrationValuesList()
            Return _pdl.getCalibrationValuesList(tester_id)
        End Function

        ''' <summary>The newest calibration of a tester on the database as a calibration file; Nothing when there is none.</summary>
        Public Function GetCalFile(ByVal tester_id As String) As DataSet
            Dim values As DataSet = _pdl.getCalibrationValues(tester_id)
            If Not General.isValidDataset(values) Then Return Nothing
            Dim file As New DataSet
            file.ReadXml(New IO.StringReader(CStr(values.Tables(0).Rows(0)("data_value"))))
            Return file
        End Function

        ''' <summary>
        ''' Writes each tester's row of a calibration file (Cal_Values: TesterID, DATE_TIME, Cal_Val_n) to the database, or
        ''' only the given tester's.
        ''' </summary>
        Public Sub PushCalFileToDatabase(ByVal cal_file_dataset As DataSet, Optional ByVal tester_id As String = Nothing)
            Dim template As DataSet = _pdl.getCalibrationValuesTemplate()
            Dim table As DataTable = template.Tables(0)
            For Each row As DataRow In cal_file_dataset.Tables(0).Rows
                Dim id As String = CStr(row("TesterID"))
                If tester_id IsNot Nothing AndAlso id <> tester_id Then Continue For
                Dim one As DataSet = cal_file_dataset.Clone()
                one.Tables(0).ImportRow(row)
                Dim new_row As DataRow = table.NewRow
                new_row("tester_id") = id
                new_row("date_calibrated") = row("DATE_TIME")
                new_row("data_value") = one.GetXml()
                table.Rows.Add(new_row)
            Next
            _pdl.createCalibrationValues(template, New DataSet)
        End Sub

    End Class

End Namespace
