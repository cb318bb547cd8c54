Imports belmemex.util.General
Imports belmemex.util
Imports GrapeCity.ActiveReports.Design.Designers
Imports System.IO
Imports System.Xml
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel
Imports GrapeCity.ActiveReports.PageReportModel
Imports GrapeCity.ActiveReports.Document
Imports System.Threading
Imports Microsoft.VisualBasic.ControlChars

Namespace belmemex.report
Partial Public Class DesignerForm
	Inherits System.Windows.Forms.Form

#Region " Form Methods "

	Private Function doLoadTemplate(Optional add_new_page As Boolean = False) As Boolean
		Dim isLoaded As Boolean
		Try

			Me._currentSelection.UpdateCurrentSelectionType(Me._uiRef, Me._pdo)

			' Both preview actions only show the preview and never load a template into the design
			' tabs.
			If _reportDetails.rptActionTaken = clsReportDetails.rptActionType.PrintPreview_wNewData Or _reportDetails.rptActionTaken = clsReportDetails.rptActionType.PrintPreview Then

				Me._printPreviewOnly = True
				Me.Print_Preview()

			ElseIf _reportDetails.rptActionTaken = clsReportDetails.rptActionType.PrintOnly_wNewData Or _reportDetails.rptActionTaken = clsReportDetails.rptActionType.PrintOnly Then

				'print directly to printer
				Try
					'start a new thread to run Print_SendToPrinter
					_printThread = New Thread(AddressOf Me.Print_SendToPrinter)

					' Assign the thread a name 
					_printThread.Name = "PrintThread"

					' Set the thread's apartment state.
					_printThread.SetApartmentState(ApartmentState.STA)

					' start the thread
					_printThread.Start()

				Catch ex As Exception
					_printThread.Abort()
					' If the print thread cannot start, the selection form's buttons are restored
					' so the user can print, preview, refresh or close again.
					_formReportSelection.ButtonCancel.Visible = False
					_formReportSelection.ButtonClose.Visible = True
					_formReportSelection.ButtonPrintOnly.Visible = True
					_formReportSelection.ButtonPreview.Visible = True
					_formReportSelection.ButtonRefresh.Visible = True

				End Try


			Else

				Select Case Me._reportDetails.selectedTemplateType
					' SystemTemplates means a new report, so the blank template is loaded rather
					' than a saved one.
					Case clsReportDetails.TemplateTypes.SystemTemplates
						loadBlankTemplate(add_new_page)


					Case clsReportDetails.TemplateTypes.UserDefinedTemplates, clsReportDetails.TemplateTypes.SystemDefaultTemplates
						' A batch that is not for a single motor loads the template with no asset
						' data. A single motor passes its site and UUID. If neither flag is set,
						' nothing is loaded.
						If (_reportDetails.isBatch And Not _reportDetails.isSingleMotor) Then
							LoadTemplate(_templateLoadPath & _reportDetails.rptFileName)
						Else

							If Me._reportDetails.isSingleMotor Then
								LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _reportDetails.asset_org_site, _reportDetails.asset_UUID)
							End If

						End If
				End Select

			End If
			isLoaded = True
			Return True
		Catch ex As Exception
		Finally
			doLoadTemplate = isLoaded
		End Try
	End Function


#End Region

#Region " dsTemplateDef "
	''' <summary>
	''' TemplateDef.xml contents: a list of user defined templates for each plant asset type, 
	'''   a list of system offered templates, for each plant asset type
	'''   a list of default template per plant asset type: individual setting for each BELMEMEX_USER
	''' </summary>
	''' <remarks></remarks>
	Public Function getDefaultTemplateNameFromUDT(asset_type As String, Optional ByRef template_id As String = "") As String
		Dim fName As String
		Dim rows() As DataRow

		If isValidDatatable(_templateDefDS, "UserDefinedTemplates") Then

			'e.g.	"UserDefinedTemplates"
			'		<row belmemex_user="BELMEMEX4" asset_type="All OLTC Motors">
			'			<name>OLTC_System</name>
			'			<filename>OLTC System.rpx</filename>
			'			<default>1</default>
			'		</row>

			rows = _templateDefDS.Tables.Item("UserDefinedTemplates").Select("asset_type = '" & Replace(asset_type, "'", "''") & "' and default = '1'")

			'true if file name was found   - if multiple defaults found - use first found
			If rows.Length > 0 Then
				' template_id is passed ByRef and is overwritten with the template name.
				template_id = CStr(rows(0)("name"))	' return this to calling function
				' User templates are found under the save path; system templates are found under
				' the load path.
				Return _templateSavePath & rows(0)("filename")	'returns full path
			Else
				' An empty string means no default exists for this asset type, and callers test
				' for it with Length.
				Return ""	'false = no file found
			End If
		Else
			Return ""	'false = no datatable
		End If


	End Function

	''' <summary>
	''' TemplateDef.xml contents: a list of user defined templates for each plant asset type,
	'''   a list of system offered templates, for each plant asset type
	'''   a list of default template per plant asset type: individual setting for each BELMEMEX_USER
	''' </summary>
	''' <remarks></remarks>
	Public Function getDefaultTemplateNameFromST(Optional ByRef template_id As String = "") As String
		Dim fName As String
		Dim rows() As DataRow

		If isValidDatatable(_templateDefDS, "SystemTemplates") Then	'e.g.	<row assettype="Switchgear" filename="Switch Gear System.rpx" belmemex_user="Unknown" default="1"/>

			' This lookup matches on ID, not asset type. template_id goes in as an ID and comes
			' back as the template name.
			rows = _templateDefDS.Tables.Item("SystemTemplates").Select("ID='" & Replace(template_id, "'", "''") & "'")

			'true if file name was found   - if multiple defaults found - use first found
			If rows.Length > 0 Then
				template_id = CStr(rows(0)("name"))	' return this to calling function
				' The path is built from _templateLoadPath, so the caller must set that path
				' before calling.
				Return _templateLoadPath & rows(0)("filename")	'returns full path
			Else
				Return ""	'false = no file found
			End If
		Else
			Return ""	'false = no datatable
		End If


	End Function

	''' <summary>
	''' TemplateDef.xml contents: a list of user defined templates for each plant asset type,
	'''   a list of system offered templates, for each plant asset type
	'''   a list of default template per plant asset type: individual setting for each BELMEMEX_USER
	''' </summary>
	''' <remarks></remarks>
	Public Function getDefaultTemplateNameFromSDT(asset_type As String, Optional ByRef template_id As String = "") As String
		Dim fName As String
		Dim rows() As DataRow

		If isValidDatatable(_templateDefDS, "SystemDefaultTemplates") Then	'e.g  "SystemDefaultTemplates"
			'e.g.	<row asset_type="Switchgear" filename="Switch Gear System.rpx" belmemex_user="Unknown" default="1"/>

			rows = _templateDefDS.Tables.Item("SystemDefaultTemplates").Select("asset_type = '" & Replace(asset_type, "'", "''") & "' and default = '1'")

			'true if file name was found   - if multiple defaults found - use first found
			If rows.Length > 0 Then
				template_id = CStr(rows(0)("name"))	' return this to calling function
				Return _templateLoadPath & rows(0)("filename")	'returns full path
			Else
				Return ""	'false = no file found
			End If
		Else
			Return ""	'false = no datatable
		End If


	End Function


	Public Function loadDefaultTemplate(asset_type As String, Optional ByRef asset_org_site As String = "", Optional ByRef asset_UUID As String = "") As Boolean
		Dim fName As String
		Dim result As Boolean = True
		'1st try user defined default template
		fName = Me.getDefaultTemplateNameFromUDT(asset_type, Me._reportDetails.rptName)
		' The system default is tried only when no user default exists for the asset type.
		If fName.Length = 0 Then
			'2nd try system default template
			fName = Me.getDefaultTemplateNameFromSDT(asset_type, Me._reportDetails.rptName)
		End If

		If fName.Length > 0 Then
			LoadTemplate(fName, asset_org_site, asset_UUID)
		Else
			result = False	'no template file found
		End If

		Return result

	End Function

	'''<summary>
	''' Load blank template for new report.  Select blank template or default template for Asset Type if defined
	'''</summary>

	Public Function loadBlankTemplate(Optional add_new_page As Boolean = False) As Boolean
		Dim fName As String
		Dim result As Boolean = True

		Try
			'1st try System Template
			_templateLoadPath = _templatePath_System
			fName = Me.getDefaultTemplateNameFromST(Me._reportDetails.TemplateID)

			If fName.Length > 0 Then
				LoadTemplate(fName, , , add_new_page)
			Else

				result = False	'no template file found
			End If

			Return result

		Catch ex As Exception
			' A missing or unreadable file lands here, because LoadTemplate opens its stream
			' before its own Try.
			Return False
		End Try

	End Function

	''' <summary>
	''' Load template data
	''' 1. Open template *.rpx file in xml format
	''' 2. Load template values (to UIReference) 
	''' </summary>
	''' <param name="file_name">full path and file name</param>
	''' <remarks></remarks>
	Private Sub LoadTemplate(ByVal file_name As String, Optional asset_org_site As String = "", Optional asset_UUID As String = "", Optional add_new_page As Boolean = False, Optional ByRef form_print_status As formPrintstatus = Nothing)

		' This is opened outside the Try, so a missing file throws to the caller instead of
		' showing the message box below. The Finally still closes it on every other path.
		Dim xmlFile As FileStream = New FileStream(file_name, FileMode.Open, FileAccess.Read)
		Dim xmlDoc As XmlDocument
		Dim noErr As Boolean

		Try
			Windows.Forms.Cursor.Current = Cursors.AppStarting
			' With add_new_page the existing pages are kept and the template's pages are appended
			' after them.
			If Not add_new_page Then
				ClearAndResetCollection()
			End If
			' The first page of the template goes into this tab. The loop adds a tab only for each
			' later page.
			AddNewDesignPage()	'resets _isFirstPageOfLoad to false

			xmlDoc = CurrentDesigner.TemplateFromFile_OpenToXMLDoc(xmlFile, False)
			If Not (form_print_status Is Nothing) Then
				' The progress total is the page count. The loop below steps the progress twice
				' for each page, once before and once after the load.
				form_print_status.setPageCount = xmlDoc.GetElementsByTagName("Page").Count
			End If


			'======================================================================================== A. Start with template - add asset specific info to template
			Dim pageNumber As Int16 = -1

			' pageNumber is zero-based: the first page is 0 and it uses the tab created above.
			For Each n As XmlNode In xmlDoc.GetElementsByTagName("Page")
				If Not form_print_status Is Nothing Then form_print_status.incrementByOne = True

				If pageNumber > -1 Then
					AddNewDesignPage() 'all tabs after first tab get a new design page
				End If

				pageNumber += 1

				'sets uiData pictures and users
				CurrentDesigner.Load_dsAssetList()

				' load template page to current designer
				noErr = CurrentDesigner.TemplateFromFile_LoadMain(xmlDoc, pageNumber, asset_org_site, asset_UUID, False, _currentSelection, _reportDetails, "")
				' noErr is overwritten on each pass, so after the loop it holds only the last
				' page's result.
				CurrentDesigner.forminitialize()

				If Not form_print_status Is Nothing Then form_print_status.incrementByOne = True

			Next	'page

			' Numbering runs after all pages exist, so the "of" total is correct.
			setPageNumbers()

			If Not noErr Then
				MessageBox.Show(MultiLang.Translate("Error loading ") & file_name)
			End If

			If add_new_page Then
				HeaderSync_ItemChanged("", True)
				' After appending, the last tab is selected so the user sees the added page.
				TabControlDesignerPages.SelectedIndex = TabControlDesignerPages.TabPages.Count - 1
			End If

		Catch ex As Exception
			MessageBox.Show(MultiLang.Translate("Error loading ") & file_name & ": " & ex.Message)
		Finally

			Windows.Forms.Cursor.Current = Cursors.Default

			If Not xmlFile Is Nothing Then
				xmlFile.Close()
			End If

		End Try

	End Sub

	Private Sub setPageNumbers()
		Dim ii As Int16
		Dim showPageNumber As Boolean

		Try

			' An upper bound above 0 means two or more pages. A single page hides its page number.
			If DesignerCollection.GetUpperBound(0) > 0 Then
				showPageNumber = True
			End If

			ii = 1
			For Each cd As belmemexDesigner In DesignerCollection
				Dim rtb As RichTextBox = cd.Report.Sections(Document.Section.SectionType.PageFooter).Controls("RichTextBox_PageNumber")

				' For three pages, the second page reads "Page 2 of 3".
				rtb.Clear()
				rtb.Text = MultiLang.Translate("Page ") & ii & MultiLang.Translate(" of ") & DesignerCollection.Length
				rtb.Visible = showPageNumber
				cd.Selection.Clear()
				ii += 1
			Next
		Catch ex As Exception

		End Try

	End Sub
	''' <summary>
	''' read data from file
	''' OUTPUT:
	''' load values to _templateDefDS
	''' </summary>
	''' <remarks></remarks>
	Public Function dsTemplateDef_ReadFrom() As Boolean

		Try

			'========================================================================================07/30/2013 A. read data from file 
			_templateDefDS = New DataSet
			_templateDefDS.ReadXml(_templateDefPath & "TemplateDef.xml")

			Return True

		Catch ex As Exception
			' Read errors are rethrown, so callers must handle a missing or invalid
			' TemplateDef.xml.
			Throw ex

		End Try

	End Function

	Public Function dsTemplateDef_WriteTo() As Boolean

		Try

			'========================================================================================08/19/2013 A. overwrites existing xml file 
			_templateDefDS.WriteXml(_templateDefPath & "TemplateDef.xml", XmlWriteMode.WriteSchema)

			Return True

		Catch ex As Exception
			Return False

		End Try

	End Function

	Public Sub mnuPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Me.CurrentDesigner.MIPaste_Click(sender, e)
	End Sub
#End Region

#Region " TabPage "

	Private Sub AddNewDesignPage()
		'1. create a new tab page and add to tab controls
		'2. create a new design using the new tab page as the form
		Dim ctp As Crownwood.DotNetMagic.Controls.TabPage
		Dim newDesigner As belmemexDesigner
		Try

			' The first page of a load reuses the TabPage1 field, so that field always refers to
			' the first tab.
			If Me._isFirstPageOfLoad Then
				TabPage1 = New Crownwood.DotNetMagic.Controls.TabPage
				ctp = TabPage1
			Else
				ctp = New Crownwood.DotNetMagic.Controls.TabPage
			End If

			Me.TabControlDesignerPages.TabPages.Add(ctp)

			newDesigner = New belmemexDesigner
			newDesigner.LockControls = True
			newDesigner.ShowDataSourceIcon = False
			newDesigner.DrawGrid = False
			newDesigner.ReportTabsVisible = False
			newDesigner.setUIRef(Me._uiRef)
			newDesigner.setPDORef(Me._pdo)
			newDesigner.AssetLocation = _assemblyLocation

			ctp.Control = newDesigner
			ctp.Dock = DockStyle.Fill
			' The count is read after the Add, so the first tab is titled "Page 1".
			ctp.Title = MultiLang.TranslateFormat("Page {0}", Me.TabControlDesignerPages.TabPages.Count)

			newDesigner.dsTestTypes = Me._dsTestTypes

			Me.CurrentDesigner = newDesigner
			' Designers are appended in the same order as tabs. The selection handler relies on
			' tab index and collection index matching.
			Me.addCurrentDesignerToCollection()
			' Combo filling and handler setup run only once per load. The flag is cleared here, so
			' later pages skip them.
			If Me._isFirstPageOfLoad Then
				Me.fillClassName()
				Me.fillFonts()
				Me.fillFontSizes()
				Me.setuppAddHandlersForCurrentDesigner()
				Me._isFirstPageOfLoad = False
			End If

		Catch ex As Exception
		End Try

	End Sub

#End Region

#Region " Add New Labels "


	Private Sub TabControlDesignerPages_SelectionChanged(sender As Crownwood.DotNetMagic.Controls.TabControl, old_tab_page As Crownwood.DotNetMagic.Controls.TabPage, new_tab_page As Crownwood.DotNetMagic.Controls.TabPage)
		Try
			' While a page is being removed, tabs and the designer collection can be out of step,
			' so switching is skipped.
			If _isRemovingPage Then
				Exit Sub
			End If

			' The old designer's selection is cleared before CurrentDesigner moves to the new tab.
			Me.CurrentDesigner.ClearSelectedControl()
			Me.CurrentDesigner = Me.DesignerCollection(Me.TabControlDesignerPages.SelectedIndex)
		Catch ex As Exception
		End Try
	End Sub

#End Region

#Region "Form Functions"
	''' <summary>
	''' EditPanelTypes are:
	''' ""PanelEditImageWithText" 
	''' ""PanelEditImageNoText"
	''' ""PanelEditTextNoImage"
	''' ""PanelEditOptionsNothing"
	''' Will set AB Options on the right and set RadioButtons on the left while showing all components on the data entry panel.
	''' </summary>
	Private Sub LoadEditPanels(Optional ByVal edit_panel_types As editPanelTypes = editPanelTypes.PanelEditNothingSelected)

		Dim showImage As Boolean

		Try

			LoadComboBoxSelectType(edit_panel_types)


			PanelMOptionsImageProperty.Enabled = True
			PanelMOptionsHeader.Enabled = True
			PanelMOptionsPictureType.Enabled = True
			PanelMOptionsTextBox.Enabled = True
			PanelRichTextboxControls.Visible = True

			Dim f1 As Panel() = Nothing
			Dim f2 As Panel() = Nothing
			Dim f3 As Panel() = Nothing
			Dim f4 As Panel() = Nothing
			Dim f5 As Panel() = Nothing


			Select Case edit_panel_types
				Case editPanelTypes.PanelEditImageWithText
					f1 = {Me.PanelMOptionsSelectType, Me.PanelMOptionsImageProperty, Me.PanelMOptionsPictureType, Me.PanelMOptionsTextBox}
					Me.LoadOptionTabbedGroups(f1, True)

					PanelCommentHeight.Visible = True
					' The flag is raised while the height control is set from code rather than by
					' the user.
					_isLoadingRichTextBox = True
					' The text area may take at most half the shape. For a shape 2 high, the range
					' is 0.1 to 1.
					NumericUpDownTextAreaHeight.Maximum = CType((Me._selectedARCShape.Height / 2), Decimal)
					NumericUpDownTextAreaHeight.Minimum = CType(0.1, Decimal)
					' The value is clamped because a NumericUpDown throws if Value is set outside
					' Minimum and Maximum. For example, a text height of 1.4 in a shape 2 high
					' shows as 1.
					If Me._selectedARCRtf.Height < CType(NumericUpDownTextAreaHeight.Minimum, Single) Then
						NumericUpDownTextAreaHeight.Value = NumericUpDownTextAreaHeight.Minimum
					ElseIf Me._selectedARCRtf.Height > CType(NumericUpDownTextAreaHeight.Maximum, Single) Then
						NumericUpDownTextAreaHeight.Value = NumericUpDownTextAreaHeight.Maximum
					Else
						NumericUpDownTextAreaHeight.Value = CType(Me._selectedARCRtf.Height, Decimal)
					End If

					UpdatePictureModeForPanelEditPicture()
					showImage = True
					_isLoadingRichTextBox = False

				Case editPanelTypes.PanelEditImageNoText, editPanelTypes.PanelEditPictureOnly
					f2 = {Me.PanelMOptionsSelectType, Me.PanelMOptionsImageProperty, Me.PanelMOptionsPictureType}
					Me.LoadOptionTabbedGroups(f2, True)
					UpdatePictureModeForPanelEditPicture()
					showImage = True

				Case editPanelTypes.PanelEditTextNoImage, editPanelTypes.PanelEditTextBoxOnly
					' The tags are compared without regard to case. Text and message get the type
					' and text box panels, remarks get only the text box panel, and any other tag
					' gets the header panel.
					If _selectedARCShape.Tag.ToString.ToLower = TAG_TEXT.ToLower Or _selectedARCShape.Tag.ToString.ToLower = TAG_MESSAGE.ToLower Then
						f3 = {Me.PanelMOptionsSelectType, Me.PanelMOptionsTextBox}
						Me.LoadOptionTabbedGroups(f3, True)
					ElseIf _selectedARCShape.Tag.ToString.ToLower = TAG_REMARKS.ToLower Then
						f4 = {Me.PanelMOptionsTextBox}
						Me.LoadOptionTabbedGroups(f4, True)
					Else
						f5 = {Me.PanelMOptionsHeader}
						Me.LoadOptionTabbedGroups(f5, True)
					End If
					PanelCommentHeight.Visible = False

				Case editPanelTypes.PanelEditHeaderText
					f5 = {Me.PanelMOptionsHeader}
					Me.LoadOptionTabbedGroups(f5, True)
					LoadHeaderComboSelection()

				Case editPanelTypes.PanelEditNothing, editPanelTypes.PanelEditNothingSelected
					Dim f6 As Panel() = {Me.PanelMOptionsSelectType}
					Me.LoadOptionTabbedGroups(f6, True)

			End Select

			InitDataComboboxes(showImage)
			InitRichTextBoxCommentAndARC(False)

			' The stored _editPanelType decides this step, not the edit_panel_types argument.
			Select Case Me._editPanelType
				Case editPanelTypes.PanelEditTextNoImage, editPanelTypes.PanelEditImageNoText, editPanelTypes.PanelEditNothing, editPanelTypes.PanelEditImageWithText
					Me.initSelectedARCS()
			End Select

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Also prohibits selection of ARControl not currently selected for expanded options
	''' </summary>
	''' <remarks></remarks>
	Private Sub initSelectedARCS()
		Try
			' h is the combined height of text and picture, and t is the higher of their two tops.
			' Each layout below shares h and t between the two parts.
			Dim h As Single = Me._selectedARCRtf.Height + Me._selectedARCPicture.Height
			Dim t As Single = CType(IIf(Me._selectedARCRtf.Top < Me._selectedARCPicture.Top, Me._selectedARCRtf.Top, Me._selectedARCPicture.Top), Single)
			Select Case Me._editPanelType
				Case editPanelTypes.PanelEditImageWithText
					' The parts are re-split only when one is collapsed. For example, with h = 2
					' the text gets 0.5 at t and the picture gets 1.5 at t + 0.5.
					If Me._selectedARCPicture.Height = 0 Or Me._selectedARCRtf.Height = 0 Then
						Me._selectedARCRtf.Height = 0.5
						Me._selectedARCPicture.Height = h - 0.5
						Me._selectedARCRtf.Top = t
						Me._selectedARCPicture.Top = t + 0.5
					End If
				Case editPanelTypes.PanelEditImageNoText
					Me._selectedARCRtf.Height = 0
					Me._selectedARCPicture.Height = h
					Me._selectedARCRtf.Top = t
					Me._selectedARCPicture.Top = t
				Case editPanelTypes.PanelEditTextNoImage
					Me._selectedARCRtf.Height = h
					Me._selectedARCPicture.Height = 0
					Me._selectedARCRtf.Top = t
					Me._selectedARCPicture.Top = t

				Case editPanelTypes.PanelEditNothing
					Me._selectedARCRtf.Height = 0.5
					Me._selectedARCPicture.Height = h - 0.5
					Me._selectedARCRtf.Top = t
					Me._selectedARCPicture.Top = t + 0.5
			End Select

			' A message always fills the whole area as text, overriding the layout chosen above.
			If Me._selectedARCRtf.Tag = TAG_MESSAGE Then
				Me._selectedARCRtf.Visible = True
				Me._selectedARCPicture.Visible = False
				Me._selectedARCRtf.Height = h
				Me._selectedARCPicture.Height = 0
				Me._selectedARCRtf.Top = t
				Me._selectedARCPicture.Top = t
			End If


			Me.CurrentDesigner.Selection.Clear()
			' Re-selecting only the shape keeps its parts from being picked on their own.
			Me.CurrentDesigner.Selection.Select(Me._selectedARCShape)

		Catch ex As Exception
		End Try
	End Sub


	''' <summary>
	''' Set combobox display value and _selectedARC reference for edit panel field
	''' Edit Panels Field Choices:
	''' "PanelEditImageWithText", 
	''' ""PanelEditImageNoText"
	''' ""PanelEditTextNoImage"
	''' ""PanelEditTextBoxOnly"
	''' ""PanelEditNothing"
	''' </summary>
	''' <remarks></remarks>
	Private Sub LoadComboBoxSelectType(ByVal edit_panel_types As editPanelTypes)
		Dim s As String
		Try
			' The flag stays raised while the radio buttons are set from code. The Finally clears
			' it even on error.
			Me._isLoadingSelectedTypes = True
			Select Case edit_panel_types
				Case editPanelTypes.PanelEditImageWithText, editPanelTypes.PanelEditImageNoText, editPanelTypes.PanelEditTextNoImage, editPanelTypes.PanelEditNothing

					Me.LoadRadioButtonTypes(Me.RadioButtonType2, True, MultiLang.Translate("Data/Picture"), TAG_IMAGE_WITH_NOTE)
					Me.LoadRadioButtonTypes(Me.RadioButtonType3, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType4, True, MultiLang.Translate("Text Box"), TAG_TEXT)
					Me.LoadRadioButtonTypes(Me.RadioButtonType5, True, MultiLang.Translate("Last Diagnostic Message"), TAG_MESSAGE)

					Me.TabControlOptionsRight.Visible = True
					Me.LoadLogoMenu(True)

				Case editPanelTypes.PanelEditPictureOnly
					Me.LoadRadioButtonTypes(Me.RadioButtonType2, True, MultiLang.Translate("Picture Only"), TAG_IMAGE_NO_NOTE)
					Me.LoadRadioButtonTypes(Me.RadioButtonType3, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType4, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType5, False, "", "")

					Me.TabControlOptionsRight.Visible = True
					Me.LoadLogoMenu(False)

				Case editPanelTypes.PanelEditTextBoxOnly
					Me.LoadRadioButtonTypes(Me.RadioButtonType2, True, MultiLang.Translate("Text Box"), TAG_TEXT)
					Me.LoadRadioButtonTypes(Me.RadioButtonType3, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType4, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType5, False, "", "")

					Me.TabControlOptionsRight.Visible = True

				Case editPanelTypes.PanelEditHeaderText
					Me.LoadRadioButtonTypes(Me.RadioButtonType2, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType3, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType4, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType5, False, "", "")

					Me.TabControlOptionsRight.Visible = True
				Case editPanelTypes.PanelEditNothingSelected
					Me.LoadRadioButtonTypes(Me.RadioButtonType2, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType3, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType4, False, "", "")
					Me.LoadRadioButtonTypes(Me.RadioButtonType5, False, "", "")

					Me.TabControlOptionsRight.Visible = False
					Me.LoadLogoMenu(True)
			End Select

			If edit_panel_types <> editPanelTypes.PanelEditNothingSelected Then
				s = Me._selectedARCShape.Tag.ToString
				' Remarks map to the first radio button, and so does any tag that matches none of
				' the buttons.
				If s = Me.RadioButtonType2.Tag.ToString OrElse s = TAG_REMARKS Then
					Me.RadioButtonType2.Checked = True
					Me.LinkLabelInsertLastMessage.Visible = False
				ElseIf s = Me.RadioButtonType3.Tag.ToString Then
					Me.RadioButtonType3.Checked = True
					Me.LinkLabelInsertLastMessage.Visible = False
				ElseIf s = Me.RadioButtonType4.Tag.ToString Then
					Me.RadioButtonType4.Checked = True
					Me.LinkLabelInsertLastMessage.Visible = False
				ElseIf s = Me.RadioButtonType5.Tag.ToString Then
					Me.RadioButtonType5.Checked = True
					Me.LinkLabelInsertLastMessage.Visible = True
				Else
					Me.RadioButtonType2.Checked = True
					Me.LinkLabelInsertLastMessage.Visible = False
				End If
			End If


		Catch ex As Exception
		Finally
			Me._isLoadingSelectedTypes = False
		End Try

	End Sub

#End Region

End Class
End Namespace
