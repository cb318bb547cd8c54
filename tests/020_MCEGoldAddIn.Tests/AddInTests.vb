Imports Word = Microsoft.Office.Interop.Word

Public Class AddInTests

    ''' <summary>
    ''' An author's template: a Polarization Index graph (with its test-date field), a PI result field, a nameplate field and a
    ''' user field inserted with the ribbon and saved as a .docx; 021's parser reads each control's tag as the add-in wrote it
    ''' and the document's asset type.
    ''' </summary>
    <Fact>
    Public Sub TemplateWrittenWithTheRibbonIsReadByTheReportsParser()
        Dim addIn As New WordAddIn()
        addIn.Pick("motorTypeDropDown", "Induction Motor")
        addIn.Pick("sectionTypeDropDown", "Stator")
        addIn.Pick("techClassDropDown", "MCE")
        addIn.Pick("testTypeDropDown", "Polarization Index")
        addIn.Pick("chartTypeDropDown", "Graph")
        addIn.Pick("availableSelectionDropDown", "PI Graph")
        addIn.Pick("legendOptionsDropDown", "Show Legend")
        addIn.Pick("zoomOptionsDropDown", "Full Scale")
        addIn.Click("insertImgBtn")
        addIn.Pick("testTextFieldsDropDown", "DA")
        addIn.Click("insertTestTBBtn")
        addIn.Pick("groupTypeDropDown", "Nameplate")
        addIn.Pick("namePlateTypeDropDown", "Manufacturer")
        addIn.Click("insertNPTBBtn")
        addIn.Pick("agentFieldDropDown", "Last Name")
        addIn.Click("insertAgentTBBtn")
        Dim template As String = Path.Combine(Path.GetTempPath(), "020_template.docx")
        addIn.SaveAsDocx(template)

        Dim parser As Object = WordAddIn.ReportTemplateParser()
        Dim image As Object = Assert.Single(CType(parser.getMCEGoldImages(template, Nothing), IEnumerable(Of Object)))
        Assert.Equal("2|1|chart|100201|1|1|Polarization Index|Stator|1|1", CStr(image.wordDocTagStr))
        Assert.Equal("200", CStr(image.image_width))
        Assert.Equal("Polarization Index", CStr(image.tag.test_name))
        Dim fields = CType(parser.getMCEGoldTextFields(template, Nothing), IEnumerable(Of Object)).ToList()
        Assert.Equal({"3:2|1|chart|100201|1|1|Polarization Index|Stator|1|1", "0:24", "1:1", "2:last_name"},
                     fields.Select(Function(f) CInt(f.text_box_type) & ":" & CStr(f.tag)).ToArray())
        Assert.Equal("1", CStr(fields(1).belmemex_as_sect_id))
        Assert.Equal("2", CStr(fields(1).test_type_id))
        Assert.Equal("1", CStr(fields(2).num_or_char))
        Assert.Equal("<Polarization Index ; DA>", CStr(fields(1).currrent_text_value))
        Assert.Equal("1", CStr(parser.getDocumentAssetType(template)))
    End Sub

    ''' <summary>
    ''' Picking another asset type where the document holds this type's controls asks first: Yes removes them all, No keeps
    ''' them.
    ''' </summary>
    <Fact>
    Public Sub AnotherAssetTypeRemovesTheControlsOnlyWhenTheAuthorAgrees()
        For Each answer In {DialogResult.No, DialogResult.Yes}
            Dim addIn As New WordAddIn()
            addIn.Pick("motorTypeDropDown", "Induction Motor")
            addIn.Pick("agentFieldDropDown", "Logon")
            addIn.Click("insertAgentTBBtn")
            Assert.Single(addIn.Controls)
            Dim shown = MessageBoxAnswerer.Run(Sub() addIn.Pick("motorTypeDropDown", "Select an Asset"), Function(caption, text) answer)
            Assert.Equal({"Existing Data|Data already exists from another asset type. All those controls will be removed. Do you wish to continue?"}, shown)
            Assert.Equal(If(answer = DialogResult.Yes, 0, 1), addIn.Controls.Count)
        Next
    End Sub

    ''' <summary>An insert button with nothing picked says there is no data and inserts nothing.</summary>
    <Fact>
    Public Sub InsertWithoutAPickIsRefused()
        Dim addIn As New WordAddIn()
        addIn.Pick("motorTypeDropDown", "Induction Motor")
        Dim shown = MessageBoxAnswerer.Run(Sub() addIn.Click("insertNPTBBtn"), Function(caption, text) DialogResult.OK)
        Assert.Equal({"No Data|No valid data exists for this test type"}, shown)
        Assert.Empty(addIn.Controls)
    End Sub

    ''' <summary>The image insert button clicked before any chart type is picked says there is no data and inserts nothing.</summary>
    <Fact>
    Public Sub ImageInsertBeforeAChartTypeIsPickedIsRefused()
        Dim addIn As New WordAddIn()
        addIn.Pick("motorTypeDropDown", "Induction Motor")
        Dim shown = MessageBoxAnswerer.Run(Sub() addIn.Click("insertImgBtn"), Function(caption, text) DialogResult.OK)
        Assert.Equal({"No Data|No valid data exists for this test type"}, shown)
        Assert.Empty(addIn.Controls)
    End Sub
End Class
