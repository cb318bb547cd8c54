Imports System.Net

Namespace belmemex.util

    ''' <summary>
    ''' The client of the MCEGold web services: each call is a SOAP 1.1 request (HTTP POST,
    ''' namespace http://tempuri.org/, SOAPAction "http://tempuri.org/&lt;method&gt;") to the service
    ''' address, and the answer is the response envelope.
    ''' - WSProcess sends named string parameters as they are.
    ''' - WSProcessWithX64 sends a request document (belmemex_interface XML) as the parameter
    '''   xParameterXML, in Base64 ("X64") of its UTF-8 text, GZip-compressed before when
    '''   compression is on, and AES-encrypted with the server's session key when the security
    '''   mode requires encryption (the document is signed with the client certificate first).
    '''   The parameters compressed and encrypted ("1"/"0") say which; tokens carries the
    '''   session token. The &lt;method&gt;Result text comes back in the same form (encrypted with
    '''   the client's session key) and is returned as a document.
    ''' - WSDirectProcessWithX64 sends the document as plain XML text (the log-in calls, which
    '''   carry their own encryption and signature) and returns the response envelope.
    ''' With createLogFlag each request and answer is added to soap.log in the location folder.
    ''' </summary>
    Public Class clsISOAP

        Public Const SOAP_NAMESPACE As String = "http://tempuri.org/"
        Private Const ENVELOPE_NAMESPACE As String = "http://schemas.xmlsoap.org/soap/envelope/"

        ''' <summary>The security modes of the connection file (same numbers as ConnectionToken.security_mode).</summary>
        Public Enum security_mode
            noSSL = 0
            Require_Encryption = 1
        End Enum

        Private _location As String = ""
        Private _webAddress As String = ""
        Private _createLog As Boolean
        Private _compression As Boolean
        Private _securityMode As security_mode = security_mode.noSSL
        Private _aesKey As Byte()
        Private _serverAESKey As Byte()
        Private _clientX509 As x509Encryption
        Private _serverX509 As x509Encryption

        Public Sub New(ByVal location As String)
            _location = If(location, "")
        End Sub

        Public WriteOnly Property setLocation() As String
            Set(ByVal value As String)
                _location = If(value, "")
            End Set
        End Property

        Public WriteOnly Property setWebAddress() As String
            Set(ByVal value As String)
                _webAddress = If(value, "")
            End Set
        End Property

        Public Property createLogFlag() As Boolean
            Get
                Return _createLog
            End Get
            Set(ByVal value As Boolean)
                _createLog = value
            End Set
        End Property

        Public WriteOnly Property setCompression() As Boolean
            Set(ByVal value As Boolean)
                _compression = value
            End Set
        End Property

        Public WriteOnly Property setSecurityEncodingMode() As security_mode
            Set(ByVal value As security_mode)
                _securityMode = value
            End Set
        End Property

        ''' <summary>This client's session key: answers come encrypted with it.</summary>
        Public WriteOnly Property setAESKey() As Byte()
            Set(ByVal value As Byte())
                _aesKey = value
            End Set
        End Property

        ''' <summary>The server's session key: requests go encrypted with it.</summary>
        Public WriteOnly Property setServerAESKey() As Byte()
            Set(ByVal value As Byte())
                _serverAESKey = value
            End Set
        End Property

        Public WriteOnly Property setClientX509Encryption() As x509Encryption
            Set(ByVal value As x509Encryption)
                _clientX509 = value
            End Set
        End Property

        Public WriteOnly Property setServerX509Encryption() As x509Encryption
            Set(ByVal value As x509Encryption)
                _serverX509 = value
            End Set
        End Property

        ''' <summary>Seconds to wait for an answer.</summary>
        Public Property Timeout As Integer = 100

        Private ReadOnly Property Encrypting As Boolean
            Get
                Return _securityMode = security_mode.Require_Encryption
            End Get
        End Property

        ''' <summary>Calls the method with named string parameters; the answer's envelope.</summary>
        Public Function WSProcess(ByVal method_name As String, ByVal parameter_names() As String, ByVal parameter_values() As String, ByVal ws_url As String) As XmlDocument
            Dim names = If(parameter_names, New String() {})
            Dim values = If(parameter_values, New String() {})
            Dim parameters As New List(Of KeyValuePair(Of String, String))
            For i = 0 To names.Length - 1
                parameters.Add(New KeyValuePair(Of String, String)(names(i), If(i < values.Length, values(i), "")))
            Next
            Return PostSoap(method_name, parameters, ws_url)
        End Function

        ''' <summary>
        ''' Sends the request document encoded (see the class) and returns the decoded answer
        ''' document.
        ''' </summary>
        Public Function WSProcessWithX64(ByVal method_name As String, ByRef xml_parameter_document As XmlDocument, ByVal ws_url As String, ByVal tokens As String) As XmlDocument
            If Encrypting AndAlso _clientX509 IsNot Nothing Then _clientX509.signXML(xml_parameter_document)
            Dim parameters As New List(Of KeyValuePair(Of String, String)) From {
                New KeyValuePair(Of String, String)("xParameterXML", EncodePayload(xml_parameter_document.OuterXml)),
                New KeyValuePair(Of String, String)("tokens", If(tokens, "")),
                New KeyValuePair(Of String, String)("compressed", If(_compression, "1", "0")),
                New KeyValuePair(Of String, String)("encrypted", If(Encrypting, "1", "0"))}
            Dim envelope = PostSoap(method_name, parameters, ws_url)
            Dim answer As New XmlDocument
            answer.LoadXml(DecodePayload(soapResultsToXMLString(envelope, method_name)))
            Return answer
        End Function

        ''' <summary>Sends the request document as plain XML text; the answer's envelope.</summary>
        Public Function WSDirectProcessWithX64(ByVal method_name As String, ByRef xml_parameter_document As XmlDocument, ByVal ws_url As String, ByVal tokens As String) As XmlDocument
            Dim parameters As New List(Of KeyValuePair(Of String, String)) From {
                New KeyValuePair(Of String, String)("xParameterXML", xml_parameter_document.OuterXml),
                New KeyValuePair(Of String, String)("tokens", If(tokens, ""))}
            Return PostSoap(method_name, parameters, ws_url)
        End Function

        ''' <summary>The method's answer read as a dataset; Nothing when the call or the reading fails.</summary>
        Public Function getSoapRequestAsDataset(ByVal method_name As String, ByVal parameter_names() As String, ByVal parameter_values() As String) As DataSet
            Try
                Dim envelope = WSProcess(method_name, parameter_names, parameter_values, "")
                Return faultZoneXMLToDS(soapResultsToXMLString(envelope, method_name), method_name)
            Catch ex As Exception
                Debug.DisplayError(ex, "clsISOAP.getSoapRequestAsDataset " & method_name)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The text of the answer's &lt;method&gt;Result element; with no method name, of the first
        ''' element whose name ends in "Result". "" when there is none.
        ''' </summary>
        Public Function soapResultsToXMLString(ByVal soap_results As XmlDocument, ByVal method_name As String) As String
            If soap_results Is Nothing Then Return ""
            If Not String.IsNullOrEmpty(method_name) Then
                Dim nodes = soap_results.GetElementsByTagName(method_name & "Result")
                If nodes.Count > 0 Then Return nodes(0).InnerText
            End If
            For Each node As XmlNode In soap_results.GetElementsByTagName("*")
                If node.LocalName.EndsWith("Result", StringComparison.Ordinal) Then Return node.InnerText
            Next
            Return ""
        End Function

        ''' <summary>A dataset (named after the method) read from the XML text of an answer.</summary>
        Public Function faultZoneXMLToDS(ByVal xml_string As String, ByVal method_name As String) As DataSet
            Dim ds As New DataSet(If(String.IsNullOrEmpty(method_name), "NewDataSet", method_name))
            If String.IsNullOrEmpty(xml_string) Then Return ds
            Using reader As New StringReader(xml_string)
                ds.ReadXml(reader)
            End Using
            Return ds
        End Function

        Private Function EncodePayload(ByVal text As String) As String
            Dim data As String
            If _compression Then
                data = xmlCompressionAndEncoding.compressString(text)
            Else
                data = Convert.ToBase64String(Encoding.UTF8.GetBytes(text))
            End If
            If Encrypting Then
                If _serverAESKey Is Nothing Then Throw New System.Security.Cryptography.CryptographicException("No server session key: log in first.")
                data = Convert.ToBase64String(AES_Encryption.AES_EncryptBytes(Convert.FromBase64String(data), _serverAESKey))
            End If
            Return data
        End Function

        Private Function DecodePayload(ByVal data As String) As String
            Dim bytes = Convert.FromBase64String(If(data, ""))
            If Encrypting Then
                If _aesKey Is Nothing Then Throw New System.Security.Cryptography.CryptographicException("No session key: log in first.")
                bytes = AES_Encryption.AES_DecryptBytes(bytes, _aesKey)
            End If
            If _compression Then Return xmlCompressionAndEncoding.decompressString(Convert.ToBase64String(bytes))
            Return Encoding.UTF8.GetString(bytes)
        End Function

        ''' <summary>The SOAP 1.1 request envelope of a call.</summary>
        Public Shared Function BuildEnvelope(ByVal method_name As String, ByVal parameters As IEnumerable(Of KeyValuePair(Of String, String))) As String
            Dim document As New XmlDocument
            Dim envelope = document.CreateElement("soap", "Envelope", ENVELOPE_NAMESPACE)
            document.AppendChild(document.CreateXmlDeclaration("1.0", "utf-8", Nothing))
            document.AppendChild(envelope)
            Dim body = document.CreateElement("soap", "Body", ENVELOPE_NAMESPACE)
            envelope.AppendChild(body)
            Dim method = document.CreateElement(method_name, SOAP_NAMESPACE)
            body.AppendChild(method)
            For Each parameter In parameters
                Dim element = document.CreateElement(parameter.Key, SOAP_NAMESPACE)
                element.InnerText = If(parameter.Value, "")
                method.AppendChild(element)
            Next
            Return document.OuterXml
        End Function

        Private Function PostSoap(ByVal method_name As String, ByVal parameters As IEnumerable(Of KeyValuePair(Of String, String)), ByVal ws_url As String) As XmlDocument
            Dim address = If(String.IsNullOrEmpty(ws_url), _webAddress, ws_url)
            If String.IsNullOrEmpty(address) Then Throw New InvalidOperationException("No web services address is set.")
            Dim request_text = BuildEnvelope(method_name, parameters)
            WriteLog("request " & method_name & " to " & address, request_text)

            Dim request = DirectCast(WebRequest.Create(address), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "text/xml; charset=utf-8"
            request.Headers.Add("SOAPAction", """" & SOAP_NAMESPACE & method_name & """")
            request.Timeout = Timeout * 1000
            Dim body = Encoding.UTF8.GetBytes(request_text)
            request.ContentLength = body.Length
            Using stream = request.GetRequestStream()
                stream.Write(body, 0, body.Length)
            End Using

            Dim answer_text As String
            Try
                Using response = request.GetResponse()
                    Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                        answer_text = reader.ReadToEnd()
                    End Using
                End Using
            Catch ex As WebException When ex.Response IsNot Nothing
                Using reader As New StreamReader(ex.Response.GetResponseStream(), Encoding.UTF8)
                    answer_text = reader.ReadToEnd()
                End Using
                WriteLog("fault " & method_name, answer_text)
                Throw New WebException(FaultText(answer_text, ex.Message), ex, ex.Status, ex.Response)
            End Try
            WriteLog("answer " & method_name, answer_text)

            Dim answer As New XmlDocument
            answer.LoadXml(answer_text)
            Return answer
        End Function

        Private Shared Function FaultText(ByVal answer_text As String, ByVal fallback As String) As String
            Try
                Dim document As New XmlDocument
                document.LoadXml(answer_text)
                Dim fault = document.GetElementsByTagName("faultstring")
                If fault.Count > 0 Then Return fault(0).InnerText
            Catch
            End Try
            Return fallback
        End Function

        Private Sub WriteLog(ByVal title As String, ByVal text As String)
            If Not _createLog Then Exit Sub
            Try
                Dim folder = If(_location = "", AppDomain.CurrentDomain.BaseDirectory, _location)
                File.AppendAllText(Path.Combine(folder, "soap.log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & title & Environment.NewLine & text & Environment.NewLine)
            Catch ex As Exception
                Debug.WriteLine("soap log: " & ex.Message)
            End Try
        End Sub

    End Class

End Namespace
