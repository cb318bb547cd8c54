' Reads and fills Word templates whose content controls (w:sdt) are marked by the _searchVal value
' or located by an ID. Each public method takes the document as a byte array or a file path, with
' the array winning when both are given. It copies the bytes into a MemoryStream, opens that
' stream with the Open XML SDK, and loads the main document part into an XDocument for LINQ to XML
' queries. The get methods build image and text field descriptors from marked controls. The insert
' methods take descriptors back, rewrite the image parts or w:t nodes whose IDs match, and save
' the changed package to a new file; those IDs are the relationship and w:id values the get
' methods record.
Imports DocumentFormat.OpenXml
Imports <xmlns:w="http://schemas.openxmlformats.org/wordprocessingml/2006/main">

Public Class MicrosoftWordTemplate
    ''' <summary>
    ''' Compared against every w:val attribute inside a content control; a control is picked up by
    ''' the get methods only when some nested element carries exactly this value.
    ''' </summary>
    Private _searchVal As String = "MCEGold"
    ''' <summary>
    ''' Namespaces for the main WordprocessingML body, the wp drawing wrapper, DrawingML (a:blip)
    ''' and relationships (r:embed); each retrieve helper searches only one of them.
    ''' </summary>
    Public W As XNamespace = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
    Public WP As XNamespace = "http://schemas.openxmlformats.org/drawingml/2006/wordprocessingDrawing"
    Public A As XNamespace = "http://schemas.openxmlformats.org/drawingml/2006/main"
    Public R As XNamespace = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
    ''' <summary>
    ''' English Metric Units per pixel at 96 DPI (914400 EMU per inch / 96), so an extent cx of
    ''' 1905000 becomes 200 pixels.
    ''' </summary>
    Private _EMUSToPixelRatio As Integer = 9525

    ''' <summary>
    ''' Pairs a tag string with a date string.
    ''' </summary>
    Public Class testDateObj
        Public tag As String
        Public dateValue As String

    End Class

    ''' <summary>
    ''' Returns one descriptor per distinct embedded image found inside marked controls, keyed by
    ''' the image's relationship ID. It returns Nothing when neither source is usable or when
    ''' anything fails while parsing, so callers must handle Nothing as well as an empty list.
    ''' </summary>
    Public Function getMCEGoldImages(Optional ByVal sourceDocumentFullPath As String = "", Optional ByVal sourceByte() As Byte = Nothing) As List(Of MicrosoftWordImageObject)
        Dim imagesList As New List(Of MicrosoftWordImageObject) 'list object to hold all of the images in the document

        'Check the validity of the source document
        Dim sourceBytesData() As Byte
        ' A non-Nothing byte array takes precedence; the path is only checked when no bytes are
        ' passed.
        If sourceByte IsNot Nothing Then
            sourceBytesData = sourceByte
        Else
            If System.IO.File.Exists(sourceDocumentFullPath) Then
                sourceBytesData = IO.File.ReadAllBytes(sourceDocumentFullPath)
            Else
                Return Nothing 'The source document does not exist at the path provided so return nothing.
            End If
        End If

        'Open the Word document template and begin the parsing process
        Try
            Using docStream As New IO.MemoryStream
                ' The bytes go into a growable MemoryStream so the package can be opened for
                ' editing without touching the caller's array.
                docStream.Write(sourceBytesData, 0, sourceBytesData.Length)
                Using wDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docStream, True)
                    ' The XDocument is a snapshot of the part's XML; only the insert methods write
                    ' such a tree back into the part.
                    Dim templateDoc As XDocument = XDocument.Load(wDoc.MainDocumentPart.GetStream())

                    ' For every w:sdt, each element sitting at least two levels below it is
                    ' tested, and each match yields that control's w:sdtContent children as a
                    ' sequence, so x is a sequence rather than one element. An outer control also
                    ' matches when a nested control carries the marker, and a control can be
                    ' yielded more than once; the ID check below keeps repeated images out of the
                    ' list.
                    Dim cc = From sdt In templateDoc...<w:sdt>, sdtChild In sdt.Descendants(), wVal In sdtChild.Descendants()
                             Where wVal.@w:val = _searchVal
                             Select sdt.<w:sdtContent>
                    For Each x In cc
                        Dim searchFound As Boolean = False
                        Try
                            ' The first ancestor of the content is the w:sdt itself, so its first
                            ' w:tag (in w:sdtPr, ahead of the content) supplies the tag string; a
                            ' control without a w:tag makes this line throw.
                            Dim tagItem As String = retrieveTagElement(x.Ancestors, "tag", searchFound).Attribute(W + "val").Value
                            ' The flag is reset because retrieveTagElement stops after the first
                            ' list element once the flag is True, which would cut the drawing
                            ' search short.
                            searchFound = False
                            Dim drawingWrap As XElement = retrieveTagElement(x.Descendants, "drawing", searchFound)
                            ' Controls without a w:drawing (plain text controls) are skipped here.
                            If drawingWrap IsNot Nothing Then
                                Dim searchFound2 As Boolean = False
                                ' The blip and extent live in the DrawingML and wp namespaces, so
                                ' they need the helpers bound to those namespaces.
                                Dim blip As XElement = retrieveTagAElement(drawingWrap.Descendants, "blip", searchFound2)
                                searchFound2 = False
                                Dim imagePicExtents As XElement = retrieveTagWPElement(drawingWrap.Descendants, "extent", searchFound2)

                                ' r:embed is the relationship ID of the image part; the insert
                                ' methods pass it to GetPartById to find the bytes to replace.
                                Dim imagesRefID As String = blip.Attribute(R + "embed")
                                Dim keepGoing As Boolean = False
                                ' Linear duplicate check: an image shown by several controls is
                                ' listed once, with the tag of the first control that holds it.
                                For Each objItem As MicrosoftWordImageObject In imagesList
                                    If objItem.ID = imagesRefID Then
                                        keepGoing = True
                                        Exit For
                                    End If
                                Next

                                If keepGoing = False Then
                                    ' cx and cy are in EMUs; a cx of 2857500 gives 2857500 / 9525
                                    ' = 300.
                                    Dim imageWidth As String = CInt(imagePicExtents.Attribute("cx")) / _EMUSToPixelRatio
                                    Dim imageHeight As String = CInt(imagePicExtents.Attribute("cy")) / _EMUSToPixelRatio

                                    Dim pdImgTag As New BelmeMexWordImageTag(tagItem, imageWidth, imageHeight)

                                    Dim newImage As New MicrosoftWordImageObject

                                    newImage.ID = imagesRefID
                                    newImage.tag = pdImgTag

                                    newImage.image_width = imageWidth
                                    newImage.image_height = imageHeight
                                    newImage.wordDocTagStr = tagItem
                                    imagesList.Add(newImage)
                                End If


                            End If
                        Catch ex As Exception
                            ' Rethrown into the outer handler, so one bad control makes the whole
                            ' call return Nothing.
                            Throw ex
                        End Try
                    Next

                End Using
            End Using


        Catch ex As Exception

            ' Partial results are discarded on any failure.
            imagesList = Nothing
        End Try

        Return imagesList

    End Function 'end getMCEGoldImages function

    ''' <summary>
    ''' Returns one descriptor per marked control whose tag splits on "|" into any count other than
    ''' 8 or 10 parts. The first part is a numeric type code that decides how the rest of the tag is
    ''' stored. It returns Nothing when the source is missing or any control fails to parse.
    ''' </summary>
    Public Function getMCEGoldTextFields(Optional ByVal sourceDocumentFullPath As String = "", Optional ByVal sourceByte() As Byte = Nothing) As List(Of MicrosoftWordTextBoxObject)
        Dim textFieldsList As New List(Of MicrosoftWordTextBoxObject) 'list object to hold all of the text fields in the document

        'Check the validity of the source document
        Dim sourceBytesData() As Byte
        If sourceByte IsNot Nothing Then
            sourceBytesData = sourceByte
        Else
            If System.IO.File.Exists(sourceDocumentFullPath) Then
                sourceBytesData = IO.File.ReadAllBytes(sourceDocumentFullPath)
            Else
                Return Nothing 'The source document does not exist at the path provided so return nothing.
            End If
        End If

        'Open the Word document template and begin the parsing process
        Try
            Using docStream As New IO.MemoryStream
                docStream.Write(sourceBytesData, 0, sourceBytesData.Length)
                Using wDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docStream, True)
                    Dim templateDoc As XDocument = XDocument.Load(wDoc.MainDocumentPart.GetStream())
                    'returns a collection of the BELMEMEX Assessment Section Tag Elements
                    Dim cc = From sdt In templateDoc...<w:sdt>, sdtChild In sdt.Descendants(), wVal In sdtChild.Descendants()
                             Where wVal.@w:val = _searchVal
                             Select sdt.<w:sdtContent>
                    For Each x In cc
                        Dim searchFound As Boolean = False
                        Try
                            Dim tagItem As String = retrieveTagElement(x.Ancestors, "tag", searchFound).Attribute(W + "val").Value
                            ' A tag of "1|2|a|b|c|d" gives six parts, with the type code in part
                            ' 0.
                            Dim tagList() As String = tagItem.Split("|")

                            ' Tags with exactly 8 or 10 parts are left out of the text field list;
                            ' a 4-part tag such as "0|name|5|7" passes.
                            If tagList.Length <> 8 And tagList.Length <> 10 Then
                                Dim searchFound2 As Boolean = False
                                ' The first w:t in the content is the text currently shown;
                                ' content with no w:t makes the .Value read below throw.
                                Dim tElement As XElement = retrieveTagElement(x.Descendants, "t", searchFound2)
                                ' The control's w:id value becomes the descriptor ID; the insert
                                ' methods match it against w:val attributes to find the control
                                ' again.
                                Dim idElement As String = retrieveTagElement(x.Ancestors, "id", searchFound).Attribute(W + "val").Value

                                Dim zTextFieldObj As New MicrosoftWordTextBoxObject
                                zTextFieldObj.ID = idElement
                                ' A non-numeric first part throws here, and the whole call then
                                ' returns Nothing.
                                zTextFieldObj.text_box_type = CInt(CStr(tagList(0)))
                                zTextFieldObj.currrent_text_value = tElement.Value
                                ' The string code is compared numerically with each Case; codes
                                ' outside 0 to 4 fall through and keep only ID, type and current
                                ' text.
                                Select Case CStr(tagList(0))
                                    ' Needs at least four parts: part 1 is the tag, part 2 the
                                    ' section id, part 3 the test type id.
                                    Case 0 'old hard coded text value...there is nothing to change so so leave the tag and value
                                        zTextFieldObj.tag = tagList(1)

                                        zTextFieldObj.belmemex_as_sect_id = tagList(2)
                                        zTextFieldObj.test_type_id = CStr(tagList(3))
                                    Case 1 'the tag has the BELMEMEX Assessment Table number along with the Table DataView source column name 
                                        zTextFieldObj.num_or_char = tagList(1)
                                        ' With num_or_char 2, parts 2 to 5 are rejoined, so
                                        ' "1|2|a|b|c|d" gives tag "a|b|c|d"; this needs at least
                                        ' six parts.
                                        If tagList(1) = 2 Then 'there are multiple params in the tag so put them back together into a tag string
                                            zTextFieldObj.tag = tagList(2) & "|" & tagList(3) & "|" & tagList(4) & "|" & tagList(5)
                                        Else
                                            zTextFieldObj.tag = tagList(2)
                                        End If
                                    ' Every part after the code is rejoined with "|", so "3|x|y"
                                    ' gives "x|y" and a lone "3" gives an empty tag.
                                    Case 3 'insert a symbol
                                        Dim d1 As Integer = tagList.Length - 1
                                        Dim newTagStr As String = ""
                                        For i As Integer = 1 To d1
                                            newTagStr += tagList(i)
                                            If i < d1 Then
                                                newTagStr += "|"
                                            End If
                                        Next
                                        zTextFieldObj.tag = newTagStr
                                    Case 2
                                        zTextFieldObj.tag = tagList(1)

                                    Case 4

                                End Select

                                ' Every control that passed the part-count check is added,
                                ' whatever its type code.
                                textFieldsList.Add(zTextFieldObj)
                            End If
                        Catch ex As Exception
                            Throw ex
                        End Try

                    Next

                End Using

            End Using

        Catch ex As Exception

            textFieldsList = Nothing
        End Try
        Return textFieldsList
    End Function 'end getMCEGoldTextFields function

    ''' <summary>
    ''' Writes new image bytes first and then new text values into a copy of the template, then
    ''' saves it to destination_save_file_path, replacing any existing file. All text edits go into
    ''' one XDocument that is loaded lazily and written back once. It returns False only when no
    ''' source can be read; any later failure is rethrown to the caller.
    ''' </summary>
    Public Function insertMCEGoldReplacementObjects(ByVal text_data_list As List(Of MicrosoftWordTextBoxObject), ByVal images_list As List(Of MicrosoftWordImageObject), ByVal destination_save_file_path As String, Optional ByVal source_document_full_path As String = "", Optional ByVal source_byte() As Byte = Nothing) As Boolean
        Dim txSuccess As Boolean = False

        'xdoc for text elements
        Dim doc As XDocument = Nothing

        'Check the validity of the source document
        Dim sourceBytesData() As Byte
        Dim testDates As New List(Of testDateObj)
        If source_byte IsNot Nothing Then
            sourceBytesData = source_byte
        Else
            If IO.File.Exists(source_document_full_path) Then
                sourceBytesData = IO.File.ReadAllBytes(source_document_full_path)
            Else
                Return txSuccess
            End If
        End If
        Try
            Using docStream As New IO.MemoryStream
                docStream.Write(sourceBytesData, 0, sourceBytesData.Length)
                Using wDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docStream, True)

                    'first insert images
                    If images_list IsNot Nothing Then
                        For Each imageObj As MicrosoftWordImageObject In images_list
                            Try
                                ' The ID must be a relationship ID of the main part; an unknown ID
                                ' or a non-image part throws.
                                Dim imagePart As DocumentFormat.OpenXml.Packaging.ImagePart = wDoc.MainDocumentPart.GetPartById(imageObj.ID)

                                ' Opening with FileMode.Create truncates the part, so the new
                                ' bytes replace the old fully even when shorter. The part keeps
                                ' its content type and relationship ID, so the drawings still
                                ' point to it.
                                Dim writer As New System.IO.BinaryWriter(imagePart.GetStream(IO.FileMode.Create))
                                writer.Write(imageObj.imageInBytes)
                                writer.Close()

                            Catch ex As Exception
                                Throw ex
                            End Try
                        Next
                    End If

                    'now check to insert text values
                    If text_data_list IsNot Nothing Then
                        For Each textObj As MicrosoftWordTextBoxObject In text_data_list
                            Try
                                Dim newTextValue As String = ""
                                ' Test dates come from gmt_event, parsed and turned back into text
                                ' with the current culture; a Nothing or empty gmt_event shows
                                ' "N/A".
                                If textObj.text_box_type = textFieldType.test_date Then

                                    If textObj.gmt_event <> Nothing Then
                                        newTextValue = Security.SecurityElement.Escape(DateTime.Parse(textObj.gmt_event))
                                    Else
                                        newTextValue = "N/A"
                                    End If


                                Else
                                    newTextValue = Security.SecurityElement.Escape(textObj.new_text_value)

                                End If
                                ' Loaded once and reused, so edits for every text object build up
                                ' in the same tree before the single write-back below.
                                If doc Is Nothing Then
                                    doc = XDocument.Load(wDoc.MainDocumentPart.GetStream())
                                End If

                                ' Finds every control holding any w:val equal to the descriptor's
                                ' ID, normally the w:id recorded by getMCEGoldTextFields.
                                Dim cc = From sdt In doc...<w:sdt>, sdtChild In sdt.Descendants(), wVal In sdtChild.Descendants()
                                         Where wVal.@w:val = textObj.ID
                                         Select sdt.<w:sdtContent>

                                For Each tagContent In cc
                                    Try
                                        Dim searchFound As Boolean = False
                                        ' Keeps the first w:t and empties other elements in the
                                        ' content whose text differs, so stale text in other runs
                                        ' does not remain beside the new value.
                                        Dim txtVal As XElement = retrieveTagElementAndClearSiblingNodes(tagContent.Descendants, "t", searchFound)
                                        ' Only Environment.NewLine splits the value; each piece
                                        ' becomes its own w:t followed by a w:br, so "a" + NewLine
                                        ' + "b" gives t(a) br t(b) br.
                                        If newTextValue.Contains(Environment.NewLine) Then
                                            Dim splitTextPara() As String = newTextValue.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                                            ' The parent run is captured before Remove, because a
                                            ' removed element no longer has a parent.
                                            Dim newT As XElement = txtVal.Parent
                                            txtVal.Remove()
                                            For i As Integer = 0 To splitTextPara.Length - 1
                                                ' Embedded text in an XML literal is escaped again
                                                ' on save, hence the unescape first.
                                                newT.Add(<w:t><%= UnescapeXmlText(splitTextPara(i)) %></w:t>)
                                                newT.Add(<w:br/>)
                                            Next i
                                        Else
                                            ' XElement.Value escapes again when serialized, so the
                                            ' entities produced by Escape are turned back here to
                                            ' avoid writing them twice.
                                            Dim plainTextValue As String = UnescapeXmlText(newTextValue)
                                            txtVal.Value = plainTextValue
                                        End If
                                    Catch ex As Exception
                                        ' Rethrown through the outer handlers to the caller, which
                                        ' then gets no saved file.
                                        Throw ex
                                    End Try

                                Next


                            Catch ex As Exception
                                Throw ex
                            End Try
                        Next

                    End If
                    ' When no text list is given the part is still loaded, so the write-back below
                    ' has a tree to write.
                    If doc Is Nothing Then
                        doc = XDocument.Load(wDoc.MainDocumentPart.GetStream())
                    End If
                    ' Truncates the main part and writes the edited tree; the image parts were
                    ' already replaced above.
                    Using writer As New System.IO.StreamWriter(wDoc.MainDocumentPart.GetStream(IO.FileMode.Create))
                        writer.Write(doc.ToString())
                    End Using

                End Using

                ' This runs only after the WordprocessingDocument is disposed, which flushes the
                ' package into docStream; writing earlier would miss the edits. WriteTo copies the
                ' whole buffer whatever the stream position.
                Using filestream As New IO.FileStream(destination_save_file_path, IO.FileMode.Create)
                    docStream.WriteTo(filestream)

                End Using

            End Using 'end memory stream using block
            txSuccess = True
        Catch ex As Exception

            Throw ex
        End Try
        Return txSuccess
    End Function 'end insertMCEGoldReplacementObjects function

    ''' <summary>
    ''' Replaces only text values and saves a new file, returning False on any failure, including a
    ''' destination that already exists (FileMode.CreateNew) or a Nothing list. It reloads the main
    ''' part for each text object and writes it back after each matched control.
    ''' </summary>
    Public Function insertMCEGoldTextData(ByVal textDataList As List(Of MicrosoftWordTextBoxObject), ByVal destinationSaveFilePath As String, Optional ByVal sourceDocumentFullPath As String = "", Optional ByVal sourceByte() As Byte = Nothing) As Boolean
        Dim txSuccess As Boolean = False
        Dim doc As XDocument

        'Check the validity of the source document
        Dim sourceBytesData() As Byte
        If sourceByte IsNot Nothing Then
            sourceBytesData = sourceByte
        Else
            If IO.File.Exists(sourceDocumentFullPath) Then
                sourceBytesData = IO.File.ReadAllBytes(sourceDocumentFullPath)
            Else
                Return txSuccess
            End If
        End If
        Try

            Using docStream As New IO.MemoryStream
                docStream.Write(sourceBytesData, 0, sourceBytesData.Length)
                Using wDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docStream, True)


                    For Each textObj As MicrosoftWordTextBoxObject In textDataList
                        Try
                            ' Reloading each time picks up the version written at the end of the
                            ' previous object's matches.
                            doc = XDocument.Load(wDoc.MainDocumentPart.GetStream())
                            Dim newTextValue As String = Security.SecurityElement.Escape(textObj.new_text_value)

                            Dim cc = From sdt In doc...<w:sdt>, sdtChild In sdt.Descendants(), wVal In sdtChild.Descendants()
                                     Where wVal.@w:val = textObj.ID
                                     Select sdt.<w:sdtContent>

                            For Each tagContent In cc

                                Try
                                    Dim searchFound2 As Boolean = False
                                    ' Only the first w:t of the control changes; other runs keep
                                    ' their text.
                                    Dim tVal As XElement = retrieveTagElement(tagContent.Descendants, "t", searchFound2)
                                    tVal.Value = UnescapeXmlText(newTextValue)

                                Catch ex As Exception
                                    Throw ex
                                End Try

                                ' Each control's edit is saved into the part at once, so the next
                                ' reload sees it.
                                Using writer As New System.IO.StreamWriter(wDoc.MainDocumentPart.GetStream(IO.FileMode.Create))
                                    writer.Write(doc.ToString())
                                End Using
                            Next

                        Catch ex As Exception
                            Throw ex
                        End Try
                    Next

                End Using

                ' CreateNew fails when the file exists; the exception is caught below and the call
                ' returns False.
                Using fstream As New IO.FileStream(destinationSaveFilePath, IO.FileMode.CreateNew)
                    docStream.WriteTo(fstream)
                End Using

            End Using 'memory strem
            txSuccess = True

        Catch ex As Exception
            txSuccess = False
        End Try

        Return txSuccess
    End Function 'end insertMCEGoldTextData function

    ''' <summary>
    ''' Replaces only image part bytes, matched by relationship ID, and saves to a new file. It
    ''' returns False on any failure, including an existing destination, a Nothing list or an
    ''' unknown ID.
    ''' </summary>
    Public Function insertMCEGoldImages(ByVal imagesList As List(Of MicrosoftWordImageObject), ByVal destinationSaveFilePath As String, Optional ByVal sourceDocumentFullPath As String = "", Optional ByVal sourceByte() As Byte = Nothing) As Boolean
        Dim txSuccess As Boolean = False
        'Check the validity of the source document
        Dim sourceBytesData() As Byte
        Try

            If sourceByte IsNot Nothing Then
                sourceBytesData = sourceByte
            Else
                If System.IO.File.Exists(sourceDocumentFullPath) Then
                    sourceBytesData = IO.File.ReadAllBytes(sourceDocumentFullPath)
                Else
                    Return txSuccess
                End If
            End If

            Using docStream As New IO.MemoryStream
                docStream.Write(sourceBytesData, 0, sourceBytesData.Length)

                Using wDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docStream, True)

                    'first insert images
                    For Each imageObj As MicrosoftWordImageObject In imagesList
                        Try
                            Dim imagePart As DocumentFormat.OpenXml.Packaging.ImagePart = wDoc.MainDocumentPart.GetPartById(imageObj.ID)

                            Dim writer As New System.IO.BinaryWriter(imagePart.GetStream(IO.FileMode.Create))
                            writer.Write(imageObj.imageInBytes)
                            writer.Close()

                        Catch ex As Exception
                            Throw ex
                        End Try
                    Next
                End Using

                Using filestream As New IO.FileStream(destinationSaveFilePath, IO.FileMode.CreateNew)
                    docStream.WriteTo(filestream)
                End Using

            End Using 'end using block

            txSuccess = True
        Catch ex As Exception

            txSuccess = False

        End Try

        Return txSuccess
    End Function 'end insertMCEGoldImages function

    ''' <summary>
    ''' Returns the "Asset Type" custom document property, or "" when it is absent.
    ''' </summary>
    Public Function getDocumentAssetType(ByVal fullFilePath As String) As String
        'based on the source template this will retrieve the Asset Type
        Dim assetType As String = ReadDocumentCustomProperty(fullFilePath)

        Return assetType
    End Function

    ''' <summary>
    ''' Searches each element in the list in turn. If the element has a descendant named elementName
    ''' in the main namespace, it returns the first one in document order and sets elementFound;
    ''' otherwise it recurses into that element's descendants. It returns Nothing when no match
    ''' exists anywhere. elementList must enumerate XElements, since it is read late-bound.
    ''' </summary>
    Private Function retrieveTagElement(ByRef elementList As Object, ByVal elementName As String, Optional ByRef elementFound As Boolean = Nothing) As XElement
        Dim retrieveElement As XElement = Nothing
        For Each element1 As XElement In elementList
            Dim element11 As XElement = element1
            If element11.Descendants(W + elementName).Count = 0 Then
                retrieveElement = retrieveTagElement(element1.Descendants, elementName, elementFound)
            Else
                elementFound = True
                'Alternative Text tags in a document can hold the element name being searched for
                Try
                    Dim test As Object = element11.Descendants(W + elementName)
                Catch ex As Exception
                    'Alternate text elements do not include document word tags and do not have descendant elements (probably don't have the w:drawing tag)
                End Try
                retrieveElement = element11.Descendants(W + elementName).First
            End If
            ' Because elementFound is ByRef, a hit deep in the recursion also stops the loops of
            ' every caller above.
            If elementFound = True Then
                Exit For
            End If
        Next
        Return retrieveElement
    End Function

    ''' <summary>
    ''' Takes the first w:t under the first element of the list and returns it. Every later element
    ''' whose whole text is non-empty and differs from that w:t's text gets Value set to "", which
    ''' removes all its child nodes. The first element must contain a w:t, or First throws.
    ''' </summary>
    Private Function retrieveTagElementAndClearSiblingNodes(ByRef elementList As Object, ByVal elementName As String, Optional ByRef elementFound As Boolean = Nothing) As XElement
        Dim retrieveElement As XElement = Nothing
        Dim cnt As Integer = 0

        For Each element1 As XElement In elementList
            Dim element11 As XElement = element1

            If cnt = 0 Then
                retrieveElement = element11.Descendants(W + elementName).First
            Else

                ' A wrapper whose text equals the kept w:t's text, such as the run holding that
                ' w:t, is left alone, so the kept node survives.
                If element11.Value <> retrieveElement.Value And element11.Value <> "" Then
                    element11.Value = ""
                End If
            End If
            cnt += 1
        Next
        Return retrieveElement
    End Function

    Private Sub retrieveTagElements(ByRef elementList As Object, ByVal elementName As String, ByRef foundElements As List(Of System.Xml.XmlElement))
        For Each element1 As XElement In elementList
            Dim element11 As XElement = element1
            If element11.Descendants(W + elementName).Count = 0 Then
                retrieveTagElements(element1.Descendants, elementName, foundElements)
            Else

                foundElements.AddRange(element11.Descendants(W + elementName))

            End If
        Next
    End Sub '**the subroutine above is not being used**

    ''' <summary>
    ''' Same search as retrieveTagElement, but in the DrawingML namespace; used to find a:blip.
    ''' </summary>
    Private Function retrieveTagAElement(ByRef elementList As Object, ByVal elementName As String, Optional ByRef elementFound As Boolean = Nothing) As XElement
        Dim retrieveElement As XElement = Nothing
        For Each element1 As Object In elementList
            Dim element11 As XElement = element1
            If element11.Descendants(A + elementName).Count = 0 Then
                retrieveElement = retrieveTagAElement(element1.Descendants, elementName, elementFound)
            Else
                elementFound = True
                retrieveElement = element11.Descendants(A + elementName).First
            End If
            If elementFound = True Then
                Exit For
            End If
        Next
        Return retrieveElement
    End Function

    ''' <summary>
    ''' Same search as retrieveTagElement, but in the wp namespace; used to find wp:extent.
    ''' </summary>
    Private Function retrieveTagWPElement(ByRef elementList As Object, ByVal elementName As String, Optional ByRef elementFound As Boolean = Nothing) As XElement
        Dim retrieveElement As XElement = Nothing
        For Each element1 As Object In elementList
            Dim element11 As XElement = element1
            If element11.Descendants(WP + elementName).Count = 0 Then
                retrieveElement = retrieveTagWPElement(element1.Descendants, elementName, elementFound)
            Else
                elementFound = True
                retrieveElement = element11.Descendants(WP + elementName).First
            End If
            If elementFound = True Then
                Exit For
            End If
        Next
        Return retrieveElement
    End Function

    ''' <summary>
    ''' Reverses the five entities that SecurityElement.Escape produces. &amp;amp; is replaced last
    ''' so that "&amp;amp;lt;" becomes "&amp;lt;" rather than "&lt;"; for example
    ''' "a&amp;lt;b&amp;amp;c" gives "a&lt;b&amp;c". Nothing in gives Nothing out.
    ''' </summary>
    Private Function UnescapeXmlText(ByVal escapedText As String) As String
        If escapedText Is Nothing Then
            Return Nothing
        End If
        Return escapedText.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """").Replace("&apos;", "'").Replace("&amp;", "&")
    End Function

    ''' <summary>
    ''' Opens the file by path for editing and returns the text of the first custom property whose
    ''' Name matches. It returns "" when nothing matches or any error occurs inside the Try, such as
    ''' a document with no custom properties part. A failure to open the file happens outside the
    ''' Try and reaches the caller.
    ''' </summary>
    Private Function ReadDocumentCustomProperty(ByVal fullFilePath As String, Optional propertyName As String = "Asset Type") As String
        Dim propVal As String = ""
        'Open the word document template
        Using document = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(fullFilePath, True)
            Try
                Dim docCustomPropertiesPart As DocumentFormat.OpenXml.Packaging.CustomFilePropertiesPart = document.CustomFilePropertiesPart


                For Each prop As Object In docCustomPropertiesPart.Properties
                    If prop.Name = propertyName Then

                        propVal = prop.InnerText
                        Exit For
                    End If
                Next

            Catch ex As Exception
                propVal = ""
            End Try
        End Using

        Return propVal
    End Function

    ''' <summary>
    ''' Uses the same ID query as the insert methods and sets the first w:t of each matched control
    ''' in the loaded tree. It returns an empty list when the file is missing or parsing succeeds,
    ''' and Nothing when reading or parsing fails.
    ''' </summary>
    Private Function getMCEGoldTextFieldByID(ByVal sourceDocumentFullPath As String, ByVal sdtPdID As String) As List(Of MicrosoftWordImageObject)
        Dim textFieldsList As New List(Of MicrosoftWordImageObject) 'list object to hold all of the text fields in the document

        'Check the validity of the source document
        If IO.File.Exists(sourceDocumentFullPath) Then
            Dim sourceBytesData() As Byte
            Try
                sourceBytesData = IO.File.ReadAllBytes(sourceDocumentFullPath)

                Using docStream As New IO.MemoryStream
                    docStream.Write(sourceBytesData, 0, sourceBytesData.Length)
                    Using wDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docStream, True)
                        Dim templateDoc As XDocument = XDocument.Load(wDoc.MainDocumentPart.GetStream())
                        'returns a collection of the BELMEMEX Assessment Section Tag Elements
                        Dim cc = From sdt In templateDoc...<w:sdt>, sdtChild In sdt.Descendants(), wVal In sdtChild.Descendants()
                                 Where wVal.@w:val = sdtPdID
                                 Select sdt.<w:sdtContent>

                        For Each x In cc
                            Try
                                Dim searchFound As Boolean = False
                                Dim t = retrieveTagElement(x.Descendants, "t", searchFound)
                                t.Value = "testing 3"
                            Catch ex As Exception
                                Throw ex
                            End Try

                        Next
                    End Using

                End Using 'end memory stream using block


            Catch ex As Exception
                textFieldsList = Nothing
            End Try
        End If 'end if block ensuring the document exists

        Return textFieldsList
    End Function 'end getMCEGoldTextFieldByID function

End Class 'end class block
