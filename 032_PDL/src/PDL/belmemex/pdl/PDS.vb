' Turns XML request documents into acknowledgement documents, in place. Each request has the form
' belmemex_interface containing one <name>_req element, which holds a param element with an
' sConnectToken attribute and often data and schema elements. getObject, getList and
' getTableDataList take the interface name from the first child of belmemex_interface. They either
' invoke the public method of that name by reflection or fall through to a generic database query.
' The named methods read param attributes, build a parameter table with set_sParams, load data XML
' into DataSets, run them through the transform definition and hand them to the shared
' clsPDSProcess instance. Every path that answers calls ConvertInterfaceAckXML, which renames _req
' to _ack and appends status, schema, data and data_def elements. initializePds must run first: it
' fixes the folder whose Req subfolder supplies the query, transform, definition and lookup files,
' and it creates the logger that the error paths use.
Imports System.Xml
Imports System.IO
Imports System.Data.SqlClient
Imports System.Reflection
Imports belmemex.util


Namespace PDL.belmemex.pdl
''' <summary>
''' Holds one clsPDSProcess, one query document and one logger for its whole lifetime, so an
''' instance is stateful. Every request it handles shares the loaded level2 query file, the
''' configured folder and the transform definition path set at initialisation.
''' </summary>
Public Class PDS

    ''' <summary>
    ''' Created together with the instance. Its AssemblyLocation follows _pdsLocation through
    ''' initializePds and setLocation, and every database-facing method here delegates to this one
    ''' object.
    ''' </summary>
    Private _clsProcess As New clsPDSProcess
    ''' <summary>
    ''' Parsed level2_qrys.xml, exposed as qryDomDoc. Most process calls receive it, and set_sParams
    ''' searches it for per-method parameter datatypes. It stays an empty document when the file is
    ''' absent.
    ''' </summary>
    Private _qryDoc As XmlDocument
    ''' <summary>
    ''' Assigned only by initializePds. Every error path that calls logException depends on
    ''' initializePds having run before the request arrived.
    ''' </summary>
    Private _log As Logger

    ''' <summary>
    ''' Root folder. Its Req subfolder holds level2_qrys.xml, TransformDef.xml, DataDefinitions.XML
    ''' and the list lookup file, and pds.log is written here when no log path is given.
    ''' </summary>
    Private _pdsLocation As String
    ''' <summary>
    ''' Full path of TransformDef.xml, set only when that file exists during initialisation.
    ''' Otherwise it keeps its previous value, which is Nothing on a fresh instance, and that value
    ''' is what General.getTransformDefinitionDataset receives.
    ''' </summary>
    Private _transformDefLocation As String

    ''' <summary>
    ''' Prepares the instance and must be called before any request. An empty pds_location keeps the
    ''' location already set through setLocation, so either pass the folder here or set it first. If
    ''' neither has happened, _pdsLocation is Nothing and Path.Combine raises ArgumentNullException.
    ''' </summary>
    Sub initializePds(Optional ByVal pds_location As String = "", Optional ByVal log_path As String = "")

        ' A fresh document each time, so calling this again discards the previous queries even
        ' when the new file turns out to be missing.
        _qryDoc = New XmlDocument

        If pds_location <> "" Then _pdsLocation = pds_location

        ' Keeps the process object pointed at the same folder whichever way the location was
        ' supplied.
        _clsProcess.AssemblyLocation = _pdsLocation

        ' For example, a pds_location of D:\pds resolves to D:\pds\Req\level2_qrys.xml.
        Dim sql_select_check_file As String = Path.Combine(_pdsLocation, "Req", "level2_qrys.xml")

        Dim _transform_doc As String = Path.Combine(_pdsLocation, "Req", "TransformDef.xml")

        ' A missing query file is not an error. Lookups against the empty document then find
        ' nothing, and set_sParams falls back to its built-in type list.
        If File.Exists(sql_select_check_file) Then _qryDoc.Load(sql_select_check_file)
        ' Only an existing file replaces the stored path, so a failed re-initialisation leaves an
        ' older transform path in effect.
        If (File.Exists(_transform_doc)) Then _transformDefLocation = _transform_doc

        ' Either way the log file is named pds.log; only its folder changes.
        If log_path = "" Then
            _log = New Logger(Path.Combine(_pdsLocation, "pds.log"))
        Else
            _log = New Logger(Path.Combine(log_path, "pds.log"))
        End If

    End Sub

    ''' <summary>
    ''' Write-only, so this class and the process object always receive the same folder together. It
    ''' does not reload the Req files; call initializePds afterwards for those to follow the new
    ''' folder.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            _pdsLocation = value
            _clsProcess.AssemblyLocation = value
        End Set

    End Property

    Public ReadOnly Property Location() As String
        Get
            Return _pdsLocation

        End Get
    End Property

    ''' <summary>
    ''' Friend, so other code in the assembly can swap the query document. Request methods read it
    ''' at call time, so a replacement applies from the next request on.
    ''' </summary>
    Friend Property qryDomDoc() As XmlDocument
        Get
            Return _qryDoc
        End Get
        Set(ByVal Value As XmlDocument)
            _qryDoc = Value
        End Set
    End Property

    ''' <summary>
    ''' Checks that the connection string can open a connection and then closes it again at once. It
    ''' returns True on success and never returns False; any failure reaches the caller as an
    ''' exception.
    ''' </summary>
    Public Function connect(ByVal connection_string As String) As Boolean

        Try
            Dim conn As SqlConnection = General.initializeConnection(connection_string)
            ' A Nothing connection is tolerated and still counts as success.
            If conn IsNot Nothing Then conn.Close()

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Generic entry point. The request name is the first child element of the first
    ''' belmemex_interface element with _req removed, so getModelAA_req gives getModelAA. If
    ''' General.findMethod finds a method of that name on this instance, that method is invoked with
    ''' the document; otherwise getObjectFromDB runs the stored query for that name.
    ''' </summary>
    Public Function getObject(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Try
            Dim meth_name As String

            'Store the root node of the incoming XML document
            Dim meth_node As String = incoming_xml_document.GetElementsByTagName("belmemex_interface").Item(0).FirstChild.Name

            ' Replace strips every occurrence of _req, not only a trailing one, so interface names
            ' must not contain that text anywhere else.
            meth_name = meth_node.Replace("_req", "")

            Dim meth As MethodInfo

            ' The lookup is by the derived name on this instance. That is why each public request
            ' method takes the document as its only argument and returns a document.
            meth = General.findMethod(Me, meth_name)

            ' Named methods take priority over stored queries, so adding a public method whose
            ' name matches an interface takes that interface away from getObjectFromDB.
            If meth Is Nothing Then

                ' if there is not a method with the meth_name name try to get the object from the database
                '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
                Return getObjectFromDB(meth_name, incoming_xml_document)
                '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

            Else

                ' if there is a method with the meth_name name, invoke that method
                '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
                Return meth.Invoke(Me, New Object() {incoming_xml_document})
                '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

            End If

        Catch ex As Exception
            ' Exceptions from an invoked method arrive wrapped by MethodInfo.Invoke. Most named
            ' methods answer their own errors with an error ack, so this handler mainly sees
            ' failures in name extraction and from the methods that rethrow.
            _log.logException(ex, Nothing)
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Runs the stored query for interface_name through clsPDSProcess.getObjectFromDB and writes
    ''' the ack into the incoming document, which it always returns. Failures become an error ack
    ''' rather than an exception.
    ''' </summary>
    Private Function getObjectFromDB(ByVal interface_name As String, ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""


        Try
            Dim get_xml_node As XmlNode

            ' The request element is found by name, so the document must contain an element called
            ' interface_name followed by _req.
            get_xml_node = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            'Do we we do a row count rather than get the actual data objects
            Dim do_count_only As String = "0"

            ' sConnectToken is required. Without it the attribute lookup yields Nothing, and the
            ' handler below produces the error ack.
            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            ' count_only is optional. When present, its text is used as a Boolean further down,
            ' and since set_sParams does not skip it, it also appears as a row in the parameter
            ' table.
            If get_xml_node("param").Attributes("count_only") IsNot Nothing Then
                do_count_only = get_xml_node("param").Attributes("count_only").Value
            End If

            ' The same param element supplies the attribute count used to size the parameter
            ' table.
            Dim data_param As XmlNode = get_xml_node("param")

            'Loop through the attributes within the incoming XML message
            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)

            ' Sized for every attribute except two, and replaced by the String table that
            ' set_sParams returns. For example, sConnectToken, connect_mode, asset_uuid and
            ' count_only give a bound of 2, which is three rows: asset_uuid, count_only and one
            ' blank row.
            Dim sParams(attrib_count, 2) As String

            'get the where clause parameters
            sParams = set_sParams(data_param.Attributes.Count - 2, get_xml_node, interface_name, qryDomDoc, _log)

            Dim resultDS As DataSet

            ' Together with retry_count this allows at most two attempts. The first timeout raises
            ' the count to 2 and retries; the second raises it to 3 and stops.
            Dim retry_query As Boolean = True
            Dim retry_count As Integer = 1

            Do
                ' A new empty DataSet on every attempt means that when both attempts time out,
                ' resultDS is that empty set, and it goes on to the isValidDataset check instead
                ' of an exception.
                resultDS = New DataSet
                Try

                    'send the connect token and the XML object to PDS which then creates an
                    'xml string to return to you

                    resultDS = _clsProcess.getObjectFromDB(interface_name, my_connect_token, sParams, qryDomDoc, row_count_string)

                    ' Reached only when the call returned, so the loop ends after the first
                    ' attempt that succeeds.
                    retry_query = False

                Catch timeout_ex As Exception

                    ' Only failures whose inner exception text contains timeout expired, compared
                    ' in lower case, are retried; any other failure is rethrown to the outer
                    ' handler. A failure that has no inner exception raises a
                    ' NullReferenceException here, which also ends in the outer handler.
                    If timeout_ex.InnerException.ToString.ToLower.Contains("timeout expired") Then
                        retry_count += 1
                        ' The bound of 2 is what limits the loop to two attempts; raising it
                        ' allows more retries of timed-out queries.
                        If (retry_count > 2) Then
                            retry_query = False

                        Else
                            'try again
                            retry_query = True

                        End If

                    Else
                        Throw timeout_ex

                    End If

                End Try

            Loop While retry_query

            ' Only a result that passes General.isValidDataset is transformed and counted;
            ' anything else is acknowledged with a zero count.
            If General.isValidDataset(resultDS) Then

                ' Results are run through the same transform definition as incoming data before
                ' they are written into the ack.
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                resultDS = General.transformUsingDataDefinition(resultDS, transform_dataset)

                ' The string converts to Boolean: 0 is False, a non-zero number or true is True,
                ' and any other text raises InvalidCastException, which the outer handler turns
                ' into an error ack.
                If do_count_only Then
                    ' In count mode the first cell of the first table holds the count, and no
                    ' DataSet is attached to the ack.
                    row_count_string = resultDS.Tables(0).Rows(0)(0)

                    ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")


                Else
                    ' Otherwise the count is the number of rows in the first table; for example,
                    ' 25 rows give a row_count of 25 in the status element.
                    row_count_string = resultDS.Tables(0).Rows.Count.ToString
                    ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")

                End If

            Else
                ' The integer 0 widens to the string 0 for row_count, and the DataSet is still
                ' attached.
                ConvertInterfaceAckXML(interface_name, incoming_xml_document, 0, resultDS, Nothing, "")

            End If

        Catch ex As Exception

            ' Errors whose source is PDS get the interface appended, for example PDS : getModelAA,
            ' so message_text in the ack names the failing request.
            If ex.Source = "PDS" Then ex.Source = "PDS : " & interface_name
            _log.logException(ex, Nothing)

            ' Empty row count and no data; the status element carries success 0 and the exception
            ' details.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, "", Nothing, ex, "")


            End Try
            ' The same document object that came in, now holding the ack.
            Return incoming_xml_document

    End Function

    ''' <summary>
    ''' Advanced asset search. Param attributes become the parameter table, the data element's XML
    ''' becomes a transformed search DataSet, and clsPDSProcess returns the result set. Unlike most
    ''' named methods, it logs and rethrows on failure instead of writing an error ack, so
    ''' getObject's caller sees the exception.
    ''' </summary>
    Public Function getAssetListByAdvancedSearch(ByVal incoming_xml_document As XmlDocument) As XmlDocument


        Dim meth As String = ""

        Dim row_count_string As String = ""

        Dim resultDS As New DataSet

        Try
            meth = "getAssetListByAdvancedSearch"

            Dim getAssetListByAdvancedSearch_root_node As XmlNode = incoming_xml_document.GetElementsByTagName(meth & "_req").Item(0)

            Dim sConnect As String = getAssetListByAdvancedSearch_root_node("param").Attributes("sConnectToken").Value
            ' The data element is required; without it this lookup fails and the handler logs and
            ' rethrows.
            Dim sParmList As String = getAssetListByAdvancedSearch_root_node("data").InnerXml

            Dim data_param As XmlNode = getAssetListByAdvancedSearch_root_node("param")

            'Loop through the attributes within the incoming XML message
            Dim attrib_count As Integer = data_param.Attributes.Count - 2

            ' Replaced wholesale by the table that set_sParams returns on the next line.
            Dim sParams(attrib_count, 2)

            sParams = set_sParams(attrib_count, getAssetListByAdvancedSearch_root_node, meth, qryDomDoc, _log)

            Dim search_dataset As New DataSet
            ' An empty data element leaves search_dataset empty and skips the transform.
            If sParmList.Length > 0 Then
                ' XmlNodeType.Document makes the reader parse the inner XML as a whole document,
                ' so the data element must contain exactly one root element.
                Dim transform_reader As XmlTextReader = New XmlTextReader(sParmList, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader)

                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(meth, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' row_count_string is handed to the process call, and the ack reports the variable as
            ' it stands afterwards.
            resultDS = _clsProcess.getAssetListByAdvancedSearch(sConnect, sParams, qryDomDoc, row_count_string, search_dataset)

            'remove the data_items node
            incoming_xml_document.GetElementsByTagName(meth & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' Runs after the request's data element has been dropped, so the ack carries the param
            ' element, the status and the results, but not the search input.
            ConvertInterfaceAckXML(meth, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' This is the flow shared by the search-style methods that follow. Param attributes become the
    ''' parameter table, and an optional data element becomes a transformed search DataSet.
    ''' clsPDSProcess then fills resultDS and returns the row count as text, and the data element is
    ''' removed before the ack. Errors become an error ack with whatever row count was set, and they
    ''' are not logged.
    ''' </summary>
    Public Function getAssetLastTestDateByHealthLevel(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getAssetLastTestDateByHealthLevel"

            ' Looked up under the fixed name, so the request element must be
            ' getAssetLastTestDateByHealthLevel_req however the call was routed.
            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            ' A data element must exist even when empty; without it the lookup fails before the
            ' search runs, and the request ends in the error ack.
            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            ' Two attributes are set aside for sConnectToken and connect_mode. When both are
            ' present, the table ends with one blank row; when only sConnectToken is sent, every
            ' row is filled.
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            ' Only non-empty search input is parsed and transformed, with the transform definition
            ' looked up under this interface name.
            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset


                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' The empty resultDS created just above is handed in and attached to the ack
            ' afterwards, so a successful ack always has schema and data elements; the return
            ' value becomes row_count.
            row_count_string = _clsProcess.getAssetLastTestDateByHealthLevel(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' The ack carries the param element, the status and the results; the search input was
            ' removed just above.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ' No DataSet is passed, so an error ack never has schema or data elements.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same flow as getAssetLastTestDateByHealthLevel, for getAssetMsgListByAsList_req. The process
    ''' method is getAssetMsgListByAssetList, spelled differently from the interface name.
    ''' </summary>
    Public Function getAssetMsgListByAsList(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getAssetMsgListByAsList"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            ' The data element is required here even when it carries no search input.
            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            ' Search input is optional; an empty data element sends an empty search DataSet.
            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset


                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' Returns the row count as text; resultDS is the DataSet given to the call, and it is
            ' attached to the ack afterwards.
            row_count_string = _clsProcess.getAssetMsgListByAssetList(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ' The failure ack keeps any row count already returned, otherwise an empty one.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function


    ''' <summary>
    ''' Same search flow for getAssetLastMsgListByAsList_req, delegating to
    ''' getAssetLastMsgListByAssetList.
    ''' </summary>
    Public Function getAssetLastMsgListByAsList(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getAssetLastMsgListByAsList"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            ' Required even when empty, because the element is both read here and removed before
            ' the ack.
            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset


                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' Search set first, then the DataSet that becomes the ack's results; the returned text
            ' is the row count.
            row_count_string = _clsProcess.getAssetLastMsgListByAssetList(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ' Errors are acknowledged without logging.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Returns the database server time. The parameter table is built as in the other methods, but
    ''' only the connect token reaches getDBServerTime, whose DataSet becomes the ack's payload;
    ''' row_count stays empty.
    ''' </summary>
    Public Function getDBServerTime(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getDBServerTime"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            ' always a DS for this interface
            resultDS = New DataSet()

            ' Replaces the empty DataSet created just above with the one the process returns.
            resultDS = _clsProcess.getDBServerTime(my_connect_token)

            ' No data element is read, so none is removed before the ack.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same search flow for getAssetAA_req, delegating to the process method of the same name with
    ''' the search set and a fresh result set.
    ''' </summary>
    Public Function getAssetAA(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getAssetAA"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' The row count text comes from the call; resultDS is the set attached to the ack.
            row_count_string = _clsProcess.getAssetAA(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ' Errors are acknowledged without logging.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same search flow for getUserAAByTmpID_req, delegating to the process method of the same
    ''' name.
    ''' </summary>
    Public Function getUserAAByTmpID(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getUserAAByTmpID"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' The row count text comes from the call; resultDS is the set attached to the ack.
            row_count_string = _clsProcess.getUserAAByTmpID(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function


    ''' <summary>
    ''' Same search flow for getModelAA_req; note that the process method called is getModelUserAA.
    ''' </summary>
    Public Function getModelAA(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getModelAA"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' The row count text comes from the call; resultDS is the set attached to the ack.
            row_count_string = _clsProcess.getModelUserAA(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same search flow for getAssetLastHealthLevelChange_req, delegating to the process method of
    ''' the same name.
    ''' </summary>
    Public Function getAssetLastHealthLevelChange(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getAssetLastHealthLevelChange"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' The row count text comes from the call; resultDS is the set attached to the ack.
            row_count_string = _clsProcess.getAssetLastHealthLevelChange(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same search flow for getLastBaselineTestEvent_req. The document is taken ByRef, but the
    ''' parameter is never assigned, so callers see the same object they would with ByVal.
    ''' </summary>
    Public Function getLastBaselineTestEvent(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        ' Starts as Nothing, unlike its siblings, but it is assigned before any use.
        Dim resultDS As DataSet = Nothing

        Try
            interface_name = "getLastBaselineTestEvent"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' The row count text comes from the call; resultDS is the set attached to the ack.
            row_count_string = _clsProcess.getLastBaselineTestEvent(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Report variant of the search flow. A mloc_type_list table inside the search data is split
    ''' off into its own DataSet, so the process receives the remaining search tables and the type
    ''' list as separate arguments.
    ''' </summary>
    Public Function getReportTestScalarData(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        ' Defaults to an empty DataSet, so the process always receives a set even when no data or
        ' no type list was sent.
        Dim mloc_type_DS As New DataSet

        Try
            interface_name = "getReportTestScalarData"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

                'Copy the mloc_type_list table to the mloc_type_DS dataset
                Dim my_table_name As String = "mloc_type_list"
                ' The table is copied into a new DataSet named NewDataSet and then removed from
                ' the search set, so it is not also treated as a search table.
                If General.isValidDatatable(search_dataset, my_table_name) Then
                    mloc_type_DS = General.copyTableToNewDataset(search_dataset.Tables("mloc_type_list"), "NewDataSet")
                    search_dataset.Tables.Remove("mloc_type_list")
                End If

            End If

            ' always a DS for this interface
            Dim resultDS As New DataSet()

            ' The argument order matters: the search set, then the type list, then the result set
            ' attached to the ack.
            row_count_string = _clsProcess.getReportTestScalarData(my_connect_token, my_parameters, qryDomDoc, search_dataset, mloc_type_DS, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function


    ''' <summary>
    ''' Same report flow as getReportTestScalarData, for getReportTestEventNumData_req, with
    ''' mloc_type_list split off in the same way.
    ''' </summary>
    Public Function getReportTestEventNumData(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        ' An empty default, as in getReportTestScalarData, so the process never receives Nothing
        ' for the type list.
        Dim mloc_type_DS As New DataSet

        Try
            interface_name = "getReportTestEventNumData"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

                'Copy the mloc_type_list table to the mloc_type_DS dataset
                Dim my_table_name As String = "mloc_type_list"
                ' The copy and removal must happen after the transform, so the split-off table
                ' already holds transformed values.
                If General.isValidDatatable(search_dataset, my_table_name) Then
                    mloc_type_DS = General.copyTableToNewDataset(search_dataset.Tables("mloc_type_list"), "NewDataSet")
                    search_dataset.Tables.Remove("mloc_type_list")
                End If

            End If

            ' always a DS for this interface
            Dim resultDS As New DataSet()

            ' Search set, type list and then result set, in the same order as the scalar report.
            row_count_string = _clsProcess.getReportTestEventNumData(my_connect_token, my_parameters, qryDomDoc, search_dataset, mloc_type_DS, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function


    ''' <summary>
    ''' Plain search flow for getReportAssetInventory_req, with no side table split off.
    ''' </summary>
    Public Function getReportAssetInventory(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getReportAssetInventory"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' The row count text comes from the call; resultDS is the set attached to the ack.
            row_count_string = _clsProcess.getReportAssetInventory(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Report variant that splits a belmemex_nc_type_list table off the search data and passes it
    ''' as its own DataSet argument.
    ''' </summary>
    Public Function getReportAssetNumData(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        ' Stays Nothing when no data was sent or the search data has no such table, so in that
        ' case the process call receives Nothing rather than an empty set.
        Dim belmemex_nc_type_DS As DataSet = Nothing

        Try
            interface_name = "getReportAssetNumData"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

                'Copy the belmemex_nc_type_list table to the belmemex_nc_type_DS dataset
                Dim my_table_name As String = "belmemex_nc_type_list"
                ' When present, the table is copied into a new DataSet named NewDataSet and then
                ' removed from the search set.
                If General.isValidDatatable(search_dataset, my_table_name) Then
                    belmemex_nc_type_DS = General.copyTableToNewDataset(search_dataset.Tables("belmemex_nc_type_list"), "NewDataSet")
                    search_dataset.Tables.Remove("belmemex_nc_type_list")
                End If



            End If

            ' always a DS for this interface
            Dim resultDS As New DataSet()

            ' Search set, type list and then result set, the same order as the other report
            ' methods.
            row_count_string = _clsProcess.getReportAssetNumData(my_connect_token, my_parameters, qryDomDoc, search_dataset, belmemex_nc_type_DS, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same as getReportAssetNumData, for getReportAssetChrData_req, with belmemex_nc_type_list
    ''' split off and a Nothing default.
    ''' </summary>
    Public Function getReportAssetChrData(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        ' Nothing unless the search data contains a belmemex_nc_type_list table.
        Dim belmemex_nc_type_DS As DataSet = Nothing

        Try
            interface_name = "getReportAssetChrData"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

                'Copy the belmemex_nc_type_list table to the belmemex_nc_type_DS dataset
                Dim my_table_name As String = "belmemex_nc_type_list"
                ' The copy and removal happen after the transform, as in the other report methods.
                If General.isValidDatatable(search_dataset, my_table_name) Then
                    belmemex_nc_type_DS = General.copyTableToNewDataset(search_dataset.Tables("belmemex_nc_type_list"), "NewDataSet")
                    search_dataset.Tables.Remove("belmemex_nc_type_list")
                End If
            End If

            ' always a DS for this interface
            Dim resultDS As New DataSet()

            ' The row count text comes from the call; resultDS is the set attached to the ack.
            row_count_string = _clsProcess.getReportAssetChrData(my_connect_token, my_parameters, qryDomDoc, search_dataset, belmemex_nc_type_DS, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Parameter-only request: no data element is read or removed. The process returns the row
    ''' count, and the given resultDS goes into the ack.
    ''' </summary>
    Public Function getAgentGroupListByList(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        ' Set at declaration, so even an error ack is written under the right interface name.
        Dim interface_name As String = "getAgentGroupListByList"
        Dim row_count_string As String = ""

        Try
            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = Nothing

            my_connect_token = get_xml_node("param").Attributes("sConnectToken").Value

            Dim data_param As XmlNode = get_xml_node("param")

            'Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim sParams(attrib_count, 2)
            Dim resultDS As DataSet

            resultDS = New DataSet

            'get the where clause parameters
            sParams = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            'send the connect token and the XML object to PDS which then creates an
            'xml string to return to you
            row_count_string = _clsProcess.getAgentGroupListByList(my_connect_token, sParams, qryDomDoc, resultDS)

            ' The param element stays in the ack as sent, with the results appended after the
            ' status element.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' A search flow in which the process method, getModelByAsset, returns the result DataSet
    ''' itself and receives row_count_string; the ack reports that variable as it stands after the
    ''' call.
    ''' </summary>
    Public Function getModelListByAsset(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = "getModelListByAsset"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            Dim resultDS As New DataSet()

            ' Replaces the DataSet created just above, so the ack holds whatever the process
            ' returned.
            resultDS = _clsProcess.getModelByAsset(my_connect_token, my_parameters, qryDomDoc, row_count_string, search_dataset)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' The data element was removed just above, so the ack holds the param element, the
            ' status and the results.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same flow as getModelListByAsset, for getAssetModelList_req, delegating to
    ''' getAssetModelByAsset.
    ''' </summary>
    Public Function getAssetModelList(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = "getAssetModelList"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            Dim resultDS As New DataSet()

            ' Returns the result set; row_count_string is passed along, and the ack reports it as
            ' it stands afterwards.
            resultDS = _clsProcess.getAssetModelByAsset(my_connect_token, my_parameters, qryDomDoc, row_count_string, search_dataset)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function


    ''' <summary>
    ''' Looks up which file is registered for interface_name in an XML list and returns its filename
    ''' attribute, or an empty string if no interface element matches. The comparison is exact and
    ''' case-sensitive, the first match wins, and the list is read from disk on each call. A missing
    ''' file, or an interface element without a name or filename attribute, raises to the caller.
    ''' </summary>
    Public Function checkForXSLT(ByVal interface_name As String, ByVal interface_list_xml_file_name As String) As String

        Dim interface_list_xmlDoc As XmlDocument = New XmlDocument

        ' The file name is taken relative to _pdsLocation itself, not to its Req subfolder.
        interface_list_xmlDoc.Load(Path.Combine(_pdsLocation, interface_list_xml_file_name))

        Dim int_xml_el As XmlElement

        For Each int_xml_el In interface_list_xmlDoc.GetElementsByTagName("interface")

            If int_xml_el.Attributes("name").Value = interface_name Then

                Return int_xml_el.Attributes("filename").Value

            End If

        Next

        ' Reached only when no interface element matched.
        Return ""

    End Function

    ''' <summary>
    ''' Applies a serialized DataSet to the database through editDB. The interface name comes from
    ''' the interface attribute of the first param element in the document, not from the element
    ''' name. The data element is left in place, so the ack echoes it.
    ''' </summary>
    Public Function updateDB(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim interface_name As String = ""

        Try

            ' Item receives the string 0, which converts to index 0, so the first param element
            ' anywhere in the document supplies the name.
            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value


            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim xConnectToken As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml
            'send the connect token and the table name to PDS which then creates an
            ' xml string which equals a serialized dataset. 
            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim resultDS As DataSet = New DataSet()
            ' Data is read before any schema, so tables and column types are first inferred from
            ' the data alone.
            resultDS.ReadXml(dataset_reader)

            'IF There is schema node in the request message convert to xml string
            If incoming_xml_document.GetElementsByTagName("schema").Count > 0 Then
                ' The presence test counts schema elements anywhere in the document, but the
                ' schema read is the one directly under the request element.
                Dim schemaStr As String = get_xml_node("schema").InnerXml
                Dim schemaReader As XmlTextReader = New XmlTextReader(schemaStr, XmlNodeType.Document, Nothing)
                ' Loaded into the DataSet that already holds the inferred tables from the data.
                resultDS.ReadXmlSchema(schemaReader)
            End If


            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            ' Transformed after both data and schema have been loaded, so the transform sees the
            ' final set of tables.
            resultDS = General.transformUsingDataDefinition(resultDS, transform_dataset)

            ' Nothing is returned from editDB here; the ack reports success with an empty row
            ' count.
            _clsProcess.editDB(xConnectToken, resultDS)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            Return incoming_xml_document


        Catch ex As Exception

            ' The error is logged and answered with an error ack, and it does not propagate to the
            ' caller.
            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Inserts a serialized DataSet and answers with the generated keys. Besides the data, it reads
    ''' ENTID, SITEID and RSTATTYPECODE from the param attributes through set_sParams and passes
    ''' them to clsPDSProcess.insertIntoDB. The returned two-dimensional array, if any, is turned
    ''' into a DataSet named keys for the ack.
    ''' </summary>
    Public Function insertIntoDB(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim interface_name As String = ""

        Try
            Dim resultDS As DataSet = New DataSet()

            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim xConnectToken As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml
            'send the connect token and the table name to PDS which then creates an
            ' xml string which equals a serialized dataset. 

            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)

            ' Unlike updateDB, no schema is read, so column types come from inference on the data
            ' alone.
            resultDS.ReadXml(dataset_reader)

            ' get the transform dataset and call transform method
            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            ' The transform runs before the parameter table is built, but the two are independent
            ' of each other.
            resultDS = General.transformUsingDataDefinition(resultDS, transform_dataset)

            'Loop through the attributes within the incoming XML message

            Dim data_param As XmlNode = get_xml_node("param")

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)

            Dim sParams(attrib_count, 2)

            sParams = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            ' The defaults are an empty ENTID and SITEID, and an RSTATTYPECODE of 1, when the
            ' request does not supply them.
            Dim my_entid As String = "", my_siteid As String = "", my_rstattypecode As String = "1"

            ' UBound gives the first dimension, so every row is visited. For example,
            ' sConnectToken, interface and siteid=7 give two rows, interface and siteid; only the
            ' second matches a case, setting my_siteid to 7, while the interface attribute is
            ' simply passed over.
            For idx As Integer = 0 To UBound(sParams)

                ' Rows left blank by set_sParams hold Nothing, which VB compares equal to an empty
                ' string, so they are skipped along with parameters sent with empty values.
                If sParams(idx, 1) <> "" Then

                    ' Names are trimmed on the right and upper-cased, so siteid, SiteID and SITEID
                    ' all match. If a name appears twice, the later row overwrites the earlier
                    ' one.
                    Select Case UCase(RTrim(sParams(idx, 0)))

                        Case "ENTID"

                            my_entid = CType(sParams(idx, 1), String)

                        Case "SITEID"

                            my_siteid = CType(sParams(idx, 1), String)

                        Case "RSTATTYPECODE"

                            my_rstattypecode = CType(sParams(idx, 1), String)

                    End Select

                End If

            Next

            ' Takes the token, the transformed data and the three values collected above, and
            ' returns either Nothing or an array of keys.
            Dim results As Object(,) = _clsProcess.insertIntoDB(xConnectToken, resultDS, my_entid, my_siteid, my_rstattypecode)

            Dim keys_dataset As DataSet = Nothing

            ' Without keys the ack is written without a DataSet, so it has no schema or data
            ' elements.
            If results IsNot Nothing Then

                keys_dataset = General.createDataSetFromArray(results, "keys")

            End If

            ' The request data is removed so only the keys come back.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, keys_dataset, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

    End Try

    End Function

    ''' <summary>
    ''' Inserts asset data given as a DataSet, optionally typed by a schema element, and acks
    ''' without returning keys. The schema and data elements are both removed before the data is
    ''' even read.
    ''' </summary>
    Public Function insertRawAsset(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try

            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim data_string As String = get_xml_node("data").InnerXml

            ' The reader is built from the captured string, so removing the data element from the
            ' document below does not change what ReadXml reads.
            Dim dataset_reader As XmlTextReader = New XmlTextReader(data_string, XmlNodeType.Document, Nothing)
            Dim values_dataset As DataSet = New DataSet()

            Dim schema_string As String
            Dim schema_reader As XmlTextReader

            'IF There is schema node in the request message convert to xml string
            If incoming_xml_document.GetElementsByTagName("schema").Count > 0 Then
                ' A schema that fails to load is ignored, and the data is then read with inferred
                ' types.
                Try

                    schema_string = get_xml_node("schema").InnerXml
                    schema_reader = New XmlTextReader(schema_string, XmlNodeType.Document, Nothing)
                    values_dataset.ReadXmlSchema(schema_reader)

                Catch ex As Exception

                End Try

                ' Runs even when loading failed, because it sits outside the inner Try.
                incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("schema").Item(0))
            End If


            ' Removed before ReadXml, which still works because the reader holds its own string.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' Data is read after the schema, so when the schema loaded, its tables and column
            ' types govern the load.
            values_dataset.ReadXml(dataset_reader)


            ' get the transform dataset and call transform method
            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            values_dataset = General.transformUsingDataDefinition(values_dataset, transform_dataset)

            _clsProcess.insertRawAsset(connect_token, values_dataset)

            ' Left as Nothing, so the ack carries the status only.
            Dim keys_dataset As DataSet = Nothing

            ' non of the primary keys are being returned 
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, keys_dataset, Nothing, "")

            ' Errors after this point cannot occur; any earlier failure is logged and acked by the
            ' handler below.
            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Creates an asset from data and an optional schema, passing meas_loc_site when given, and
    ''' returns the new keys as a keys DataSet. The schema is applied before the data, and both
    ''' elements are removed from the request before the ack.
    ''' </summary>
    Public Function createAsset(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim create_asset_DS_keys As Object(,)

        Dim get_xml_node As XmlNode
        Dim nodeList As XmlNodeList

        Dim my_connect_token As String
        Dim my_meas_loc_site As String = ""

        Try
            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value

            get_xml_node = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            my_connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml

            ' meas_loc_site is optional and defaults to an empty string.
            If get_xml_node("param").Attributes("meas_loc_site") IsNot Nothing Then
                my_meas_loc_site = get_xml_node("param").Attributes("meas_loc_site").Value
            End If

            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim create_asset_DS As DataSet = New DataSet()
            Dim schema_reader As XmlTextReader

            Dim my_schema_string As String

            ' The first schema element anywhere in the document is used, unlike updateDB, which
            ' reads the schema directly under the request element.
            nodeList = incoming_xml_document.GetElementsByTagName("schema")

            If nodeList.Count > 0 Then

                my_schema_string = nodeList.Item(0).InnerXml
                schema_reader = New XmlTextReader(my_schema_string, XmlNodeType.Document, Nothing)
                ' Loading the schema first fixes the tables and column types that ReadXml then
                ' fills.
                create_asset_DS.ReadXmlSchema(schema_reader)

            End If

            ' Reads from the captured string, so it is unaffected by later changes to the
            ' document.
            create_asset_DS.ReadXml(dataset_reader)

            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            create_asset_DS = General.transformUsingDataDefinition(create_asset_DS, transform_dataset)

            create_asset_DS_keys = _clsProcess.createAsset(my_connect_token, create_asset_DS, my_meas_loc_site)

            Dim tmpDataSet As DataSet = Nothing

            ' Keys are returned only if the process produced any; otherwise the ack has no schema
            ' or data elements.
            If create_asset_DS_keys IsNot Nothing Then
                tmpDataSet = General.createDataSetFromArray(create_asset_DS_keys, "keys")
            End If

            ' The input is removed so the ack does not echo the created asset data back.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
                incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' This removal looks a schema element up unconditionally, so requests are expected to
            ' carry one even though loading it above was optional.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
                incoming_xml_document.GetElementsByTagName("schema").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, tmpDataSet, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same create flow as createAsset, without meas_loc_site, delegating to createVirtualSegment.
    ''' Keys come back as a keys DataSet when any are returned.
    ''' </summary>
    Public Function createVirtualSegment(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim create_virtual_segment_DS_keys As Object(,)


        Try
            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value


            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml
            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim create_virtual_segment_DS As DataSet = New DataSet()
            Dim schema_reader As XmlTextReader

            ' Any error while reading the schema, including the schema element being absent, is
            ' swallowed, and the data is then read with inferred types.
            Try
                'IF There is schema node in the request message convert to xml string
                Dim my_schema_string As String = get_xml_node("schema").InnerXml
                schema_reader = New XmlTextReader(my_schema_string, XmlNodeType.Document, Nothing)
                create_virtual_segment_DS.ReadXmlSchema(schema_reader)

            Catch ex As Exception

            End Try

            ' Data is read after the optional schema, as in createAsset.
            create_virtual_segment_DS.ReadXml(dataset_reader)

            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            create_virtual_segment_DS = General.transformUsingDataDefinition( _
                create_virtual_segment_DS, transform_dataset)

            create_virtual_segment_DS_keys = _clsProcess.createVirtualSegment(my_connect_token, create_virtual_segment_DS)

            Dim tmpDataSet As DataSet = Nothing

            If create_virtual_segment_DS_keys IsNot Nothing Then
                tmpDataSet = General.createDataSetFromArray(create_virtual_segment_DS_keys, "keys")
            End If

            ' Data and schema are removed only after the process call succeeded, so an error ack
            ' still echoes them.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' Looks up a schema element unconditionally, so requests are expected to carry one.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("schema").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, tmpDataSet, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Reads the data element into a DataSet, without schema or transform, and hands it to
    ''' removeAllSegmentsBySite. The ack is status only and still echoes the data element.
    ''' </summary>
    Public Function removeAllSegmentsBySite(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value


            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml
            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim remove_all_segmentsByAsset_DS As DataSet = New DataSet()

            ' Types are inferred, because no schema is read for this interface.
            remove_all_segmentsByAsset_DS.ReadXml(dataset_reader)

            ' No transform is applied here, unlike updateDB and removeFromDB, so values reach the
            ' process as sent.
            _clsProcess.removeAllSegmentsBySite(my_connect_token, remove_all_segmentsByAsset_DS)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            Return incoming_xml_document


        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same shape as removeAllSegmentsBySite, delegating to removeMsgBlobByAsset: data read without
    ''' schema or transform, status-only ack, data element left in place.
    ''' </summary>
    Public Function removeMsgBlobByAsset(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try

            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml

            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim remove_msgblob_by_Asset_DS As DataSet = New DataSet()

            ' Types are inferred, because no schema is read.
            remove_msgblob_by_Asset_DS.ReadXml(dataset_reader)

            ' Errors are logged and acked by the handler below.
            _clsProcess.removeMsgBlobByAsset(my_connect_token, remove_msgblob_by_Asset_DS)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try


    End Function

    ''' <summary>
    ''' Deletes messages selected by param attributes. Unlike the other write methods, it takes the
    ''' interface name from the request element, as getObject does. It neither logs errors nor
    ''' returns a row count.
    ''' </summary>
    Public Function removeMsgByAsset(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""

        Dim connect_token As String

        Try

            ' The first child of the first belmemex_interface element names the request.
            interface_name = incoming_xml_document.GetElementsByTagName("belmemex_interface").Item(0).FirstChild.Name

            ' Strips every _req occurrence, as in getObject.
            interface_name = interface_name.Replace("_req", "")


            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            connect_token = get_xml_node("param").Attributes("sConnectToken").Value

            ' Loop through the attributes within the incoming XML message

            Dim data_param As XmlNode = get_xml_node("param")

            ' Two attributes are set aside for sConnectToken and connect_mode, as in the search
            ' methods.
            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim sParams(attrib_count, 2)

            ' get the where clause parameters
            sParams = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            ' send the connect token and the XML object to PDS which then updates the DB and returns the recordset
            _clsProcess.removeMsgByAsset(connect_token, sParams, qryDomDoc)

            ' An empty row count, because the process call returns nothing here.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, "", Nothing, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, "", Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Deletes expired seats using the seatExpirationTime and logOnTypeExceptionList attributes. It
    ''' builds a tracking text step by step, so that on failure the error ack's message_text shows
    ''' how far processing got, together with the request minus its connect token.
    ''' </summary>
    Public Function deleteExpiredSeats(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim connect_token As String = ""
        Dim row_count_string As String = ""

        'this node is used to track specific provided to handle intermittent exception
        Dim xRootNodeTracking As String = System.Environment.NewLine & "TRACKING - "
        ' The tracking text built above is only used by the error ack at the end.
        Try
            'this block of code is used to provided specific ##TRACKING## for some
            'intermittent errors that ocurred on a client production data
            'strip out connectToken in xmlDoc
            Dim xmlDoc As String = incoming_xml_document.OuterXml
            ' Both positions are in the serialized request. If either text is absent, IndexOf
            ' returns -1, Remove raises, and the tracking text keeps only its header.
            Dim startPos As Integer = xmlDoc.IndexOf("sConnectToken")
            Dim endPos As Integer = xmlDoc.IndexOf("</deleteExpiredSeats_req>")
            ' Removes from the start of sConnectToken up to three characters before the closing
            ' tag. For example, a start of 40 and an end of 200 remove 157 characters, so
            ' positions 197 to 199 remain in front of the closing tag. Everything between the
            ' token and the end of the request is dropped, not just the token.
            xmlDoc = xmlDoc.Remove(startPos, endPos - startPos - 3)

            ' The tracking text grows by one marker per stage reached, so the last marker shows
            ' the step that was about to run when a failure occurred.
            xRootNodeTracking &= "incomingXMLDoc = " & xmlDoc & System.Environment.NewLine

            'get interfaceName
            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value

            ' The name comes from the first param element's interface attribute, as in the write
            ' methods.
            xRootNodeTracking &= "interfaceName = " & interface_name & System.Environment.NewLine

            xRootNodeTracking &= "B4 xroot" & System.Environment.NewLine

            ' The markers before and after this lookup separate a missing request element from a
            ' missing token.
            Dim xRoot As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)
            xRootNodeTracking &= "b4 sConnectToken" & System.Environment.NewLine
            'it appears that connect token is null, causing exception when assigning it to connect_token

            connect_token = xRoot("param").Attributes("sConnectToken").Value

            'if we pass the above, we then get all of our attributes
            Dim logOnTypeExceptionList As String = xRoot("param").Attributes("logOnTypeExceptionList").Value
            ' Both attributes are required; a missing one ends in the error ack, with b4
            ' sConnectToken as the last marker.
            Dim seatExpirationTime As String = xRoot("param").Attributes("seatExpirationTime").Value


            ' The returned text is reported as row_count.
            row_count_string = _clsProcess.deleteExpiredSeats(connect_token, seatExpirationTime, logOnTypeExceptionList)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")
            Return incoming_xml_document
        Catch ex As Exception

            ' Only this method passes a tracking string; it is appended to message_text after the
            ' exception description.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, xRootNodeTracking)
            Return incoming_xml_document
        End Try
    End Function

    ''' <summary>
    ''' Same shape as insertRawAsset, for segments. Schema failures are ignored, the data and schema
    ''' elements are removed after the insert, and errors are acked without logging.
    ''' </summary>
    Public Function insertRawSegment(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim interface_name As String = ""

        Try
            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)


            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml
            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim values_dataset As DataSet = New DataSet()
            Dim schema_reader As XmlTextReader

            ' Any error reading the schema, including its absence, is swallowed.
            Try
                'IF There is schema node in the reqeust message convert to xml string
                Dim my_schema_string As String = get_xml_node("schema").InnerXml
                schema_reader = New XmlTextReader(my_schema_string, XmlNodeType.Document, Nothing)
                values_dataset.ReadXmlSchema(schema_reader)

            Catch ex As Exception

            End Try

            ' Data is read after the optional schema.
            values_dataset.ReadXml(dataset_reader)

            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            values_dataset = General.transformUsingDataDefinition( _
                values_dataset, transform_dataset)

            ' Nothing is returned, so the ack gets no keys.
            _clsProcess.insertRawSegment(my_connect_token, values_dataset)

            Dim keys_dataset As DataSet = Nothing

            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' Looks a schema element up unconditionally, so requests are expected to carry one
            ' even though loading it was optional.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("schema").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, keys_dataset, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Mirror of updateDB that calls deleteFromDB instead. The interface name comes from the param
    ''' element's interface attribute; the data is read before the schema, the transform is applied,
    ''' and the ack is status only with the data element left in place.
    ''' </summary>
    Public Function removeFromDB(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Try

            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim xConnectToken As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml
            'send the connect token and the Xml object to PDS which then deletes the
            ' specified records from the DB. 
            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim resultDS As DataSet = New DataSet()
            ' Data is read before any schema, as in updateDB.
            resultDS.ReadXml(dataset_reader)

            ' The presence test counts schema elements anywhere in the document, while the read
            ' takes the one directly under the request element.
            If incoming_xml_document.GetElementsByTagName("schema").Count > 0 Then
                Dim schemaStr As String = get_xml_node("schema").InnerXml
                Dim schemaReader As XmlTextReader = New XmlTextReader(schemaStr, XmlNodeType.Document, Nothing)
                resultDS.ReadXmlSchema(schemaReader)
            End If


            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            resultDS = General.transformUsingDataDefinition(resultDS, transform_dataset)

            ' Nothing is returned; success is reported with an empty row count.
            _clsProcess.deleteFromDB(xConnectToken, resultDS)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Entry point for lookup-list requests. The request name is derived as in getObject and always
    ''' routed to getListFromDB. Because getListFromDB answers its own errors with an ack, this
    ''' handler only sees failures in finding the request name.
    ''' </summary>
    Public Function getList(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim meth_name As String = ""

        Try

            'Store the root node of the incoming XML document
            Dim meth_node As String = incoming_xml_document.GetElementsByTagName("belmemex_interface").Item(0).FirstChild.Name

            ' Strips every _req occurrence, as in getObject.
            meth_name = meth_node.Replace("_req", "")

            '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
            Return getListFromDB(meth_name, incoming_xml_document)
            '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

        Catch ex As Exception

            _log.logException(ex, Nothing)
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Entry point for raw table reads. The derived name is always routed to
    ''' getTableDataListFromDB, which answers its own errors with an ack.
    ''' </summary>
    Public Function getTableDataList(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim meth_name As String = ""

        Try

            'Store the root node of the incoming XML document
            Dim meth_node As String = incoming_xml_document.GetElementsByTagName("belmemex_interface").Item(0).FirstChild.Name

            ' Same name derivation as getObject and getList.
            meth_name = meth_node.Replace("_req", "")

            '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
            Return getTableDataListFromDB(meth_name, incoming_xml_document)
            '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

        Catch ex As Exception

            _log.logException(ex, Nothing)
            Throw ex

        End Try

    End Function


    ''' <summary>
    ''' Reads a list defined in the lookup XML through getListFromDBUsingLookupXML and acks with the
    ''' rows or, in count mode, only the count. It sizes the parameter table from the position of
    ''' count_only among the param attributes.
    ''' </summary>
    Private Function getListFromDB(ByVal interface_name As String, ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim list_dataSet As DataSet

        Try
            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            'Do we we do a row count rather than get the actual data objects
            Dim do_count_only As String = "0"
            Dim parameter_count As Integer
            Dim attrib_count As Integer

            ' sConnectToken is required, and its absence ends in the error ack.
            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            ' Without count_only, two attributes are set aside, as in the other methods.
            If get_xml_node("param").Attributes("count_only") Is Nothing Then
                'Ignore the connect token attribute and the connect_mode token
                parameter_count = 2
            Else

                Dim c As Integer = 0

                ' Finds the index of count_only, matched in any case, and leaves c at that index.
                ' For example, sConnectToken, asset_uuid, site_code and count_only give c of 3, so
                ' parameter_count is 4 minus 3, which is 1.
                For c = 0 To (get_xml_node("param").Attributes.Count - 1)

                    If get_xml_node("param").Attributes(c).Name.ToLower = "count_only" Then

                        Exit For

                    End If

                Next

                'Ignore the connect token attribute and the count_only if it exist
                parameter_count = get_xml_node("param").Attributes.Count - c
                ' Read by its exact name, although the loop above compared in lower case.
                do_count_only = get_xml_node("param").Attributes("count_only").Value

            End If


            Dim data_param As XmlNode = get_xml_node("param")

            'Loop through the attributes within the incoming XML message
            attrib_count = data_param.Attributes.Count - parameter_count

            ' Keeps the bound non-negative. For example, a request with only sConnectToken gives 1
            ' minus 2, which is clamped to 0, so the table has one row.
            If attrib_count < 0 Then

                attrib_count = 0

            End If

            ' Continuing the example, 4 attributes minus 1 give a bound of 3, so four rows;
            ' set_sParams fills asset_uuid, site_code and count_only.
            Dim sParams(attrib_count, 2) As String

            'get the where clause parameters
            sParams = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            'send the connect token and the XML object to PDS which then creates an
            'xml string to return to you

            Dim row_count As String = 0

            ' row_count starts as the string 0, and its value after the call becomes the ack's
            ' row_count.
            list_dataSet = _clsProcess.getListFromDBUsingLookupXML(interface_name, my_connect_token, sParams, qryDomDoc, row_count)

            row_count_string = row_count.ToString

            ' Same conversion as in getObjectFromDB: 0 is False, and 1 or true is True. In count
            ' mode the list is still fetched, but it is left out of the ack.
            If do_count_only Then

                ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")


            Else

                ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, list_dataSet, Nothing, "")

            End If


            Return incoming_xml_document

        Catch ex As Exception

            ' There is no logging on this path, unlike getObjectFromDB.
            If ex.Source = "PDS" Then ex.Source = "PDS : " & interface_name

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")

            Return incoming_xml_document

        End Try

    End Function


    ''' <summary>
    ''' Reads the rows of one table named in the request, optionally filtered by the whereFilter
    ''' attribute, through clsDBGlobals.GetTableData on a connection opened from the connect token.
    ''' The table name is the value of the first param attribute after sConnectToken and
    ''' connect_mode are skipped, so attribute order in the request matters.
    ''' </summary>
    Private Function getTableDataListFromDB(ByVal interface_name As String, ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim whereClause As String = ""

        Dim xRequestNode As XmlNode
        Dim xParam As XmlNode
        Dim connect_token As String
        Dim do_count_only As String = "0"

        Dim table_name As String

        Dim parameter_count As Integer
        Dim massgeneousList As DataSet = New DataSet
        ' A new helper per request; it holds no state between calls in the code shown.
        Dim gbTools As clsDBGlobals = New clsDBGlobals
        Dim row_count As Integer = 0


        Try
            xRequestNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)
            xParam = xRequestNode("param")

            connect_token = xParam.Attributes("sConnectToken").Value

            ' Only one attribute is set aside here, or two with count_only, which is one fewer
            ' than getListFromDB's default.
            If xParam.Attributes("count_only") Is Nothing Then
                'Ignore the connect token attribute and the connect_mode token
                parameter_count = 1
            Else

                ' With count_only present, its attribute is counted as one of those set aside.
                parameter_count = 2
                do_count_only = xParam.Attributes("count_only").Value


            End If

            ' whereFilter is passed through as text, and it also lands in the parameter table like
            ' any other attribute.
            If xParam.Attributes("whereFilter") IsNot Nothing Then

                whereClause = xParam.Attributes("whereFilter").Value

            End If


            ' For example, sConnectToken, table_name and whereFilter without count_only give 3
            ' minus 1, a bound of 2: three rows, of which the first two are filled.
            Dim sParams(xParam.Attributes.Count - parameter_count, 2) As String

            'get the where clause parameter
            sParams = set_sParams(xParam.Attributes.Count - parameter_count, xRequestNode, interface_name, qryDomDoc, _log)
            ' Row 0, column 1 is the trimmed value of the first attribute that was kept, for
            ' example asset from table_name=asset.
            table_name = sParams(0, 1)
            'send the connect token and the XML object to PDS which then creates an
            'xml string to return to you
            Dim dBaseConnect As SqlConnection = General.initializeConnection(connect_token)

            ' The row_count handed to GetTableData becomes the ack's row_count as it stands
            ' afterwards.
            gbTools.GetTableData(dBaseConnect, table_name, massgeneousList, row_count, whereClause)

            row_count_string = row_count.ToString

            ' Count mode leaves the table rows out of the ack.
            If do_count_only Then

                ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            Else

                ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, massgeneousList, Nothing, "")

            End If

            Return incoming_xml_document


        Catch ex As Exception

            If ex.Source = "PDS" Then ex.Source = "PDS : " & interface_name

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")

            Return incoming_xml_document

        End Try

    End Function
    ''' <summary>
    ''' Same create flow as createVirtualSegment, delegating to createModel with the token and the
    ''' transformed DataSet. The schema is read with all errors ignored, keys come back as a keys
    ''' DataSet, and the data and schema elements are removed before the ack.
    ''' </summary>
    Public Function createModel(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim create_model_DS_keys As Object(,)

        Dim get_xml_node As XmlNode

        Dim my_connect_token As String
        Dim my_meas_loc_site As String = ""
        Dim strSchema As String

        Try
            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value

            get_xml_node = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            my_connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml

            If get_xml_node("param").Attributes("meas_loc_site") IsNot Nothing Then
                my_meas_loc_site = get_xml_node("param").Attributes("meas_loc_site").Value
            End If

            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim create_model_DS As DataSet = New DataSet()
            Dim schema_reader As XmlTextReader

            'IF There is schema node in the reqeust message convert to xml string
            Try
                ' Any failure here, including a missing schema element, is swallowed by the
                ' handler just below.
                strSchema = get_xml_node("schema").InnerXml
                schema_reader = New XmlTextReader(strSchema, XmlNodeType.Document, Nothing)
                create_model_DS.ReadXmlSchema(schema_reader)

            Catch exSchema As Exception
            End Try

            ' Data is read after the optional schema.
            create_model_DS.ReadXml(dataset_reader)

            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            create_model_DS = General.transformUsingDataDefinition( _
                create_model_DS, transform_dataset)

            ' Keys come back as an array, or Nothing, and are converted below.
            create_model_DS_keys = _clsProcess.createModel(my_connect_token, create_model_DS)

            Dim tmpDataSet As DataSet = Nothing

            If create_model_DS_keys IsNot Nothing Then
                tmpDataSet = General.createDataSetFromArray(create_model_DS_keys, "keys")
            End If

            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' Looks up a schema element unconditionally, so requests are expected to carry one.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("schema").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, tmpDataSet, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function


    ''' <summary>
    ''' Creates an asset from a model. Besides data and an optional schema, it reads four optional
    ''' param attributes, each defaulting to an empty string, and passes them with the DataSet to
    ''' createAssetByModel; keys come back as a keys DataSet.
    ''' </summary>
    Public Function createAssetByModel(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim create_DS_keys As Object(,)

        Dim get_xml_node As XmlNode

        Dim my_connect_token As String
        Dim my_meas_loc_site As String = ""
        Dim my_model_db_site As String = ""
        Dim my_model_db_id As String = ""
        Dim my_model_id As String = ""
        Dim strSchema As String

        Try
            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value

            get_xml_node = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            my_connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml

            ' Each of the four optional attributes is tested for presence before being read, so
            ' absent ones keep their empty-string default.
            If get_xml_node("param").Attributes("meas_loc_site") IsNot Nothing Then
                my_meas_loc_site = get_xml_node("param").Attributes("meas_loc_site").Value
            End If

            If get_xml_node("param").Attributes("model_db_site") IsNot Nothing Then
                my_model_db_site = get_xml_node("param").Attributes("model_db_site").Value
            End If


            If get_xml_node("param").Attributes("model_db_id") IsNot Nothing Then
                my_model_db_id = get_xml_node("param").Attributes("model_db_id").Value
            End If

            If get_xml_node("param").Attributes("model_id") IsNot Nothing Then
                my_model_id = get_xml_node("param").Attributes("model_id").Value
            End If


            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim create_DS As DataSet = New DataSet()
            Dim schema_reader As XmlTextReader

            'IF There is schema node in the reqeust message convert to xml string
            Try
                ' Any failure reading the schema, including its absence, is swallowed.
                strSchema = get_xml_node("schema").InnerXml
                schema_reader = New XmlTextReader(strSchema, XmlNodeType.Document, Nothing)
                create_DS.ReadXmlSchema(schema_reader)

            Catch exSchema As Exception
            End Try

            create_DS.ReadXml(dataset_reader)

            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            create_DS = General.transformUsingDataDefinition( _
                create_DS, transform_dataset)

            ' The argument order is token, data, meas_loc_site, model_db_site, model_db_id and
            ' then model_id.
            create_DS_keys = _clsProcess.createAssetByModel(my_connect_token, create_DS, my_meas_loc_site, my_model_db_site, my_model_db_id, my_model_id)

            Dim tmpDataSet As DataSet = Nothing

            If create_DS_keys IsNot Nothing Then
                tmpDataSet = General.createDataSetFromArray(create_DS_keys, "keys")
            End If

            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' Looks up a schema element unconditionally, so requests are expected to carry one.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("schema").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, tmpDataSet, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Parameter-only query: no data element is read or removed. The process returns the row count,
    ''' and the supplied DataSet is attached to the ack.
    ''' </summary>
    Public Function getUserAAByModel(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = "getUserAAByModel"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            ' Loop through the attributes within the incoming XML message
            Dim data_param As XmlNode = get_xml_node("param")
            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim userAA_dataSet As New DataSet() ' no parameters is best, but this is an option

            ' The DataSet handed in is the one attached to the ack afterwards.
            row_count_string = _clsProcess.getUserAAByModel(my_connect_token, my_parameters, qryDomDoc, userAA_dataSet)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, userAA_dataSet, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same parameter-only flow as getUserAAByModel, delegating to getUserTSByModel.
    ''' </summary>
    Public Function getUserTSByModel(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = "getUserTSByModel"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            ' Loop through the attributes within the incoming XML message
            Dim data_param As XmlNode = get_xml_node("param")
            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim userAA_dataSet As New DataSet() ' no parameters is best, but this is an option

            ' The DataSet handed in is the one attached to the ack afterwards.
            row_count_string = _clsProcess.getUserTSByModel(my_connect_token, my_parameters, qryDomDoc, userAA_dataSet)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, userAA_dataSet, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same parameter-only flow, delegating to getUserTSByTmpID.
    ''' </summary>
    Public Function getUserTSByTmpID(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = "getUserTSByTmpID"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            ' Loop through the attributes within the incoming XML message
            Dim data_param As XmlNode = get_xml_node("param")
            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim userAA_dataSet As New DataSet() ' no parameters is best, but this is an option

            ' The DataSet handed in is the one attached to the ack afterwards.
            row_count_string = _clsProcess.getUserTSByTmpID(my_connect_token, my_parameters, qryDomDoc, userAA_dataSet)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, userAA_dataSet, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Standard search flow for getAssetAssignmentSummaryList_req, delegating to the process method
    ''' of the same name.
    ''' </summary>
    Public Function getAssetAssignmentSummaryList(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = "getAssetAssignmentSummaryList"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            Dim resultDS As New DataSet()

            ' The row count text comes from the call; resultDS is the set attached to the ack.
            row_count_string = _clsProcess.getAssetAssignmentSummaryList(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' The only search-style method in which the data element is optional: when it is absent the
    ''' parameter string stays empty, and its removal is guarded the same way. The DataSet given to
    ''' the process becomes the ack's results.
    ''' </summary>
    Public Function getCalibrationValuesList(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = "getCalibrationValuesList"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim my_param_string As String = ""

            ' Guarded, so a request without a data element does not fail here.
            If get_xml_node("data") IsNot Nothing Then
                my_param_string = get_xml_node("data").InnerXml
            End If

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option
            ' The returned text is the row count.
            row_count_string = _clsProcess.getCalibrationValuesList(my_connect_token, my_parameters, qryDomDoc, search_dataset)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            If get_xml_node("data") IsNot Nothing Then
                incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
                    incoming_xml_document.GetElementsByTagName("data").Item(0))
            End If

            ' search_dataset is the set handed to the process, now carrying its results.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, search_dataset, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Standard search flow for getAssetUserAA_req, delegating to the process method of the same
    ''' name.
    ''' </summary>
    Public Function getAssetUserAA(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getAssetUserAA"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' The row count text comes from the call; resultDS is the set attached to the ack.
            row_count_string = _clsProcess.getAssetUserAA(my_connect_token, my_parameters, qryDomDoc, search_dataset, resultDS)

            ' remove the data node, don't need to return them, unless schema is needed, which it is not unless specified.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
            incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Returns the structure of the table named by the table_name attribute, as the DataSet from
    ''' getTableTemplate. The single Return after the Try serves both the success path and the error
    ''' path.
    ''' </summary>
    Public Function getTableTemplate(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String
        Dim row_count_string As String = ""

        Dim resultDS As DataSet = New DataSet()

        interface_name = "getTableTemplate"

        Try
            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            ' table_name is required, and its absence ends in the error ack.
            Dim table_name As String = get_xml_node("param").Attributes("table_name").Value

            resultDS = _clsProcess.getTableTemplate(my_connect_token, table_name)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")

        End Try

        ' Reached on both paths, because neither branch of the Try returns early.
        Return incoming_xml_document

    End Function

    ''' <summary>
    ''' Test setup lookup. Optional data becomes a transformed definition DataSet that is passed to
    ''' the process together with the parameter table, and result_DS, created up front, holds the
    ''' results. The data element must exist, since it is both read and removed unconditionally.
    ''' </summary>
    Public Function getTestSetupByTestType(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Dim xml_def_DS As DataSet = New DataSet
        Dim result_DS As DataSet = New DataSet

        Try
            interface_name = "getTestSetupByTestType"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml

            ' Loop through the attributes within the incoming XML message

            Dim data_param As XmlNode = get_xml_node("param")

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim sParams(attrib_count, 2)


            'get the where clause parameters
            sParams = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            ' An empty data element leaves xml_def_DS empty and skips the transform.
            If strData.Length > 0 Then
                Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
                xml_def_DS.ReadXml(dataset_reader)

                ' get the transform dataset and call transform method
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                xml_def_DS = General.transformUsingDataDefinition(xml_def_DS, transform_dataset)
            End If

            ' The definition set comes before the result set in the arguments; the returned text
            ' is the row count.
            row_count_string = _clsProcess.getTestSetupByTestType(my_connect_token, sParams, qryDomDoc, xml_def_DS, result_DS)

            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
                incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, result_DS, Nothing, "")

            Return incoming_xml_document


        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")

            Return incoming_xml_document

        End Try


    End Function

    ''' <summary>
    ''' Inserts data-sync reference rows. The whereClause attribute, the data element and the schema
    ''' element are all required here. The schema is loaded first and both elements are removed;
    ''' then the data is read from the captured string and transformed before insertDataSyncRef.
    ''' </summary>
    Public Function insertDataSyncRefTable(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim connect_token As String
        Dim whereClause As String = ""

        Try

            interface_name = incoming_xml_document.GetElementsByTagName("param").Item("0").Attributes("interface").Value


            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            ' Required; a missing attribute ends in the logged error ack.
            whereClause = get_xml_node("param").Attributes("whereClause").Value
            Dim strData As String = get_xml_node("data").InnerXml

            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
            Dim values_dataset As DataSet = New DataSet()

            Dim schema_str As String
            Dim schema_reader As XmlTextReader

            'There is schema node in the reqeust message convert not to xml string=> String
            schema_str = get_xml_node("schema").InnerXml

            ' A missing or invalid schema is not tolerated here, unlike the create methods, and
            ' ends in the error ack.
            schema_reader = New XmlTextReader(schema_str, XmlNodeType.Document, Nothing)

            values_dataset.ReadXmlSchema(schema_reader)
            ' Removing the element now does not affect the reader, which was built from the
            ' captured string.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("schema").Item(0))


            ' Read after the schema, so the schema's tables and types govern the load.
            values_dataset.ReadXml(dataset_reader)
            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)

            values_dataset = General.transformUsingDataDefinition(values_dataset, transform_dataset)

            ' whereClause is passed as text, together with the transformed rows.
            _clsProcess.insertDataSyncRef(connect_token, values_dataset, whereClause)

            Dim keys_dataset As DataSet = Nothing

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, keys_dataset, Nothing, "")


        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")

        End Try

        ' Returned after the Try, so both outcomes give back the document.
        Return incoming_xml_document

    End Function

    ''' <summary>
    ''' Takes a message list as data, transforms it and gets the message DataSet from the process
    ''' along with the query document. The data element is removed before the list is read, which
    ''' works because the reader was built from the string.
    ''' </summary>
    Public Function getMessageDatasetByMsgList(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""

        Dim interface_name As String = "getMessageDatasetByMsgList"

        Try

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml

            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)

            Dim values_dataset As DataSet = New DataSet()

            ' Removed before ReadXml, which still works because the reader holds its own copy of
            ' the text.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            values_dataset.ReadXml(dataset_reader)
            ' get the transform dataset and call transform method
            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            values_dataset = General.transformUsingDataDefinition(values_dataset, transform_dataset)

            ' The returned set becomes the ack's results.
            Dim resultDS As DataSet = _clsProcess.getMessageDatasetByMsgList(my_connect_token, values_dataset, _qryDoc)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")

        End Try

        Return incoming_xml_document

    End Function

    ''' <summary>
    ''' Same flow as getMessageDatasetByMsgList, delegating to getScheduleMessageDatasetByMsgList.
    ''' </summary>
    Public Function getScheduleMessageDatasetByMsgList(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""

        Dim interface_name As String = "getScheduleMessageDatasetByMsgList"

        Try

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim strData As String = get_xml_node("data").InnerXml

            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)

            Dim values_dataset As DataSet = New DataSet()

            ' Removed before ReadXml, which still works because the reader holds its own copy of
            ' the text.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            values_dataset.ReadXml(dataset_reader)
            ' get the transform dataset and call transform method
            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
            values_dataset = General.transformUsingDataDefinition(values_dataset, transform_dataset)

            ' The returned set becomes the ack's results.
            Dim resultDS As DataSet = _clsProcess.getScheduleMessageDatasetByMsgList(my_connect_token, values_dataset, _qryDoc)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")

        End Try

        Return incoming_xml_document

    End Function

    ''' <summary>
    ''' Passes the table_list attribute text unchanged to clearTables. The ack is status only, and
    ''' failures are logged and acked.
    ''' </summary>
    Public Function clearAgentAssignmentTables(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""


        Try
            interface_name = "clearAgentAssignmentTables"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            ' Required; a missing attribute ends in the error ack.
            Dim table_list As String = get_xml_node("param").Attributes("table_list").Value
            _clsProcess.clearTables(my_connect_token, table_list)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception
            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try
    End Function


    ''' <summary>
    ''' Returns the last update time of the table named by the tableName attribute as a DataSet.
    ''' local_int_name is used both for the element lookup and for the ack.
    ''' </summary>
    Public Function getTableLastGMTUpdateTime(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim resultDS As DataSet
        Dim local_int_name As String = "getTableLastGMTUpdateTime"
        Try
            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(local_int_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            ' Despite the variable's name, this holds the table name.
            Dim my_param_string As String = get_xml_node("param").Attributes("tableName").Value
            'send the connect token and the XML object to PDS which then creates an
            'xml string to return to you
            resultDS = _clsProcess.getTableLastGMTUpdateTime(my_connect_token, my_param_string)

            ConvertInterfaceAckXML(local_int_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception
            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(local_int_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Runs a per-asset catch-up with the asset identity, the two version numbers and optional
    ''' transfer data. Failures are logged and rethrown instead of acked, so the caller must handle
    ''' them.
    ''' </summary>
    Public Function runAssetByAssetCatchUp(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim get_xml_node As XmlNode
        Dim connect_token As String, asset_org_site As String, asset_uuid As String
        Dim transferDS As DataSet = New DataSet()
        Dim strData As String ' for transform data
        Dim version_number_import As Integer
        Dim version_number_intended As Integer
        Dim retVal As Boolean

        Try
            interface_name = "runAssetByAssetCatchUp"

            get_xml_node = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)
            connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            asset_org_site = get_xml_node("param").Attributes("asset_org_site").Value
            asset_uuid = get_xml_node("param").Attributes("asset_UUID").Value
            ' importVersion and intendedVersion are converted to Integer implicitly, so a
            ' non-numeric value raises InvalidCastException.
            version_number_import = get_xml_node("param").Attributes("importVersion").Value
            version_number_intended = get_xml_node("param").Attributes("intendedVersion").Value
            strData = get_xml_node("data").InnerXml

            ' Empty data leaves transferDS empty, but the data element must exist, since it is
            ' both read and removed.
            If strData.Length > 0 Then
                Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)
                transferDS.ReadXml(dataset_reader)
            End If

            ' The transfer data is passed untransformed, unlike most other methods here.
            retVal = _clsProcess.runAssetByAssetCatchUp(connect_token, asset_org_site, asset_uuid, transferDS, version_number_import, version_number_intended)
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild( _
                incoming_xml_document.GetElementsByTagName("data").Item(0))

            ' The ack carries the status only, with an empty row count.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            ' The error is logged and rethrown without an ack, so the document is left as a
            ' request.
            _log.logException(ex, Nothing)
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Catch-up import for one asset. The Boolean result is reported as the row count, and errors
    ''' are logged and rethrown.
    ''' </summary>
    Public Function runImportAssetCatchUp(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = "runImportAssetCatchUp"

            Dim retVal As Boolean

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_asset_org_site As String = get_xml_node("param").Attributes("asset_org_site").Value
            Dim my_asset_uuid As String = get_xml_node("param").Attributes("asset_UUID").Value
            retVal = _clsProcess.runImportAssetCatchUp(my_connect_token, my_asset_org_site, my_asset_uuid)
            ' CStr of a Boolean gives True or False, so row_count holds that word.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, CStr(retVal), Nothing, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            Throw ex

        End Try

    End Function


    ''' <summary>
    ''' Sets an asset's MTap ID. All eight param attributes are required, create_message goes
    ''' through CBool, and the process's Boolean result is reported as row_count. An error ack
    ''' reports False, the initial value.
    ''' </summary>
    Public Function setAssetMTapID(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = "setAssetMTapID"

        Dim get_xml_node As XmlNode
        Dim xConnectToken As String, asset_org_site As String, asset_uuid As String, mtap_id As String, mtap_last_updated As String
        Dim create_msg_req As Boolean, org_agent_site As String, org_agent_uuid As String
        Dim rowsAffected As Boolean = False
        Dim xElement As XmlElement

        Try

            get_xml_node = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            xElement = get_xml_node("param")
            xConnectToken = xElement.Attributes("sConnectToken").Value
            asset_org_site = xElement.Attributes("asset_org_site").Value
            asset_uuid = xElement.Attributes("asset_UUID").Value
            mtap_last_updated = xElement.Attributes("mtap_last_updated").Value
            mtap_id = xElement.Attributes("mtap_id").Value
            ' CBool accepts True or False text, or a number with non-zero meaning True; any other
            ' text raises and ends in the error ack.
            create_msg_req = CBool(xElement.Attributes("create_message").Value)
            org_agent_site = xElement.Attributes("org_agent_site").Value
            org_agent_uuid = xElement.Attributes("org_agent_uuid").Value
            xElement = Nothing

            ' The query document is passed last.
            rowsAffected = _clsProcess.setAssetMTapID(xConnectToken, asset_org_site, asset_uuid, mtap_id, mtap_last_updated, _
                                                      create_msg_req, org_agent_site, org_agent_uuid, _qryDoc)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, CStr(rowsAffected), Nothing, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            ' rowsAffected keeps False unless the process call had already returned.
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, CStr(rowsAffected), Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Resets an asset's MTap ID, using the same attributes as setAssetMTapID minus
    ''' mtap_last_updated. Element lookup is case-sensitive, so the request element must be spelled
    ''' ReSetAssetMTapID_req, and the ack uses that spelling too.
    ''' </summary>
    Public Function ResetAssetMTapID(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim meth_name As String = "ReSetAssetMTapID"

        Dim get_xml_node As XmlNode
        Dim xConnectToken As String, asset_org_site As String, asset_uuid As String, mtap_id As String
        Dim create_msg_req As Boolean, org_agent_site As String, org_agent_uuid As String
        Dim rowsAffected As Boolean = False
        Dim xElement As XmlElement

        Try
            get_xml_node = incoming_xml_document.GetElementsByTagName(meth_name & "_req").Item(0)
            xElement = get_xml_node("param")
            xConnectToken = xElement.Attributes("sConnectToken").Value
            asset_org_site = xElement.Attributes("asset_org_site").Value
            asset_uuid = xElement.Attributes("asset_UUID").Value
            mtap_id = xElement.Attributes("mtap_id").Value
            create_msg_req = CBool(xElement.Attributes("create_message").Value)
            org_agent_site = xElement.Attributes("org_agent_site").Value
            org_agent_uuid = xElement.Attributes("org_agent_uuid").Value
            xElement = Nothing

            ' The argument order differs from setAssetMTapID: token and query document first, then
            ' the message flag and agent, then the asset and the ID.
            rowsAffected = _clsProcess.ReSetAssetMTapID(xConnectToken, _qryDoc, create_msg_req, org_agent_site, org_agent_uuid, asset_org_site, asset_uuid, mtap_id)

            ConvertInterfaceAckXML(meth_name, incoming_xml_document, CStr(rowsAffected), Nothing, Nothing, "")

            Return incoming_xml_document


        Catch ex As Exception

            ConvertInterfaceAckXML(meth_name, incoming_xml_document, CStr(rowsAffected), Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Updates a standard test temperature for one asset, test type and measurement location within
    ''' a GMT event range. Eight attributes and the token are required and are passed along with the
    ''' query document; the result is reported as True or False.
    ''' </summary>
    Public Function setSTDTestTemperature(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = "setSTDTestTemperature"

        Dim get_xml_node As XmlNode
        Dim xConnectToken As String, asset_org_site As String, asset_uuid As String
        Dim test_type_id As String, belmemex_mloc_id As String, new_value As String
        Dim min_gmt_event As String, max_gmt_event As String
        Dim rowsAffected As Boolean = False
        Dim xElement As XmlElement

        Try

            get_xml_node = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            xElement = get_xml_node("param")
            xConnectToken = xElement.Attributes("sConnectToken").Value
            new_value = xElement.Attributes("new_value").Value
            asset_org_site = xElement.Attributes("asset_org_site").Value
            asset_uuid = xElement.Attributes("asset_UUID").Value
            test_type_id = xElement.Attributes("test_type_id").Value
            belmemex_mloc_id = xElement.Attributes("belmemex_mloc_id").Value
            min_gmt_event = xElement.Attributes("min_gmt_event").Value
            max_gmt_event = xElement.Attributes("max_gmt_event").Value
            xElement = Nothing

            ' All values are passed as the text received, with no conversion here.
            rowsAffected = _clsProcess.setSTDTestTemperature(xConnectToken, new_value, asset_org_site, asset_uuid, _
                                                             test_type_id, belmemex_mloc_id, min_gmt_event, max_gmt_event, _qryDoc)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, CStr(rowsAffected), Nothing, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, CStr(rowsAffected), Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Turns the request document into its acknowledgement, in place. It renames the request
    ''' element by text replacement over the whole document and then appends a status element. When
    ''' a DataSet is given, it also appends that set's schema, its data and the interface's data
    ''' definition. success is 1 without an exception and 0 with one.
    ''' </summary>
    Private Sub ConvertInterfaceAckXML(ByVal interface_name As String, ByRef reference_xml_document As XmlDocument,
                                       ByVal row_count As String, Optional ByVal result_dataset As DataSet = Nothing,
                                       Optional ByVal incoming_exception As Exception = Nothing, Optional tracking_string As String = "")

        ' modify the incoming document to the ack. message
        ' now append the ack tag, add the status tag and the data tag
        ' to the result message
        Dim schemaDOC As XmlDocument

        ' first do the replace of req.  with ack. call on the entire xml_string
        reference_xml_document.InnerXml = Replace(reference_xml_document.InnerXml, interface_name & "_req>", interface_name & "_ack>")

        ' Setting InnerXml above reparses the whole document, so any XmlNode a caller took earlier
        ' belongs to the old tree. Callers that add attributes must do so first or look nodes up
        ' again afterwards. The match is on name_req>, which covers the closing tag and an opening
        ' tag without attributes.
        Dim param_Names(3) As String
        param_Names(0) = "success"
        param_Names(1) = "message_code"
        param_Names(2) = "message_text"
        param_Names(3) = "row_count"


        ' Five slots for four names; index 4 stays Nothing, and the two arrays go to buildNode
        ' together.
        Dim param_Values(4) As String

        ' The exception decides success and the message fields; the row count is set the same way
        ' on both paths.
        If incoming_exception IsNot Nothing Then
            param_Values(0) = "0"
            ' message_code is the name of the method that threw, taken from TargetSite.
            param_Values(1) = incoming_exception.TargetSite.Name
            ' For example, Source PDS : getModelAA, method Fill and message Timeout give: An error
            ' of "PDS : getModelAA" was thrown by the "Fill" method.  The description was:
            ' Timeout.
            param_Values(2) = "An error of """ & _
                incoming_exception.Source & """ was thrown by the """ & _
                incoming_exception.TargetSite.Name & """ method.  The description was: " & _
                incoming_exception.Message

            ' The tracking text is appended directly after the description, without a separator
            ' other than the newline it starts with.
            If tracking_string <> "" Then
                param_Values(2) &= tracking_string
            End If

        Else
            param_Values(0) = "1"
            param_Values(1) = ""
            param_Values(2) = ""

        End If

        ' Set on both paths, so a failure still reports whatever row count the caller had reached.
        param_Values(3) = row_count

        ' The status element is added under the renamed element, so the rename above must come
        ' first.
        General.buildNode(reference_xml_document, interface_name & "_ack", "status", param_Names, param_Values)

        ' Without a DataSet the ack ends with the status element.
        If result_dataset IsNot Nothing Then


            schemaDOC = New XmlDocument

            ' GetXmlSchema returns the schema as text; loading it lets the xs:schema element be
            ' picked out by its prefixed name.
            schemaDOC.LoadXml(result_dataset.GetXmlSchema())

            ' Only the first xs:schema element is used.
            General.buildNode(reference_xml_document, interface_name & "_ack", "schema", schemaDOC.GetElementsByTagName("xs:schema").Item(0).OuterXml)

            ' GetXml serializes every table and row in the set.
            General.buildNode(reference_xml_document, interface_name & "_ack", "data", result_dataset.GetXml())

            ' Any failure building the data definition is swallowed, so a missing or malformed
            ' DataDefinitions.XML never turns a good result into an error.
            Try
                General.buildNode(reference_xml_document, interface_name & "_ack", "data_def", getDataDefinitionString(interface_name))
            Catch ex As Exception

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Finds the data definition item whose get, template, edit, create or remove interface
    ''' attribute equals interface_name. It then reads every child of the data_definition with that
    ''' item_name into one DataSet. It returns Nothing when no item matches, and an empty DataSet
    ''' when the file is missing.
    ''' </summary>
    Private Function getDataDefinition(ByVal interface_name As String) As DataSet

        Dim def_file_name As String = Path.Combine(_pdsLocation, "Req", "DataDefinitions.XML")

        Dim return_DS As DataSet = New DataSet

        If File.Exists(def_file_name) Then

            Dim defXML As XmlDocument = New XmlDocument

            defXML.Load(def_file_name)

            Dim def_node_list As XmlNodeList = defXML.GetElementsByTagName("data_definition_item")

            Dim attr_val As String = ""

            Dim node As XmlNode

            For Each node In def_node_list

                ' Or evaluates all five comparisons, so every item needs all five attributes. The
                ' loop does not stop at a match, so the last matching item wins.
                If node.Attributes("get_interface").Value = interface_name Or _
                        node.Attributes("get_template_interface").Value = interface_name Or _
                        node.Attributes("edit_interface").Value = interface_name Or _
                        node.Attributes("create_interface").Value = interface_name Or _
                        node.Attributes("remove_interface").Value = interface_name Then

                    attr_val = node.InnerText

                End If

            Next

            ' No item named this interface.
            If attr_val = "" Then

                'passin interface_name does not exit 

                Return Nothing

            End If

            def_node_list = defXML.GetElementsByTagName("data_definition")

            For Each node In def_node_list

                ' item_name is compared exactly here, whereas getDataDefinitionString ignores
                ' case.
                If node.Attributes("item_name").Value = attr_val Then
                    'we found the data definition so add the schema 
                    For Each child As XmlNode In node.ChildNodes
                        ' Each child is parsed as its own document and merged into return_DS.
                        Dim dataset_reader As XmlTextReader = New XmlTextReader(child.OuterXml, XmlNodeType.Document, Nothing)
                        return_DS.ReadXml(dataset_reader)
                    Next
                End If

            Next

        End If
        ' An empty DataSet when the file is absent.
        Return return_DS
    End Function

    ''' <summary>
    ''' Text form of the data definition, used in the ack's data_def element. An item matches when
    ''' any of its attributes equals interface_name. The first data_definition whose item_name
    ''' matches, ignoring case, is read whole and serialized with GetXml. A missing file or no match
    ''' gives an empty string.
    ''' </summary>
    Private Function getDataDefinitionString(ByVal interface_name As String) As String

        Dim def_file_name As String = Path.Combine(_pdsLocation, "Req", "DataDefinitions.XML")

        Dim return_string As String = ""

        If File.Exists(def_file_name) Then
            Dim attr_val As String = Nothing
            Dim defXML As XmlDocument = New XmlDocument

            defXML.Load(def_file_name)

            ' Every item is checked, so when several items name the interface, the last one wins.
            For Each node As XmlNode In defXML.GetElementsByTagName("data_definition_item")
                For Each att As XmlAttribute In node.Attributes
                    If att.Value = interface_name Then
                        attr_val = node.InnerText
                        ' Leaves only the attribute loop; the item loop keeps going.
                        Exit For
                    End If
                Next
            Next

            If attr_val IsNot Nothing Then
                Dim tmpDS As DataSet = New DataSet
                Dim return_DS As DataSet = New DataSet

                For Each node As XmlNode In defXML.GetElementsByTagName("data_definition")
                    ' Case-insensitive, so Asset and asset name the same definition.
                    If node.Attributes("item_name").Value.ToLower = attr_val.ToLower Then
                        'we found the data definition so add the schema 
                        Dim dataset_reader As XmlTextReader = New XmlTextReader(node.OuterXml, XmlNodeType.Document, Nothing)
                        ' The whole data_definition element is parsed as one document.
                        tmpDS.ReadXml(dataset_reader)
                        Exit For
                    End If
                Next

                ' The XML of whatever was read; if no definition carried the item name, tmpDS is
                ' empty.
                return_string = tmpDS.GetXml
            End If
        End If

        Return return_string

    End Function

    ''' <summary>
    ''' Writes the first table of the transformed data DataSet to the table named by tableName. Only
    ''' Tables(0) is passed, so any further tables in the data do not reach this call. The ack is
    ''' status only, and errors are logged and acked.
    ''' </summary>
    Public Function updateSpaAlarmRegOrPeak(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim method_name As String = "updateSpaAlarmRegOrPeak"
        Dim tableName As String = ""

        Dim get_xml_node As XmlNode
        Dim connect_token As String, strData As String

        Dim resultDS As DataSet = New DataSet()

        Try

            get_xml_node = incoming_xml_document.GetElementsByTagName(method_name & "_req").Item(0)

            connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            tableName = get_xml_node("param").Attributes("tableName").Value
            strData = get_xml_node("data").InnerXml
            'send the connect token and the X;ml object to PDS which then updates the
            ' DB from the passed dataset. 
            Dim dataset_reader As XmlTextReader = New XmlTextReader(strData, XmlNodeType.Document, Nothing)

            resultDS.ReadXml(dataset_reader)

            Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(method_name, _transformDefLocation)
            resultDS = General.transformUsingDataDefinition(resultDS, transform_dataset)

            ' Raises, and so acks an error, if the data produced no table at all.
            _clsProcess.updateSpaAlarmRegOrPeak(connect_token, tableName, resultDS.Tables(0))

            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, ex, "")

        End Try

        Return incoming_xml_document

    End Function

    ''' <summary>
    ''' Validates a session token through clsPDSProcess and returns the agent's identity and
    ''' payloads as new attributes on the param element. enable_token_timeout is numeric text: 1
    ''' turns timeout checking on, and any other number leaves it off.
    ''' </summary>
    Public Function validateUserRequest(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim method_name As String = "validateUserRequest"
        Dim connect_token As String, session_id As String, token As String, token_interval As String
        Dim enable_token_timeout As Boolean = False

        Dim get_xml_node As XmlNode

        Dim new_token As String = ""

        Dim agent_uuid As String = ""

        Dim agent_name As String = ""
        Dim payload As String = ""
        Dim db_payload As String = ""

        Try

            get_xml_node = incoming_xml_document.GetElementsByTagName(method_name & "_req").Item(0)
            connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            session_id = get_xml_node("param").Attributes("session_id").Value
            token = get_xml_node("param").Attributes("token").Value
            token_interval = get_xml_node("param").Attributes("token_interval").Value

            ' For example, 1 or 1.0 gives True and 0 gives False; non-numeric text raises and
            ' produces an error ack.
            If CType(get_xml_node("param").Attributes("enable_token_timeout").Value, Double) = 1 Then

                enable_token_timeout = True

            End If

            'send the connect token and the X;ml object to PDS which then updates the
            ' DB from the passed dataset. 

            row_count_string = _clsProcess.validateUserRequest(connect_token, session_id, token, enable_token_timeout, _
                                                               token_interval, new_token, agent_uuid, agent_name, payload, db_payload)

            ' The attributes are appended before the ack is built, so they are part of the text
            ' that ConvertInterfaceAckXML reparses, and they survive into the ack's param element.
            Dim attrib As XmlAttribute = incoming_xml_document.CreateAttribute("agent_uuid")
            attrib.Value = agent_uuid

            get_xml_node("param").Attributes.Append(attrib)

            attrib = incoming_xml_document.CreateAttribute("agent_name")
            attrib.Value = agent_name

            get_xml_node("param").Attributes.Append(attrib)

            attrib = incoming_xml_document.CreateAttribute("payload")
            attrib.Value = payload

            get_xml_node("param").Attributes.Append(attrib)

            attrib = incoming_xml_document.CreateAttribute("db_payload")
            attrib.Value = db_payload

            get_xml_node("param").Attributes.Append(attrib)



            ' Status only; row_count is the text the process returned.
            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, ex, "")

        End Try

        Return incoming_xml_document

    End Function

    ''' <summary>
    ''' Refreshes an agent's token, renewing it when renew_token is true, and reports the token as a
    ''' new_token attribute on the ack's status element.
    ''' </summary>
    Public Function updateAgentInfoToken(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim method_name As String = "updateAgentInfoToken"
        Dim connect_token As String, session_id As String, token As String, token_interval As String
        Dim renew_token As Boolean

        Dim get_xml_node As XmlNode

        Dim new_token As String = ""

        Try

            get_xml_node = incoming_xml_document.GetElementsByTagName(method_name & "_req").Item(0)
            connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            session_id = get_xml_node("param").Attributes("session_id").Value
            token = get_xml_node("param").Attributes("token").Value
            ' The interval comes from tokenTimeoutInterval here, not from token_interval as in
            ' validateUserRequest.
            token_interval = get_xml_node("param").Attributes("tokenTimeoutInterval").Value
            ' CBool, so True, False or a number are accepted, and other text ends in the error
            ' ack.
            renew_token = CBool(get_xml_node("param").Attributes("renew_token").Value)
            'send the connect token and the X;ml object to PDS which then updates the
            ' DB from the passed dataset. 

            row_count_string = _clsProcess.updateAgentInfoToken(connect_token, session_id, token, new_token, token_interval, renew_token)

            ' The ack must be built first, because the status element exists only afterwards and
            ' nodes taken earlier belong to the pre-reparse tree.
            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            ' The first status element in the document is taken to be the one just added.
            Dim xnodelist As XmlNodeList = incoming_xml_document.GetElementsByTagName("status")
            Dim attrib As XmlAttribute = incoming_xml_document.CreateAttribute("new_token")
            attrib.Value = new_token

            ' Added after the ack, so the token sits on the status element rather than on param.
            xnodelist.Item(0).Attributes.Append(attrib)

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, ex, "")

        End Try

        Return incoming_xml_document

    End Function

    ''' <summary>
    ''' Marks non-customer sites inactive using only the connect token. The ack is status only, and
    ''' errors are logged and rethrown.
    ''' </summary>
    Public Function updateNonCustomerSiteToInactive(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""

        Try
            interface_name = "updateNonCustomerSiteToInactive"

            Dim retVal As Boolean

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value


            ' The Boolean result is not reflected in the ack.
            retVal = _clsProcess.updateNonCustomerSiteToInactive(my_connect_token)
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            _log.logException(ex, Nothing)
            Throw ex

        End Try

    End Function


    ''' <summary>
    ''' Search flow in which the process returns the result DataSet and receives row_count_string,
    ''' with the ack built as in the other search methods. The document is taken ByRef but never
    ''' reassigned.
    ''' </summary>
    Public Function getAssetsListByWatchList(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getAssetsListByWatchList"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            Dim search_dataset As New DataSet() ' no parameters is best, but this is an option

            If my_param_string.Length > 0 Then
                Dim transform_reader As XmlTextReader = New XmlTextReader(my_param_string, XmlNodeType.Document, Nothing)
                search_dataset.ReadXml(transform_reader) ' assign transformed dataset to search_dataset

                'Need to transform values using the data definition
                Dim transform_dataset As DataSet = General.getTransformDefinitionDataset(interface_name, _transformDefLocation)
                search_dataset = General.transformUsingDataDefinition(search_dataset, transform_dataset)

            End If

            ' always a DS for this interface
            resultDS = New DataSet()

            ' Replaces the DataSet created just above with the one the process returns.
            resultDS = _clsProcess.getAssetsListByWatchList(my_connect_token, my_parameters, qryDomDoc, _
                                                            row_count_string, search_dataset)

            ' The data element is removed, so the ack holds param, status and results.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception


            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Changes an asset's health level. Every attribute is required, and health_level_id and
    ''' updateAssetHealthTable are converted to Integer implicitly, so they must be numeric. Errors
    ''' are acked without logging.
    ''' </summary>
    Public Function editAssetHealthLevel(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim interface_name As String = "editAssetHealthLevel"

        Try
            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value
            Dim asset_org_site As String = get_xml_node("param").Attributes("asset_org_site").Value
            Dim asset_uuid As String = get_xml_node("param").Attributes("asset_UUID").Value
            ' Implicit conversion; for example 2 becomes 2, while text such as high raises and
            ' ends in the error ack.
            Dim health_level_id As Integer = get_xml_node("param").Attributes("health_level_id").Value
            Dim agent_site As String = get_xml_node("param").Attributes("agent_site").Value
            Dim agent_uuid As String = get_xml_node("param").Attributes("agent_uuid").Value
            Dim site_code As String = get_xml_node("param").Attributes("siteCode").Value
            Dim update_asset_health_table As Integer = get_xml_node("param").Attributes("updateAssetHealthTable").Value

            ' The query document is passed last; nothing is returned.
            _clsProcess.editAssetHealthLevel(my_connect_token, asset_org_site, asset_uuid, health_level_id, agent_site, _
                            agent_uuid, site_code, update_asset_health_table, qryDomDoc)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Parameter-only list query that still requires a data element, since it is read and removed.
    ''' The process returns the DataSet and receives row_count_string.
    ''' </summary>
    Public Function getTestLocationItemsList(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""
        Dim row_count_string As String = ""
        Dim resultDS As DataSet

        Try
            interface_name = "getTestLocationItemsList"

            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            Dim my_connect_token As String = get_xml_node("param").Attributes("sConnectToken").Value

            Dim my_param_string As String = get_xml_node("data").InnerXml

            Dim data_param As XmlNode = get_xml_node("param")

            ' Loop through the attributes within the incoming XML message

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim my_parameters(attrib_count, 2)

            ' Read the query params 
            my_parameters = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            ' always a DS for this interface
            resultDS = New DataSet()
            ' Only the parameter table, the query document and row_count_string are passed; the
            ' data element's content is not.
            resultDS = _clsProcess.getTestLocationItemsList(my_connect_token, my_parameters, qryDomDoc, _
                                                            row_count_string)
            ' Removes the data element unconditionally, which is why it must be present.
            incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0).RemoveChild(incoming_xml_document.GetElementsByTagName("data").Item(0))
            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, resultDS, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception


            ConvertInterfaceAckXML(interface_name, incoming_xml_document, row_count_string, Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Recomputes an asset's test locations from asset_UUID. The process's numeric result is
    ''' reduced to True when non-zero, so row_count reads True or False.
    ''' </summary>
    Public Function updateAssetTestLocations(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = "updateAssetTestLocations"

        Dim get_xml_node As XmlNode
        Dim xConnectToken As String, asset_uuid As String
        Dim rowsAffected As Boolean = False
        Dim xElement As XmlElement

        Try

            get_xml_node = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            xElement = get_xml_node("param")
            xConnectToken = xElement.Attributes("sConnectToken").Value
            asset_uuid = xElement.Attributes("asset_UUID").Value

            xElement = Nothing

            ' For example, a result of 3 gives True and 0 gives False.
            rowsAffected = (_clsProcess.updateAssetTestLocations(xConnectToken, _qryDoc, asset_uuid) <> 0)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, CStr(rowsAffected), Nothing, Nothing, "")

            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, CStr(rowsAffected), Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    ''' <summary>
    ''' Same as removeMsgByAsset but calling removeMsgByChannel: name from the request element,
    ''' parameters from the param attributes, status-only ack with an empty row count.
    ''' </summary>
    Public Function removeMsgByChannel(ByRef incoming_xml_document As XmlDocument) As XmlDocument

        Dim interface_name As String = ""

        Dim connect_token As String

        Try

            ' Same name derivation as getObject.
            interface_name = incoming_xml_document.GetElementsByTagName("belmemex_interface").Item(0).FirstChild.Name

            interface_name = interface_name.Replace("_req", "")


            Dim get_xml_node As XmlNode = incoming_xml_document.GetElementsByTagName(interface_name & "_req").Item(0)

            connect_token = get_xml_node("param").Attributes("sConnectToken").Value

            ' Loop through the attributes within the incoming XML message

            Dim data_param As XmlNode = get_xml_node("param")

            Dim attrib_count As Integer = (data_param.Attributes.Count - 2)
            Dim sParams(attrib_count, 2)

            ' get the where clause parameters
            sParams = set_sParams(attrib_count, get_xml_node, interface_name, qryDomDoc, _log)

            ' send the connect token and the XML object to PDS which then updates the DB and returns the recordset
            _clsProcess.removeMsgByChannel(connect_token, sParams, qryDomDoc)

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, "", Nothing, Nothing, "")
            Return incoming_xml_document

        Catch ex As Exception

            ConvertInterfaceAckXML(interface_name, incoming_xml_document, "", Nothing, ex, "")
            Return incoming_xml_document

        End Try

    End Function

    'Begin CCOM
    Public Function validateCCOMRequest(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        ' Same flow as validateUserRequest, for the CCOM interface: the token is validated through
        ' validateCCOMRequest, and the agent's identity and payloads are appended to param before
        ' the ack.
        Dim row_count_string As String = ""
        Dim method_name As String = "validateCCOMRequest"
        Dim connect_token As String, session_id As String, token As String, token_interval As String
        Dim enable_token_timeout As Boolean = False

        Dim get_xml_node As XmlNode

        Dim new_token As String = ""

        Dim agent_uuid As String = ""

        Dim agent_name As String = ""
        Dim payload As String = ""
        Dim db_payload As String = ""

        Try

            get_xml_node = incoming_xml_document.GetElementsByTagName(method_name & "_req").Item(0)
            connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            session_id = get_xml_node("param").Attributes("session_id").Value
            token = get_xml_node("param").Attributes("token").Value
            token_interval = get_xml_node("param").Attributes("token_interval").Value

            ' For example, 1 or 1.0 gives True and 0 gives False; non-numeric text raises and
            ' produces an error ack.
            If CType(get_xml_node("param").Attributes("enable_token_timeout").Value, Double) = 1 Then

                enable_token_timeout = True

            End If

            'send the connect token and the X;ml object to PDS which then updates the
            ' DB from the passed dataset. 

            row_count_string = _clsProcess.validateCCOMRequest(connect_token, session_id, token, enable_token_timeout, _
                                                               token_interval, new_token, agent_uuid, agent_name, payload, db_payload)

            ' Appended before the ack, so the attributes survive the reparse in
            ' ConvertInterfaceAckXML.
            Dim attrib As XmlAttribute = incoming_xml_document.CreateAttribute("agent_uuid")
            attrib.Value = agent_uuid

            get_xml_node("param").Attributes.Append(attrib)

            attrib = incoming_xml_document.CreateAttribute("agent_name")
            attrib.Value = agent_name

            get_xml_node("param").Attributes.Append(attrib)

            attrib = incoming_xml_document.CreateAttribute("payload")
            attrib.Value = payload

            get_xml_node("param").Attributes.Append(attrib)

            attrib = incoming_xml_document.CreateAttribute("db_payload")
            attrib.Value = db_payload

            get_xml_node("param").Attributes.Append(attrib)

            ' Status only; row_count is the text the process returned.
            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, ex, "")

        End Try

        Return incoming_xml_document

    End Function
    ''' <summary>
    ''' CCOM counterpart of updateAgentInfoToken: the ack is built first, then new_token is added to
    ''' the first status element.
    ''' </summary>
    Public Function updateCCOMInfoToken(ByVal incoming_xml_document As XmlDocument) As XmlDocument

        Dim row_count_string As String = ""
        Dim method_name As String = "updateCCOMInfoToken"
        Dim connect_token As String, session_id As String, token As String, token_interval As String
        Dim renew_token As Boolean

        Dim get_xml_node As XmlNode

        Dim new_token As String = ""

        Try

            get_xml_node = incoming_xml_document.GetElementsByTagName(method_name & "_req").Item(0)
            connect_token = get_xml_node("param").Attributes("sConnectToken").Value
            session_id = get_xml_node("param").Attributes("session_id").Value

            token = get_xml_node("param").Attributes("token").Value
            ' Read from tokenTimeoutInterval, as in updateAgentInfoToken.
            token_interval = get_xml_node("param").Attributes("tokenTimeoutInterval").Value
            renew_token = CBool(get_xml_node("param").Attributes("renew_token").Value)

            'send the connect token and the X;ml object to PDS which then updates the
            ' DB from the passed dataset. 

            row_count_string = _clsProcess.updateCCOMInfoToken(connect_token, session_id, token, new_token, token_interval, renew_token)

            ' Must precede the status lookup below, because the status element is created here.
            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, Nothing, "")

            'IF we fetch a new token the cause the old one has expired we need to be able 
            'to pass the new token to the client

            Dim xnodelist As XmlNodeList = incoming_xml_document.GetElementsByTagName("status")
            ' Created on the rebuilt document, so it can be appended to the new status element.
            Dim attrib As XmlAttribute = incoming_xml_document.CreateAttribute("new_token")
            attrib.Value = new_token

            xnodelist.Item(0).Attributes.Append(attrib)

        Catch ex As Exception

            _log.logException(ex, Nothing)
            ConvertInterfaceAckXML(method_name, incoming_xml_document, row_count_string, Nothing, ex, "")

        End Try

        Return incoming_xml_document

    End Function

    'End CCOM


    Public Function set_sParams(ByVal param_numbers As Integer, ByVal xml_root_node As XmlNode, ByVal interface_name As String, ByVal incoming_xml_document As XmlDocument, ByVal logger_reference As Logger) As String(,)

        ' Builds the parameter table from the request's param attributes: one row per attribute
        ' other than sConnectToken and connect_mode, in document order. Column 0 holds the name,
        ' column 1 the trimmed value and column 2 a datatype code. The table has param_numbers
        ' plus one rows; more kept attributes than that raise IndexOutOfRangeException, which is
        ' logged and rethrown, and unused rows stay Nothing.
        Dim sParams(param_numbers, 2) As String

        Try

            ' Loop through the attributes within the incoming XML message
            Dim countr As Integer = 0

            Dim xDataDefList As XmlNode

            ' GetMethodName reads the lookup file from disk on every call and returns an empty
            ' string on any error.
            Dim method_name As String = GetMethodName(interface_name)
            If method_name.Trim = "" Then

                xDataDefList = Nothing

            Else
                ' The XPath //name matches the first element with that name anywhere in the given
                ' document, which callers pass as the query document.
                xDataDefList = incoming_xml_document.SelectSingleNode("//" & method_name)

            End If


            For Each xData As XmlAttribute In xml_root_node.Item("param").Attributes

                Dim match_found As Boolean = False

                ' Ignore the connect token attribute
                If Not (xData.Name = "sConnectToken" Or xData.Name = "connect_mode") Then
                    ' The names set aside are matched in exact case, so an attribute spelled
                    ' SConnectToken becomes a parameter row.
                    sParams(countr, 0) = xData.Name
                    sParams(countr, 1) = Trim(xData.Value)

                    ' With no method node, the type is chosen by name alone.
                    If xDataDefList Is Nothing Then

                        Select Case xData.Name.ToLower

                            ' Names are compared in lower case, so Asset_UUID and asset_uuid both
                            ' get the string code.
                            Case "asset_org_site", "as_db_site", "segment_site", "sg_db_site", "child_sg_db_site", "last_upd_db_site", _
                                    "site_code", "agent_db_site", "agent_org_site", "org_agent_site", "uuid", "msg_uuid", "asset_uuid", "min_gmt", "max_gmt", "site_uuid"

                                sParams(countr, 2) = CStr(200) ' (200) = string  '50=datetime

                            Case Else

                                sParams(countr, 2) = CStr(3)


                        End Select

                    Else
                        ' The expected layout is the method node, then group nodes, then param
                        ' nodes with name and datatype attributes. The first param whose name
                        ' matches exactly supplies the type text as written.
                        For Each grp_node As XmlNode In xDataDefList.ChildNodes

                            For Each param_node As XmlNode In grp_node.ChildNodes

                                ' Each grandchild must carry a name attribute for this lookup to
                                ' work.
                                If param_node.Attributes("name").InnerText = xData.Name Then
                                    sParams(countr, 2) = param_node.Attributes("datatype").InnerText
                                    match_found = True
                                    Exit For

                                End If

                            Next

                            If match_found Then

                                Exit For

                            End If

                        Next

                        ' An unmatched name falls back to the same list used when no method node
                        ' exists.
                        If match_found = False Then

                            Select Case xData.Name.ToLower

                                Case "asset_org_site", "as_db_site", "segment_site", "sg_db_site", "child_sg_db_site", "last_upd_db_site", _
                                        "site_code", "agent_db_site", "agent_org_site", "org_agent_site", "uuid", "msg_uuid", "asset_uuid", "min_gmt", "max_gmt", "site_uuid"

                                    sParams(countr, 2) = CStr(200) ' (200) = string  '50=datetime

                                Case Else

                                    sParams(countr, 2) = CStr(3)

                            End Select

                        End If

                    End If


                    ' Advances only for attributes that are kept, so the ones set aside leave no
                    ' gap. For example, sConnectToken, asset_uuid set to A1 with surrounding
                    ' spaces, and limit set to 5, with no method node, give the rows asset_uuid,
                    ' A1, 200 and limit, 5, 3.
                    countr = countr + 1

                End If

            Next

        Catch ex As Exception

            ' The callers' own handlers turn the rethrown error into an error ack or rethrow it
            ' again.
            logger_reference.logException(ex, Nothing)
            Throw ex

        End Try
        ' Returned only when every kept attribute fitted.
        Return sParams

    End Function
    ''' <summary>
    ''' Looks up the method name configured for the interface in the list lookup file.
    ''' </summary>
    ''' <param name="interface_name">This parameter should equals the method name</param>
    ''' <returns>Returns the method name if the interface is listed, else returns an empty string.</returns>
    ''' <remarks></remarks>
    Public Function GetMethodName(ByVal interface_name As String) As String

        ' Loaded fresh on each call, with no caching between requests.
        Dim xPDSListDoc As New XmlDocument

        Dim xList As XmlElement
        Dim methodName As String = ""

        Try

            'load the clsPDSProcess_getListFromDBLookup.XML and use it as a lookup table
            xPDSListDoc.Load(Path.Combine(_pdsLocation, "Req", "clsPDSProcess_getListFromDBLookup.XML"))

            For Each xList In xPDSListDoc.GetElementsByTagName("list")

                ' Matching ignores case, and the first list element that matches wins.
                If xList.Attributes("interface_name").Value.ToLower = interface_name.ToLower Then

                    methodName = xList.Attributes("method").Value

                    Exit For


                End If

            Next

        Catch ex As Exception

            ' A missing file, unreadable XML, or a list element without interface_name or method
            ' all yield an empty string.
            methodName = ""

        End Try

        Return methodName

    End Function

End Class
End Namespace
