Public Class ReportTitle
    ''' <summary>
    ''' Gets the title from the FormControlDef.xml using the passed in TitleType
    ''' </summary>
    ''' <param name="assemblyLocation"></param>
    ''' <param name="ReportTypeID"></param>
    ''' <param name="TitleType"></param>
    ''' <returns></returns>
    Public Shared Function Generate(assemblyLocation As String, ReportTypeID As Integer, TitleType As String) As String
        Dim dsFrmCntrlDef As New DataSet
        ' The file is read again on every call.
        dsFrmCntrlDef.ReadXml(System.IO.Path.Combine(assemblyLocation, "Req", "FormControlDef.xml"))

        Dim drTest() As DataRow = dsFrmCntrlDef.Tables("Test").Select("ReportTypeID= '" & ReportTypeID & "'")

        ' Throws if no Test row matches or TitleType is not a column; with several matches the
        ' first wins.
        Return drTest(0).Item(TitleType)
    End Function
End Class
