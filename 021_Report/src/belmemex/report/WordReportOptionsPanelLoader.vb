' Builds the Word report options panel by reading whether the current UI selection is single or
' multiple, setting the radio buttons, and filling a list view with the Word templates whose asset
' type matches the selected asset. Templates come from a local folder (in stand-alone mode, or
' when the default-template button is checked) or from the Pdo network template list. _isLocal
' records which source filled the list, so each item's Tag is later read as a file path or as a
' template id. Panel buttons create reports from the selected templates through
' MicrosoftWordTemplateLoader, add templates by copying or uploading a .docx, and remove
' templates. Switching the source, or any copy or upload attempt, refreshes the list through
' LoadWordOptionsPanel, while removal drops list items directly.
Imports System.IO
Imports belmemex.util

Namespace belmemex.report
Public Class WordReportOptionsPanelLoader
    ''' <summary>
    ''' True when the list holds local file paths in Tag, False when it holds network template ids;
    ''' report creation and removal both depend on it matching the current list.
    ''' </summary>
    Private _isLocal As Boolean
    Private _refObjects As ReferenceObjects
    ''' <summary>
    ''' Stays True until the first setRadioButtonsDisplay call, so the radio-button handlers ignore
    ''' the CheckedChanged events raised while defaults are applied.
    ''' </summary>
    Private _initialLoad As Boolean = True
    ''' <summary>
    ''' Implicit values 0 and 1, compared against the integer UI selection mode.
    ''' </summary>
    Private Enum selectType
        singleSelect
        multiSelect
    End Enum

    Public Sub New(ref_objects As ReferenceObjects)
        InitializeComponent()
        _refObjects = ref_objects
    End Sub

    Public Function LoadWordOptionsPanel() As Panel
        Dim selection_type = GetSelectionType()
        setRadioButtonsDisplay(selection_type)
        LoadActiveSelectedListviewTemplates(selection_type)
        Return Me.wordTemplateDisplayerPanel
    End Function

    Private Sub setRadioButtonsDisplay(selection_type As Integer)
        'Set Default
        If _initialLoad Then
            ' Checked is set before the flag is cleared, so the CheckedChanged event this raises
            ' sees _initialLoad still True and does not start a nested reload.
            Me.userDefinedRB.Checked = True
            _initialLoad = False
        End If

        Select Case selection_type
            ' Test-date selection is offered only for a single asset. A mode matching neither case
            ' leaves the button as it is.
            Case selectType.singleSelect
                Me.selectTestDateRB.Enabled = True
            Case selectType.multiSelect
                Me.selectTestDateRB.Enabled = False
        End Select
    End Sub

    Private Function GetSelectionType() As Integer
        Return _refObjects.UI.activeselection.uiselectionmode
    End Function

    Public Sub LoadActiveSelectedListviewTemplates(selection_type As Integer)
        Dim do_all_assets_have_same_asset_type As Boolean
        Dim asset_type_code As Integer = 0
        Try
            ' A selection mode other than 0 or 1 loads nothing and leaves the list and label
            ' unchanged.
            Select Case selection_type
                Case selectType.singleSelect
                    Me.assetTypeLB.Text = _refObjects.UI.activeselection.asset.belmemex_as_type_name
                    LoadTemplatePathsIntoListView(_refObjects.UI.activeselection.asset.belmemex_as_type_id)
                Case selectType.multiSelect
                    ' asset_type_code is passed by reference and receives the first row's type id.
                    ' The list that follows is still filled using the active asset's type.
                    do_all_assets_have_same_asset_type = doAllAssetsHavSameAssetType(_refObjects.UI.activeselection.uimultiselectiondataset, asset_type_code)

                    If do_all_assets_have_same_asset_type Then
                        Me.assetTypeLB.Text = _refObjects.UI.activeselection.asset.belmemex_as_type_name
                        LoadTemplatePathsIntoListView(_refObjects.UI.activeselection.asset.belmemex_as_type_id)
                    Else
                        MessageBox.Show(MultiLang.Translate("Place select Assets of the same type"))
                    End If
            End Select
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub loadNetworkTemplatesToListView(asset_type As Integer)
        Dim pdoDataSet As New DataSet
        Try
            pdoDataSet = _refObjects.Pdo.getMSRptTemplatelist()
            Me.activeTestTypeLV.Clear()
            Me.activeTestTypeLV.FullRowSelect = True
            Me.activeTestTypeLV.View = View.Details
            ' The one column fills the client width minus a vertical scroll bar, e.g. 400 − 17 =
            ' 383 pixels, so no horizontal scrolling appears when the list grows.
            Me.activeTestTypeLV.Columns.Add("File Name", Me.activeTestTypeLV.ClientSize.Width - SystemInformation.VerticalScrollBarWidth)

            For Each dataRow As DataRow In pdoDataSet.Tables(0).Rows
                ' Every network template is fetched, and only rows whose type id equals the
                ' requested asset type become items.
                If asset_type = Convert.ToInt32(dataRow("belmemex_as_type_id")) Then
                    Dim lvi As New ListViewItem(dataRow("file_name").ToString)
                    lvi.SubItems.Add("AC Motor")
                    ' The Tag holds the network template id, which createReportBT_Click and
                    ' removeTemplate pass back to the loaders.
                    lvi.Tag = dataRow("ms_template_id").ToString
                    Me.activeTestTypeLV.Items.Add(lvi)
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub loadLocalTemplatesToListView(asset_type As Integer)
        Dim template_path As String = getTemplateLoadPath()
        Dim diTop As New System.IO.DirectoryInfo(template_path)
        Dim fiArr As FileInfo() = diTop.GetFiles()
        Dim fri As FileInfo
        Dim i As Integer = 1


        Me.activeTestTypeLV.Clear()
        Me.activeTestTypeLV.FullRowSelect = True
        Me.activeTestTypeLV.View = View.Details
        Me.activeTestTypeLV.Columns.Add("File Name", Me.activeTestTypeLV.ClientSize.Width - SystemInformation.VerticalScrollBarWidth)

        For Each fri In fiArr
            Try
                Dim msWordTemplate As New MicrosoftWordTemplate
                Dim s_asset_type As String

                ' Each file in the folder is opened to read its asset-type text. Subfolders are
                ' not searched.
                s_asset_type = msWordTemplate.getDocumentAssetType(fri.FullName)

                ' A template whose asset type is not a number is skipped. Other errors are shown and
                ' rethrown, so they stop the whole list from loading.
                Dim parsed_asset_type As Integer
                If Integer.TryParse(s_asset_type, parsed_asset_type) AndAlso asset_type = parsed_asset_type Then
                    Dim lvi As New ListViewItem(fri.Name)
                    lvi.SubItems.Add("AC Motor")
                    ' The Tag holds the full path, used later for loading and deleting the file.
                    lvi.Tag = fri.FullName
                    ' i counts only matching files, so the 1st, 3rd, 5th... listed templates get a
                    ' gray background, whatever files were skipped between them.
                    If i Mod 2 <> 0 Then
                        lvi.BackColor = Color.LightGray
                    End If
                    Me.activeTestTypeLV.Items.Add(lvi)
                    i += 1
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "Loading template")
                ' Items added before the failing file stay in the list.
                Throw ex
            End Try
        Next
    End Sub

    Private Sub LoadTemplatePathsIntoListView(asset_type As Integer)
        ' Both the local and network loaders clear and rebuild the list, and _isLocal is set here
        ' so it always describes the list just built.
        If isStandAlone() Or Me.belmemexDefaultTemplateRB.Checked Then
            _isLocal = True
            loadLocalTemplatesToListView(asset_type)
        Else
            _isLocal = False
            loadNetworkTemplatesToListView(asset_type)
        End If
    End Sub

    Private Function getTemplateLoadPath() As String
        Try
            ' The default-template button selects the shipped folder, and anything else selects
            ' the user-defined folder. Both sit under the Report component's
            ' Templates\WordTemplates directory.
            If Me.belmemexDefaultTemplateRB.Checked Then
                Return getBelmeMexDefinedTemplatesPath()
            Else
                Return getUserDefinedTemplatesPath()
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error getting Template load path"), MultiLang.Translate("Template Path"))
            Return ""
        End Try

    End Function

    Private Function getUserDefinedTemplatesPath() As String
        Return Path.Combine(_refObjects.UI.getComponentAssemblyLocation("Report"), "Templates", "WordTemplates", "UserDefined")
    End Function

    Private Function getBelmeMexDefinedTemplatesPath() As String
        Return Path.Combine(_refObjects.UI.getComponentAssemblyLocation("Report"), "Templates", "WordTemplates", "BelmeMexDefined")
    End Function

    ''' <summary>
    ''' Compares every row of the "item" table with the first type id seen. For example, ids 3, 3, 5
    ''' return False with asset_type_code = 3. An empty table returns True and leaves the code
    ''' unchanged. Because an Integer equal to Nothing is 0, a row with id 0 does not fix the code:
    ''' for ids 0 then 4, the code becomes 4 and the result is True.
    ''' </summary>
    Private Function doAllAssetsHavSameAssetType(multi_select_dataset As DataSet, ByRef asset_type_code As Integer) As Boolean
        Dim return_value As Boolean = True

        For Each dRow As DataRow In multi_select_dataset.Tables("item").Rows

            If asset_type_code = Nothing Then
                asset_type_code = dRow("belmemex_as_type_id")
            End If

            If asset_type_code <> dRow("belmemex_as_type_id") Then
                return_value = False
            End If
        Next

        Return return_value
    End Function

    Private Sub createReportBT_Click(sender As Object, e As EventArgs) Handles createReportBT.Click
        Dim hasCancelled As Boolean = False

        Dim word_loader As New MicrosoftWordTemplateLoader(_refObjects)

        ' The date dialog is opened only when test-date mode is chosen and at least one template
        ' is selected.
        If Me.selectTestDateRB.Checked AndAlso Me.activeTestTypeLV.SelectedItems.Count > 0 Then
            hasCancelled = loadSelectedDatesForm(word_loader)
        End If

        If hasCancelled = False Then
            ' Every selected template is loaded with the same loader, so all of them share the
            ' date list set by loadSelectedDatesForm.
            For Each template_path In Me.activeTestTypeLV.SelectedItems
                word_loader.loadTemplateDrawings(template_path.tag, _isLocal)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the dialog is cancelled. On OK, it stores the chosen dates on the loader.
    ''' The date combo boxes are filled from the first selected template only.
    ''' </summary>
    Private Function loadSelectedDatesForm(ByRef word_loader_obj As MicrosoftWordTemplateLoader) As Boolean
        Dim return_value As Boolean = False
        Dim date_selector_form As New WordTemplateDateSelectorForm(_refObjects, _isLocal)
        Dim all_machine_test_list As New List(Of TestDateObject)

        date_selector_form.LoadAllTestDateComboBoxes(Me.activeTestTypeLV.SelectedItems(0).Tag)

        If date_selector_form.ShowDialog() = DialogResult.OK Then
            all_machine_test_list = date_selector_form.getListOfDates()
            word_loader_obj.dateList = all_machine_test_list
        Else
            return_value = True
        End If

        date_selector_form.Dispose()
        Return return_value
    End Function

    Private Sub belmemexDefaultTemplateRB_CheckedChanged(sender As Object, e As EventArgs) Handles belmemexDefaultTemplateRB.CheckedChanged
        ' Switching buttons raises CheckedChanged on both the old and the new button. Checking
        ' Checked ensures that only the newly checked one reloads.
        If Not _initialLoad And Me.belmemexDefaultTemplateRB.Checked Then
            _isLocal = True
            LoadWordOptionsPanel()
        End If
    End Sub

    Private Sub userDefinedRB_CheckedChanged(sender As Object, e As EventArgs) Handles userDefinedRB.CheckedChanged
        If Not _initialLoad And Me.userDefinedRB.Checked Then
            LoadWordOptionsPanel()
        End If
    End Sub

    Private Function isStandAlone() As Boolean
        Dim app_mode As Integer
        Dim is_stand_alone As Boolean = False

        app_mode = _refObjects.UI.getAppMode()

        ' App modes 1 and 2 count as stand-alone, and any other value uses the network templates.
        If app_mode = 1 Or app_mode = 2 Then
            is_stand_alone = True
        End If

        Return is_stand_alone
    End Function

    Private Sub loadTemplateBT_Click(sender As Object, e As EventArgs) Handles loadTemplateBT.Click
        ' Adding is only allowed while the user-defined source is shown, so the copy target is
        ' always the user-defined folder.
        If userDefinedRB.Checked Then
            Dim openDialog As New OpenFileDialog()
            Dim documentFilePath As String
            ' Set property values
            openDialog.Filter = "DOCX files (*.docx)|*.docx|All files (*.*)|*.*"

            'See if they hit ok
            If openDialog.ShowDialog() = DialogResult.OK Then
                Dim file_info As New FileInfo(openDialog.FileName)
                documentFilePath = openDialog.FileName
                Dim templateOutputPath As String = Path.Combine(getUserDefinedTemplatesPath(), Path.GetFileName(documentFilePath))

                ' In stand-alone mode the file is copied under its own name, and overwriting an
                ' existing copy needs a Yes from the user. Otherwise the file is uploaded to the
                ' network.
                If isStandAlone() Then
                    If File.Exists(templateOutputPath) Then
                        If MessageBox.Show(MultiLang.Translate("File Exists, Do you want to overwrite file?"), MultiLang.Translate("Overwrite"), MessageBoxButtons.YesNo) = vbYes Then
                            File.Copy(documentFilePath, templateOutputPath, True)
                            LoadWordOptionsPanel()
                        End If
                    Else
                        File.Copy(documentFilePath, templateOutputPath)
                        LoadWordOptionsPanel()
                    End If
                Else
                    saveWordTemplateToNetwork(file_info)
                    LoadWordOptionsPanel()
                End If
            End If
        Else
            MessageBox.Show(MultiLang.Translate("Select User Defined Templates radio button to load templates"), MultiLang.Translate("Template Loader"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub saveWordTemplateToNetwork(file_info As FileInfo)
        Dim dataset As New DataSet
        Dim result_set As New DataSet
        Dim dr As DataRow
        Dim binaryFile As Byte()
        Dim agent_uuid As String = ""
        Dim template_asset_type_code As String = ""
        Dim image_location_list As New List(Of MicrosoftWordImageObject)
        Dim word_template_obj As New MicrosoftWordTemplate

        Try
            ' Uniqueness is checked by file name against the network list before the document is
            ' read.
            If isNewNetworkTemplate(file_info.Name) Then
                template_asset_type_code = word_template_obj.getDocumentAssetType(file_info.FullName)

                ' An empty asset type means the document carried no readable type, so nothing is
                ' uploaded.
                If template_asset_type_code = "" Then
                    MessageBox.Show(MultiLang.Translate("Template type could not be read. Please check the document"))
                Else
                    agent_uuid = _refObjects.UI.activeselection.Agent.agent_uuid

                    ' The empty temp dataset supplies the table schema for the new row. The file
                    ' bytes go into image_data.
                    dataset = _refObjects.Pdo.getMSRptTemplateTemp()
                    binaryFile = General.filetoBinary(file_info.FullName)
                    dr = dataset.Tables(0).NewRow

                    dr("belmemex_agent_uuid") = agent_uuid
                    dr("belmemex_as_type_id") = template_asset_type_code
                    dr("file_name") = file_info.Name
                    dr("extension") = file_info.Extension
                    dr("image_data") = binaryFile
                    ' The creation time is stored as UTC in the sortable "s" pattern
                    ' yyyy-MM-ddTHH:mm:ss.
                    dr("gmt_created") = DateTime.Now.ToUniversalTime.ToString("s")
                    dr("name") = file_info.Name
                    dr("description") = "upload test"
                    dr("is_shared") = 1
                    dr("lc_ispending") = "0"
                    dr("rstat_type_code") = 1

                    dataset.Tables(0).Rows.Add(dr)
                    dataset.AcceptChanges()
                    _refObjects.Pdo.createMSRptTemplate(dataset, result_set)

                    MessageBox.Show(MultiLang.Translate("Template Loaded"))
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Template with file name already exists"))

                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Could not save template to network. Please close the file if it's opened with another program"), MultiLang.Translate("Save Error"))
            Debug.DisplayError(ex, "saveWordTemplateToNetwork")
        End Try
    End Sub

    Private Function isNewNetworkTemplate(file_name As String) As Boolean
        Dim pdoDataSet As New DataSet
        Dim row() As DataRow
        Try
            pdoDataSet = _refObjects.Pdo.getMSRptTemplatelist()
            ' Single quotes are doubled for the DataTable filter syntax, e.g. Motor's.docx becomes
            ' 'Motor''s.docx'. Any matching row means the name is already taken.
            row = pdoDataSet.Tables("q_belmemex_ms_tmp").Select("file_name = '" + file_name.Replace("'", "''") + "'")

            If row.Length > 0 Then
                Return False
            Else
                Return True
            End If
        Catch
            Throw
        End Try
    End Function

    Private Sub removeTemplateBT_Click(sender As Object, e As EventArgs) Handles removeTemplateBT.Click
        Try
            ' _isLocal is used rather than the app mode, so each Tag is read the same way the list
            ' was filled: as a path for local lists and as an id for network lists.
            Dim is_stand_alone As Boolean = _isLocal

            If Me.activeTestTypeLV.SelectedItems.Count > 0 Then
                For Each selected_item As ListViewItem In Me.activeTestTypeLV.SelectedItems
                    removeTemplate(is_stand_alone, selected_item)
                Next
                MessageBox.Show(MultiLang.Translate("Template Removed"))
            Else
                MessageBox.Show(MultiLang.Translate("Please select a template"))
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error removing template"))
        End Try
    End Sub

    Private Sub removeTemplate(is_stand_alone_mode As Boolean, list_view_item As ListViewItem)
        If is_stand_alone_mode Then
            ' A local item whose file no longer exists stays in the list.
            If File.Exists(list_view_item.Tag) Then
                File.Delete(list_view_item.Tag)
                Me.activeTestTypeLV.Items.Remove(list_view_item)
            End If
        Else
            ' The network template is removed by the id stored in Tag, then its item is taken out
            ' of the list.
            _refObjects.Pdo.removeMSRptTemplate(list_view_item.Tag)
            Me.activeTestTypeLV.Items.Remove(list_view_item)
        End If
    End Sub

End Class
End Namespace
