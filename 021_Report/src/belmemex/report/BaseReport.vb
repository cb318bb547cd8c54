' Fills a section report's public controls from a DataSet, exports the generated pages to HTML or
' PDF, and can load the report layout from an XML template. populateReport finds the report's
' public instance fields by reflection. It passes them, with one shared index, through the
' report-info, chart-info, graph-info and remarks steps, and each step fills fields in label/value
' pairs. Field values are accessed late-bound, so each control held in a field needs Text, Style
' and BackColor members. addRemarks fills the comment controls and then runs the report, producing
' the Document pages that the export methods write out.
Imports System.IO
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Html
Imports GrapeCity.ActiveReports.Export.Html.Section
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Pdf.Section

Namespace belmemex.report
Public Class BaseReport
Inherits SectionReport
    ''' <summary>
    ''' Added to the end of a field's existing Style string to make it bold; the leading space keeps
    ''' it apart from earlier entries.
    ''' </summary>
    Protected Const bold As String = " font-weight: bold;"
    ''' <summary>
    ''' Backing field for Title; populateReportInfo sets it from the Title row.
    ''' </summary>
    Protected rpttitle As String = ""
    Property Title() As String
        Get
            Return rpttitle
        End Get
        Set(ByVal value As String)
            rpttitle = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the pages currently in Document to an HTML file at file_name; any export error is
    ''' rethrown to the caller.
    ''' </summary>
    Public Sub exportHTML(ByVal file_name As String)
        Dim html_exporter As New GrapeCity.ActiveReports.Export.Html.Section.HtmlExport
        Try
            html_exporter.Export(Me.Document, file_name)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' PDF counterpart of exportHTML, with the same error behaviour.
    ''' </summary>
    Public Sub exportPDF(ByVal file_name As String)
        Dim pdf_exporter As New GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport
        Try
            pdf_exporter.Export(Me.Document, file_name)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Each non-Title row uses two consecutive fields: the bold Display_Name label at index and its
    ''' Value at index+1. Then index moves on by two, so the next step continues after them. For
    ''' rows Title, Site and Operator, the title becomes "Print Preview | " plus the Title value,
    ''' fields 0-3 are filled and index ends at 4. Without a Title row, the existing Title is
    ''' returned.
    ''' </summary>
    Protected Function populateReportInfo(ByRef report_info_table As DataTable, ByRef field_info() As Reflection.FieldInfo, ByRef index As Integer) As String
        For Each row As DataRow In report_info_table.Rows
            If row("Name") = "Title" Then
                Title = "Print Preview | " & row("Value")
            Else
                Call setFieldText(field_info(index), row("Display_Name"))
                Call appendFieldStyle(field_info(index), bold)
                Call setFieldText(field_info(index + 1), row("Value"))

                index += 2
            End If
        Next

        Return Title
    End Function


    ''' <summary>
    ''' Uses the same pairing as populateReportInfo: the bold Name with a colon, then Value followed
    ''' by its unit text. A row that throws is skipped silently. Index still advances by two because
    ''' the increment sits outside the Try, so later rows keep their field positions.
    ''' </summary>
    Protected Sub populateChartInfo(ByRef chart_info_table As DataTable, ByRef field_info() As Reflection.FieldInfo, ByRef index As Integer)
            For Each row As DataRow In chart_info_table.Rows
                Try
                Call setFieldText(field_info(index), row("Name") & ":")
                Call appendFieldStyle(field_info(index), bold)
                Call setFieldText(field_info(index + 1), row("Value") & " " & row("Display_EU_Type"))

                If Not row("Color") = "" Then
                    ' Color is read as hex with FF put in front, and FromWin32 takes the lowest
                    ' byte as red. So "0000FF" gives red and "FF0000" gives blue.
                    Dim tmp As Integer = Int32.Parse("FF" & row("Color"), Globalization.NumberStyles.HexNumber)
                    Dim mycol As System.Drawing.Color = System.Drawing.ColorTranslator.FromWin32(tmp)
                    Call setFieldBackColor(field_info(index + 1), mycol)
                End If

                Catch ae As Exception

                End Try
                index += 2
            Next
    End Sub

    ''' <summary>
    ''' The label shows Scale_Display_Name only when Scale is non-empty; the value field always gets
    ''' Scale as text, which is empty for DBNull. The Try wraps the whole loop, so the first failing
    ''' row ends this step and index stays where that row started.
    ''' </summary>
    Protected Sub populateGraphInfo(ByRef graph_info_table As DataTable, ByRef field_info() As Reflection.FieldInfo, ByRef index As Integer)
        Try
            For Each row As DataRow In graph_info_table.Rows
                If Not IsDBNull(row("Scale")) AndAlso Not row("Scale") = "" Then
                    Call setFieldText(field_info(index), row("Scale_Display_Name"))
                Else
                    Call setFieldText(field_info(index), "")
                End If
                Call appendFieldStyle(field_info(index), bold)
                Call setFieldText(field_info(index + 1), row("Scale").ToString())

                index += 2
            Next
        Catch ae As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the next label/value pair for the comments heading and clears its value; addRemarks
    ''' later fills the comment text by control name.
    ''' </summary>
    Protected Sub populateRemarks(ByVal remarks As String, ByRef field_info() As Reflection.FieldInfo, ByRef index As Integer)
        Try
            'now do the remarks
            Call appendFieldStyle(field_info(index), bold)
            Call setFieldText(field_info(index), "Comments:")
            Call setFieldText(field_info(index + 1), "")

            index += 2
        Catch ae As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Entry point for filling the report. field_index is passed by reference through each step, so
    ''' pairs are taken in the order GetFields returns them, and table rows must line up with that
    ''' order. If a step lets an exception through, the returned title is empty, while fields
    ''' already set keep their text.
    ''' </summary>
    Public Function populateReport(ByRef report_dataset As DataSet) As String
        Dim report_title As String = ""
        ' GetType returns the runtime type, so the public fields of the derived report class are
        ' the ones found.
        Dim field_members() As Reflection.FieldInfo = MyClass.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
        Dim field_index As Integer = 0

        Try
            Dim report_info_table As DataTable = report_dataset.Tables("ReportInfo")
            report_title = populateReportInfo(report_info_table, field_members, field_index)

            Dim chart_info_table As DataTable = report_dataset.Tables("ChartInfo")
            populateChartInfo(chart_info_table, field_members, field_index)

            Dim graph_info_table As DataTable = report_dataset.Tables("GraphInfo")
            populateGraphInfo(graph_info_table, field_members, field_index)

            populateRemarks("", field_members, field_index)
        Catch ex As Exception
            report_title = ""
        End Try

        Return report_title
    End Function

    ''' <summary>
    ''' The control in the field must have a Style string; the new style is added to what is already
    ''' there rather than replacing it.
    ''' </summary>
    Protected Sub appendFieldStyle(ByRef field_info As System.Reflection.FieldInfo, ByVal new_style As String)
        field_info.GetValue(Me).Style = field_info.GetValue(Me).Style & new_style
    End Sub

    Protected Sub setFieldText(ByRef field_info As System.Reflection.FieldInfo, ByVal new_text As String)
        field_info.GetValue(Me).Text = new_text
    End Sub

    Protected Sub setFieldBackColor(ByRef field_info As System.Reflection.FieldInfo, ByVal new_color As System.Drawing.Color)
        field_info.GetValue(Me).BackColor = new_color
    End Sub

    ''' <summary>
    ''' Puts the remarks into the control named Label43, looked up first as a public field and then
    ''' as a property, and makes Label42 the bold "Comments:" heading. A control that is not found
    ''' is skipped. Finally runs the report so Document holds the generated pages.
    ''' </summary>
    Public Sub addRemarks(ByRef remarks As String, Optional size_increase As Integer = 0)
        Dim remarks_text_box As System.Reflection.FieldInfo = MyClass.GetType().GetField("Label43", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
        If remarks_text_box Is Nothing Then
            Dim remarks_text_box_prop As Object = MyClass.GetType().GetProperty("Label43")
            If Not remarks_text_box_prop Is Nothing Then remarks_text_box_prop.GetValue(Me).Text = remarks
        Else
            Call setFieldText(remarks_text_box, remarks)
        End If

        Dim remarks_label As System.Reflection.FieldInfo = MyClass.GetType().GetField("Label42", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
        If Not remarks_label Is Nothing Then
            Call appendFieldStyle(remarks_label, bold)
            Call setFieldText(remarks_label, "Comments:")
        End If

        MyClass.Run()
    End Sub

    Overridable Function loadTemplateFromFile(ByVal file_name As String, Optional ByVal is_compressed As Boolean = False) As System.Xml.XmlDocument
        Dim return_doc As System.Xml.XmlDocument = Nothing
        Try
            ' Compressed templates are refused with an IOException before the file is opened.
            If is_compressed = True Then
                Throw New System.IO.IOException("Compression is not supported at this time.")
            End If

            ' Opens the file read-only and hands parsing and layout loading to the stream
            ' overload; Using closes the stream even if that call throws.
            Using fileStream As New FileStream(file_name, FileMode.Open, FileAccess.Read)
                return_doc = Me.loadTemplateFromFile(fileStream, is_compressed)
                fileStream.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return return_doc
    End Function

    Overridable Function loadTemplateFromFile(ByVal io_stream As Stream, Optional ByVal is_compressed As Boolean = False) As System.Xml.XmlDocument
        Dim return_doc As System.Xml.XmlDocument = Nothing

        Try
            If is_compressed = True Then
                Throw New System.IO.IOException("Compression is not supported at this time.")
            Else
                return_doc = New Xml.XmlDocument
                ' With no resolver, external DTDs and entities referenced by the template are not
                ' fetched.
                return_doc.XmlResolver = Nothing
                Call return_doc.Load(io_stream)

                ' Only a root element named ActiveReportsLayout is applied; its XML is copied into
                ' a memory stream because LoadLayout reads from a stream.
                Dim ActiveReportsNode As Xml.XmlNode = return_doc.Item("ActiveReportsLayout")
                If Not ActiveReportsNode Is Nothing Then
                    Dim outStream As New MemoryStream()
                    Dim outWriter As New StreamWriter(outStream)

                    outWriter.Write(ActiveReportsNode.OuterXml)
                    outWriter.Flush()
                    ' Rewinds to the start, because after writing the position is at the end and
                    ' LoadLayout would read nothing.
                    outStream.Position = 0
                    MyClass.LoadLayout(outStream)
                End If

                ' Returns Nothing when the parsed document has no child nodes; otherwise the whole
                ' document is returned, even when no layout element was found.
                If Not return_doc.HasChildNodes = True Then
                    'nothing was found so return nothing.
                    return_doc = Nothing
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return return_doc
    End Function
End Class
End Namespace
