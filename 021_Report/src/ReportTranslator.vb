' Translates, in place, the text of each Label in a section report's page header, detail and page
' footer. Strings are looked up through MultiLang against the assembly that called
' TranslateReportControls. Controls of any other type keep their text.
Imports System.Windows.Forms
Imports ActiveReportsLib
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf
Imports Util
Imports belmemex.util

Public Class ReportTranslator

    Public Shared Sub TranslateReportControls(ByRef pageHeader As ActiveReports.SectionReportModel.PageHeader,
                                              ByRef pageDetails As ActiveReports.SectionReportModel.Detail,
                                              ByRef pageFooter As ActiveReports.SectionReportModel.PageFooter)

        'PageHeader
        For Each rptControl In pageHeader.Controls
            If TypeOf rptControl Is ActiveReports.SectionReportModel.Label Then
                ' GetCallingAssembly runs inside this method, so it returns the assembly of the
                ' code that called TranslateReportControls rather than this class's assembly. The
                ' same lookup is made in the other two loops.
                rptControl.text = MultiLang.TranslateFromAssembly(rptControl.text, System.Reflection.Assembly.GetCallingAssembly)
            End If
        Next

        'PageDetails
        For Each rptControl In pageDetails.Controls
            If TypeOf rptControl Is ActiveReports.SectionReportModel.Label Then
                rptControl.text = MultiLang.TranslateFromAssembly(rptControl.text, System.Reflection.Assembly.GetCallingAssembly)
            End If
        Next

        'PageFooter
        For Each rptControl In pageFooter.Controls
            If TypeOf rptControl Is ActiveReports.SectionReportModel.Label Then
                rptControl.text = MultiLang.TranslateFromAssembly(rptControl.text, System.Reflection.Assembly.GetCallingAssembly)
            End If
        Next

    End Sub


End Class
