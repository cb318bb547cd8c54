Namespace belmemex.report
    ''' <summary>An empty section report, made once before the report tools are used (ReportInterface).</summary>
    Public Class BlankReport
        Inherits GrapeCity.ActiveReports.SectionReport
    End Class
End Namespace
