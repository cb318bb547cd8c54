' Shows a BaseReport in a viewer form and lets the user export the viewed document to PDF or HTML,
' add remarks to the report, or close the form. Assigning Report stores the report and hands it to
' Viewer1. The export handlers ask for a file name, then pass Viewer1's document to the shared
' export helpers and show any exception in a message box.
Namespace belmemex.report
Public Class FormReportPreview
	Inherits System.Windows.Forms.Form

    Public FormReportSelection As ReportSelection
    Private myreport As BaseReport = Nothing
    Public uiref = Nothing
    Public rd As clsReportDetails

    ''' <summary>
    ''' IsDetailReport is passed straight to InitializeComponent, so it only takes effect at
    ''' construction.
    ''' </summary>
    Public Sub New(Optional ByVal IsDetailReport As Boolean = False)
        MyBase.New()
        InitializeComponent(IsDetailReport)
    End Sub

    Public ReadOnly Property Document() As GrapeCity.ActiveReports.Document.SectionDocument
        Get
            ' myreport starts as Nothing, so reading Document before Report is assigned throws a
            ' NullReferenceException.
            Return myreport.Document
        End Get
    End Property

    Public Property Report() As BaseReport
        Get
            Return Me.myreport
        End Get
        Set(ByVal Value As BaseReport)
            ' Keeps the field and the viewer in step: Document and remarks_Click read the field,
            ' while the exports read Viewer1.
            Me.myreport = Value
            Me.Viewer1.Report = Value
        End Set
    End Property


    ''' <summary>
    ''' Shared, so a document can be exported without a form instance; doc is only read, never
    ''' reassigned.
    ''' </summary>
    Shared Sub exportHTML(ByRef doc As GrapeCity.ActiveReports.Document.SectionDocument, ByVal filename As String)

        Dim ht1 As New GrapeCity.ActiveReports.Export.Html.Section.HtmlExport
        ht1.Export(doc, filename)

    End Sub

    Shared Sub exportPDF(ByRef doc As GrapeCity.ActiveReports.Document.SectionDocument, ByVal filename As String)

        Dim pdfex As New GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport
        pdfex.Export(doc, filename)

    End Sub


    Private Sub toPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toPDF.Click

        'user selects filename
        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.Filter = "PDF files (*.pdf)|*.pdf|All files (*.*)|*.*"

        saveFileDialog1.RestoreDirectory = True
        saveFileDialog1.OverwritePrompt = True
        ' Exceptions from the dialog or the export are shown to the user instead of propagating
        ' out of the click handler.
        Try

            'see if the user abandoned the report
            If saveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                exportPDF(Me.Viewer1.Document, saveFileDialog1.FileName)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub toHTML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toHTML.Click

        'user selects filename
        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.Filter = "HTML files (*.html;*.htm)|*.html;*.htm|All files (*.*)|*.*"

        saveFileDialog1.RestoreDirectory = True
        saveFileDialog1.OverwritePrompt = True
        Try

            'see if the user abandoned the report
            If saveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                exportHTML(Me.Viewer1.Document, saveFileDialog1.FileName)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub remarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles remarks.Click
        Dim d As New RemarksDialog
        d.forminitialize()
        d.ShowDialog(Me)
        If d.DialogResult = DialogResult.OK Then
            ' This flag is shared by all controls and stays off after this handler returns.
            Control.CheckForIllegalCrossThreadCalls = False
            Me.myreport.addRemarks(d.Remarks, 0)
        Else
            'canceled

        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here on
        ' both the OK and the cancel path.
        d.Dispose()
    End Sub

    Private Sub closeMI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeMI.Click
        Me.Close()
    End Sub

End Class
End Namespace
