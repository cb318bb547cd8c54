' Shows an ActiveReports section report in a viewer and lets the user save the rendered document
' as PDF or HTML, or open a remarks dialog. Assigning Report hands the same report to Viewer1, and
' the export handlers take the document from the viewer, so a report must be assigned before
' exporting. The properties rd, uiref, TemplateLoadPath and setDesignerFormRef only store values
' for other code to read back.
Imports System.IO
Imports GrapeCity.ActiveReports.Viewer.Win
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Html.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section


Namespace belmemex.report
Public Class FormDetailReportPreview
    Inherits System.Windows.Forms.Form

    Public FormReportSelection As ReportSelection
    ''' <summary>
    ''' Write-only alias that sets the public DesignerFormRef field; both are untyped Object.
    ''' </summary>
    Public WriteOnly Property setDesignerFormRef()
        Set(ByVal Value)
            DesignerFormRef = Value
        End Set
    End Property
    Public DesignerFormRef As Object
    Public ReadOnly Property Document() As SectionDocument
        Get
            ' Reads through myreport, so accessing it before Report is assigned raises a
            ' NullReferenceException.
            Return myreport.Document
        End Get
    End Property

    Public reportdetails As clsReportDetails
    Private myreport As BaseReport = Nothing
    Private path As String = ""
    Private ui As Object
    Private repDetails As clsReportDetails

    ''' <summary>
    ''' Backs repDetails, which is a separate field from the public reportdetails; setting one does
    ''' not change the other.
    ''' </summary>
    Public Property rd() 'this is here as we can know about report details regardless of what report we are dealing with
        Get
            Return repDetails
        End Get
        Set(ByVal Value)
            repDetails = Value
        End Set
    End Property
    Public Property uiref()
        Get
            Return ui
        End Get
        Set(ByVal Value)
            ui = Value
        End Set
    End Property
    'this was added here because the crystal report has its own load path, 
    'the normal path functionality in the base class clsbasereport does not work for crystal reports
    Public Property TemplateLoadPath() As String
        Get
            Return path
        End Get
        Set(ByVal Value As String)
            path = Value
        End Set
    End Property

    Public Property Report() As BaseReport
        Get
            Return myreport
        End Get
        Set(ByVal Value As BaseReport)
            myreport = Value
            ' Keeping myreport and the viewer's report the same instance lets Document and the
            ' export handlers refer to one report.
            Viewer1.Report = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Creates a new exporter on each call and writes doc to filename; errors propagate to the
    ''' caller, where the click handlers show them in a message box.
    ''' </summary>
    Public Shared Sub exportHTML(ByRef doc As GrapeCity.ActiveReports.Document.SectionDocument, ByVal filename As String)
        Dim export As HtmlExport
        export = New HtmlExport
        export.Export(doc, filename)
    End Sub

    Public Shared Sub exportPDF(ByRef doc As GrapeCity.ActiveReports.Document.SectionDocument, ByVal filename As String)
        Dim export As PdfExport
        export = New PdfExport
        export.Export(doc, filename)
    End Sub

    Private Sub toPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toPDF.Click
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "PDF files (*.pdf)|*.pdf|All files (*.*)|*.*"
        sfd.RestoreDirectory = True
        ' An existing file is replaced only after the user confirms; a cancelled dialog skips the
        ' export entirely.
        sfd.OverwritePrompt = True
        Try
            If sfd.ShowDialog() = DialogResult.OK Then
                exportPDF(Viewer1.Document, sfd.FileName)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub toHTML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toHTML.Click
        Dim sfd As New SaveFileDialog()
        ' The first filter entry accepts both .html and .htm through a semicolon-separated
        ' pattern.
        sfd.Filter = "HTML files (*.html;*.htm)|*.html;*.htm|All files (*.*)|*.*"
        sfd.RestoreDirectory = True
        sfd.OverwritePrompt = True
        Try
            If sfd.ShowDialog() = DialogResult.OK Then
                exportHTML(Viewer1.Document, sfd.FileName)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub remarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles remarks.Click
        ' Using disposes the dialog once the modal ShowDialog returns; forminitialize runs before
        ' it is shown.
        Using fr As New RemarksDialog
            fr.forminitialize()
            fr.ShowDialog(Me)
        End Using
    End Sub

    Private Sub closeMI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeMI.Click
        Me.Close()
    End Sub

End Class
End Namespace
