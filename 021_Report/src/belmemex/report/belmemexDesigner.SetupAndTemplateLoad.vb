' Loads a saved report template into the designer and wires the designer's menus and surface
' events. TemplateFromFile_LoadMain chooses where the report details and current selection come
' from and loads the page layout. Depending on the report action, it then stops, runs the full
' control loader, or runs a chart-only loader that skips data refresh. Both loaders walk every
' Shape control in every section and find the XML element named after it. The element's Type text
' decides how to fill the companion picture, rich text or label, whose name is the shape name
' without its "ShapeBorder_" prefix. A separate menu handler fills the selected pictures from a
' spreadsheet file.
Imports GrapeCity.ActiveReports.Design
Imports System.IO
Imports belmemex.util

Namespace belmemex.report
Partial Public Class belmemexDesigner
    Inherits GrapeCity.ActiveReports.Design.Designer

#Region "menu item handlers"

    'Summary: menu item handlers
    Public Sub MICSpread_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The dialog only accepts files that exist, and it restores the working directory
        ' afterwards, so browsing here does not change the current directory used by later
        ' relative paths.
        Dim _openSheet As OpenFileDialog = New OpenFileDialog()
        _openSheet.CheckFileExists = True
        _openSheet.RestoreDirectory = True
        _openSheet.Filter = "Spreadsheet files (*.xml;*.xls;*.ss6;*.csv;*.txt)|*.xml;*.xls;*.ss6;*.csv;*.txt|All files (*.*)|*.*"
        Try
            ' The selection is checked before the dialog opens, so the user is not asked for a
            ' file when the selected controls can't take a spreadsheet; the general handler below
            ' shows the error.
            If matchTypes(Me.Selection, "datadynamics.activereports.picture") = False Then
                Throw New Exception(MultiLang.Translate("Error: Spreadsheet can't be inserted here"))
            End If
            If _openSheet.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Checked again after the dialog because the loop below indexes the selection and
                ' needs at least one item.
                If Me.Selection Is Nothing Then Throw New Exception(MultiLang.Translate("Error: No Destination Selected"))
                If Me.Selection.Count = 0 Then Throw New Exception(MultiLang.Translate("Error: No Destination Selected"))
                Dim lclSpread As Spread
                lclSpread = New Spread
                ' The file is read once, and the same Spread object is shared by every selected
                ' picture.
                lclSpread.Open(_openSheet.FileName)
                For i As Integer = 0 To Me.Selection.Count - 1
                    Dim lclPic As GrapeCity.ActiveReports.SectionReportModel.Picture
                    ' Each selection item is converted to a Picture; an item of another type
                    ' throws, and the general Catch shows its message.
                    lclPic = Me.Selection.Item(i)
                    ' The image is rendered at each picture's own pixel size, so two selected
                    ' pictures of different sizes get separately scaled images of the same sheet.
                    lclPic.Image = lclSpread.getImage(pixelSize(lclPic), True)
                    ' Tag keeps the Spread object itself, not just its rendered image, so later
                    ' code can reach the sheet behind the picture.
                    lclPic.Tag = lclSpread
                Next i
            End If
        Catch ex As IOException
            ' IOException is caught ahead of the general case so that read failures name the file;
            ' all other errors show their own message.
            MsgBox(MultiLang.Translate("Error reading spreadsheet from file ") & _openSheet.FileName)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#Region "setup template"

    'Summary: setup templatetab
    Private Sub setupAddHandlers()
        Dim sec As GrapeCity.ActiveReports.SectionReportModel.Section
        ' Any exception while wiring is swallowed, so handlers attached before the failure stay
        ' attached and the rest are silently missing.
        Try
            ' Each call adds another subscription, so calling this more than once, or after
            ' SetEventHandlerForDevelopment(False), makes each handler fire once per subscription.
            AddHandler Me.DragEnter, New System.Windows.Forms.DragEventHandler(AddressOf Me.MyBase_DragEnter)
            AddHandler Me.DragOver, New System.Windows.Forms.DragEventHandler(AddressOf Me.MyBase_DragOver)
            AddHandler Me.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.MyBase_MouseDown)
            ' ContextMenuOpen and MIOpen are wired only here; SetEventHandlerForDevelopment
            ' neither adds nor removes them.
            AddHandler Me.ContextMenuOpen, New GrapeCity.ActiveReports.Design.ContextMenuOpenEventHandler(AddressOf Me.MyBase_ContextMenuOpen)
            AddHandler Me.DragDrop, New System.Windows.Forms.DragEventHandler(AddressOf Me.MyBase_DragDrop)
            AddHandler MIPaste.Click, AddressOf Me.MIPaste_Click
            AddHandler MICPicture.Click, AddressOf Me.MICPicture_Click
            AddHandler MICSpread.Click, AddressOf Me.MICSpread_Click
            AddHandler MIOpen.Click, AddressOf Me.Open_Click
            For Each sec In Report.Sections
                For Each myControl As GrapeCity.ActiveReports.SectionReportModel.ARControl In sec.Controls
                    If InStr(myControl.Name, "ShapeBorder_") <> 0 Then
                    End If

                Next
            Next

        Catch ex As Exception
        End Try
    End Sub


    ' Summary: Set up Event Handler for ReportSelect Picint Design surface events
    '
    ' Parameters
    '  turn_off: bool --- disable and remove the event handlers if true
    Public Sub SetEventHandlerForDevelopment(ByVal turn_off As Boolean)
        ' Errors are swallowed, so a failed add or remove leaves the earlier entries in the list
        ' as they were.
        Try
            If turn_off = False Then
                ' Turning on repeats the subscriptions made by setupAddHandlers, so if those are
                ' already attached, each handler ends up attached twice.
                AddHandler Me.DragEnter, New System.Windows.Forms.DragEventHandler(AddressOf Me.MyBase_DragEnter)
                AddHandler Me.DragOver, New System.Windows.Forms.DragEventHandler(AddressOf Me.MyBase_DragOver)
                AddHandler Me.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.MyBase_MouseDown)
                AddHandler Me.DragDrop, New System.Windows.Forms.DragEventHandler(AddressOf Me.MyBase_DragDrop)
                AddHandler MIPaste.Click, AddressOf Me.MIPaste_Click
                AddHandler MICPicture.Click, AddressOf Me.MICPicture_Click
                AddHandler MICSpread.Click, AddressOf Me.MICSpread_Click
            Else
                ' RemoveHandler with a fresh delegate still detaches the earlier one, because .NET
                ' delegates compare equal when they point at the same method on the same instance.
                RemoveHandler Me.DragEnter, New System.Windows.Forms.DragEventHandler(AddressOf Me.MyBase_DragEnter)
                RemoveHandler Me.DragOver, New System.Windows.Forms.DragEventHandler(AddressOf Me.MyBase_DragOver)
                RemoveHandler Me.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.MyBase_MouseDown)
                RemoveHandler Me.DragDrop, New System.Windows.Forms.DragEventHandler(AddressOf Me.MyBase_DragDrop)
                RemoveHandler MIPaste.Click, AddressOf Me.MIPaste_Click
                RemoveHandler MICPicture.Click, AddressOf Me.MICPicture_Click
                RemoveHandler MICSpread.Click, AddressOf Me.MICSpread_Click
            End If

        Catch ex As Exception
        End Try
    End Sub

    'Summary: initialize the form
    Public Sub forminitialize()
        ' Existing items are cleared before ContextMenu1 is installed, and then every designer
        ' handler is attached; calling this again attaches those handlers a second time, since
        ' setupAddHandlers does not check for existing subscriptions.
        If Not Me.ContextMenu Is Nothing Then
            Me.ContextMenu.MenuItems.Clear()
        End If
        Me.ContextMenu = ContextMenu1
        setupAddHandlers()
    End Sub

#End Region

    'Summary: Entry point for reading templates from disk
    'Parameters: xml_document in -- template data
    '            current_page_index in -- page to load settings from
    '            is_compressed in -- file is compressed
    '            asset_site in  -- asset site
    '            asset_uuid in -- asset uuid
    'Returns: false if load failed
    Public Overloads Function TemplateFromFile_LoadMain(ByVal xml_document As System.Xml.XmlDocument, ByVal current_page_index As Int16, Optional ByVal asset_site As String = "", Optional ByVal asset_uuid As String = "", Optional ByVal is_compressed As Boolean = False, Optional current_selection As clsCurrentSelection = Nothing, Optional report_details As clsReportDetails = Nothing, Optional ByVal asset_name As String = "") As Boolean
        ' The two flags start as False and are filled by reference by whichever loader runs below.
        Dim xml_layout As System.Xml.XmlDocument = Nothing
        Dim any_control_loaded As Boolean
        Dim control_load_attempt As Boolean

        Try
            'Calling form object variables
            If Me.ParentForm Is Nothing Then
                _repDetails = report_details
                _currentSelection = current_selection
            Else
                ' A hosting form's report details and selection override the report_details and
                ' current_selection arguments; without a form, the arguments must be supplied,
                ' because _repDetails is read unconditionally below.
                _repDetails = CType(Me.ParentForm, DesignerForm).reportDetals
                _currentSelection = CType(Me.ParentForm, DesignerForm).currentSelection
            End If


            'Initialize
            If is_compressed = True Then Throw New IOException(MultiLang.Translate("Compression is not supported at this time."))

            ' Asset fields are replaced only when a site or UUID is given, so a load with both
            ' empty keeps the previous asset; asset_name on its own is ignored.
            If asset_site.Length > 0 Or asset_uuid.Length > 0 Then
                _assetOrgSite = asset_site
                _assetUUID = asset_uuid
                If asset_name.Length <> 0 Then Me._assetName = asset_name
            End If

            'Load layout
            xml_layout = Me.TemplateFromFile_LoadLayout(xml_document, current_page_index, is_compressed)
            ' A Nothing layout means the page could not be read; this is the only False return
            ' that does not come from the control loaders.
            If xml_layout Is Nothing Then Return False
            ' Batch designer runs fall through to load controls. Print-only and print-preview runs
            ' return success here with just the layout loaded, before reloadFromData is set.
            If _repDetails.rptActionTaken = clsReportDetails.rptActionType.Designer And _repDetails.isBatch Then
            ElseIf _repDetails.rptActionTaken = clsReportDetails.rptActionType.PrintOnly Or _repDetails.rptActionTaken = clsReportDetails.rptActionType.PrintPreview Then
                Return True
            End If

            'Load ARC's
            reloadFromData = True

            ' A layout whose first "content" element has no children counts as a successful load
            ' with no controls to fill.
            If xml_layout.GetElementsByTagName("content").Item(0).HasChildNodes = False Then Return True
            ' Batch designer runs and every action other than Designer use the full loader;
            ' interactive designer runs use the chart-only loader, which skips data refresh.
            If _repDetails.rptActionTaken = clsReportDetails.rptActionType.Designer And _repDetails.isBatch Then
                If TemplateFromFile_LoadARCs(xml_layout, any_control_loaded, control_load_attempt) = False Then
                    ' The loaders return False only from their exception handlers, which set
                    ' attempt to True and loaded to False. This check therefore returns False
                    ' whenever the loader threw, even if some controls were filled before the
                    ' exception.
                    If control_load_attempt = True And any_control_loaded = False Then
                        Return False
                    End If
                End If
            ElseIf _repDetails.rptActionTaken = clsReportDetails.rptActionType.Designer Then
                If TemplateFromFile_LoadARCs_NoDataRefresh(xml_layout, any_control_loaded, control_load_attempt) = False Then
                    If control_load_attempt = True And any_control_loaded = False Then
                        Return False
                    End If
                End If
            Else
                If TemplateFromFile_LoadARCs(xml_layout, any_control_loaded, control_load_attempt) = False Then
                    If control_load_attempt = True And any_control_loaded = False Then
                        Return False
                    End If
                End If
            End If


            ' Reached whenever the loader returned True, whatever its flags say.
            Return True

        Catch ex As Exception
            ' Exceptions, including the IOException for compressed input, reach the caller instead
            ' of becoming a False result.
            Throw ex

        End Try

    End Function

    'Summary: Load all controls into the report template
    'Parameters: xml_document in -- template data
    '            conrol_load_attempt out -- did the code try and load controls(failures if false and this condtion is not checked is a template miss-match)
    '            any_control_loaded out -- was and control loaded at all
    'Returns: false if load failed
    Private Function TemplateFromFile_LoadARCs(ByRef xml_document As System.Xml.XmlDocument, ByRef any_control_loaded As Boolean, ByRef control_load_attempt As Boolean) As Boolean
        ' Any exception ends the whole walk, and controls already filled keep their new content.
        Try
            Dim controltypes As System.Xml.XmlNodeList
            Dim myControlShapeBorder As GrapeCity.ActiveReports.SectionReportModel.ARControl = Nothing
            MultiLang.Translate("Description")
            ' The PageHeader, Detail and PageFooter sections are translated before any control
            ' content is loaded.
            ReportTranslator.TranslateReportControls(Report.Sections("PageHeader"), Report.Sections("Detail"), Report.Sections("PageFooter"))
            For Each gSect As GrapeCity.ActiveReports.SectionReportModel.Section In Report.Sections
                For Each myControl As GrapeCity.ActiveReports.SectionReportModel.ARControl In gSect.Controls
                    If Report.Sections(gSect.Name).Controls(myControl.Name).Name.ToLower = "shapeborder_bigchart1" Then
                        Dim i As Integer = 0
                    End If
                    ' Only Shape controls act as anchors; the full type name is compared in lower
                    ' case on both sides.
                    Select Case myControl.GetType.ToString.ToLower
                        Case "GrapeCity.ActiveReports.SectionReportModel.Shape".ToLower
                            ' The element is searched for by the shape's name anywhere in the
                            ' layout, and only the first match is used; shapes with no matching
                            ' element are skipped.
                            If xml_document.GetElementsByTagName(myControl.Name).Item(0) IsNot Nothing Then
                                Dim xml_ShapeBorder As System.Xml.XmlElement = xml_document.GetElementsByTagName(myControl.Name).Item(0)
                                If xml_ShapeBorder.GetElementsByTagName("Type") IsNot Nothing Then
                                    ' Only the first Type descendant is used, compared in lower
                                    ' case; an element without one yields an empty list, and the
                                    ' shape is skipped.
                                    controltypes = xml_ShapeBorder.GetElementsByTagName("Type")
                                    ' The same control is fetched again by section and name, and
                                    ' its Parent section is where the companion controls are
                                    ' looked up.
                                    myControlShapeBorder = Me.Report.Sections(gSect.Name).Controls(myControl.Name)
                                    'Get actual control from ShapeBorder
                                    If controltypes.Count > 0 Then
                                        Dim mySection As GrapeCity.ActiveReports.SectionReportModel.Section = myControlShapeBorder.Parent
                                        ' Type values other than the six listed leave both flags
                                        ' untouched, so a template containing only unknown types
                                        ' reports no attempt.
                                        Select Case controltypes(0).InnerText.ToLower
                                            Case "spread"
                                                ' Len("ShapeBorder_ ") is 13, so Mid starts right
                                                ' after the 12-character prefix. For example,
                                                ' "ShapeBorder_Sales" gives picture "Sales" and rich
                                                ' text "RichTextBox_Sales".
                                                Dim actual_picture As GrapeCity.ActiveReports.SectionReportModel.Picture = mySection.Controls.Item(Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                Dim rtfield As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = mySection.Controls.Item("RichTextBox_" & Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                ' The attempt flag is set before loading, so a False
                                                ' result from loadSpread still counts as an
                                                ' attempted, unsuccessful load.
                                                control_load_attempt = True
                                                'clean up 
                                                If _repDetails.isPrintOnly = False And _currentSelection.CurrentSelectionCount = 1 Then
                                                    ' The rich text is emptied only when the report is
                                                    ' not print-only and exactly one item is currently
                                                    ' selected; otherwise loadSpread runs over the
                                                    ' previous content.
                                                    rtfield.RTF = ""
                                                End If

                                                If loadSpread(actual_picture, rtfield, xml_ShapeBorder) = True Then
                                                    any_control_loaded = True
                                                End If
                                            Case "chart"
                                                Dim actual_picture As GrapeCity.ActiveReports.SectionReportModel.Picture = mySection.Controls.Item(Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                Dim rtfield As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = mySection.Controls.Item("RichTextBox_" & Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                control_load_attempt = True
                                                ' Charts also receive the asset site and UUID kept
                                                ' by TemplateFromFile_LoadMain, which can be left
                                                ' over from an earlier load when none were passed.
                                                If loadChart(actual_picture, rtfield, xml_ShapeBorder, _assetOrgSite, _assetUUID) = True Then
                                                    any_control_loaded = True
                                                End If
                                            Case "picture"
                                                Dim actual_picture As GrapeCity.ActiveReports.SectionReportModel.Picture = mySection.Controls.Item(Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                control_load_attempt = True
                                                If loadPicture(actual_picture, xml_ShapeBorder) = True Then
                                                    any_control_loaded = True
                                                End If
                                            Case "text"
                                                ' Text shapes fill only the rich text box; no
                                                ' picture is looked up.
                                                Dim rtfield As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = mySection.Controls.Item("RichTextBox_" & Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                control_load_attempt = True
                                                If loadRT(rtfield, xml_ShapeBorder) = True Then
                                                    any_control_loaded = True
                                                End If
                                            Case "message"
                                                Dim rtfield As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = mySection.Controls.Item("RichTextBox_" & Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                control_load_attempt = True
                                                ' These are passed to loadMessage, and nothing reads
                                                ' them after the call.
                                                Dim enumText As String = ""
                                                Dim msgText As String = ""
                                                If loadMessage(rtfield, xml_ShapeBorder, enumText, msgText) = True Then
                                                    any_control_loaded = True
                                                End If
                                            Case "headertext"
                                                ' Header text uses a Caption_ label and a Value_
                                                ' rich text instead of the RichTextBox_ name used by
                                                ' the other types; for "ShapeBorder_Title" these are
                                                ' "Caption_Title" and "Value_Title".
                                                Dim label_name As String = "Caption_" & Mid(myControlShapeBorder.Name, Len("ShapeBorder_ "))
                                                Dim lbfield As GrapeCity.ActiveReports.SectionReportModel.Label = mySection.Controls.Item(label_name)
                                                Dim rtfield As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = mySection.Controls.Item("Value_" & Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                control_load_attempt = True
                                                If loadHeaderText(lbfield, rtfield, xml_ShapeBorder) = True Then
                                                    any_control_loaded = True
                                                End If
                                        End Select
                                    End If
                                End If
                            End If
                    End Select
                Next
            Next
            ' True only means the walk finished; whether anything loaded is reported through the
            ' two flags.
            Return True

        Catch ex As Exception
            ' Forcing these flags makes TemplateFromFile_LoadMain treat any exception here as a
            ' failed load.
            control_load_attempt = True
            any_control_loaded = False
            Return False

        End Try

    End Function

    'Summary: Load all controls into the report template(no data)
    'Parameters: xml_document in -- template data
    '            conrol_load_attempt out -- did the code try and load controls(failures if false and this condtion is not checked is a template miss-match)
    '            any_control_loaded out -- was and control loaded at all
    'Returns: false if load failed
    Private Function TemplateFromFile_LoadARCs_NoDataRefresh(ByRef xml_document As System.Xml.XmlDocument, ByRef any_control_loaded As Boolean, ByRef control_load_attempt As Boolean) As Boolean
        ' Walks the same shapes as TemplateFromFile_LoadARCs, but without translating controls
        ' first, and it loads only charts.
        Try
            Dim controltypes As System.Xml.XmlNodeList
            Dim myControlShapeBorder As GrapeCity.ActiveReports.SectionReportModel.ARControl = Nothing

            For Each gSect As GrapeCity.ActiveReports.SectionReportModel.Section In Report.Sections
                For Each myControl As GrapeCity.ActiveReports.SectionReportModel.ARControl In gSect.Controls
                    Select Case myControl.GetType.ToString.ToLower
                        Case "GrapeCity.ActiveReports.SectionReportModel.Shape".ToLower
                            If xml_document.GetElementsByTagName(myControl.Name).Item(0) IsNot Nothing Then
                                Dim xml_ShapeBorder As System.Xml.XmlElement = xml_document.GetElementsByTagName(myControl.Name).Item(0)
                                If xml_ShapeBorder.GetElementsByTagName("Type") IsNot Nothing Then
                                    controltypes = xml_ShapeBorder.GetElementsByTagName("Type")
                                    myControlShapeBorder = Me.Report.Sections(gSect.Name).Controls(myControl.Name)
                                    'Get actual control from ShapeBorder
                                    If controltypes.Count > 0 Then
                                        Dim mySection As GrapeCity.ActiveReports.SectionReportModel.Section = myControlShapeBorder.Parent
                                        Select Case controltypes(0).InnerText.ToLower
                                            ' Spread and picture shapes are left as they are and
                                            ' do not set the attempt flag; text, message and
                                            ' headertext shapes match no case.
                                            Case "spread"
                                                Dim rtfield As String = ""
                                            Case "chart"
                                                Dim actual_picture As GrapeCity.ActiveReports.SectionReportModel.Picture = mySection.Controls.Item(Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                Dim rtfield As GrapeCity.ActiveReports.SectionReportModel.RichTextBox = mySection.Controls.Item("RichTextBox_" & Mid(myControlShapeBorder.Name, Len("ShapeBorder_ ")))
                                                control_load_attempt = True
                                                ' Uses the chart loader that skips data refresh,
                                                ' with the same asset site and UUID as the full
                                                ' loader.
                                                If loadChartArcs_NoDataRefresh(actual_picture, rtfield, xml_ShapeBorder, _assetOrgSite, _assetUUID) = True Then
                                                    any_control_loaded = True
                                                End If
                                            Case "picture"
                                                Dim rtfield As String = ""
                                        End Select
                                    End If
                                End If
                            End If
                    End Select
                Next
            Next
            ' With no chart shapes, both flags stay False and this still returns True, so
            ' TemplateFromFile_LoadMain reports success.
            Return True

        Catch ex As Exception
            ' As in the full loader, any exception makes the caller return False, even one raised
            ' after a chart has already been filled.
            control_load_attempt = True
            any_control_loaded = False
            Return False

        End Try

    End Function


End Class

End Namespace
