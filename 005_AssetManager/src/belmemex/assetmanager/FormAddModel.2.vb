Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormAddModel

    ''' <summary>
    ''' Sets the window up: the site the model is made for (the active site), the test locations and the
    ''' class list; a class and type given by setActive are chosen, which builds the tabs.
    ''' </summary>
    Public Sub formInitialize()
        Try
            _charting = UI.getComponentRef("Charting")
            _tabsInitialized = False
            _inAssetClassChange = False
            _inAssetTypeChange = False
            _segmentSite = UI.activeSelection.site.site_code
            _pdmatestLocationItems = PdO.getTestLocationItemsList
            initCboAssetClass()
            If _belmemexASClassID >= 0 Then
                For i = 0 To cboModelClass.Items.Count - 1
                    If CStr(cboModelClass.Items(i).Tag) = _belmemexASClassID.ToString Then
                        cboModelClass.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error Initializing Add Model Form"), MultiLang.Translate("Add Model"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>The nameplate tabs of the chosen asset type: its model template and field definitions (getModelTemplate), the static tabs and the global warning limits.</summary>
    Private Sub initNPtabs()
        _dataDefDS = New DataSet
        _dsModelTemplate = PdO.getModelTemplate(_assetDBSite, _assetDBID, _assetTypeCode, "", , , , _dataDefDS)
        initializeStaticTabs()
        _dsGlobalAA = PdO.getGlobalAATemplate(_belmemexASTypeID.ToString)
        _tabsInitialized = True
    End Sub

    ''' <summary>
    ''' Saves the new model: the checks first (required fields, a duplicate name confirmed), then its test
    ''' setup (probes, test locations, numeric setup) and its warning limits go with it to the data layer's
    ''' createModel. The model manager's tree is reloaded. False when a check refuses or the save fails.
    ''' </summary>
    Private Function AddModel() As Boolean
        If _dsModelTemplate Is Nothing OrElse _dsModelTemplate.Tables("model").Rows.Count = 0 Then
            InformUser.Warning(MultiLang.Translate("Please select a model type."), MultiLang.Translate("Add Model"))
            Return False
        End If
        If Not CheckRequired() Then Return False
        If doesSameModelNameExist() Then Return False
        Cursor = Cursors.WaitCursor
        Try
            Dim tech_summary As DataSet = PdO.getBelmeMexTechSummaryByAssetTypeList(_assetDBSite, _assetDBID, _assetTypeCode)
            FillOutTSProbes(tech_summary)
            FillOutTestLocations(tech_summary)
            FillOutTSNumData()
            SetDefaultAAFromGlobal(_dsModelTemplate)
            Dim keys As New DataSet
            PdO.createModel(_dsModelTemplate, _modelAA, _segmentSite, keys)
            _dsModelTemplate.AcceptChanges()
            If _parentRef IsNot Nothing Then _parentRef.loadTreeAssetTypes()
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "AddModel")
            MessageBox.Show(MultiLang.Translate("The model could not be added."), MultiLang.Translate("Add Model"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            Cursor = Cursors.Default
        End Try
    End Function

End Class
End Namespace
