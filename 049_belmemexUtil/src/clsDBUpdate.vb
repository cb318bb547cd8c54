Imports System.Data.SqlClient

Namespace belmemex.util

    ''' <summary>
    ''' The database check and delta update. A database's version (db_info.db_version) has three
    ''' parts, structure.update.insert (e.g. "1038.001.000"; "-1" where none is applied yet). The
    ''' delta list DBUpdate.xml in the Req folder the caller gives (or in its Req subfolder) holds
    ''' the scripts that bring a database from one version to the next:
    '''   &lt;delta version="S.U.I" kind="structure|update|insert" description="..."&gt;T-SQL&lt;/delta&gt;
    ''' A structure delta raises the structure part (the version becomes S.-1.-1); update and insert
    ''' deltas move the version within a structure. Scripts run in version order, batches split on
    ''' lines holding only GO; a script may read @site_code (the site given to the reference step, or
    ''' NULL). The rights definitions come from UserRightsDef.xml beside the delta list.
    ''' </summary>
    Public Class clsDBUpdate

        Public Const DELTA_FILE As String = "DBUpdate.xml"
        Public Const RIGHTS_DEF_FILE As String = "UserRightsDef.xml"

        Private _owner As Object
        Private _backupOption As Integer
        Private _reqPath As String
        Private _token As ConnectionToken
        Private _backupDone As Boolean = False

        ''' <summary>backup_option other than 0: the database is backed up (beside its data file) before the first script runs.</summary>
        Public Sub New(ByVal owner As Object, ByVal backup_option As Integer, ByVal req_path As String, ByVal token As ConnectionToken)
            _owner = owner
            _backupOption = backup_option
            _token = token
            _reqPath = req_path
            If Not File.Exists(Path.Combine(req_path, DELTA_FILE)) AndAlso File.Exists(Path.Combine(req_path, "Req", DELTA_FILE)) Then
                _reqPath = Path.Combine(req_path, "Req")
            End If
        End Sub

        ''' <summary>The backup file of the last backup taken; "" when none was taken.</summary>
        Public Property BackupFile As String = ""

        Private Class Delta
            Public Version As Integer()
            Public VersionText As String
            Public Kind As String
            Public Description As String
            Public Script As String
        End Class

        ''' <summary>The parts of a version as numbers; Nothing when it has not three numeric parts.</summary>
        Public Shared Function ParseVersion(ByVal version As String) As Integer()
            If version Is Nothing Then Return Nothing
            Dim parts = version.Trim.Split("."c)
            If parts.Length <> 3 Then Return Nothing
            Dim values(2) As Integer
            For i As Integer = 0 To 2
                If Not Integer.TryParse(parts(i), values(i)) Then Return Nothing
            Next
            Return values
        End Function

        ''' <summary>-1, 0 or 1 as version a is lower than, equal to or higher than b.</summary>
        Private Shared Function CompareVersions(ByVal a As Integer(), ByVal b As Integer()) As Integer
            For i As Integer = 0 To 2
                If a(i) <> b(i) Then Return If(a(i) < b(i), -1, 1)
            Next
            Return 0
        End Function

        Private Function LoadDeltas() As List(Of Delta)
            Dim deltas As New List(Of Delta)
            Dim file_path = Path.Combine(_reqPath, DELTA_FILE)
            If Not File.Exists(file_path) Then Return deltas
            Dim document As New XmlDocument
            document.Load(file_path)
            For Each node As XmlElement In document.SelectNodes("//delta")
                Dim delta As New Delta With {.Kind = node.GetAttribute("kind").Trim.ToLower, .Description = node.GetAttribute("description"), .Script = node.InnerText}
                delta.Version = ParseVersion(node.GetAttribute("version"))
                If delta.Version Is Nothing Then Continue For
                If delta.Kind = "structure" Then delta.Version = {delta.Version(0), -1, -1}
                ' Kept in the program's own form ("1038.1.0", as setup.isn writes it), which the main window compares as text.
                delta.VersionText = String.Join(".", delta.Version)
                deltas.Add(delta)
            Next
            deltas.Sort(Function(x, y) CompareVersions(x.Version, y.Version))
            Return deltas
        End Function

        ''' <summary>True when the delta list holds a script that brings a database to this version.</summary>
        Public Function doesUpdateVersionExistInScripts(ByVal version As String) As Boolean
            Dim target = ParseVersion(version)
            If target Is Nothing Then Return False
            Try
                Return LoadDeltas().Any(Function(d) CompareVersions(d.Version, target) = 0)
            Catch ex As Exception
                Debug.DisplayError(ex, "doesUpdateVersionExistInScripts")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Brings the structure of the database up to the target's structure part. The version row of
        ''' db_info (Rows(0), db_version with three parts) gets the new version; structure_changed tells
        ''' whether a structure script ran, references_to_check whether the update or insert parts are
        ''' still behind the target. Returns 0, or -1 when the database is newer or a script failed.
        ''' </summary>
        Public Function checkDBStructure(ByRef db_info As DataSet, ByVal app_mode As AppMode, ByVal target_version As String,
                                         ByRef structure_changed As Boolean, ByRef references_to_check As Boolean,
                                         ByVal status_label As Control, ByVal structure_label As Control,
                                         ByVal update_label As Control, ByVal insert_label As Control) As Integer
            structure_changed = False
            references_to_check = False
            Try
                Dim target = ParseVersion(target_version)
                Dim current_text = CStr(db_info.Tables(0).Rows(0)("db_version"))
                Dim current = ParseVersion(current_text)
                If target Is Nothing OrElse current Is Nothing Then Return -1
                If current(0) > target(0) Then Return -1
                ShowText(structure_label, current_text.Split("."c)(0))
                For Each delta In LoadDeltas()
                    If delta.Kind <> "structure" OrElse delta.Version(0) <= current(0) OrElse delta.Version(0) > target(0) Then Continue For
                    ShowText(status_label, MultiLang.Translate("Status: Updating tables") & " - " & delta.VersionText)
                    If Not RunDelta(delta, Nothing) Then Return -1
                    current = delta.Version
                    current_text = delta.VersionText
                    structure_changed = True
                    ShowText(structure_label, current_text.Split("."c)(0))
                Next
                If structure_changed Then db_info.Tables(0).Rows(0)("db_version") = current_text
                references_to_check = current(0) = target(0) AndAlso CompareVersions(current, target) < 0
                Return 0
            Catch ex As Exception
                Debug.DisplayError(ex, "checkDBStructure")
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Runs the update and insert scripts above current_version up to target_version (same
        ''' structure part) when references_to_check is set; current_version follows each script run.
        ''' True when the version changed. With run_on_specific_site the scripts get that site as
        ''' @site_code.
        ''' </summary>
        Public Function checkReferencesUpdateRoutine(ByRef current_version As String, ByVal target_version As String, ByVal references_to_check As Boolean,
                                                     ByVal status_label As Control, ByVal detail_status_label As Control,
                                                     ByVal run_on_specific_site As Boolean, ByVal specific_site_code As String,
                                                     ByVal update_label As Control, ByVal insert_label As Control) As Boolean
            If Not references_to_check Then Return False
            Dim changed As Boolean = False
            Try
                Dim target = ParseVersion(target_version)
                Dim current = ParseVersion(current_version)
                If target Is Nothing OrElse current Is Nothing OrElse current(0) <> target(0) Then Return False
                Dim site_code As Object = If(run_on_specific_site, CObj(specific_site_code), DBNull.Value)
                For Each delta In LoadDeltas()
                    If delta.Kind = "structure" OrElse CompareVersions(delta.Version, current) <= 0 OrElse CompareVersions(delta.Version, target) > 0 Then Continue For
                    ShowText(status_label, MultiLang.Translate("Status: Testing references") & " - " & delta.VersionText)
                    ShowText(detail_status_label, delta.Description)
                    If Not RunDelta(delta, site_code) Then Exit For
                    current = delta.Version
                    current_version = delta.VersionText
                    changed = True
                    Dim parts = delta.VersionText.Split("."c)
                    ShowText(update_label, parts(1))
                    ShowText(insert_label, parts(2))
                Next
            Catch ex As Exception
                Debug.DisplayError(ex, "checkReferencesUpdateRoutine")
            End Try
            Return changed
        End Function

        ''' <summary>
        ''' The debug test of one interface's special update case (001's debug mode): runs the deltas of the
        ''' list marked kind="special" interface="name" (in list order; with both versions given, only those whose
        ''' version lies above current_version up to target_version). message tells what ran or failed; True
        ''' when at least one ran and none failed.
        ''' </summary>
        Public Function runSpecialUpdateCases(ByVal current_version As String, ByVal target_version As String, ByVal status_label As Control,
                                              ByRef message As String, ByVal debug_mode As Boolean, ByVal interface_name As String) As Boolean
            message = ""
            Dim ran As Boolean = False
            Try
                Dim file_path = Path.Combine(_reqPath, DELTA_FILE)
                If Not File.Exists(file_path) Then
                    message = DELTA_FILE & " not found"
                    Return False
                End If
                Dim current = ParseVersion(current_version)
                Dim target = ParseVersion(target_version)
                Dim document As New XmlDocument
                document.Load(file_path)
                For Each node As XmlElement In document.SelectNodes("//delta")
                    If node.GetAttribute("kind").Trim.ToLower <> "special" OrElse Not node.GetAttribute("interface").Trim.Equals(interface_name, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim delta As New Delta With {.Kind = "special", .Description = node.GetAttribute("description"), .Script = node.InnerText,
                                                 .Version = ParseVersion(node.GetAttribute("version")), .VersionText = node.GetAttribute("version")}
                    If current IsNot Nothing AndAlso target IsNot Nothing AndAlso delta.Version IsNot Nothing AndAlso
                       (CompareVersions(delta.Version, current) <= 0 OrElse CompareVersions(delta.Version, target) > 0) Then Continue For
                    ShowText(status_label, MultiLang.Translate("Status: Testing interface") & " - " & interface_name)
                    If Not RunDelta(delta, DBNull.Value) Then
                        message &= "failed: " & delta.Description & Environment.NewLine
                        Return False
                    End If
                    message &= "ran: " & delta.Description & Environment.NewLine
                    ran = True
                Next
                If Not ran Then message = "No update case for interface " & interface_name
            Catch ex As Exception
                message &= ex.Message
                Return False
            End Try
            Return ran
        End Function

        ''' <summary>Stores the version in db_info's version row (the row whose version_id is neither -1 nor 0).</summary>
        Public Function setDBInfoDBVersion(ByVal db_version As String) As Boolean
            Try
                Using connection = OpenConnection(), command As New SqlCommand("update db_info set db_version = @db_version where version_id <> -1 and version_id <> 0", connection)
                    command.Parameters.AddWithValue("@db_version", db_version)
                    command.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                Debug.DisplayError(ex, "setDBInfoDBVersion")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Adds to the rights definitions held in db_info (table user_right_def of the version row's
        ''' data_value) every right of UserRightsDef.xml it lacks; overwrite replaces each name.
        ''' True when db_info was changed.
        ''' </summary>
        Public Function checkUserRightsDef(ByVal db_info As DataSet, ByVal overwrite As Boolean) As Boolean
            Try
                Dim file_path = Path.Combine(_reqPath, RIGHTS_DEF_FILE)
                If Not File.Exists(file_path) Then Return False
                Dim definitions As New DataSet
                definitions.ReadXml(file_path)
                If Not General.isValidDatatable(definitions, "user_right_def") Then Return False
                Dim info As DataSet = Nothing
                Dim version_id As Integer
                If Not ReadDBInfoDocument(info, version_id) Then Return False
                If Not info.Tables.Contains("user_right_def") Then
                    info.Tables.Add(definitions.Tables("user_right_def").Clone)
                End If
                Dim rights = info.Tables("user_right_def")
                For Each column As DataColumn In definitions.Tables("user_right_def").Columns
                    If Not rights.Columns.Contains(column.ColumnName) Then rights.Columns.Add(column.ColumnName)
                Next
                Dim changed As Boolean = False
                For Each definition As DataRow In definitions.Tables("user_right_def").Rows
                    Dim existing = rights.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) r("right_id").ToString.Trim = definition("right_id").ToString.Trim)
                    If existing Is Nothing Then
                        existing = rights.NewRow
                        rights.Rows.Add(existing)
                    ElseIf Not overwrite Then
                        Continue For
                    End If
                    For Each column As DataColumn In definitions.Tables("user_right_def").Columns
                        If Not Equals(existing(column.ColumnName).ToString, definition(column).ToString) Then
                            existing(column.ColumnName) = definition(column)
                            changed = True
                        End If
                    Next
                Next
                If changed Then Return WriteDBInfoDocument(info, version_id)
            Catch ex As Exception
                Debug.DisplayError(ex, "checkUserRightsDef")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Gives db_info's document its integration_info table where it lacks one: no integration
        ''' accounts allotted (alotted_accounts 0), as the data layer reads a document without it.
        ''' </summary>
        Public Function appendDBInfoIntegrationInfo() As Boolean
            Try
                Dim info As DataSet = Nothing
                Dim version_id As Integer
                If Not ReadDBInfoDocument(info, version_id) Then Return False
                If info.Tables.Contains("integration_info") Then Return False
                info.Tables.Add("integration_info").Columns.Add("alotted_accounts")
                info.Tables("integration_info").Rows.Add("0")
                Return WriteDBInfoDocument(info, version_id)
            Catch ex As Exception
                Debug.DisplayError(ex, "appendDBInfoIntegrationInfo")
                Return False
            End Try
        End Function

        ''' <summary>The XML document in data_value of db_info's version row; False when the row or its document is missing.</summary>
        Private Function ReadDBInfoDocument(ByRef info As DataSet, ByRef version_id As Integer) As Boolean
            Using connection = OpenConnection(), command As New SqlCommand("select version_id, data_value from db_info where version_id <> -1 and version_id <> 0 order by version_id", connection)
                Using reader = command.ExecuteReader()
                    If Not reader.Read() OrElse reader.IsDBNull(1) Then Return False
                    version_id = reader.GetInt32(0)
                    Dim value = reader.GetValue(1)
                    Dim data As Byte() = If(TypeOf value Is Byte(), CType(value, Byte()), Convert.FromBase64String(value.ToString))
                    Dim document As String = ""
                    If data.Length = 0 OrElse Not General.getEncodedXMLFile(data, document) Then Return False
                    info = New DataSet
                    info.ReadXml(New StringReader(document))
                    Return True
                End Using
            End Using
        End Function

        Private Function WriteDBInfoDocument(ByVal info As DataSet, ByVal version_id As Integer) As Boolean
            Dim document = info.GetXml
            Dim data As Byte() = Nothing
            If Not General.WriteEncodedXMLFile(document, data) Then Return False
            Using connection = OpenConnection(), command As New SqlCommand("update db_info set data_value = @data_value where version_id = @version_id", connection)
                command.Parameters.Add("@data_value", SqlDbType.Image).Value = data
                command.Parameters.AddWithValue("@version_id", version_id)
                Return command.ExecuteNonQuery() > 0
            End Using
        End Function

        Private Function OpenConnection() As SqlConnection
            Dim connection As New SqlConnection(_token.GetSqlAuthenticationConnectionString())
            connection.Open()
            Return connection
        End Function

        ''' <summary>Runs one delta script, batch by batch, in one transaction; backs the database up first when asked.</summary>
        Private Function RunDelta(ByVal delta As Delta, ByVal site_code As Object) As Boolean
            If _backupOption <> 0 AndAlso Not _backupDone Then
                If Not BackupDatabase() Then Return False
            End If
            Using connection = OpenConnection(), transaction = connection.BeginTransaction()
                Try
                    For Each batch In RegularExpressions.Regex.Split(delta.Script, "^\s*GO\s*$", RegularExpressions.RegexOptions.Multiline Or RegularExpressions.RegexOptions.IgnoreCase)
                        If batch.Trim = "" Then Continue For
                        Using command As New SqlCommand(batch, connection, transaction)
                            command.CommandTimeout = If(_token.Timeout > 0, _token.Timeout, 30)
                            If batch.IndexOf("@site_code", StringComparison.OrdinalIgnoreCase) >= 0 Then
                                command.Parameters.AddWithValue("@site_code", If(site_code, DBNull.Value))
                            End If
                            command.ExecuteNonQuery()
                        End Using
                    Next
                    transaction.Commit()
                    Return True
                Catch ex As Exception
                    transaction.Rollback()
                    Debug.DisplayError(ex, "Database update " & delta.VersionText)
                    Return False
                End Try
            End Using
        End Function

        ''' <summary>Backs the database up into a .bak file beside its data file (or the server's own folder when unknown).</summary>
        Private Function BackupDatabase() As Boolean
            Dim smo As New SQLSMO_Interface
            Try
                If Not smo.initialize(_token, True) Then Return False
                Dim data_file = smo.databasePath(_token.Database)
                Dim file_name = _token.Database & "_" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".bak"
                BackupFile = If(data_file <> "", Path.Combine(Path.GetDirectoryName(data_file), file_name), file_name)
                Using connection = OpenConnection(), command As New SqlCommand("BACKUP DATABASE [" & _token.Database.Replace("]", "]]") & "] TO DISK = @file", connection)
                    command.Parameters.AddWithValue("@file", BackupFile)
                    command.CommandTimeout = 0
                    command.ExecuteNonQuery()
                End Using
                _backupDone = True
                Return True
            Catch ex As Exception
                Debug.DisplayError(ex, "Database backup")
                BackupFile = ""
                Return False
            Finally
                smo.closeConnection()
            End Try
        End Function

        Private Shared Sub ShowText(ByVal label As Control, ByVal text As String)
            If label Is Nothing Then Return
            label.Text = text
            Application.DoEvents()
        End Sub

    End Class

End Namespace
