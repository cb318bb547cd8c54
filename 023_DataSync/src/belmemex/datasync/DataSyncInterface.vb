' Serves as the entry point the host application calls for data sync, asset import, export and
' merge, probe template updates, fault zone export, site deletion and calibration file tasks. The
' caller first stores the host UI object and the network and local data objects through the
' set...Ref methods, and the folder path through setLocation; later actions read these stored
' references. Many actions check the host's active selection first: its node type and, outside
' disconnected mode, the EditInvestigation right. Most import and export paths then configure a
' FormImportExportProgress with a runType, enable its start timer, show it modally and dispose it.
' Fault zone, alert list and plant hierarchy XML are built by handing the work to clsImportExport.
Imports belmemex.util
Imports belmemex.util.FilesControl
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports DataSync.belmemex.datasync.calibration

Namespace belmemex.datasync

    ''' <summary>
    ''' GetInstance keeps one shared instance, but the constructor is public too, so each separately
    ''' built instance holds its own references and needs its own setup calls.
    ''' </summary>
    Public Class DataSyncInterface
        ''' <summary>
        ''' Created on the first GetInstance call and returned by every later call.
        ''' </summary>
        Private Shared myInstance As DataSyncInterface
        ''' <summary>
        ''' Folder path passed on unchanged to the forms and helpers created here, through their
        ''' setLocation or assemblyLocation members; it is empty until setLocation is called.
        ''' </summary>
        Friend assemblyLocation As String

        ''' <summary>
        ''' Registry of open forms, taken from OpenFormData.GetInstance in the constructor; the
        ''' visible sync form is added to it, and the hidden sync removes its own form again.
        ''' </summary>
        Public openFormData As OpenFormData

        Public Sub New()
            openFormData = OpenFormData.GetInstance
        End Sub

        ''' <summary>
        ''' Returns the shared instance, creating it on the first call; instances made with New
        ''' elsewhere are not affected.
        ''' </summary>
        Friend Shared Function GetInstance() As DataSyncInterface
            If myInstance Is Nothing Then
                myInstance = New DataSyncInterface
            End If
            Return myInstance
        End Function

        ''' <summary>
        ''' Store this before launching any action, since each form copies the value when it is
        ''' built and a later change doesn't reach forms already created.
        ''' </summary>
        Public WriteOnly Property setLocation As String
            Set(value As String)
                assemblyLocation = value
            End Set
        End Property

        ''' <summary>
        ''' The field is typed Object, so calls such as getAssetCount or CreateProbe on it are
        ''' resolved at run time through late binding.
        ''' </summary>
        Public Sub setNetworkPDORef(ByRef network_pdo As Object)
            _PDO = network_pdo
        End Sub

        Public Sub setLocalPdoRef(ByRef local_pdo As Object)
            _localPDO = local_pdo
        End Sub

        ''' <summary>
        ''' Set this before any action method, because they read _UI.activeSelection or pass _UI to
        ''' the forms they build.
        ''' </summary>
        Public Sub setUiRef(ByRef UI As Object)
            _UI = UI
        End Sub

        Public ReadOnly Property getUIRef() As Object
            Get
                Return _UI
            End Get
        End Property


        ''' <summary>
        ''' Builds a database-side calibration file from the host's "pdl" component, pairs it with
        ''' the given local file in an MceCalFileSync, and runs SyncAndSaveCalFiles. Any exception
        ''' in these steps is shown to the user through InformUser.Exception and is not passed on to
        ''' the caller.
        ''' </summary>
        Friend Sub SynchMceCalFileWithDatabase(ByVal local_mce_calibration_file As LocalCalibrationFile)


            Try
                Dim pdl = _UI.GetComponentRef("pdl")
                Dim calFileDataBase = New calibraton.MceDatabaseCalibrationFile(pdl)
                Dim calFileSync = New calibraton.MceCalFileSync(_UI, local_mce_calibration_file, calFileDataBase)
                calFileSync.SyncAndSaveCalFiles()

            Catch ex As Exception
                InformUser.Exception(MultiLang.Translate("An error occurred while attempting to synchronize the local MCE Calibration Files with those on the database server!"), ex, MultiLang.Translate("Error"))
            End Try

        End Sub

        ''' <summary>
        ''' Refuses to open without a local data object, because the sync form is wired to both the
        ''' network and the local references.
        ''' </summary>
        Friend Sub initShowDataSync()
            If (_localPDO Is Nothing) Then
                Dim txt As String
                txt = String.Format(MultiLang.Translate("No local database is attached.{0}Please use the MCEGold Utility to attach the local database in order to run a Datasync."), Environment.NewLine)
                InformUser.Info(txt, MultiLang.Translate("DataSync"))
                Exit Sub
            End If
            ' FrmDataSyncNew.formopen is a shared flag; while it is True, the form already held in
            ' _frmDataSyncNew is shown again instead of a second one being built.
            If Not FrmDataSyncNew.formopen Then
                _frmDataSyncNew = New FrmDataSyncNew
                _frmDataSyncNew.setUiRef(_UI)
                _frmDataSyncNew.setNetworkPDORef(_PDO)
                _frmDataSyncNew.setLocalPdoRef(_localPDO)
                _frmDataSyncNew.setLocation = assemblyLocation
                _frmDataSyncNew.setOpenFormData(openFormData)
                ' FormInitialize runs only after every reference and the location are set. The
                ' form is then registered under its hash code and DataSync.name and handed to the
                ' host UI.
                _frmDataSyncNew.FormInitialize()
                openFormData.addForm(_frmDataSyncNew.GetHashCode, DataSync.name, _frmDataSyncNew)
                _UI.addform(_frmDataSyncNew)
            End If
            _frmDataSyncNew.show()
        End Sub

        ''' <summary>
        ''' Runs the sync form without showing it, for the current selection. It builds an asset
        ''' DataSet, sets hiddenSync and calls FormInitialize. Nothing runs between FormInitialize
        ''' and Close, so all of the hidden form's work happens inside that call; the form is then
        ''' unregistered and disposed.
        ''' </summary>
        Friend Sub initHiddenDataSync(ByVal incoming_object As Object)
            Dim ds As DataSet
            Dim selection As Object = _UI.activeselection
            ' Stops with a notice when the host reports no selection mode.
            If selection.UISelectionmode = Nothing Then
                InformUser.NoAssetSelected("No Asset Selected", "You must first select an asset!")
                Exit Sub
            End If

            ' In multi-select mode the host's selection DataSet is copied, so the form works on
            ' its own copy. In single mode a one-row table is built from the selected asset
            ' instead.
            If selection.isMultiSelectMode Then
                ds = selection.UImultiselectiondataset.copy
            Else
                ' The table is named "item" and all eight columns are strings, so each asset
                ' property is converted to text when it is assigned to the row.
                Dim dt As New DataTable("item")
                dt.Columns.Add("asset_UUID", GetType(String))
                dt.Columns.Add("asset_org_site", GetType(String))
                dt.Columns.Add("name", GetType(String))
                dt.Columns.Add("asset_segmentsite", GetType(String))
                dt.Columns.Add("lc_health_level_id", GetType(String))
                dt.Columns.Add("as_db_site", GetType(String))
                dt.Columns.Add("as_db_id", GetType(String))
                dt.Columns.Add("as_type_code", GetType(String))

                ds = New DataSet
                ds.Tables.Add(dt)

                Dim dr As DataRow = dt.NewRow
                dr("asset_UUID") = selection.asset.asset_UUID
                dr("asset_org_site") = selection.asset.asset_org_site
                dr("name") = selection.asset.name
                dr("asset_segmentsite") = selection.asset.asset_segmentsite
                dr("lc_health_level_id") = selection.asset.lc_health_level_id
                dr("as_db_site") = selection.asset.as_db_site
                dr("as_db_id") = selection.asset.as_db_id
                dr("as_type_code") = selection.asset.as_type_code
                dt.Rows.Add(dr)
                ' AcceptChanges marks the new row as Unchanged, so the form receives it as a
                ' loaded row rather than a pending addition.
                ds.AcceptChanges()
            End If

            Dim frmdsn As New FrmDataSyncNew
            frmdsn.hiddenSync = True
            frmdsn.setAssetDS = ds
            frmdsn.setUiRef(_UI)
            frmdsn.setNetworkPDORef(_PDO)
            frmdsn.setLocalPdoRef(_localPDO)
            frmdsn.setLocation = assemblyLocation
            frmdsn.setOpenFormData(openFormData)
            frmdsn.FormInitialize()
            ' After Close, the shared formopen flag is cleared and the registry entry removed.
            ' This way a later initShowDataSync builds a fresh form instead of trying to reuse
            ' this disposed one.
            frmdsn.Close()
            FrmDataSyncNew.formopen = False
            openFormData.removeForm(frmdsn.GetHashCode())
            frmdsn.Dispose()
            selection = Nothing

        End Sub

        ''' <summary>
        ''' Exports the selected asset to a .pdp file, or several selected assets into a folder. In
        ''' any mode other than Disconnected, the EditInvestigation right is required first.
        ''' </summary>
        Friend Sub initpdmaSingleAssetExport()
            Dim selection = _UI.activeSelection

            If selection.appMode <> AppMode.Disconnected Then
                If selection.agentrights.checkRights(agentRightsEnum.EditInvestigation) = False Then
                    InformUser.Info(MultiLang.Translate("You do not have sufficient rights to export assets."), MultiLang.Translate("Insufficient Rights"))
                    Exit Sub
                End If
            End If

            If selection.nodeType <> "asset" Then
                InformUser.NoAssetSelected(MultiLang.Translate("Single Asset Export"), "You must first select an asset!")
                Exit Sub
            End If

            ' Multi-select export goes ahead only when enterpriseOverride accepts the licence's
            ' EnterpriseID. It then passes the whole selection DataSet and a folder to
            ' runType.MultiExport.
            If selection.isMultiSelectMode Then
                If Not enterpriseOverride.isIDAEnterpriseOverride(_UI.Licensing.EnterpriseID) Then
                    InformUser.Info(MultiLang.Translate("Assets can only be exported one at a time"), MultiLang.Translate("Single Asset Export"))
                    Exit Sub
                End If
                Dim dialog As New FolderBrowserDialog
                If dialog.ShowDialog = DialogResult.OK Then
                    Dim exporter As New FormImportExportProgress
                    exporter.setUiRef(_UI)
                    exporter.setpdoRef(_PDO)
                    exporter.setLocation = assemblyLocation
                    exporter.dsMultiAssets = selection.UIMultiSelectionDataSet
                    exporter.SavePath = dialog.SelectedPath
                    exporter.appMode = FormImportExportProgress.runType.MultiExport
                    exporter.TimerStart.Enabled = True
                    exporter.ShowDialog()
                    exporter.Dispose()
                End If
            Else
                Dim asset_uuid As String = selection.asset.asset_UUID
                Dim asset_org_site As String = selection.asset.asset_org_site
                Dim tre_uuid As Integer
                Dim defaultFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

                Try

                    ' A count of 0 from getAssetCount ends the export quietly with no message. An
                    ' exception ends it with a server-connection warning instead.
                    tre_uuid = _PDO.getAssetCount(asset_org_site, asset_uuid)
                    If tre_uuid = 0 Then
                        Exit Sub
                    End If
                Catch ex As Exception
                    InformUser.Warning(MultiLang.Translate("Could not gather information on the Asset."), MultiLang.Translate("Server connection"))
                    Exit Sub
                End Try

                Dim dialog = New SaveFileDialog()
                dialog.DefaultExt = "pdp"
                dialog.CheckFileExists = False
                dialog.Filter = "pdp files (*.pdp)|*.pdp|All files (*.*)|*.*"
                dialog.Title = "Create Export File"
                Dim asset_name As String = selection.asset.name
                ' The asset name goes through FilesControl.FileNameCheck before it is used. For
                ' example, name "Pump1" with uuid "A7" suggests "asset_Pump1_A7.pdp" in My
                ' Documents.
                FilesControl.FileNameCheck(asset_name)
                dialog.FileName = Path.Combine(defaultFolderPath, "asset_" & asset_name & "_" & asset_uuid & ".pdp")
                If dialog.ShowDialog() = DialogResult.OK Then
                    Dim exporter As New FormImportExportProgress
                    exporter.setUiRef(_UI)
                    exporter.setpdoRef(_PDO)
                    exporter.setLocation = assemblyLocation
                    exporter.AssetOrgSite = asset_org_site
                    exporter.AssetUUID = asset_uuid
                    exporter.SavePath = dialog.FileName
                    exporter.appMode = FormImportExportProgress.runType.Export
                    ' The timer is enabled before ShowDialog, so the form can start the export
                    ' from a timer tick once its modal loop runs. ShowDialog returns only when the
                    ' form closes, and the form is then disposed.
                    exporter.TimerStart.Enabled = True
                    exporter.ShowDialog()
                    exporter.Dispose()
                End If

            End If
            selection = Nothing
        End Sub

        ''' <summary>
        ''' Opens the PDP export settings dialog under the same rights check as export. It doesn't
        ''' look at the node type.
        ''' </summary>
        Friend Sub initBelmemexAssetExportSettings()
            Dim selection = _UI.activeSelection

            If selection.appMode <> AppMode.Disconnected Then
                If selection.agentrights.checkRights(agentRightsEnum.EditInvestigation) = False Then
                    InformUser.Info(MultiLang.Translate("You do not have sufficient rights to export assets."), MultiLang.Translate("Insufficient Rights"))
                    Exit Sub
                End If
            End If
            Dim exporter As New FormPDPExportSettings
            exporter.setUiRef(_UI)
            exporter.setPdoRef(_PDO)
            exporter.setLocation = assemblyLocation
            exporter.formInitialize()
            exporter.ShowDialog()
            exporter.Dispose()

            selection = Nothing
        End Sub

        ''' <summary>
        ''' Imports one .pdp file as a new asset under the selected folder (a segment node). The
        ''' order is: rights check through DoesUserHaveRightsToSync, node type check, file pick,
        ''' then a Yes/No confirmation.
        ''' </summary>
        Friend Sub initpdmaSingleAssetImport()
            If DoesUserHaveRightsToSync() = False Then
                Exit Sub
            End If
            Dim selection = _UI.activeSelection
            If selection.nodeType <> "segment" Then
                InformUser.Warning(MultiLang.Translate("Please Select a Folder"), MultiLang.Translate("Single Asset Import"))
                Exit Sub
            End If
            Dim dialog = New OpenFileDialog()
            dialog.Filter = "pdp files (*.pdp)|*.pdp|All files (*.*)|*.*"
            dialog.Title = "Open Import File"
            If dialog.ShowDialog() = DialogResult.OK Then
                If MessageBox.Show(MultiLang.Translate("Do you want to Import Asset into this Location - ") & selection.segment.name, MultiLang.Translate("Single Asset Import"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim importer As New FormImportExportProgress
                    importer.setUiRef(_UI)
                    importer.setpdoRef(_PDO)
                    importer.setLocation = assemblyLocation
                    importer.SegmentSite = selection.segment.segment_site
                    importer.SegmentUUID = selection.segment.segment_uuid
                    importer.SavePath = dialog.FileName
                    importer.appMode = FormImportExportProgress.runType.Import
                    importer.TimerStart.Enabled = True
                    importer.ShowDialog()
                    importer.Dispose()
                End If
            End If
            selection = Nothing
        End Sub

        ''' <summary>
        ''' Same flow as initpdmaSingleAssetImport, but a folder path goes into SavePath with
        ''' runType.ImportFromFolder.
        ''' </summary>
        Friend Sub initpdmaSingleAssetImportFromFolder()
            If DoesUserHaveRightsToSync() = False Then
                Exit Sub
            End If
            Dim selection = _UI.activeSelection
            If selection.nodeType <> "segment" Then
                InformUser.Warning(MultiLang.Translate("Please Select a Folder"), MultiLang.Translate("Single Asset Import"))
                Exit Sub
            End If

            Dim dialog As New FolderBrowserDialog
            If dialog.ShowDialog() = DialogResult.OK Then
                If MessageBox.Show(MultiLang.Translate("Do you want to Import Asset into this Location - ") & selection.segment.name, MultiLang.Translate("Single Asset Import"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim importer As New FormImportExportProgress
                    importer.setUiRef(_UI)
                    importer.setpdoRef(_PDO)
                    importer.setLocation = assemblyLocation
                    importer.SegmentSite = selection.segment.segment_site
                    importer.SegmentUUID = selection.segment.segment_uuid
                    importer.SavePath = dialog.SelectedPath
                    importer.appMode = FormImportExportProgress.runType.ImportFromFolder
                    importer.TimerStart.Enabled = True
                    importer.ShowDialog()
                    importer.Dispose()
                End If

            End If
            selection = Nothing
        End Sub

        ''' <summary>
        ''' Handles .pdp paths dropped onto the host. One confirmation covers all of them, and the
        ''' whole array goes to the progress form as MultiImport.
        ''' </summary>
        Friend Sub initpdmaPDPDragDrop(ByVal pdp_full_paths_array() As String)

            Dim insert_location_message As String
            ' The prompt wording depends on the count. For example, 3 paths give "Do you want to
            ' Import these 3 Assets into this Location - " followed by the segment name. An empty
            ' array also takes the plural branch, with 0.
            If pdp_full_paths_array.Length = 1 Then
                insert_location_message = MultiLang.Translate("Do you want to Import Asset into this Location - ")
            Else
                insert_location_message = MultiLang.TranslateFormat("Do you want to Import these {0} Assets into this Location - ", CObj(pdp_full_paths_array.Length))
            End If

            If DoesUserHaveRightsToSync() = False Then
                Exit Sub
            End If
            Dim selection = _UI.activeSelection
            If selection.nodeType <> "segment" Then
                InformUser.Warning(MultiLang.Translate("Please Select a Folder"), MultiLang.Translate("Asset Import"))
                Exit Sub
            End If

            If MessageBox.Show(insert_location_message & selection.segment.name, MultiLang.Translate("Asset Import"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim importer As New FormImportExportProgress
                importer.setUiRef(_UI)
                importer.setpdoRef(_PDO)
                importer.setLocation = assemblyLocation
                importer.SegmentSite = selection.segment.segment_site
                importer.SegmentUUID = selection.segment.segment_uuid
                importer.multipleImportFilePath = pdp_full_paths_array
                importer.appMode = FormImportExportProgress.runType.MultiImport
                importer.TimerStart.Enabled = True
                importer.ShowDialog()
                importer.Dispose()
            End If


            selection = Nothing
        End Sub


        ''' <summary>
        ''' Imports test data from a .pdp file into the selected asset rather than creating a new
        ''' asset. The progress form gets both the segment and the asset keys, with
        ''' runType.ImportMerge.
        ''' </summary>
        Friend Sub initpdmaSingleAssetImportAndMerge()
            If DoesUserHaveRightsToSync() = False Then
                Exit Sub
            End If
            Dim selection = _UI.activeSelection
            If selection.nodeType <> "asset" Then
                InformUser.Warning(MultiLang.Translate("Please Select an Asset"), MultiLang.Translate("Single Asset Import And Merge"))
                Exit Sub
            End If
            Dim dialog = New OpenFileDialog()
            dialog.Filter = "pdp files (*.pdp)|*.pdp|All files (*.*)|*.*"
            dialog.Title = "Open Import File"
            If dialog.ShowDialog() = DialogResult.OK Then
                If MessageBox.Show(MultiLang.Translate("Do you want to Import Test Data into this Asset - ") & selection.asset.name, MultiLang.Translate("Single Asset Import"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim importer As New FormImportExportProgress
                    importer.setUiRef(_UI)
                    importer.setpdoRef(_PDO)
                    importer.setLocation = assemblyLocation
                    importer.SegmentSite = selection.segment.segment_site
                    importer.SegmentUUID = selection.segment.segment_uuid
                    importer.AssetOrgSite = selection.asset.asset_org_site
                    importer.AssetUUID = selection.asset.asset_UUID
                    importer.SavePath = dialog.FileName
                    importer.appMode = FormImportExportProgress.runType.ImportMerge
                    importer.TimerStart.Enabled = True
                    importer.ShowDialog()
                    importer.Dispose()
                End If
            End If
            selection = Nothing
        End Sub

        ''' <summary>
        ''' Shared gate for the import paths. In any mode other than Disconnected, a missing
        ''' EditInvestigation right shows a message and returns False; in disconnected mode it
        ''' returns True without checking.
        ''' </summary>
        Private Function DoesUserHaveRightsToSync() As Boolean
            If _UI.activeSelection.appMode <> AppMode.Disconnected Then
                If _UI.activeselection.agentrights.checkRights(agentRightsEnum.EditInvestigation) = False Then
                    InformUser.Info(MultiLang.Translate("You do not have sufficient rights to import assets."), MultiLang.Translate("Insufficient Rights"))
                    Return False
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Hands off to the host's AssetManager component by passing the method name
        ''' "mergeAssetDialogBox" as a string.
        ''' </summary>
        Friend Sub initmergeAssetDialogBox()
            Dim assetManager = _UI.getComponentRef("AssetManager")
            assetManager.methodInterface("mergeAssetDialogBox")
        End Sub

        ''' <summary>
        ''' Runs a merge of the given DataSet through the progress form. With is_network_connection
        ''' False, it works against the local data object and sets refreshWindows False. The default
        ''' of True uses the network object.
        ''' </summary>
        Friend Sub initpdmaSingleAssetMerge(ByRef asset_merge_dataset As DataSet, Optional ByVal is_network_connection As Boolean = True)
            Dim importer As New FormImportExportProgress
            importer.setUiRef(_UI)
            If is_network_connection Then
                importer.setpdoRef(_PDO)
            Else
                importer.setpdoRef(_localPDO)
                importer.refreshWindows = False
            End If

            importer.setLocation = assemblyLocation
            importer.dsAssetMerge = asset_merge_dataset
            importer.appMode = FormImportExportProgress.runType.Merge
            importer.TimerStart.Enabled = True
            importer.ShowDialog()
            importer.Dispose()
        End Sub

        ''' <summary>
        ''' Adds server probe templates for local probes that the server has neither as a test probe
        ''' nor as a template. It then sends the template table to CreateProbe in a single call.
        ''' </summary>
        Friend Sub initUpdateServerProbes(ByRef local_probes_dataset As DataSet)
            Dim network_probe_dataset As DataSet = New DataSet
            Dim network_probe_template As DataSet = New DataSet
            Dim new_probe_id As Integer

            Dim local_probe_row, network_template_row As DataRow
            Dim network_probe_rows() As DataRow

            ' Reads Modular from the first row of the selected component's emax table. A value of
            ' 1 renames the caller's first table to Current_Cal, which is the name the loop below
            ' looks up. With any other value, a table named Current_Cal must already exist, or the
            ' loop throws.
            new_probe_id = _UI.activeSelection.TechComponent.tables("emax").rows(0).item("Modular")

            If new_probe_id = 1 Then
                local_probes_dataset.Tables(0).TableName = "Current_Cal"
            End If

            network_probe_dataset = _PDO.getTestProbeDataset
            network_probe_template = _PDO.getTestProbeTemplate

            For Each local_probe_row In local_probes_dataset.Tables("Current_Cal").Rows()
                ' The filter joins probe_id with INT_PROBE_INDEX as is; for example, index 7 gives
                ' "probe_id = 7". A probe found among the server test probes is skipped.
                network_probe_rows = network_probe_dataset.Tables("q_belmemex_test_probe").Select("probe_id = " & local_probe_row("INT_PROBE_INDEX"))
                If network_probe_rows.Length = 0 Then
                    '   Make sure a template exists
                    network_probe_rows = network_probe_template.Tables("q_belmemex_probe_tmp").Select("probe_id = " & local_probe_row("INT_PROBE_INDEX"))
                    If network_probe_rows.Length = 0 Then
                        '   Create a probe template
                        network_template_row = network_probe_template.Tables("q_belmemex_probe_tmp").NewRow
                        network_template_row("probe_id") = local_probe_row("INT_PROBE_INDEX")
                        network_template_row("name") = local_probe_row("TXT_PROBE_NAME")
                        ' lc_IsPending is 1 only when the host's selection reports AppMode.Import,
                        ' and 0 in every other mode.
                        If _UI.activeselection.appMode = AppMode.Import Then
                            network_template_row("lc_IsPending") = 1
                        Else
                            network_template_row("lc_IsPending") = 0
                        End If
                        ' New rows go into the same template table that later lookups search. So a
                        ' repeated INT_PROBE_INDEX further on finds the row just added and isn't
                        ' added a second time.
                        network_probe_template.Tables("q_belmemex_probe_tmp").Rows.Add(network_template_row)
                    End If
                End If
            Next
            ' The count includes the templates already fetched from the server as well as the new
            ' rows. So CreateProbe runs whenever the template table is not empty, not only when
            ' rows were added.
            If network_probe_template.Tables("q_belmemex_probe_tmp").Rows.Count > 0 Then
                Dim dummy_ds As New DataSet
                _PDO.CreateProbe(network_probe_template, dummy_ds, _UI.activeSelection.site.site_code)
            End If
        End Sub

        ''' <summary>
        ''' Exports fault zone XML for the selected asset. An asset count of 0 ends the method
        ''' quietly; an exception from getAssetCount is ignored, and the method continues.
        ''' </summary>
        Friend Sub initpdmaFaultzoneExport()
            If _UI.activeSelection.nodeType <> "asset" Then
                InformUser.NoAssetSelected(MultiLang.Translate("Single Asset Export"), "You must first select an asset!")
                Exit Sub
            End If
            Dim asset_uuid As String = _UI.activeSelection.asset.asset_UUID
            Dim asset_org_site As String = _UI.activeSelection.asset.asset_org_site
            Dim asset_name As String = _UI.activeSelection.asset.name
            Dim tre_uuid As Integer
            Dim defaultFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

            Try
                tre_uuid = _PDO.getAssetCount(asset_org_site, asset_uuid)
                If tre_uuid = 0 Then
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            ' Starts at -1; only a value above 0 after getLatestTestsByAssetList opens the save
            ' dialog. Otherwise the No Data message is shown.
            Dim trend_uuid As Integer = -1
            _PDO.getLatestTestsByAssetList(asset_org_site, asset_uuid, "", True, trend_uuid)

            If trend_uuid > 0 Then
                Dim dialog = New SaveFileDialog()
                dialog.DefaultExt = "pdp"
                dialog.CheckFileExists = False
                dialog.InitialDirectory = defaultFolderPath
                dialog.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
                dialog.Title = MultiLang.Translate("Create Export File")
                dialog.FileName = Path.Combine(defaultFolderPath, "faultzones_" & asset_name & "_" & asset_uuid & ".xml")
                If dialog.ShowDialog() = DialogResult.OK Then
                    ' DoEvents processes pending window messages, so the closed save dialog is
                    ' repainted away before the export runs on this thread.
                    Windows.Forms.Application.DoEvents()
                    Dim exporter As New clsImportExport(_UI, assemblyLocation, _PDO)
                    exporter.ExportFaultZones(dialog.FileName)
                End If
            Else
                InformUser.Info(MultiLang.Translate("No test data exists to build a FaultZone Analysis for this asset."), MultiLang.Translate("No Data"))
            End If
        End Sub


        ''' <summary>
        ''' Builds reference objects from the host UI and shows the calibration file manager without
        ''' blocking. Show returns at once, so this method doesn't wait for the manager to close.
        ''' </summary>
        Friend Sub ShowCalFileManager()
            Dim referenceObject As ReferenceObjects = ReferenceObjects.CreateReferenceObject(_UI)
            Dim calFileManager = New Global.DataSync.belmemex.datasync.calibration.CalFileManager(referenceObject)
            calFileManager.Show()

        End Sub


        ''' <summary>
        ''' Deletes the selected site and all its data after a Yes confirmation; a site node must be
        ''' selected. The progress dialog is wired to the network data object and starts from
        ''' Timer_DeleteSite once it is shown modally.
        ''' </summary>
        Friend Sub initpdmaremovesite()

            If _UI.activeSelection.nodeType <> "site" Then
                InformUser.Warning(MultiLang.Translate("Please Select an Active Site"), MultiLang.Translate("Delete Site"))
                Exit Sub
            End If

            Dim site_name As String = _UI.activeSelection.site.site_name
            Dim site_code As String = _UI.activeSelection.site.site_code

            If MessageBox.Show(MultiLang.TranslateFormat("You are about to delete Site {0}. THIS WILL DELETE ALL THE DATA TIED TO THAT SITE. Do you wish to continue?", site_name), MultiLang.Translate("Delete Site"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Dim dialog = New FormDeleteSiteProgress
                dialog.assemblyLocation = assemblyLocation
                dialog.site_code = site_code
                dialog.site_name = site_name
                dialog.setPDORef(_PDO)
                dialog.initialize()
                dialog.Timer_DeleteSite.Enabled = True
                dialog.ShowDialog()
                dialog.Dispose()
            End If

        End Sub


        ''' <summary>
        ''' Imports a CSV file into the selected asset with runType.MIT1020Import. The path goes
        ''' into FilePath, not into SavePath as the .pdp imports use, and the asset name is passed
        ''' as well.
        ''' </summary>
        Friend Sub initMIT1020PIImport()
            Dim selection = _UI.activeSelection
            If selection.nodeType <> "asset" Then
                InformUser.Warning(MultiLang.Translate("Please Select an Asset"), MultiLang.Translate("Megger MIT1020 Import"))
                Exit Sub
            End If
            Dim defaultFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim dialog = New OpenFileDialog()
            dialog.InitialDirectory = defaultFolderPath
            dialog.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*"
            dialog.Title = MultiLang.Translate("Open MIT1020 File")
            If dialog.ShowDialog() = DialogResult.OK Then
                If MessageBox.Show(MultiLang.TranslateFormat("Do you want to Import MIT1020 Data into this Asset - {0}", selection.asset.name), MultiLang.Translate("Megger MIT1020 Import"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim importer As New FormImportExportProgress
                    importer.setUiRef(_UI)
                    importer.setpdoRef(_PDO)
                    importer.setLocation = assemblyLocation
                    importer.AssetOrgSite = selection.asset.asset_org_site
                    importer.AssetUUID = selection.asset.asset_UUID
                    importer.AssetName = selection.asset.name
                    importer.FilePath = dialog.FileName
                    importer.appMode = FormImportExportProgress.runType.MIT1020Import
                    importer.TimerStart.Enabled = True
                    importer.ShowDialog()
                    importer.Dispose()
                End If
            End If
            selection = Nothing
        End Sub


        ''' <summary>
        ''' Returns the XML through the ByRef string. CreateFaultExportXML fills a DataSet named
        ''' ResultData, and GetXml serializes it with ResultData as the root element.
        ''' </summary>
        Friend Sub getCreateFaultExportXML(ByRef fault_zones As String, ByVal faultzone_dataset As DataSet)
            Dim fault = New clsImportExport
            Dim fault_ds As New DataSet
            fault_ds.DataSetName = "ResultData"
            fault.CreateFaultExportXML(fault_ds, faultzone_dataset)
            fault_zones = fault_ds.GetXml()
        End Sub

        ''' <summary>
        ''' Imports an asset from an XML file into the selected folder with runType.ImportXML. It
        ''' repeats the rights check inline instead of calling DoesUserHaveRightsToSync, with the
        ''' same outcome.
        ''' </summary>
        Friend Sub initBelmemexXMLAssetImport()
            Dim selection = _UI.activeSelection
            If selection.appMode <> AppMode.Disconnected Then
                If _UI.activeselection.agentrights.checkRights(agentRightsEnum.EditInvestigation) = False Then
                    InformUser.Info(MultiLang.Translate("You do not have sufficient rights to import assets."), MultiLang.Translate("Insufficient Rights"))
                    Exit Sub
                End If
            End If
            If selection.nodeType <> "segment" Then
                InformUser.Warning(MultiLang.Translate("Please Select an Folder"), MultiLang.Translate("Single Asset Import"))
                Exit Sub
            End If
            Dim dialog = New OpenFileDialog()
            dialog.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
            dialog.Title = "Open Import File"
            If dialog.ShowDialog() = DialogResult.OK Then
                If MessageBox.Show(MultiLang.Translate("Do you want to Import Asset into this Location - ") & selection.segment.name, MultiLang.Translate("Single Asset Import"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim importer As New FormImportExportProgress
                    importer.setUiRef(_UI)
                    importer.setpdoRef(_PDO)
                    importer.setLocation = assemblyLocation
                    importer.SegmentSite = selection.segment.segment_site
                    importer.SegmentUUID = selection.segment.segment_uuid
                    importer.AssetOrgSite = selection.asset.asset_org_site
                    importer.AssetUUID = selection.asset.asset_UUID
                    importer.SavePath = dialog.FileName
                    importer.appMode = FormImportExportProgress.runType.ImportXML
                    importer.TimerStart.Enabled = True
                    importer.ShowDialog()
                    importer.Dispose()
                End If

            End If
            selection = Nothing
        End Sub


        ''' <summary>
        ''' A new clsImportExport, given no data object, builds the alert list XML. alert_xml_name
        ''' defaults to getAlertList.xml.
        ''' </summary>
        Friend Function getCreateAlertListServerFaultExportXML(ByVal faultzone_dataset As DataSet,
                                                               ByVal repository_path As String,
                                                               ByVal template_parent_path As String,
                                                               Optional ByVal alert_xml_name As String = "getAlertList.xml") As XmlDocument
            Dim fault = New clsImportExport
            Dim xml_doc As XmlDocument = fault.CreateAlertListServerFaultExportXML(faultzone_dataset, repository_path, template_parent_path, alert_xml_name)
            Return xml_doc
        End Function

        ''' <summary>
        ''' Sets the network data object on clsImportExport before the call. site_name and
        ''' new_asset_entry_dataset are passed through unchanged and default to an empty string and
        ''' Nothing.
        ''' </summary>
        Friend Function getPlantHierarchy(ByVal get_full_hierarchy As Boolean,
                                                               ByVal repository_path As String,
                                                               ByVal template_parent_path As String,
                                                               Optional ByVal site_name As String = "",
                                                               Optional ByVal new_asset_entry_dataset As DataSet = Nothing) As XmlDocument

            Dim fault As New clsImportExport
            fault.setpdoRef(_PDO)
            Dim xml_doc As XmlDocument = fault.getPlantHierarchy(get_full_hierarchy, repository_path, template_parent_path, site_name, new_asset_entry_dataset)
            Return xml_doc
        End Function

#Region "BELMEMEX Local references"
        ''' <summary>
        ''' The network data object, which the import, export and delete actions use; merge switches
        ''' to _localPDO only when asked to.
        ''' </summary>
        Private _PDO As Object
        ''' <summary>
        ''' Nothing here means no local database is attached, and initShowDataSync then refuses to
        ''' open.
        ''' </summary>
        Private _localPDO As Object
        Private _UI As Object
        ''' <summary>
        ''' Typed Object, so the sync form's members are bound at run time. It holds the last form
        ''' built by initShowDataSync, which is reused while formopen stays True.
        ''' </summary>
        Private _frmDataSyncNew As Object
#End Region
    End Class
End Namespace
