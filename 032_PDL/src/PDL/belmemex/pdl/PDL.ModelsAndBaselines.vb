' Sends requests to a server to remove site segments and messages, and to read asset, model,
' agent, baseline test and peak data. Each method builds a request XML document with
' buildInterfaceReqXML from an interface name and two parallel arrays of argument names and
' values. The first value is usually the string from
' _connectToken.GetSqlAuthenticationConnectionString. Dataset payloads are attached under a "data"
' node through buildNode. The document goes to _ISOAP.runSoapInterface when
' _connectToken.isWebServices is true, otherwise to the _PDS method of the same name, and the
' reply's InnerXml is checked by checkForWebServicesReturnValues and then checkReturnStatus.
' Single lookups go through getList or processGetObjectRequest, while list lookups send their
' input in batches and merge every reply into one dataset.
Option Strict Off
Option Explicit On
Imports System
Imports System.IO.Compression
Imports System.Xml
Imports System.Xml.XPath
Imports System.Security
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Imports belmemex.util
Imports belmemex.common

Namespace PDL.belmemex.pdl


    Partial Public Class PDL
        Implements ICloneable


#Region "removeAllSegmentsBySite"
        ''' <summary>
        ''' Removes segment-level data for one site by sending the site code as a one-row dataset
        ''' payload. Returns True when the call and both reply checks finish; any exception from
        ''' them is rethrown to the caller rather than turned into False.
        ''' </summary>
        Public Function removeAllSegmentsBySite(ByVal site_code As String) As Boolean
            '*************************************************************************************************
            'Routine Purpose: remove all segment/"SEGMENT" level information of a site on the server 
            'Date: 10/20/2010
            '*************************************************************************************************

            Dim root_name As String = "removeAllSegmentsBySite"

            ' Here the argument names are "interface" and "sConnectToken", so the interface name
            ' itself travels as an argument value, unlike the other methods, which send only the
            ' token plus their own parameters.
            Dim auth_arg_names() As String = {"interface", "sConnectToken"}
            ' The two arrays are matched by position, so a name and its value must stay at the
            ' same index when either array is edited.
            Dim auth_arg_values() As String = {root_name, _connectToken.GetSqlAuthenticationConnectionString}
            Dim sXML As Xml.XmlDocument

            Dim s1 As String

            ' The request root is built first, because buildNode below looks up the node named
            ' root_name & "_req" inside this document to attach the payload.
            sXML = buildInterfaceReqXML("belmemex_interface", root_name, auth_arg_names, auth_arg_values)

            ' The payload is a dataset with one table, "segment", and one column, "segment_site".
            ' ds.GetXml serialises it with those names, so the receiving side depends on them
            ' being spelled exactly this way.
            Dim ds As DataSet = New DataSet
            ds.Tables.Add("segment")
            ds.Tables("segment").Columns.Add("segment_site")

            Dim dr As DataRow = ds.Tables("segment").NewRow
            dr("segment_site") = site_code
            ds.Tables("segment").Rows.Add(dr)

            ' The dataset is attached as XML text under a "data" child of the
            ' "removeAllSegmentsBySite_req" node.
            Call buildNode(sXML, root_name & "_req", "data", ds.GetXml)


            Try
                ' The transport is chosen per call from the connection token. The web-services
                ' path also receives the authentication string separately, while the direct _PDS
                ' path gets only the document.
                If _connectToken.isWebServices Then
                    s1 = _ISOAP.runSoapInterface("removeAllSegmentsBySite", sXML, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                Else
                    s1 = _PDS.removeAllSegmentsBySite(sXML).InnerXml
                End If

                ' Both checks run on the raw reply text, web-service return values first and then
                ' the return status. This order is kept in every method of the class.
                Call checkForWebServicesReturnValues(s1)

                checkReturnStatus(s1)

            Catch e As Exception
                Throw e
            End Try

            Return True
        End Function

#End Region

#Region "removeMsg"

        ''' <summary>
        ''' Removes the message blobs for an asset, then its messages. The blob call sits outside
        ''' the Try, so an exception there reaches the caller. An exception in the later steps only
        ''' makes the result False.
        ''' </summary>
        Public Function removeMsgByAsset(ByVal asset_org_site As String, ByVal asset_UUID As String) As Boolean
            '*************************************************************************************************

            Call removeMsgBlobByAsset("", asset_UUID)

            ' ans becomes True only after both reply checks return without raising. Any exception
            ' in building, sending or checking resets it to False.
            Dim ans As Boolean = False

            Dim argnames() As String = {"sConnectToken", "asset_org_site", "asset_UUID"}
            Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString, "", asset_UUID}

            Try

                ' This request has no dataset payload. The asset identifiers travel only as named
                ' arguments in the request document.
                Dim n As Xml.XmlDocument = buildInterfaceReqXML("belmemex_interface", "removeMsgByAsset", argnames, argvalues)
                Dim s1 As String

                If _connectToken.isWebServices Then
                    s1 = _ISOAP.runSoapInterface("removeMsgByAsset", n, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                Else
                    s1 = _PDS.removeMsgByAsset(n).InnerXml
                End If

                Call checkForWebServicesReturnValues(s1)

                Call checkReturnStatus(s1)

                ans = True

            Catch ex As Exception
                ans = False
            End Try


            Return ans
        End Function

        ''' <summary>
        ''' Removes message data through removeFromDB, first with the "removeMsgBlob" interface and
        ''' then with "removeMsg". Both calls receive the same dataset.
        ''' </summary>
        Public Function removeMsg(ByRef message_dataset As DataSet) As Boolean

            Dim ans As Boolean = False

            Try

                ' The blob removal runs before the message removal. Its own Boolean result is
                ' replaced by the second call's result, so the returned value reflects the second
                ' call unless an exception occurs.
                ans = removeFromDB("removeMsgBlob", message_dataset)

                ans = removeFromDB("removeMsg", message_dataset)

            Catch ex As Exception
                ' An exception from either removal is swallowed here and reported only as False,
                ' so callers cannot tell which step failed.
                ans = False
            End Try

            Return ans
        End Function

#End Region

#Region "GetAssetNCTypeList"
        ''' <summary>
        ''' Reads asset NC type rows through getList. An empty belmemex_as_nc_type_id is still sent
        ''' as an argument, and the server decides how to treat it.
        ''' </summary>
        Public Function GetAssetNCTypeList(Optional ByVal belmemex_as_nc_type_id As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
            Try
                Dim argnames() As String = {"sConnectToken", "belmemex_as_nc_type_id", "count_only"}
                ' convertCountOnly turns the Boolean flag into the value placed in the string
                ' argument array. The same helper encodes every count_only flag in this class.
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                         belmemex_as_nc_type_id,
                                         convertCountOnly(count_only)}
                ' row_count is passed on by reference, so any count getList writes into it reaches
                ' this method's caller. Nothing is passed for the data definition dataset and ""
                ' for the last argument.
                Return getList("GetAssetNCTypeList", argnames, argvalues, row_count, Nothing, "")

            Catch ex As Exception
                Throw ex
            End Try
        End Function



#End Region

#Region "getBaseMlocTypeList"
        ''' <summary>
        ''' Reads base measurement-location type rows in the same way as GetAssetNCTypeList,
        ''' differing only in the interface name and the id argument.
        ''' </summary>
        Public Function GetBaseMlocTypeList(Optional ByVal belmemex_mloc_base_type_id As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
            Try
                Dim argnames() As String = {"sConnectToken", "belmemex_mloc_base_type_id", "count_only"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                         belmemex_mloc_base_type_id,
                                         convertCountOnly(count_only)}
                Return getList("GetBaseMlocTypeList", argnames, argvalues, row_count, Nothing, "")

            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "getAssetAA"
        ''' <summary>
        ''' Reads AA rows for a list of assets. The input is split by ConvertDatasetToArray with a
        ''' size argument of 50, and one request is sent per resulting dataset. Every reply is
        ''' merged into one dataset, which is passed through MultiLang.TranslateDataset before it is
        ''' returned.
        ''' </summary>
        Public Function getAssetAA(ByVal asset_list_dataset As DataSet,
                           Optional ByVal count_only As Boolean = False,
                           Optional ByRef row_count As String = "") As DataSet

            Dim argnames() As String = {"sConnectToken", "count_only"}
            Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only)}
            Dim retds As New DataSet
            Dim rootname As String = "getAssetAA"

            Try
                Dim s1 As String
                Dim d As XmlDocument

                ' One request document is built, sent and checked per dataset. A failure in any
                ' batch stops the loop.
                For Each ds As DataSet In BelmemexDataset.ConvertDatasetToArray(asset_list_dataset, 50)
                    d = New Xml.XmlDocument
                    ' buildInterfaceReqXML returns a fresh document for each batch. This matters
                    ' because buildNode adds a data node to it, and a reused document would carry
                    ' the payload of earlier batches.
                    d = buildInterfaceReqXML("belmemex_interface", rootname, argnames, argvalues)

                    Call buildNode(d, rootname & "_req", "data", ds.GetXml)

                    If _connectToken.isWebServices Then
                        s1 = _ISOAP.runSoapInterface("getAssetAA", d, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                    Else
                        s1 = _PDS.getAssetAA(d).InnerXml
                    End If

                    Call checkForWebServicesReturnValues(s1)

                    Call checkReturnStatus(s1)

                    ' Merge appends the rows of every batch's reply into retds, so the tables in
                    ' the result grow batch by batch. The result only covers the whole input when
                    ' every batch succeeds.
                    retds.Merge(buildReturnDataset(s1, Nothing))
                Next

            Catch ex As Exception
                ' Any exception, including one from a later batch, returns Nothing. Rows already
                ' merged from earlier batches are dropped.
                Return Nothing
            End Try
            ' Translation runs once on the merged dataset, after all batches are complete.
            Return MultiLang.TranslateDataset(retds)
        End Function

        ''' <summary>
        ''' Single-asset overload. It sends asset_uuid as a named argument through getList instead
        ''' of a dataset payload, returns Nothing on any exception, and otherwise returns the
        ''' translated result.
        ''' </summary>
        Public Function getAssetAA(ByVal asset_uuid As String,
                           Optional ByVal count_only As Boolean = False,
                           Optional ByRef row_count As String = "") As DataSet

            Dim retds As DataSet
            Try
                Dim argnames() As String = {"sConnectToken", "asset_uuid", "count_only"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                         asset_uuid,
                                         convertCountOnly(count_only)}


                retds = getList("getAssetAA", argnames, argvalues, row_count, Nothing, "")

            Catch ex As Exception
                Return Nothing
            End Try
            Return MultiLang.TranslateDataset(retds)
        End Function

        ''' <summary>
        ''' Calls the getAssetAATemplate interface with only the connection token. The local
        ''' row_count exists only to satisfy getList's by-reference parameter, and its value is
        ''' discarded.
        ''' </summary>
        Public Function getAssetAATemplate() As DataSet
            Dim argnames() As String = {"sConnectToken"}
            Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString}
            Dim row_count As String = ""
            Try
                Return getList("getAssetAATemplate", argnames, argvalues, row_count, Nothing, "")

            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "getModel"

        ''' <summary>
        ''' Reads one model by model_number through processGetObjectRequest. row_count is passed
        ''' through by reference.
        ''' </summary>
        Public Function getModel(ByVal model_number As String,
                                Optional ByVal count_only As Boolean = False,
                                Optional ByRef row_count As String = "") As DataSet

            Try
                Dim argnames() As String = {"sConnectToken",
                                            "model_number",
                                            "count_only"}

                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                 model_number,
                                 convertCountOnly(count_only)}


                Return processGetObjectRequest("getModel", argnames, argvalues, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try

        End Function

#End Region

#Region "Model - equipment"

        ''' <summary>
        ''' Wraps one asset in a dataset whose table is "asset_list", with columns asset_org_site
        ''' and asset_UUID, and delegates to getModelListByAsset. The list method then sends it as a
        ''' single batch.
        ''' </summary>
        Public Function getModelByAsset(ByVal asset_org_site As String, ByVal asset_UUID As String,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
            '*************************************************************************************************
            'Routine Purpose: retrieve the model_number
            'Date: 2/24/2011
            '*************************************************************************************************
            Try
                Dim ds As New DataSet
                Dim dt As New DataTable("asset_list")

                dt.Columns.Add(New DataColumn("asset_org_site"))
                dt.Columns.Add(New DataColumn("asset_UUID"))
                ' AcceptChanges marks the schema, and then the added row, as unchanged. The list
                ' method only reads the rows, so it does not rely on row state.
                dt.AcceptChanges()

                Dim dr As DataRow = dt.NewRow
                dr("asset_org_site") = ""
                dr("asset_UUID") = asset_UUID
                dt.Rows.Add(dr)
                ds.Tables.Add(dt)
                ds.AcceptChanges()

                ' Assigning to the function name sets the return value. An exception from the list
                ' call is rethrown.
                getModelByAsset = getModelListByAsset(ds, count_only, row_count)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Reads model rows for a list of assets. It copies the input, keeps only the
        ''' asset_org_site and asset_UUID columns, and sends the rows in batches whose size is set
        ''' by _maxQueryReturnFilter. Every valid reply is merged into one translated dataset.
        ''' </summary>
        Public Function getModelListByAsset(ByRef asset_list_dataset As DataSet,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
            '*************************************************************************************************
            'Routine Purpose: retrieve the model_number
            'Date: 2/24/2011
            '*************************************************************************************************
            Try
                ' ArrayList is used here and converted with ToArray(GetType(String)) for each
                ' request. Only the token argument is sent, and the asset rows travel in the data
                ' payload.
                Dim argnames As New ArrayList(New String() {"sConnectToken"})
                Dim argvalues As New ArrayList(New String() {_connectToken.GetSqlAuthenticationConnectionString})
                Dim s As String
                Dim d As XmlDocument
                Dim rootname As String = "getModelListByAsset"
                Dim retds As New DataSet
                Dim chunkds As New DataSet
                Dim newds As New DataSet
                Dim newds1 As New DataSet
                Dim c As Integer
                Dim i As Integer
                ' Copy duplicates both the structure and the rows, so the column removal below
                ' changes the copy and not the caller's dataset.
                newds = asset_list_dataset.Copy

                For i = 0 To newds.Tables(0).Columns.Count - 1
                    If asset_list_dataset.Tables(0).Columns(i).ColumnName <> "asset_org_site" And asset_list_dataset.Tables(0).Columns(i).ColumnName <> "asset_UUID" Then
                        newds.Tables(0).Columns.Remove(asset_list_dataset.Tables(0).Columns(i).ColumnName)
                    End If
                Next
                ' Clone copies only the schema of the trimmed table, which gives an empty table
                ' with the two kept columns to collect one batch at a time.
                newds1 = newds.Clone

                ' c counts the rows in the current batch. It starts at 0 and is reset after each
                ' send.
                For i = 0 To newds.Tables(0).Rows.Count - 1
                    c = c + 1
                    Dim dr As DataRow = newds1.Tables(0).NewRow
                    dr("asset_org_site") = newds.Tables(0).Rows(i).Item("asset_org_site")
                    ' asset_UUID is stored through ToString, so a DBNull or non-string value is
                    ' sent in its string form.
                    dr("asset_UUID") = newds.Tables(0).Rows(i).Item("asset_UUID").ToString
                    newds1.Tables(0).Rows.Add(dr)
                    ' A batch is sent when it reaches _maxQueryReturnFilter rows or when the last
                    ' input row has been added. For example, with a limit of 3 and 7 rows, sends
                    ' happen at i = 2, i = 5 and i = 6, with 3, 3 and 1 rows. Because the test is
                    ' equality, a limit of 0 or below never matches, and everything goes out in
                    ' one batch at the last row.
                    If c = _maxQueryReturnFilter Or i = newds.Tables(0).Rows.Count - 1 Then
                        d = buildInterfaceReqXML("belmemex_interface", rootname, argnames.ToArray(GetType(String)), argvalues.ToArray(GetType(String)))
                        Call buildNode(d, rootname & "_req", "data", newds1.GetXml)
                        Try
                            ' The counter is reset before the call, so the next batch starts
                            ' counting from zero.
                            c = 0
                            If _connectToken.isWebServices Then
                                s = _ISOAP.runSoapInterface("getModelListByAsset", d, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                            Else
                                s = _PDS.getModelListByAsset(d).InnerXml
                            End If
                            Call checkForWebServicesReturnValues(s)
                            Call checkReturnStatus(s)
                            chunkds = buildReturnDataset(s, Nothing)
                            ' Only a valid reply is merged; the sent batch rows are cleared either way.
                            If General.isValidDataset(chunkds) Then
                                retds.Merge(chunkds)
                                chunkds.Tables(0).Clear()
                            End If
                            ' The batch table is emptied after every successful send, valid reply
                            ' or not, so the next document carries only new rows.
                            newds1.Tables(0).Clear()
                        Catch ex As Exception
                            Throw ex
                        End Try
                    End If
                Next
                ' The result holds only replies that General.isValidDataset accepted. If no batch
                ' was sent because the input has no rows, this is an empty dataset.
                Return MultiLang.TranslateDataset(retds)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "getModelAA"
        ''' <summary>
        ''' Same batching and merging as the dataset overload of getAssetAA, applied to a model list
        ''' and the getModelAA interface. Any exception returns Nothing and drops batches already
        ''' merged.
        ''' </summary>
        Public Function getModelAA(ByVal model_list_dataset As DataSet,
                           Optional ByVal count_only As Boolean = False,
                           Optional ByRef row_count As String = "") As DataSet

            Dim argnames() As String = {"sConnectToken", "count_only"}
            Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString, convertCountOnly(count_only)}
            Dim retds As New DataSet
            Dim rootname As String = "getModelAA"

            Try
                Dim s1 As String
                Dim d As XmlDocument

                For Each ds As DataSet In BelmemexDataset.ConvertDatasetToArray(model_list_dataset, 50)
                    d = New Xml.XmlDocument
                    d = buildInterfaceReqXML("belmemex_interface", rootname, argnames, argvalues)

                    Call buildNode(d, rootname & "_req", "data", ds.GetXml)

                    If _connectToken.isWebServices Then
                        s1 = _ISOAP.runSoapInterface("getModelAA", d, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
                    Else
                        s1 = _PDS.getModelAA(d).InnerXml
                    End If

                    Call checkForWebServicesReturnValues(s1)

                    Call checkReturnStatus(s1)

                    retds.Merge(buildReturnDataset(s1, Nothing))
                Next

            Catch ex As Exception
                Return Nothing
            End Try
            Return MultiLang.TranslateDataset(retds)
        End Function
#End Region

#Region "Model Agent"
        ''' <summary>
        ''' Reads the template for one model number through processGetObjectRequest.
        ''' </summary>
        Public Function getModelTemplateByModel(ByVal model_number As String,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet

            Try
                Dim argnames() As String = {"sConnectToken",
                                            "model_number",
                                            "count_only"}

                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                 model_number,
                                 convertCountOnly(count_only)}


                Return processGetObjectRequest("getModelTemplateByModel", argnames, argvalues, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try

        End Function


        ''' <summary>
        ''' Sends the model and asset identifiers to the getModelDataSetWithTemplateData interface.
        ''' data_definition_dataset is passed by reference, so a dataset supplied or set by
        ''' processGetObjectRequest is visible to the caller.
        ''' </summary>
        Public Function getModelDataSetWithTemplateData(ByVal model_db_site As String,
                                             ByVal model_db_id As String,
                                             ByVal model_id As String,
                                             ByVal as_db_site As String,
                                             ByVal as_db_id As String,
                                             ByVal as_type_code As String,
                                             Optional ByVal count_only As Boolean = False,
                                            Optional ByRef row_count As String = "",
                                            Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet

            Try
                Dim argnames() As String = {"sConnectToken",
                                            "model_db_site",
                                            "model_db_id",
                                            "model_id",
                                            "as_db_site",
                                            "as_db_id",
                                            "as_type_code",
                                             "count_only"}

                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                 model_db_site,
                                 model_db_id,
                                 model_id,
                                 as_db_site,
                                 as_db_id,
                                 as_type_code,
                                 convertCountOnly(count_only)}


                Return processGetObjectRequest("getModelDataSetWithTemplateData", argnames, argvalues, row_count, data_definition_dataset, "")
            Catch ex As Exception
                Throw ex
            End Try


        End Function

        ''' <summary>
        ''' Takes the same eight arguments, in the same order, as getModelDataSetWithTemplateData
        ''' and differs only in the interface name. A change to one argument list usually needs the
        ''' same change in the other.
        ''' </summary>
        Public Function getModelDataSet(ByVal model_db_site As String,
                                             ByVal model_db_id As String,
                                             ByVal model_id As String,
                                             ByVal as_db_site As String,
                                             ByVal as_db_id As String,
                                             ByVal as_type_code As String,
                                             Optional ByVal count_only As Boolean = False,
                                            Optional ByRef row_count As String = "",
                                            Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet

            Try
                Dim argnames() As String = {"sConnectToken",
                                            "model_db_site",
                                            "model_db_id",
                                            "model_id",
                                            "as_db_site",
                                            "as_db_id",
                                            "as_type_code",
                                             "count_only"}

                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                 model_db_site,
                                 model_db_id,
                                 model_id,
                                 as_db_site,
                                 as_db_id,
                                 as_type_code,
                                 convertCountOnly(count_only)}


                Return processGetObjectRequest("getModelDataSet", argnames, argvalues, row_count, data_definition_dataset, "")
            Catch ex As Exception
                Throw ex
            End Try


        End Function

#End Region

#Region "getBelmeMexAgentTemplate"
        ''' <summary>
        ''' Builds the agent template from getBelmeMexAgentList and adds data_value and password text columns to
        ''' it. Errors are shown through Debug.DisplayError, and the caller gets Nothing.
        ''' </summary>
        Public Function getBelmeMexAgentTemplate() As DataSet
            Try
                ' Builds on the agent list call, so the columns in the template are whatever that
                ' call returns, plus the two added below.
                Dim ds As DataSet = getBelmeMexAgentList("", True, False, True, False, "")
                createNewStringColumn(ds, "data_value", False)
                createNewStringColumn(ds, "password", False)
                Return ds
            Catch ex As Exception
                Debug.DisplayError(ex, "Error pdo 3036")
                Return Nothing
            End Try
        End Function
#End Region

#Region "getBelmeMexBaselineTestDataDataSet"
        ''' <summary>
        ''' Reads baseline test data for one asset, section and test type, and sends both event-time
        ''' arguments. After the request, the raw_data column in the reply is converted from its
        ''' Base64 text.
        ''' </summary>
        Public Function getBelmeMexBaselineTestDataDataSet(ByVal asset_org_site As String,
                                   ByVal asset_UUID As String,
                                   ByVal belmemex_as_sect_id As String,
                                   ByVal test_type_id As String,
                                   ByVal min_gmt_event As String,
                                   Optional ByVal count_only As Boolean = False,
                                   Optional ByRef row_count As String = "") As DataSet


            Try
                Dim argnames() As String = {"sConnectToken",
                                            "asset_org_site",
                                            "asset_UUID",
                                            "belmemex_as_sect_id",
                                            "test_type_id",
                                            "min_gmt_event",
                                            "max_gmt_event",
                                            "count_only"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                             "",
                                             asset_UUID,
                                             belmemex_as_sect_id,
                                             test_type_id,
                                             min_gmt_event,
                                             min_gmt_event,
                                             convertCountOnly(count_only)}

                ' No data definition and an empty URL are passed, so the request uses the default
                ' transport chosen inside processGetObjectRequest.
                Dim ds As DataSet = processGetObjectRequest("getBelmeMexBaselineTestDataDataSet", argnames, argvalues, row_count, Nothing, "")

                ' This runs on the returned dataset, so it needs the table q_belmemex_test_raw_data
                ' with a raw_data column in the reply.
                ConvertBase64StringToArray(ds, "q_belmemex_test_raw_data", "raw_data")

                Return ds
            Catch ex As Exception
                Throw ex
            End Try
        End Function


#End Region

#Region "getBelmeMexBaselineTestScalarDataDataSet"

        ''' <summary>
        ''' Reads baseline scalar test data. All filters are optional and sent as empty strings when
        ''' left out, and show_all is always sent as "0".
        ''' </summary>
        Public Function getBelmeMexBaselineTestScalarDataDataSet(ByVal asset_org_site As String,
                                   ByVal asset_UUID As String,
                                   Optional ByVal belmemex_as_sect_id As String = "",
                                   Optional ByVal test_type_id As String = "",
                                   Optional ByVal min_gmt_event As String = "",
                                   Optional ByVal max_gmt_event As String = "",
                                   Optional ByVal count_only As Boolean = False,
                                   Optional ByRef row_count As String = "") As DataSet

            Dim data_dataset As New DataSet

            Try
                Dim argnames() As String = {"sConnectToken",
                                            "asset_org_site",
                                            "asset_UUID",
                                            "belmemex_as_sect_id",
                                            "test_type_id",
                                            "min_gmt_event",
                                            "max_gmt_event",
                                            "show_all",
                                            "count_only"}
                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                             "",
                                             asset_UUID,
                                             belmemex_as_sect_id,
                                             test_type_id,
                                             min_gmt_event,
                                             max_gmt_event,
                                             "0",
                                             convertCountOnly(count_only)}

                Return processGetObjectRequest("getBelmeMexBaselineTestScalarDataDataSet", argnames, argvalues, row_count, Nothing, "")
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "getBelmeMexSpaPeak"

        ''' <summary>
        ''' Reads spectrum peak rows for an asset with optional filters. structure_only is encoded
        ''' with the same convertCountOnly helper as count_only, and ws_url is handed to
        ''' processGetObjectRequest.
        ''' </summary>
        Public Function getBelmeMexSpaPeak(ByVal asset_org_site As String,
                                       ByVal asset_UUID As String,
                                       Optional ByVal test_type_id As String = "",
                                       Optional ByVal belmemex_as_sect_id As String = "",
                                       Optional ByVal min_gmt_event As String = "",
                                       Optional ByVal max_gmt_event As String = "",
                                       Optional ByVal count_only As Boolean = False,
                                       Optional ByRef row_count As String = "",
                                       Optional ByRef data_definition_dataset As DataSet = Nothing,
                                       Optional ByVal structure_only As Boolean = False,
                                       Optional ByVal ws_url As String = "") As DataSet

            Try
                Dim argnames() As String = {"sConnectToken",
                                            "asset_org_site",
                                            "asset_UUID",
                                            "test_type_id",
                                            "belmemex_as_sect_id",
                                            "min_gmt_event",
                                            "max_gmt_event",
                                            "count_only",
                                            "structure_only"}

                Dim argvalues() As String = {_connectToken.GetSqlAuthenticationConnectionString,
                                             "",
                                             asset_UUID,
                                             test_type_id,
                                             belmemex_as_sect_id,
                                             min_gmt_event,
                                             max_gmt_event,
                                             convertCountOnly(count_only),
                                             convertCountOnly(structure_only)}

                ' Both branches send the same request. When data_definition_dataset is Nothing,
                ' the second branch passes Nothing explicitly, so the outcome matches the first
                ' branch either way.
                If Not data_definition_dataset Is Nothing Then
                    Return processGetObjectRequest("getBelmeMexSpaPeak", argnames, argvalues, row_count, data_definition_dataset, ws_url)
                Else
                    Return processGetObjectRequest("getBelmeMexSpaPeak", argnames, argvalues, row_count, Nothing, ws_url)
                End If
            Catch ex As Exception
                Throw ex
            End Try


        End Function

        ''' <summary>
        ''' Runs getBelmeMexSpaPeak with structure_only True and no ws_url. count_only goes through
        ''' convertCountOnly and CBool before it is encoded again.
        ''' </summary>
        Public Function getBelmeMexSpaPeakTemplate(ByVal asset_org_site As String,
                               ByVal asset_UUID As String,
                               Optional ByVal test_type_id As String = "",
                               Optional ByVal belmemex_as_sect_id As String = "",
                               Optional ByVal min_gmt_event As String = "",
                               Optional ByVal max_gmt_event As String = "",
                               Optional ByVal count_only As Boolean = False,
                               Optional ByRef row_count As String = "",
                               Optional ByRef data_definition_dataset As DataSet = Nothing) As DataSet
            ' row_count and data_definition_dataset are passed by reference, so whatever the inner
            ' call writes to them reaches this method's caller.
            Return getBelmeMexSpaPeak("",
                                  asset_UUID,
                                  test_type_id, belmemex_as_sect_id,
                                  min_gmt_event,
                                  max_gmt_event,
                                  CBool(convertCountOnly(count_only)),
                                  row_count,
                                  data_definition_dataset, True, "")
        End Function

#End Region
    End Class

End Namespace
