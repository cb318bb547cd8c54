' Imports asset packages into the application from zip archives or from an already unpacked
' directory, showing progress on a FormImportExportProgress form. The UI and data objects are held
' as late-bound Object references, so members such as activeSelection.appMode and
' connectToken.IsWebServices resolve at runtime. Export filter settings come from an XML options
' file beside the assembly and load once both the UI reference and the location are set. Each
' import path clears and fills TempDir, checks the package with TestPackageVersion, then hands off
' to importAssetFromDirectory with a clsLogging instance that records the outcome.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Deployment.Application
Imports DataSync.BELMEMEX_DLL
Imports belmemex.util
Imports System.IO

Partial Public Class clsImportExport

    Private _pdo As Object
    Private _ui As Object
    Private _assemblyLocation As String
    ''' <summary>
    ''' Set only by the directory import, which has no temp folder to unpack into.
    ''' </summary>
    Private _sourceFolder As String 'added to resolve all file paths to a uniform source folder.
    Private _importPDPDBVersion As String = ""

    Private _syncOptionsXMLName As String = "sync_options.xml"

    ''' <summary>
    ''' Default export cap in kilobytes, replaced by max_data_usage_in_mbs * 1000 from the options
    ''' file; a value of 25 there gives 25000.
    ''' </summary>
    Private _defaultsMaxPDPExportSizeInKiloBytes As Long = 10000
    Private _currentExportSize As Long = 0
    ''' <summary>
    ''' Keeps the options file from being read more than once; GUIDResults mode sets it without
    ''' reading the file.
    ''' </summary>
    Private _pdpExportSettingsLoaded As Boolean = False

    ' pdp filter test values
    Private _testFilterTestIDs As String = ""
    Private _testFilterTechClass As String = ""
    Private _testFilterGetTopTests As String = ""
    Private _testFilterTestOrigin As String = ""
    Private _testFilterBaseLineOptions As String = ""
    ''' <summary>
    ''' Stays 0 unless the data object reports web services, in which case setpdoRef copies the
    ''' default cap into it.
    ''' </summary>
    Private _testFilterMaxPDPExportSizeInKiloBytes As Long = 0

    Private _agentGUIDDS As DataSet


    Public Sub setUiRef(ByRef ui_ref As Object)
        _ui = ui_ref
    End Sub

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            _assemblyLocation = value
            ' With the default constructor this loads settings only if setUiRef was called first;
            ' otherwise the load exits early and is retried on the next call.
            getPDPExportSettings()
        End Set
    End Property

    ''' <summary>
    ''' Settings load before the cap is copied, so a value from the options file takes precedence
    ''' over the built-in 10000.
    ''' </summary>
    Sub setpdoRef(ByRef pdo_ref As Object)
        _pdo = pdo_ref
        getPDPExportSettings()
        If _pdo.connectToken.IsWebServices Then
            _testFilterMaxPDPExportSizeInKiloBytes = _defaultsMaxPDPExportSizeInKiloBytes
        End If
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The UI reference and location are assigned before setpdoRef, because its settings load needs
    ''' both.
    ''' </summary>
    Public Sub New(ByRef ui_ref As Object, assembly_location As String, ByRef pdo_ref As Object)
        setUiRef(ui_ref)
        _assemblyLocation = assembly_location
        setpdoRef(pdo_ref)
    End Sub

    ''' <summary>
    ''' Leaves the loaded flag unset when no UI is attached, so a later call can still read the
    ''' file. The GUIDResults branch runs before the flag check, so every call in that mode clears
    ''' the filters again.
    ''' </summary>
    Sub getPDPExportSettings()
        If _ui Is Nothing Then
            Exit Sub
        End If
        If (_ui.activeSelection.appMode = AppMode.GUIDResults) Then
            _testFilterTechClass = ""
            _testFilterTestIDs = ""
            _testFilterTestOrigin = ""
            _testFilterGetTopTests = ""
            _testFilterBaseLineOptions = ""
            _pdpExportSettingsLoaded = True
            Return
        End If
        If (_pdpExportSettingsLoaded = False) Then
            Dim syncFile As String
            Dim tableName As String = "pdp_export_options"
            Dim syncDS As DataSet


            ' Reads <assembly location>\Req\sync_options.xml; a missing or malformed file makes
            ' ReadXml throw out of this method with the flag still False.
            syncFile = Path.Combine(_assemblyLocation, "Req", _syncOptionsXMLName)
            ' Tech class and baseline filters are not reset here, so they keep any earlier value
            ' when the file sets -1.
            _testFilterTestIDs = ""
            _testFilterTestOrigin = ""
            _testFilterGetTopTests = ""
            syncDS = New DataSet
            syncDS.ReadXml(syncFile)
            If (syncDS.Tables.Contains(tableName)) Then
                ' Only the first row of the table is used.
                With syncDS.Tables(tableName).Rows(0)
                    ' -1 keeps the default; tech class needs a value above 0, while
                    ' get_last_x_test accepts 0 because it only has to exceed -1.
                    If (CInt(.Item("max_data_usage_in_mbs")) > -1) Then
                        _defaultsMaxPDPExportSizeInKiloBytes = CInt(.Item("max_data_usage_in_mbs").ToString()) * 1000
                    End If
                    If (CInt(.Item("tech_class_filter")) > 0) Then
                        _testFilterTechClass = .Item("tech_class_filter").ToString()
                    End If

                    If (CInt(.Item("get_last_x_test")) > -1) Then
                        _testFilterGetTopTests = .Item("get_last_x_test").ToString()
                    End If

                    If (.Item("test_types").ToString() <> "-1") Then
                        _testFilterTestIDs = .Item("test_types").ToString()
                    End If

                    If (.Item("test_origin_filter").ToString() <> "-1") Then
                        _testFilterTestOrigin = .Item("test_origin_filter").ToString()
                    End If

                    If (.Item("baseline_option").ToString() <> "-1") Then
                        _testFilterBaseLineOptions = .Item("baseline_option").ToString()
                    End If
                End With
            End If
            _pdpExportSettingsLoaded = True
        End If
    End Sub


#Region "single asset functions"

    ''' <summary>
    ''' The logger is created inside the Try, so when FileInfo fails it stays Nothing and no log is
    ''' written. An unzip failure exits with the default result of False; otherwise the result is
    ''' the logger's completed flag.
    ''' </summary>
    Public Function belmemexSingleAssetImport(ByVal segment_site As String, ByVal segment_uuid As String, ByVal file_path As String, ByRef progress_bar_container As FormImportExportProgress) As Boolean
        Dim l As clsLogging = Nothing 'required to use multiasset importer as results are returned into a grid
        progress_bar_container.setupDisplayImportForm()
        progress_bar_container.ProgressBar.Minimum = 0
        progress_bar_container.Text = MultiLang.Translate("Single Asset Import - In Progress")
        progress_bar_container.lblMessage.Text = MultiLang.Translate("Unpacking Data...")
        Application.DoEvents()
        ' Clears files left by an earlier package so they don't mix with this one.
        FilesControl.ClearFolder(TempDir, False)
        Try
            Dim fileToImport As New FileInfo(file_path)
            l = New clsLogging(fileToImport.Name)
            FilesControl.Unzip(file_path, TempDir)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("File could not be imported. File may be corrupted. Please try again."),
                            MultiLang.Translate("Single Asset Import"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            progress_bar_container.Hide()
            If l IsNot Nothing Then
                l.add("File could not be imported. File may be corrupted. Please try again", clsLogging.logType.EXCEPTION, ex)
                l.createLog(_assemblyLocation, True)
            End If
            Exit Function
        End Try
        ' A failed version check runs the shared cleanup and reports failure without importing.
        If Not TestPackageVersion("") Then
            RunImportFailureCleanup(progress_bar_container)
            belmemexSingleAssetImport = False
            Exit Function
        End If

        ' True marks the single-asset mode; the multiple import passes False.
        importAssetFromDirectory(segment_site, segment_uuid, file_path, progress_bar_container, True, l)
        l.createLog(_assemblyLocation, True)
        belmemexSingleAssetImport = l.completed
    End Function

    ''' <summary>
    ''' Adds one grid row per file before importing that file, so row i in the grid matches file i
    ''' when it is coloured. It returns False if any file fails. A failed version check aborts the
    ''' whole loop and leaves later files untried.
    ''' </summary>
    Public Function belmemexMultipleAssetImport(ByVal segment_site As String, ByVal segment_uuid As String, ByVal file_paths() As String, ByRef progress_bar_container As FormImportExportProgress) As Boolean
        Dim unzip As Boolean = False
        Dim row As DataRow

        ' create new table for asset names, status and import log
        Dim assetsList As New DataTable("asset")
        assetsList.Columns.Add(New DataColumn("asset_name"))
        assetsList.Columns.Add(New DataColumn("status"))
        assetsList.Columns.Add(New DataColumn("log"))

        ' The hidden log column keeps each file's log text for the form to show.
        progress_bar_container.assetsDGV.DataSource = assetsList
        progress_bar_container.assetsDGV.Columns("log").Visible = False

        belmemexMultipleAssetImport = True
        For i As Integer = 0 To file_paths.Length - 1
            unzip = False

            row = assetsList.NewRow()

            Dim l As clsLogging = Nothing
            Try
                Dim fileToImport As New FileInfo(file_paths(i))
                l = New clsLogging(fileToImport.Name)
                row("asset_name") = fileToImport.Name
                row("status") = "processing"
                assetsList.Rows.Add(row)
                Application.DoEvents()
            Catch ex As Exception
                If l Is Nothing Then
                    ' Invalid path characters are turned into underscores so the log name can
                    ' still be used when FileInfo rejects the path.
                    l = New clsLogging(String.Join("_", file_paths(i).Split(Path.GetInvalidPathChars())))
                End If
                ' If the row was never added, it is added here with the raw path so grid indexes
                ' stay aligned with file indexes.
                If row.RowState = DataRowState.Detached Then
                    row("asset_name") = file_paths(i)
                    assetsList.Rows.Add(row)
                End If
            End Try

            progress_bar_container.setupDisplayImportForm()
            progress_bar_container.ProgressBar.Minimum = 0
            progress_bar_container.ProgressBar.Value = 0
            progress_bar_container.Text = MultiLang.Translate("Multiple Asset Import - In Progress")
            progress_bar_container.lblMessage.Text = MultiLang.Translate("Unpacking Data...")
            Application.DoEvents()
            FilesControl.ClearFolder(TempDir, False)
            Try
                FilesControl.Unzip(file_paths(i), TempDir)
                unzip = True
            Catch ex As Exception
                If l IsNot Nothing Then
                    l.add("File could not be imported. File may be corrupted. Please try again", clsLogging.logType.EXCEPTION, ex)
                    l.createLog(_assemblyLocation, True)
                End If
            End Try
            ' After a failed unzip the import is skipped, and the status below still comes from
            ' the logger's completed flag.
            If (unzip) Then
                If Not TestPackageVersion("") Then
                    RunImportFailureCleanup(progress_bar_container)
                    belmemexMultipleAssetImport = False
                    Exit Function
                End If

                importAssetFromDirectory(segment_site, segment_uuid, file_paths(i), progress_bar_container, False, l)
            End If

            l.createLog(_assemblyLocation, True)
            row("log") = l.getLogString(True)

            ' Errors while colouring a grid row are ignored so the remaining files are still
            ' processed.
            Try
                If (l.completed = False) Then
                    belmemexMultipleAssetImport = False
                    row("status") = "FAILED"
                    progress_bar_container.assetsDGV.Rows(i).DefaultCellStyle.BackColor = Color.Red
                Else
                    row("status") = "Success"
                    progress_bar_container.assetsDGV.Rows(i).DefaultCellStyle.BackColor = Color.LightGreen
                End If
            Catch ex As Exception

            End Try

            progress_bar_container.lblMessage.Text = MultiLang.Translate("Import Complete")
        Next
        progress_bar_container.Text = MultiLang.Translate("Multiple Asset Import - Complete")
        Application.DoEvents()

        ' Selects the first row so the grid opens on a result.
        If (progress_bar_container.assetsDGV.Rows.Count > 0) Then
            progress_bar_container.assetsDGV.Rows(0).Selected = True
        End If
    End Function

    ''' <summary>
    ''' Imports straight from a directory with no unzip step, and checks the package version on that
    ''' directory. No logger is passed to importAssetFromDirectory, and the return value is assigned
    ''' only on the version-failure path.
    ''' </summary>
    Public Function belmemexSingleAssetImportFromDirectory(ByVal segment_site As String, ByVal segment_uuid As String, ByVal directory_full_path As String, ByRef progress_bar_container As FormImportExportProgress) As Boolean
        progress_bar_container.setupDisplayImportForm()
        progress_bar_container.ProgressBar.Minimum = 0
        progress_bar_container.Text = MultiLang.Translate("Single Asset Import - In Progress")
        Application.DoEvents()

        If Not TestPackageVersion(directory_full_path) Then
            belmemexSingleAssetImportFromDirectory = False
            Exit Function
        End If

        _sourceFolder = directory_full_path

        importAssetFromDirectory(segment_site, segment_uuid, directory_full_path, progress_bar_container, True, Nothing)
    End Function


#End Region

End Class
