' Drives the MCEGold add-in from a console program the way an author would in Word. It builds the
' add-in around a Word application, takes the first ribbon the add-in offers and raises that
' ribbon's Load. It then selects drop-down items by label and clicks buttons, each located by
' Find, which searches every tab and group for a control with the given name. SaveAsDocx then
' writes the resulting document with the Open XML SDK. It walks the body in order, turning text
' into paragraphs and each content control into an inline SdtRun through ControlRun and
' PictureDrawing, and it copies the custom document properties into the package's custom
' properties part.
Imports Microsoft.Office.Tools.Ribbon
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports Word = Microsoft.Office.Interop.Word
Imports DW = DocumentFormat.OpenXml.Drawing.Wordprocessing
Imports A = DocumentFormat.OpenXml.Drawing
Imports PIC = DocumentFormat.OpenXml.Drawing.Pictures

''' <summary>
''' Does Word's part for the MCEGold add-in: starts it, shows its ribbon (Load), makes the picks and clicks an author makes
''' for a Polarization Index graph, a PI result field, a nameplate field and a user field, and saves the document with its
''' content controls and custom properties as a .docx, the Word template 021_Report fills.
''' Usage: mono MCEGoldAddInExample.exe [output.docx]
''' </summary>
Public Module Program

    Function Main(ByVal args As String()) As Integer
        ' Without an argument the output is MCEGoldTemplate.docx in the current directory;
        ' GetFullPath makes the path printed at the end absolute.
        Dim output As String = IO.Path.GetFullPath(If(args.Length > 0, args(0), "MCEGoldTemplate.docx"))
        Dim word As New Word.Application()
        Dim addIn As New MCEGoldAddIn.ThisAddIn(word)
        ' Only the first ribbon returned is driven, and Load is raised before any Pick or Click,
        ' as Word does when it shows a ribbon.
        Dim ribbon As RibbonBase = addIn.CreateRibbonObjects()(0)
        ribbon.RaiseLoad()

        Pick(ribbon, "motorTypeDropDown", "Induction Motor")
        Pick(ribbon, "sectionTypeDropDown", "Stator")
        Pick(ribbon, "techClassDropDown", "MCE")
        Pick(ribbon, "testTypeDropDown", "Polarization Index")
        Pick(ribbon, "chartTypeDropDown", "Graph")
        Pick(ribbon, "availableSelectionDropDown", "PI Graph")
        Pick(ribbon, "legendOptionsDropDown", "Show Legend")
        Pick(ribbon, "zoomOptionsDropDown", "Full Scale")
        Click(ribbon, "insertImgBtn")
        Pick(ribbon, "testTextFieldsDropDown", "PI")
        Click(ribbon, "insertTestTBBtn")
        Pick(ribbon, "groupTypeDropDown", "Nameplate")
        Pick(ribbon, "namePlateTypeDropDown", "Voltage")
        Click(ribbon, "insertNPTBBtn")
        Pick(ribbon, "agentFieldDropDown", "First Name")
        Click(ribbon, "insertAgentTBBtn")

        SaveAsDocx(word.ActiveDocument, output)
        ' Lists each content control's type and tag, so the console shows what the clicks
        ' inserted.
        For Each control As Word.ContentControl In word.ActiveDocument.ContentControls
            Console.WriteLine(control.Type.ToString() & " " & control.Tag)
        Next
        Console.WriteLine("Saved " & output)
        Return 0
    End Function

    Private Function Find(ribbon As RibbonBase, name As String) As RibbonControl
        ' Single throws if no control, or more than one control, across all tabs and groups has
        ' this name, so a misspelt name stops the run instead of being skipped.
        Return ribbon.Tabs.SelectMany(Function(t) t.Groups).SelectMany(Function(g) g.Items).Single(Function(c) c.Name = name)
    End Function

    ''' <summary>A user's pick of the item with this label.</summary>
    Public Sub Pick(ribbon As RibbonBase, dropDown As String, label As String)
        Dim list As RibbonDropDown = CType(Find(ribbon, dropDown), RibbonDropDown)
        ' Labels are matched exactly and case-sensitively, and the first item with a matching
        ' label is selected.
        list.PerformSelect(list.Items.FindIndex(Function(i) i.Label = label))
    End Sub

    Public Sub Click(ribbon As RibbonBase, button As String)
        ' CType throws InvalidCastException if the named control is not a RibbonButton.
        CType(Find(ribbon, button), RibbonButton).PerformClick()
    End Sub

    ''' <summary>
    ''' Word's save (the document's BeforeSave handlers first): the body's text as paragraphs (a new line ends one), each
    ''' content control as a run-level control with its title (alias), tag and id, a picture control with its picture, and the
    ''' custom document properties.
    ''' </summary>
    Public Sub SaveAsDocx(document As Word.Document, path As String)
        ' The Word save runs before the package is built, so whatever the save changes in the
        ' document is what gets exported.
        document.Save()
        Using package As WordprocessingDocument = WordprocessingDocument.Create(path, WordprocessingDocumentType.Document)
            Dim main As MainDocumentPart = package.AddMainDocumentPart()
            Dim body As New Body()
            Dim paragraph As New Paragraph()
            For Each item As Object In document.Body
                If TypeOf item Is String Then
                    ' Each piece after the first closes the open paragraph; "a" & NewLine & "b"
                    ' gives a paragraph "a" and leaves "b" open, and text ending in a new line
                    ' leaves an empty paragraph open for the next item.
                    Dim lines As String() = CStr(item).Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    For i As Integer = 0 To lines.Length - 1
                        If i > 0 Then
                            body.AppendChild(paragraph)
                            paragraph = New Paragraph()
                        End If
                        ' An empty piece adds no run but still keeps its paragraph; Preserve keeps
                        ' leading and trailing spaces.
                        If lines(i).Length > 0 Then paragraph.AppendChild(New Run(New Text(lines(i)) With {.Space = SpaceProcessingModeValues.Preserve}))
                    Next
                Else
                    ' A control goes into whichever paragraph is open, so it shares that paragraph
                    ' with the text around it.
                    paragraph.AppendChild(ControlRun(main, CType(item, Word.ContentControl)))
                End If
            Next
            ' The last open paragraph is appended even when it is empty, so the body always has at
            ' least one paragraph.
            body.AppendChild(paragraph)
            main.Document = New Document(body)
            main.Document.Save()

            Dim properties As CustomFilePropertiesPart = package.AddCustomFilePropertiesPart()
            properties.Properties = New CustomProperties.Properties()
            ' Property ids start at 2 and rise by one per property, so three properties get 2, 3
            ' and 4; every value is written as a string through CStr.
            Dim id As Integer = 2
            For Each p As Microsoft.Office.Core.DocumentProperty In document.CustomDocumentProperties
                properties.Properties.AppendChild(New CustomProperties.CustomDocumentProperty(New VariantTypes.VTLPWSTR(CStr(p.Value))) With {
                    .FormatId = "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}", .PropertyId = id, .Name = p.Name})
                id += 1
            Next
            properties.Properties.Save()
        End Using
    End Sub

    Private Function ControlRun(main As MainDocumentPart, control As Word.ContentControl) As SdtRun
        ' The Title becomes the alias, and the ID becomes the sdt id; CInt throws
        ' OverflowException when the ID is beyond Integer range.
        Dim sdtProperties As New SdtProperties(New SdtAlias() With {.Val = control.Title}, New Tag() With {.Val = control.Tag}, New SdtId() With {.Val = CInt(control.ID)})
        Dim content As Run
        If control.Type = Word.WdContentControlType.wdContentControlPicture Then
            sdtProperties.AppendChild(New SdtContentPicture())
            content = New Run(PictureDrawing(main, control.Picture, CUInt(control.ID)))
        Else
            ' Every non-picture control is written as a plain-text control showing its placeholder
            ' text, whatever its Word type.
            sdtProperties.AppendChild(New ShowingPlaceholder())
            sdtProperties.AppendChild(New SdtContentText())
            content = New Run(New Text(control.PlaceholderText))
        End If
        Return New SdtRun(sdtProperties, New SdtContentRun(content))
    End Function

    Private Function PictureDrawing(main As MainDocumentPart, picture As System.Drawing.Image, id As UInteger) As Wordprocessing.Drawing
        ' The picture is always stored as PNG, whatever its source format.
        Dim part As ImagePart = main.AddImagePart(ImagePartType.Png)
        Using stream As New IO.MemoryStream()
            picture.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
            ' The stream is rewound after Save, because FeedData copies from the current position
            ' and would otherwise store nothing.
            stream.Position = 0
            part.FeedData(stream)
        End Using
        ' 9525 EMUs a pixel at 96 DPI.
        Dim cx As Long = picture.Width * 9525L, cy As Long = picture.Height * 9525L
        ' Extent and Transform2D carry the same size; a 200 by 100 pixel image gives 1,905,000 by
        ' 952,500 EMUs.
        Return New Wordprocessing.Drawing(
            New DW.Inline(
                New DW.Extent() With {.Cx = cx, .Cy = cy},
                New DW.DocProperties() With {.Id = id, .Name = "Picture " & id},
                New A.Graphic(New A.GraphicData(
                    New PIC.Picture(
                        New PIC.NonVisualPictureProperties(New PIC.NonVisualDrawingProperties() With {.Id = 0UI, .Name = "image" & id & ".png"}, New PIC.NonVisualPictureDrawingProperties()),
                        New PIC.BlipFill(New A.Blip() With {.Embed = main.GetIdOfPart(part)}, New A.Stretch(New A.FillRectangle())),
                        New PIC.ShapeProperties(New A.Transform2D(New A.Offset() With {.X = 0L, .Y = 0L}, New A.Extents() With {.Cx = cx, .Cy = cy}),
                                                New A.PresetGeometry(New A.AdjustValueList()) With {.Preset = A.ShapeTypeValues.Rectangle}))) With {
                    .Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture"})) With {
                .DistanceFromTop = 0UI, .DistanceFromBottom = 0UI, .DistanceFromLeft = 0UI, .DistanceFromRight = 0UI})
    End Function

End Module
