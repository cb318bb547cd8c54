' Drives a simplified asset search screen. It fills the display with sites and preferences, runs
' name or ID searches through the data-access object, and turns the returned rows into search
' result objects for the display. Two pieces of state decide what happens when a new asset becomes
' the active selection: the most recent action, and the count from the latest result list. The
' same state decides which creation options and control-panel buttons are enabled. formInitialize
' must run before anything that uses the display, because that is the only place the display
' reference is set.
Imports System.Drawing
Imports System.Windows.Forms
Imports AssetManager.belmemex.assetmanager.models
Imports eaccontrols
Imports belmemex.util

Namespace belmemex.assetmanager.simplified
    Public Class SimpleSearchController
        Inherits BelmemexController
        Implements ISearchController
        ''' <summary>
        ''' Caches the first row of the station-tester system preferences and the first row of the
        ''' agent search options. Every search and the creation-option logic read these rows, so
        ''' each table must hold at least one row when the controller is built.
        ''' </summary>
        Public Sub New(ByRef references As ReferenceObjects)
            MyBase.New(references)
            _systemPrefs = CType(references.UI.SystemPreferences, SystemPreferencesDS).StationTester(0)
            _agentPrefs = CType(references.UI.agentpreferences, AgentPreferences).SearchOptions(0)
        End Sub

#Region "form initializing"

        ''' <summary>
        ''' The controller is registered with the display before sites and preferences are pushed to
        ''' it. Creation options are computed before Display shows the form. At this point
        ''' _searchResultCount is still -1, so when partial search is disallowed both creation
        ''' options start disabled.
        ''' </summary>
        Public Sub formInitialize(ByRef searchDisplay As ISimpleSearchDisplay)
            _searchDisplay = searchDisplay
            _searchDisplay.SetController(Me)
            _searchDisplay.SetupSites(GetSiteList())
            _searchDisplay.SetPreferences(_systemPrefs, _agentPrefs)
            DisplayAssetCreationOptions()
            _searchDisplay.Display()
        End Sub

        ''' <summary>
        ''' Records which entry point ran most recently, so NewAssetSelected can tell whether the
        ''' new active selection came from a creation, a result selection or a search.
        ''' </summary>
        Private Enum LastActionTaken
            None
            SearchInvoked
            AssetSelectionChanged
            AssetFromModelCreation
            AssetCreation
        End Enum

        Private _searchDisplay As ISimpleSearchDisplay

        ''' <summary>
        ''' results count starts at -1.  This way we know if there has been a search or not.
        ''' </summary>
        Private _searchResultCount As Integer = -1
        Private _lastActionTaken As LastActionTaken = LastActionTaken.None
        Private _lastAssetSelectionOrgSite As String = ""
        Private _lastAssetSelectionAssetId As String = ""

#End Region

        ''' <summary>
        ''' After either kind of creation, the new asset is looked up again by its name and site so
        ''' it appears in the results. That Search call resets the last action to SearchInvoked, so
        ''' the next selection callback does nothing. After a selection change, testing is allowed
        ''' only when the latest result list was non-empty, and the nameplate panel is loaded.
        ''' </summary>
        Public Sub NewAssetSelected()
            With References.UI.activeselection.asset
                Select Case _lastActionTaken
                    Case LastActionTaken.AssetCreation
                        Search(CStr(.name), CStr(.asset_org_site))
                    Case LastActionTaken.AssetFromModelCreation
                        Search(CStr(.name), CStr(.asset_org_site))
                    Case LastActionTaken.AssetSelectionChanged
                        DisplayAssetCreationOptions()
                        If _searchResultCount > 0 Then
                            AllowUserToTest(True)
                        Else
                            AllowUserToTest(False)
                        End If
                        DisplayNameplateAndConditionCode(CStr(.asset_org_site), CStr(.asset_UUID))
                        ' When only exact search is allowed and results exist, both creation
                        ' options are switched off. Otherwise the options go back to what rights
                        ' and search state allow.
                        If _systemPrefs.AllowPartialSearch = False And _searchResultCount > 0 Then
                            _searchDisplay.EnableAssetCreation(addAssetFromModel:=False, addSingleAsset:=False)
                        Else
                            DisplayAssetCreationOptions()
                        End If
                    Case LastActionTaken.SearchInvoked
                        'do nothing.  We have to perform a search after an asset selection change.

                End Select
            End With
        End Sub

        ''' <summary>
        ''' Both flags start false. User rights then grant them, and the search state can only clear
        ''' them afterwards, never set them.
        ''' </summary>
        Public Sub DisplayAssetCreationOptions() Implements ISearchController.DisplayAssetCreationOptions
            Dim addSingleAsset As Boolean = False
            Dim addAssetFromModel As Boolean = False
            DetermineRightsForAssetCreation(addSingleAsset, addAssetFromModel)

            DetermineAssetCreationFromReferences(addSingleAsset, addAssetFromModel)
            _searchDisplay.EnableAssetCreation(addAssetFromModel:=addAssetFromModel, addSingleAsset:=addSingleAsset)
        End Sub

        ''' <summary>
        ''' [in] singleAsset reference to boolean variable indicating user has rights for single asset creation
        ''' [in] assetFromModel reference to boolean variable indicating user has rights for asset from model creation
        ''' </summary>
        Private Sub DetermineAssetCreationFromReferences(ByRef singleAsset As Boolean, ByRef assetFromModel As Boolean)
            ' Worked cases with partial search off: a count of 3 clears both flags, and a count of
            ' -1 (no search yet) clears both. A count of 0 keeps the rights result, so creation
            ' opens only after a search finds nothing. With partial search on, rights alone
            ' decide.
            If _systemPrefs.AllowPartialSearch = False Then
                If _searchResultCount > 0 Then
                    singleAsset = False
                    assetFromModel = False
                ElseIf _searchResultCount < 0 Then 'we need to verify a search has been invoked.  a search count of 0 is both false, false.
                    singleAsset = False
                    assetFromModel = False
                End If
            End If
        End Sub

#Region "rights"
        ''' <summary>
        ''' Determines if the user has rights for single asset or asset from model creation.
        ''' [in] singleAsset reference to boolean variable indicating user has rights for single asset creation
        ''' [in] assetFromModel reference to boolean variable indicating user has rights for asset from model creation
        ''' </summary>
        Private Sub DetermineRightsForAssetCreation(ByRef singleAsset As Boolean, ByRef assetFromModel As Boolean)
            ' The group-insert right grants both kinds of creation. Without it, the
            ' asset-duplicate right grants only creation from a model.
            If CBool(References.UI.checkrights(agentRightsEnum.acnode_group_insert)) Then
                singleAsset = True
                assetFromModel = True
            Else
                If CBool(References.UI.checkrights(agentRightsEnum.asset_duplicate)) Then
                    singleAsset = False
                    assetFromModel = True
                Else
                    singleAsset = False
                    assetFromModel = False
                End If
            End If
        End Sub
#End Region
#Region "search"

        Private _systemPrefs As SystemPreferencesDS.StationTesterRow
        Private _agentPrefs As AgentPreferences.SearchOptionsRow


        Public Sub Search(ByVal searchString As String, ByVal siteCode As String) Implements ISearchController.Search
            ' The last action is recorded before the empty check. An ignored empty search
            ' therefore still makes the next NewAssetSelected a no-op, while _searchResultCount
            ' keeps its previous value.
            _lastActionTaken = LastActionTaken.SearchInvoked
            If String.IsNullOrEmpty(searchString) Then
                Exit Sub
            End If
            Dim dsRtn As DataSet = Nothing
            Dim newSiteCode As String = siteCode

            'Structure in AM will be asset with an IDA.  No need to search by equipment group (Assetsight / area defect).
            If enterpriseOverride.isIDAEnterpriseOverride(CStr(UI.licensing.EnterpriseID)) Then
                newSiteCode = "-1"
            End If

            Dim resultsList As List(Of SearchResultObject)

            ' The exact lookup returns asset_UUID and asset_org_site columns. They are renamed to
            ' entity_id and entity_site so CreateSearchResultsList can read both result shapes.
            ' The like-search table is used as is, so it must already carry those names.
            If _systemPrefs.AllowPartialSearch = False Then
                dsRtn = CType(References.Pdo.getAssetListByAssetName(searchString, newSiteCode, False, _agentPrefs.ResultLimit), DataSet)
                dsRtn.Tables(0).Columns("asset_UUID").ColumnName = "entity_id" 'have to change the result column name so we can use the same method to build the list.
                dsRtn.Tables(0).Columns("asset_org_site").ColumnName = "entity_site"
            Else
                dsRtn = CType(References.Pdo.getSiteAssetByLikeAssetName(searchString, newSiteCode, _agentPrefs.ResultLimit, False), DataSet)
            End If
            resultsList = CreateSearchResultsList(dsRtn)
            _searchDisplay.DisplaySearchResults(resultsList)

            ' Creation options are re-evaluated here only for an empty result. With results, they
            ' stay as they were until an asset is selected.
            If resultsList.Count = 0 Then
                DisplayAssetCreationOptions()
                Return
            End If
        End Sub

        ''' <summary>
        ''' Enabling sets the title to "location : name"; for example, location "Plant A" and name
        ''' "Pump 7" give "Plant A : Pump 7". Disabling clears the title.
        ''' </summary>
        Private Sub AllowUserToTest(ByVal allow As Boolean)
            If allow = True Then
                EnableButtonsForAssetSelection()
                With References.UI
                    Dim displayName As String
                    Dim assetName As String = CStr(.activeselection.asset.name)
                    Dim assetLocation As String = CStr(.activeselection.asset.asset_location)
                    displayName = String.Format("{0} : {1}", assetLocation, assetName)
                    .SetTitleText(displayName)
                End With
            Else
                DisableButtonsForAssetSelection()
                References.UI.SetTitleText(Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Unlike Search, this leaves _lastActionTaken unchanged, renames no columns and does not
        ''' re-evaluate creation options. _searchResultCount is still updated through
        ''' CreateSearchResultsList.
        ''' </summary>
        Public Sub SearchByID(ByVal searchString As String, ByVal siteCode As String) Implements ISearchController.SearchByID
            Dim dsRtn As DataSet = Nothing
            If _systemPrefs.AllowPartialSearch = False Then
                dsRtn = CType(References.Pdo.getAssetListByUserAssetID(searchString, siteCode, False, _agentPrefs.ResultLimit), DataSet)
            Else
                dsRtn = CType(References.Pdo.getSiteAssetByLikeUserAssetID(searchString, siteCode, False, _agentPrefs.ResultLimit), DataSet)
            End If
            Dim resultsList As List(Of SearchResultObject) = CreateSearchResultsList(dsRtn)
            _searchDisplay.DisplaySearchResults(resultsList)
        End Sub

        ''' <summary>
        ''' Searches for an exact match on asset name.
        ''' </summary>
        ''' <param name="assetName">The asset name.</param>
        ''' <param name="siteCode">The site code.</param>
        ''' <param name="resultLimit">The search result limit.</param>
        ''' <param name="resultsCount">[out] the number of results found.</param>
        ''' <returns>A list of search results</returns>
        Private Function SearchByExactAssetName(ByVal assetName As String, ByVal siteCode As String, Optional ByVal resultLimit As Integer = 0, Optional ByRef resultsCount As Integer = -1) As List(Of SearchResultObject)
            ' Performs the same exact-name lookup and column renaming as the exact branch of
            ' Search, but returns the list instead of displaying it. It also updates
            ' _searchResultCount.
            Dim buildDataset As DataSet = CType(References.Pdo.getAssetListByAssetName(assetName, siteCode, False, resultsCount), DataSet)
            buildDataset.Tables(0).Columns("asset_UUID").ColumnName = "entity_id" 'have to change the result column name so we can use the same method to build the list.
            buildDataset.Tables(0).Columns("asset_org_site").ColumnName = "entity_site"
            Return CreateSearchResultsList(buildDataset)
        End Function

        ''' <summary>
        ''' Creates a list of search results from a dataset.
        ''' </summary>
        ''' <param name="buildDataset">The dataset to create search results from.</param>
        ''' <returns>A list of search results.</returns>
        Private Function CreateSearchResultsList(ByVal buildDataset As DataSet) As List(Of SearchResultObject)
            ' Select with no filter returns every row of the first table. entity_id goes through
            ' ToString, while entity_site and user_tag_ident go through CStr, which throws on
            ' DBNull. Those two columns must therefore hold values.
            Dim rows As DataRow() = buildDataset.Tables(0).Select()
            Dim searches As New List(Of SearchResultObject)
            For Each dr As DataRow In rows
                Dim result As New SearchResultObject
                result.AssetUUID = dr("entity_id").ToString
                result.AssetOrgSite = CStr(dr("entity_site"))
                result.UserTagIdent = CStr(dr("user_tag_ident"))
                searches.Add(result)
            Next
            ' Apart from its initial -1, this is the only place _searchResultCount changes. Every
            ' later decision based on the count reflects the most recent list built here,
            ' whichever search built it.
            _searchResultCount = searches.Count
            Return searches
        End Function
#End Region

        ''' <summary>
        ''' Uses the same button layout as DisableButtonsForAssetSelection, except that the second
        ''' SetValues argument is True for note, test, fault zone, history and message center.
        ''' GoBack gets False, False in both.
        ''' </summary>
        Public Sub EnableButtonsForAssetSelection() Implements ISearchController.EnableButtonsForAssetSelection
            Dim mb As SimpleControlPanelButtonsState = New SimpleControlPanelButtonsState(True)
            mb.ComposeNote.SetValues(True, True)
            mb.GoBack.SetValues(False, False)
            mb.TestSelection.SetValues(True, True)
            mb.FaultZone.SetValues(True, True)
            mb.TestHistory.SetValues(True, True)
            mb.MessageCenter.SetValues(True, True)

            References.UI.SimplifiedMenuController.SetButtonEnabledState(mb)
        End Sub

        Public Sub DisableButtonsForAssetSelection() Implements ISearchController.DisableButtonsForAssetSelection
            ' The null check allows this to run before formInitialize has set the display. When
            ' only exact search is allowed, creation options are also disabled whenever testing is
            ' disallowed.
            If _searchDisplay Is Nothing = False And _systemPrefs.AllowPartialSearch = False Then
                _searchDisplay.DisableAssetCreation(addAssetFromModel:=False, addSingleAsset:=False)
            End If

            Dim mb As SimpleControlPanelButtonsState = New SimpleControlPanelButtonsState(True)
            mb.ComposeNote.SetValues(True, False)
            mb.GoBack.SetValues(False, False)
            mb.TestSelection.SetValues(True, False)
            mb.FaultZone.SetValues(True, False)
            mb.TestHistory.SetValues(True, False)
            mb.MessageCenter.SetValues(True, False)

            References.UI.SimplifiedMenuController.SetButtonEnabledState(mb)
        End Sub

        Public Function GetSiteList() As List(Of SiteInfo) Implements ISearchController.GetSiteList
            ' Only site rows matching the filter expression on last_upd_db_id are listed. The
            ' display name comes from the user_tag_ident column.
            Dim dsRtn As DataSet = CType(References.UI.activeSelection.belmemexLogonSiteList, DataSet)
            Dim sitesList As New List(Of SiteInfo)
            Dim rows As DataRow() = dsRtn.Tables(0).Select("last_upd_db_id >'0'")
            For Each dr As DataRow In rows
                Dim site As New SiteInfo
                site.SiteCode = CStr(dr("site_code"))
                site.SiteName = CStr(dr("user_tag_ident"))
                sitesList.Add(site)
            Next
            Return sitesList
        End Function


        ''' <summary>
        ''' The node type is set to "site" before the view is built. The recorded action makes the
        ''' next NewAssetSelected search for the created asset. Errors here go to Debug.DisplayError
        ''' rather than to a message box.
        ''' </summary>
        Public Sub CreateAssetFromModel(ByVal siteCode As String, Optional ByVal assetName As String = "") Implements ISearchController.CreateAssetFromModel
            Try
                References.UI.SetTitleText(Nothing)
                _lastActionTaken = LastActionTaken.AssetFromModelCreation
                References.UI.activeselection.nodetype = "site"
                Dim view As IAddAssetFromModelView = New AddAssetFromModelView(References, NameToPassToAssetCreation(assetName))
                Dim controller As New ControllerAddAssetFromModel(References, view)
                controller.FormInitialize()
                controller.DisplayView()
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        ''' <summary>
        ''' The site active selection is switched to the target site before addAsset is invoked
        ''' through the component's method interface. Afterwards GoBack is the only button whose
        ''' second SetValues argument is True, and TestSelection gets False, False.
        ''' </summary>
        Public Sub CreateAsset(ByVal siteCode As String, Optional ByVal assetName As String = "") Implements ISearchController.CreateAsset
            Try
                References.UI.SetTitleText(Nothing)
                _lastActionTaken = LastActionTaken.AssetCreation
                AssetInterface.GetInstance().updateSiteActiveSelections(siteCode, Nothing, False, tree_form_type.none)
                References.UI.getComponentRef("AssetManager").methodinterface("addAsset", NameToPassToAssetCreation(assetName))

                Dim ds As New SimpleControlPanelButtonsState(True)
                ds.ComposeNote.SetValues(True, False)
                ds.GoBack.SetValues(True, True)
                ds.TestSelection.SetValues(False, False)
                ds.FaultZone.SetValues(True, False)
                ds.TestHistory.SetValues(True, False)
                ds.MessageCenter.SetValues(True, False)
                UI.simplifiedmenucontroller.SetButtonEnabledState(ds)

            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to add an asset:") + Environment.NewLine + ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Worked cases: a search for "Pump 7" that returned 2 rows passes "". A search that
        ''' returned 0 rows passes "Pump 7" as the proposed name. A count of -1 (no search yet) also
        ''' passes the name through unchanged.
        ''' </summary>
        Private Function NameToPassToAssetCreation(ByVal assetName As String) As String
            Dim name As String = assetName
            If _searchResultCount > 0 Then 'Since there is no free form text name in AM, asset name must be a name already in the database.
                name = ""
            End If
            Return name
        End Function

        ''' <summary>
        ''' The last action is set before the repeat check, so even an ignored repeat counts as a
        ''' selection change. The site active selection is updated before the asset selection, and
        ''' testing is then enabled.
        ''' </summary>
        Public Sub AssetSelectionChanged(ByVal assetOrgSite As String, ByVal assetUUID As String) Implements ISearchController.AssetSelectionChanged
            _lastActionTaken = LastActionTaken.AssetSelectionChanged
            If _lastAssetSelectionOrgSite = assetOrgSite And _lastAssetSelectionAssetId = assetUUID Then
                Exit Sub
            End If
            AssetInterface.GetInstance().updateSiteActiveSelections(assetOrgSite, Nothing, False, tree_form_type.none)
            AssetInterface.GetInstance().updateAssetActiveSelections(assetOrgSite, assetUUID, True, tree_form_type.none, "", "")
            AllowUserToTest(True)

        End Sub

        ''' <summary>
        ''' DoEvents lets pending UI messages run before the blocking data calls. The nameplate
        ''' comes from the summary list for the given site and UUID. Health and color are read from
        ''' the first row of the "asset" table in the active selection's dataset, so that row must
        ''' exist.
        ''' </summary>
        Private Sub DisplayNameplateAndConditionCode(ByVal assetOrgSite As String, ByVal assetUUID As String)
            Application.DoEvents()
            Dim dsRtn As DataSet = CType(PdO.getBelmeMexAssetSummaryList(assetOrgSite, assetUUID), DataSet)
            Dim npDisplayPanel As System.Windows.Forms.Panel

            npDisplayPanel = Spreads.CreateNamePlatePanel(UI, dsRtn, True, True, True, Nothing, True, Nothing)


            Dim readynpDisplayPanel As DataSet = CType(PdO.getAssetDataSet(References.UI.activeselection.asset.asset_UUID, _
                                                                           References.UI.activeselection.asset.as_db_site, _
                                                                           References.UI.activeselection.asset.as_db_id, _
                                                                           References.UI.activeselection.asset.as_type_code), DataSet)

            Dim assetHealth As String = CStr(readynpDisplayPanel.Tables("asset").Rows(0).Item("belmemex_health_name"))
            Dim lastConditionColor As String = CStr(readynpDisplayPanel.Tables("asset").Rows(0).Item("lc_color_code"))
            Dim utility As New Util
            ' The color string becomes an integer through Util, and FromWin32 reads that integer
            ' as a Win32 COLORREF. In a COLORREF red is in the low byte and blue in the third
            ' byte.
            Dim colorValue As Integer = utility.convertRGBStringToInteger(lastConditionColor)
            Dim convertedColor As Color = ColorTranslator.FromWin32(colorValue)

            _searchDisplay.DisplayNameplateAndConditionCode(npDisplayPanel, assetHealth, convertedColor)

        End Sub

    End Class

End Namespace
