Imports System.Drawing.Printing
Imports System.ComponentModel
Imports GrapeCity.ActiveReports.Design
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel
Imports GrapeCity.ActiveReports.Document.Section
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Common
Imports System.Drawing.Imaging

Namespace belmemex.report
    Partial Public Class DesignerForm
        Inherits System.Windows.Forms.Form
#Region "Designer User Control"
#End Region
    End Class
End Namespace
