Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.IO
Imports System.Xml
Imports System.Text
Imports belmemex.util.MultiLang

Namespace belmemex.report

Partial Public Class belmemexDesigner
    Inherits GrapeCity.ActiveReports.Design.Designer

#Region "Spread Chart and Picture Support"

#Region "New Designer Interface Subs"

    ''' <summary>
    ''' Based on the reference type, load either into a picture or a richtext box.
    ''' </summary>
    ''' <param name="arc_picture"></param>
    ''' <param name="arc_rich_textbox"></param>
    ''' <param name="belmemex_ref_type_key_obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function LoadData(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture,
                            ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox,
                            ByVal belmemex_ref_type_key_obj As Global.belmemex.util.methodInterfaceObjects.BelmemexRefType) As Boolean

        Try
            'this is to differentiate between the batch and the design called for the object to load into the designer.
            If Not _repDetails.isBatch Then
                ' The lowercased ObjectType picks the loader. An unknown type returns False, the
                ' Boolean default. Any exception from a loader is swallowed and also returns
                ' False.
                Select Case belmemex_ref_type_key_obj.ObjectType.ToLower

                    Case "chart"
                        Return LoadChartFromKeyReference(arc_picture, arc_rich_textbox, belmemex_ref_type_key_obj, "", "")
                    Case "spread"
                        Return LoadSpreadFromKeyReference(arc_picture, arc_rich_textbox, belmemex_ref_type_key_obj, "", "")
                    Case "nameplate information"
                        Return LoadNamePlateFromKeyReference(arc_picture, arc_rich_textbox, belmemex_ref_type_key_obj, "", "")
                    Case "message"
                        Return LoadMessageFromKeyReference(arc_picture, arc_rich_textbox, belmemex_ref_type_key_obj, "", "")
                End Select
            Else
                Select Case belmemex_ref_type_key_obj.ObjectType.ToLower

                    Case "chart"
                        Return LoadChartFromKeyReference(arc_picture, arc_rich_textbox, belmemex_ref_type_key_obj, "", "")
                    Case "spread"
                        Return LoadSpreadFromKeyReference(arc_picture, arc_rich_textbox, belmemex_ref_type_key_obj, "", "")
                    Case "nameplate information"
                        Return LoadNamePlateFromKeyReference(arc_picture, arc_rich_textbox, belmemex_ref_type_key_obj, "", "")
                    Case "message"
                        Return LoadMessageFromKeyReference(arc_picture, arc_rich_textbox, belmemex_ref_type_key_obj, "", "")
                End Select
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' This function is used to assist in checking the return type. This is the one of two required parts for this functionality.
    ''' the lead part is the LoadData function. Since some of the return objects needed to be wrapped in a reporting object, we
    ''' were forced to introduce this kind of check. This is also why we are serializing the data object that is used in the 
    ''' creation fo the spread.
    ''' </summary>
    ''' <param name="incoming_object">The return object returned from the spread. The type is checked to determine if it is an object or an object wrapped
    ''' in returnobject wrapper.</param>
    ''' <param name="return_sp_spread_object">This is the spread that is given a value from the incoming object based on the check of the type that 
    ''' gets passed.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function isReturnObjectFPSpread(ByVal incoming_object As Object, ByRef return_sp_spread_object As FarPoint.Win.Spread.FpSpread) As Boolean
        isReturnObjectFPSpread = False

        'if it is an object wrapped in the returnobject wrapper it needs to be cast as a returnobject type and then checked.
        If incoming_object.GetType.ToString.ToLower = "farpoint.win.spread.fpspread" Then
            return_sp_spread_object = incoming_object
            isReturnObjectFPSpread = True

        ElseIf incoming_object.GetType.ToString.ToLower = "belmemex.util.methodinterfaceobjects+chartreportreturnobject" Then

            If incoming_object.ReturnObject.GetType.ToString.ToLower = "farpoint.win.spread.fpspread" Then
                return_sp_spread_object = incoming_object.ReturnObject
                isReturnObjectFPSpread = True

            End If
        End If


    End Function

    ''' <summary>
    ''' This function is used to check the return object in order to determine if it has a return object contained that is null or if the 
    ''' return object contained in the incoming return value is nothing that is to say completely null.
    ''' </summary>
    ''' <param name="incoming_object">This is the incoming return type. The check is made to determine the type of the object coming in
    ''' before passing it to the checks that are needed.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function isSpreadObjectNothing(ByVal incoming_object As Object) As Boolean
        ' True only for Nothing, or for a wrapper whose ReturnObject is Nothing. Any other object,
        ' spread or not, gives False.
        isSpreadObjectNothing = False

        If Not incoming_object Is Nothing Then
            If incoming_object.GetType.ToString.ToLower = "belmemex.util.methodinterfaceobjects+chartreportreturnobject" Then
                If incoming_object.ReturnObject Is Nothing Then
                    isSpreadObjectNothing = True
                End If
            End If
        Else
            isSpreadObjectNothing = True
        End If
    End Function

    ''' <summary>
    ''' Loads a specified active report picture with the image from an xmldocument element
    ''' </summary>
    ''' <param name="arc_picture"></param>
    ''' <param name="xml_element"></param>
    ''' <returns></returns>
    ''' <remarks>Supports "File" and "Inline" image sources</remarks>
    Protected Function loadPicture(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture, _
                                    ByRef xml_element As Xml.XmlElement) As Boolean

        Try
            ' GetElementsByTagName(...)(0) is Nothing when the element is missing, so a template
            ' without Source_Type or Source ends in an exception that reaches the caller.
            Select Case xml_element.GetElementsByTagName("Source_Type")(0).InnerXml.ToLower
                Case "file"
                    'cycle through the image files and post it to the picture
                    Dim fname As String = xml_element.GetElementsByTagName("Source")(0).InnerXml
                    ' A Bitmap built from a path keeps that file open for as long as the image
                    ' lives.
                    arc_picture.Image = New Bitmap(fname)

                    'save the memorystream in the control tag
                    Dim ms As New MemoryStream
                    ' Re-encoding to PNG makes the tag a byte array whatever the source file's
                    ' format. The save path writes only byte array tags.
                    arc_picture.Image.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                    arc_picture.Tag = ms.ToArray
                    ms.Close()
                    Return True
                Case "inline"
                    ' Inline data is kept as decoded, not re-encoded, so it round-trips byte for
                    ' byte.
                    arc_picture.Tag = Convert.FromBase64String(xml_element.GetElementsByTagName("Source")(0).InnerXml)
                    Dim ms As New IO.MemoryStream(CType(arc_picture.Tag, Byte()))
                    Using stream_image As Image = Image.FromStream(ms)
                        arc_picture.Image = New Bitmap(stream_image)
                    End Using
                    ms.Close()
                    Return True
                Case Else
                    Throw New System.IO.IOException(TranslateFormat("Error loading picture {0}: Type not supported!", arc_picture.Name))
            End Select

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads a specified active report richtext box with the data from an xmldocument element
    ''' Having a member function handle this work allows exception handling
    ''' </summary>
    ''' <param name="arc_rich_textbox"></param>
    ''' <param name="xml_element">Contains the added child elements of the richtext box control within the main report control (shape element)</param>
    ''' <returns></returns>
    ''' <remarks>Richtext box has no dependency on its parent. The caller object would update the location and
    ''' size of the parent shape control
    ''' </remarks>
    Protected Function loadRT(ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, _
                                    ByRef xml_element As Xml.XmlElement) As Boolean

        Dim rt_value As String = ""

        ' A missing RTF_Value leaves the box with empty RTF, and the function still returns True.
        Try
            rt_value = xml_element.GetElementsByTagName("RTF_Value")(0).InnerXml
        Catch ex As Exception
        Finally
            arc_rich_textbox.RTF = rt_value
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Loads a specified active report header label's properties from an xmldocument element 
    ''' </summary>
    ''' <param name="arc_caption"></param>
    ''' <param name="xml_element"></param>
    ''' <remarks>Supports metadata caption determination by name and database field pattern</remarks>
    Protected Function loadHeaderText(ByRef arc_caption As GrapeCity.ActiveReports.SectionReportModel.Label, _
                                      ByRef arc_value As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, _
                                    ByRef xml_element As Xml.XmlElement) As Boolean

        Dim field_string As String = ""

        Try
            ' The three marker types keep the value control's current text. Any other Value_Type
            ' is resolved by getFieldString against the asset site and UUID, using the
            ' original-case text.
            Select Case xml_element.GetElementsByTagName("Value_Type")(0).InnerXml.ToLower
                Case "[!UserDefined]".ToLower
                    field_string = arc_value.Text
                Case "[!Nothing]".ToLower
                    field_string = arc_value.Text
                Case "[!ReportTitle]".ToLower
                    field_string = arc_value.Text
                Case Else
                    field_string = getFieldString(xml_element.GetElementsByTagName("Value_Type")(0).InnerXml, _assetOrgSite, _assetUUID)
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            ' This always runs. If getFieldString throws, the value text is cleared to "" before
            ' the exception is rethrown.
            arc_value.Text = field_string
        End Try
        Return True
    End Function

#End Region ' New Designer Interface Subs

#End Region

#Region "Helper Functions"

    Public Function controlAt(ByVal screen_pt As Point) As GrapeCity.ActiveReports.SectionReportModel.ARControl

        Dim control_found As GrapeCity.ActiveReports.SectionReportModel.ARControl = Nothing

        For Each sect As GrapeCity.ActiveReports.SectionReportModel.Section In Me.Report.Sections
            Dim section_pt As Point = Me.PointToSection(sect, screen_pt)
            Dim g As Graphics = Me.CreateGraphics()
            ' Section pixels divided by DPI give inches, which is the unit GetBounds uses unless
            ' the designer is metric. For example, 192 px at 96 DPI is 2 inches, or 5.08 cm.
            Dim ptF As New PointF(section_pt.X / g.DpiX, section_pt.Y / g.DpiY)
            g.Dispose()

            ' Convert the point to userUnits for measuring control location
            If Me.DesignerUnits = GrapeCity.ActiveReports.Design.MeasurementUnits.Metric Then
                ptF.X = SectionReport.InchToCm(ptF.X)
                ptF.Y = SectionReport.InchToCm(ptF.Y)
            End If

            ' Get the control at the specified point
            For Each crl As GrapeCity.ActiveReports.SectionReportModel.ARControl In sect.Controls
                ' Sections and controls are scanned in order and the first Shape containing the
                ' point wins. Nothing is returned when no Shape contains it.
                If crl.GetBounds().Contains(ptF) And crl.GetType().Name = "Shape" Then
                    Return crl
                Else
                    Continue For
                End If
            Next
        Next

        Return control_found

    End Function

    ''' <summary>
    ''' Reports on the size of a picture (in Pixels) added via a picture control
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pixelSize(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture) As System.Drawing.Size


        ' A missing control gives a 0 by 0 size rather than an exception.
        If arc_picture Is Nothing Then
            Return (New Size(0, 0))
        Else
            Dim sz As New Size
            Dim g As Graphics = Me.CreateGraphics()
            If Me.DesignerUnits = GrapeCity.ActiveReports.Design.MeasurementUnits.Metric Then
                ' Centimetres go back to inches before scaling by DPI. For example, 2.54 cm at 96
                ' DPI gives 96 px. Assigning to the integer Size rounds to the nearest pixel.
                sz.Width = GrapeCity.ActiveReports.SectionReport.CmToInch(arc_picture.Width) * g.DpiX
                sz.Height = GrapeCity.ActiveReports.SectionReport.CmToInch(arc_picture.Height) * g.DpiY
            Else
                sz.Width = arc_picture.Width * g.DpiX
                sz.Height = arc_picture.Height * g.DpiY
            End If
            g.Dispose()
            Return sz
        End If


    End Function

    ''' <summary>
    ''' Returns the size of the control based on the name.
    ''' </summary>
    ''' <param name="arc_name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function pixelSize(ByVal arc_name As String) As System.Drawing.Size
        Dim arc_picture As GrapeCity.ActiveReports.SectionReportModel.ARControl, loc_size As System.Drawing.Size
        arc_picture = Nothing
        For Each sect As GrapeCity.ActiveReports.SectionReportModel.Section In Me.Report.Sections
            arc_picture = sect.Controls(arc_name)

            'first found is only one found.
            If Not arc_picture Is Nothing Then
                ' Stopping here is required: the next section's lookup would overwrite the found
                ' control.
                Exit For
            End If

        Next
        loc_size = pixelSize(arc_picture)

        Return loc_size

    End Function

#End Region

    ''' <summary>
    ''' The writer comes back through ByRef with the root element left open. Every init must be
    ''' paired with TemplateToFileClose, which writes the end tag and releases the file.
    ''' </summary>
    Public Function TemplateToFileInit(ByRef xml_text_writer As XmlTextWriter, ByVal file_name As String, _
                                       ByVal is_compressed As Boolean) As Boolean

        Try
            Dim fs As System.IO.FileStream = Nothing

            ' FileMode.Create replaces any existing file of that name.
            fs = New System.IO.FileStream(file_name, IO.FileMode.Create)
            ' Encoding.Unicode is UTF-16, so the XML declaration written next names utf-16.
            xml_text_writer = New XmlTextWriter(fs, System.Text.Encoding.Unicode)

            'Write the doc file out
            xml_text_writer.Formatting = Xml.Formatting.Indented
            xml_text_writer.WriteStartDocument()
            xml_text_writer.WriteStartElement("BelmeMexReportTemplate")
            xml_text_writer.WriteAttributeString("version", "1.0.0.2")

            Return True
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Closes out the template information.
    ''' </summary>
    ''' <param name="xml_text_writer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TemplateToFileClose(ByRef xml_text_writer As XmlTextWriter) As Boolean

        Try
            'this will close the root element which is BelmeMexReportTemplate
            xml_text_writer.WriteEndElement()


        Catch ex As Exception
            Throw ex
        Finally
            ' The writer is closed even when writing the end tag fails, and closing it also closes
            ' the file stream. Clearing the ByRef variable empties the caller's reference.
            If Not xml_text_writer Is Nothing Then
                xml_text_writer.Close()
                xml_text_writer = Nothing
            End If
        End Try

    End Function

    ''' <summary>
    ''' Writes the data to the stream
    ''' </summary>
    ''' <param name="xml_text_writer"></param>
    ''' <param name="item_counter"></param>
    ''' <param name="is_compressed"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TemplateToFile_SaveContent(ByRef xml_text_writer As XmlTextWriter, _
                                                ByVal item_counter As Int16, _
                                                ByVal is_compressed As Boolean) As Boolean
        Dim byte_seq() As Byte

        Try
            'first page content
            'start the page
            'new page....counting starts with 1
            xml_text_writer.WriteStartElement("Page")
            ' Page IDs are "rpx" plus the counter, so the first page is "rpx1".
            xml_text_writer.WriteAttributeString("ID", "rpx" & CStr(item_counter))

            xml_text_writer.WriteStartElement("content")
            Dim area_name As String, area_caption As GrapeCity.ActiveReports.SectionReportModel.ARControl, _
                area_content As GrapeCity.ActiveReports.SectionReportModel.ARControl
            ' Only Shape controls drive the output. The controls that belong to each area are
            ' found by name: Picture_, Caption_, Value_, RichTextBox_ plus the area name, or the
            ' bare area name.
            For Each sct As GrapeCity.ActiveReports.SectionReportModel.Section In Me.Report.Sections
                For Each ctrl As GrapeCity.ActiveReports.SectionReportModel.ARControl In sct.Controls
                    Dim arc_type_control As String
                    arc_type_control = ctrl.GetType.ToString.ToLower
                    Select Case arc_type_control
                        Case "GrapeCity.ActiveReports.SectionReportModel.Shape".ToLower
                            'get the area name and write it out.
                            area_name = Mid(ctrl.Name, "ShapeBorder_ ".Length)
                            Select Case sct.Type
                                Case GrapeCity.ActiveReports.Document.Section.SectionType.ReportHeader, GrapeCity.ActiveReports.Document.Section.SectionType.ReportFooter, GrapeCity.ActiveReports.Document.Section.SectionType.PageHeader
                                    'these area for the headers and footers are shape with a label and picture
                                    'read the type name (tag value for the label that's under the shape named Label_<Area Name>
                                    'read the type that runs the picture as well.
                                    If area_name.ToLower = "header_logo" Then
                                        area_content = sct.Controls("Picture_" & area_name)
                                        'only need to test for a nonempty tag 
                                        If Not area_content.Tag Is Nothing Then
                                            ' Only a byte array tag is written. loadPicture always
                                            ' leaves one on the picture, as re-encoded PNG for
                                            ' files or as the decoded inline bytes.
                                            Select Case area_content.Tag.GetType.ToString.ToLower
                                                Case "system.byte[]"
                                                    xml_text_writer.WriteRaw( _
                                                    getPictureXMLDescription(ctrl, area_content))
                                            End Select
                                        End If
                                    Else
                                        area_caption = sct.Controls("Caption_" & area_name)
                                        ' Only UserDefined and ReportTitle carry the Value text.
                                        ' Other non-empty tags write the caption and Value_Type
                                        ' with an empty Value. An empty tag or [!Nothing] writes
                                        ' no element at all.
                                        If ctrl.Tag = "[!UserDefined]" _
                                                    Or ctrl.Tag = "[!ReportTitle]" Then
                                            Dim area_value As GrapeCity.ActiveReports.SectionReportModel.ARControl = sct.Controls("Value_" & area_name)
                                            xml_text_writer.WriteRaw( _
                                                getHeaderXMLDescription(ctrl, area_caption, area_value))
                                        ElseIf ctrl.Tag <> "" And _
                                        ctrl.Tag <> "[!Nothing]" Then
                                            xml_text_writer.WriteRaw( _
                                                getHeaderXMLDescription(ctrl, area_caption))
                                        End If

                                    End If
                                Case GrapeCity.ActiveReports.Document.Section.SectionType.Detail
                                    'need to read the area caption and turn around and control the management of the section based on the 
                                    '[Text]
                                    '[ImageWithNote]
                                    '[ImageNoNote]
                                    '[Remarks]
                                    '[Message]
                                    'For these we process based on the caption type...that is to say, if the detail front or detail rear, then it is 
                                    'a textframe.
                                    If Not ctrl.Tag Is Nothing Then
                                        ' Tags are compared lowercased, so the case of the tag
                                        ' text does not matter.
                                        Select Case ctrl.Tag.ToString.ToLower
                                            Case "[Text]".ToLower
                                                'this is the single line of text type.
                                                Dim detailctrl As GrapeCity.ActiveReports.SectionReportModel.ARControl = sct.Controls("RichTextBox_" & area_name)
                                                xml_text_writer.WriteRaw( _
                                                getDetailRTFOnlyXMLDescription(ctrl, detailctrl))
                                            Case "[ImageWithNote]".ToLower, "[ImageNoNote]".ToLower
                                                'this is the image only type.
                                                area_content = sct.Controls(area_name)
                                                If Not area_content.Tag Is Nothing Then
                                                    Dim detailctrlRT As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = sct.Controls("RichTextBox_" & area_name)

                                                    Select Case area_content.Tag.GetType.ToString.ToLower
                                                        ' The match uses the tag's full type name as a
                                                        ' string. Renaming or moving these classes out of
                                                        ' this namespace makes the match fail, and the area
                                                        ' is then left out of the template.
                                                        Case "report.belmemex.report.chart"
                                                            xml_text_writer.WriteRaw( _
                                                                getChartXMLDescription(ctrl, area_content, detailctrlRT))
                                                        Case "report.belmemex.report.spread"
                                                            xml_text_writer.WriteRaw( _
                                                                getSpreadXMLDescription(ctrl, area_content, detailctrlRT))
                                                        Case "system.array"
                                                            'this is the table reference. manage it accordingly.

                                                        Case "system.byte[]"
                                                            xml_text_writer.WriteRaw( _
                                                                getPictureXMLDescription(ctrl, area_content))
                                                    End Select
                                                End If
                                            Case "[Remarks]".ToLower
                                            Case "[Message]".ToLower
                                                area_content = sct.Controls(area_name)
                                                xml_text_writer.WriteRaw( _
                                                   getMessageXMLDescription(ctrl, area_content))
                                        End Select
                                    End If

                            End Select
                    End Select
                Next
            Next

            'end the content element
            xml_text_writer.WriteEndElement()
            ' Upper bound 2 gives three bytes. Each is written as its decimal text in its own
            ' magicbyte element, after content is closed and before ActiveReportsLayout, all
            ' inside the same Page.
            byte_seq = New Byte(2) {239, 187, 191}
            For Each byte_val As Byte In byte_seq
                xml_text_writer.WriteElementString("magicbyte", byte_val)
            Next
            ' The layout is written inside the still-open Page element, so it must come before the
            ' Page end tag below.
            TemplateToFile_SaveARLayout(xml_text_writer)
            'write the endelement for the page close
            xml_text_writer.WriteEndElement()
        Catch ex As Exception
            Throw ex
        End Try
        Return True
    End Function

    ''' <summary>
    ''' saves the current active report file to a layout file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TemplateToFile_SaveARLayout(ByRef xml_text_writer As XmlTextWriter) As Boolean
        'Use a memorystream as the output for the layout information
        Dim ms_ar_template As MemoryStream = Nothing

        Try
            ms_ar_template = New MemoryStream
            Report.SaveLayout(ms_ar_template)
            Dim bytes(ms_ar_template.Length) As Byte
            ' SaveLayout leaves the stream positioned at its end; without rewinding, the Read
            ' below would copy nothing.
            ms_ar_template.Seek(0, SeekOrigin.Begin)
            ms_ar_template.Read(bytes, 0, ms_ar_template.Length)
            xml_text_writer.WriteElementString("ActiveReportsLayout", Convert.ToBase64String(bytes, 0, ms_ar_template.Length))
            Return True
        Catch ex As Exception
            Throw ex
        Finally
            If Not ms_ar_template Is Nothing Then ms_ar_template.Close()
        End Try
    End Function


    ''' <summary>
    ''' Prepares the report information for use.
    ''' </summary>
    ''' <param name="arc_shape"></param>
    ''' <param name="arc_caption"></param>
    ''' <param name="arc_rich_textbox"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function getHeaderXMLDescription(ByVal arc_shape As GrapeCity.ActiveReports.SectionReportModel.Shape, _
                                                ByVal arc_caption As GrapeCity.ActiveReports.SectionReportModel.Label, _
                                                Optional ByVal arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = Nothing) As String
        Try
            ' WriteStartDocument is never called, so this produces a fragment without an XML
            ' declaration. That is what lets WriteRaw place it inside the outer template.
            Dim sb As New StringBuilder, sw As New StringWriter(sb), xtw As New XmlTextWriter(sw)
            xtw.Formatting = Xml.Formatting.Indented

            ' The shape's Name becomes the element name, so it must be a valid XML name.
            xtw.WriteStartElement(arc_shape.Name)
            xtw.WriteElementString("Type", "HeaderText")
            xtw.WriteElementString("Caption", arc_caption.Text)
            ' The shape tag is stored as Value_Type, which loadHeaderText reads back to decide how
            ' the value is filled.
            xtw.WriteElementString("Value_Type", arc_shape.Tag)

            If Not arc_rich_textbox Is Nothing Then
                xtw.WriteElementString("Value", arc_rich_textbox.Text)
            Else
                xtw.WriteElementString("Value", "")
            End If
            xtw.WriteEndElement()
            Dim result_string As String = sb.ToString
            'must close or Flush the TextWriter to clear the StringBuilder
            xtw.Close()
            Return result_string
        Catch ex As Exception
            ' Any failure yields an empty string, and WriteRaw then adds nothing for this area.
            Return ""
        End Try
    End Function

End Class

End Namespace
