' Builds the default demod spectrum DataSet, named Emax, for a test. The DemodSpectrumData table
' is defined in code. Its rows are read from EmaxGeneralSetUp.XML in the Req folder under the
' assembly location that active_test_data supplies, and each XML row is copied with a name derived
' from the demod carrier frequency.
Option Strict On
Option Explicit On
Imports ZenroLin.belmemex.emax
''' <summary>
''' Open GeneralSetUp xml file to get default setting for demod spectrum data
''' </summary>
''' <remarks></remarks>
Public Class GeneralSetup
    Shared Function getEmaxGeneralSetUp(ByVal active_test_data As ActiveTestData) As DataSet
        Try
            Dim defaultDataSet As New DataSet("Emax")
            ''==============DemodSpectrumData Table Schema====================
            Dim dt As New DataTable("DemodSpectrumData")
            ' Only the first six columns are filled here; the array columns data, dbData,
            ' xPointData and CurrentData stay DBNull for later code to set.
            dt.Columns.Add("ref_id", Type.GetType("System.Int16"))
            dt.Columns.Add("name", Type.GetType("System.String"))
            dt.Columns.Add("range", Type.GetType("System.Int32"))
            dt.Columns.Add("enabled", Type.GetType("System.Int16"))
            dt.Columns.Add("belmemex_mloc_type_id", Type.GetType("System.Int32"))
            dt.Columns.Add("StartWith", Type.GetType("System.Int16"))
            dt.Columns.Add("data", Type.GetType("System.Single[]"))
            dt.Columns.Add("dbData", Type.GetType("System.Single[]"))
            dt.Columns.Add("xPointData", Type.GetType("System.Single[,]"))
            dt.Columns.Add("CurrentData", Type.GetType("System.Single[]"))

            defaultDataSet.Tables.Add(dt)
            Dim ge_dataSet As New DataSet()
            ' The file must exist and hold a DemodSpectrumData table. Otherwise ReadXml, or the
            ' Select on a missing table, throws, and the exception reaches the caller.
            ge_dataSet.ReadXml(System.IO.Path.Combine((active_test_data.assemblyLocation), "Req", "EmaxGeneralSetUp.XML"))
            Dim dr As DataRow
            ' Select with no filter returns every row of the XML table.
            Dim dRows() As DataRow = ge_dataSet.Tables("DemodSpectrumData").Select
            Dim j As Int32 = 1
            For i As Int32 = 0 To dRows.Length - 1
                dr = defaultDataSet.Tables("DemodSpectrumData").NewRow
                dr("ref_id") = dRows(i)("ref_id")
                dr("range") = dRows(i)("range")
                ' The name doubles per row: with CarrierFreq 10 the rows are named "10 Hz", "20
                ' Hz", "40 Hz" and so on. The XML rows' own names are not used.
                dr("name") = CStr(active_test_data.demod.CarrierFreq * j) & " Hz"
                dr("enabled") = dRows(i)("enabled")
                dr("belmemex_mloc_type_id") = dRows(i)("belmemex_mloc_type_id")
                dr("StartWith") = dRows(i)("StartWith")
                defaultDataSet.Tables("DemodSpectrumData").Rows.Add(dr)
                j = j * 2
            Next
            Return defaultDataSet
        Catch ex As Exception
            Throw (ex)
        End Try

    End Function

End Class
