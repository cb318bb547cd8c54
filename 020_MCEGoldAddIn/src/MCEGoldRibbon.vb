Imports Microsoft.Office.Tools.Word
Imports Microsoft.Office.Tools.Ribbon
Imports Office = Microsoft.Office.Core
Imports Word = Microsoft.Office.Interop.Word

Imports System.Drawing.Imaging
Imports System.IO

Public Class MCEGoldRibbon

    'MEMBER VARIABLES/ CONSTANTS
    'setup infromation
    Private _setupXML As String = "setup.xml"
    ''' <summary>
    ''' These hold bare file names until setStartUpFullFilePath rewrites them to full paths during
    ''' Load.
    ''' </summary>
    Private _testTBSetupXML As String = "test_text_box_setup.xml"
    Private _npSetupXML As String = "nameplate_setup.xml"
    Private _agentSetupXML As String = "agent_setup.xml"
    Private _emaxChartXML As String = "emax_charts.xml"
    Private _mceChartXML As String = "mce_charts.xml"
    Private _legendOptionsXML As String = "legend_options.xml"
    Private _zoomOptionsXML As String = "zoom_options.xml"
    Private _bgImagePath As String = "belmemex_logo_no_text.png"
    Private _bgImageBM As System.Drawing.Bitmap

    'tag
    Private _MCEGoldTag As String = "MCEGold"

    'data structures
    Private _setupDS As DataSet
    ''' <summary>
    ''' A DataSet stays Nothing when its file is missing. The readers below catch the resulting
    ''' exception and leave only the placeholder entry.
    ''' </summary>
    Private _testTBSetupDS As DataSet
    Private _npTBSetupDS As DataSet
    Private _agentSetupDS As DataSet
    Private _eMaxChartDS As DataSet
    Private _mceChartDS As DataSet
    Private _zoomOptionsDS As DataSet
    Private _legendOptionsDS As DataSet

    'hold values for user selections
    Private _selectedBELMEMEXAssetTypeID As Integer
    Private _selectedSectionTypeID As Integer
    Private _selectedTechClassID As Integer
    Private _selectedTestTypeID As Integer
    Private _selectedChartType As chart_type
    ''' <summary>
    ''' Nothing means no specific selection. insertImgBtn_Click then builds the tag from the chart
    ''' type instead.
    ''' </summary>
    Private _selectedAvailableSelectionTag As chart_tag

    'property flags and default name
    Private _customTagAdded As Boolean = False
    Private _customPropName As String = "Asset Type"

    'miscellaneous
    Private _imagesCreated As Integer = 0
    Private _preSaveHandlerAttached As Boolean = False


#Region " SUPPORT SUBS"
    'Class Structure for chart XML
    Public Class chart_type
        ''' <summary>
        ''' Id -1 is the placeholder. 1 is Graph and 2 is Test History (name "spread"). 3 is Power
        ''' Results.
        ''' </summary>
        Public id As Integer
        Public name As String
    End Class

    'class for chart pick list xml
    Public Class chart_tag
        ''' <summary>
        ''' The fields are copied from one row of the chart XML. object_id is a String, so the
        ''' placeholder holds "-1".
        ''' </summary>
        Public object_type_id As Integer
        Public object_type_name As String
        Public test_name As String
        Public test_type_id As Integer
        Public object_id As String
        Public object_name As String
    End Class

    'enum to track the text field types that can be selected (Test/NQ data, nameplate, agent data)
    Enum textFieldType As Integer
        ''' <summary>
        ''' These values 0, 1, 2 match the first field written into text control tags by the test,
        ''' nameplate and agent insert handlers. The name-and-date control uses 3.
        ''' </summary>
        test
        nameplate
        agent
    End Enum

    ''' <summary>
    ''' These values 0, 1, 2 match the prefix that fillNameplateFieldDropDown puts on numeric,
    ''' character and identification field tags.
    ''' </summary>
    Enum numCharType As Integer
        Numeric
        Character
        Identification
    End Enum

#End Region

    'get data sets here!!!!
    Private Sub Ribbon1_Load(sender As Object, e As RibbonUIEventArgs) Handles MyBase.Load

        ' This must run before any File.Exists or ReadXml below. Until then every path member
        ' holds only a bare file name.
        setStartUpFullFilePath() 'set the full path for the various data resource files

        'read in the XML file that controls the things available to the uer from the drop downs
        If IO.File.Exists(_setupXML) Then
            'read the file into a data structure
            _setupDS = New DataSet
            ' The two chart files are read only when setup.xml exists, and their own existence is
            ' not checked here.
            _setupDS.ReadXml(_setupXML)

            'read in the emax chart data
            _eMaxChartDS = New DataSet
            _eMaxChartDS.ReadXml(_emaxChartXML)

            'read in the mce chart data
            _mceChartDS = New DataSet
            _mceChartDS.ReadXml(_mceChartXML)

            'populate the drop downs
            fillDropDownMenus()
        End If

        'read in the XML file that controls the setup of the text boxes (test data)
        If IO.File.Exists(_testTBSetupXML) Then
            'read the file into a data structure
            _testTBSetupDS = New DataSet
            _testTBSetupDS.ReadXml(_testTBSetupXML)
        End If

        'read in the XML file that controls the setup of the text boxes (agent data)
        If IO.File.Exists(_agentSetupXML) Then
            'read the file into a data structure
            _agentSetupDS = New DataSet
            _agentSetupDS.ReadXml(_agentSetupXML)
        End If

        'read in the XML file that controls the setup of the text boxes (Nameplate data)
        If IO.File.Exists(_npSetupXML) Then
            'read the file into a data structure
            _npTBSetupDS = New DataSet
            _npTBSetupDS.ReadXml(_npSetupXML)

            'add the appropriate nameplate fields to the drop down when opening the document
            fillGroupTypeDropDown(True)
            ' True adds only the placeholders, since no asset type has been chosen when the
            ' document opens.
            fillNameplateFieldDropDown(True)
        End If

        'load the background image for use in the creation of the image
        If IO.File.Exists(_bgImagePath) Then
            Try
                ' If loading fails, _bgImageBM stays Nothing and createNewImage2 falls back to a
                ' plain gray image.
                _bgImageBM = New Bitmap(_bgImagePath)
            Catch ex As Exception

            End Try
        Else
            _bgImageBM = Nothing
        End If

        'read in legend options
        If IO.File.Exists(_legendOptionsXML) Then
            _legendOptionsDS = New DataSet
            _legendOptionsDS.ReadXml(_legendOptionsXML)
        End If

        'read in zoom options
        If IO.File.Exists(_zoomOptionsXML) Then
            _zoomOptionsDS = New DataSet
            _zoomOptionsDS.ReadXml(_zoomOptionsXML)
        End If

        'fill legend help menu
        fillLegendDefaultDropDownBox()

        'fill zoom default drop down box
        fillZoomDefaultDropDownBox()

        'fill the agent field list
        fillAgentFieldDropDown(False)

        'disable some of the drop downs by default
        sectionTypeDropDown.Enabled = False
        ' Drop downs cascade in order: asset, section, tech class, test type, chart type,
        ' selection. Each level is enabled only by a real choice in the level above.
        techClassDropDown.Enabled = False
        testTypeDropDown.Enabled = False
        chartTypeDropDown.Enabled = False
        availableSelectionDropDown.Enabled = False
    End Sub

    ''' <summary>
    ''' This refreshes the stored asset type so the saved file carries the current id.
    ''' </summary>
    Private Sub ThisDocument_BeforeSave(sender As Object, e As SaveEventArgs)
        createCustomProperties()
    End Sub

#Region "SETUP AND USER INPUT CONTROL"

    'set all the configuration and data files to their full paths
    Private Sub setStartUpFullFilePath()
        _setupXML = setResourceFolderFullFilePath(_setupXML)
        _testTBSetupXML = setResourceFolderFullFilePath(_testTBSetupXML)
        _npSetupXML = setResourceFolderFullFilePath(_npSetupXML)
        _agentSetupXML = setResourceFolderFullFilePath(_agentSetupXML)
        _emaxChartXML = setResourceFolderFullFilePath(_emaxChartXML)
        _mceChartXML = setResourceFolderFullFilePath(_mceChartXML)
        _legendOptionsXML = setResourceFolderFullFilePath(_legendOptionsXML)
        _zoomOptionsXML = setResourceFolderFullFilePath(_zoomOptionsXML)
        _bgImagePath = setResourceFolderFullFilePath(_bgImagePath)
    End Sub

    'set the addins resource file full path so that the startup/file loading actions will reference correctlly
    Private Function setResourceFolderFullFilePath(ByVal resource_file_name As String) As String
        ' If no folder holds the file, the bare name comes back unchanged, and the File.Exists
        ' checks in Load then resolve it against the current directory.
        Dim _retVal As String = resource_file_name

        'get the executing add in's assembly information
        Dim _executingAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim _codeBase As String = _executingAssembly.Location
        Dim _uri As Uri = New Uri(_executingAssembly.CodeBase)
        ' CodeBase is used instead of Location because Location can point at a shadow copy. Two
        ' GetDirectoryName calls climb to the parent of the assembly's folder, and each sibling
        ' folder is then probed. Example: for C:\AddIn\bin\x.dll the probe is C:\AddIn\<each
        ' folder>\Resources\setup.xml.
        Dim _executionPath As String = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(_uri.LocalPath.ToString))
        Dim _dirInfo As IO.DirectoryInfo = New IO.DirectoryInfo(_executionPath)

        'loop around the directories under the addin
        For Each _dir As IO.DirectoryInfo In _dirInfo.GetDirectories
            Dim _testPath As String = IO.Path.Combine(_dir.FullName, "Resources", resource_file_name)

            'look to see if found looking in the right spot
            If IO.File.Exists(IO.Path.Combine(_testPath)) Then
                _retVal = _testPath 'set the return value
                ' The first folder that holds the file wins. The order of GetDirectories is not
                ' guaranteed, so two folders with the same resource file could give either.
                Exit For 'exit the loop
            End If
        Next

        Return _retVal
    End Function

    'the user selected and asset type 
    Private Sub techClassDropDown_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles techClassDropDown.SelectionChanged

        ' A placeholder tag of -1 disables every dependent drop down. Any exception is swallowed
        ' so that the resets after the Try still run.
        Try
            'get the selected techclass id
            _selectedTechClassID = CInt(techClassDropDown.SelectedItem.Tag)

            'reset global variables
            _selectedAvailableSelectionTag = Nothing

            'add the appropriate motor test types
            If _selectedTechClassID <> -1 Then
                'get the appropriate tags
                Dim _retVals As DataRow() = _setupDS.Tables("asset_tests").Select("belmemex_as_sect_id='" & _selectedSectionTypeID & "' and belmemex_tech_class_id='" & _selectedTechClassID & "'")

                'fill the test test drop down box
                fillTestTypeDropDownBox(_retVals)

                'enable the test type drop down
                testTypeDropDown.Enabled = True

            Else
                'disable all the dependant drop downs!!!!!
                testTypeDropDown.Enabled = False
                chartTypeDropDown.Enabled = False
                availableSelectionDropDown.Enabled = False
            End If
        Catch ex As Exception

        End Try

        'set back the index
        testTypeDropDown.SelectedItemIndex = 0

        'blank out the lower level drop downs
        disableDropDown(chartTypeDropDown)
        ' These resets run whether or not the Try succeeded, so stale lower-level choices never
        ' survive a tech class change.
        disableDropDown(availableSelectionDropDown)
        disableDropDown(testTextFieldsDropDown)
        disableDropDown(zoomOptionsDropDown)
    End Sub

    'user selected a test type
    Private Sub testTypeDropDown_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles testTypeDropDown.SelectionChanged
        ' These two lists run in parallel. Entry i of the tags is the label for entry i of the
        ' types, so every add or clear must touch both.
        Dim _validChartTags As New List(Of String)
        Dim _validChartTypes As New List(Of chart_type)
        Dim _chartType As New chart_type

        Try
            'get the selected test type id
            _selectedTestTypeID = CInt(testTypeDropDown.SelectedItem.Tag)

            'set the next level drop downs
            If _selectedTestTypeID <> -1 Then
                chartTypeDropDown.Enabled = True 'enable the drop down

                chartTypeDropDown.Items.Clear()

                'populate valid chart types. this is testtype dependant
                'allchart types
                'chart - graph
                _validChartTags.Add("Graph")
                _chartType = New chart_type()
                _chartType.name = "chart"
                _chartType.id = 1
                _validChartTypes.Add(_chartType)

                'spreasheet type
                'spreasheet
                _validChartTags.Add("Test History")
                _chartType = New chart_type()
                _chartType.name = "spread"
                _chartType.id = 2
                _validChartTypes.Add(_chartType)

                ' Test types 13 and 21 get a third option, id 3. Type 5 keeps only the
                ' spreadsheet, id 2. All others keep Graph (1) and Test History (2).
                Select Case _selectedTestTypeID
                    Case 13, 21 'dga and stator winding test have chart and spreadsheet options
                        'chart - power tests
                        _validChartTags.Add("Power Results")
                        _chartType = New chart_type()
                        _chartType.name = "chart"
                        _chartType.id = 3
                        _validChartTypes.Add(_chartType)

                    Case 5 'step voltage test only has a spreadsheet type
                        _validChartTags.Clear()
                        _validChartTypes.Clear()
                        _validChartTags.Add("Test History")
                        _chartType = New chart_type()
                        _chartType.name = "spread"
                        _chartType.id = 2
                        _validChartTypes.Add(_chartType)

                    Case Else 'default for winding resistance. all others have graph and spreadsheets. but also power results???
                End Select

                'fill the pick list wit the appropriate selection
                'fill out the available selections based on what is set in _validChartSelectionTags
                'create ribbon tags
                Dim item As RibbonDropDownItem

                'add default field
                item = Factory.CreateRibbonDropDownItem()

                'create the new tag object to pass.
                _chartType = New chart_type
                ' This placeholder uses id -1. The selection and insert logic treat -1 as "no
                ' chart type chosen".
                _chartType.name = "-1"
                _chartType.id = -1

                'fill the fields out and add to the drop down menu
                item.Label = "Select Chart Type" 'corresponds to the texts that the user sees
                item.Tag = _chartType 'corresponds the internal value and what can be grabbed for variables (typically position index number)
                chartTypeDropDown.Items.Add(item) 'add the item to the drop down

                'loop around all the items.......
                For _i = 0 To _validChartTags.Count - 1
                    'create ribbon tags
                    item = Factory.CreateRibbonDropDownItem()

                    'fill the fields out and add to the drop down menu
                    item.Label = _validChartTags(_i) 'corresponds to the texts that the user sees
                    item.Tag = _validChartTypes(_i) 'corresponds the internal value and what can be grabbed for variables (typically position index number)
                    chartTypeDropDown.Items.Add(item) 'add the item to the drop down
                Next

            Else
                'disable all the dependant drop downs!!!!!
                chartTypeDropDown.Enabled = False
                availableSelectionDropDown.Enabled = False

            End If
        Catch ex As Exception

        End Try

        'set back the index
        chartTypeDropDown.SelectedItemIndex = 0

        'blank out the lower level drop downs
        disableDropDown(availableSelectionDropDown)
        disableDropDown(zoomOptionsDropDown)

        'fill out the text fields drop down (test fields)
        fillTestTextFieldsDropDownMenu()
    End Sub

    'the user selected a chart type
    Private Sub chartTypeDropDown_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles chartTypeDropDown.SelectionChanged
        ' Every item's Tag is a chart_type, including the placeholder with id -1, so the cast
        ' holds for any item.
        _selectedChartType = CType(chartTypeDropDown.SelectedItem.Tag, chart_type)
        Dim _dataSource As DataSet
        Dim _dataSelections As DataRow()

        If _selectedChartType.id <> -1 Then
            availableSelectionDropDown.Enabled = True

            'fill the life choice list
            'Power results for dga is now added to the general list.....
            'chart has one different option.....dga power results. this needs to be added to the list as well....
            If _selectedTechClassID = 1 Then
                ' Tech class 1 reads from the mce chart data. Every other tech class reads from
                ' the emax chart data.
                _dataSource = _mceChartDS
            Else
                _dataSource = _eMaxChartDS
            End If

            'get the appropriate tags
            If _selectedChartType.id = 3 And _selectedTestTypeID = 13 Then
                'This is a dga transformer based power chart
                _dataSelections = _dataSource.Tables(0).Select("test_type_id='" & _selectedTestTypeID & "' and object_type_id='1' AND object_id='1314'", "object_id ASC") 'ic id for tabular power results
                'object id of 1314 is dga power results for paper
            Else
                ' The chart type id doubles as the object_type_id filter in the chart files. For
                ' example, chart type 2 lists only rows with object_type_id='2'.
                _dataSelections = _dataSource.Tables(0).Select("test_type_id='" & _selectedTestTypeID & "' and object_type_id='" & _selectedChartType.id & "'") 'ic id for tabular power results
            End If

            'fill the test test drop down box
            fillSelectionsDropDownBox(_dataSelections)

            ' Zoom and legend go back to just their placeholders until a specific selection is
            ' made.
            fillZoomDefaultDropDownBox()
            fillLegendDefaultDropDownBox()

            'enable the test type drop down if there are selections
            If availableSelectionDropDown.Items.Count > 1 Then
                ' Index 0 is always the placeholder, so more than one item means at least one real
                ' selection.
                availableSelectionDropDown.Enabled = True
                zoomOptionsDropDown.Enabled = True
            Else
                availableSelectionDropDown.Enabled = False
                zoomOptionsDropDown.Enabled = False
            End If

        Else
            'disable all the dependant drop downs!!!!!
            availableSelectionDropDown.Enabled = False
            zoomOptionsDropDown.Enabled = False
        End If

        'blank out the lower level drop downs
        availableSelectionDropDown.SelectedItemIndex = 0
        zoomOptionsDropDown.SelectedItemIndex = 0
    End Sub

    'the user selected an available item to display
    Private Sub availableSelectionDropDown_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles availableSelectionDropDown.SelectionChanged
        'make use of a tag that holds all the information we need.....
        If availableSelectionDropDown.SelectedItem.Tag.object_id = "-1" Then
            ' The Tag is read late bound. The placeholder's object_id is the string "-1" because
            ' fillSelectionsDropDownBox assigns -1 to a String field.
            _selectedAvailableSelectionTag = Nothing
            fillLegendDefaultDropDownBox()
            fillZoomDefaultDropDownBox()
        Else
            _selectedAvailableSelectionTag = availableSelectionDropDown.SelectedItem.Tag
            fillLegendDropDownBox()
            fillZoomDropDownBox()
        End If
    End Sub

#End Region

#Region "INSERT GRAPH AND FIELDS"

    'insert an image into the word documer
    Private Sub insertImgBtn_Click(sender As Object, e As RibbonControlEventArgs) Handles insertImgBtn.Click
        'make sure we only let the user proceed if the set level is good to go.
        If _selectedChartType Is Nothing OrElse _selectedChartType.id <> 2 Then
            ' Any chart type other than the spreadsheet (id 2) needs a real selection.
            If availableSelectionDropDown.SelectedItemIndex < 1 Then
                MsgBox("No valid data exists for this test type", vbInformation, "No Data")
                Exit Sub
            End If
        Else
            ' A spreadsheet needs a selection only when the list has entries beyond the
            ' placeholder. With none, the insert goes ahead and the object id becomes -1.
            If availableSelectionDropDown.Items.Count > 1 Then
                If availableSelectionDropDown.SelectedItemIndex < 1 Then
                    MsgBox("No valid data exists for this test type", vbInformation, "No Data")
                    Exit Sub
                End If
            End If
        End If

        'increment the selected image count
        _imagesCreated += 1

        'get the counter value for this new image
        Dim _imageCounter As String = _imagesCreated.ToString

        'define the content control (6 steps)
        'Step 1
        Dim _controlTagStr As String = ""  'tag for this current control.....
        ' The image tag built below is pipe separated, in this order: test type id | section id |
        ' object type name | object id | tech class id | literal 1 | test type label | section
        ' label | legend tag | zoom tag. Example: 13|4|chart|7|1|1|Step Test|Stator|-1|-1.
        Dim _activeDoc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument 'get the active word document
        Dim _charObjTypeName As String = ""
        Dim _charObjID As String = ""
        Dim _charObjName As String = ""

        'see which of the two is selected.....
        If _selectedAvailableSelectionTag IsNot Nothing Then
            _charObjTypeName = _selectedAvailableSelectionTag.object_type_name
            _charObjID = _selectedAvailableSelectionTag.object_id
            ' The label keeps its original case, while the tag's object_name is lowercased.
            _charObjName = availableSelectionDropDown.SelectedItem.Label
        Else
            'get the object name and description.....need more than what is available from the chart tag.....
            Dim _selectedChartTypeTabName As chart_type = CType(chartTypeDropDown.SelectedItem.Tag, chart_type)
            _charObjTypeName = _selectedChartTypeTabName.name
            ' With no selection tag, the chart type's name stands in as the object type and the
            ' drop down index as the object id.
            _charObjID = availableSelectionDropDown.SelectedItemIndex

            'chart requirements
            'if there is not selection then just put  -1 as the id to insure theres no conflict with the general chart drop ids
            If _charObjTypeName = "spread" Then
                _charObjID = -1
            End If
        End If

        'tag structure
        _controlTagStr = _selectedTestTypeID & "|" &
                            _selectedSectionTypeID & "|" &
                            _charObjTypeName & "|" &
                            _charObjID & "|" &
                            _selectedTechClassID & "|" &
                            "1|" &
                            testTypeDropDown.SelectedItem.Label & "|" &
                            sectionTypeDropDown.SelectedItem.Label & "|" &
                            legendOptionsDropDown.SelectedItem.Tag & "|" &
                            zoomOptionsDropDown.SelectedItem.Tag

        'add a test name and date if chart type
        If _selectedChartType.id = 1 Or _selectedChartType.id = 3 Then
            'goto end of document
            goToEndOfDocument()

            'add new line
            AddNewLine()

            'add the text
            Globals.ThisAddIn.Application.Selection.InsertAfter(testTypeDropDown.SelectedItem.Label & " (")

            'goto end of document
            goToEndOfDocument()

            'add test name and date
            Dim _nameAndDateTagStr As String = "3|" & _controlTagStr
            ' ContentControls.Add with no range puts the control at the current selection. That is
            ' why the selection is moved to the end first. Its tag is "3|" plus the image tag,
            ' which gives 11 fields.
            Dim _nameAndDateControl As Word.ContentControl = _activeDoc.ContentControls.Add(Word.WdContentControlType.wdContentControlText)
            _nameAndDateControl.Tag = _nameAndDateTagStr
            _nameAndDateControl.Title = _MCEGoldTag
            _nameAndDateControl.SetPlaceholderText(Text:="<test_date>")

            'goto end of document
            goToEndOfDocument()

            'add end paren
            Globals.ThisAddIn.Application.Selection.TypeText(")")

            'add new line
            AddNewLine()
        End If

        'insert the image here.....
        'Step 2: create the control
        Dim _imageControl As Word.ContentControl = _activeDoc.ContentControls.Add(Word.WdContentControlType.wdContentControlPicture)

        'Step 3. fill in the object
        Try
            'text for the image
            Dim _imageText As String = testTypeDropDown.SelectedItem.Label &
                                       " - " & chartTypeDropDown.SelectedItem.Label & " - " &
                                       _charObjName & " " & _imageCounter

            'Step 4: add the content control and assign the control to an object in the ActionsPane
            Dim _vstoDoc As Microsoft.Office.Tools.Word.Document = Globals.Factory.GetVstoObject(_activeDoc)
            ' The wrapper name carries the image counter so each one gets its own name. If this or
            ' the image creation throws, the catch still lets step 6 tag and title the picture
            ' control.
            Dim _imageControl2 As Microsoft.Office.Tools.Word.PictureContentControl = _vstoDoc.Controls.AddPictureContentControl(_imageControl, "VSTORichTextControl" & _imageCounter)

            'Step 5: create the image variation and add it to the control
            _imageControl2.Image = createNewImage2(200, 200, _imageText)
        Catch ex As Exception

        End Try

        'Step 6: add the appropriate tags
        _imageControl.Appearance = Word.WdContentControlAppearance.wdContentControlBoundingBox
        ' The title marks the control as belonging to the add-in. doMCEGoldControlsExist and
        ' removeMCEGoldControls find controls only by this title, never by tag.
        _imageControl.Tag = _controlTagStr
        _imageControl.Title = _MCEGoldTag

        'goto end of document
        goToEndOfDocument()

        'add new line
        AddNewLine()

        'readd the custom prop
        createCustomProperties()
    End Sub

    'add a field to the word document
    Private Sub insertTextBtn_Click(sender As Object, e As RibbonControlEventArgs) Handles insertTestTBBtn.Click
        'check the index
        If testTextFieldsDropDown.SelectedItemIndex < 1 Then
            MsgBox("No valid data exists for this test type", vbInformation, "No Data")
            Exit Sub
        End If

        'define the content control (6 steps)
        'Step 1
        Dim _activeDoc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument 'get the active word document

        'Step 2: create the control
        Dim _fieldControl As Word.ContentControl = _activeDoc.ContentControls.Add(Word.WdContentControlType.wdContentControlText)

        'Step 5: add the content to the control
        'Step 6: add the appropriate tags
        _fieldControl.Tag = 0 & "|" &
                            testTextFieldsDropDown.SelectedItem.Tag & "|" &
                            sectionTypeDropDown.SelectedItem.Tag & "|" &
                            testTypeDropDown.SelectedItem.Tag

        ' The tag is "0|" & field id & "|" & section tag & "|" & test type tag, for example
        ' 0|12|4|13. The leading 0 marks a test field.
        _fieldControl.Title = _MCEGoldTag
        _fieldControl.SetPlaceholderText(Text:="<" & testTypeDropDown.SelectedItem.Label & " ; " &
                                         testTextFieldsDropDown.SelectedItem.Label & ">")

        'goto end of document
        goToEndOfDocument()

        'readd the custom prop
        createCustomProperties()
    End Sub

#End Region

#Region "AGENT AND NAMEPLATE SECTIONS"

    'user selected and asset type (assettype propges to sectiontype NOT techClass)
    Private Sub motorTypeDropDown_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles motorTypeDropDown.SelectionChanged
        Try
            'get the selected Asset id
            _selectedBELMEMEXAssetTypeID = CInt(motorTypeDropDown.SelectedItem.Tag)

            'add the appropriate motor test types
            If _selectedBELMEMEXAssetTypeID <> -1 Then

                'get the appropriate tags
                Dim _retVals As DataRow() = _setupDS.Tables("section_type").Select("belmemex_as_type_id='" & _selectedBELMEMEXAssetTypeID & "'")

                'fill the test test drop down box
                fillSectionTypeDropDown(_retVals)

                'enable the test type drop down
                sectionTypeDropDown.Enabled = True

            Else
                'disable all the dependant drop downs!!!!!
                sectionTypeDropDown.Enabled = False
                techClassDropDown.Enabled = False
                testTypeDropDown.Enabled = False
                chartTypeDropDown.Enabled = False
                availableSelectionDropDown.Enabled = False
            End If

            'check and warn when changing the asset type
            If doMCEGoldControlsExist() Then
                'get a value for the custom property flag in the application.....
                Dim _docPropValue As String = readDocumentProperty(_customPropName)

                'containers for response value from dialog
                Dim _createWarning As Boolean = True

                'compare the values to see if they match.....
                If _docPropValue IsNot Nothing Then
                    ' The property holds the asset id as text, for example "3", so it is parsed
                    ' before comparing.
                    If CDbl(_docPropValue) = _selectedBELMEMEXAssetTypeID Then
                        _createWarning = False
                    End If
                End If

                'in the case of no match ask the user if donocuments should be removed
                If _createWarning Then
                    ' On Yes the controls are removed and the sub exits, so the drop down resets
                    ' below are skipped. On No the existing controls stay in the document.
                    If MsgBox("Data already exists from another asset type. All those controls will be removed. Do you wish to continue?",
                              vbYesNo, "Existing Data") = vbYes Then
                        'remove all the controls
                        removeMCEGoldControls()
                        Exit Sub
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        'set back the index
        sectionTypeDropDown.SelectedItemIndex = 0

        'blank out the lower level drop downs
        disableDropDown(techClassDropDown)
        disableDropDown(testTypeDropDown)
        disableDropDown(chartTypeDropDown)
        disableDropDown(availableSelectionDropDown)

        'disable the test fields
        disableDropDown(testTextFieldsDropDown)


        'make sure nameplate section has appropriate controls as well.....
        fillGroupTypeDropDown(False)
        ' This must follow the assignment of _selectedBELMEMEXAssetTypeID, which
        ' fillGroupTypeDropDown filters on.
        disableDropDown(namePlateTypeDropDown)

        'reset the global variables for custom propery
        _customTagAdded = False
    End Sub

    'user selected and section type
    Private Sub sectionTypeDropDown_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles sectionTypeDropDown.SelectionChanged
        If sectionTypeDropDown.SelectedItem.Tag <> -1 Then
            'get the selected techclass id
            _selectedSectionTypeID = CInt(sectionTypeDropDown.SelectedItem.Tag)

            'enable the techclass drop down
            techClassDropDown.Enabled = True
        Else
            'disable all the dependant drop downs!!!!!
            techClassDropDown.Enabled = False
            testTypeDropDown.Enabled = False
            chartTypeDropDown.Enabled = False
            availableSelectionDropDown.Enabled = False
        End If

        'set back the index
        techClassDropDown.SelectedItemIndex = 0

        'blank out the lower level drop downs
        disableDropDown(testTypeDropDown)
        disableDropDown(chartTypeDropDown)
        disableDropDown(availableSelectionDropDown)

        'disable the test fields
        disableDropDown(testTextFieldsDropDown)
    End Sub

    'fill the section type drop down menu
    Private Sub fillSectionTypeDropDown(ByVal items_dr As DataRow())
        'define and clear the drop down
        sectionTypeDropDown.Items.Clear()

        'add default field
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        _item.Label = "Select a Section" 'corresponds to the texts that the user sees
        ' Index 0 of every drop down is a placeholder tagged -1. Handlers read -1 as "nothing
        ' chosen", and insert handlers reject index 0.
        _item.Tag = -1 'corresponds the internal value and what can be grabbed for variables (typically position index number)
        sectionTypeDropDown.Items.Add(_item) 'add the item to the drop down

        'loop around all the items.......
        For Each _dr As DataRow In items_dr
            'create ribbon tags
            _item = Factory.CreateRibbonDropDownItem()

            'fill the fields out and add to the drop down menu
            _item.Label = _dr.Item("ref_belmemex_as_sect_name") 'corresponds to the texts that the user sees
            _item.Tag = _dr.Item("belmemex_as_sect_id") 'corresponds the internal value and what can be grabbed for variables (typically position index number)
            sectionTypeDropDown.Items.Add(_item) 'add the item to the drop down
        Next
    End Sub

    'user selected a group type
    Private Sub groupTypeDropDown_SelectionChanged(sender As Object, e As RibbonControlEventArgs) Handles groupTypeDropDown.SelectionChanged
        'fill the fields drop down with the appropriate fields
        fillNameplateFieldDropDown(False)
    End Sub

#End Region

#Region "AGENT FIELDS"

    'insert nameplate fields
    Private Sub insertNPTextBtn_Click(sender As Object, e As RibbonControlEventArgs) Handles insertNPTBBtn.Click
        'check the index
        If namePlateTypeDropDown.SelectedItemIndex < 1 Then
            MsgBox("No valid data exists for this test type", vbInformation, "No Data")
            Exit Sub
        End If

        'define the content control (6 steps)
        'Step 1
        Dim _activeDoc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument 'get the active word document

        'Step 2: create the control
        Dim _fieldControl As Word.ContentControl = _activeDoc.ContentControls.Add(Word.WdContentControlType.wdContentControlText)

        'Step 5: add the content to the control
        'Step 6: add the appropriate tags
        'this level was put for exculsivly just a field and fixed text. it was thought later that the general form wasn't good enough
        _fieldControl.Tag = 1 & "|" &
                            namePlateTypeDropDown.SelectedItem.Tag 'contains 3 elements asset_table_col|ident_table|ident_table_col


        ' The full tag is "1|" followed by the field item's tag. Examples: 1|0|<an_type_code> for
        ' a numeric field, 1|1|<ac_type_code> for a character field, 1|2|<asset
        ' column>|<table>|<column>|<display column> for an identification field.
        _fieldControl.Title = _MCEGoldTag
        _fieldControl.SetPlaceholderText(Text:="<" & groupTypeDropDown.SelectedItem.Label & " ; " &
                                         namePlateTypeDropDown.SelectedItem.Label & ">")

        'goto end of document
        goToEndOfDocument()

        'readd the custom prop
        createCustomProperties()
    End Sub

    'fill the fields menu for the agent section
    Private Sub fillAgentFieldDropDown(Optional initial_setup As Boolean = False)
        'blank out the drop downs to start
        agentFieldDropDown.Items.Clear()

        'add default field
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        _item.Label = "Select a Field" 'corresponds to the texts that the user sees
        _item.Tag = -1 'corresponds to the internal value and what can be grabbed for variables (typically position index number)
        agentFieldDropDown.Items.Add(_item) 'add the item to the drop down

        Try
            ' If the agent file was missing, _agentSetupDS is Nothing and the catch leaves only
            ' the placeholder, which disables the drop down.
            For _i = 0 To _agentSetupDS.Tables(0).Rows.Count - 1
                'hold onto the table row
                Dim _tableRow As DataRow = _agentSetupDS.Tables(0).Rows(_i)

                'create ribbon tags
                _item = Factory.CreateRibbonDropDownItem()

                'fill the fields out and add to the drop down menu
                _item.Label = _tableRow("display_name") 'corresponds to the texts that the user sees
                _item.Tag = _tableRow("column_name") 'corresponds the internal value and what can be grabbed for variables (typically position index number)

                agentFieldDropDown.Items.Add(_item) 'add the item to the drop down

                'blank out the variables
                _tableRow = Nothing
            Next
        Catch ex As Exception

        End Try

        'ones that today are ok to use
        If agentFieldDropDown.Items.Count > 1 Then
            agentFieldDropDown.Enabled = True
        Else
            agentFieldDropDown.Enabled = False
        End If

    End Sub

    'add an agent field
    Private Sub insertAgentTBBtn_Click(sender As Object, e As RibbonControlEventArgs) Handles insertAgentTBBtn.Click
        'check the index
        If agentFieldDropDown.SelectedItemIndex < 1 Then
            MsgBox("No valid data exists for this test type", vbInformation, "No Data")
            Exit Sub
        End If

        'define the content control (6 steps)
        'Step 1
        Dim _activeDoc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument 'get the active word document

        'Step 2: create the control
        Dim _fieldControl As Word.ContentControl = _activeDoc.ContentControls.Add(Word.WdContentControlType.wdContentControlText)

        'Step 5: add the content to the control
        'Step 6: add the appropriate tags
        'this level was put for exculsivly just a field and fixed text. it was thought later that the general form wasn't good enough
        _fieldControl.Tag = 2 & "|" &
                            agentFieldDropDown.SelectedItem.Tag 'agent field


        ' The tag is "2|" followed by the agent column name.
        _fieldControl.Title = _MCEGoldTag
        _fieldControl.SetPlaceholderText(Text:="<" & agentFieldDropDown.SelectedItem.Label & ">")

        'goto end of document
        goToEndOfDocument()

        'readd the custom prop
        createCustomProperties()
    End Sub

#End Region

#Region "DROP DOWN FILL"

    'fill the drop down menus in the ribon document with values. this is for the setup sheet
    Private Sub fillDropDownMenus()
        'add default field
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem()
        ' This is only called once, from Load, so motorTypeDropDown is not cleared first.
        _item.Label = "Select an Asset" 'corresponds to the texts that the user sees
        _item.Tag = -1 'corresponds the internal value and what can be grabbed for variables (typically position index number)
        motorTypeDropDown.Items.Add(_item) 'add the item to the drop down

        'loop around all the items.......
        For Each _dr As DataRow In _setupDS.Tables("asset_type").Rows
            'create ribbon tags
            _item = Factory.CreateRibbonDropDownItem()

            'fill the fields out and add to the drop down menu
            _item.Label = _dr.Item("belmemex_as_type_name") 'corresponds to the texts that the user sees
            _item.Tag = _dr.Item("belmemex_as_type_id") 'corresponds the internal value and what can be grabbed for variables (typically position index number)
            motorTypeDropDown.Items.Add(_item) 'add the item to the drop down
        Next

        'techclass
        'add default field
        _item = Factory.CreateRibbonDropDownItem()
        _item.Label = "Select an Asset" 'corresponds to the texts that the user sees
        _item.Tag = -1 'corresponds the internal value and what can be grabbed for variables (typically position index number)
        techClassDropDown.Items.Add(_item) 'add the item to the drop down

        'loop around all tech classes.......
        For Each _dr As DataRow In _setupDS.Tables("tech_class").Rows
            'create ribbon tags
            _item = Factory.CreateRibbonDropDownItem()

            'fill the fields out and add to the drop down menu
            _item.Label = _dr.Item("name") 'corresponds to the texts that the user sees
            _item.Tag = _dr.Item("belmemex_tech_class_id") 'corresponds the internal value and what can be grabbed for variables (typically position index number)
            techClassDropDown.Items.Add(_item) 'add the item to the drop down
        Next

        'fill the fields out and add to the drop down menu
        fillTestTextFieldsDropDownMenu(True)
    End Sub

    'fill the fields menu for the dta tab
    Private Sub fillTestTextFieldsDropDownMenu(Optional add_initial_only As Boolean = False)
        'define and clear the drop down
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        ' The item is created before the Clear and becomes the placeholder.
        testTextFieldsDropDown.Items.Clear()

        'add default field
        _item.Label = "Select a Field" 'corresponds to the texts that the user sees
        _item.Tag = -1 'corresponds the internal value and what can be grabbed for variables (typically position index number)
        testTextFieldsDropDown.Items.Add(_item) 'add the item to the drop down

        'get a list of only for this selection...
        If add_initial_only = False Then
            'define what is to be grabbed in the selection of the text fields.....
            Dim _retFieldValues As DataRow()

            'there will be two drop down filters here!!!!!
            Try
                ' Ids are compared as quoted strings because ReadXml without a schema loads every
                ' column as a string. Both the test type and the section must match.
                _retFieldValues = _testTBSetupDS.Tables("test_text_box_setup").Select("test_type_id='" & _selectedTestTypeID & "' and belmemex_as_sect_id='" & _selectedSectionTypeID & "'")

                'loop around items
                For Each _fieldItem As DataRow In _retFieldValues
                    'create ribbon tags
                    _item = Factory.CreateRibbonDropDownItem()

                    'fill the fields out and add to the drop down menu
                    _item.Label = _fieldItem("belmemex_ml_name") 'corresponds to the texts that the user sees
                    _item.Tag = _fieldItem("belmemex_mloc_type_id") 'corresponds the internal value and what can be grabbed for variables (typically position index number)
                    testTextFieldsDropDown.Items.Add(_item) 'add the item to the drop down
                Next
            Catch ex As Exception

            End Try
        End If

        'enable if there is anythign else there
        If testTextFieldsDropDown.Items.Count > 1 Then
            testTextFieldsDropDown.Enabled = True
        Else
            testTextFieldsDropDown.Enabled = False
        End If
    End Sub

    'fill the group type drop down box
    Private Sub fillGroupTypeDropDown(Optional add_initial_only As Boolean = False)
        'blank out the drop downs to start
        groupTypeDropDown.Items.Clear()

        'add default field
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        _item.Label = "Select a Group Type" 'corresponds to the texts that the user sees
        _item.Tag = -1 'corresponds to the internal value and what can be grabbed for variables (typically position index number)
        groupTypeDropDown.Items.Add(_item) 'add the item to the drop down

        'has this already been filled
        If add_initial_only = False Then
            ' If nameplate_setup.xml was missing, this throws and only the placeholder remains.
            Try
                'define what is to be grabbed in the selection of the text fields.....
                Dim _retFieldValues As DataRow() = _npTBSetupDS.Tables("groups_setup").Select("belmemex_as_type_id='" & _selectedBELMEMEXAssetTypeID & "'")

                'loop around items
                For Each _fieldItem As DataRow In _retFieldValues
                    'create ribbon tags
                    _item = Factory.CreateRibbonDropDownItem()

                    'fill the fields out and add to the drop down menu
                    _item.Label = _fieldItem("group_name") 'corresponds to the texts that the user sees
                    _item.Tag = _fieldItem("group_id") 'corresponds the internal value and what can be grabbed for variables (typally position index number)
                    groupTypeDropDown.Items.Add(_item) 'add the item to the drop down
                Next

            Catch ex As Exception

            End Try
        End If

        'check for valid numbers. otherwise disable
        If groupTypeDropDown.Items.Count > 1 Then
            groupTypeDropDown.Enabled = True
        Else
            groupTypeDropDown.Enabled = False
        End If
    End Sub

#End Region

#Region "LEGEND AND ZOOM"

#Region "ZOOM AND LEGEND"

    'fill out the zoom options for this selection
    Private Sub fillZoomDefaultDropDownBox()
        zoomOptionsDropDown.Items.Clear()

        'make a select a selection option
        'add default field
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        _item.Label = "Select a Zoom" 'corresponds to the texts that the user sees
        _item.Tag = "-1" 'corresponds the internal value and what can be grabbed for variables (typically position index number)
        zoomOptionsDropDown.Items.Add(_item) 'add the item to the drop down
    End Sub

    'fill the zoom options
    Private Sub fillZoomDropDownBox()
        'blank out things first
        fillZoomDefaultDropDownBox()


        'get the zoom options if any exist
        Try
            'get the filter coverage type
            Dim _returnValue As DataRow() = _zoomOptionsDS.Tables("zoom_filter").Select("test_type_id='" & _selectedTestTypeID &
                                            "' and object_id='" & _selectedAvailableSelectionTag.object_id &
                                            "' and section_id='" & _selectedSectionTypeID &
                                            "' and chart_type_id='" & _selectedChartType.id &
                                            "' and enable='1'")

            'if there is an enrty it means that element was found
            If _returnValue.Length > 0 Then
                'get the zoom options
                Dim _availableZoomOptions As DataRow() = _zoomOptionsDS.Tables("zoom_options").Select("", "option_index asc")

                'create entries from the avaiable zoom options present..........
                For Each _zoomOption As DataRow In _availableZoomOptions
                    'create ribbon tags
                    Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
                    ' The options come from the whole zoom_options table. zoom_filter only decides
                    ' whether they are shown at all, and only rows with enable='1' count. Because
                    ' option_index is a string column, the sort is textual, so 10 comes before 2.
                    _item.Label = _zoomOption.Item("object_name") 'corresponds to the texts that the user sees
                    ' This value becomes the zoom field, the last field of the image tag.
                    _item.Tag = _zoomOption.Item("option_index").ToString 'corresponds the internal value and what can be grabbed for variables (typically position index number)
                    zoomOptionsDropDown.Items.Add(_item) 'add the item to the drop down
                Next

            End If
        Catch ex As Exception

        End Try
    End Sub

    'fill out the legend options for this selection
    Private Sub fillLegendDefaultDropDownBox()
        'define and clear the dropdownbox
        legendOptionsDropDown.Items.Clear()

        'add default field
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        _item.Label = "Select a Legend" 'corresponds to the texts that the user sees
        _item.Tag = "-1" 'corresponds the internal value and what can be grabbed for variables (typically position index number)
        legendOptionsDropDown.Items.Add(_item) 'add the item to the drop down
    End Sub

    'fill out the legend options for this selection
    Private Sub fillLegendDropDownBox()
        'blank out things first
        fillLegendDefaultDropDownBox()


        'get the legend options if any exist
        Try
            'get the filter legend vtype
            Dim _returnValue As DataRow() = _legendOptionsDS.Tables("legend_filter").Select("test_type_id='" & _selectedTestTypeID &
                                            "' and object_id='" & _selectedAvailableSelectionTag.object_id &
                                            "' and section_id='" & _selectedSectionTypeID &
                                            "' and chart_type_id='" & _selectedChartType.id & "'")

            'if there is an enrty it means that element was found
            If _returnValue.Length > 0 Then
                'get legends for that selevtion
                Dim _availableLegends As DataRow() = _legendOptionsDS.Tables("legend").Select("legend_id='" & _returnValue(0).Item("legend_id").ToString & "'", "option_index asc")

                'create entries from the avaiable legeds present..........
                For Each _legend As DataRow In _availableLegends
                    'create ribbon tags
                    Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
                    ' Only the first matching legend_filter row's legend_id is used. Its legend
                    ' rows are listed by option_index, sorted as text.
                    _item.Label = _legend.Item("option_name") 'corresponds to the texts that the user sees
                    ' This value becomes the legend field of the image tag.
                    _item.Tag = _legend.Item("option_value").ToString 'corresponds the internal value and what can be grabbed for variables (typically position index number)
                    legendOptionsDropDown.Items.Add(_item) 'add the item to the drop down
                Next

            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

    'fill the fields menu for the nameplate section
    Private Sub fillNameplateFieldDropDown(Optional initial_setup As Boolean = False)
        'blank out the drop downs to start
        namePlateTypeDropDown.Items.Clear()

        'add default field
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        _item.Label = "Select a Field" 'corresponds to the texts that the user sees
        _item.Tag = -1 'corresponds to the internal value and what can be grabbed for variables (typically position index number)
        namePlateTypeDropDown.Items.Add(_item) 'add the item to the drop down

        If initial_setup = False Then
            ' Identification fields are filtered by group only. Numeric and character fields are
            ' also filtered by asset type.
            Try
                'define what is to be grabbed in the selection of the text fields.....
                'ident table fields
                Dim _retFieldValues As DataRow() = _npTBSetupDS.Tables("nameplate_ident_setup").Select("group_id='" & groupTypeDropDown.SelectedItem.Tag & "'")

                'loop around items
                For Each _fieldItem As DataRow In _retFieldValues
                    'create ribbon tags
                    _item = Factory.CreateRibbonDropDownItem()

                    'fill the fields out and add to the drop down menu
                    _item.Label = _fieldItem("name") 'corresponds to the texts that the user sees
                    ' The leading 2 marks an identification field, followed by four column or
                    ' table names.
                    _item.Tag = 2 & "|" & _fieldItem("asset_table_column_name") & "|" & _fieldItem("secondary_table_name") & "|" & _fieldItem("secondary_table_column_name") & "|" & _fieldItem("secondary_table_display_column") 'corresponds the internal value and what can be grabbed for variables (typally position index number)
                    namePlateTypeDropDown.Items.Add(_item) 'add the item to the drop down
                Next

                'Numeric Nameplate section
                _retFieldValues = _npTBSetupDS.Tables("nameplate_num_setup").Select("belmemex_as_type_id='" & _selectedBELMEMEXAssetTypeID & "' and group_id='" & groupTypeDropDown.SelectedItem.Tag & "'")

                'loop around items
                For Each _fieldItem As DataRow In _retFieldValues
                    'create ribbon tags
                    _item = Factory.CreateRibbonDropDownItem()

                    'fill the fields out and add to the drop down menu
                    _item.Label = _fieldItem("belmemex_point_name") 'corresponds to the texts that the user sees
                    ' The leading 0 marks a numeric field.
                    _item.Tag = 0 & "|" & _fieldItem("an_type_code") 'corresponds the internal value and what can be grabbed for variables (typally position index number)
                    namePlateTypeDropDown.Items.Add(_item) 'add the item to the drop down
                Next

                'Character Nameplate section
                _retFieldValues = _npTBSetupDS.Tables("nameplate_char_setup").Select("belmemex_as_type_id='" & _selectedBELMEMEXAssetTypeID & "' and group_id='" & groupTypeDropDown.SelectedItem.Tag & "'")

                'loop around items
                For Each _fieldItem As DataRow In _retFieldValues
                    'create ribbon tags
                    _item = Factory.CreateRibbonDropDownItem()

                    'fill the fields out and add to the drop down menu
                    _item.Label = _fieldItem("belmemex_point_name") 'corresponds to the texts that the user sees
                    ' The leading 1 marks a character field.
                    _item.Tag = 1 & "|" & _fieldItem("ac_type_code") 'corresponds the internal value and what can be grabbed for variables (typally position index number)
                    namePlateTypeDropDown.Items.Add(_item) 'add the item to the drop down
                Next

            Catch ex As Exception

            End Try
        End If


        'check for valid numbers. otherwise disable
        If namePlateTypeDropDown.Items.Count > 1 Then
            namePlateTypeDropDown.Enabled = True
        Else
            namePlateTypeDropDown.Enabled = False
        End If
    End Sub

#End Region

#Region "CONTROLS"

    'get the number of picture content controls in the document (images controls)
    Private Function getNumberOfPictureContentControls() As Integer
        Dim _retVal As Integer = 0

        'define the word object
        Dim _activeDoc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument 'get the active word document

        'run through controls
        For Each _control As Word.ContentControl In _activeDoc.ContentControls
            If _control.Type = Word.WdContentControlType.wdContentControlPicture Then
                _retVal += 1
            End If
        Next

        Return _retVal
    End Function

    'check if mce gold controls exist
    Private Function doMCEGoldControlsExist() As Boolean
        'made a return value
        Dim _retVal As Boolean = False

        'define the word object
        Dim _activeDoc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument 'get the active word document

        'run through controls
        For Each _control As Word.ContentControl In _activeDoc.ContentControls
            ' Only the title is compared, so controls with other titles are never counted.
            If _control.Title = _MCEGoldTag Then
                _retVal = True
                Exit For 'break out of the loop. no need to run around the rest of this object
            End If
        Next

        'return value
        Return _retVal
    End Function

    'remove all mcegold contorls
    Private Function removeMCEGoldControls() As Boolean
        'return variable
        Dim _retVal As Boolean = False

        'define the word object
        Dim _activeDoc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument 'get the active word document

        Try
            'run through controls
            For _i As Integer = _activeDoc.ContentControls.Count To 1 Step -1
                Dim _control As Word.ContentControl = _activeDoc.ContentControls(_i)
                If _control.Title = _MCEGoldTag Then
                    ' Passing True deletes the control together with its contents.
                    _control.Delete(True)
                End If
            Next

            'at the end reset the image control
            _imagesCreated = 0

            'set return type
            _retVal = True

        Catch ex As Exception
            _retVal = False
        End Try

        'return the value
        Return _retVal
    End Function

#End Region

#Region "CREATE IMAGE"

    'create image object
    Private Function createNewImage(ByVal width As Integer, ByVal height As Integer, ByVal text As String) As Bitmap
        'new bitmap
        Dim _newBM As New Bitmap(width, height)
        Dim _g As Graphics = Graphics.FromImage(_newBM)

        'set font info
        Dim _theFont As New Font("Times New Roman", 14, FontStyle.Bold, GraphicsUnit.Point)

        'set text locationf
        Dim _theTextPosition As New PointF(5, 5) 'nice spacing fromthe corner

        'set text color and background color
        Dim _theTextColor As New SolidBrush(Color.Black)
        Dim _theBgColor As New SolidBrush(Color.LightGray)

        'set text backfround
        Dim _theString As New StringFormat()
        ' The rectangle covers the whole bitmap, so the text is centered on both axes.
        Dim rect As New Rectangle(0, 0, width, height)

        'run around and jump around
        Try
            _theString.Alignment = StringAlignment.Center
            _theString.LineAlignment = StringAlignment.Center

            'give the background color
            _g.FillRectangle(_theBgColor, 0, 0, width, height)

            'Create the text
            _g.DrawString(text, _theFont, _theTextColor, rect, _theString)

        Catch ex As Exception
            ' On failure the caller receives Nothing instead of a partly drawn bitmap.
            _newBM = Nothing
        Finally
            _g.Dispose()
            _theFont.Dispose()
            _theTextColor.Dispose()
            _theBgColor.Dispose()
        End Try

        'return the new image
        Return _newBM
    End Function

    'create new image2 with a given back ground image or just print on a plain background
    Private Function createNewImage2(ByVal width As Integer, ByVal height As Integer, ByVal text As String) As Bitmap
        'new bitmap
        Dim _newBM As Bitmap

        'set the image if we have it......
        If _bgImageBM IsNot Nothing Then
            'set font info
            Dim _theFont As New Font("Times New Roman", 14, FontStyle.Bold, GraphicsUnit.Point)

            'set text color and background color
            Dim _theTextColor As New SolidBrush(Color.Black)

            'set text backfround
            Dim _theString As New StringFormat()
            Dim rect As New Rectangle(0, 0, width, height)

            'run around and jump around
            Try
                _theString.Alignment = StringAlignment.Center
                _theString.LineAlignment = StringAlignment.Center

                'create the bitmap
                _newBM = New Bitmap(200, 200)
                Using _g As Graphics = Graphics.FromImage(_newBM)

                    'fill in the background
                    Using _bgClone As Image = CType(_bgImageBM.Clone, Image)
                        _g.DrawImage(_bgClone, 0, 0, 200, 200)
                    End Using

                    'add the text
                    _g.DrawString(text, _theFont, _theTextColor, rect, _theString)
                End Using

            Catch ex As Exception
                _newBM = Nothing
            Finally
                _theFont.Dispose()
                _theTextColor.Dispose()
            End Try
        Else
            ' Without a background image this produces a light gray image of the same size.
            _newBM = createNewImage(width, height, text)
        End If

        'return the new image
        Return _newBM
    End Function

#End Region

#Region "WORD FUNCTIONS"

    'go to the end of the word document
    Private Sub goToEndOfDocument()
        Dim _nvStart As Object = Word.WdUnits.wdStory
        Dim _nvMove As Object = Word.WdMovementType.wdMove
        ' Moving to the end of the story collapses the selection there, so the next insert lands
        ' at the end of the document.
        Globals.ThisAddIn.Application.Selection.EndOf(Unit:=_nvStart, Extend:=_nvMove)
    End Sub

    'start a new word
    Private Sub AddNewLine()
        'add new line
        Globals.ThisAddIn.Application.Selection.TypeText(Environment.NewLine)
    End Sub

#End Region

#Region "ENABLE, DIABLE, FILL AND REFERESH DROP DOWN CONTENT"

    'disable drop downs
    Private Sub disableDropDown(ByRef drop_down As RibbonDropDown)
        'if there are args then  set to the default index
        If drop_down.Items.Count > 0 Then
            ' The index is set only when an item exists at index 0, for example not on a drop down
            ' that was cleared and never refilled.
            drop_down.SelectedItemIndex = 0
        End If
        drop_down.Enabled = False
    End Sub

    'populate the tests drop down box
    Private Sub fillTestTypeDropDownBox(ByVal items_dr As DataRow())
        'define and clear the drop down
        testTypeDropDown.Items.Clear()

        'add default field
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        _item.Label = "Select a Test Type" 'corresponds to the texts that the user sees
        _item.Tag = -1 'corresponds the internal value and what can be grabbed for variables (typically position index number)
        testTypeDropDown.Items.Add(_item) 'add the item to the drop down

        'loop around all the items.......
        For Each _dr As DataRow In items_dr
            'create ribbon tags
            _item = Factory.CreateRibbonDropDownItem()

            'fill the fields out and add to the drop down menu
            _item.Label = _dr.Item("name") 'corresponds to the texts that the user sees
            _item.Tag = _dr.Item("test_type_id") 'corresponds the internal value and what can be grabbed for variables (typically position index number)
            testTypeDropDown.Items.Add(_item) 'add the item to the drop down
        Next
    End Sub

    'fill the selections available to the user (drop down)
    Private Sub fillSelectionsDropDownBox(ByVal items_dr As DataRow())
        'blank out the selection fields
        _selectedAvailableSelectionTag = Nothing

        'define and clear the drop down
        availableSelectionDropDown.Items.Clear()

        'add default field
        Dim _item As RibbonDropDownItem = Factory.CreateRibbonDropDownItem
        Dim _tagItem As New chart_tag
        _item.Label = "Select a Selection" 'corresponds to the texts that the user sees
        ' Assigning to the String field stores "-1", which
        ' availableSelectionDropDown_SelectionChanged tests for.
        _tagItem.object_id = -1 'corresponds the internal value and what can be grabbed for variables (typically position index number)
        _item.Tag = _tagItem
        availableSelectionDropDown.Items.Add(_item) 'add the item to the drop down

        'loop around all the items.......
        For Each _dr As DataRow In items_dr
            'create ribbon tags
            _item = Factory.CreateRibbonDropDownItem()
            _tagItem = New chart_tag()

            'fill the fields out and add to the drop down menu
            _tagItem.object_type_id = _dr.Item("object_type_id")
            ' The type name is lowercased before it goes into the image tag, so tag readers see,
            ' for example, "chart" rather than "Chart".
            _tagItem.object_type_name = _dr.Item("object_type_name").ToString.ToLower
            _tagItem.test_name = _dr.Item("test_name")
            _tagItem.test_type_id = _dr.Item("test_type_id")
            _tagItem.object_id = _dr.Item("object_id")
            _tagItem.object_name = _dr.Item("object_name").ToString.ToLower

            _item.Label = _dr.Item("object_name") 'corresponds to the texts that the user sees
            _item.Tag = _tagItem

            availableSelectionDropDown.Items.Add(_item)    'add the item to the drop down
        Next
    End Sub

#End Region

#Region "CUSTOM PROPERTY HANDELER"

    'create a hidden text field to store the asset type within the document
    Public Sub createCustomProperties()
        'get the active word document
        Dim _activeDoc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument 'get the active word document

        'refresh the property whenever the document is saved
        If Not _preSaveHandlerAttached Then
            AddHandler Globals.Factory.GetVstoObject(_activeDoc).BeforeSave, AddressOf ThisDocument_BeforeSave
            _preSaveHandlerAttached = True
        End If

        'OFFICE REQUIRES TO DELETE AN EXISTING CUSTOM PROPERTY BEFORE ADDING ONE WITH THE SAME NAME, THE WAY IT DOES YOU WOULD THINK IT WOULD JUST UPDATE THE EXISTING ONE
        'OR BE A TOUCH LESS AMBIGIOUS WITH THE VALUES FOR THE TYPE OF DOC. NUMBER OR LETTER??????
        'IT ALSO SEEMS TO NOT LIKE PUTTING SPACES IN THE PROPERTY NAME

        'Make Sure that the first one does not exists. delete only if it does
        Dim _docProps As Office.DocumentProperties = _activeDoc.CustomDocumentProperties
        ' The existing property is deleted first, so Add does not collide with the same name.
        If readDocumentProperty(_customPropName) <> Nothing Then
            _docProps(_customPropName).Delete()
        End If

        ' The asset id is stored as a string-type property that is not linked to content.
        _docProps.Add(_customPropName, False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, _selectedBELMEMEXAssetTypeID)

        'confirm that it worked
        If readDocumentProperty(_customPropName) <> Nothing Then
            ' The flag is set only once the property can be read back.
            _customTagAdded = True
        End If
    End Sub

    'read a document property
    Private Function readDocumentProperty(ByVal property_name As String) As String
        'define the word object
        Dim _activeDoc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument 'get the active word document

        'define the word object
        Dim _customDocProps As Office.DocumentProperties = _activeDoc.CustomDocumentProperties
        Dim _docProp As Office.DocumentProperty

        'loop around to find the correct value
        For Each _docProp In _customDocProps
            If _docProp.Name = property_name Then
                ' The first property whose name matches wins, and its value is returned as text.
                Return _docProp.Value.ToString
            End If
        Next

        'not found return void
        Return Nothing
    End Function

#End Region

End Class
