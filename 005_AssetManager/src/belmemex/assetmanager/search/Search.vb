' Opens the search screens for the current selection and sets up the search shown at startup.
' Basic works out a site code and name from the selected node. For assets and segments the name
' comes from a site lookup; for sites it comes from the selection itself. Advanced always uses the
' selected site. SearchAtStartup loads the multi-select dataset first, then makes the first logon
' site the active site, and then builds the simple search controller and form. Opened forms are
' kept in clsFormRef, and the basic form is also registered with the UI's open-form list.
Imports belmemex.util.methodInterfaceObjects

Imports AssetManager.belmemex.assetmanager.simplified
Imports belmemex.util
Imports belmemex.util.selection
Imports System.IO

Namespace belmemex.assetmanager.search
''' <summary>
''' Opens the Search form, the advanced form, or the form used to change simple options.
''' </summary>
Public Class Search

    Private _refs As ReferenceObjects

    Public Sub New(ByRef references As ReferenceObjects)
        _refs = references
    End Sub

    Public Sub Basic()

        ' In web mode the node-type check is skipped, so any node passes; unmatched types fall to
        ' Case Else and use the selected site.
        If Not (ActiveSelection.NodeType = "asset" Or ActiveSelection.NodeType = "segment" Or ActiveSelection.NodeType = "site") And Not isFieldTesterLocal() Then
            InformUser.NoAssetSelected(MultiLang.Translate("Search"), "You must first select an asset!")
            Exit Sub
        End If

        Dim siteCode As String
        Dim siteName As String

        Select Case ActiveSelection.NodeType.ToString
            Case "asset"
                siteCode = ActiveAsset.asset_segmentsite
                ' An asset's site comes from its segment site; if the lookup fails the name is an
                ' empty string.
                siteName = GetSiteName(siteCode)
            Case "segment"
                siteCode = ActiveSelection.segment.segment_site
                siteName = GetSiteName(siteCode)
            Case "site"
                siteCode = ActiveSelection.site.site_code
                siteName = ActiveSelection.site.site_name
            Case Else
                siteCode = ActiveSelection.site.site_code
                siteName = ActiveSelection.site.site_name
        End Select

        Dim searchForm = New FormSearch(_refs)
        searchForm.setSiteCode = siteCode
        searchForm.setSiteName = siteName
        searchForm.setLocation = _refs.Location
        searchForm.forminitialize()
        _refs.UI.addform(searchForm)
        clsFormRef.Search = searchForm
        ' The form is registered under its hash code before isPassed is checked.
        _refs.UI.openFormData.addForm(clsFormRef.Search.GetHashCode, "Search", clsFormRef.Search)
        ' isPassed is read after forminitialize; when it is false the form is disposed instead of
        ' shown.
        If searchForm.isPassed Then
            searchForm.Show(False)
        Else
            searchForm.Dispose()
        End If
    End Sub

    Public Sub Advanced()

        Dim advancedSearchForm As New FormAdvancedSearch(_refs)
        _refs.UI.addform(advancedSearchForm)
        ' No node-type check here; the active selection's site is used whatever node is selected.
        advancedSearchForm.setSiteCode = ActiveSelection.site.site_code
        advancedSearchForm.setSiteName = ActiveSelection.site.site_name
        advancedSearchForm.setlocation = _refs.Location


        advancedSearchForm.forminitialize()
        clsFormRef.AdvancedSearch = advancedSearchForm
        advancedSearchForm.Show(False)

    End Sub

    Public Sub SimpleSearchOptions()

        ' The options form opens only for users who hold the changeOptions right.
        Dim canChangeOptions As Boolean = _refs.UI.checkRights(agentRightsEnum.changeOptions) = True

        If canChangeOptions Then
            Dim searchOptionsForm As New SearchOptionsController(_refs)
            searchOptionsForm.Show()
        Else
            InformUser.ProgramError(MultiLang.Translate("You do not have the necessary permissions to change preferences."), MultiLang.Translate("Insufficient Rights"))
        End If
    End Sub

    Public Sub SearchAtStartup()

        LoadMultiSelectedDataset()

        _refs.UI.openFormData.MaximizedWindowsMode = True

        Dim siteList As DataSet = ActiveSelection.belmemexLogonSiteList
        ' The first logon site becomes the active site; an empty site list throws here and nothing
        ' in this method catches it.
        Dim row As DataRow = siteList.Tables(0).Rows(0)

        ActiveSelection.site.site_code = row("site_code")
        ActiveSelection.site.site_name = row("user_tag_ident")

        DisplaySearchForm(row("site_code"), row("user_tag_ident"))
        row = Nothing

    End Sub

    Private Sub DisplaySearchForm(siteCode As String, siteName As String)

        Dim searchController As New SimpleSearchController(_refs)
        Dim form As ISimpleSearchDisplay = New FormSimpleSearch(_refs, searchController)

        ' The controller is initialised with the form, and the controller reference is stored, not
        ' the form.
        searchController.formInitialize(form)

        clsFormRef.SimpleSearchController = searchController

    End Sub

    Private Sub LoadMultiSelectedDataset()
        Try
            ' On failure only a message is shown, and UIMultiSelectionDataSet keeps whatever value
            ' it had.
            ActiveSelection.UIMultiSelectionDataSet = BelmemexDataset.GetMultiSelectDataset()
        Catch ex As Exception
            ' The message names the schema file under the program location, but the load itself is
            ' done by BelmemexDataset.
            InformUser.ProgramError(MultiLang.TranslateFormat("Error with loading: {0}", Path.Combine(_refs.Location, "UpdateUIMultiselect.xsd")), MultiLang.Translate("Error"))
        End Try
    End Sub

    Private Function GetSiteName(siteCode As String) As String
        Try
            Dim dsSite As DataSet = _refs.Pdo.getSitesList(siteCode)
            ' Takes user_tag_ident from the first row of the "site" table; a missing table or row
            ' yields "".
            GetSiteName = dsSite.Tables("site").Rows(0)("user_tag_ident")
        Catch ex As Exception
            Debug.DisplayError(ex)
            GetSiteName = ""
        End Try
    End Function

    Private ReadOnly Property ActiveSelection As ActiveSelection
        Get
            Return _refs.ActiveSelection
        End Get
    End Property

    Private ReadOnly Property ActiveAsset As Asset
        Get
            Return _refs.ActiveAsset
        End Get
    End Property

    Private Function isFieldTesterLocal() As Boolean
        ' True only when the application runs in web mode.
        Return _refs.UI.GetAppMode = AppMode.WebMode
    End Function

End Class
End Namespace
