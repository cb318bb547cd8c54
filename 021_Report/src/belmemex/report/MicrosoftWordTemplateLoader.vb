' Generates Word reports from a template for either the one active asset or every asset in a
' multi-selection. The template is either a local file or bytes stored in the database and looked
' up by id. For each report, the template's text fields are filled with asset and test data. Its
' image placeholders get rendered images, or a default logo when the asset has no matching test or
' conversion fails. Both lists are then written into a copy at the chosen path. Start and finish
' events signal progress, and errors from either selection path end in loadTemplateDrawings, which
' shows one message box.
Imports System.IO
Imports Report.belmemex.report.FastColoredTextBoxNS
Imports belmemex
Imports belmemex.util

Namespace belmemex.report
Public Class MicrosoftWordTemplateLoader


  ''' <summary>
  ''' Values take VB's default numbering, 0 and 1, and are compared with the integer mode returned
  ''' by GetSelectionType.
  ''' </summary>
  Private Enum selectType
    singleSelect
    multiSelect
  End Enum

  ''' <summary>
  ''' Supplies the UI (active selection, component location) and the data object used for template
  ''' and test-event queries; every method below relies on it, so it must be set through the
  ''' constructor.
  ''' </summary>
  Public _refObjects As ReferenceObjects
  ''' <summary>
  ''' Read only for image placeholders: an entry whose id equals an image object's ID replaces that
  ''' image's event time. It stays empty unless callers fill it, and then isUserSelectedTestDates is
  ''' false for every image.
  ''' </summary>
  Public dateList As New List(Of TestDateObject)


  Sub New(ByVal ref_objects As ReferenceObjects)
    _refObjects = ref_objects
  End Sub

  Sub loadTemplateDrawings(ByVal file_name_or_id As String, ByVal is_local As Boolean)

    Dim saveWindow As New Windows.Forms.SaveFileDialog


    ' Both loaders raise the finish event and rethrow, so any failure ends here as a single
    ' translated error box and callers never see the exception.
    Try

      ' A mode value other than the two enum values matches neither case, and nothing is
      ' generated.
      Select Case GetSelectionType()
        Case selectType.singleSelect
          singleSelectTemplateLoader(file_name_or_id, is_local)
        Case selectType.multiSelect
          multiSelectTemplateLoader(file_name_or_id, is_local)
      End Select

    Catch ex As Exception
      MessageBox.Show(
              MultiLang.Translate("Error Creating Microsoft Word Template"), MultiLang.Translate("Error Creating Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try

  End Sub

  Private Sub multiSelectTemplateLoader(ByVal file_name_or_id As String, ByVal is_local As Boolean)
    Dim selection_dataset As New DataSet
    Dim folderDialog As New FolderBrowserDialog
    Dim asset As util.selection.Asset
    Try


      asset = _refObjects.UI.ActiveSelection.Asset

      folderDialog.ShowNewFolderButton = True

      ' Cancelling the folder dialog ends the method with no events raised and nothing written.
      If folderDialog.ShowDialog() = DialogResult.OK Then
        Call util.events.DataAccessEvents.RaiseDataRetrievalStarted(
              New util.events.DataAccessEvents.DataAccessEventArgs(MultiLang.Translate("Creating reports")))

        selection_dataset = _refObjects.UI.activeselection.uimultiselectiondataset
        ' Each row of the "item" table becomes one report. A failure partway stops the loop and
        ' leaves the earlier reports on disk.
        For Each row As DataRow In selection_dataset.Tables("item").Rows
          asset = fillAssetInfoFromDataRow(row)
          ' Paths differ by asset name and a time with one-second resolution. Two rows with the
          ' same name inside one second get a numbered path, so neither report is overwritten.
          Dim saveFilePath As String = buildSavePath(asset.name, folderDialog.SelectedPath)
          fillWordTemplateObjects(file_name_or_id, saveFilePath, asset, is_local)
        Next

        Call util.events.DataAccessEvents.RaiseDataRetrievalFinished(
        New util.events.DataAccessEvents.DataAccessEventArgs(MultiLang.Translate("Finished building report.")))

        ' Only one of the generated reports can be opened: the file dialog starts in the chosen
        ' folder and the picked file goes to Process.Start, which opens it in its associated
        ' application.
        If MessageBox.Show(
                MultiLang.Translate("View Reports Location?"), MultiLang.Translate("Report Saved"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
          Dim openSaveLocationDialog As New OpenFileDialog
          openSaveLocationDialog.InitialDirectory = folderDialog.SelectedPath
          openSaveLocationDialog.Filter = "Word Documents|*.docx"
          openSaveLocationDialog.Multiselect = False
          If openSaveLocationDialog.ShowDialog = DialogResult.OK Then
            System.Diagnostics.Process.Start(openSaveLocationDialog.FileName)
          End If
        End If
      End If


    Catch ex As Exception
      ' The finish event is raised here too so the progress started above is closed; the rethrow
      ' leaves the message to loadTemplateDrawings.
      Call util.events.DataAccessEvents.RaiseDataRetrievalFinished(
          New util.events.DataAccessEvents.DataAccessEventArgs(MultiLang.Translate("Error building graph.")))
      Throw

    End Try

  End Sub

  ''' <summary>
  ''' Names the file "&lt;asset name&gt; &lt;yyyyMMdd&gt;_&lt;hhmmss&gt;.docx" in the chosen folder,
  ''' where hh is the 12-hour clock hour.
  ''' </summary>
  Private Function buildSavePath(ByVal asset_name As String, ByVal selected_folder_path As String) As String
    Dim saveFilePath As String
    Dim fileName As String = $"{Now.ToString("yyyyMMdd")}_{Now.ToString("hhmmss")}"

    Try

      fileName = $"{Now.ToString("yyyyMMdd")}_{Now.ToString("hhmmss")}"
      saveFilePath = Path.Combine(selected_folder_path, $"{asset_name} {fileName}{".docx"}")
      Dim copyIndex As Integer = 1
      ' The counter starts at 1 but the first collision writes " (2)", so names go plain, (2), (3)
      ' until one is free. Only files already on disk are seen, so each report must be written
      ' before the next path is built.
      While File.Exists(saveFilePath)
        copyIndex += 1
        saveFilePath = Path.Combine(selected_folder_path, $"{asset_name} {fileName} ({copyIndex}){".docx"}")
      End While

    Catch ex As Exception
      Throw
    End Try

    Return saveFilePath

  End Function


  Private Sub singleSelectTemplateLoader(ByVal file_name_or_id As String, ByVal is_local As Boolean)
    Dim fileName As String = $"{Now.ToString("yyyyMMdd")}_{Now.ToString("hhmmss")}"
    Dim saveWindow As New SaveFileDialog


    Try
      Dim current_asset As util.selection.Asset

      current_asset = _refObjects.UI.ActiveSelection.Asset

      saveWindow.Filter = "Word Documents|*.docx"
      ' The suggested name has no extension; the dialog's .docx filter supplies it when the user
      ' accepts.
      saveWindow.FileName = $"{current_asset.name} {fileName}"

      ' Cancelling leaves nothing written and no events raised.
      If saveWindow.ShowDialog() = DialogResult.OK Then
        Call util.events.DataAccessEvents.RaiseDataRetrievalStarted(
          New util.events.DataAccessEvents.DataAccessEventArgs(MultiLang.Translate("Building report...")))

        fillWordTemplateObjects(file_name_or_id, saveWindow.FileName, current_asset, is_local)


        Call util.events.DataAccessEvents.RaiseDataRetrievalFinished(
        New util.events.DataAccessEvents.DataAccessEventArgs(MultiLang.Translate("Finished building report.")))

        If MessageBox.Show(
                MultiLang.Translate("View Report?"), MultiLang.Translate("Report Saved"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
          System.Diagnostics.Process.Start(saveWindow.FileName)
        End If
      End If


    Catch ex As Exception
      Call util.events.DataAccessEvents.RaiseDataRetrievalFinished(
          New util.events.DataAccessEvents.DataAccessEventArgs(MultiLang.Translate("Error building graph.")))
      Throw

    End Try

  End Sub

  ''' <summary>
  ''' Copies six columns of the row onto the asset object read from the active selection and returns
  ''' it. The column names must match the selection dataset; only asset_UUID goes through ToString,
  ''' the rest rely on implicit conversion.
  ''' </summary>
  Private Function fillAssetInfoFromDataRow(ByVal incoming_datarow As DataRow) As util.selection.Asset
    Dim incoming_asset As util.selection.Asset
    incoming_asset = _refObjects.UI.ActiveSelection.Asset

    incoming_asset.asset_org_site = incoming_datarow("asset_org_site")
    incoming_asset.asset_UUID = incoming_datarow("asset_UUID").ToString
    incoming_asset.as_db_id = incoming_datarow("as_db_id")
    incoming_asset.as_db_site = incoming_datarow("as_db_site")
    incoming_asset.as_type_code = incoming_datarow("as_type_code")
    incoming_asset.name = incoming_datarow("name")


    Return incoming_asset
  End Function

  ''' <summary>
  ''' Text objects are built first because the image step takes that list and writes gmt_event into
  ''' matching text boxes, so the list passed to insertMCEGoldReplacementObjects carries both. Local
  ''' templates go in by path, stored ones as bytes with an empty path.
  ''' </summary>
  Private Sub fillWordTemplateObjects(ByVal file_name_or_id As String, ByVal save_path As String, ByVal asset_info As util.selection.Asset, ByVal is_local As Boolean)

    Dim word_template As New MicrosoftWordTemplate
    Dim image_obj_list As New List(Of MicrosoftWordImageObject)
    Dim text_box_obj_list As New List(Of MicrosoftWordTextBoxObject)
    Dim wordByteArray As Byte()

    Try
      text_box_obj_list = fillWordTextObjects(file_name_or_id, asset_info, is_local)
      image_obj_list = fillWordImageObjects(file_name_or_id, asset_info, text_box_obj_list, is_local)

      If is_local = True Then
        word_template.insertMCEGoldReplacementObjects(text_box_obj_list, image_obj_list, save_path, file_name_or_id, Nothing)
      Else
        ' The stored template is read from the database here and again in the text and image
        ' steps, so one report reads it three times.
        wordByteArray = getMSDocByteArray(file_name_or_id)
        word_template.insertMCEGoldReplacementObjects(text_box_obj_list, image_obj_list, save_path, "", wordByteArray)
      End If
    Catch ex As Exception
      Debug.DisplayError(ex, "fillWordTemplateObjects in microsoftwordtemplateLoader")
      Throw ex

    End Try

  End Sub

  Private Function fillWordTextObjects(ByVal file_name_or_id As String, ByVal asset_info As util.selection.Asset, ByVal is_local As Boolean) As List(Of MicrosoftWordTextBoxObject)
    Dim word_template_text_obj_list As New List(Of MicrosoftWordTextBoxObject)

    Dim word_template As New MicrosoftWordTemplate
    Dim wordByteArray As Byte()

    Try

      If is_local Then
        word_template_text_obj_list = word_template.getMCEGoldTextFields(file_name_or_id, Nothing)
      Else
        wordByteArray = getMSDocByteArray(file_name_or_id)
        word_template_text_obj_list = word_template.getMCEGoldTextFields("", wordByteArray)
      End If
      Return insertDataIntoWordTempTextBoxObjListItems(word_template_text_obj_list, asset_info)


    Catch ex As Exception
      Debug.DisplayError(ex, "FillWordTextObjects() in microsoftwordtemplateloader")
      Throw ex

    End Try

  End Function

  ''' <summary>
  ''' Fills each text field in place and returns the same list; an empty list comes back untouched
  ''' without creating a loader.
  ''' </summary>
  Private Function insertDataIntoWordTempTextBoxObjListItems(ByVal word_temp_textbox_obj_list As List(Of MicrosoftWordTextBoxObject),
                                                            ByVal asset_info As util.selection.Asset) As List(Of MicrosoftWordTextBoxObject)
    Try
      If word_temp_textbox_obj_list.Count > 0 Then
        Dim temp_image_loader As New ReportImageLoader
        temp_image_loader.setRefObject(_refObjects)

        For i = 0 To word_temp_textbox_obj_list.Count - 1
          Dim isTested As Boolean = True
          Dim textToLoad As String = Nothing

          With word_temp_textbox_obj_list.Item(i)
            .asset_UUID = asset_info.asset_UUID
            .asset_org_site = asset_info.asset_org_site

            ' Only test-type fields are checked against recorded test events; every other field
            ' counts as tested and always gets fresh data.
            If .text_box_type = textFieldType.test Then
              isTested = isAssetTested(.asset_org_site, .asset_UUID, .test_type_id, .belmemex_as_sect_id)
            End If

            If isTested = True Then
              .as_db_site = asset_info.as_db_site
              .as_db_id = asset_info.as_db_id
              .as_type_code = asset_info.as_type_code

              ' textToLoad starts as Nothing, and new_text_value takes whatever it holds after the
              ' call; the database fields set just above identify the data to load.
              temp_image_loader.LoadTextBoxData(textToLoad, word_temp_textbox_obj_list.Item(i))
              .new_text_value = textToLoad
            Else
              ' For an untested asset the template's existing text is kept, so the field shows its
              ' placeholder rather than nothing.
              .new_text_value = .currrent_text_value
            End If
          End With

        Next

      End If

      Return word_temp_textbox_obj_list

    Catch ex As Exception
      Throw ex

    End Try
  End Function

  ''' <summary>
  ''' String ids from callers are converted to Integer at the call, so a non-numeric id throws. The
  ''' first row's image_data is taken as the whole document, so a query returning no rows throws.
  ''' </summary>
  Private Function getMSDocByteArray(ByVal template_id As Integer) As Byte()
    Dim _dataset As DataSet
    Dim wordByteArray As Byte()
    _dataset = _refObjects.Pdo.getMSRptTemplate(template_id)
    wordByteArray = CType(_dataset.Tables("q_belmemex_ms_tmp").Rows(0)("image_data"), Byte())
    Return wordByteArray
  End Function


  Private Function fillWordImageObjects(ByVal file_name_or_id As String, ByVal asset_info As util.selection.Asset,
                                        ByRef word_temp_textbox_obj_list As List(Of MicrosoftWordTextBoxObject), ByVal is_local As Boolean) As List(Of MicrosoftWordImageObject)
    Dim word_template_img_obj_list As New List(Of MicrosoftWordImageObject)
    Dim word_template As New MicrosoftWordTemplate

    Try

      word_template_img_obj_list = retrieveWordImageObjectList(file_name_or_id, is_local)

      If word_template_img_obj_list.Count > 0 Then

        Dim word_img_doc_tag_str As String = ""
        Dim report_img_loader As New ReportImageLoader
        report_img_loader.setRefObject(_refObjects)

        For i = 0 To word_template_img_obj_list.Count - 1
          Dim img_data As Image = Nothing
          Dim word_temp_img_obj As MicrosoftWordImageObject = word_template_img_obj_list.Item(i)
          Dim isTested As Boolean = True
          Dim belmemex_image_tag As BelmeMexWordImageTag
          ' The tag comes from the placeholder's own tag stamped with this asset's org site and
          ' UUID, so the test check and image query target the current asset.
          fillBelmemexWordImageTag(word_template_img_obj_list.Item(i), belmemex_image_tag, asset_info)

          isTested = isAssetTested(belmemex_image_tag.asset_org_site, belmemex_image_tag.asset_UUID, belmemex_image_tag.belmemex_as_test_type, belmemex_image_tag.belmemex_as_sect_id)

          ' For a tested placeholder the event time is overridden first when a user date applies,
          ' then the image is rendered; an untested one gets the default logo.
          If isTested = True Then
            If isUserSelectedTestDates(belmemex_image_tag) = True Then
              addUserSelectedTestDateToImageObj(word_template_img_obj_list.Item(i), belmemex_image_tag)
            End If

            ' A failure while rendering lies outside the inner Try, so it aborts the whole report
            ' through the outer catch.
            report_img_loader.LoadDataImageFromBelmeMexWordImageTag(img_data, belmemex_image_tag)

            ' Only text-box matching and byte conversion fall back to the default logo on error; a
            ' Nothing image is handled inside the conversion step itself.
            Try
              getMatchingTextBoxGmtEventForImageObject(word_temp_textbox_obj_list, word_temp_img_obj.wordDocTagStr, belmemex_image_tag)


              validateAndConvertImageTobyteArray(img_data, word_template_img_obj_list.Item(i))
            Catch ex As Exception
              loadDefaultImageIntoWordImageObj(word_template_img_obj_list.Item(i))
            End Try

          Else
            loadDefaultImageIntoWordImageObj(word_template_img_obj_list.Item(i))
          End If

        Next

      End If
      Return word_template_img_obj_list

    Catch ex As Exception
      Debug.DisplayError(ex, "fillWordImageObjects() in microsoftwordtemplateloader")
      Throw ex
    End Try

  End Function

  ''' <summary>
  ''' The tag is handed back through the ByRef parameter; the caller's variable is otherwise never
  ''' assigned.
  ''' </summary>
  Private Sub fillBelmemexWordImageTag(ByRef word_temp_image_obj As MicrosoftWordImageObject, ByRef belmemex_image_tag As BelmeMexWordImageTag, ByVal asset_info As util.selection.Asset)
    Try
      belmemex_image_tag = word_temp_image_obj.tag
      belmemex_image_tag.asset_org_site = asset_info.asset_org_site
      belmemex_image_tag.asset_UUID = asset_info.asset_UUID
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' Loads belmemex-logo-no-text.png from the Req folder beside the Report component and keeps only
  ''' its PNG bytes, so Using disposes the image after conversion. If the file cannot be loaded, the
  ''' exception goes to the caller.
  ''' </summary>
  Private Sub loadDefaultImageIntoWordImageObj(ByRef word_temp_image_obj As MicrosoftWordImageObject)
    Try
      Dim ReqAssemblyLocation As String = IO.Path.Combine(_refObjects.UI.getComponentAssemblyLocation("Report"), "Req")
      Using defaulted_no_tested_image As Image = Image.FromFile(Path.Combine(ReqAssemblyLocation, "belmemex-logo-no-text.png"))
        word_temp_image_obj.imageInBytes = convertImageToByteArray(defaulted_no_tested_image)
      End Using

      Debug.Danger("Tag image item did not load properly---fillWordImageObjects in MicrosoftWordTemplateLoader")
    Catch ex As Exception
      Throw ex

    End Try
  End Sub

  ''' <summary>
  ''' Uses the same logo fallback as loadDefaultImageIntoWordImageObj when rendering produced no
  ''' image; otherwise the rendered image is converted as is.
  ''' </summary>
  Private Sub validateAndConvertImageTobyteArray(ByVal report_img As Image, ByRef word_temp_image_obj As MicrosoftWordImageObject)
    If report_img Is Nothing Then
      Dim ReqAssemblyLocation As String = IO.Path.Combine(_refObjects.UI.getComponentAssemblyLocation("Report"), "Req")
      Using defaulted_no_tested_image As Image = Image.FromFile(Path.Combine(ReqAssemblyLocation, "belmemex-logo-no-text.png"))
        word_temp_image_obj.imageInBytes = convertImageToByteArray(defaulted_no_tested_image)
      End Using
      Debug.Danger("Tag image item did not load properly---fillWordImageObjects in MicrosoftWordTemplateLoader")

    Else
      word_temp_image_obj.imageInBytes = convertImageToByteArray(report_img)

    End If

  End Sub

  ''' <summary>
  ''' Each text box whose tag text is a prefix of the image's document tag gets the image's event
  ''' time, converted to local display time, as a string. For example, tag "T1" matches "T1_chart",
  ''' so several boxes can match one image, and a later image overwrites an earlier value.
  ''' </summary>
  Private Sub getMatchingTextBoxGmtEventForImageObject(ByRef word_temp_textbox_obj_list As List(Of MicrosoftWordTextBoxObject),
                                                       ByVal word_image_doc_tag_str As String,
                                                       ByVal word_img_tag As BelmeMexWordImageTag)
    Try
      For x = 0 To word_temp_textbox_obj_list.Count - 1
        If word_image_doc_tag_str.StartsWith(word_temp_textbox_obj_list(x).tag.ToString()) Then
          word_temp_textbox_obj_list(x).gmt_event = util.BelmemexTimeZoneInformation.get_DisplayDTForGMT_Event_UseLocal(_refObjects.UI, word_img_tag.gmt_event).ToString
        End If
      Next
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' Looks up dateList by the image object's ID; with no match the tag is left as it was.
  ''' </summary>
  Private Sub addUserSelectedTestDateToImageObj(ByVal word_tmp_object_list As MicrosoftWordImageObject, ByRef word_img_tag As BelmeMexWordImageTag)
    Dim test_date_object As New TestDateObject

    Try
      test_date_object = dateList.Find(Function(x) x.id = word_tmp_object_list.ID)
      If test_date_object IsNot Nothing Then
        word_img_tag.gmt_event = test_date_object.gmt_event
        word_img_tag.use_last_test_date = 2
      End If
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' True only when dateList has entries and the tag's object_id text is not "-1"; both sides are
  ''' evaluated because And does not short-circuit.
  ''' </summary>
  Private Function isUserSelectedTestDates(ByVal word_img_tag As BelmeMexWordImageTag) As Boolean
    Try
      If dateList.Count > 0 And word_img_tag.object_id.ToString <> "-1" Then
        Return True
      Else
        Return False
      End If

    Catch ex As Exception
      Throw ex
    End Try
  End Function

  ''' <summary>
  ''' With no declared return type the list comes back as Object and is converted back by the
  ''' caller's assignment.
  ''' </summary>
  Private Function retrieveWordImageObjectList(ByVal file_name_or_id As String, ByVal is_local As Boolean)

    Dim word_template_tmp As New MicrosoftWordTemplate
    Dim word_template_image_obj_list As New List(Of MicrosoftWordImageObject)
    Dim wordByteArray As Byte()

    Try

      If is_local = True Then
        word_template_image_obj_list = word_template_tmp.getMCEGoldImages(file_name_or_id, Nothing)
      Else
        wordByteArray = getMSDocByteArray(file_name_or_id)
        word_template_image_obj_list = word_template_tmp.getMCEGoldImages("", wordByteArray)
      End If

      Return word_template_image_obj_list

    Catch ex As Exception
      Throw ex

    End Try
  End Function

  ''' <summary>
  ''' True when the asset has at least one test event with the given test type and section. Single
  ''' quotes are doubled so values fit the DataTable.Select filter, e.g. a'b becomes 'a''b'. Any
  ''' exception returns False, so the field or image is treated as untested.
  ''' </summary>
  Private Function isAssetTested(ByVal asset_org_site As String, ByVal asset_uuid As String,
                                 ByVal test_type_id As String, ByVal belmemex_as_sect_id As String) As Boolean
    Dim isTestedAndSortComplete As Boolean = False
    Dim imageAssetData As New DataSet

    Try
      imageAssetData = _refObjects.Pdo.getTestEventsByAssetList(asset_org_site, asset_uuid)
      Dim test_records As DataRow() = imageAssetData.Tables("q_belmemex_test_event_by_asset").Select("test_type_id='" & Replace(test_type_id, "'", "''") & "' AND belmemex_as_sect_id='" & Replace(belmemex_as_sect_id, "'", "''") & "'", "gmt_event DESC")
      If test_records.Count > 0 Then
        isTestedAndSortComplete = True
      End If

      Return isTestedAndSortComplete

    Catch ex As Exception
      Return isTestedAndSortComplete
    End Try
  End Function

  ''' <summary>
  ''' Encodes as PNG in memory. If Save throws, the error is swallowed and the function ends without
  ''' a Return, giving Nothing.
  ''' </summary>
  Private Function convertImageToByteArray(ByVal report_image As Image) As Byte()

    Dim mstream As New MemoryStream
    Try
      report_image.Save(mstream, System.Drawing.Imaging.ImageFormat.Png)
      Return mstream.ToArray
    Catch ex As Exception
    End Try

  End Function

  ''' <summary>
  ''' The mode comes back as an Integer and is matched against the selectType values in
  ''' loadTemplateDrawings.
  ''' </summary>
  Private Function GetSelectionType() As Integer
    Return _refObjects.UI.activeselection.uiselectionmode
  End Function
End Class
End Namespace
