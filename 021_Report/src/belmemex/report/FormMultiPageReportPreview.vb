' Hosts a report viewer window that shows a report and lets the user export the shown document to
' PDF or HTML, print it, or add a comment to a watch list report. The caller hands in either a
' general report through Report or a watch list report through ReportWatchList. Each setter also
' loads the viewer, so whichever was set last is what the viewer shows. Setting setWatchAction to
' 1 reveals the remarks command, whose handler edits the stored watch list report and runs it
' again. Export and print work from the viewer's current document and report, not from the stored
' fields.
Imports GrapeCity.ActiveReports
Imports GrapeCity.Viewer.Common
Imports GrapeCity.Viewer.Win

Namespace belmemex.report
Public Class FormMultiPageReportPreview : Inherits System.Windows.Forms.Form
    Public FormReportSelection As ReportSelection
    Private _myReport As BaseReport = Nothing
    Private _myReportWatch As WatchListReport = Nothing
    Private _dsWatchListTreeList As New DataSet
    Public ui As Object = Nothing
    Public rd As clsReportDetails
    Public assetds As DataSet
    Public thisrptdate As String
    Public watchListName As String
    Public watchListID As Integer
    Public action As Integer
    Public printAction As Integer
    Public siteDS As DataSet

    Public Sub New(Optional ByVal IsDetailReport As Boolean = False)
        MyBase.New()

        InitializeComponent(IsDetailReport)

        Me.WindowState = FormWindowState.Maximized


    End Sub

#Region "rear:  InitializeComponents, Window, Defaults"


    ''' <summary>
    ''' Reads through the stored general report, so Report must be set first; a report given only
    ''' through ReportWatchList is not reached here.
    ''' </summary>
    Public ReadOnly Property Document() As GrapeCity.ActiveReports.Document.SectionDocument
        Get
            Return _myReport.Document
        End Get
    End Property

    Public Property Report() As BaseReport
        Get
            Return _myReport
        End Get
        Set(ByVal value As BaseReport)
            _myReport = value
            ' Assigning the viewer is what makes the report appear; the field alone only serves
            ' the Document property.
            Viewer1.Report = value
        End Set
    End Property
    Public Property ReportWatchList() As WatchListReport
        Get
            Return _myReportWatch
        End Get
        Set(ByVal value As WatchListReport)
            _myReportWatch = value
            ' Replaces whatever Report put into the viewer, while _myReport keeps its earlier
            ' value.
            Viewer1.Report = value
        End Set
    End Property

    Public Sub setUiRef(ByRef UI_obj As Object)
        ui = UI_obj
    End Sub

    ''' <summary>
    ''' Only the value 1 changes the form: it turns the remarks command into a visible, enabled "Add
    ''' Comment" item at index 2. Any other value is stored in action but leaves the command
    ''' unchanged.
    ''' </summary>
    Public WriteOnly Property setWatchAction
        Set(ByVal value)
            action = value
            If action = 1 Then
                remarks.Index = 2
                remarks.Text = "Add Comment"
                remarks.Visible = True
                remarks.Enabled = True
            End If
        End Set
    End Property


#End Region

#Region "mluDefault"
    ''' <summary>
    ''' Shared, so a document can be exported without creating this form; the file is written to
    ''' file_name exactly as given.
    ''' </summary>
    Public Shared Sub exportHTML(ByRef section_document As GrapeCity.ActiveReports.Document.SectionDocument, ByVal file_name As String)

        Dim Export As New GrapeCity.ActiveReports.Export.Html.Section.HtmlExport
        Export.Export(section_document, file_name)
    End Sub

    Public Shared Sub exportPDF(ByRef section_document As GrapeCity.ActiveReports.Document.SectionDocument, ByVal file_name As String)

        Dim Export As New GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport
        Export.Export(section_document, file_name)
    End Sub

    Private Sub toPDF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toPDF.Click
        Dim saveFile As New SaveFileDialog
        saveFile.Filter = "PDF files (*.pdf)|*.pdf|All files (*.*)|*.*"
        saveFile.RestoreDirectory = True
        saveFile.OverwritePrompt = True
        Try
            ' Cancelling the dialog exports nothing, and the viewer's current document is what
            ' gets written.
            If saveFile.ShowDialog = DialogResult.OK Then exportPDF(Viewer1.Document, saveFile.FileName)
        Catch ex As Exception
            ' this should be when user presses Cancel when being displayed redundant SaveFileDialog boxes!
            Dim msg As String = ex.Message
            MsgBox(msg)
        End Try
    End Sub

    Private Sub toHTML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toHTML.Click
        Dim saveFile As New SaveFileDialog
        saveFile.Filter = "HTML files (*.html;*.htm)|*.html;*.htm|All files (*.*)|*.*"
        saveFile.RestoreDirectory = True
        saveFile.OverwritePrompt = True
        Try
            ' Same flow as the PDF export: cancelling writes nothing, and an export exception is
            ' shown as its message.
            If saveFile.ShowDialog = DialogResult.OK Then exportHTML(Viewer1.Document, saveFile.FileName)
        Catch ex As Exception
            Dim msg As String = ex.Message
            MsgBox(msg)
        End Try
    End Sub

    ''' <summary>
    ''' "Add Comment" (shown for the watch list, setWatchAction 1): the comment typed in the remarks dialog
    ''' goes into the watch list report's remarks box, and the report is run again to show it.
    ''' </summary>
    Private Sub remarks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles remarks.Click
        Dim d As New RemarksDialog
        d.forminitialize()
        d.ShowDialog(Me)
        If d.DialogResult = DialogResult.OK AndAlso _myReportWatch IsNot Nothing Then
            _myReportWatch.remarksLabel(d.Remarks)
            _myReportWatch.Run()
            ' Handing the report that was run again back to the viewer makes it show the new pages
            ' with the comment.
            Viewer1.Report = _myReportWatch
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here
        ' after its Remarks value has been read.
        d.Dispose()
    End Sub

    Private Sub closeMI_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeMI.Click
        Me.Close()
    End Sub

    Sub ButtonPrintOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPrint.Click
        ' Any exception in this handler is shown as its message.
        Try

            If Viewer1.Report IsNot Nothing Then '<printing from PrintReport dialog, instead of print preview dialog.  If you print from print preview dialog, double-time delay happens.  To eliminate this delay, don't use this function.
                Dim printdlg As New PrintDialog
                Dim dr As DialogResult
                dr = printdlg.ShowDialog
                If dr = DialogResult.OK Then
                    ' The chosen settings are copied onto the document's own printer, which the
                    ' cast treats as a PrintDocument. The printer name is then set as well, so the
                    ' document prints to the printer picked in the dialog.
                    CType(Viewer1.Report.Document.Printer, Drawing.Printing.PrintDocument).PrinterSettings = printdlg.PrinterSettings
                    Viewer1.Report.Document.Printer.PrinterName = printdlg.PrinterSettings.PrinterName
                    ' The three flags are all off, so the library does not open another print
                    ' dialog after the one shown above.
                    GrapeCity.ActiveReports.PrintExtension.Print(Viewer1.Report.Document, False, False, False)
                End If
            End If

        Catch ex As Exception
            ' any failure from the dialog or the printing is shown to the user
            MsgBox(ex.Message)
        End Try
    End Sub


#End Region

End Class
End Namespace
