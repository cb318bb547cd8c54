' Opens test-history forms for an asset, refreshes the open ones, and records a chosen test into
' the shared active selection. Three entry points build a FormTestHistory from the active asset,
' from an interface object, or from explicit arguments. Each then initializes the form with the
' shared references, adds it to the UI host, shows it and registers it in the open-form list. The
' two filtered entry points hide the form and set isLoadedByAssetSummary only around start and
' Show. RefreshTestHistory refreshes every history window whose asset UUID matches, and
' SetActiveSelection copies test and asset details into ActiveSelection.testHistory.
Imports belmemex.util

Namespace belmemex.assetmanager.tests
Public Class TestHistory

    ''' <summary>
    ''' Shared references supplying the active selection, the active asset, data access through Pdo,
    ''' and the UI host; every method reads through it, so it must be set by the constructor.
    ''' </summary>
    Private _refs As ReferenceObjects

    Public Sub New(ByRef reference_objects As ReferenceObjects)
        _refs = reference_objects
    End Sub

    Public Sub Display()
        ' Multi-select is checked before node type, so selecting several assets gives this warning
        ' rather than the no-asset message.
        If ActiveSelection.isMultiSelectMode Then
            InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("Test History"))
            Exit Sub
        End If
        If ActiveSelection.NodeType <> "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Test History"), "You must first select an asset!")
            Exit Sub
        End If

        ' Location and summary panel come from the active asset here, while the other two entry
        ' points pass "" and Nothing; the final argument is False, as in DisplayByTestType and
        ' unlike DisplayByTestTypeAndSection, which passes True.
        clsFormRef.TestHistory = New FormTestHistory(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID, ActiveAsset.as_db_site, ActiveAsset.as_db_id, ActiveAsset.as_type_code, ActiveAsset.name, ActiveAsset.asset_location,
                                                    ActiveAsset.assetSummaryPanel, False)
        ' FormInitialize runs before addform and Show, so the form holds its references before it
        ' is hosted or visible.
        clsFormRef.TestHistory.FormInitialize(_refs)
        _refs.UI.addform(clsFormRef.TestHistory)
        clsFormRef.TestHistory.Show()
        ' The form is registered under its hash code with the title "Test History", after it has
        ' been shown.
        _refs.UI.openFormData.addForm(clsFormRef.TestHistory.GetHashCode, "Test History", clsFormRef.TestHistory)
    End Sub

    Public Sub DisplayByTestTypeAndSection(ByVal show_test_history_interface_object As Object)
        ' The parameter is typed Object; an argument of any other type makes CType throw
        ' InvalidCastException here, and nothing in this method catches it.
        Dim show_test_histor_interface = CType(show_test_history_interface_object, Global.belmemex.util.methodInterfaceObjects.showTestHistoryByTestTypeAndSectionInterface)
        Dim new_test_history_form As FormTestHistory
        new_test_history_form = New FormTestHistory(show_test_histor_interface.AssetOrgSite, show_test_histor_interface.AssetUUID, show_test_histor_interface.as_db_site, show_test_histor_interface.as_db_id, show_test_histor_interface.as_Type_Code,
                                                                    show_test_histor_interface.AssetName, "",
                                                                    Nothing, True)
        ' The form is hidden before initialization so it is not visible while start loads the
        ' filtered history.
        new_test_history_form.Hide()
        new_test_history_form.FormInitialize(_refs)
        _refs.UI.addform(new_test_history_form)
        ' The flag is True only across start and Show and is reset right after, so anything the
        ' form does later sees False.
        new_test_history_form.isLoadedByAssetSummary = True
        new_test_history_form.start(show_test_histor_interface.techTypeId, show_test_histor_interface.test_type_id, show_test_histor_interface.belmemex_as_sect_id)
        new_test_history_form.Show()
        new_test_history_form.isLoadedByAssetSummary = False
        ' Here the shared form reference is assigned only after the form is shown, whereas the
        ' other entry points assign it first.
        clsFormRef.TestHistory = new_test_history_form
        _refs.UI.openFormData.addForm(clsFormRef.TestHistory.GetHashCode, "Test History", clsFormRef.TestHistory)
    End Sub

    Public Sub DisplayByTestType(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal as_db_site As String, as_db_id As String,
                                 ByVal as_type_code As String, ByVal asset_name As String, ByVal belmemex_tech_class_id As Integer,
                                 ByVal test_type_id As Integer, ByVal belmemex_as_sect_id As Integer)

        clsFormRef.TestHistory = New FormTestHistory(asset_org_site, asset_UUID, as_db_site, as_db_id,
                                                    as_type_code, asset_name, "",
                                                    Nothing, False)
        clsFormRef.TestHistory.Hide()
        clsFormRef.TestHistory.FormInitialize(_refs)
        _refs.UI.addform(clsFormRef.TestHistory)
        clsFormRef.TestHistory.isLoadedByAssetSummary = True
        ' The integer ids are passed to start as strings; for example, test_type_id 12 becomes
        ' "12".
        clsFormRef.TestHistory.start(CStr(belmemex_tech_class_id), CStr(test_type_id), CStr(belmemex_as_sect_id))
        clsFormRef.TestHistory.Show()
        clsFormRef.TestHistory.isLoadedByAssetSummary = False
        _refs.UI.openFormData.addForm(clsFormRef.TestHistory.GetHashCode, "Test History", clsFormRef.TestHistory)
    End Sub

    Public Sub RefreshTestHistory(ByVal current_object As Object)
        Dim this_assetUUID As String
        ' Anything that is not a String is turned into a UUID with ToString; if that throws (for
        ' example when current_object is Nothing), the method returns without refreshing anything.
        If TypeOf current_object IsNot String Then
            Try
                this_assetUUID = current_object.ToString
            Catch ex As Exception
                Exit Sub
            End Try
        Else
            this_assetUUID = CStr(current_object)
        End If

        ' Every MDI child that is a history form for the same asset UUID is refreshed, so several
        ' windows open on one asset all update.
        For Each form As Form In _refs.UI.mdichildren
            If TypeOf form Is FormTestHistory Then
                Dim testHistoryForm As FormTestHistory = CType(form, FormTestHistory)
                If testHistoryForm.asset_UUID = this_assetUUID.ToString Then
                    testHistoryForm.refreshAssetAndGlobalCheckMenu()
                End If
            End If
        Next
    End Sub

    Public Sub SetActiveSelection(asset_org_site As String, asset_UUID As String, as_db_site As String, as_db_id As String, as_type_code As String, date_time As String, belmemex_as_sect_id As String, belmemex_as_sect_name As String, belmemex_class_name As String, test_name As String, test_type_id As String)

        Try

            ' The asset list is fetched before any field is written, so if this call throws,
            ' testHistory keeps its earlier values. If it returns with no asset row, the fields
            ' below are already overwritten when the error is raised.
            Dim i_ds As DataSet = _refs.Pdo.getAssetsList(asset_org_site, asset_UUID)


            ' The given date_time string is stored unchanged as gmt_date_time; no conversion
            ' happens here.
            ActiveSelection.testHistory.gmt_date_time = date_time
            ActiveSelection.testHistory.belmemex_as_sect_id = belmemex_as_sect_id
            ActiveSelection.testHistory.belmemex_as_sect_name = belmemex_as_sect_name
            ActiveSelection.testHistory.belmemex_class_name = belmemex_class_name
            ActiveSelection.testHistory.test_name = test_name
            ActiveSelection.testHistory.test_type_id = test_type_id
            ActiveSelection.testHistory.asset_org_site = asset_org_site
            ActiveSelection.testHistory.asset_UUID = asset_UUID
            ActiveSelection.testHistory.as_db_site = as_db_site
            ActiveSelection.testHistory.as_db_id = as_db_id
            ActiveSelection.testHistory.as_type_code = as_type_code

            ' A missing row throws; a null column reads as "". The error is reported here and
            ' not rethrown.
            With i_ds.Tables("asset").Rows(0)
                ' The asset name is taken from the user_tag_ident column of the looked-up row, not
                ' from a parameter.
                ActiveSelection.testHistory.asset_name = .Item("user_tag_ident").ToString
                ActiveSelection.testHistory.lc_color_code = .Item("lc_color_code").ToString
                ActiveSelection.testHistory.belmemex_health_name = .Item("belmemex_health_name").ToString
                ActiveSelection.testHistory.lc_health_level_id = .Item("lc_health_level_id").ToString
                ActiveSelection.testHistory.lc_aa_tmp_id = .Item("lc_aa_tmp_id").ToString
                ActiveSelection.testHistory.belmemex_as_type_id = .Item("belmemex_as_type_id").ToString
            End With
            ' The summary panel comes from the active asset, not from the asset looked up by
            ' asset_UUID.
            ActiveSelection.testHistory.assetSummaryPanel = ActiveAsset.assetSummaryPanel
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(MultiLang.Translate("Unable to set communication for showing tests"), MultiLang.Translate("Set Test History"))
        End Try

    End Sub

    Private ReadOnly Property ActiveSelection As Global.belmemex.util.selection.ActiveSelection
        Get
            Return _refs.ActiveSelection
        End Get
    End Property

    Private ReadOnly Property ActiveAsset As Global.belmemex.util.selection.Asset
        Get
            Return _refs.ActiveAsset
        End Get
    End Property

End Class
End Namespace
