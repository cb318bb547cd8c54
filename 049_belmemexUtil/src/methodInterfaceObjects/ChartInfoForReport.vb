Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>
    ''' Which chart or table of a test a report asks a component for: the asset, the test (type,
    ''' stored test time, section), the chart's id and export form ("chart" or "spread"), the
    ''' component that draws it, and the size and scale to draw at.
    ''' </summary>
    Public Class ChartInfoForReport
        Public Property AssetOrgSite As String = ""
        Public Property AssetUUID As String = ""
        Public Property TestTypeID As String = ""
        Public Property GMTTestDateTime As String = ""
        Public Property belmemex_as_sect_id As String = ""
        Public Property GraphID As String = ""
        Public Property ComponentID As String = ""
        Public Property Chart_export_type As String = ""
        Public Property DisplayEventType As String = ""
        Public Property min_gmt As String = ""
        Public Property max_gmt As String = ""
        Public Property panelHeight As Integer
        Public Property image_scale_index As Integer
    End Class

End Namespace
