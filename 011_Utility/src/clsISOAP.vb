' Wraps a shared-library SOAP client of the same name, forwarding its address, log and compression
' settings and running web-service calls through it. getSoapRequest sends a method call and can
' convert the reply into a DataSet. When the reply contains a Message element, it returns the
' inner XML of the method's Result element. Exceptions are turned into a small XML response
' instead of being thrown.
Imports System.Xml

Public Class clsISOAP

    ' <summary>
    ' Variable Declarations
    ' </summary>
    Private _utilSOAP As New belmemex.util.clsISOAP("")

    ''' <summary>
    ''' Sets the location on the SOAP helper
    ''' </summary>
    Public WriteOnly Property setLocation As String
        Set(value As String)
            _utilSOAP.setLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the SOAP log flag
    ''' </summary>
    Public Property createLogFlag As Boolean
        Get
            Return _utilSOAP.createLogFlag
        End Get
        Set(value As Boolean)
            _utilSOAP.createLogFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Function to SOAP Setup values
    ''' </summary>
    ''' <param name="soap_web_address"></param>
    ''' <param name="create_soap_log"></param>
    ''' <param name="compress_soap_calls"></param>
    ''' <remarks></remarks>
    Public Sub setSoapValues(ByVal soap_web_address As String, ByVal create_soap_log As Boolean, ByVal compress_soap_calls As Boolean)
        ' These settings are stored on the wrapped client and apply to every later getSoapRequest
        ' call made through this instance.
        _utilSOAP.setWebAddress = soap_web_address
        _utilSOAP.createLogFlag = create_soap_log
        _utilSOAP.setCompression = compress_soap_calls
    End Sub

    ''' <summary>
    ''' Gets the SOAP Request from the soap Event Handler
    ''' </summary>
    ''' <param name="site_url"></param>
    ''' <param name="method_name"></param>
    ''' <param name="str_params"></param>
    ''' <param name="str_values"></param>
    ''' <param name="return_error_string"></param>
    ''' <param name="return_dataset"></param>
    ''' <param name="convert_results_to_dataset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getSoapRequest(ByVal site_url As String, ByVal method_name As String, ByVal str_params() As String, ByVal str_values() As String, _
                                   ByRef return_error_string As String, Optional ByVal convert_results_to_dataset As Boolean = False, _
                                   Optional ByRef return_dataset As DataSet = Nothing) As String
        Dim str_return_xml As String = ""
        Dim full_xml_doc As XmlDocument = New XmlDocument
        Dim result_doc As XmlDocument = New XmlDocument
        Dim root_node_list As XmlNodeList
        Dim storage As String = ""
        Dim str_work As String = ""
        Try
            ' WSProcess performs the call; the returned document is then searched for the Message
            ' and Result elements.
            full_xml_doc = _utilSOAP.WSProcess(method_name, str_params, str_values, site_url)

            If convert_results_to_dataset Then
                Dim tmp_xml As String = _utilSOAP.soapResultsToXMLString(full_xml_doc, "")


                return_dataset = _utilSOAP.faultZoneXMLToDS(tmp_xml, method_name)
                ' "1" marks that the results went into return_dataset; it is overwritten below if
                ' a Result element is found.
                str_return_xml = "1"
            End If

            root_node_list = full_xml_doc.GetElementsByTagName("Message")
            ' The error text and the Result text are only read when a Message element exists;
            ' otherwise return_error_string is left as the caller passed it.
            If root_node_list.Count > 0 Then
                return_error_string = root_node_list(0).InnerXml

                root_node_list = full_xml_doc.GetElementsByTagName(method_name & "Result")
                If root_node_list.Count > 0 Then
                    str_return_xml = root_node_list(0).InnerXml
                End If
            End If
        Catch ex As Exception
            ' Fallback: builds a one-row "reponse" table with message set to the exception text,
            ' security "0" and results "-1", then returns it as XML. The DataSet is unnamed, so
            ' the root element is NewDataSet. If this fallback also fails, whatever str_return_xml
            ' already held is returned.
            Dim ds As New DataSet
            Dim dt As New DataTable("reponse")
            Try
                dt.Columns.Add("db_version")
                dt.Columns.Add("security")
                dt.Columns.Add("message")
                dt.Columns.Add("results")
                dt.AcceptChanges()
                ds.Tables.Add(dt)
                ds.AcceptChanges()

                Dim dr As DataRow
                dr = ds.Tables(0).NewRow
                dr("db_version") = ""
                dr("security") = "0"
                dr("message") = ex.Message
                dr("results") = "-1"
                ds.Tables(0).Rows.Add(dr)
                ds.AcceptChanges()
                str_return_xml = ds.GetXml
            Catch ex1 As Exception

            End Try
        End Try
        Return str_return_xml
    End Function
End Class
