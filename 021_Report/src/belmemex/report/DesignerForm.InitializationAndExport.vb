' Sets up the report designer form by wiring designer events, initializing menus, paths, template
' data and the right-hand options area, and exporting or dropping content into the report.
' forminitialize runs startup in a fixed order: it reads the template definition dataset and loads
' the template, then builds the options panels and writes the dataset back without temporary rows.
' The options area is a vertical TabbedGroups control with five leaves, each holding one
' PanelControl. One leaf is expanded with Space 100 while the others get 0, and both
' LoadOptionTabbedGroups overloads and OnTitleClick3 switch the expanded leaf by that rule. PDF
' and HTML export pass the designer's current document to the library exporters, and
' getExternalBitmap and dropChart turn external items into images.
Imports belmemex.util.methodInterfaceObjects
Imports Report.belmemex.report.belmemexDesigner
Imports belmemex.util
Imports GrapeCity.ActiveReports
Imports fpspd = FarPoint.Win.Spread.CellType

Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports GrapeCity.ActiveReports.SectionReportModel
Imports GrapeCity.ActiveReports.Document.Section

Namespace belmemex.report
Partial Public Class DesignerForm


    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Subscribes the form's handlers to the current designer's events. AddHandler does not check
    ''' for an existing subscription, so calling this twice for the same designer makes each handler
    ''' run twice. An exception stops registration silently, and any handlers already added stay
    ''' attached.
    ''' </summary>
    Private Sub setuppAddHandlersForCurrentDesigner()
        'lets set up the designer's event handlers

        Try

            AddHandler CurrentDesigner.StatusChanged, AddressOf CurrentDesigner_StatusChanged

            AddHandler CurrentDesigner.SelectionChanged, AddressOf CurrentDesigner_SelectionChanged
            AddHandler CurrentDesigner.LayoutChanged, AddressOf CurrentDesigner_LayoutChanged

            AddHandler CurrentDesigner.ToolboxItemChanged, AddressOf CurrentDesigner_ToolboxItemChanged

            AddHandler CurrentDesigner.DragEnter, AddressOf CurrentDesigner_DragEnter

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Attaches (turn_off False) or detaches (turn_off True) the same five handlers as
    ''' setuppAddHandlersForCurrentDesigner. Each RemoveHandler drops one subscription, so after
    ''' setuppAddHandlersForCurrentDesigner a single call with True detaches them, while a call with
    ''' False adds a second subscription for each event.
    ''' </summary>
    Private Sub SetEventHandlerForDevelopment(ByVal turn_off As Boolean)
        'This routine is used during development in order to monitor events triggered by
        'the designer API which functionality may be important to this module or designer module.
        'turns on or off AmbientEvents that should already have been setup with calls to setuppAddHandlersForCurrentDesigner and setup_handlers.
        'to stop monitoring
        Try
            If Not turn_off Then
                AddHandler CurrentDesigner.StatusChanged, AddressOf CurrentDesigner_StatusChanged

                AddHandler CurrentDesigner.SelectionChanged, AddressOf CurrentDesigner_SelectionChanged


                AddHandler CurrentDesigner.LayoutChanged, AddressOf CurrentDesigner_LayoutChanged
                AddHandler CurrentDesigner.ToolboxItemChanged, AddressOf CurrentDesigner_ToolboxItemChanged

                AddHandler CurrentDesigner.DragEnter, AddressOf CurrentDesigner_DragEnter
            Else
                RemoveHandler CurrentDesigner.StatusChanged, AddressOf CurrentDesigner_StatusChanged

                RemoveHandler CurrentDesigner.SelectionChanged, AddressOf CurrentDesigner_SelectionChanged
                RemoveHandler CurrentDesigner.LayoutChanged, AddressOf CurrentDesigner_LayoutChanged
                RemoveHandler CurrentDesigner.ToolboxItemChanged, AddressOf CurrentDesigner_ToolboxItemChanged
                RemoveHandler CurrentDesigner.DragEnter, AddressOf CurrentDesigner_DragEnter
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs the form's startup steps in a fixed order and shows any failure in a message box. The
    ''' Finally block applies the current mode and attaches handlers whether or not the earlier
    ''' steps succeeded.
    ''' </summary>
    Public Sub forminitialize(Optional ByRef sender As Object = Nothing)
        'sender=report selection form
        'Me is this form
        'DesignerForm is used for loading the template name was selected from
        'the report selection form.
        Try
            ' sender is optional; when it is omitted, _formReportSelection keeps its previous
            ' value, and if that is Nothing the radio-button test below is skipped.
            If sender IsNot Nothing Then
                _formReportSelection = CType(sender, ReportSelection)
            End If

            buildComboSectionTypes()

            initMenu()


            _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)

            InitReportHeaderSection()

            InitPathStrings()

            dsTemplateDef_ReadFrom()

            'The context menu will be handled by the Designer itself.
            If Me.ContextMenu IsNot Nothing Then Me.ContextMenu.MenuItems.Clear()


            ' OrElse stops at a multiple selection, and the radio button is only read when
            ' _formReportSelection has been set.
            If _currentSelection.CurrentSelection = clsCurrentSelection.currentSelectionType.MultipleSelect OrElse (_formReportSelection IsNot Nothing AndAlso _formReportSelection.RadioButtonTypeSingle.Checked = False) Then
                ' The label switches to Print for a multiple selection or when the selection
                ' form's single-type radio button is unchecked; otherwise it keeps the text it
                ' already had.
                mnuPrintPreview.Text = MultiLang.Translate("Print")

            End If


            ' The caption is set after the load, so it shows the rptSaved and rptName values held
            ' in _reportDetails at that point.
            doLoadTemplate(False)
            SetDesignerFormCaption()


            ' Clears the selected shape before the edit panels are loaded in their
            ' nothing-selected state.
            _selectedARCShape = Nothing


            LoadEditPanels(editPanelTypes.PanelEditNothingSelected)
            InitTabControlOptionsRight()


            Dim pDr As DataRow
            ' DataTable.Select returns an array of rows, so removing rows from the table inside
            ' this loop does not disturb the enumeration. Every row named temporarytemplate is
            ' removed before the table is written back.
            For Each pDr In _templateDefDS.Tables("UserDefinedTemplates").Select("name='temporarytemplate'")
                _templateDefDS.Tables("UserDefinedTemplates").Rows.Remove(pDr)
            Next
            dsTemplateDef_WriteTo()

        Catch ex As System.Exception
            MessageBox.Show(ex.Message)
        Finally
            setModes(_currentMode)
            Setup_AddHandlers()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the template folders under a Templates folder beside _assemblyLocation and picks the
    ''' load folder from the selected template type. For an _assemblyLocation of X on Windows,
    ''' _templateDefPath is X\Templates\ and system defaults load from
    ''' X\Templates\SystemDefaultTemplates\. Any type other than the two system types loads from the
    ''' save folder X\Templates\UserDefinedTemplates\Batch\. If an exception occurs, fields already
    ''' assigned keep their new values and the rest keep their old ones.
    ''' </summary>
    Private Sub InitPathStrings()

        Try

            _templateDefPath = _assemblyLocation & IO.Path.DirectorySeparatorChar & "Templates" & IO.Path.DirectorySeparatorChar
            If _reportDetails.isBatch Then
                _templateSavePath = _templateDefPath & "UserDefinedTemplates\Batch" & IO.Path.DirectorySeparatorChar
            Else
                _templateSavePath = _templateDefPath & "UserDefinedTemplates\Batch" & IO.Path.DirectorySeparatorChar
            End If

            _templatePath_SystemDefault = _templateDefPath & "SystemDefaultTemplates" & IO.Path.DirectorySeparatorChar
            _templatePath_System = _templateDefPath & "SystemTemplates" & IO.Path.DirectorySeparatorChar

            Select Case _reportDetails.selectedTemplateType
                Case clsReportDetails.TemplateTypes.SystemDefaultTemplates
                    _templateLoadPath = _templatePath_SystemDefault
                Case clsReportDetails.TemplateTypes.SystemTemplates
                    _templateLoadPath = _templatePath_System
                Case Else
                    _templateLoadPath = _templateSavePath
            End Select

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds the caption from translated fragments. With identity translations, a saved report
    ''' named Q1 gives "Report Template(Q1)" and an unsaved one gives "Report Template(Report Not
    ''' Saved)".
    ''' </summary>
    Public Sub SetDesignerFormCaption()
        Try
            Dim caption_str = MultiLang.Translate("Report Template(")
            If _reportDetails.rptSaved Then
                caption_str &= _reportDetails.rptName & MultiLang.Translate(")")
            Else
                caption_str &= MultiLang.Translate("Report Not Saved)")

            End If
            Me.Text = caption_str
        Catch ex As Exception

        End Try
    End Sub

    Protected Sub CurrentDesigner_LayoutChanged(ByVal sender As Object, ByVal e As GrapeCity.ActiveReports.Design.LayoutChangedArgs)
        If e.Type = GrapeCity.ActiveReports.Design.LayoutChangeType.[Default] Then
        End If
    End Sub

    Protected Sub CurrentDesigner_ToolboxItemChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Fixes the options column at 200 pixels wide and fills it with the tabbed groups, bringing
    ''' them in front of other controls in the same container. It then fills the from-data combo
    ''' boxes.
    ''' </summary>
    Private Sub InitTabControlOptionsRight()
        Try
            TabControlOptionsRight.Width = 200
            TabbedGroupsOptions.Dock = DockStyle.Fill
            TabbedGroupsOptions.BringToFront()
            initFromDataCombBoxes()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Chooses which of the five option panels to expand for the panels in panels_array. If _pc1
    ''' has not been built yet, it only builds the default layout and returns, ignoring
    ''' panels_array. Otherwise the currently expanded panel stays expanded if its name is in the
    ''' list; failing that, the first panel in array order with one of the five known names is
    ''' expanded. Nothing changes unless change_active is True and a panel was chosen.
    ''' </summary>
    Private Sub LoadOptionTabbedGroups(ByVal panels_array() As System.Windows.Forms.Panel, Optional ByVal change_active As Boolean = True)
        'pass in each panel needed to display and order as required.
        'Redraw options panels to a TabbedGroups control
        ' each panel control will have its own TabbedGroupLeaf
        ' and each  Tab leaf will have a control in its TabControls
        ' so add a Panel that will be added to the TabControls for every tab leaf.
        Dim select_found As Boolean
        Dim image_found As Boolean
        Dim header_found As Boolean
        Dim image_property_found As Boolean
        Dim text_found As Boolean

        Dim set_select_active As Boolean
        Dim set_image_active As Boolean
        Dim set_header_active As Boolean
        Dim set_image_property_active As Boolean
        Dim set_text_active As Boolean
        Dim panel_active_found As Boolean = False

        Try

            If _pc1 Is Nothing Then
                LoadOptionTabbedGroups()
                Return
            End If


            ' Select Case 100 finds the leaf whose Space is currently 100, which is the expanded
            ' one, and the first matching Case wins. Example: with _tgl2.Space = 100 and
            ' panels_array holding the header and text panels in that order, the image panel is
            ' not kept, so the loop below picks the header panel, giving _tgl3.Space = 100 and 0
            ' for the rest.
            Select Case 100
                Case CInt(_tgl1.Space)
                    If searchPanelList(panels_array, _pc1.Tag.ToString) Then
                        panel_active_found = True
                        set_select_active = True
                    End If

                Case CInt(_tgl2.Space)
                    If searchPanelList(panels_array, _pc2.Tag.ToString) Then
                        panel_active_found = True
                        set_image_active = True
                    End If

                Case CInt(_tgl3.Space)
                    If searchPanelList(panels_array, _pc3.Tag.ToString) Then
                        panel_active_found = True
                        set_header_active = True
                    End If

                Case CInt(_tgl4.Space)
                    If searchPanelList(panels_array, _pc4.Tag.ToString) Then
                        panel_active_found = True
                        set_image_property_active = True
                    End If
                Case CInt(_tgl5.Space)
                    If searchPanelList(panels_array, _pc5.Tag.ToString) Then
                        panel_active_found = True
                        set_text_active = True
                    End If
            End Select


            For Each pan1 As Panel In panels_array
                Select Case pan1.Name.ToString
                    Case PanelMOptionsSelectType.Name.ToString
                        select_found = True
                        If panel_active_found = False Then
                            panel_active_found = True
                            set_select_active = True
                        End If
                    Case PanelMOptionsPictureType.Name.ToString

                        image_found = True
                        If panel_active_found = False Then
                            panel_active_found = True
                            set_image_active = True
                        End If

                    Case PanelMOptionsHeader.Name.ToString


                        header_found = True
                        If panel_active_found = False Then
                            panel_active_found = True
                            set_header_active = True
                        End If

                    Case PanelMOptionsImageProperty.Name.ToString

                        image_property_found = True
                        If panel_active_found = False Then
                            panel_active_found = True
                            set_image_property_active = True
                        End If

                    Case PanelMOptionsTextBox.Name.ToString


                        text_found = True
                        If panel_active_found = False Then
                            panel_active_found = True
                            set_text_active = True
                        End If
                End Select

            Next

            ' Assigns all five leaves, so the chosen leaf gets Space 100 and an active title bar
            ' while every other leaf gets 0 and an inactive one.
            If change_active = True And panel_active_found = True Then

                _pc1.TitleBar.Active = set_select_active
                _pc2.TitleBar.Active = set_image_active
                _pc3.TitleBar.Active = set_header_active
                _pc4.TitleBar.Active = set_image_property_active
                _pc5.TitleBar.Active = set_text_active

                _tgl1.Space = CType(IIf(set_select_active, 100, 0), Decimal)
                _tgl2.Space = CType(IIf(set_image_active, 100, 0), Decimal)
                _tgl3.Space = CType(IIf(set_header_active, 100, 0), Decimal)
                _tgl4.Space = CType(IIf(set_image_property_active, 100, 0), Decimal)
                _tgl5.Space = CType(IIf(set_text_active, 100, 0), Decimal)

            End If
            ' Reposition lays the leaves out from their Space values; it runs even when
            ' change_active left them unchanged.
            TabbedGroupsOptions.RootSequence.Reposition()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Case-insensitive name lookup used to test whether the expanded panel's Tag is in the
    ''' requested list. It returns the default False when no name matches, when panels_array is
    ''' empty, or when an exception such as a null array is swallowed.
    ''' </summary>
    Private Function searchPanelList(ByVal panels_array() As System.Windows.Forms.Panel, ByVal panel_name As String) As Boolean
        'Search the panel_array for panel_name

        Try
            For Each pan1 As Panel In panels_array
                If pan1.Name.ToString.ToLower = panel_name.ToLower Then
                    Return True
                End If
            Next

        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Builds the options area once as a vertical root sequence of five leaves, reusing the
    ''' existing first leaf and adding four more, each holding one PanelControl in a single tab
    ''' page. Leaf order matches _pc1 to _pc5, which OnTitleClick3 relies on when it walks the
    ''' leaves. Each Tag holds its panel's name for searchPanelList. The select-type panel starts
    ''' expanded.
    ''' </summary>
    Private Sub LoadOptionTabbedGroups()
        'Redraw options panels to a TabbedGroups control
        ' each panel control will have its own TabbedGroupLeaf
        ' and each  Tab leaf will have a control in its TabControls
        ' so add a Panel that will be added to the TabControls for every tab leaf.
        Try
            TabbedGroupsOptions.RootDirection = LayoutDirection.Vertical
            _tgl1 = CType(TabbedGroupsOptions.RootSequence(0), TabGroupLeaf)

            _tgl2 = TabbedGroupsOptions.RootSequence.AddNewLeaf()
            _tgl3 = TabbedGroupsOptions.RootSequence.AddNewLeaf()
            _tgl4 = TabbedGroupsOptions.RootSequence.AddNewLeaf()
            _tgl5 = TabbedGroupsOptions.RootSequence.AddNewLeaf()


            _pc1 = New PanelControl(PanelMOptionsSelectType, MultiLang.Translate("Select"), MultiLang.Translate("Type"), String.Empty, ArrowButton.None, AddressOf OnTitleClick3)
            _pc2 = New PanelControl(PanelMOptionsPictureType, MultiLang.Translate("Edit"), MultiLang.Translate("Image"), String.Empty, ArrowButton.None, AddressOf OnTitleClick3)
            _pc3 = New PanelControl(PanelMOptionsHeader, MultiLang.Translate("Edit"), MultiLang.Translate("Header"), String.Empty, ArrowButton.None, AddressOf OnTitleClick3)
            _pc4 = New PanelControl(PanelMOptionsImageProperty, MultiLang.Translate("Edit"), MultiLang.Translate("Image Properties"), String.Empty, ArrowButton.None, AddressOf OnTitleClick3)
            _pc5 = New PanelControl(PanelMOptionsTextBox, MultiLang.Translate("Edit"), MultiLang.Translate("Comment"), String.Empty, ArrowButton.None, AddressOf OnTitleClick3)

            _pc1.Tag = PanelMOptionsSelectType.Name.ToString
            _pc2.Tag = PanelMOptionsPictureType.Name.ToString
            _pc3.Tag = PanelMOptionsHeader.Name.ToString
            _pc4.Tag = PanelMOptionsImageProperty.Name.ToString
            _pc5.Tag = PanelMOptionsTextBox.Name.ToString

            _tgl1.TabPages.Add(New TabPage(String.Empty, _pc1))
            _tgl2.TabPages.Add(New TabPage(String.Empty, _pc2))
            _tgl3.TabPages.Add(New TabPage(String.Empty, _pc3))
            _tgl4.TabPages.Add(New TabPage(String.Empty, _pc4))
            _tgl5.TabPages.Add(New TabPage(String.Empty, _pc5))


            ' Giving the first leaf Space 100 and the others 0 hands all the shared space to the
            ' first leaf.
            _tgl1.Space = 100
            _tgl2.Space = 0
            _tgl3.Space = 0
            _tgl4.Space = 0
            _tgl5.Space = 0

            ' The minimum size keeps a leaf with Space 0 no smaller than its panel control
            ' requires.
            _tgl1.MinimumSize = _pc1.MinimumRequiredSize
            _tgl2.MinimumSize = _pc2.MinimumRequiredSize
            _tgl3.MinimumSize = _pc3.MinimumRequiredSize
            _tgl4.MinimumSize = _pc4.MinimumRequiredSize
            _tgl5.MinimumSize = _pc5.MinimumRequiredSize

            ' Locked resize bars stop the user from dragging the borders between leaves, so
            ' expansion changes only through Space.
            _tgl1.ResizeBarLock = True
            _tgl2.ResizeBarLock = True
            _tgl3.ResizeBarLock = True
            _tgl4.ResizeBarLock = True
            _tgl5.ResizeBarLock = True


            TabbedGroupsOptions.ResizeBarVector = 0

            _pc1.TitleBar.ActAsButton = ActAsButton.JustArrow
            _pc2.TitleBar.ActAsButton = ActAsButton.JustArrow
            _pc3.TitleBar.ActAsButton = ActAsButton.JustArrow
            _pc4.TitleBar.ActAsButton = ActAsButton.JustArrow
            _pc5.TitleBar.ActAsButton = ActAsButton.JustArrow

            _pc1.TitleBar.Active = True
            _pc2.TitleBar.Active = False
            _pc3.TitleBar.Active = False
            _pc4.TitleBar.Active = False
            _pc5.TitleBar.Active = False

            TabbedGroupsOptions.RootSequence.Reposition()


        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Handles title-bar clicks: the first pass counts leaves until it reaches the one whose panel
    ''' owns the clicked title bar. The second pass expands that leaf (Space 100, active) and
    ''' collapses all others. Example: clicking the header panel's title gives index 2, so the third
    ''' leaf expands. Each leaf must hold a PanelControl in TabPages(0), as LoadOptionTabbedGroups
    ''' builds it.
    ''' </summary>
    Private Sub OnTitleClick3(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedTitleBar As TitleBar = CType(sender, TitleBar)

        ' Find which panel was selected
        Dim index As Integer = 0

        Dim leaf As TabGroupLeaf = TabbedGroupsOptions.FirstLeaf()

        While (Not leaf Is Nothing)
            Dim pc As PanelControl = CType((CType(leaf.TabPages(0), TabPage)).Control, PanelControl)

            If pc.TitleBar Is selectedTitleBar Then Exit While

            leaf = TabbedGroupsOptions.NextLeaf(leaf)
            index += 1
        End While

        ' Process each panel in turn
        Dim processIndex As Integer = 0
        leaf = TabbedGroupsOptions.FirstLeaf()
        While (Not leaf Is Nothing)
            Dim pc As PanelControl = CType((CType(leaf.TabPages(0), TabPage)).Control, PanelControl)

            Dim titleBar As TitleBar = pc.TitleBar
            If (index = processIndex) Then
                ' Show this panel by restoring it's original docking space
                titleBar.Active = True
                leaf.Space = 100
            Else
                titleBar.Active = False
                leaf.Space = 0
            End If

            leaf = TabbedGroupsOptions.NextLeaf(leaf)
            processIndex += 1
        End While
        TabbedGroupsOptions.RootSequence.Reposition()
    End Sub

    Private Sub OnTabCreated(ByVal tabbed_groups As TabbedGroups, ByVal tab_control As TabControl) Handles TabbedGroupsOptions.TabControlCreated
        'attempt to center the panels and take away the tab's never 
        'obtained desire results
        tab_control.IDEPixelBorder = False
        ' Render the TabControl without a border
        tab_control.ControlLeftOffset = -1
        tab_control.ControlRightOffset = -1
        tab_control.ControlTopOffset = -1
        tab_control.ControlBottomOffset = -1
    End Sub


    ''' <summary>
    ''' Sets Copy on every drag that enters the designer, whatever its data format; this handler
    ''' does not inspect the data.
    ''' </summary>
    Protected Sub CurrentDesigner_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        e.Effect = DragDropEffects.Copy

    End Sub

    ''' <summary>
    ''' Asks for a target file, warning before overwriting, and exports the designer's current
    ''' report document as PDF. RestoreDirectory puts the working directory back after the dialog.
    ''' Cancelling exports nothing, and export errors are shown in a message box.
    ''' </summary>
    Private Sub toPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim pSfd As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        pSfd.Filter = "PDF files (*.pdf)|*.pdf|All files (*.*)|*.*"
        pSfd.RestoreDirectory = True
        pSfd.OverwritePrompt = True
        Try
            If pSfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                exportPDF(CurrentDesigner.Report.Document, pSfd.FileName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same flow as toPDF_Click, writing the document as HTML.
    ''' </summary>
    Private Sub toHTML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim pSfd As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        pSfd.Filter = "HTML files (*.html;*.htm)|*.html;*.htm|All files (*.*)|*.*"
        pSfd.RestoreDirectory = True
        pSfd.OverwritePrompt = True
        Try
            If pSfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                exportHTML(CurrentDesigner.Report.Document, pSfd.FileName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shared, so a section document can be exported without a form instance; exceptions from the
    ''' exporter reach the caller.
    ''' </summary>
    Public Shared Sub exportHTML(ByRef section_document As GrapeCity.ActiveReports.Document.SectionDocument, ByVal file_name As String)
        Dim pHe As GrapeCity.ActiveReports.Export.Html.Section.HtmlExport = New GrapeCity.ActiveReports.Export.Html.Section.HtmlExport
        pHe.Export(section_document, file_name)

    End Sub
    ''' <summary>
    ''' Shared like exportHTML; exceptions from the PDF exporter reach the caller.
    ''' </summary>
    Public Shared Sub exportPDF(ByRef section_document As GrapeCity.ActiveReports.Document.SectionDocument, ByVal file_name As String)
        Dim peEx As GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport = New GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport
        peEx.Export(section_document, file_name)

    End Sub

    ''' <summary>
    ''' Finds the report control at the screen point. Only if it is exactly a Picture does this
    ''' attach a new Chart bound to key_object as its Tag and render the chart image at the
    ''' control's pixel size. It returns False and leaves _lastSelectedARCKeyObject unchanged when
    ''' nothing or another control type is there.
    ''' </summary>
    Public Function dropChart(ByVal screen_pt As Point, ByVal key_object As methodInterfaceObjects.BelmemexRefType) As Boolean

        Dim shape_obj As GrapeCity.ActiveReports.SectionReportModel.Picture = TryCast(CurrentDesigner.controlAt(screen_pt), GrapeCity.ActiveReports.SectionReportModel.Picture)

        If shape_obj Is Nothing Then Return False

        ' Comparing the full type name rejects subclasses of Picture, which TryCast alone would
        ' accept.
        If shape_obj.GetType.ToString.ToLower <> "GrapeCity.ActiveReports.SectionReportModel.picture".ToLower Then
            Return False
        End If


        Dim selectedChart1 As Chart
        selectedChart1 = New Chart()
        selectedChart1.keyObject = key_object

        ' The key object is recorded as the last selected one only after the target passes both
        ' checks.
        _lastSelectedARCKeyObject = key_object

        shape_obj.Tag = selectedChart1
        shape_obj.Image = selectedChart1.GetImage(CurrentDesigner.pixelSize(shape_obj))
        Return True

    End Function


    ''' <summary>
    ''' Resolves ref_str to an image by looking up a component through _uiRef, asking it for its
    ''' draggable item, and converting the item according to its runtime type name. It returns
    ''' Nothing when no component or item is found or the type is not one of the three handled.
    ''' </summary>
    Protected Function getExternalBitmap(ByVal ref_str As String) As Bitmap
        ' A count of 1 makes Split return ref_str unchanged as its only element, so pa.Length is 1
        ' for any non-null string and the component name is the whole string.
        Dim pa() As String = ref_str.Split(New Char() {CChar(":")}, 1)

        Dim ref_objname As String
        Dim ref_obj As Object = Nothing
        Dim item As Object = Nothing
        Dim pb As Bitmap = Nothing

        If pa.Length = 1 Then
            ref_objname = CStr(pa(0))

            ref_obj = _uiRef.getcomponentref(ref_objname)

            If ref_obj Is Nothing Then Return pb

            item = ref_obj.getDraggableItem(ref_str)

            If item Is Nothing Then Return pb

            ' The lower-cased full type name selects the conversion: chart objects render their
            ' own image, spreads go through Spreads.getImage, and bitmaps are returned as they
            ' are.
            Select Case item.GetType.ToString.ToLower
                Case "c1.win.c1chart.c1chart"
                    pb = CType(item.GetImage(), Bitmap)
                Case "farpoint.win.spread.fpSpread".ToLower
                    Dim pspread As FarPoint.Win.Spread.FpSpread = CType(item, FarPoint.Win.Spread.FpSpread)
                    pb = Spreads.getImage(pspread)
                Case "system.drawing.bitmap"
                    pb = CType(item, Bitmap)
                Case Else
                    'Unknown type of charting object
            End Select
        End If
        Return pb

    End Function

    ''' <summary>
    ''' Appends CurrentDesigner to DesignerCollection, using slot 0 when it is empty and otherwise
    ''' growing the array by one while keeping its contents. Example: with one designer at index 0,
    ''' the array becomes 0 To 1 and the new designer goes to index 1. If the array itself is
    ''' Nothing, the lookup throws, the exception is swallowed, and nothing is added.
    ''' </summary>
    Private Sub addCurrentDesignerToCollection()
        Try
            If DesignerCollection(0) Is Nothing Then
                'first one goes at index 0
                DesignerCollection(0) = CurrentDesigner
            Else
                ReDim Preserve DesignerCollection(0 To DesignerCollection.GetUpperBound(0) + 1)
                DesignerCollection(DesignerCollection.GetUpperBound(0)) = CurrentDesigner

            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
