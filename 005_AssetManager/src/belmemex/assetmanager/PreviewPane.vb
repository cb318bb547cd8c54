' Builds the preview pane's last-test headers, the nameplate panel and the test-history launch for
' the selected asset. GetLastMceTestTakenText and GetLastEmaxTestTakenText fetch an asset summary
' when none is passed, and refresh the shared last-test dataset from it. GetLastTestDate reads
' that dataset. OpenTestHistoryForTechType relies on it too, so one of the header methods must run
' first for the current asset. Otherwise the lookup fails and the user gets the generic error
' message. Tech type 1 is MCE, and the EMax header passes 2.
Imports belmemex.util
Imports belmemex.util.selection

Namespace belmemex.assetmanager
Public Class PreviewPane

    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Last-test-date dataset, replaced on every header call and read by GetLastTestDate; Nothing
    ''' until the first header call.
    ''' </summary>
    Private _dsSelectedAssetLastTestDS As DataSet

    Public Sub New(ByRef references As ReferenceObjects)
        _refs = references
    End Sub

    Public Sub OpenTestHistoryForTechType(techTypeId As Integer)

        Try

            ' Late-bound access, so a selection without these members throws and lands in the
            ' Catch below.
            Dim asset As Object = _refs.UI.activeselection
            Dim assetUUID As String = asset.asset.asset_UUID
            Dim assetOrgSite As String = asset.asset.asset_org_site
            Dim assetName As String = asset.asset.name
            Dim assetSiteName As String = asset.asset.as_db_site
            Dim assetDbId As String = asset.asset.as_db_id
            Dim assetTypeCode As String = asset.asset.as_type_code

            ' The same last test date is passed as both range bounds, narrowing the query to the
            ' asset's latest test of this tech type.
            Dim timeSpan As String = GetLastTestDate(assetUUID, techTypeId)
            Dim ds As DataSet = _refs.Pdo.getTestEventsByAssetList(assetOrgSite, assetUUID, techTypeId, , , , timeSpan, timeSpan, False, 1)
            If ds.Tables(0).Rows.Count > 0 Then
                ' The first returned row supplies the test type and section that the history view
                ' opens on.
                Dim row As DataRow = ds.Tables(0).Select()(0)
                Dim historyInterface As New methodInterfaceObjects.showTestHistoryByTestTypeAndSectionInterface
                historyInterface.AssetOrgSite = assetOrgSite
                historyInterface.AssetUUID = assetUUID
                historyInterface.as_db_site = assetSiteName
                historyInterface.as_db_id = assetDbId
                historyInterface.as_Type_Code = assetTypeCode
                historyInterface.AssetName = assetName
                historyInterface.techTypeId = techTypeId
                historyInterface.test_type_id = row("test_type_id")
                historyInterface.belmemex_as_sect_id = row("belmemex_as_sect_id")

                AssetInterface.GetInstance.showTestHistoryByTestTypeAndSectionInterface(historyInterface)
            Else
                ' Any tech type other than 1 gets the EMax message.
                If techTypeId = 1 Then
                    InformUser.Info(MultiLang.Translate("No MCE test data exists for the selected asset."), MultiLang.Translate("No Test Data"))
                Else
                    InformUser.Info(MultiLang.Translate("No EMax test data exists for the selected asset."), MultiLang.Translate("No Test Data"))
                End If
            End If
            asset = Nothing
        Catch ex As Exception
            Debug.DisplayError(ex)
            InformUser.Exception(MultiLang.Translate("An error occurred while attempting to open the test history."))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first matching row's Latest_Test_Date, or Nothing when the asset has no row for
    ''' that tech class; callers treat Nothing as "no test".
    ''' </summary>
    Public Function GetLastTestDate(assetUUID As String, techTypeId As Integer) As String
        Dim filter As String = String.Format("asset_UUID='{0}' AND belmemex_tech_class_id ='{1}'", assetUUID, techTypeId)
        Dim rows() As DataRow = _dsSelectedAssetLastTestDS.Tables("q_belmemex_last_test_date_by_asset_health").Select(filter)

        If rows.Length > 0 Then
            Return rows(0)("Latest_Test_Date")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps the first 19 characters (the length of a "yyyy-MM-dd HH:mm:ss" text), dropping any
    ''' fraction or offset after them. The result is then converted for display; input shorter than
    ''' 19 characters throws.
    ''' </summary>
    Public Function FormatRawDateString(rawDate As String) As String
        Dim returnStr As String = rawDate.Substring(0, 19)
        Return BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(returnStr))
    End Function

    Public Function GetLastMceTestTakenText(selection_id As String, Optional ByVal summaryDatasetDS As DataSet = Nothing, Optional ByRef testFound As Boolean = False) As String

        ' A caller that already holds the summary can pass it and skip this fetch; the fetch uses
        ' the active selection's org site.
        If summaryDatasetDS Is Nothing Then
            summaryDatasetDS = _refs.Pdo.getBelmeMexAssetSummaryList(_refs.UI.activeselection.asset.asset_org_site, selection_id)
        End If
        _dsSelectedAssetLastTestDS = _refs.Pdo.getAssetLastTestDateByHealthLevel(True, , summaryDatasetDS)

        ' selection_id is matched against asset_UUID; testFound is reported back through ByRef so
        ' callers can tell a real date from the "No MCE" text.
        Dim lastTestDate As String = GetLastTestDate(selection_id, 1)
        If lastTestDate Is Nothing Then
            lastTestDate = MultiLang.Translate("No MCE")
            testFound = False
        Else
            lastTestDate = FormatRawDateString(lastTestDate)
            testFound = True
        End If

        Dim toolWindowHeaderText As String = String.Format(MultiLang.Translate("Last MCE Test: {0}{1}"), Environment.NewLine, lastTestDate)

        Return toolWindowHeaderText
    End Function

    ''' <summary>
    ''' Same flow as the MCE version, but with tech class 2 and EMax texts.
    ''' </summary>
    Public Function GetLastEmaxTestTakenText(selectionId As String, Optional ByVal summaryDatasetDS As DataSet = Nothing, Optional ByRef testFound As Boolean = False) As String

        If summaryDatasetDS Is Nothing Then
            summaryDatasetDS = _refs.Pdo.getBelmeMexAssetSummaryList(_refs.UI.activeselection.asset.asset_org_site, selectionId)
        End If
        _dsSelectedAssetLastTestDS = _refs.Pdo.getAssetLastTestDateByHealthLevel(True, , summaryDatasetDS)

        Dim lastTestDate As String = GetLastTestDate(selectionId, 2)
        If lastTestDate Is Nothing Then
            lastTestDate = MultiLang.Translate("No Emax")
            testFound = False

        Else
            lastTestDate = FormatRawDateString(lastTestDate)
            testFound = True
        End If

        Dim toolWindowHeaderText As String = String.Format(MultiLang.Translate("Last EMax Test: {0}{1}"), Environment.NewLine, lastTestDate)

        Return toolWindowHeaderText
    End Function

    Public Function BuildNameplate(assetOrgSite As String, assetUUID As String) As Panel

        ' The variable starts as Nothing, so the summary is always fetched here.
        Dim assetSummaryDS As DataSet = Nothing

        If assetSummaryDS Is Nothing Then
            assetSummaryDS = _refs.Pdo.getBelmeMexAssetSummaryList(assetOrgSite, assetUUID)
        End If
        Return BuildNameplate(assetSummaryDS)
    End Function

    Public Function BuildNameplate(assetSummaryDS As DataSet, Optional ByRef assetSummaryPanel As Object = Nothing) As Panel

        Dim panel_assetSummary As Panel = New Panel
        ' The freshly created Panel above is replaced by the one this call returns.
        panel_assetSummary = Spreads.CreateNamePlatePanel(_refs.UI, assetSummaryDS, True, True, True, , True, assetSummaryPanel)
        panel_assetSummary.Controls(0).BackColor = Color.Transparent
        panel_assetSummary.Dock = DockStyle.Fill

        panel_assetSummary.Tag = "nameplate"
        ' The first child control is assumed to be the spread grid; the two label/value columns
        ' get fixed widths of 75 and 117.
        Dim myControl As FarPoint.Win.Spread.FpSpread = panel_assetSummary.Controls(0)
        myControl.Sheets(0).Columns(0).Width = 75
        myControl.Sheets(0).Columns(1).Width = 117
        ' Lets pending window messages be processed before the panel is handed back.
        Application.DoEvents()

        Return panel_assetSummary

    End Function

End Class
End Namespace
