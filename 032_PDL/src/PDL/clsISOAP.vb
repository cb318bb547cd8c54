' Forwards web-service requests through one belmemex.util.clsISOAP helper that each instance
' creates and keeps for its lifetime. The write-only properties and the setSoap* methods only
' store settings on that helper: address, location, logging, compression, security mode, AES keys
' and X.509 objects. Call them before the request methods so those settings apply. Nearly every
' request method sends a fixed interface name and a caller-built parameter XmlDocument to
' WSProcessWithX64, then returns the response document untouched. getSoapRequest instead sends
' name and value arrays and reduces the reply to strings and an optional DataSet, and
' getNewWSTokenFromXMLDoc reads a token attribute out of a response.
Imports System.Xml
Imports belmemex.util.clsISOAP

Namespace PDL
''' <summary>
''' Holds no state of its own besides the helper below, so two instances never share settings such
''' as keys, address or compression.
''' </summary>
Public Class clsISOAP

    ''' <summary>
    ''' Created once per instance and reused by every call, so a setting written by any setter stays
    ''' in force for all later requests until it is overwritten.
    ''' </summary>
    Private _utilSOAP As Global.belmemex.util.clsISOAP = New Global.belmemex.util.clsISOAP("")


    ''' <summary>
    ''' Write-only pass-through: the value is stored on the helper unchecked, and nothing here can
    ''' read it back.
    ''' </summary>
    WriteOnly Property setLocation() As String
        Set(value As String)
            _utilSOAP.setLocation = value
        End Set
    End Property
    WriteOnly Property setWebAddress() As String
        Set(value As String)
            _utilSOAP.setWebAddress = value
        End Set
    End Property
    ''' <summary>
    ''' Maps onto the helper's createLogFlag member; this is the only property whose helper member
    ''' name differs from the property name.
    ''' </summary>
    WriteOnly Property setCreateLogFlag() As Boolean
        Set(value As Boolean)
            _utilSOAP.createLogFlag = value
        End Set
    End Property
    WriteOnly Property setCompression() As Boolean
        Set(value As Boolean)
            _utilSOAP.setCompression = value
        End Set
    End Property

    ''' <summary>
    ''' Writes four settings in a single call, so it overwrites anything set earlier through
    ''' setWebAddress, setCreateLogFlag or setCompression.
    ''' </summary>
    Sub setSoapValues(soap_web_address As String, create_soap_log As Boolean, compress_soap_calls As Boolean, soap_web_security As Integer)
        _utilSOAP.setWebAddress = soap_web_address
        _utilSOAP.createLogFlag = create_soap_log
        _utilSOAP.setCompression = compress_soap_calls
        ' CType to an Enum converts the Integer without checking that it is a defined
        ' security_mode member, so an out-of-range number is stored as is.
        _utilSOAP.setSecurityEncodingMode = CType(soap_web_security, Global.belmemex.util.clsISOAP.security_mode)
    End Sub

    ''' <summary>
    ''' The server key comes first in the parameter list, although the client key is assigned first;
    ''' swapping the arguments at a call site silently swaps the keys.
    ''' </summary>
    Sub setSoapAESKeys(server_aes_key() As Byte, aes_key() As Byte)
        _utilSOAP.setAESKey = aes_key
        _utilSOAP.setServerAESKey = server_aes_key
    End Sub
    ''' <summary>
    ''' Like setSoapAESKeys, the server object is the first parameter and the client object the
    ''' second, so callers must keep that order.
    ''' </summary>
    Sub setSoapx509Encryption(server_x509_encryption As Global.belmemex.util.x509Encryption, client_x509_encryption As Global.belmemex.util.x509Encryption)
        _utilSOAP.setClientX509Encryption = client_x509_encryption
        _utilSOAP.setServerX509Encryption = server_x509_encryption
    End Sub


    ''' <summary>
    ''' Generic entry point for any interface name; the named wrappers further down are this same
    ''' call with the name fixed and the URL and tokens left empty.
    ''' </summary>
    Function runSoapInterface(interface_name As String, xml_parameter_document As XmlDocument, Optional ws_url As String = "", Optional tokens As String = "") As XmlDocument
        Try
            ' ws_url and tokens are forwarded unchanged, including their empty-string defaults;
            ' how an empty value is treated is up to the helper.
            Dim ret = _utilSOAP.WSProcessWithX64(interface_name, xml_parameter_document, ws_url, tokens)
            Return ret
        Catch ex As Exception
            ' Any exception from the helper reaches the caller; nothing is logged or converted
            ' here.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same contract as runSoapInterface, but it routes through WSDirectProcessWithX64 instead of
    ''' WSProcessWithX64.
    ''' </summary>
    Function runSoapClsProcessInterface(interface_name As String, xml_parameter_document As XmlDocument, Optional ws_url As String = "", Optional tokens As String = "") As XmlDocument
        Try
            Dim ret = _utilSOAP.WSDirectProcessWithX64(interface_name, xml_parameter_document, ws_url, tokens)
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the new_token attribute of the first belmemex_interface element. It returns an empty
    ''' string when there is no such element, and "-1" when reading fails, for example when the
    ''' element has no new_token attribute or the document is Nothing.
    ''' </summary>
    Public Function getNewWSTokenFromXMLDoc(ByRef xml_document As XmlDocument, Optional remove_s_connect_token_from_xml As Boolean = True) As String
        Dim new_token As String = ""
        Try
            ' GetElementsByTagName searches the whole document at any depth, so the element does
            ' not have to be the root.
            Dim node_list As XmlNodeList = xml_document.GetElementsByTagName("belmemex_interface")
            If node_list.Count > 0 Then
                ' Only the first matching element is read. Any later belmemex_interface elements
                ' are left alone.
                new_token = node_list.Item(0).Attributes.Item("new_token").Value

                If remove_s_connect_token_from_xml Then
                    ' The removal changes the document the caller holds. For example, the first
                    ' call on a response returns its token and strips it; a second call on the
                    ' same document then gets Nothing from Attributes.Item, the .Value read
                    ' throws, and the catch returns "-1".
                    node_list.Item(0).Attributes.Remove(node_list.Item(0).Attributes.Item("new_token"))
                End If
            End If
        Catch ex As Exception
            new_token = "-1"
        End Try
        Return new_token
    End Function

#Region "soap web method calls"
    ''' <summary>
    ''' Returns "" when the reply has no Message element and no conversion was asked for, "1" after
    ''' a DataSet conversion, the inner XML of the &lt;method_name&gt;Result element when one is
    ''' found, or "-2" on any exception. error_string is written only in the Message and exception
    ''' cases, so otherwise it keeps the caller's value.
    ''' </summary>
    Function getSoapRequest(ByVal method_name As String, ByVal parameter_names() As String, ByVal parameter_values() As String, ByRef error_string As String, Optional convert_results_to_dataset As Boolean = False, Optional ByRef return_dataset As DataSet = Nothing) As String
        Dim result_string As String = ""
        Dim result_xml_doc As XmlDocument = New XmlDocument
        Dim results_xml As XmlDocument = New XmlDocument
        Dim node_list As XmlNodeList
        Dim dataset_string As String = ""
        Dim s_filter As String = ""

        Try
            ' The last argument is passed as an empty string; the parameter arrays go to the
            ' helper unchanged, with no length check here.
            result_xml_doc = _utilSOAP.WSProcess(method_name, parameter_names, parameter_values, "")
            ' The conversion runs before the Message check, so return_dataset can already be set
            ' when a later step throws and result_string becomes "-2".
            If convert_results_to_dataset Then
                dataset_string = _utilSOAP.soapResultsToXMLString(result_xml_doc, "")
                return_dataset = _utilSOAP.faultZoneXMLToDS(dataset_string, method_name)
                ' "1" is only a provisional status; a matching Result element found below replaces
                ' it.
                result_string = "1"
            End If


            '----if we requested a return then make sure the result set had some data before returning----------+
            node_list = result_xml_doc.GetElementsByTagName("Message")
            ' The Result element is looked up only when a Message element exists. If the reply
            ' carries a Result but no Message, result_string stays "" or "1".
            If node_list.Count > 0 Then
                ' InnerXml keeps any markup inside the first Message element, so error_string may
                ' hold XML rather than plain text.
                error_string = node_list(0).InnerXml
                ' The element name is built by appending "Result" to the method name, so a call to
                ' "getX" reads the first "getXResult" element.
                node_list = result_xml_doc.GetElementsByTagName(method_name & "Result")
                If node_list.Count > 0 Then
                    ' Replaces the "1" set after the DataSet conversion when a Result element is
                    ' present.
                    result_string = node_list(0).InnerXml
                End If

            End If


        Catch ex As Exception
            ' The exception message replaces whatever was in error_string, including a Message
            ' value already copied from the reply.
            error_string = ex.Message
            result_string = "-2"
        End Try

        Return result_string

    End Function

#End Region

#Region "Get Class"
    ''' <summary>
    ''' One of only two named wrappers, with getObject, that forwards a caller-supplied URL; the
    ''' others always send an empty URL.
    ''' </summary>
    Function getList(ByVal xParameterXML As XmlDocument, Optional ws_url As String = "") As XmlDocument
        Try


            Dim ret As XmlDocument

            ' The string literal, not the function name, selects the server-side interface, so
            ' renaming this function does not change what is called.
            ret = _utilSOAP.WSProcessWithX64("getList", xParameterXML, ws_url, "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Every wrapper from here down has the same shape: a fixed interface name equal to the
    ''' function name, empty URL and tokens, and the response returned unchanged.
    ''' </summary>
    Function getTableDataList(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getTableDataList", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Callers that need a token or another URL for this interface can call runSoapInterface with
    ''' the same name.
    ''' </summary>
    Function getAssetLastTestDateByHealthLevel(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getAssetLastTestDateByHealthLevel", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Function getAssetLastHealthLevelChange(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getAssetLastHealthLevelChange", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Function getUserAAByTmpID(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getUserAAByTmpID", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Function getAssetAA(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getAssetAA", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' The parameter document is passed by reference value and is not copied, so the helper sees
    ''' the caller's live XmlDocument.
    ''' </summary>
    Function getAssetListByAdvancedSearch(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getAssetListByAdvancedSearch", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Function getAssetMsgListByAsList(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getAssetMsgListByAsList", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Function getAssetLastMsgListByAsList(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getAssetLastMsgListByAsList", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Function getLastBaselineTestEvent(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getLastBaselineTestEvent", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' This and the other getReport* wrappers differ only in the interface name they send.
    ''' </summary>
    Function getReportTestScalarData(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getReportTestScalarData", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Function getReportTestEventNumData(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getReportTestEventNumData", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Function getReportAssetInventory(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getReportAssetInventory", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Function getReportAssetNumData(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getReportAssetNumData", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Function getReportAssetChrData(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getReportAssetChrData", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Accepts an optional URL like getList and passes it to the helper; tokens are always sent
    ''' empty.
    ''' </summary>
    Function getObject(ByVal xParameterXML As XmlDocument, Optional ws_url As String = "") As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getObject", xParameterXML, ws_url, "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "Update Class"
    ''' <summary>
    ''' The write operations in this region use the same forwarding as the read wrappers, so any
    ''' validation of the parameter XML happens outside this class.
    ''' </summary>
    Function updateDB(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("updateDB", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function insertIntoDB(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("insertIntoDB", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' insertRawAsset and insertRawSegment forward to separate interface names and share no logic
    ''' here.
    ''' </summary>
    Function insertRawAsset(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("insertRawAsset", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function insertRawSegment(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("insertRawSegment", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function createAsset(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("createAsset", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function createVirtualSegment(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("createVirtualSegment", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Exceptions reach the caller unchanged, so a failed remove is not reported through the
    ''' returned document.
    ''' </summary>
    Function removeFromDB(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("removeFromDB", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Function removeAllSegmentsBySite(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("removeAllSegmentsBySite", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Function removeMsgBlobByAsset(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("removeMsgBlobByAsset", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Function removeMsgByAsset(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("removeMsgByAsset", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Although grouped under the update region, this is a plain read request built the same way as
    ''' the others.
    ''' </summary>
    Function getDBServerTime(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getDBServerTime", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Function getMessageDatasetByMsgList(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getMessageDatasetByMsgList", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Forwards synchronously like every other wrapper; the caller waits until the helper returns.
    ''' </summary>
    Function runAssetByAssetCatchUp(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("runAssetByAssetCatchUp", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Function getTestSetupByTestType(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getTestSetupByTestType", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Function getModelListByAsset(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getModelListByAsset", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Function getAssetModelList(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getAssetModelList", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function getModelAA(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getModelAA", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Function getAssetAssignmentSummaryList(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getAssetAssignmentSummaryList", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Function getAssetUserAA(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getAssetUserAA", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Function getCalibrationValuesList(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getCalibrationValuesList", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' getTableTemplate, getTableLastGMTUpdateTime and getTableDataList are independent calls; none
    ''' relies on another having run first.
    ''' </summary>
    Function getTableTemplate(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getTableTemplate", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Function getTableLastGMTUpdateTime(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("getTableLastGMTUpdateTime", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The name string must match the server's spelling exactly, since no mapping or checking
    ''' happens here.
    ''' </summary>
    Function clearAgentAssignmentTables(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("clearAgentAssignmentTables", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Function createModel(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("createModel", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Function createAssetByModel(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("createAssetByModel", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' setAssetMTapID and ResetAssetMTapID send names that differ in the case of their first
    ''' letter; each string is passed exactly as written.
    ''' </summary>
    Function setAssetMTapID(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("setAssetMTapID", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The leading capital in "ResetAssetMTapID" is part of the literal that is sent, so keep it as
    ''' written.
    ''' </summary>
    Function ResetAssetMTapID(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("ResetAssetMTapID", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' As with every wrapper, the response document is returned as received and its contents are
    ''' not inspected here.
    ''' </summary>
    Function updateSpaAlarmReg(ByVal xParameterXML As XmlDocument) As XmlDocument
        Try
            Dim ret As XmlDocument

            ret = _utilSOAP.WSProcessWithX64("updateSpaAlarmReg", xParameterXML, "", "")
            Return ret
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region


End Class
End Namespace
