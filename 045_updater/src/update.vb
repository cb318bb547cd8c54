' Plans and applies a package update and a component install for an application. initializeTables
' loads the encoded package manifest, the registry files and the zip reference list, then fills
' the installation_files table with every file that is missing or older on disk. copyToTempFiles
' copies or extracts those files into a temporary tree, updateFromTempFiles moves or merges them
' into the installation folder, and updateIsnFile writes the resulting file list back into the
' installed manifest. getComponentsForInstallation and
' getModelIndependentComponentsForInstallation select the components whose is-installed check,
' called by reflection on an installations instance, reports false, and
' installComponentsViaDatatable runs their setup commands. setInstallPath must be called first,
' because every target path and every *installdirectory* token is built from the stored
' installation path.
Imports System.Data
Imports System.IO
Imports System.Reflection
Imports System.Globalization

Public Class update

    ''' <summary>
    ''' Datasets read from encoded XML. _isnDS is the package manifest with AppInfo, files and
    ''' optional non_reg_comps tables, and _localIsnDS is the installed manifest or Nothing. _regDS
    ''' is the merged assembly registry and _zipFileRefDS maps components to zip files. Each
    ''' initializeTables call rebuilds all of them.
    ''' </summary>
    Dim _isnDS, _localIsnDS, _regDS, _zipFileRefDS As DataSet
    ''' <summary>
    ''' _installFilesDT holds the files scheduled by initializeTables and read by the copy, move and
    ''' manifest-merge steps. _compDT is the components table copied during component selection and
    ''' later handed to the SQL setup form.
    ''' </summary>
    Dim _installFilesDT, _compDT As DataTable
    ''' <summary>
    ''' Base folder for all target paths. It also replaces the *installdirectory* token in component
    ''' commands and checks, and is set through setInstallPath.
    ''' </summary>
    Dim _installationPath As String
    ''' <summary>
    ''' True when the package AppInfo marks a component install. In that case files go straight into
    ''' the installation path, and every manifest file is examined for each assembly row.
    ''' </summary>
    Dim _isComponentInstall As Boolean
    ''' <summary>
    ''' Installation mode saved by initializeTables.
    ''' </summary>
    Dim _localInstalledMode As Integer

    ''' <summary>
    ''' Initial password passed to the SQL install step unless the SQL form supplies a new one.
    ''' </summary>
    Dim _defaultPassword As String = "<default-password>"
    ''' <summary>
    ''' In developer mode a bin folder is inserted into target paths and stripped again for
    ''' extraction, and files go straight into the installation path without the AppInfo name
    ''' folder.
    ''' </summary>
    Dim _developerMode As Boolean = False

    ''' <summary>
    ''' Must be called before initializeTables, updateFromTempFiles and component selection, since
    ''' all of them build paths from this value.
    ''' </summary>
    Public Sub setInstallPath(ByVal installPath As String)
        _installationPath = installPath
    End Sub

    ''' <summary>
    ''' Returns the live table rather than a copy, so a caller's edits affect the later copy, move
    ''' and manifest steps. Returns Nothing before initializeTables has run.
    ''' </summary>
    Public Function getInstallFilesTable() As DataTable
        Return _installFilesDT
    End Function

    ''' <summary>
    ''' May be changed between steps, but initializeTables, copyToTempFiles and updateFromTempFiles
    ''' must all see the same value, because each one adds or strips the bin folder based on it.
    ''' </summary>
    Public Property inDeveloperMode() As Boolean
        Get
            Return _developerMode
        End Get
        Set(ByVal value As Boolean)
            _developerMode = value
        End Set
    End Property

    ''' <summary>
    ''' The parameterless constructor starts outside developer mode.
    ''' </summary>
    Public Sub New()
        Me.New(False)
    End Sub

    Public Sub New(ByVal developerMode As Boolean)
        _developerMode = developerMode
    End Sub

    ''' <summary>
    ''' Returns True after the whole scan finishes and False when any step throws. A cancel also
    ''' leaves the result False, because the function name is never assigned on that path. The
    ''' tables built here are kept in fields and read by copyToTempFiles, updateFromTempFiles,
    ''' updateIsnFile and getUpdateFileCount, so this must run before them.
    ''' </summary>
    Public Function initializeTables(ByVal isnFullPath As String, ByVal regFilePath() As String, ByVal zipRefPath As String, _
                                     ByVal tempRootPath As String, ByVal localInstalledMode As Integer, _
                                     Optional ByRef cancelContainer As Object = Nothing, _
                                     Optional ByVal localIsnFullPath As String = "", Optional ByVal modelNumber As String = "-1") As Boolean
        Dim validation As Boolean = False
        Dim column As DataColumn
        Dim row, compRow, tempRow As DataRow
        Dim localFileInfo As FileInfo
        Dim rows() As DataRow
        Dim locationArray() As String
        Dim prodName, tempInstallPath, currentFilePath As String

        _localInstalledMode = localInstalledMode

        'To set everything to null initally and re-initalize the package variables and tables
        _isnDS = New DataSet
        _regDS = New DataSet
        _zipFileRefDS = New DataSet
        ' Each call starts a fresh installation_files table. Its columns mirror the manifest files
        ' table plus temp_path, which is filled from tempRootPath, and rows are copied into it by
        ' column name.
        _installFilesDT = New DataTable("installation_files")
        column = New DataColumn("component")
        _installFilesDT.Columns.Add(column)
        column = New DataColumn("path")
        _installFilesDT.Columns.Add(column)
        column = New DataColumn("name")
        _installFilesDT.Columns.Add(column)
        column = New DataColumn("type")
        _installFilesDT.Columns.Add(column)
        column = New DataColumn("overwrite")
        _installFilesDT.Columns.Add(column)
        column = New DataColumn("encoded")
        _installFilesDT.Columns.Add(column)
        column = New DataColumn("file_version")
        _installFilesDT.Columns.Add(column)
        column = New DataColumn("assembly_version")
        _installFilesDT.Columns.Add(column)
        column = New DataColumn("modified_date")
        _installFilesDT.Columns.Add(column)
        column = New DataColumn("temp_path")
        _installFilesDT.Columns.Add(column)

        Try
            Dim cultInfo As CultureInfo = CultureInfo.InvariantCulture
            ' The installed manifest is optional. With no path, _localIsnDS stays Nothing and the
            ' freshness check below falls back to the version and timestamp of the files on disk.
            If localIsnFullPath <> "" Then
                _localIsnDS = New DataSet
                encoder.getEncodedXMLFile(localIsnFullPath, _localIsnDS)
            Else
                _localIsnDS = Nothing
            End If

            ' The package manifest is loaded into the fresh _isnDS. Its AppInfo and files tables
            ' are required by the steps below, and a missing one ends the scan with False.
            encoder.getEncodedXMLFile(isnFullPath, _isnDS)

            ' The first path is taken as the main registry set, and each later file only
            ' contributes assembly rows. An empty array leaves _regDS without an assembly table;
            ' createRegTable below supplies one only for non-component installs.
            For i As Integer = 0 To regFilePath.Length - 1
                If i = 0 Then
                    'Get the MCE.reg
                    _regDS = encoder.getEncodedXMLFileWithUnknownEncoding(regFilePath(i))
                Else
                    'Get interface reg data sets (skip the Main reg file)
                    Dim regTempDS As New DataSet
                    regTempDS = encoder.getEncodedXMLFileWithUnknownEncoding(regFilePath(i))
                    For Each compRow In regTempDS.Tables("assembly").Rows
                        ' A row from a later file is copied only when no row with the same
                        ' ComponentName is present yet. The main file's entry therefore survives
                        ' duplicates, and among later files the earliest wins. Values are copied
                        ' by column position, so a later file's assembly columns must line up with
                        ' the main table's.
                        If _regDS.Tables("assembly").Select("ComponentName='" & compRow("ComponentName") & "'").Length = 0 Then
                            'Copy over interface comps that dont exist in MCE reg (skip if exits, comps from interface reg files take precedenances)
                            Dim newRow As DataRow = _regDS.Tables("assembly").NewRow
                            For k As Integer = 0 To regTempDS.Tables("assembly").Columns.Count - 1
                                newRow(k) = compRow(k)
                            Next
                            _regDS.Tables("assembly").Rows.Add(newRow)
                            _regDS.AcceptChanges()
                        End If
                    Next
                End If
            Next

            'Edit the Reg DS
            editRegDS(_regDS, localInstalledMode, , modelNumber)
            ' Loaded after editRegDS has trimmed the registry set with the cust.reg rules. Maps
            ' component names to the zip files that copyToTempFiles extracts from.
            encoder.getEncodedXMLFile(zipRefPath, _zipFileRefDS)

            ' A component install is switched on only when a component_install column exists and
            ' its first AppInfo row reads true in any letter case. A missing column or any other
            ' value means a full package install.
            If _isnDS.Tables("AppInfo").Columns.Contains("component_install") Then
                If _isnDS.Tables("AppInfo").Rows(0).Item("component_install").ToString.ToLower = "true" Then
                    _isComponentInstall = True
                Else
                    _isComponentInstall = False
                End If
            Else
                _isComponentInstall = False
            End If
            'Special case, some zip packages contain non-reg comps (normal reg comps will still be in the zips)
            If Not _isComponentInstall Then
                ' When the merged registry set has no assembly table, an empty one is made so the
                ' non-registry components below have a table to go into.
                If _regDS.Tables("assembly") Is Nothing Then
                    'in developer mode leaves things up to the devloper. needs no reg entires of their own
                    createRegTable()
                End If
                ' Each non_reg_comps entry becomes an assembly row whose InterfaceLocation is just
                ' the component name. The prodName step below resolves that back to the same name,
                ' so the component filter finds its files.
                If _isnDS.Tables.Contains("non_reg_comps") Then
                    For Each compRow In _isnDS.Tables("non_reg_comps").Rows
                        Dim regTempRow As DataRow = _regDS.Tables("assembly").NewRow
                        regTempRow("componentName") = compRow("component_name")
                        regTempRow("InterfaceLocation") = compRow("component_name")
                        _regDS.Tables("assembly").Rows.Add(regTempRow)
                    Next
                End If

                ' Full installs place files under the installation path plus the AppInfo name;
                ' developer mode uses the installation path itself. updateFromTempFiles makes the
                ' same choice, and the two must stay in step or files land where they were not
                ' checked.
                If _developerMode Then
                    currentFilePath = _installationPath
                Else
                    currentFilePath = Path.Combine(_installationPath, _isnDS.Tables("AppInfo").Rows(0).Item("name"))
                End If
            Else
                currentFilePath = _installationPath
            End If

            ' Each cancel check ends the function early with its default result False, leaving the
            ' install table partly filled.
            If UserHasCancelledOperation(cancelContainer) Then
                Exit Function
            End If

            ' Each assembly row names one component, and its files are checked one by one.
            ' Application.DoEvents keeps the UI responsive, and a cancel check runs between steps.
            For Each row In _regDS.Tables("assembly").Rows
                Application.DoEvents()
                ' prodName is the first backslash segment of InterfaceLocation, or the second one
                ' when the value starts with a backslash. For example, Tools\sub\a.dll and
                ' \Tools\sub both give Tools, while a lone backslash or an empty value gives an
                ' empty name.
                locationArray = row("InterfaceLocation").ToString.Split("\")
                If locationArray(0) = "" Then
                    If locationArray.Length >= 2 AndAlso locationArray(1) <> "" Then
                        prodName = locationArray(1)
                    Else
                        prodName = ""
                    End If
                Else
                    prodName = locationArray(0)
                End If

                'gets the row that containings the component
                If Not _isComponentInstall Then
                    ' Only manifest files whose component column equals the derived name are
                    ' considered, so an assembly row with an unknown name contributes nothing.
                    rows = _isnDS.Tables("files").Select("component='" & prodName & "'")
                Else
                    ' An empty filter selects every row, so in a component install each assembly
                    ' row re-examines the whole files table.
                    rows = _isnDS.Tables("files").Select("")
                End If

                If UserHasCancelledOperation(cancelContainer) Then
                    Exit Function
                End If


                For Each tempRow In rows
                    Application.DoEvents()
                    ' The target is the chosen base folder plus the manifest's relative path and
                    ' file name; for example, base with data and a.xml gives base\data\a.xml.
                    tempInstallPath = Path.Combine(currentFilePath, tempRow("path") & Path.DirectorySeparatorChar & tempRow("name"))

                    'if developing insert a "bin" folder into the path where files are being install prior to the last "\" path
                    If _developerMode Then
                        ' In developer mode a bin folder is inserted before the last segment of
                        ' the relative path, and the existence and version checks use that path.
                        Dim modPath As String = InsertBinFolderToPath(tempRow("path"))
                        tempInstallPath = Path.Combine(Path.Combine(currentFilePath, modPath), tempRow("name"))
                    End If

                    If UserHasCancelledOperation(cancelContainer) Then
                        Exit Function
                    End If

                    'check if any of the file property values have changed

                    If Not File.Exists(tempInstallPath) Then
                        ' A file absent from the target is always scheduled.
                        validation = True
                    Else
                        ' Manifest timestamps are parsed with the invariant culture. An unparsable
                        ' value throws, and initializeTables then returns False.
                        Dim tempDate As Date = Date.Parse(tempRow("modified_date"), cultInfo, DateTimeStyles.None)
                        Dim localVersion As Diagnostics.FileVersionInfo

                        ' With an installed manifest, the comparison is made against the recorded
                        ' metadata for the same name and path rather than against the file itself.
                        If Not _localIsnDS Is Nothing Then
                            'used the local isn file to compare against if available
                            Dim localversionRows() As DataRow = _localIsnDS.Tables("files").Select("name='" & tempRow("name") & "' " & _
                                                                                                        "and path='" & tempRow("path") & "'")
                            If localversionRows.Length > 0 Then
                                Dim localDate As Date = Date.Parse(localversionRows(0)("modified_date"), cultInfo, DateTimeStyles.None)
                                If isVersionLower(localversionRows(0)("file_version"), tempRow("file_version")) Or _
                                isVersionLower(localversionRows(0)("assembly_version"), tempRow("assembly_version")) Or _
                                tempDate > localDate Then
                                    validation = True
                                Else
                                    validation = False
                                End If
                            Else
                                ' A file that is on disk but not listed in the installed manifest
                                ' is scheduled, and updateIsnFile adds an entry for it later.
                                validation = True
                            End If
                        Else
                            'If local isnFile is not available use the file on the local machine to compare
                            If File.Exists(tempInstallPath) Then
                                ' Without an installed manifest, the file's FileVersion and
                                ' ProductVersion stand in for the recorded file and assembly
                                ' versions, and its last write time stands in for the recorded
                                ' date.
                                localVersion = FileVersionInfo.GetVersionInfo(tempInstallPath)
                                localFileInfo = New FileInfo(tempInstallPath)
                                Dim localDate As Date = localFileInfo.LastWriteTime
                                If isVersionLower(localVersion.FileVersion, tempRow("file_version")) Or _
                                isVersionLower(localVersion.ProductVersion, tempRow("assembly_version")) Or _
                                tempDate > localDate Then
                                    validation = True
                                Else
                                    validation = False
                                End If
                            Else
                                validation = True
                            End If
                        End If
                    End If

                    'ignore vssver files when checking the isn file
                    If tempInstallPath.ToLower.EndsWith("vssver.scc") Then
                        ' Files whose path ends in vssver.scc, in any letter case, are never
                        ' scheduled, whatever the checks above decided.
                        validation = False
                    End If

                    'add the row to the _installFilesDT
                    If validation Then
                        ' A scheduled file becomes one installation_files row. copyToTempFiles,
                        ' updateFromTempFiles and updateIsnFile all read these rows.
                        Dim newRow As DataRow = _installFilesDT.NewRow
                        Dim column2 As DataColumn
                        For Each column2 In _installFilesDT.Columns
                            'they may or may not have the temp_path column yet
                            If _isnDS.Tables("files").Columns.Contains(column2.ColumnName) Then
                                newRow.Item(column2.ColumnName) = tempRow.Item(column2.ColumnName)
                            End If
                        Next
                        ' Every row gets the same temp root. copyToTempFiles takes the parent of
                        ' the first row's temp_path as its lookup root.
                        newRow.Item("temp_path") = tempRootPath
                        If _developerMode Then
                            ' In developer mode the stored relative path keeps the inserted bin
                            ' folder, so the copy and move steps strip bin segments again when
                            ' locating extracted files.
                            newRow("path") = InsertBinFolderToPath(tempRow("path"))
                        End If

                        _installFilesDT.Rows.Add(newRow)
                    End If

                    Application.DoEvents()

                    If UserHasCancelledOperation(cancelContainer) Then
                        Exit Function
                    End If
                Next
                Application.DoEvents()

                If UserHasCancelledOperation(cancelContainer) Then
                    Exit Function
                End If
            Next
            ' Reached only when every assembly row and every file has been processed without a
            ' cancel or an error.
            initializeTables = True
        Catch ex As Exception
            ' Any exception, such as a missing AppInfo, files or assembly table, ends the scan
            ' with False and leaves _installFilesDT holding the rows added so far.
            initializeTables = False
        End Try
    End Function

    ''' <summary>
    ''' Called only when the merged registry set has no assembly table. The two columns are the ones
    ''' that initializeTables writes and reads for these rows.
    ''' </summary>
    Private Sub createRegTable()
        'The installation will not actually install these files but just write them to the reg table for future updates to use
        Dim RegTable As New DataTable("assembly")
        RegTable.Columns.Add("componentName")
        RegTable.Columns.Add("InterfaceLocation")
        _regDS.Tables.Add(RegTable)
    End Sub

    ''' <summary>
    ''' Inserts a bin folder just before the last backslash, so app\data\x becomes app\data\bin\x
    ''' and a\b becomes a\bin\b. A path without a backslash comes back unchanged.
    ''' </summary>
    Private Function InsertBinFolderToPath(ByVal folderPath As String) As String
        Dim lastIndexOfSepar As Integer = folderPath.LastIndexOf("\")
        If lastIndexOfSepar <> -1 Then
            Return folderPath.Insert(lastIndexOfSepar, Path.DirectorySeparatorChar + "bin")
        Else
            Return folderPath
        End If
    End Function

    ''' <summary>
    ''' True when localVer is lower than newVer, compared numerically when both parse as versions.
    ''' </summary>
    Private Function isVersionLower(ByVal localVer As Object, ByVal newVer As Object) As Boolean
        ' Both values go through Convert.ToString first, so a DBNull becomes an empty string; that
        ' fails to parse and sends the pair to the fallback.
        Dim localParsed As Version = Nothing
        Dim newParsed As Version = Nothing
        If Version.TryParse(Convert.ToString(localVer), localParsed) AndAlso Version.TryParse(Convert.ToString(newVer), newParsed) Then
            Return localParsed < newParsed
        End If
        ' When either side fails to parse, the original objects are compared late-bound, so two
        ' strings are compared as text, character by character.
        Return localVer < newVer
    End Function

    ''' <summary>
    ''' Applies the removal rules in a cust.reg file to an assembly table. Each remove_component row
    ''' that matches the installation mode, and the model number when one is given, deletes the
    ''' first assembly row with that ComponentName, and then the order column is renumbered. A
    ''' missing cust.reg leaves regDS untouched, and an error inside is swallowed, keeping any
    ''' removals already made.
    ''' </summary>
    Public Sub editRegDS(ByRef regDS As DataSet, ByVal installationMode As Integer, Optional ByVal custRegFullPath As String = "", Optional ByVal modelNumber As String = "-1")
        Dim rows(), regRow As DataRow, removeRows() As DataRow
        Dim custRegFile As String
        Dim expression As String = ""

        ' The default cust.reg sits beside the running executable.
        If custRegFullPath = "" Then
            'Use the default location
            custRegFile = Path.Combine(Application.StartupPath, "cust.reg")
        Else
            'Use the given location
            custRegFile = custRegFullPath
        End If


        If File.Exists(custRegFile) Then
            Dim custRegDS As New DataSet
            'Open the reg file
            Try
                encoder.getEncodedXMLFile(custRegFile, custRegDS)
                'Remove all comps from removeList
                If modelNumber = "-1" Then
                    ' Rows tagged 0 match any mode or model. For example, mode 3 with model 12
                    ' builds (model_number='12' or model_number='0') and (installation_mode='3' or
                    ' installation_mode='0').
                    expression = "installation_mode='" & installationMode & "' or installation_mode='0'"
                Else
                    expression = "(model_number='" & modelNumber & "' or model_number='0') and (installation_mode='" & installationMode & "' or installation_mode='0')"
                End If

                removeRows = custRegDS.Tables("remove_component").Select(expression)
                For Each regRow In removeRows
                    rows = regDS.Tables("assembly").Select("ComponentName='" & regRow("ComponentName") & "'")
                    If rows.Length > 0 Then
                        ' Only the first matching assembly row is removed for each rule, so a
                        ' ComponentName listed twice keeps its second copy.
                        regDS.Tables("assembly").Rows.Remove(rows(0))
                        regDS.AcceptChanges()
                    End If
                Next

                'Reset the order column on the reg file
                For num As Integer = 0 To regDS.Tables("assembly").Rows.Count - 1
                    ' The order column is rewritten as 0, 1, 2 and so on in current row order,
                    ' leaving no gaps after removals. The assembly table must have an order
                    ' column, otherwise the write throws into the catch below.
                    regDS.Tables("assembly").Rows(num).Item("order") = num
                Next
                regDS.AcceptChanges()

            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Rewrites each registry file in localRegPaths in place after applying editRegDS. The result
    ''' is the write outcome of the last existing file, or False when none of the paths exist.
    ''' </summary>
    Public Function custEditAndUpdateMCEReg(ByVal mceRegFullPath As String, ByVal installationMode As Integer, _
                                            Optional modelNumber As String = "-1", Optional ByRef localRegPaths As List(Of String) = Nothing) As Boolean
        Dim success As Boolean = False
        Dim encoded As Boolean
        Dim regDS As New DataSet

        Try

            ' The local registry files must be passed. A Nothing list makes the loop throw, and
            ' the catch rethrows the exception to the caller.
            For Each localMCERegFilePath As String In localRegPaths
                If File.Exists(localMCERegFilePath) Then
                    regDS = New DataSet
                    ' A new DataSet for each file keeps the previous file's tables out of this
                    ' one.
                    encoded = encoder.getEncodedXMLFile(localMCERegFilePath, regDS)
                    editRegDS(regDS, installationMode, , modelNumber)
                    If encoder.WriteEncodedXMLFile(regDS.GetXml, CStr(localMCERegFilePath)) Then
                        success = True
                    Else
                        success = False
                    End If
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try

        Return success

    End Function
    ''' <summary>
    ''' Splits on slash, colon and space and expects seven tokens: month, day, year, hour, minute,
    ''' second, then AM or PM. The hour is moved to 24-hour form, so 5 PM gives 17, 12 PM stays 12
    ''' and 12 AM gives 0. Fewer tokens or non-numeric parts throw, and the exception reaches the
    ''' caller.
    ''' </summary>
    Private Function stringToDate(ByVal dateString As String) As Date
        Dim seperators() As Char = {"/", ":", " "}
        Dim dateArray() As String
        Dim tempHour As Integer
        Dim tmeDate As Date = Nothing

        Try
            dateArray = dateString.Split(seperators)
            tempHour = dateArray(3)
            If dateArray(6).ToLower = "pm" And dateArray(3) <> "12" Then
                tempHour += 12
            ElseIf dateArray(6).ToLower = "am" Then
                If dateArray(3) = "12" Then
                    tempHour = 0
                End If
            End If

            tmeDate = New DateTime(dateArray(2), dateArray(0), dateArray(1), tempHour, dateArray(4), dateArray(5))
        Catch ex As Exception
            Throw ex
        End Try

        Return tmeDate
    End Function

    ''' <summary>
    ''' Returns 0 before initializeTables has run, otherwise the number of files scheduled for
    ''' update.
    ''' </summary>
    Public Function getUpdateFileCount() As Integer
        If _installFilesDT Is Nothing Then
            Return 0
        Else
            Return _installFilesDT.Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Second step of an update. Each scheduled file is copied from a given redistributables folder
    ''' or extracted from its component zip into the row's temp_path tree. progressBar, statusLabel
    ''' and cancelContainer are used late-bound and may each be Nothing, and initializeTables must
    ''' have run first, since _installFilesDT and _zipFileRefDS are read directly.
    ''' </summary>
    Public Sub copyToTempFiles(ByVal zipParentPath As String, Optional ByVal redistFolderPath As String = "", _
                               Optional ByRef progressBar As Object = Nothing, Optional ByRef statusLabel As Object = Nothing, Optional ByRef cancelContainer As Object = Nothing)
        Dim row As DataRow
        Dim zipFileRows() As DataRow
        Dim zipFullPath, destFullPath, installFileFullPath As String
        Dim tempRoot As String = ""
        Dim tempInstallPath As String
        Dim filecount As Integer = 1
        Dim ignore As Boolean

        'if null assume not install bar
        If Not progressBar Is Nothing Then
            progressBar.value = 0
            progressBar.maximum = _installFilesDT.Rows.Count
        End If
        If _installFilesDT.Rows.Count > 0 Then
            ' The lookup root for already-extracted files is the parent folder of the first row's
            ' temp_path. An empty table skips this, and the loop then does nothing.
            tempRoot = Directory.GetParent(_installFilesDT.Rows(0).Item("temp_path")).ToString
        End If
        For Each row In _installFilesDT.Rows
            If UserHasCancelledOperation(cancelContainer) Then
                Exit Sub
            End If
            Application.DoEvents()
            'need to adapt to missing installation parts
            ignore = False
            ' Rows with overwrite values other than 0 are always transferred. Value 0 is
            ' transferred only when no copy exists yet under the temp root, and a path error there
            ' also means transfer. The local is named ignore, but True means the file is
            ' transferred.
            If row("overwrite") = 0 Then
                '0 = file can not be overwritten but can be added this file is true when the file can not be found
                'setup tempInstallPath in case user cancels
                Try
                    tempInstallPath = Path.Combine(tempRoot, row("path") & Path.DirectorySeparatorChar & row("name"))
                    If Not File.Exists(tempInstallPath) Then
                        ignore = True
                    End If
                Catch ex As Exception
                    ignore = True
                End Try
            Else
                '1 = file can be overwritten
                '2 = file can contains two sets of data (used mostly for database and .reg files, any file that can be overwritten or need to be compared for the two sets of data"
                ignore = True
            End If
            'this is when the file can be overwritten
            If ignore Then
                installFileFullPath = Path.Combine(row("temp_path"), row("path") & Path.DirectorySeparatorChar & row("name"))

                If Not statusLabel Is Nothing Then
                    statusLabel.text = ("Transferring file " & filecount & " of " & _installFilesDT.Rows.Count)
                End If

                ' Any path containing redistributables, in any letter case, is served from
                ' redistFolderPath instead of a zip. It is skipped entirely when that folder is
                ' not given.
                If installFileFullPath.ToLower.Contains("redistributables") Then
                    'installing from Redistributables folder
                    If redistFolderPath <> "" Then
                        'was a copy of the redistrabuables was given
                        Dim transferFullPath As String
                        Dim redistIndexPath As Integer = installFileFullPath.ToLower.LastIndexOf("redistributables")
                        ' The part of the path from the last redistributables onward is re-rooted
                        ' under redistFolderPath. For example,
                        ' temp\pkg\Redistributables\sql\setup.exe becomes
                        ' redistFolderPath\Redistributables\sql\setup.exe.
                        transferFullPath = Path.Combine(redistFolderPath, installFileFullPath.Remove(0, redistIndexPath))
                        Application.DoEvents()
                        If UserHasCancelledOperation(cancelContainer) Then
                            Exit Sub
                        End If

                        If Not Directory.Exists(Path.Combine(row("temp_path"), row("path"))) Then
                            Directory.CreateDirectory(Path.Combine(row("temp_path"), row("path")))
                        End If
                        If UserHasCancelledOperation(cancelContainer) Then
                            Exit Sub
                        End If
                        'copy all files to the temp directory
                        If File.Exists(transferFullPath) Then
                            ' The copy overwrites any existing file, and read-only is cleared so
                            ' later moves and deletes of the temp copy succeed. A source missing
                            ' from the redistributables folder is skipped without error.
                            File.Copy(transferFullPath, installFileFullPath, True)
                            Dim tempInstallation As New installations
                            Call tempInstallation.setReadOnly(installFileFullPath, False)
                        End If

                    End If
                    If UserHasCancelledOperation(cancelContainer) Then
                        Exit Sub
                    End If
                Else
                    'copying all other files
                    Application.DoEvents()
                    ' The zip is found through the row's component name in the reference list. A
                    ' component without an entry, or a zip missing under zipParentPath, leaves the
                    ' file untransferred without error.
                    zipFileRows = _zipFileRefDS.Tables("component").Select("name='" & row("component") & "'")
                    If zipFileRows.Length > 0 Then
                        zipFullPath = Path.Combine(zipParentPath, zipFileRows(0)("reference"))

                        If File.Exists(zipFullPath) Then
                            destFullPath = Path.Combine(row("path"), row("name"))
                            If UserHasCancelledOperation(cancelContainer) Then
                                Exit Sub
                            End If
                            ' Developer-mode rows carry an inserted bin folder that entries inside
                            ' the zip do not have, so \bin is removed from the relative path
                            ' before extraction.
                            If _developerMode Then
                                destFullPath = destFullPath.Replace("\bin", "")
                            End If
                            'unzip the file to a temp folder
                            compression.unzipAFile(zipFullPath, destFullPath, row("temp_path"))
                            If UserHasCancelledOperation(cancelContainer) Then
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            ' The bar and the counter advance for every row, transferred or not, so without a
            ' cancel the bar ends at the row count.
            If Not progressBar Is Nothing Then
                progressBar.value += 1

            End If
            filecount += 1
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Third step of an update. Each extracted file is moved or merged from its temp location into
    ''' the installation folder according to its overwrite value, and target folders are created as
    ''' needed. A cancel stops between files and leaves already-moved files in place; a file missing
    ''' from temp is skipped without error.
    ''' </summary>
    Public Sub updateFromTempFiles(Optional ByRef progressBar As Object = Nothing, Optional ByRef statusLabel As Object = Nothing, _
                                   Optional ByRef cancelContainer As Object = Nothing)
        Dim row As DataRow
        Dim installation As New installations
        Dim currentInstallationPath, installFileFullPath, updatedPath As String
        ' The target base is chosen exactly as in initializeTables, so files land where they were
        ' checked.
        If _isComponentInstall Then
            currentInstallationPath = _installationPath
        Else
            If _developerMode Then
                currentInstallationPath = _installationPath
            Else
                currentInstallationPath = Path.Combine(_installationPath, _isnDS.Tables("AppInfo").Rows(0).Item("name"))
            End If
        End If

        'if null assume not install bar
        If Not progressBar Is Nothing Then
            progressBar.value = 0
            progressBar.maximum = _installFilesDT.Rows.Count
        End If

        For Each row In _installFilesDT.Rows
            Application.DoEvents()
            installFileFullPath = Path.Combine(row("temp_path"), row("path") & Path.DirectorySeparatorChar & row("name"))

            'If the files is being developed remove the bin folders from the path
            If _developerMode Then
                ' Every \bin\ segment is removed from the temp path, because copyToTempFiles
                ' extracted to the path without the developer-mode bin folder.
                installFileFullPath = installFileFullPath.Replace(Path.DirectorySeparatorChar + "bin" + Path.DirectorySeparatorChar, Path.DirectorySeparatorChar)
            End If

            ' The stored relative path, which in developer mode still contains bin, is used for
            ' the real target.
            updatedPath = Path.Combine(currentInstallationPath, row("path"))

            If Not Directory.Exists(updatedPath) Then
                Directory.CreateDirectory(updatedPath)
            End If
            updatedPath = Path.Combine(updatedPath, row("name"))
            If Not statusLabel Is Nothing Then
                statusLabel.text = ("Updating files ")
            End If

            Application.DoEvents()
            'make sure there is no cancelation before copying over the descision
            If UserHasCancelledOperation(cancelContainer) Then
                Exit Sub
            End If
            If File.Exists(installFileFullPath) Then
                ' The temp copy is made writable first, so the move or delete below does not fail
                ' on a read-only flag.
                installation.setReadOnly(installFileFullPath, False)
                Select Case row("overwrite")
                    ' Value 2 merges the temp file's data into the existing target through
                    ' updateOldDSWithNewerDS, using the row's encoded flag for both files; a
                    ' DBNull flag counts as not encoded. The merged set is written back encoded or
                    ' as plain XML. A Nothing result aborts the whole update with an exception.
                    Case 2
                        'if the file can contain two sets of data ("can't be overwritten but must replace it with a newer version") like sql files, reg, or .dm3 files
                        'compare the two data sets and replace the older one.
                        Dim ds As New DataSet
                        Dim encoded As Boolean = False
                        If Not row("encoded") Is System.DBNull.Value Then
                            encoded = row("encoded")
                        End If
                        ds = installation.updateOldDSWithNewerDS(installFileFullPath, updatedPath, encoded, encoded)
                        If Not ds Is Nothing Then
                            'remove the installation in the temp folder
                            File.Delete(installFileFullPath)

                            'replace the the older file with the new data
                            If File.Exists(updatedPath) Then
                                'make make sure that the file is not read-onlys
                                installation.setReadOnly(updatedPath, False)
                            End If
                            If encoded Then
                                encoder.WriteEncodedXMLFile(ds.GetXml(), updatedPath)
                            Else
                                ds.WriteXml(updatedPath)
                            End If
                        Else
                            'could not compare any of the files so throw an error and exit the sub properly
                            Throw New Exception("File '" & updatedPath & "' could not be updated. Update will now exit")
                        End If
                    ' Value 1 replaces the target through checkFileRightsAndMove with its retries.
                    ' Any error left after the retries is swallowed, and the loop continues.
                    Case 1
                        'file can be overwritten
                        Try
                            'see if operation was canceled before the move file
                            If UserHasCancelledOperation(cancelContainer) Then
                                Exit Sub
                            Else
                                checkFileRightsAndMove(updatedPath, installFileFullPath, 0)
                            End If
                        Catch ex As Exception

                        End Try

                    ' Value 0 installs only when the target is missing. Otherwise the existing
                    ' file is kept and the temp copy stays where it is.
                    Case 0
                        'skip copying the file because it already exists (when files are partially installed)
                        'they should not be overwriten because they could be reg or language specific files and only one set of files are installed.
                        If Not File.Exists(updatedPath) Then
                            File.Move(installFileFullPath, updatedPath)
                        End If
                End Select
                ' The target's read-only flag is cleared in every case, so the next update can
                ' overwrite or merge it.
                installation.setReadOnly(updatedPath, False)
            End If

            If UserHasCancelledOperation(cancelContainer) Then
                Exit Sub
            End If

            If Not progressBar Is Nothing Then
                progressBar.value += 1
            End If

            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Deletes the target and moves the source into place. On any failure it waits 5 seconds and
    ''' calls itself with errorCount plus one, giving at most six attempts and about 25 seconds of
    ''' waiting before it gives up without raising an error.
    ''' </summary>
    Private Sub checkFileRightsAndMove(ByVal destPath As String, ByVal sourcePath As String, ByVal errorCount As Integer)
        'can't overwrite the file or file could be in use by the system so wait and try again
        Try
            Dim tempInstallation As New installations
            If File.Exists(destPath) Then
                tempInstallation.setReadOnly(destPath, False)
                File.Delete(destPath)
            End If

            File.Move(sourcePath, destPath)
        Catch ex As Exception
            If errorCount < 5 Then
                errorCount += 1
                System.Threading.Thread.Sleep(5000)
                checkFileRightsAndMove(destPath, sourcePath, errorCount)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Final step of an update: merges the package manifest into the installed one, so later runs
    ''' of initializeTables compare against it. When the installed manifest is missing, the package
    ''' manifest is copied over whole. When both exist, AppInfo is optionally refreshed, the files
    ''' and folders tables gain any new columns, and each row of _installFilesDT is updated or added
    ''' by name and path; any error during the merge is swallowed and the installed file is left
    ''' unwritten.
    ''' </summary>
    Public Sub updateIsnFile(ByVal isnFilePath As String, _
                             Optional ByVal installationIsnFilePath As String = Nothing, Optional ByVal overwriteAppInfo As Boolean = True)
        Dim currentInstallIsnDS, newInstallIsnDS As DataSet
        Dim row, dsRow As DataRow
        Dim rows() As DataRow
        Dim column As DataColumn

        If File.Exists(isnFilePath) Then
            ' When installationIsnFilePath is left Nothing, File.Exists returns False and nothing
            ' is merged.
            If File.Exists(installationIsnFilePath) Then
                'get both .isn files
                currentInstallIsnDS = New DataSet
                newInstallIsnDS = New DataSet
                ' currentInstallIsnDS receives the installed manifest at isnFilePath, and
                ' newInstallIsnDS receives the package manifest.
                encoder.getEncodedXMLFile(isnFilePath, currentInstallIsnDS)
                encoder.getEncodedXMLFile(installationIsnFilePath, newInstallIsnDS)
                Try
                    If overwriteAppInfo Then
                        ' When the package has a non-null sp_only value, the installed AppInfo
                        ' gains sp_only and sp_version columns if missing, sp_only is set to 0 and
                        ' sp_version is copied from the package. Errors here are swallowed so the
                        ' rest of the merge still runs.
                        If newInstallIsnDS.Tables("AppInfo").Columns.Contains("sp_only") Then
                            If newInstallIsnDS.Tables("AppInfo").Rows.Count > 0 Then
                                If Not newInstallIsnDS.Tables("AppInfo").Rows(0)("sp_only") Is System.DBNull.Value Then
                                    Try
                                        If Not currentInstallIsnDS.Tables("AppInfo").Columns.Contains("sp_only") Then
                                            Dim newColumn As New DataColumn("sp_only")
                                            currentInstallIsnDS.Tables("AppInfo").Columns.Add(newColumn)
                                        End If
                                        If Not currentInstallIsnDS.Tables("AppInfo").Columns.Contains("sp_version") Then
                                            Dim newColumn As New DataColumn("sp_version")
                                            currentInstallIsnDS.Tables("AppInfo").Columns.Add(newColumn)
                                        End If
                                        currentInstallIsnDS.Tables("AppInfo").Rows(0)("sp_only") = 0
                                        currentInstallIsnDS.Tables("AppInfo").Rows(0)("sp_version") = newInstallIsnDS.Tables("AppInfo").Rows(0)("sp_version")
                                        currentInstallIsnDS.AcceptChanges()
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        Else
                            ' When the package has no sp_only column, an installed manifest that
                            ' has sp_version gets sp_only -1 and an empty sp_version.
                            Try
                                'assuming this setup is not a hotfix.
                                If currentInstallIsnDS.Tables("AppInfo").Columns.Contains("sp_version") Then
                                    currentInstallIsnDS.Tables("AppInfo").Rows(0)("sp_only") = "-1"
                                    currentInstallIsnDS.Tables("AppInfo").Rows(0)("sp_version") = ""
                                    currentInstallIsnDS.AcceptChanges()
                                End If
                            Catch ex As Exception

                            End Try
                        End If

                        ' The sr_only and sr_version columns follow the same rules as sp_only and
                        ' sp_version above.
                        If newInstallIsnDS.Tables("AppInfo").Columns.Contains("sr_only") Then
                            If newInstallIsnDS.Tables("AppInfo").Rows.Count > 0 Then
                                If Not newInstallIsnDS.Tables("AppInfo").Rows(0)("sr_only") Is System.DBNull.Value Then
                                    Try
                                        If Not currentInstallIsnDS.Tables("AppInfo").Columns.Contains("sr_only") Then
                                            Dim newColumn As New DataColumn("sr_only")
                                            currentInstallIsnDS.Tables("AppInfo").Columns.Add(newColumn)
                                        End If
                                        If Not currentInstallIsnDS.Tables("AppInfo").Columns.Contains("sr_version") Then
                                            Dim newColumn As New DataColumn("sr_version")
                                            currentInstallIsnDS.Tables("AppInfo").Columns.Add(newColumn)
                                        End If
                                        currentInstallIsnDS.Tables("AppInfo").Rows(0)("sr_only") = 0
                                        currentInstallIsnDS.Tables("AppInfo").Rows(0)("sr_version") = newInstallIsnDS.Tables("AppInfo").Rows(0)("sr_version")
                                        currentInstallIsnDS.AcceptChanges()
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                        Else
                            Try
                                'assuming this setup is not a hotfix.
                                If currentInstallIsnDS.Tables("AppInfo").Columns.Contains("sr_version") Then
                                    currentInstallIsnDS.Tables("AppInfo").Rows(0)("sr_only") = "-1"
                                    currentInstallIsnDS.Tables("AppInfo").Rows(0)("sr_version") = ""
                                    currentInstallIsnDS.AcceptChanges()
                                End If
                            Catch ex As Exception

                            End Try
                        End If


                        ' Every AppInfo column of the package is then copied over row 0 of the
                        ' installed manifest, adding the column first when missing. Because this
                        ' runs after the sp and sr handling, any of those columns the package has
                        ' ends with the package's value. Both AppInfo tables need at least one
                        ' row.
                        For Each column In newInstallIsnDS.Tables("AppInfo").Columns
                            If Not currentInstallIsnDS.Tables("AppInfo").Columns.Contains(column.ColumnName) Then
                                Dim newColumn As New DataColumn(column.ColumnName)
                                currentInstallIsnDS.Tables("AppInfo").Columns.Add(newColumn)
                                currentInstallIsnDS.Tables("AppInfo").AcceptChanges()
                            End If
                            currentInstallIsnDS.Tables("AppInfo").Rows(0)(column.ColumnName) = newInstallIsnDS.Tables("AppInfo").Rows(0)(column.ColumnName)
                        Next
                    End If

                    ' The installed files table gains any column the package manifest has, so the
                    ' update below can store it.
                    For Each column In newInstallIsnDS.Tables("files").Columns
                        If Not currentInstallIsnDS.Tables("files").Columns.Contains(column.ColumnName) Then
                            Dim newcolumn As New DataColumn(column.ColumnName)
                            currentInstallIsnDS.Tables("files").Columns.Add(newcolumn)
                            currentInstallIsnDS.Tables("files").AcceptChanges()
                        End If
                    Next

                    ' Each scheduled file updates the installed row with the same name and path,
                    ' or becomes a new row. Values are copied for every installed column that
                    ' installation_files also has, so temp_path is stored only if the installed
                    ' table already has such a column.
                    For Each row In _installFilesDT.Rows
                        rows = currentInstallIsnDS.Tables("files").Select("name='" & row("name") & "' and path='" & row("path") & "'")
                        If rows.Length > 0 Then
                            dsRow = rows(0)
                        Else
                            dsRow = currentInstallIsnDS.Tables("files").NewRow
                        End If
                        For Each column In currentInstallIsnDS.Tables("files").Columns
                            If _installFilesDT.Columns.Contains(column.ColumnName) Then
                                dsRow.Item(column.ColumnName) = row.Item(column.ColumnName)
                            End If
                        Next

                        ' An existing row is committed in place, while a new row is added only
                        ' after its values are set.
                        If rows.Length > 0 Then
                            currentInstallIsnDS.Tables("files").AcceptChanges()
                        Else
                            currentInstallIsnDS.Tables("files").Rows.Add(dsRow)
                        End If
                    Next

                    'do the same for folders
                    For Each column In newInstallIsnDS.Tables("folders").Columns
                        If Not currentInstallIsnDS.Tables("folders").Columns.Contains(column.ColumnName) Then
                            Dim newcolumn As New DataColumn(column.ColumnName)
                            currentInstallIsnDS.Tables("folders").Columns.Add(newcolumn)
                            currentInstallIsnDS.Tables("folders").AcceptChanges()
                        End If
                    Next

                    ' Every non-blank relative path of a scheduled file is added to the folders
                    ' table once; files at the root add nothing.
                    For Each row In _installFilesDT.Rows
                        'add in the folder path to isn dataset
                        If row("path").ToString.Trim <> "" Then
                            rows = currentInstallIsnDS.Tables("folders").Select("folderPath='" & row("path") & "'")
                            If rows.Length = 0 Then
                                dsRow = currentInstallIsnDS.Tables("folders").NewRow
                                dsRow("folderPath") = row("path")
                                currentInstallIsnDS.Tables("folders").Rows.Add(dsRow)
                            End If
                        End If
                    Next

                    ' The installed manifest is made writable before it is rewritten in encoded
                    ' form.
                    Dim installation As New installations
                    installation.setReadOnly(isnFilePath, False)
                    encoder.WriteEncodedXMLFile(currentInstallIsnDS.GetXml, isnFilePath)
                Catch ex As Exception

                End Try
            End If
        Else
            'if the file doesn't exist copy it over
            If File.Exists(installationIsnFilePath) Then
                ' With no installed manifest, the package manifest is copied into its place.
                File.Copy(installationIsnFilePath, isnFilePath, True)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns 1 when file1 looks older than file2 by FileVersion, ProductVersion or last write
    ''' time, 0 when none of these is lower, and -2 when either file is missing.
    ''' </summary>
    Public Function compareVersions(ByVal file1 As String, ByVal file2 As String) As Integer
        Dim compared As Integer = -2
        Dim fileInfo1, fileInfo2 As FileInfo
        Dim fileVersion1, fileVersion2 As FileVersionInfo

        If File.Exists(file1) And File.Exists(file2) Then
            fileInfo1 = New FileInfo(file1)
            fileVersion1 = FileVersionInfo.GetVersionInfo(file1)
            fileInfo2 = New FileInfo(file2)
            fileVersion2 = FileVersionInfo.GetVersionInfo(file2)
            ' The version strings are compared as text, and any one of the three lower values is
            ' enough to return 1.
            If fileVersion1.FileVersion < fileVersion2.FileVersion Or fileVersion1.ProductVersion < fileVersion2.ProductVersion Or _
             fileInfo1.LastWriteTime < fileInfo2.LastWriteTime Then
                compared = 1
            Else
                compared = 0
            End If
        Else
            'files don't exist
        End If
        Return compared
    End Function

    ''' <summary>
    ''' Builds the list of components, with their dependencies, that the machine still lacks for an
    ''' install mode and model, reading the encoded component file at compRifPath. Returns Nothing
    ''' when that file is missing or on a cancel. Any exception ends the scan and returns the rows
    ''' gathered so far.
    ''' </summary>
    Public Function getComponentsForInstallation(ByVal compRifPath As String, ByVal installMode As Integer, ByVal modelName As String, _
                                                 Optional ByVal modelIDParam As Integer = -1, Optional ByRef cancelContainer As Object = Nothing, _
                                                 Optional ByVal filterForSpecificComponent() As String = Nothing, _
                                                 Optional ByVal compsToBypass As ArrayList = Nothing, Optional ByVal mainForm As Object = Nothing) As DataTable
        If Not File.Exists(compRifPath) Then
            Return Nothing
        End If
        Dim compRifDS As New DataSet
        Dim modelIDRowFilter, compRowFilter, depsRowFilter As String
        Dim compRows, compDepsRow, depCompRow As DataRow()
        Dim isInstallMethod As MethodInfo
        Dim parameters() As String
        Dim isInstalledCompFlag As Object
        'An instance of the installations class that will house all the comp installation methods
        modelIDRowFilter = "" : compRowFilter = "" : depsRowFilter = ""
        Dim cpuByteSize As Integer
        Dim newRow As DataRow
        Dim newComponentsTable As New DataTable
        Dim sqlFolderPath As String = ""
        Dim osVer As Integer
        Dim osInfo As String = ""
        'gets the model number that is being installed. only used for telling SQL setup which reg res files to edit.
        Dim modelNumber As Integer
        Dim tmpInstallation As Object
        Dim componentFound As Boolean
        Try
            ' initComponentTable replaces newComponentsTable through ByRef with a fresh components
            ' table, and rows are added to that table.
            Call initComponentTable(newComponentsTable)

            If UserHasCancelledOperation(cancelContainer) Then
                Exit Function
            End If

            encoder.getEncodedXMLFile(compRifPath, compRifDS)
            ' The installMode filter starts as mode equal to installMode. Mode 8 skips every
            ' model, bypass and lockout clause below and takes all rows for that mode.
            modelIDRowFilter = "mode='" & installMode & "' "

            tmpInstallation = New installations
            'If model number is passed that is used
            'changed to get everything for portable bios, not components
            If installMode <> "8" Then
                ' An explicit model id filters on model_id. Otherwise the model name filters on
                ' model, and the id is read from the first matching row, or 0 when none match.
                If modelIDParam <> -1 Then
                    modelNumber = modelIDParam
                    ' mainForm is read late-bound here, so it must be passed for any mode other
                    ' than 8. A standalone preview install further limits rows to a fixed set of
                    ' comp_id values.
                    If Not mainForm._isStandAlonePreviewInstall Then
                        modelIDRowFilter &= " AND model_id='" & modelNumber & "'"
                    Else
                        modelIDRowFilter &= " AND model_id='" & modelNumber & "' AND (comp_id= 2 OR comp_id = 3 OR comp_id = 16 OR comp_id = 17)"
                    End If
                Else
                    If Not mainForm._isStandAlonePreviewInstall Then
                        modelIDRowFilter &= " AND model='" & modelName & "'"
                    Else
                        modelIDRowFilter &= " AND model='" & modelName & "' AND (comp_id= 2 OR comp_id = 3 OR comp_id = 16 OR comp_id = 17)"
                    End If

                    compRows = compRifDS.Tables("installMode").Select(modelIDRowFilter)
                    'only expected to return one row
                    modelNumber = 0
                    If compRows.Length > 0 Then
                        modelNumber = compRows(0)("model_id")
                    End If
                End If

                'removes ARCNET from standard install if bypassing ARCNET installation (from the lockout)
                If Not compsToBypass Is Nothing Then
                    ' Each bypassed id adds an exclusion; for example, ids 4 and 9 append AND
                    ' (comp_id<>'4' AND comp_id<>'9') to the filter.
                    If compsToBypass.Count > 0 Then
                        modelIDRowFilter = modelIDRowFilter & " AND ("
                        For i As Integer = 0 To compsToBypass.Count - 1
                            If i = compsToBypass.Count - 1 Then
                                modelIDRowFilter &= "comp_id<>'" & compsToBypass.Item(i) & "'"
                            Else
                                modelIDRowFilter &= "comp_id<>'" & compsToBypass.Item(i) & "' AND "
                            End If
                        Next
                        modelIDRowFilter = modelIDRowFilter & ")"
                    End If
                End If

                'a lockout can be placed on components in model definition file. check the model.def to see if specific components are being imaged
                sqlFolderPath = Path.Combine(Application.StartupPath, "model.def")
                'component was found in lockout from model.def
                If tmpInstallation.getLockoutComponentName(modelNumber, sqlFolderPath) = 2 Then
                    'only ARCNET will be installed
                    modelIDRowFilter = modelIDRowFilter & " AND lockout_ComponentName<>2"
                End If
            End If

            'gets all the components for the model
            compRows = compRifDS.Tables("installMode").Select(modelIDRowFilter)
            ' The final installMode select uses the model, bypass and lockout clauses built above;
            ' a lockout value of 2 from model.def beside the executable excludes rows whose
            ' lockout_ComponentName is 2. The components table is copied into _compDT so
            ' installComponentsViaDatatable can later hand it to the SQL setup form.
            _compDT = compRifDS.Tables("components").Copy

            ' The bitness filters accept rows whose system_byte_size is 2 or equal to this value.
            ' A 64-bit system maps to 1, and 32-bit or any other answer maps to 0.
            Select Case tmpInstallation.getSysBitSize()
                Case 32
                    cpuByteSize = 0
                Case 64
                    cpuByteSize = 1
                Case Else
                    cpuByteSize = 0
            End Select

            ' osVer is filled through the third argument and used in the OS range filters.
            osInfo = tmpInstallation.getOSInformation(, , osVer)
            ' A non-empty filterForSpecificComponent keeps only rows whose comp_id equals one of
            ' its entries; Nothing or an empty array keeps all rows.
            For Each compRow In compRows
                componentFound = False
                'checks to see if user canceled the operation

                If Not filterForSpecificComponent Is Nothing Then
                    If filterForSpecificComponent.Length > 0 Then
                        'if its filtered set to false
                        For i As Integer = 0 To filterForSpecificComponent.Length - 1
                            If compRow("comp_id") = filterForSpecificComponent(i) Then
                                componentFound = True
                                Exit For
                            End If
                        Next
                    Else
                        componentFound = True
                    End If
                Else
                    componentFound = True
                End If

                If componentFound Then
                    If UserHasCancelledOperation(cancelContainer) Then
                        Exit Function
                    End If

                    Application.DoEvents()
                    ' The component row must match the id and, where those columns exist, the
                    ' bitness and OS range. For example, with osVer 6 a row with minimum 5 and
                    ' maximum 6 matches, and a minimum of -1 matches any OS.
                    compRowFilter = ("id='" & compRow("comp_id") & "'")
                    If compRifDS.Tables("components").Columns.Contains("system_byte_size") Then
                        compRowFilter = compRowFilter & " and (system_byte_size='2' or system_byte_size='" & cpuByteSize & "')"
                    End If
                    If compRifDS.Tables("components").Columns.Contains("os_version_minimum") Then
                        compRowFilter = compRowFilter & " and (os_version_minimum='-1' or (" & osVer & ">=os_version_minimum and " & osVer & "<=os_version_maximum))"
                    End If

                    compDepsRow = compRifDS.Tables("components").Select(compRowFilter)

                    'looks for components and their respective dependencies
                    If compDepsRow.Length > 0 AndAlso Not compDepsRow(0)("dependency") = -1 Then
                        ' A dependency value other than -1 names the dependencies rows whose
                        ' dependant column holds that value. Those rows are filtered by bitness
                        ' and OS like the component.
                        depsRowFilter = ("dependant='" & compDepsRow(0)("dependency") & "'")
                        If compRifDS.Tables("dependencies").Columns.Contains("system_byte_size") Then
                            depsRowFilter = depsRowFilter & " and (system_byte_size='2' or system_byte_size='" & cpuByteSize & "')"
                        End If
                        If compRifDS.Tables("dependencies").Columns.Contains("os_version_minimum") Then
                            depsRowFilter = depsRowFilter & " and (os_version_minimum='-1' or (" & osVer & ">=os_version_minimum and " & osVer & "<=os_version_maximum))"
                        End If
                        depCompRow = compRifDS.Tables("dependencies").Select(depsRowFilter)

                        For Each dependencyRow In depCompRow
                            ' is_installed_call names a public method on installations, found by
                            ' reflection. Its parameters are semicolon-separated strings, and an
                            ' empty value means a call with no arguments.
                            isInstallMethod = (tmpInstallation.GetType()).GetMethod(dependencyRow("is_installed_call"))
                            parameters = dependencyRow("is_installed_call_parameters").ToString.Split(";")
                            If parameters.Length = 1 And parameters(0) = "" Then
                                isInstalledCompFlag = isInstallMethod.Invoke(tmpInstallation, Nothing)
                            Else
                                'replaces "installDirectory" with the user's installation path
                                For i As Integer = 0 To parameters.Length - 1
                                    ' Each parameter is lowercased as a whole before
                                    ' *installdirectory* is replaced. Every argument reaches the
                                    ' method in lower case, with the installation path inserted in
                                    ' its own case.
                                    parameters(i) = parameters(i).ToLower.Replace("*installdirectory*", _installationPath)
                                Next
                                isInstalledCompFlag = isInstallMethod.Invoke(tmpInstallation, parameters)
                            End If
                            Application.DoEvents()
                            'If dependency comp is installed skip the initialization of the data table
                            If Not isInstalledCompFlag Then

                                ' Missing dependencies are added ahead of the component that needs
                                ' them, with dependency set to -1. installComponentsViaDatatable
                                ' therefore runs them first.
                                newRow = newComponentsTable.NewRow
                                newRow.Item("id") = dependencyRow("id")
                                newRow("name") = dependencyRow("name")
                                newRow("system_byte_size") = dependencyRow("system_byte_size")
                                newRow("file_name") = dependencyRow("file_name")
                                newRow("is_installed_call") = dependencyRow("is_installed_call")
                                newRow("is_installed_call_parameters") = dependencyRow("is_installed_call_parameters")
                                newRow("location") = dependencyRow("location")
                                newRow("command") = dependencyRow("command")
                                newRow("dependency") = -1
                                newRow("destination_folder") = dependencyRow("destination_folder")

                                newComponentsTable.Rows.Add(newRow)
                            End If
                            If UserHasCancelledOperation(cancelContainer) Then
                                Exit Function
                            End If
                        Next
                    End If

                    'add this comp's info to a data table
                    If compDepsRow.Length > 0 Then
                        ' Only the first matching component row is used. If no row passes the
                        ' bitness and OS filter, the component is left out without error.
                        isInstallMethod = (tmpInstallation.GetType()).GetMethod(compDepsRow(0)("is_installed_call"))
                        If UserHasCancelledOperation(cancelContainer) Then
                            Exit Function
                        End If

                        parameters = compDepsRow(0)("is_installed_call_parameters").ToString.Split(";")
                        If parameters.Length = 1 And parameters(0) = "" Then
                            isInstalledCompFlag = isInstallMethod.Invoke(tmpInstallation, Nothing)
                        Else
                            'replace "installDirectory" with the user's installation path
                            For i As Integer = 0 To parameters.Length - 1
                                parameters(i) = parameters(i).ToLower.Replace("*installdirectory*", _installationPath)
                            Next
                            isInstalledCompFlag = isInstallMethod.Invoke(tmpInstallation, parameters)
                        End If
                        If UserHasCancelledOperation(cancelContainer) Then
                            Exit Function
                        End If

                        Application.DoEvents()
                        ' The component joins the list only when its check returns False, and it
                        ' keeps its dependency value as read.
                        If Not isInstalledCompFlag Then

                            newRow = newComponentsTable.NewRow
                            newRow.Item("id") = compDepsRow(0)("id")
                            newRow("name") = compDepsRow(0)("name")
                            newRow("system_byte_size") = compDepsRow(0)("system_byte_size")
                            newRow("file_name") = compDepsRow(0)("file_name")
                            newRow("is_installed_call") = compDepsRow(0)("is_installed_call")
                            newRow("is_installed_call_parameters") = compDepsRow(0)("is_installed_call_parameters")
                            newRow("location") = compDepsRow(0)("location")
                            newRow("command") = compDepsRow(0)("command")
                            newRow("dependency") = compDepsRow(0)("dependency")
                            newRow("destination_folder") = compDepsRow(0)("destination_folder")

                            newComponentsTable.Rows.Add(newRow)
                        End If
                    End If
                    Application.DoEvents()
                    If UserHasCancelledOperation(cancelContainer) Then
                        Exit Function
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        ' For each selected installMode row, the table holds that row's dependencies first and
        ' then the component.
        Return newComponentsTable
    End Function

    ''' <summary>
    ''' Does the same selection as getComponentsForInstallation, but over the
    ''' model_independent_components table, whose rows hold the full component data themselves.
    ''' Returns Nothing when the file is missing and an empty table when that table does not exist.
    ''' </summary>
    Public Function getModelIndependentComponentsForInstallation(ByVal compRifPath As String, Optional ByRef cancelContainer As Object = Nothing, _
                                                                 Optional ByVal mainForm As Object = Nothing) As DataTable
        If Not File.Exists(compRifPath) Then
            Return Nothing
        End If
        Dim compRifDS As New DataSet
        Dim compRowFilter, depsRowFilter As String
        Dim compRows, compDepsRow, depCompRow As DataRow()
        Dim isInstallMethod As MethodInfo
        Dim parameters() As String
        Dim isInstalledCompFlag As Object
        'An instance of the installations class that will house all the comp installation methods
        Dim tmpInstallation As Object
        compRowFilter = "" : depsRowFilter = ""
        Dim cpuByteSize As Integer
        Dim newRow As DataRow
        Dim newComponentsTable As New DataTable
        Dim osVer As Integer
        Dim osInfo As String = ""

        Call initComponentTable(newComponentsTable)

        Try
            If UserHasCancelledOperation(cancelContainer) Then
                Exit Function
            End If

            encoder.getEncodedXMLFile(compRifPath, compRifDS)

            If Not compRifDS.Tables.Contains("model_independent_components") Then
                Return newComponentsTable
            End If

            tmpInstallation = New installations
            _compDT = compRifDS.Tables("components").Copy

            Select Case tmpInstallation.getSysBitSize()
                Case 32
                    cpuByteSize = 0
                Case 64
                    cpuByteSize = 1
                Case Else
                    cpuByteSize = 0
            End Select

            osInfo = tmpInstallation.getOSInformation(, , osVer)


            ' Filter clauses are added only for columns that exist. On a 64-bit system with both
            ' columns the filter is (system_byte_size='2' or system_byte_size='1') and the OS
            ' range clause; with neither column, the empty filter selects every row.
            If compRifDS.Tables("model_independent_components").Columns.Contains("system_byte_size") Then
                compRowFilter = "(system_byte_size='2' or system_byte_size='" & cpuByteSize & "')"
            End If

            If compRifDS.Tables("model_independent_components").Columns.Contains("os_version_minimum") Then
                If compRowFilter <> "" Then
                    compRowFilter &= " and "
                End If

                compRowFilter &= "(os_version_minimum='-1' or (" & osVer & ">=os_version_minimum and " & osVer & "<=os_version_maximum))"
            End If

            'gets all the components for the model
            compRows = compRifDS.Tables("model_independent_components").Select(compRowFilter)

            For Each compRow In compRows
                If UserHasCancelledOperation(cancelContainer) Then
                    Exit Function
                End If

                Application.DoEvents()

                ' Dependencies are resolved and checked as in getComponentsForInstallation and
                ' added ahead of the component.
                If Not compRow("dependency") = -1 Then
                    depsRowFilter = "dependant='" & compRow("dependency") & "'"

                    If compRifDS.Tables("dependencies").Columns.Contains("system_byte_size") Then
                        depsRowFilter = depsRowFilter & " and (system_byte_size='2' or system_byte_size='" & cpuByteSize & "')"
                    End If

                    If compRifDS.Tables("dependencies").Columns.Contains("os_version_minimum") Then
                        depsRowFilter = depsRowFilter & " and (os_version_minimum='-1' or (" & osVer & ">=os_version_minimum and " & osVer & "<=os_version_maximum))"
                    End If

                    depCompRow = compRifDS.Tables("dependencies").Select(depsRowFilter)

                    For Each dependencyRow In depCompRow
                        isInstallMethod = (tmpInstallation.GetType()).GetMethod(dependencyRow("is_installed_call"))
                        parameters = dependencyRow("is_installed_call_parameters").ToString.Split(";")

                        If parameters.Length = 1 And parameters(0) = "" Then
                            isInstalledCompFlag = isInstallMethod.Invoke(tmpInstallation, Nothing)
                        Else
                            'replaces "installDirectory" with the user's installation path
                            For i As Integer = 0 To parameters.Length - 1
                                parameters(i) = parameters(i).ToLower.Replace("*installdirectory*", _installationPath)
                            Next

                            isInstalledCompFlag = isInstallMethod.Invoke(tmpInstallation, parameters)
                        End If

                        Application.DoEvents()
                        'If dependency comp is installed skip the initialization of the data table
                        If Not isInstalledCompFlag Then

                            newRow = newComponentsTable.NewRow
                            newRow.Item("id") = dependencyRow("id")
                            newRow("name") = dependencyRow("name")
                            newRow("system_byte_size") = dependencyRow("system_byte_size")
                            newRow("file_name") = dependencyRow("file_name")
                            newRow("is_installed_call") = dependencyRow("is_installed_call")
                            newRow("is_installed_call_parameters") = dependencyRow("is_installed_call_parameters")
                            newRow("location") = dependencyRow("location")
                            newRow("command") = dependencyRow("command")
                            newRow("dependency") = -1
                            newRow("destination_folder") = dependencyRow("destination_folder")

                            newComponentsTable.Rows.Add(newRow)
                        End If

                        If UserHasCancelledOperation(cancelContainer) Then

                            Exit Function
                        End If
                    Next
                End If

                ' The component's own check uses its row directly, since this table already
                ' carries the component columns.
                isInstallMethod = (tmpInstallation.GetType()).GetMethod(compRow("is_installed_call"))

                If UserHasCancelledOperation(cancelContainer) Then
                    Exit Function
                End If

                parameters = compRow("is_installed_call_parameters").ToString.Split(";")
                If parameters.Length = 1 And parameters(0) = "" Then
                    isInstalledCompFlag = isInstallMethod.Invoke(tmpInstallation, Nothing)
                Else
                    'replace "installDirectory" with the user's installation path
                    For i As Integer = 0 To parameters.Length - 1
                        parameters(i) = parameters(i).ToLower.Replace("*installdirectory*", _installationPath)
                    Next

                    isInstalledCompFlag = isInstallMethod.Invoke(tmpInstallation, parameters)
                End If

                If UserHasCancelledOperation(cancelContainer) Then
                    Exit Function
                End If

                Application.DoEvents()
                If Not isInstalledCompFlag Then

                    newRow = newComponentsTable.NewRow
                    newRow.Item("id") = compRow("id")
                    newRow("name") = compRow("name")
                    newRow("system_byte_size") = compRow("system_byte_size")
                    newRow("file_name") = compRow("file_name")
                    newRow("is_installed_call") = compRow("is_installed_call")
                    newRow("is_installed_call_parameters") = compRow("is_installed_call_parameters")
                    newRow("location") = compRow("location")
                    newRow("command") = compRow("command")
                    newRow("dependency") = compRow("dependency")
                    newRow("destination_folder") = compRow("destination_folder")

                    newComponentsTable.Rows.Add(newRow)
                End If
                Application.DoEvents()

                If UserHasCancelledOperation(cancelContainer) Then
                    Exit Function
                End If
            Next

        Catch ex As Exception
        End Try
        Return newComponentsTable
    End Function

    ''' <summary>
    ''' Replaces the caller's table through ByRef with an empty components table whose columns are
    ''' all strings.
    ''' </summary>
    Private Sub initComponentTable(ByRef componentTable As DataTable)
        componentTable = New DataTable("components")
        componentTable.Columns.Add("id")
        componentTable.Columns.Add("name")
        componentTable.Columns.Add("system_byte_size")
        componentTable.Columns.Add("file_name")
        componentTable.Columns.Add("is_installed_call")
        componentTable.Columns.Add("is_installed_call_parameters")
        componentTable.Columns.Add("location")
        componentTable.Columns.Add("command")
        componentTable.Columns.Add("dependency")
        componentTable.Columns.Add("destination_folder")
        componentTable.Columns.Add("is_installed")
    End Sub

    ''' <summary>
    ''' When cancelContainer is given and its pause flag is set, pumps pending UI messages once and
    ''' then reports its cancel flag. When pause is not set, or no container is given, it reports
    ''' False. pause and cancel are read late-bound, so any object with those members works.
    ''' </summary>
    Private Function UserHasCancelledOperation(ByRef cancelContainer As Object) As Boolean
        Dim flag As Boolean
        If Not cancelContainer Is Nothing Then
            While cancelContainer.pause
                Call Application.DoEvents()
                If cancelContainer.cancel = True Then
                    flag = True
                    Exit While
                Else
                    flag = False
                    Exit While
                End If
            End While
        Else
            flag = False
        End If
        Return flag
    End Function

    ''' <summary>
    ''' Runs the setup command of each row from the component selection, in order, and stops at the
    ''' first problem. Returns 1 when every row installed and passed its is-installed check, 0 on a
    ''' non-zero exit code, failed check, cancel or exception, and -1 when a row's file is missing.
    ''' currentIndex holds the zero-based row being processed, so after a 0 or -1 the caller can
    ''' tell which row stopped the run.
    ''' </summary>
    Public Function installComponentsViaDatatable(ByVal missingInstallations As DataTable, ByVal redistParentFolder As String, _
                                                  ByVal localDBCFile As String, _
                                                  ByRef currentIndex As Integer, Optional ByRef progressBar As Object = Nothing, Optional ByRef statusLabel As Object = Nothing, Optional ByRef cancelContainer As Object = Nothing) As Integer
        Dim currentCount As Integer = 1
        Dim commandFilePath As String
        Dim parameterChk As Object
        Dim isInstallMethod As MethodInfo
        Dim isInstallMethodparameters() As String
        Dim tempInstallation As New installations

        Try
            If Not progressBar Is Nothing Then
                progressBar.Value = 0
                progressBar.Maximum = missingInstallations.Rows.Count
            End If

            If UserHasCancelledOperation(cancelContainer) Then
                Exit Function
            End If


            ' Rows are processed in table order, so dependencies listed ahead of a component
            ' install first.
            For Each row As DataRow In missingInstallations.Rows
                'logs the current operation the method will perform
                currentIndex = (currentCount - 1)
                'Constructs the reference for the command file and program
                commandFilePath = Path.Combine(redistParentFolder, row("location"))
                'splits the command up in the case that there are parameters for the command file

                Dim tmpCommandStringArray() As String = row("command").ToString.Split(";")

                ' The status count starts at 1; for example, the second of five rows shows
                ' Installing (2 of 5) followed by its name.
                If Not statusLabel Is Nothing Then
                    statusLabel.text = ("Installing (" & currentCount & " of " & missingInstallations.Rows.Count & ") : " & row("name"))
                    Application.DoEvents()
                End If

                ' The row's location must resolve to an existing file under redistParentFolder,
                ' otherwise the whole run stops with -1.
                If File.Exists(commandFilePath) Then
                    If UserHasCancelledOperation(cancelContainer) Then
                        Return 0
                    End If

                    Dim exitCode As Integer

                    ' The command column is split on semicolons, and its first token picks the
                    ' action.
                    Select Case tmpCommandStringArray(0).ToLower
                        'This currently only works with non-encrypted txt files. If need be put in a method for the encrypted files later
                        Case "transfer_file"
                            ' transfer_file copies the located file to destination_folder plus
                            ' file_name. When the token is present, the whole destination is
                            ' lowercased before the installation path is put in. A failed transfer
                            ' maps to exit code 1603, which the check below treats as a failure.
                            Dim transferDestination As String = Path.Combine(row("destination_folder"), row("file_name"))
                            If transferDestination.ToLower.Contains("*installdirectory*") Then
                                transferDestination = transferDestination.ToLower.Replace("*installdirectory*", _installationPath)
                            End If

                            If tempInstallation.installation_transfer_file(commandFilePath, transferDestination) Then
                                exitCode = 0
                            Else
                                exitCode = 1603
                            End If
                        ' edit_ini tokens are the source XML file, the output INI file, the
                        ' section to edit and the new value. Both files are taken from the folder
                        ' of the located program, and that program is then run with no arguments.
                        Case "edit_ini"
                            Dim w2 As IO.StreamWriter = Nothing
                            Try
                                Dim setupConfigINI2 As New DataSet
                                Dim redistFile As New IO.FileInfo(Path.Combine(redistParentFolder, row("location")))
                                Dim ini_File_FullPath As String = Path.Combine(redistFile.DirectoryName, tmpCommandStringArray(1))
                                Dim tableNameStr As String = tmpCommandStringArray(3)
                                Dim editVal As String = tmpCommandStringArray(4)
                                If editVal.ToLower.Contains("*installdirectory*") Then
                                    editVal = editVal.ToLower.Replace("*installdirectory*", _installationPath)
                                End If
                                Dim iniReaderSettings As New Xml.XmlReaderSettings
                                iniReaderSettings.DtdProcessing = Xml.DtdProcessing.Ignore
                                iniReaderSettings.XmlResolver = Nothing
                                ' DTDs are ignored and no resolver is set, so reading the XML
                                ' fetches no external entities.
                                Using iniReader As Xml.XmlReader = Xml.XmlReader.Create(ini_File_FullPath, iniReaderSettings)
                                    Call setupConfigINI2.ReadXml(iniReader)
                                End Using
                                ' The source is read first; FileMode.Create then truncates an existing output file.
                                Dim newSetupConfig As New IO.FileStream(Path.Combine(redistFile.DirectoryName, tmpCommandStringArray(2)), FileMode.Create, FileAccess.Write)
                                w2 = New IO.StreamWriter(newSetupConfig)
                                Dim ScsTable2 As DataTable
                                Dim ScsRow2 As DataRow
                                ' Each table becomes a bracketed section header, then the first
                                ' column of every row, then a blank line. In the section named by
                                ' token 3, compared case-insensitively, every row's first value is
                                ' replaced with the new value. For example, a table port with one
                                ' row 80 writes [port], then 80, then an empty line.
                                For Each ScsTable2 In setupConfigINI2.Tables
                                    Call w2.WriteLine("[" & ScsTable2.TableName & "]")
                                    For Each ScsRow2 In ScsTable2.Rows
                                        'Determine if the table is the one we want to edit
                                        If ScsTable2.TableName.ToLower = tableNameStr.ToLower Then
                                            'Since the table we wish to alter only has one value change the item in the table with that value
                                            ScsRow2(0) = editVal
                                        End If
                                        Call w2.WriteLine(ScsRow2(0).ToString)
                                    Next
                                    Call w2.WriteLine("")
                                Next
                                Call w2.Close()
                            Catch ex As Exception
                                ' A failed conversion counts as a failed install of this row.
                                If w2 IsNot Nothing Then w2.Close()
                                Return 0
                            End Try


                            ' The process is polled in a loop that pumps UI messages until it
                            ' exits, and its exit code decides success.
                            Dim installScript As Process = Process.Start(commandFilePath, "")

                            While (Not installScript.HasExited)
                                System.Windows.Forms.Application.DoEvents()
                            End While

                            exitCode = installScript.ExitCode

                        Case "sql_install"
                            'grab the token that is passed, it is used as the setup arguments unless an install string is built
                            Dim setupArguments As String = tmpCommandStringArray(1)
                            ' The second command token is the default setup argument string, and
                            ' the built-in default password is used unless the SQL form supplies
                            ' another.
                            Dim newPassword As String = _defaultPassword

                            'check set if sql needs to be dynamic
                            Dim installStr As String = ""
                            Dim filePath As String = ""
                            Dim sqlVersion As Integer
                            Dim languageFlag As Integer

                            Debug.WriteLine("SQLVersion=" & sqlVersion & " ; SQLLang=" & languageFlag)

                            'take any version of SQL
                            If sqlVersion = "-1" Then
                                Dim osInfo As String = installations.getOSInformation(True, True, -1, -1, -1, "-1", -1, -1)
                                Dim osInfoArray() As String = osInfo.Split(".")
                                Dim osVersion As String = osInfoArray(0) & "." & osInfoArray(1)
                                If osVersion = "5.0" Then
                                    sqlVersion = 2005
                                Else
                                    'check for SQL 2005 --> this has the highest priority
                                    If tempInstallation.isSQLExpressInstalled(2005) Then
                                        sqlVersion = 2005
                                    Else
                                        sqlVersion = 2008
                                    End If
                                End If
                            End If

                            'Create an instance of the SQL form
                            Dim frmSQLAdvance As New FormSQLAdvanced
                            'take any language as long as one is selected
                            If languageFlag = "-1" Then
                                frmSQLAdvance.formInitialize(_compDT, sqlVersion)
                                frmSQLAdvance.ShowDialog()

                                'get the values from the advanced form
                                newPassword = frmSQLAdvance._newPassword
                                installStr = frmSQLAdvance._installStr
                                languageFlag = frmSQLAdvance._installedLanguage
                                filePath = frmSQLAdvance._filePath

                                'add complete language to a local db file
                                tempInstallation.addSQLInstallInfoToDBC(localDBCFile, languageFlag, sqlVersion, newPassword, True)
                            Else
                                'create the install Code command line
                                frmSQLAdvance.constructSQLInstallStr(installStr, _compDT, filePath, languageFlag, False, newPassword)
                            End If

                            'this is when a language was selection
                            If installStr <> "" Then
                                ' When an install string was produced, it replaces the token
                                ' arguments, and the program becomes the form's file path under
                                ' redistParentFolder.
                                setupArguments = installStr
                                commandFilePath = Path.Combine(redistParentFolder, filePath)
                            End If

                            Dim installScript As Process = Process.Start(commandFilePath, setupArguments)

                            While (Not installScript.HasExited)
                                System.Windows.Forms.Application.DoEvents()
                            End While

                            exitCode = installScript.ExitCode
                        Case Else
                            ' Every other action runs the located program with the first token as
                            ' its argument string.
                            Dim commandInstallCodeStr As String = tmpCommandStringArray(0)

                            'Initiates the Sub-Process with which the commands will be executed
                            Dim installScript As Process = Process.Start(commandFilePath, commandInstallCodeStr)

                            'Wait for the process to exit first
                            While (Not installScript.HasExited)
                                System.Windows.Forms.Application.DoEvents()
                            End While
                            'gets the exit code from the performed process
                            'the USB_NPVERSIONCHECK.exe returns a value of 256 when all is good
                            exitCode = installScript.ExitCode
                            ' For a program path containing USB, matched case-sensitively, exit
                            ' code 256 counts as success.
                            If commandFilePath.Contains("USB") Then
                                If exitCode = 256 Then
                                    exitCode = 0
                                End If
                            End If

                    End Select

                    ' A non-zero exit code stops the run with 0 before the is-installed check
                    ' runs.
                    If (exitCode <> 0) Then
                        Return 0
                    Else
                        If UserHasCancelledOperation(cancelContainer) Then
                            Return 0
                        End If

                        'Gets the method specified in the comp dep table
                        isInstallMethod = (tempInstallation.GetType()).GetMethod(row("is_installed_call"))

                        '//////////////////////////////////////
                        'Does the installation Methods evaluation
                        If isInstallMethod Is Nothing Then
                            'no check to perform because no check is in place, so it's pre-dertermined to be true
                            parameterChk = True
                        Else
                            'Gets the parameter array the installation method needs, it will be "" when no params are needed,
                            'so just invoke
                            isInstallMethodparameters = row("is_installed_call_parameters").ToString.Split(";")
                            ' After a clean exit the row's is_installed_call must report success.
                            ' A method name that does not exist on installations counts as
                            ' installed.
                            If isInstallMethodparameters.Length = 1 And isInstallMethodparameters(0) = "" Then
                                parameterChk = isInstallMethod.Invoke(tempInstallation, Nothing)
                                If Not parameterChk Then
                                    'Installation of component failed
                                    Return 0
                                End If
                            Else
                                'replaces "installDirectory" with the user's installation path
                                For i As Integer = 0 To isInstallMethodparameters.Length - 1
                                    ' Parameters get the same lowercase and *installdirectory*
                                    ' treatment as during selection.
                                    isInstallMethodparameters(i) = isInstallMethodparameters(i).ToLower.Replace("*installdirectory*", Me._installationPath)
                                Next
                                'invoke the method with parameters
                                parameterChk = isInstallMethod.Invoke(tempInstallation, isInstallMethodparameters)
                                'determines if installation succeeded
                                If Not parameterChk Then
                                    'Installation of component failed
                                    Return 0
                                End If
                            End If
                        End If
                        'end of is_install evaluation
                        '//////////////////////////////////////

                    End If
                Else
                    'This component does not exist
                    Return -1
                End If

                ' The bar advances only after a row fully succeeds.
                If Not progressBar Is Nothing Then
                    progressBar.Value += 1
                    Application.DoEvents()
                End If

                If UserHasCancelledOperation(cancelContainer) Then
                    Return 0
                End If

                currentCount = (currentCount + 1)
            Next
            'if we made it this far, everything was successful
            Return 1
        Catch ex As Exception
            ' Any exception, such as a failed process start, ends the run with 0.
            Return 0
        End Try
    End Function

    'This method is meant to create shortcuts to programs that were just installed via the updater
    Public Sub createProgramShortCuts(ByVal depFilePath As String, ByVal licenseType As String, ByVal installationDirectory As String, ByVal installationName As String)
        'Initialize a new dataset
        Dim shortcuts As New DataSet
        'A null row place holder
        Dim shortcutRow As DataRow : Dim rows() As DataRow
        'Shortcut Filter
        Dim shortCutsFilter As String = ""
        'A variable to hold the combined path of the installationDirectory, installationName, and location to the binary for a shortcut-able application
        Dim appCombinedPath, shortcutPath, processStartInPath As String
        'A place holder for... well the parameters passed to CreateShortCut
        Dim iconArgument As String
        iconArgument = ""
        Dim windowStyle As Integer

        'Place Holder and check for the OS things
        Dim OSVersion As Integer
        Dim checkOSBit As Boolean          'Checks the lower portion of the OS [32 / 64]
        Dim OSSPID As Integer                   'Gets the SP Level of the OS

        'set the two flags to their default values
        checkOSBit = True
        OSSPID = -1

        'get the OS info and set the variables appropriately
        installations.getOSInformation(checkOSBit, False, OSVersion, OSSPID, -1, "-1", -1, -1)
        'reads the contents of the dep file into the dataset
        encoder.getEncodedXMLFile(depFilePath, shortcuts)
        'Forms a filter for the select method
        shortCutsFilter = "install_mode='" & licenseType & "' and (model_install_type='p' or model_install_type='b')"
        ' Reads the shortcuts table of the encoded dep file and processes only rows for the given
        ' license type whose model_install_type is p or b. Each row runs in its own Try, so one
        ' bad row does not stop the rest.
        rows = shortcuts.Tables("shortcuts").Select(shortCutsFilter)
        'Checks for record's existence
        For Each shortcutRow In rows
            Try
                Dim testLicenseType As String = shortcutRow("install_mode")

                'Check for PortableBIOS shortcut
                If testLicenseType = 8 Then
                    ' Rows with install mode 8 start the program at app_location instead of
                    ' creating a shortcut.
                    Dim testShortCutPath As String = shortcutRow("app_location")
                    System.Diagnostics.Process.Start(testShortCutPath)
                Else
                    'Generates Icon location array
                    Dim iconDestinationArray() As String = shortcutRow("icon_destination").ToString.Split(";")
                    'Generates the path needed to create the shortcut
                    'Note: 'Shortcut is the target of the lnk, Application is the program it calls up (or the target)
                    If shortcutRow("root_folder").ToString.ToLower = "system32" Then
                        ' Targets rooted at system32 resolve under the system folder. All others
                        ' resolve under installationDirectory, then installationName, then
                        ' app_location.
                        appCombinedPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), _
                                                       shortcutRow("app_location"))
                    Else
                        appCombinedPath = Path.Combine(installationDirectory, installationName & Path.DirectorySeparatorChar & shortcutRow("app_location"))
                    End If

                    'Depending on the Root Folder configure the array path
                    Select Case iconDestinationArray(0).ToLower
                        ' The first semicolon token of icon_destination chooses the shortcut
                        ' folder: desktop, startup, programfiles with an optional subfolder as the
                        ' second token, or any other value used as a literal folder path.
                        Case "desktop"                                                                                      'Sets the desktop path
                            shortcutPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                        Case "startup"                                                                                      'Sets the startup path 
                            ' Startup shortcuts go to the Startup folder of the common Start Menu.
                            shortcutPath = getStartMenuPath()
                            shortcutPath = Path.Combine(shortcutPath, "Startup")
                        Case "programfiles"                                                                                 'Sets the start menu path
                            shortcutPath = getStartMenuPath()
                            ' Only a two-token value adds the subfolder; for example,
                            ' programfiles;MyApp gives the common Programs folder plus MyApp. Any
                            ' other token count leaves the path at the Programs folder.
                            If iconDestinationArray.Length = 2 Then
                                shortcutPath = Path.Combine(shortcutPath, iconDestinationArray(1))
                            End If
                        Case Else                                                                                           'sets the normal path
                            shortcutPath = iconDestinationArray(0)
                    End Select

                    'Make the directory as long as the Desktop, startup and BIOS paths haven't been visited
                    If Not Directory.Exists(shortcutPath) And Not iconDestinationArray(0).ToLower = "desktop" And _
                        Not iconDestinationArray(0).ToLower = "startup" Then

                        ' Folders are created for programfiles and literal destinations, while
                        ' desktop and startup are used as they are.
                        Directory.CreateDirectory(shortcutPath)
                    End If
                    ' window_style is passed through unchanged to the shortcut's WindowStyle.
                    windowStyle = shortcutRow("window_style")
                    'get the arguments
                    If Not IsDBNull(shortcutRow.Item("icon_argument")) Then
                        iconArgument = shortcutRow.Item("icon_argument")
                    Else
                        iconArgument = ""
                    End If
                    'Get the start in folder which is stored only after the sub-directory specification (i.e. within the application folder or within the bios folder)
                    If shortcutRow.Item("start_in").ToString.Contains(":") Then
                        'Ignore absolute paths for the start in 
                        processStartInPath = shortcutRow("start_in")
                    Else
                        ' A relative start_in is combined with installationDirectory only, without
                        ' installationName, and an empty value leaves the working directory empty.
                        If shortcutRow.Item("start_in") = "" Then
                            processStartInPath = ""
                        Else
                            processStartInPath = Path.Combine(installationDirectory, shortcutRow.Item("start_in"))
                        End If
                    End If

                    ' lnk_name is always passed, so the shortcut takes that name rather than one
                    ' derived from the target.
                    Me.createShortCut(appCombinedPath, shortcutPath, shortcutRow("icon_desc"), processStartInPath, windowStyle, shortcutRow("lnk_name"), False, iconArgument)
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Creates a .lnk in destFolder through the WScript.Shell COM object, but only when the target
    ''' file exists; a missing target is skipped without notice. Errors are shown in a message box
    ''' only when showError is True.
    ''' </summary>
    Public Sub createShortCut(ByVal sourceFilePath As String, ByVal destFolder As String, ByVal iconDescription As String, ByVal startInPath As String, _
                              ByVal windowStyle As Integer, Optional ByVal newLnkName As String = Nothing, Optional ByVal showError As Boolean = False, Optional ByVal shortcutArgument As String = "")
        Try
            Dim sourceFileInfo As New FileInfo(sourceFilePath)
            If sourceFileInfo.Exists Then
                ' Without a given name, the target's extension text is replaced with .lnk, so
                ' tool.exe gives tool.lnk. Replace acts on every occurrence of that text in the
                ' name.
                Dim lnkName As String
                If newLnkName Is Nothing Then
                    'the old file names had the extension still attached --> doesn't do that anymore
                    lnkName = sourceFileInfo.Name.Replace(sourceFileInfo.Extension, ".lnk")
                Else
                    lnkName = newLnkName
                End If
                Dim myShell, myShortcut As Object
                myShell = CreateObject("WScript.Shell")
                myShortcut = myShell.CreateShortcut(Path.Combine(destFolder, lnkName))
                With myShortcut
                    .TargetPath = sourceFilePath
                    .Arguments = shortcutArgument
                    .WindowStyle = windowStyle
                    .Description = iconDescription
                    .WorkingDirectory = startInPath
                    ' The shortcut icon is the first icon in the target file.
                    .IconLocation = sourceFilePath & ", 0"
                    .Save()
                End With
            End If

        Catch ex As Exception
            ' Without showError, a failure is swallowed and no shortcut is made.
            If showError Then
                MessageBox.Show(ex.Message, "Error creating shortcut")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the all-users Start Menu Programs folder, or an empty string when anything fails.
    ''' </summary>
    Public Function getStartMenuPath() As String
        Dim startMenuPath As String = ""

        Try

            Dim OSVersion As Integer
            Call installations.getOSInformation(True, False, OSVersion, -1, -1, "-1", -1, -1)

            startMenuPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            ' When OSVersion is 6 or more, the folder is Microsoft\Windows\Start Menu\Programs
            ' under the common application data folder. Otherwise it is Start Menu\Programs under
            ' that folder's parent.
            If OSVersion >= 6 Then
                startMenuPath = Path.Combine(startMenuPath, "Microsoft" & Path.DirectorySeparatorChar & "Windows" & Path.DirectorySeparatorChar & "Start Menu" & Path.DirectorySeparatorChar & "Programs")
            Else
                startMenuPath = Directory.GetParent(startMenuPath).ToString
                startMenuPath = Path.Combine(startMenuPath, "Start Menu" & Path.DirectorySeparatorChar & "Programs")
            End If

        Catch ex As Exception
            startMenuPath = ""
        End Try

        Return startMenuPath
    End Function

End Class
