Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Design
Imports GrapeCity.ActiveReports.SectionReportModel
Imports belmemex.util


Namespace belmemex.report
Partial Public Class belmemexDesigner
    Inherits Design.Designer
#Region "Variables"

    Private _ui As Object
    Protected _repDetails As clsReportDetails
    Protected _currentSelection As clsCurrentSelection
    Protected DragOverHighLightedShape As Shape
#End Region


    ''' <summary>
    ''' Gets a string to write to the XML resource showing that a detail
    ''' shape contains an RTF textbox whose information is to be written
    ''' </summary>
    ''' <param name="arc_shape">A Shape object that contains the RTF to be saved.</param>
    ''' <param name="arc_rich_textbox">A RichTextBox child object of arc_shape</param>
    ''' <returns>A string used to express in an Activereports XML resource that arc_shape is of type RTF
    ''' with a value of arc_rich_textbox's value</returns>
    Protected Function getDetailRTFOnlyXMLDescription(arc_shape As Shape, arc_rich_textbox As SectionReportModel.RichTextBox) As String

        Dim xml_string As New StringBuilder()
        Dim xml_writer As New System.IO.StringWriter(xml_string)
        Dim xml_text As New XmlTextWriter(xml_writer)
        xml_text.Formatting = Xml.Formatting.Indented

        xml_text.WriteStartElement(arc_shape.Name)
        xml_text.WriteElementString("Type", "text")
        xml_text.WriteElementString("RTF_Type", CStr(arc_rich_textbox.Tag))
        xml_text.WriteElementString("RTF_Value", arc_rich_textbox.RTF)
        xml_text.WriteEndElement()
        getDetailRTFOnlyXMLDescription = xml_string.ToString()
        xml_text.Close()

    End Function
    ''' <summary>
    '''  Creates a string object used to save
    ''' a C1.Win.C1Chart.C1Chart as an
    ''' ActiveReports Picture
    ''' </summary>
    Protected Function getChartXMLDescription(arc_shape As Shape,
                               ByRef arc_picture As Picture,
                               Optional arc_rich_textbox As SectionReportModel.RichTextBox = Nothing) As String
        Dim prtChartObject As Chart

        prtChartObject = arc_picture.Tag

        Dim xml_string As New StringBuilder()
        Dim xml_writer As New System.IO.StringWriter(xml_string)
        Dim xml_text As New XmlTextWriter(xml_writer)
        Dim sourceString As String

        sourceString = prtChartObject.KeyString

        xml_text.Formatting = Xml.Formatting.Indented

        xml_text.WriteStartElement(arc_shape.Name)
        xml_text.WriteElementString("Type", "chart")
        xml_text.WriteElementString("Name", prtChartObject.Name)
        xml_text.WriteElementString("Source_Type", "ref")
        xml_text.WriteElementString("Source", sourceString)
        If Not arc_rich_textbox Is Nothing Then
            If _repDetails.rptFileName = "" Or _repDetails.rptFileName = "temporarytemplate.xml" Then
                If arc_rich_textbox.Text.Contains(MultiLang.Translate("Comment:")) Then
                    Dim commentString As String = arc_rich_textbox.Text.Remove(0, arc_rich_textbox.Text.LastIndexOf(MultiLang.Translate("Comment:")) + MultiLang.Translate("Comment:").Length)
                    xml_text.WriteElementString("Comment", commentString)
                End If


            End If

        End If


        If General.isValidDataset(prtChartObject.StateDataSet) Then
            xml_text.WriteRaw(prtChartObject.StateDataSet.GetXml())
        End If


        xml_text.WriteEndElement()
        getChartXMLDescription = xml_string.ToString()
        xml_text.Close()

    End Function

    Protected Function getMessageXMLDescription(arc_shape As Shape, ByRef arc_rich_textbox As Picture) As String

        Dim xml_string As New StringBuilder()
        Dim xml_writer As New System.IO.StringWriter(xml_string)
        Dim xml_text As New XmlTextWriter(xml_writer)
        xml_text.Formatting = Xml.Formatting.Indented

        xml_text.WriteStartElement(arc_shape.Name)
        xml_text.WriteElementString("Type", "Message")
        xml_text.WriteElementString("Name", arc_shape.Name)
        xml_text.WriteElementString("Source_Type", "ref")
        xml_text.WriteElementString("Source", arc_shape.Tag)
        xml_text.WriteEndElement()

        getMessageXMLDescription = xml_string.ToString()
        xml_text.Close()
    End Function


    ''' <summary>
    ''' Create a string object containing the values needed to save
    ''' a FarPoint.Win.Spread class as an ActiveReports.Picture
    ''' </summary>
    Protected Function getSpreadXMLDescription(arc_shape As Shape,
                                          ByRef arc_picture As Picture,
                                          Optional arc_rich_textbox As SectionReportModel.RichTextBox = Nothing) As String
        Dim prtSpreadObject As Spread

        prtSpreadObject = arc_picture.Tag

        Dim xml_string As New StringBuilder()
        Dim xml_writer As New System.IO.StringWriter(xml_string)
        Dim xml_text As New XmlTextWriter(xml_writer)
        xml_text.Formatting = Xml.Formatting.Indented

        xml_text.WriteStartElement(arc_shape.Name)
        xml_text.WriteElementString("Type", "spread")
        xml_text.WriteElementString("Name", prtSpreadObject.Name)

        If prtSpreadObject.SpreadID Is Nothing Then
            xml_text.WriteElementString("Source_Type", "inline")
            Dim memStream As New System.IO.MemoryStream
            prtSpreadObject.Save(memStream, False)
            xml_text.WriteElementString("Source", Convert.ToBase64String(memStream.ToArray))
            memStream.Close()
        Else
            xml_text.WriteElementString("Source_Type", "ref")
            xml_text.WriteElementString("Source", prtSpreadObject.KeyString)


            If prtSpreadObject.TestName <> "" Then
                xml_text.WriteElementString("TestName", prtSpreadObject.TestName)
            End If
            If prtSpreadObject.SectionName <> "" Then
                xml_text.WriteElementString("SectionName", prtSpreadObject.SectionName)
            End If
            If Not arc_rich_textbox Is Nothing Then
                If arc_rich_textbox.Text.Contains(MultiLang.Translate("Comment:")) Then
                    Dim commentString As String = arc_rich_textbox.Text.Remove(0, arc_rich_textbox.Text.LastIndexOf(MultiLang.Translate("Comment:")))
                    xml_text.WriteElementString("RTF_Type", CStr(arc_rich_textbox.Tag))
                    xml_text.WriteElementString("RTF_Value", arc_rich_textbox.RTF)
                End If
            End If
            If General.isValidDataset(prtSpreadObject.StateDataSet) Then
                xml_text.WriteRaw(prtSpreadObject.StateDataSet.GetXml())
            End If
        End If

        xml_text.WriteEndElement()
        getSpreadXMLDescription = xml_string.ToString()
        xml_text.Close()

    End Function

    ''' <summary>
    '''   Used to save an ActiveReports Picture object containing only an image
    ''' </summary>
    Protected Function getPictureXMLDescription(arc_shape As Shape, ByRef arc_picture As Picture) As String
        Dim picutureString As String = Convert.ToBase64String(arc_picture.Tag)
        Dim xml_string As New StringBuilder()
        Dim xml_writer As New System.IO.StringWriter(xml_string)
        Dim xml_text As New XmlTextWriter(xml_writer)
        xml_text.Formatting = Xml.Formatting.Indented

        xml_text.WriteStartElement(arc_picture.Name)
        xml_text.WriteElementString("Type", "picture")
        xml_text.WriteElementString("Source_Type", "inline")
        xml_text.WriteElementString("Source", picutureString)

        xml_text.WriteEndElement()
        getPictureXMLDescription = xml_string.ToString()
        xml_text.Close()

    End Function

    ''' <summary>
    ''' Used primarily in place of Selection.AreAll()
    ''' to detect all selected controls derive from
    ''' a specific type
    ''' </summary>
    ''' <param name="arc_selection">The selected members of belmemex.report.designer.</param>
    ''' <param name="type_to_match">A string formed by applying .GetType.ToString and .ToLower
    ''' to the type being tested.</param>
    Public Shared Function matchTypes(ByRef arc_selection As Selection, type_to_match As String) As Boolean

        Dim input_type As String
        Dim match As Boolean

        input_type = type_to_match.ToLower
        match = True

        For i As Integer = 0 To arc_selection.Count - 1
            If arc_selection(i).GetType.ToString.ToLower <> input_type Then
                match = False
            End If
        Next


        Return match

    End Function

    Protected Sub MyBase_DragDrop(sender As Object, e As DragEventArgs)
        If DragOverHighLightedShape Is Nothing Then
            Exit Sub
        End If
        Dim shpDest As ARControl
        shpDest = DragOverHighLightedShape
        Dim c2img As Graphics = MyBase.CreateGraphics()
        Dim img2Size As Size = New Size(CInt(shpDest.Width * c2img.DpiX), CInt(shpDest.Height * c2img.DpiY))
        c2img.Dispose()

        If (MyBase.DesignerUnits = MeasurementUnits.Centimeters) Then
            img2Size.Width = CInt(SectionReport.InchToCm(img2Size.Width))
            img2Size.Height = CInt(SectionReport.InchToCm(img2Size.Height))
        End If

        Dim eventData As methodInterfaceObjects.BelmemexRefType = _ui.activeselection.reportitems_dragdrop.dragitemslist
        Dim targetDesigner As DesignerForm = MyBase.ParentForm
        _repDetails = targetDesigner.reportDetals
        _currentSelection = targetDesigner.currentSelection
        If ((_repDetails.asset_UUID <> eventData.AssetUUID) And (_repDetails.isSingleMotor = True)) Then
            MessageBox.Show(MultiLang.Translate("Report asset and copied asset data do not match"),
                                MultiLang.Translate("Invalid Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If


        targetDesigner = Nothing
        Try
            Dim targetDesigner2 As DesignerForm
            If shpDest.Parent.Type = GrapeCity.ActiveReports.Document.Section.SectionType.Detail Then
                Dim baseID As String = Mid(shpDest.Name, "ShapeBorder_ ".Length)
                If shpDest.Tag.ToLower <> "[Remarks]".ToLower Then
                    Dim updatePicture As Picture = CType(shpDest.Parent.Controls(baseID), Picture)
                    Dim updateField As SectionReportModel.RichTextBox = CType(shpDest.Parent.Controls("RichTextBox_" & baseID), SectionReportModel.RichTextBox)
                    If e.Data.GetDataPresent(DataFormats.Bitmap) Then
                        Dim newImage As System.Drawing.Bitmap = e.Data.GetData(System.Windows.Forms.DataFormats.Bitmap)

                        updatePicture.Image = newImage
                        Dim imgStream As New System.IO.MemoryStream
                        newImage.Save(imgStream, System.Drawing.Imaging.ImageFormat.Png)
                        CType(updatePicture, ARControl).Tag = imgStream.ToArray
                    ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
                        Dim is_spread As Boolean
                        Dim spd As New Spread

                        is_spread = spd.Open(e.Data.GetData(DataFormats.FileDrop)(0))
                        If is_spread = True Then
                            updatePicture.Image = spd.getImage(pixelSize(updatePicture), True)
                            CType(updatePicture, ARControl).Tag = spd
                        Else
                            'addImage temp code
                            Dim newImage As Bitmap = New System.Drawing.Bitmap(CStr(e.Data.GetData(DataFormats.FileDrop)(0)))
                            updatePicture.Image = newImage
                            Dim imgStream As New System.IO.MemoryStream
                            newImage.Save(imgStream, System.Drawing.Imaging.ImageFormat.Png)
                            CType(updatePicture, ARControl).Tag = imgStream.ToArray
                            'addImage end
                        End If


                    ElseIf e.Data.GetDataPresent(DataFormats.Bitmap) Then
                        updatePicture.Image = e.Data.GetData(DataFormats.Bitmap)
                        'Save Image
                        Dim imgStream As New System.IO.MemoryStream
                        updatePicture.Image.Save(imgStream, System.Drawing.Imaging.ImageFormat.Png)
                        CType(updatePicture, ARControl).Tag = imgStream.ToArray
                        'End spot to save image
                    ElseIf e.Data.GetDataPresent(DataFormats.StringFormat) Then

                        eventData.DisplayEventType = 2

                        If _repDetails.isSingleMotor And (_repDetails.isBatch = False) And ((eventData.SiteID <> _repDetails.asset_org_site) Or (eventData.AssetUUID <> _repDetails.asset_UUID)) Then
                            MessageBox.Show(MultiLang.Translate("The chart you have selected is invalid.  Please make sure the asset selected matches the reports asset id."),
                                            MultiLang.Translate("Invalid Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If


                        If eventData.ObjectType = "Spread" Then
                            Dim target_plot As New Spread(CType(_ui.activeselection.reportitems_dragdrop.spread, FarPoint.Win.Spread.FpSpread))
                            target_plot.keyObject = eventData

                            target_plot.StateDataSet = _ui.activeselection.reportitems_dragdrop.spreadinfo
                            updatePicture.Image = target_plot.getImage(img2Size, False)
                            CType(updatePicture, ARControl).Tag = target_plot
                        Else
                            Dim target_plot As Chart
                            If ((_repDetails.isBatch And Not _repDetails.isSingleMotor) And 0) Then
                                Dim emaxPath As String
                                If CDbl(eventData.ComponentID) = 1 Then
                                    emaxPath = System.IO.Path.Combine(AssetLocation, "MCE.png")
                                Else
                                    emaxPath = System.IO.Path.Combine(AssetLocation, "EMAX.png")
                                End If

                                Dim newImage As Bitmap = New System.Drawing.Bitmap(emaxPath)
                                target_plot = New Chart(CType(newImage, Image))
                                updatePicture.Image = target_plot.PictureImage
                                updatePicture.SizeMode = SizeModes.Clip
                            Else
                                Dim source_chart As C1.Win.C1Chart.C1Chart = _ui.activeselection.reportitems_dragdrop.chart
                                Dim lgnd As C1.Win.C1Chart.Legend
                                lgnd = source_chart.Legend
                                lgnd.Visible = True
                                lgnd.Orientation = C1.Win.C1Chart.LegendOrientationEnum.Horizontal
                                lgnd.ResetStyle()
                                target_plot = New Chart(CType(_ui.activeselection.reportitems_dragdrop.chart, C1.Win.C1Chart.C1Chart))
                                updatePicture.Image = target_plot.cy.GetImage(img2Size)
                                lgnd.Visible = False
                            End If
                            target_plot.keyObject = eventData
                            CType(updatePicture, ARControl).Tag = target_plot

                            UpdateRichTextBox(updateField, _ui.activeSelection.ReportItems_DragDrop.ChartInfo, True)


                        End If


                    End If
                End If
                If shpDest.Tag = "[Nothing]" Or shpDest.Tag = "[Text]" Then
                    shpDest.Tag = "[ImageWithNote]"
                End If

            End If

            HighlightDragOverShape(Nothing)
            HighlightShape(shpDest)

            targetDesigner2 = MyBase.ParentForm
            targetDesigner2.UpdateDesigner(shpDest)
            targetDesigner2 = Nothing
        Catch ex As System.Exception
            MsgBox(ex.Message)
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Used to set the .html property of arc_rich_textbox to string_to_set. It's 
    ''' assumed that string_to_set is expressing valid html.
    ''' </summary>
    ''' <param name="arc_rich_textbox">A GrapeCity.ActiveReports.SectionReportModel.RichTextBox object to be formatted.</param>
    ''' <param name="string_to_set">The string to use as the value for arc_rich_textbox.html.</param>
    Private Sub FormatTextboxWithHtmlString(ByRef arc_rich_textbox As SectionReportModel.RichTextBox, string_to_set As String)

        arc_rich_textbox.Html = string_to_set
    End Sub

    ''' <summary>
    ''' Used to set the .html property of arc_rich_textbox with values in strings_to_insert.
    ''' It is assumed that all values in strings_to_insert are valid html.
    ''' </summary>
    ''' <param name="arc_rich_textbox">A GrapeCity.ActiveReports.SectionReportModel.RichTextBox object to be formatted.</param>
    ''' <param name="strings_to_insert">An array containing strings to be added as the .html value
    ''' for arc_rich_textbox.</param>
    Private Sub FormatTextboxWithHtmlStrings(ByRef arc_rich_textbox As SectionReportModel.RichTextBox, strings_to_insert As String())
        Dim insertion_string As String = ""

        For i As Integer = 0 To strings_to_insert.Length - 1
            insertion_string = insertion_string & strings_to_insert(i)
        Next

        arc_rich_textbox.Html = insertion_string
    End Sub

    ''' <summary>
    ''' Used to create html strings for bolding subsections
    ''' of text.
    ''' </summary>
    ''' <param name="base_text">The "parent" for bolded text. This value will contain
    ''' bolded_text at the end of the run.</param>
    ''' <param name="bolded_text">The value that will be bolded and inserted into base_text.</param>
    ''' <param name="bolded_text_location">An integer numerator between 0 and the length of bolded_text.
    ''' Indicates where bolded_text will be inserted into base_text (cumulative). </param>
    ''' <returns>A string rendered into base_text and bolded_text in html script.</returns>
    Private Function FormatTextWithBoldedHtml(base_text As String, bolded_text As String, Optional bolded_text_location As Integer = 0) As String
        If Not String.IsNullOrEmpty(base_text) Then
            If Not String.IsNullOrEmpty(bolded_text) Then
                base_text = base_text.Insert(bolded_text_location, BoldTextAsHtml(bolded_text))
            End If
        End If
        Return base_text
    End Function

    ''' <summary>
    ''' Creates a string by combining a passed string with
    ''' html tags for bolding
    ''' </summary>
    ''' <param name="incoming_text">The text to be bolded by the html script.</param>
    ''' <returns>The string <b>incoming_text</b></returns>
    Private Function BoldTextAsHtml(incoming_text As String) As String
        Return String.Format("<b>{0}</b>", incoming_text)
    End Function

    ''' <summary>
    ''' Updates a rich text box control with chart and asset information
    ''' </summary>
    ''' <param name="arc_rich_textbox">A RichTextBox object to be updated</param>
    ''' <param name="report_info_dataset">A DataSet containing report information.</param>
    Private Sub UpdateRichTextBox(arc_rich_textbox As SectionReportModel.RichTextBox, report_info_dataset As DataSet, contains_data As Boolean)

        Dim motor_name As String = Nothing
        Dim report_name As String = Nothing
        Dim report_date As String = Nothing
        Try

            If contains_data Then
                If report_info_dataset IsNot Nothing Then
                    motor_name = report_info_dataset.Tables("ReportInfo").Rows(0).Item("MotorName")
                    report_date = report_info_dataset.Tables("ReportInfo").Rows(0).Item("DisplayTestTime")
                    report_name = report_info_dataset.Tables("ReportInfo").Rows(0).Item("ControlTitle")
                End If

                Dim work_rtf As New GrapeCity.ActiveReports.SectionReportModel.RichTextBox
                Dim batch_html As String = ""
                Dim comment_html As String = ""
                If _repDetails.isBatch And
            (_repDetails.rptActionTaken = clsReportDetails.rptActionType.Designer Or _repDetails.rptActionTaken = clsReportDetails.rptActionType.Designer_wNewData) Then
                    If _repDetails.rptFileName = "" Or _repDetails.rptFileName = "temporarytemplate.xml" Then
                        Dim commentString As String
                        If arc_rich_textbox.Text <> "" And arc_rich_textbox.Text.Contains(MultiLang.Translate("Comment:")) Then
                            commentString = arc_rich_textbox.Text.Remove(0, arc_rich_textbox.Text.LastIndexOf(MultiLang.Translate("Comment:")) + MultiLang.Translate("Comment:").Length)
                        Else
                            commentString = ""
                        End If
                        comment_html = FormatTextWithBoldedHtml(commentString, MultiLang.Translate("Comment: "), 0)
                    Else
                        comment_html = BoldTextAsHtml(MultiLang.Translate("Comment: "))
                    End If
                    batch_html = FormatTextWithBoldedHtml(report_date, BoldTextAsHtml(MultiLang.Translate("Date: ")), 0)
                    batch_html &= FormatTextWithBoldedHtml(report_name, MultiLang.Translate(" Test: "), 0)
                    If (_repDetails.isSingleMotor = False) Or _repDetails.isPrintOnly Then
                        batch_html &= "<br/>" & FormatTextWithBoldedHtml(motor_name, MultiLang.Translate(" Asset Name: "), 0)
                    End If
                    ' The comment goes last: the designer and the template save take everything
                    ' after "Comment:" as the comment.
                    If comment_html <> "" Then batch_html &= "<br/>" & comment_html
                    FormatTextboxWithHtmlString(work_rtf, batch_html)
                Else
                    If _repDetails.rptActionTaken = clsReportDetails.rptActionType.Designer Or _repDetails.rptActionTaken = clsReportDetails.rptActionType.Designer_wNewData Then
                        comment_html = BoldTextAsHtml(MultiLang.Translate("Comment: "))
                    Else
                        If _repDetails.rptFileName = "" Or _repDetails.rptFileName = "temporarytemplate.xml" Or _repDetails.previewFromDesigner Then
                            Dim commentString As String
                            If arc_rich_textbox.Text <> "" And arc_rich_textbox.Text.Contains(MultiLang.Translate("Comment:")) Then
                                commentString = arc_rich_textbox.Text.Remove(0, arc_rich_textbox.Text.LastIndexOf(MultiLang.Translate("Comment:")) + MultiLang.Translate("Comment:").Length)
                            Else
                                commentString = ""
                            End If
                            comment_html = FormatTextWithBoldedHtml(commentString, MultiLang.Translate("Comment: "), 0)
                        Else
                            Dim htmlString As String
                            If arc_rich_textbox.Text <> "" And arc_rich_textbox.Text.Contains(MultiLang.Translate("Comment:")) Then
                                Dim commentString As String = arc_rich_textbox.Text.Remove(0, arc_rich_textbox.Text.LastIndexOf(MultiLang.Translate("Comment:")))

                                htmlString = arc_rich_textbox.Text.Remove(arc_rich_textbox.Text.LastIndexOf(MultiLang.Translate("Comment:")), commentString.Length - 1)


                            Else
                                htmlString = ""
                            End If
                        End If
                    End If
                    ' The comment goes last: the designer and the template save take everything
                    ' after "Comment:" as the comment.
                    If comment_html <> "" Then comment_html = "<br/>" & comment_html
                    Dim report_date_working As String = FormatTextWithBoldedHtml(report_date, MultiLang.Translate(" Date: "), 0)
                    Dim report_name_working As String = FormatTextWithBoldedHtml(report_name, MultiLang.Translate(" Test: "), 0)
                    If (_repDetails.isSingleMotor = False) Or _repDetails.isPrintOnly Then
                        Dim motor_name_working As String = FormatTextWithBoldedHtml(_assetName, MultiLang.Translate("Asset Name: ") & "<br/>", 0)
                        FormatTextboxWithHtmlStrings(work_rtf, {report_date_working, report_name_working, motor_name_working, comment_html})
                    Else
                        FormatTextboxWithHtmlStrings(work_rtf, {report_date_working, report_name_working, comment_html})
                    End If
                End If
                arc_rich_textbox.RTF = work_rtf.RTF
                work_rtf = Nothing
            Else
                arc_rich_textbox.Text = ""
            End If

            Me.Refresh()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' set the height image/text set
    ''' </summary>
    Private Sub setRTFandPIC_Height(ByRef arc_rich_textbox As SectionReportModel.RichTextBox, ByRef arc_picture As Picture, Optional ByVal new_size As Single = 0.5)
        Try
            Dim ab As Single
            ab = arc_rich_textbox.Height - new_size
            arc_rich_textbox.Height = new_size
            arc_picture.Height += ab
            arc_picture.Top -= ab
        Catch ex As Exception

        End Try


    End Sub

End Class
End Namespace
