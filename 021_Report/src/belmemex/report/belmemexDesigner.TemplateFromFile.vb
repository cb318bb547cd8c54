' Rebuilds a section report in the designer from a template XML document and then fills its
' placeholder controls. TemplateFromFile_OpenToXMLDoc parses a stream into an XmlDocument.
' TemplateFromFile_LoadLayout then picks one Page element, decodes its base64 layout and loads it
' into Me.Report. TemplateFromFile_LoadARCs_BatchDesigner walks the shapes of whatever layout
' Me.Report currently holds, so it only sees the template's shapes after LoadLayout has run.
' loadChart and loadMessage fill a single control from a Source_Type/Source pair that gives a file
' path, inline base64 or a reference key.
Option Explicit On

Imports System.IO
Imports System.Xml
Imports GrapeCity.ActiveReports

Imports belmemex.util

Namespace belmemex.report
    Partial Public Class belmemexDesigner
        Inherits GrapeCity.ActiveReports.Design.Designer
#Region "template from file"
        ''' <summary>
        ''' Walks every section and control of the loaded report and returns True once the walk
        ''' finishes, even when no control was loaded. The two ByRef flags are only ever set to True
        ''' inside the loop, so they keep the caller's starting values until some shape is handled.
        ''' </summary>
        Private Function TemplateFromFile_LoadARCs_BatchDesigner(ByRef xml_document As XmlDocument, ByRef any_control_loaded As Boolean, ByRef control_load_attempt As Boolean) As Boolean
            Try
                For Each section As GrapeCity.ActiveReports.SectionReportModel.Section In Me.Report.Sections
                    For Each arc As GrapeCity.ActiveReports.SectionReportModel.ARControl In section.Controls
                        ' Both sides are lowercased, so this is a case-insensitive exact type
                        ' match, and every control that is not a Shape is skipped.
                        Dim TypeName As String = arc.GetType.ToString().ToLower()
                        If TypeName = "GrapeCity.ActiveReports.SectionReportModel.Shape".ToLower() Then
                            ' GetElementsByTagName searches the whole document, so the first
                            ' element anywhere whose tag equals the shape's name is used; a shape
                            ' with no such element is skipped.
                            If xml_document.GetElementsByTagName(arc.Name).Item(0) IsNot Nothing Then
                                Dim xml_element As XmlElement = xml_document.GetElementsByTagName(arc.Name).Item(0)
                                If xml_element.GetElementsByTagName("Type") IsNot Nothing Then
                                    Dim type_node As XmlNodeList = xml_element.GetElementsByTagName("Type")
                                    Dim shape_name As GrapeCity.ActiveReports.SectionReportModel.ARControl = CType(Me.Report.Sections(section.Name).Controls(arc.Name), GrapeCity.ActiveReports.SectionReportModel.ARControl)
                                    ' Only the first Type descendant decides the case; an element
                                    ' without one is skipped and leaves both flags untouched.
                                    If type_node.Count > 0 Then
                                        Dim section_obj As SectionReportModel.Section = CType(shape_name.Parent, SectionReportModel.Section)
                                        ' The Type text is lowercased, so "Chart" and "CHART" both
                                        ' match; any other value falls through without setting
                                        ' either flag.
                                        Select Case type_node(0).InnerText.ToLower()
                                            Case "spread"
                                                ' Mid from position 13 drops the first twelve
                                                ' characters of the shape name, so
                                                ' "ShapeBorder_Chart1" becomes "Chart1". That
                                                ' remainder names the picture, and "RichTextBox_"
                                                ' plus the remainder names its paired rich text box
                                                ' in the same section.
                                                Dim target_picture_box As GrapeCity.ActiveReports.SectionReportModel.Picture = CType(section_obj.Controls.Item(Mid(shape_name.Name, 13)), GrapeCity.ActiveReports.SectionReportModel.Picture)
                                                Dim target_rich_text_box As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = CType(section_obj.Controls.Item("RichTextBox_" & Mid(shape_name.Name, 13)), GrapeCity.ActiveReports.SectionReportModel.RichTextBox)
                                                ' The attempt flag is set before the loader runs, so
                                                ' a failing load still counts as attempted.
                                                control_load_attempt = True
                                                Try
                                                    If loadSpreadArcs_BatchDesigner(target_picture_box, target_rich_text_box, xml_element, _assetOrgSite, _assetUUID) Then any_control_loaded = True
                                                Catch ex As Exception
                                                    ' A spread loader failure is swallowed and counted
                                                    ' as loaded, so the walk goes on to the next shape.
                                                    any_control_loaded = True ' don't raise an exception
                                                End Try
                                            Case "chart"
                                                Dim target_picture_box As GrapeCity.ActiveReports.SectionReportModel.Picture = CType(section_obj.Controls.Item(Mid(shape_name.Name, 13)), GrapeCity.ActiveReports.SectionReportModel.Picture)
                                                Dim target_rich_text_box As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = CType(section_obj.Controls.Item("RichTextBox_" & Mid(shape_name.Name, 13)), GrapeCity.ActiveReports.SectionReportModel.RichTextBox)
                                                control_load_attempt = True
                                                ' Unlike spread, chart and nameplate loads have no
                                                ' inner Try. An exception here ends the whole walk
                                                ' in the outer Catch.
                                                If loadChartArcs_BatchDesigner(target_picture_box, target_rich_text_box, xml_element, _assetOrgSite, _assetUUID) Then any_control_loaded = True
                                            Case "nameplate information"
                                                Dim target_picture_box As GrapeCity.ActiveReports.SectionReportModel.Picture = CType(section_obj.Controls.Item(Mid(shape_name.Name, 13)), GrapeCity.ActiveReports.SectionReportModel.Picture)
                                                Dim target_rich_text_box As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = CType(section_obj.Controls.Item("RichTextBox_" & Mid(shape_name.Name, 13)), GrapeCity.ActiveReports.SectionReportModel.RichTextBox)
                                                control_load_attempt = True
                                                ' These empty strings are passed ByRef to the
                                                ' nameplate loader; whatever it writes back is not
                                                ' read in this method.
                                                Dim nameplateInformationControl As String = ""
                                                Dim nameplateInformationControlTable As String = ""
                                                If loadNamePlateArcs_BatchDesigner(target_picture_box, target_rich_text_box, xml_element, nameplateInformationControl, nameplateInformationControlTable) Then any_control_loaded = True

                                        End Select
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
                Return True
            Catch ex As Exception
                ' Any failure reports nothing loaded, even when earlier shapes did load, and makes
                ' the method return False.
                control_load_attempt = True
                any_control_loaded = False
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Load reads from the stream's current position. Every error is swallowed: a compressed
        ''' request returns Nothing, because the throw happens before the document is created.
        ''' Malformed XML returns the empty XmlDocument made just before Load.
        ''' </summary>
        Public Function TemplateFromFile_OpenToXMLDoc(ByVal io_stream As IO.Stream, Optional ByVal is_compressed As Boolean = False) As XmlDocument

            Dim myNewXmlDocument As XmlDocument = Nothing
            Try
                If is_compressed Then
                    Throw New IOException(MultiLang.Translate("Compression is not supported at this time."))
                Else
                    myNewXmlDocument = New XmlDocument
                    myNewXmlDocument.Load(io_stream)
                End If
            Catch ex As Exception
            End Try
            Return myNewXmlDocument

        End Function

        ''' <summary>
        ''' Unlike OpenToXMLDoc, errors reach the caller here, including the compression IOException
        ''' and a FormatException from bad base64.
        ''' </summary>
        Public Overridable Function TemplateFromFile_LoadLayout(ByVal xml_document As XmlDocument, ByVal page_id As Short, Optional ByVal is_compressed As Boolean = False) As XmlDocument

            Dim rtnval As XmlDocument = Nothing
            Try

                If is_compressed Then
                    Throw New IOException(MultiLang.Translate("Compression is not supported at this time."))
                Else
                    ' Only the first Page whose ID equals "rpx" plus the page id is used. The
                    ' comparison is exact and case-sensitive, so page_id 2 matches ID "rpx2" but
                    ' not "RPX2".
                    For Each node As XmlNode In xml_document.GetElementsByTagName("Page")
                        If node.Attributes("ID") IsNot Nothing Then
                            If node.Attributes("ID").Value = "rpx" & page_id Then
                                rtnval = New XmlDocument
                                rtnval.LoadXml(node.OuterXml)
                                Exit For
                            End If
                        End If
                    Next
                    ' With no matching page, nothing is loaded into the report and the caller gets
                    ' Nothing.
                    If rtnval Is Nothing Then
                        Return Nothing
                    End If
                    ' The first ActiveReportsLayout element inside the chosen page holds the
                    ' report layout as base64 text. Without it, the page document is still
                    ' returned but the report layout is left unchanged.
                    Dim nonCompXml As XmlNode = rtnval.GetElementsByTagName("ActiveReportsLayout")(0)
                    If nonCompXml IsNot Nothing Then
                        Dim newdoc As New XmlDocument
                        Dim str As New MemoryStream
                        newdoc.LoadXml(nonCompXml.OuterXml)
                        Dim dataToWrite As Byte() = Convert.FromBase64String(nonCompXml.InnerXml)
                        str.Write(dataToWrite, 0, dataToWrite.Length)
                        ' Write leaves the position at the end of the stream, so it is rewound
                        ' before LoadLayout reads the decoded bytes.
                        str.Seek(0, SeekOrigin.Begin)
                        Me.Report.LoadLayout(str)
                        Dim myARC3, myARC4 As GrapeCity.ActiveReports.SectionReportModel.ARControl
                        myARC3 = CType(Me.Report.Sections("PageHeader")?.Controls("ShapeBorder_LeftHeader_3"), GrapeCity.ActiveReports.SectionReportModel.ARControl)
                        myARC4 = CType(Me.Report.Sections("PageHeader")?.Controls("ShapeBorder_LeftHeader_4"), GrapeCity.ActiveReports.SectionReportModel.ARControl)
                    End If
                    If Not rtnval.HasChildNodes Then
                        rtnval = Nothing
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
            ' On success the caller gets a standalone document holding only the matched Page
            ' element, which the shape pass can search by control name.
            Return rtnval

        End Function

        ''' <summary>
        ''' Only the "ref" source type does any work. "file" and "inline" leave the Select without
        ''' assigning a result, so the function returns the default False. Any other type throws an
        ''' IOException naming the control, which is rethrown to the caller.
        ''' </summary>
        Protected Function loadMessage(ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, ByRef xml_element As Xml.XmlElement, Optional ByRef asset_org_site As String = "", Optional ByRef asset_uuid As String = "") As Boolean

            Try
                ' A missing Source_Type element makes Item(0) Nothing, so reading InnerXml raises
                ' a NullReferenceException that the Catch rethrows.
                Select Case xml_element.GetElementsByTagName("Source_Type").Item(0).InnerXml.ToLower
                    Case "file"
                    ' Not Applicable
                    Case "inline"
                    ' Not Applicable
                    Case "ref"
                        ' get the control and fill appropriately
                        Dim arc_base As GrapeCity.ActiveReports.SectionReportModel.Picture = Nothing
                        Dim ref_key As String = xml_element.GetElementsByTagName("Source").Item(0).InnerXml
                        ' The Source text becomes the key's ObjectType. A Nothing picture is
                        ' passed on, so the key reference loader gets only the rich text box to
                        ' fill for a message.
                        Dim mtorType As New methodInterfaceObjects.BelmemexRefType
                        mtorType.ObjectType = ref_key
                        Return LoadMessageFromKeyReference(arc_base, arc_rich_textbox, mtorType, asset_org_site, asset_uuid)

                    Case Else
                        loadMessage = False
                        Throw New IOException(MultiLang.Translate("Error loading message ") & arc_rich_textbox.Name)
                End Select
            Catch ex As Exception
                loadMessage = False
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Fills the picture from one of three sources. After a "file" or "inline" load, Image
        ''' holds the bitmap and Tag holds the encoded image bytes. A "ref" load hands the work to
        ''' LoadChartFromKeyReference, and any other source type throws.
        ''' </summary>
        Protected Function loadChart(ByRef arc_picture As GrapeCity.ActiveReports.SectionReportModel.Picture, ByRef arc_rich_textbox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox, ByRef xml_element As Xml.XmlElement, Optional ByRef asset_org_site As String = "", Optional ByRef asset_uuid As String = "") As Boolean

            Try
                Select Case xml_element.GetElementsByTagName("Source_Type").Item(0).InnerXml.ToLower
                    Case "file"
                        Dim fileName As String = xml_element.GetElementsByTagName("Source").Item(0).InnerXml
                        ' Source is taken as a file system path; a missing or unreadable file
                        ' throws, and the Catch rethrows it.
                        arc_picture.Image = New System.Drawing.Bitmap(fileName)
                        'store tag content as store compression type
                        Dim _stream As New MemoryStream
                        ' The image is re-encoded as PNG, so Tag keeps PNG bytes whatever format
                        ' the file had.
                        arc_picture.Image.Save(_stream, System.Drawing.Imaging.ImageFormat.Png)
                        arc_picture.Tag = _stream.ToArray
                        _stream.Close()
                        Return True
                    Case "inline"
                        'store tag content as store compression type
                        arc_picture.Tag = Convert.FromBase64String(xml_element.GetElementsByTagName("Source").Item(0).InnerXml)
                        Dim _stream As New MemoryStream(CType(arc_picture.Tag, Byte()))
                        ' Wrapping the decoded image in a new Bitmap gives a copy that does not
                        ' depend on the stream, which lets the stream be closed on the next line.
                        arc_picture.Image = New System.Drawing.Bitmap(System.Drawing.Image.FromStream(_stream))
                        _stream.Close()
                        Return True
                    Case "ref"
                        ' get the control and fill appropriately
                        Dim ref_key As String = xml_element.GetElementsByTagName("Source").Item(0).InnerXml
                        Dim mtorType As New methodInterfaceObjects.BelmemexRefType(ref_key)
                        ' The Source text is passed to the BelmemexRefType constructor, and its
                        ' result becomes this function's result.
                        Return LoadChartFromKeyReference(arc_picture, arc_rich_textbox, mtorType, asset_org_site, asset_uuid)
                    Case Else
                        loadChart = False
                        Throw New IOException("Error loading chart " & arc_picture.Name)
                End Select
            Catch ex As Exception
                loadChart = False
                Throw ex
            End Try

        End Function

#End Region

    End Class
End Namespace
