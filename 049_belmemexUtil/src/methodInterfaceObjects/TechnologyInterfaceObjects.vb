Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>A technology's answer to a report's "getChartForReport": the chart (or grid) and its data.</summary>
    Public Class ChartReportReturnObject
        Public Property TechClassID As String = ""
        Public Property ReturnTypeID As String = ""
        Public Property ReturnObject As Object
        Public Property ReturnDataSet As DataSet
        Public Property HasReturnMessage As Boolean

        ''' <summary>The kind of object returned ("0" chart, "1" grid), as the report designer asks it.</summary>
        Public Function getReturnObjectID() As String
            Return ReturnTypeID
        End Function
    End Class

    ''' <summary>The asset and alert/alarm data sets passed between the asset manager and the technologies.</summary>
    Public Class mceEmaxInterfaceObject
        Public Property asset_dataset As DataSet
        Public Property global_aa_dataSet As DataSet
        Public Property alarm_dataset As DataSet
        Public Property alarm_row As DataRow
    End Class

    ''' <summary>The test history entry to select in the asset manager (AssetManager "setTestHistoryActiveSelection").</summary>
    Public Class TestHistoryActiveSelection
        Public Property AssetOrgSite As String = ""
        Public Property AssetUUID As String = ""
        Public Property as_db_site As String = ""
        Public Property as_db_id As String = ""
        Public Property as_Type_Code As String = ""
        Public Property date_time As String = ""
        Public Property belmemex_as_sect_id As String = ""
        Public Property belmemex_as_sect_name As String = ""
        Public Property belmemex_class_name As String = ""
        Public Property test_name As String = ""
        Public Property test_type_id As String = ""
        Public Property techTypeId As String = ""
        Public Property dataMethodCall As String = ""
    End Class

End Namespace
