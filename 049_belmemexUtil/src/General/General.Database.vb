Imports System.Data.SqlClient
Imports System.Reflection

Namespace belmemex.util

    ''' <summary>Connection, query-definition and request helpers of the data layer.</summary>
    Partial Public Class General

        Public Enum SQLDataAccessTypes
            Access = 0
            SQL_Server = 1
            Oracle = 2
        End Enum

        ''' <summary>An opened connection for the connection string.</summary>
        Public Shared Function initializeConnection(ByVal connection_string As String) As SqlConnection
            Dim connection As New SqlConnection(connection_string)
            connection.Open()
            Return connection
        End Function

        ''' <summary>
        ''' Reads the select columns of a query from the query definitions (Req\level2_qrys.xml):
        ''' the element named query_name, or the element whose name attribute is query_name; each
        ''' child element is one column, with the attributes column (the select expression) and
        ''' alias (optional). columns(i, 0) is the expression and columns(i, 1) the alias ("" when
        ''' none). False when the query is not defined.
        ''' </summary>
        Public Shared Function getQueryInfoFromXML(ByVal query_name As String, ByVal query_document As XmlDocument, ByRef columns(,) As Object) As Boolean
            columns = Nothing
            If query_document Is Nothing OrElse query_document.DocumentElement Is Nothing Then Return False
            Dim query_node As XmlNode = query_document.DocumentElement.SelectSingleNode("*[@name='" & query_name.Replace("'", "") & "']")
            If query_node Is Nothing Then
                Dim nodes = query_document.GetElementsByTagName(query_name)
                If nodes.Count > 0 Then query_node = nodes(0)
            End If
            If query_node Is Nothing Then Return False
            Dim column_nodes As New List(Of XmlElement)
            For Each child As XmlNode In query_node.ChildNodes
                If TypeOf child Is XmlElement Then column_nodes.Add(DirectCast(child, XmlElement))
            Next
            If column_nodes.Count = 0 Then Return False
            ReDim columns(column_nodes.Count - 1, 1)
            For i As Integer = 0 To column_nodes.Count - 1
                Dim expression = column_nodes(i).GetAttribute("column")
                If expression = "" Then expression = column_nodes(i).InnerText.Trim
                columns(i, 0) = expression
                columns(i, 1) = column_nodes(i).GetAttribute("alias")
            Next
            Return True
        End Function

        ''' <summary>The public instance method of the object with that name (any case); Nothing when there is none.</summary>
        Public Shared Function findMethod(ByVal target As Object, ByVal method_name As String) As MethodInfo
            If target Is Nothing OrElse String.IsNullOrEmpty(method_name) Then Return Nothing
            For Each method In target.GetType.GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                If String.Equals(method.Name, method_name, StringComparison.OrdinalIgnoreCase) Then Return method
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Appends a new element incoming_name, with the given attributes, to the elements named
        ''' destination_node_name (as the data layer's own buildNode).
        ''' </summary>
        Public Shared Sub buildNode(ByRef document As XmlDocument, ByVal destination_node_name As String, ByVal incoming_name As String,
                                    ByVal attribute_names As Array, ByVal attribute_values As Array)
            Dim incoming_node As XmlElement = document.CreateElement(incoming_name)
            For i As Integer = 0 To attribute_names.Length - 1
                incoming_node.SetAttribute(CStr(attribute_names.GetValue(i)), CStr(attribute_values.GetValue(i)))
            Next
            AppendToNodes(document, destination_node_name, incoming_node)
        End Sub

        ''' <summary>Appends a new element incoming_name holding the XML text to the elements named destination_node_name.</summary>
        Public Shared Sub buildNode(ByRef document As XmlDocument, ByVal destination_node_name As String, ByVal incoming_name As String, ByVal incoming_xml As String)
            Dim incoming_node As XmlElement = document.CreateElement(incoming_name)
            incoming_node.InnerXml = incoming_xml
            AppendToNodes(document, destination_node_name, incoming_node)
        End Sub

        Private Shared Sub AppendToNodes(ByVal document As XmlDocument, ByVal destination_node_name As String, ByVal node As XmlElement)
            For Each destination As XmlNode In document.GetElementsByTagName(destination_node_name).Cast(Of XmlNode).ToList
                destination.AppendChild(node)
            Next
        End Sub

        ''' <summary>An id of the calling thread, used as its desk (session) key.</summary>
        Public Shared Function GetThreadDeskID() As String
            Return Threading.Thread.CurrentThread.ManagedThreadId.ToString
        End Function

        ''' <summary>
        ''' The transform definition named interface_name from the definitions file (table
        ''' "transform": interface_name, source_table, key_columns, name_column, value_column,
        ''' target_table); Nothing when the file or the definition is missing.
        ''' </summary>
        Public Shared Function getTransformDefinitionDataset(ByVal interface_name As String, ByVal definition_file As String) As DataSet
            If String.IsNullOrEmpty(definition_file) OrElse Not File.Exists(definition_file) Then Return Nothing
            Dim all As New DataSet
            all.ReadXml(definition_file)
            If Not all.Tables.Contains("transform") Then Return Nothing
            Dim result = copySelectionToNewDataset(all.Tables("transform"), "interface_name = '" & interface_name.Replace("'", "''") & "'", interface_name)
            If Not isValidDataset(result) Then Return Nothing
            Return result
        End Function

        ''' <summary>
        ''' Turns name/value rows into columns: for each definition row, the rows of source_table
        ''' are grouped by key_columns (comma separated) into one row of target_table, whose
        ''' columns are the key columns plus one column per value of name_column holding
        ''' value_column (without a name_column, the key columns alone: the rows under another
        ''' table name). The other tables stay as they are. Without a definition ds comes back
        ''' unchanged.
        ''' </summary>
        Public Shared Function transformUsingDataDefinition(ByVal ds As DataSet, ByVal definition As DataSet) As DataSet
            If ds Is Nothing OrElse Not isValidDataset(definition) Then Return ds
            For Each def As DataRow In definition.Tables(0).Rows
                Dim source_name = def("source_table").ToString
                If Not ds.Tables.Contains(source_name) Then Continue For
                Dim source = ds.Tables(source_name)
                Dim keys = def("key_columns").ToString.Split(","c).Select(Function(k) k.Trim).Where(Function(k) k <> "").ToArray
                Dim name_column = def("name_column").ToString
                Dim value_column = def("value_column").ToString
                Dim target_name = def("target_table").ToString
                Dim target As New DataTable(target_name)
                For Each key In keys
                    target.Columns.Add(key, source.Columns(key).DataType)
                Next
                Dim rows_by_key As New Dictionary(Of String, DataRow)
                For Each row As DataRow In source.Rows
                    If row.RowState = DataRowState.Deleted Then Continue For
                    Dim key_text = String.Join(ChrW(1), keys.Select(Function(k) row(k).ToString))
                    Dim target_row As DataRow = Nothing
                    If Not rows_by_key.TryGetValue(key_text, target_row) Then
                        target_row = target.NewRow
                        For Each key In keys
                            target_row(key) = row(key)
                        Next
                        target.Rows.Add(target_row)
                        rows_by_key.Add(key_text, target_row)
                    End If
                    Dim column_name = If(name_column = "", "", row(name_column).ToString)
                    If column_name = "" Then Continue For
                    If Not target.Columns.Contains(column_name) Then target.Columns.Add(column_name, GetType(String))
                    target_row(column_name) = row(value_column)
                Next
                If ds.Tables.Contains(target_name) Then ds.Tables.Remove(target_name)
                ds.Tables.Add(target)
            Next
            Return ds
        End Function

        ''' <summary>
        ''' The operating system's name and version ("major.minor" alone with show_os_number_only),
        ''' with the version parts given back.
        ''' </summary>
        Public Shared Function getOSInformation(Optional ByVal show_details As Boolean = True, Optional ByVal show_os_number_only As Boolean = False,
                                                Optional ByRef major As Integer = -1, Optional ByRef minor As Integer = -1, Optional ByRef build_number As Integer = -1) As String
            Dim os = Environment.OSVersion
            major = os.Version.Major
            minor = os.Version.Minor
            build_number = os.Version.Build
            If show_os_number_only Then Return major & "." & minor
            If show_details Then Return os.VersionString
            Return os.Platform.ToString
        End Function

        ''' <summary>
        ''' True when a USB disk whose device id contains the key's id is plugged in; disk gets
        ''' its drive letter. Without WMI (or without such a disk) the answer is False.
        ''' </summary>
        Public Shared Function checkHardwareKey(ByVal key_id As String, ByRef disk As String) As Boolean
            disk = ""
            Try
                Using drives As New Management.ManagementObjectSearcher("SELECT DeviceID, PNPDeviceID FROM Win32_DiskDrive WHERE InterfaceType='USB'")
                    For Each drive As Management.ManagementObject In drives.Get
                        Dim pnp = CStr(drive("PNPDeviceID"))
                        If pnp Is Nothing OrElse pnp.IndexOf(key_id, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                        For Each partition As Management.ManagementObject In drive.GetRelated("Win32_DiskPartition")
                            For Each logical As Management.ManagementObject In partition.GetRelated("Win32_LogicalDisk")
                                disk = CStr(logical("DeviceID"))
                            Next
                        Next
                        Return True
                    Next
                End Using
            Catch ex As Exception
                Debug.WriteLine("checkHardwareKey: " & ex.Message)
            End Try
            Return False
        End Function

    End Class

End Namespace
