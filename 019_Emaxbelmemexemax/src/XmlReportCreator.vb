''' <summary>
''' Builds a DataSet named INFO with one table and one row of report header details: the translated
''' short title, asset name, location path, display test time and a scale label.
''' </summary>
Public Class XmlReportCreator
    ''' <summary>
    ''' reportType selects the title fetched through ReportTitle.Generate. Any exception returns
    ''' Nothing without being reported.
    ''' </summary>
    Public Shared Function CreateBasicInfoXMLForReport(atd As ZenroLin.belmemex.emax.ActiveTestData, reportType As Integer, Optional scaleIndex As Integer = -1) As DataSet
        Try
            Dim ds As New DataSet("INFO")
            '****************************************************
            'Setup the DataStructure 
            '****************************************************
            Dim dt As DataTable
            dt = ds.Tables.Add("ReportInfo")
            dt.Columns.Add("ControlTitle")
            dt.Columns.Add("MotorName")
            dt.Columns.Add("Location")
            dt.Columns.Add("DisplayTestTime")
            dt.Columns.Add("scaleIndex")

            Dim dr As DataRow
            dr = dt.NewRow
            dr("ControlTitle") = Global.belmemex.util.MultiLang.Translate(ReportTitle.Generate(atd.assemblyLocation, reportType, "ShortTitle"))

            dr("MotorName") = atd.com.m_AssetName
            dr("Location") = Global.belmemex.util.General.GetAssetParentDisplayPath(atd.GetPDORef, atd.com.m_AssetUUID, atd.com.m_AssetOrgSite, "")
            dr("DisplayTestTime") = atd.com.m_GMTDisplayTestDateTime
            Dim sc As String
            ' A negative value, including the default −1, gives an empty label, and 0 gives the
            ' translated "Full". Any other n gives "X " followed by 2^n, so 3 gives X 8.
            Select Case scaleIndex
                Case Is < 0
                    sc = ""
                Case 0
                    sc = Global.belmemex.util.MultiLang.Translate("Full")
                Case Else
                    sc = Global.belmemex.util.MultiLang.TranslateFormat("X {0}", 2 ^ scaleIndex)
            End Select
            dr("scaleIndex") = sc
            dt.Rows.Add(dr)
            Return ds
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
End Class
