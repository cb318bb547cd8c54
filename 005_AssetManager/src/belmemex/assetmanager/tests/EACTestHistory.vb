' Opens and refreshes test history windows for an asset and records test details on the shared
' selection. Every method works through the ReferenceObjects given at construction: the current
' selection and asset are read through it, and new forms are registered with its UI. Each opening
' method builds a new form and copies the asset's site, id, database keys, type code and name onto
' it. It then calls FormInitialize(_refs), adds the form to the UI, shows it, and records it in
' openFormData under its hash code and in the matching clsFormRef slot. RefreshTestHistory later
' finds those open forms again by asset id.
Option Explicit On

Imports ZenroLin
Imports belmemex.util

Namespace belmemex.assetmanager.tests
Public Class EACTestHistory
#Region "Setup References"

    ''' <summary>
    ''' Both properties below read through this field, so they return whatever selection and asset
    ''' the references hold at the moment of the call.
    ''' </summary>
    Private _refs As ReferenceObjects

    Public Sub New(ByRef references As ReferenceObjects)
        _refs = references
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

#End Region

    Public Sub DisplayEACTestHistory()
        ' A multi-select is rejected with a warning before anything is read or changed.
        If ActiveSelection.isMultiSelectMode Then
            InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."),
                               MultiLang.Translate("Test History"))
            Exit Sub
        End If
        Dim asset_org_site As String = ActiveAsset.asset_org_site
        Dim asset_UUID As String = ActiveAsset.asset_UUID
        ' The selected segment's asset list replaces the values just read from ActiveAsset: its
        ' first row supplies the id, site, database keys, type code and name, so the form opens
        ' for that row's asset. Rows(0) needs at least one row.
        Dim dsSeg As DataSet = _refs.Pdo.getAssetsOnSegmentList(_refs.UI.activeSelection.Segment.segment_site,
                                                               _refs.UI.activeSelection.Segment.segment_uuid)
        asset_UUID = dsSeg.Tables(0).Rows(0).Item("ais_asset_id").ToString()
        asset_org_site = dsSeg.Tables(0).Rows(0).Item("segment_site").ToString()
        ActiveAsset.as_db_site = dsSeg.Tables(0).Rows(0).Item("as_db_site").ToString()
        ActiveAsset.as_db_id = dsSeg.Tables(0).Rows(0).Item("as_db_id").ToString()
        ActiveAsset.as_type_code = dsSeg.Tables(0).Rows(0).Item("as_type_code").ToString()
        ActiveAsset.name = dsSeg.Tables(0).Rows(0).Item("user_tag_ident").ToString()
        ' The location is cleared, so this form receives an empty location.
        ActiveAsset.asset_location = ""
        ' The chosen asset is written back to the UI selection so other code sees the same asset.
        _refs.UI.activeSelection.asset.asset_uuid = asset_UUID
        _refs.UI.activeSelection.asset.asset_org_site = asset_org_site

        Dim namePlateDs As New DataSet
        ' assetSummary starts as Nothing; whatever the panel call leaves in it is stored on
        ' ActiveAsset and passed on to the form.
        Dim assetSummary = Nothing
        Spreads.CreateNamePlatePanel(_refs.UI, namePlateDs, True, True, True, Nothing, True, assetSummary)
        ActiveAsset.assetSummaryPanel = assetSummary

        ' All properties are set before FormInitialize. Only this path also calls setReferences
        ' and init(True) before showing with Show(False).
        clsFormRef.EACTestHistory = New FormEACTestHistory(_refs)
        clsFormRef.EACTestHistory.setAssemblyLocationRef = _refs.Location
        clsFormRef.EACTestHistory.asset_org_site = asset_org_site
        clsFormRef.EACTestHistory.asset_UUID = asset_UUID
        clsFormRef.EACTestHistory.as_db_site = ActiveAsset.as_db_site
        clsFormRef.EACTestHistory.as_db_id = ActiveAsset.as_db_id
        clsFormRef.EACTestHistory.as_type_code = ActiveAsset.as_type_code
        clsFormRef.EACTestHistory.AssetName = ActiveAsset.name
        clsFormRef.EACTestHistory.setAssetInterface = AssetInterface.GetInstance()
        ' The caption is appended, not replaced: for name "Pump 1", site "S1" and id "A7", "Pump 1
        ' S1 : A7" follows the existing text.
        clsFormRef.EACTestHistory.Text &= ActiveAsset.name & "   " & asset_org_site & " : " & asset_UUID
        clsFormRef.EACTestHistory.assetLocation = ActiveAsset.asset_location
        clsFormRef.EACTestHistory.assetSummaryPanel = ActiveAsset.assetSummaryPanel
        clsFormRef.EACTestHistory.FormInitialize(_refs)
        clsFormRef.EACTestHistory.setReferences(_refs)
        _refs.UI.addform(clsFormRef.EACTestHistory)
        clsFormRef.EACTestHistory.init(True)
        clsFormRef.EACTestHistory.Show(False)
        ' The form is registered under its own hash code with the label "Test History", the same
        ' label every opening method here uses.
        _refs.UI.openFormData.addForm(clsFormRef.EACTestHistory.GetHashCode(), "Test History", clsFormRef.EACTestHistory)

    End Sub

    Public Sub Display()
        If ActiveSelection.isMultiSelectMode Then
            InformUser.Warning(MultiLang.Translate("Please Select only ONE Asset."), MultiLang.Translate("Test History"))
            Exit Sub
        End If
        Dim asset_org_site As String = ActiveAsset.asset_org_site
        Dim asset_UUID As String = ActiveAsset.asset_UUID
        ' The node-type check comes after the multi-select check. The asset values read above are
        ' simply discarded when the node is not an asset.
        If ActiveSelection.NodeType <> "asset" Then
            InformUser.NoAssetSelected(MultiLang.Translate("Test History"), "You must first select an asset!")
            Exit Sub
        Else
            clsFormRef.TestHistory = New FormTestHistory
            clsFormRef.TestHistory.asset_org_site = asset_org_site
            clsFormRef.TestHistory.asset_UUID = asset_UUID
            clsFormRef.TestHistory.as_db_site = ActiveAsset.as_db_site
            clsFormRef.TestHistory.as_db_id = ActiveAsset.as_db_id
            clsFormRef.TestHistory.as_type_code = ActiveAsset.as_type_code
            clsFormRef.TestHistory.AssetName = ActiveAsset.name
            clsFormRef.TestHistory.setAssetInterface = AssetInterface.GetInstance()
            clsFormRef.TestHistory.Text &= ActiveAsset.name & "   " & asset_org_site & " : " & asset_UUID
            clsFormRef.TestHistory.assetLocation = ActiveAsset.asset_location
            clsFormRef.TestHistory.assetSummaryPanel = ActiveAsset.assetSummaryPanel
            ' Unlike the EAC path, there is no segment lookup, setReferences or init call here;
            ' the location and summary panel come straight from ActiveAsset.
            clsFormRef.TestHistory.FormInitialize(_refs)

            _refs.UI.addform(clsFormRef.TestHistory)
            clsFormRef.TestHistory.Show()

            _refs.UI.openFormData.addForm(clsFormRef.TestHistory.GetHashCode(), "Test History", clsFormRef.TestHistory)
        End If
    End Sub

    ''' <summary>
    ''' The untyped argument is converted on assignment to the interface variable, so it must be an
    ''' instance of that interface type.
    ''' </summary>
    Public Sub DisplayByTestTypeAndSection(ByVal incoming_method_object)
        Dim asset_org_site As String
        Dim as_db_site As String
        Dim as_db_id As String
        Dim as_Type_Code As String
        Dim AssetName As String
        Dim belmemex_tech_class_id As String
        Dim test_type_id As String
        Dim belmemex_as_sect_id As String
        Dim AssetUUID As String

        Dim myInfo As methodInterfaceObjects.showTestHistoryByTestTypeAndSectionInterface

        myInfo = incoming_method_object

        asset_org_site = myInfo.AssetOrgSite
        as_db_site = myInfo.as_db_site
        as_db_id = myInfo.as_db_id
        as_Type_Code = myInfo.as_Type_Code
        AssetName = myInfo.AssetName
        belmemex_tech_class_id = myInfo.techTypeId
        test_type_id = myInfo.test_type_id
        belmemex_as_sect_id = myInfo.belmemex_as_sect_id
        AssetUUID = myInfo.AssetUUID

        ' A local form is used and stored in clsFormRef only after it has been shown.
        Dim testHistoryForm As New FormTestHistory

        testHistoryForm.Hide()

        testHistoryForm.asset_org_site = asset_org_site
        testHistoryForm.asset_UUID = AssetUUID
        testHistoryForm.setAssetInterface = AssetInterface.GetInstance()

        testHistoryForm.as_db_site = as_db_site
        testHistoryForm.as_db_id = as_db_id
        testHistoryForm.as_type_code = as_Type_Code
        testHistoryForm.AssetName = AssetName

        ' Unlike Display, no location or summary panel is copied onto this form.
        testHistoryForm.Text = testHistoryForm.Text & AssetName & "   " & asset_org_site & " : " & AssetUUID

        testHistoryForm.FormInitialize(_refs)

        _refs.UI.addform(testHistoryForm)

        ' isLoadedByAssetSummary is True only while start and Show run, and it is reset to False
        ' right after.
        testHistoryForm.isLoadedByAssetSummary = True
        testHistoryForm.start(belmemex_tech_class_id, test_type_id, belmemex_as_sect_id)
        testHistoryForm.Show()
        testHistoryForm.isLoadedByAssetSummary = False
        clsFormRef.TestHistory = testHistoryForm
        _refs.UI.openFormData.addForm(clsFormRef.TestHistory.GetHashCode(), "Test History", clsFormRef.TestHistory)
    End Sub

    ''' <summary>
    ''' Takes the ids as Integers and turns them into strings with CStr for start; for example, 12
    ''' becomes "12".
    ''' </summary>
    Public Sub DisplayByTestType(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal asset_name As String, ByVal belmemex_tech_class_id As Integer, ByVal test_type_id As Integer, ByVal belmemex_as_sect_id As Integer)
        clsFormRef.TestHistory = New FormTestHistory
        clsFormRef.TestHistory.Hide()

        clsFormRef.TestHistory.asset_org_site = asset_org_site
        clsFormRef.TestHistory.asset_UUID = asset_UUID
        clsFormRef.TestHistory.setAssetInterface = AssetInterface.GetInstance()

        clsFormRef.TestHistory.as_db_site = as_db_site
        clsFormRef.TestHistory.as_db_id = as_db_id
        clsFormRef.TestHistory.as_type_code = as_type_code
        clsFormRef.TestHistory.AssetName = asset_name

        clsFormRef.TestHistory.Text = clsFormRef.TestHistory.Text & asset_name & "   " & asset_org_site & " : " & asset_UUID

        clsFormRef.TestHistory.FormInitialize(_refs)

        _refs.UI.addform(clsFormRef.TestHistory)

        ' The same True-then-False bracketing of start and Show as in DisplayByTestTypeAndSection.
        clsFormRef.TestHistory.isLoadedByAssetSummary = True
        clsFormRef.TestHistory.start(CStr(belmemex_tech_class_id), CStr(test_type_id), CStr(belmemex_as_sect_id))
        clsFormRef.TestHistory.Show()
        clsFormRef.TestHistory.isLoadedByAssetSummary = False

        _refs.UI.openFormData.addForm(clsFormRef.TestHistory.GetHashCode(), "Test History", clsFormRef.TestHistory)
    End Sub

    Public Sub RefreshTestHistory(ByVal current_object)
        Dim current_asset_uuid As String

        ' A String is used as the asset id directly; any other value goes through ToString.
        If TypeOf current_object Is String Then
            current_asset_uuid = current_object
        Else
            ' Nothing has no ToString, so a null argument lands in the Catch and the method
            ' returns without refreshing anything.
            Try
                current_asset_uuid = current_object.ToString
            Catch ex As Exception
                Exit Sub
            End Try
        End If

        ' Every open FormTestHistory child whose asset id equals the given id is refreshed, so
        ' duplicate windows for one asset are all updated.
        For Each childFrm As Form In _refs.UI.mdichildren
            If TypeOf childFrm Is FormTestHistory Then
                Dim frmTH As FormTestHistory = DirectCast(childFrm, FormTestHistory)
                If frmTH.asset_UUID = current_asset_uuid.ToString Then
                    frmTH.refreshAssetAndGlobalCheckMenu()
                End If
            End If
        Next

    End Sub

    Public Sub SetActiveSelection(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal date_time As String, ByVal belmemex_as_sect_id As String, ByVal belmemex_as_sect_name As String, ByVal belmemex_class_name As String, ByVal test_name As String, ByVal test_type_id As String)
        'Set the active selection to the current asset so we get correct color choices for test formatting
        Try
            ' The asset row is loaded first, but the assignments below run one by one. If a later
            ' step fails, the fields already set stay set.
            Dim asset_ds As DataSet = _refs.Pdo.getAssetsList(asset_org_site, asset_UUID)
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
            ' Expects a table named "asset" with at least one row; its columns supply the name,
            ' colour, health and template values.
            With asset_ds.Tables("asset").Rows(0)
                ActiveSelection.testHistory.asset_name = .Item("user_tag_ident")
                ActiveSelection.testHistory.lc_color_code = .Item("lc_color_code")
                ActiveSelection.testHistory.belmemex_health_name = .Item("belmemex_health_name")
                ActiveSelection.testHistory.lc_health_level_id = .Item("lc_health_level_id")
                ActiveSelection.testHistory.lc_aa_tmp_id = .Item("lc_aa_tmp_id")
                ActiveSelection.testHistory.belmemex_as_type_id = .Item("belmemex_as_type_id")
            End With
            ' The summary panel comes from ActiveAsset, not from the loaded row.
            ActiveSelection.testHistory.assetSummaryPanel = ActiveAsset.assetSummaryPanel
        Catch ex As Exception
            ' Any failure in the block is logged and then shown to the user as a program error,
            ' and the method returns.
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(MultiLang.Translate("Unable to set communication for showing tests"),
                                MultiLang.Translate("Set Test History"))
            Exit Sub
        End Try
    End Sub
End Class
End Namespace
