' Holds the connection, mode, licensing, agent and time-zone settings for a client session and
' routes data requests either to a late-bound PDS object or to a server through the clsISOAP
' helper. Callers set it up through a constructor or inititializePDO, which creates and
' initializes the PDS from a location and stores the connection token, and through setSoapValues
' or the connectToken property, which configure the SOAP helper. validateConnection logs in over
' SOAP; in encrypted web-service mode it builds the session keys and certificates and, on success,
' passes them to the SOAP helper for later calls. The query methods put the token's
' SQL-authentication connection string first in parallel name/value arrays and hand them to
' getList or processGetObjectRequest, so _connectToken must be set before any of them runs.
Imports System.IO
Imports System.Xml

Imports belmemex.util


Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements ICloneable

    ''' <summary>
    ''' The constructor, inititializePDO and setWebPDOConnect assign this field directly; only the
    ''' connectToken property setter also copies the token's URL into the SOAP helper.
    ''' </summary>
    Public _connectToken As Global.belmemex.util.ConnectionToken    'Holds type connection and how to access the underlying database
    ''' <summary>
    ''' Created at construction, so areTSDFieldsValid can read its fields without a null check.
    ''' </summary>
    Public _TSDconnectToken As New ConnectionToken       'Holds Test Setup DB connection
    Private _pdoTimezone As TimeZoneInfo
    ''' <summary>
    ''' Typed as Object, so calls such as initializePds and connect are resolved at run time. Clone
    ''' gives the copy this same reference rather than a new PDS.
    ''' </summary>
    Private _PDS As Object
    ''' <summary>
    ''' Receives the location, web address, SOAP options and, after an encrypted login succeeds, the
    ''' session keys and certificates.
    ''' </summary>
    Private _ISOAP As New clsISOAP


    Private _appMode As AppMode
    Private _licensing As Licensing
    Private _agent As Global.belmemex.util.selection.Agent
    Private _pdoLocation As String
    Private _maxQueryReturnFilter As Integer = 50
    Private _byPassSetPending As Boolean = False

    Private _MCEGoldRef As Object = Nothing 'This will point to the same (instance) thing as the one in the UI_PDO project


    ''' <summary>
    ''' Server's session key, set only by validateConnection after decrypting the login payload with
    ''' the client certificate.
    ''' </summary>
    Private _serverAESKey() As Byte
    ''' <summary>
    ''' Session key generated on each encrypted login and sent to the server under the server
    ''' certificate.
    ''' </summary>
    Private _AESKey() As Byte
    Private _serverX509 As Global.belmemex.util.x509Encryption
    Private _myX509 As Global.belmemex.util.x509Encryption


    Private _BELMEMEX_SITE As String = "000003F0066FD34F"
    ''' <summary>
    ''' Set OAuth Token for Webservices connection.
    ''' </summary>
    Public Sub SetOAuthToken(incoming_token As String)
        ' Writes into the currently held token, so it throws if no token has been assigned yet.
        Me._connectToken.SetOAuthToken = incoming_token

    End Sub

#Region "Properties"
    ''' <summary>
    ''' These getters hand back the stored arrays and certificate objects themselves, so a caller
    ''' that changes an array also changes what this instance uses.
    ''' </summary>
    Public ReadOnly Property getServerAESKey() As Byte()
        Get
            Return _serverAESKey
        End Get
    End Property
    Public ReadOnly Property getAESKey() As Byte()
        Get
            Return _AESKey
        End Get
    End Property
    Public ReadOnly Property getServerX509Encryption() As Global.belmemex.util.x509Encryption
        Get
            Return _serverX509
        End Get
    End Property
    Public ReadOnly Property getClientX509Encryption() As Global.belmemex.util.x509Encryption
        Get
            Return _myX509
        End Get
    End Property

    Public ReadOnly Property getPDOLocation() As String
        Get
            Return _pdoLocation
        End Get
    End Property
    Public WriteOnly Property setLicensing() As Licensing
        Set(ByVal value As Licensing)
            _licensing = value
        End Set
    End Property
    ''' <summary>
    ''' Also pushes the location into the SOAP helper, so Clone gets a configured helper by calling
    ''' this setter.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            _pdoLocation = value
            _ISOAP.setLocation = _pdoLocation
        End Set
    End Property
    Public WriteOnly Property setAppMode() As AppMode
        Set(ByVal value As AppMode)
            _appMode = value
        End Set
    End Property
    Public WriteOnly Property setAgent() As Global.belmemex.util.selection.Agent
        Set(ByVal value As Global.belmemex.util.selection.Agent)
            _agent = value
        End Set
    End Property
    Public WriteOnly Property setBypassLCPending() As Boolean
        Set(ByVal value As Boolean)
            _byPassSetPending = value
        End Set
    End Property
    ''' <summary>
    ''' Reads straight from the agent, so it throws until an agent is set through setAgent,
    ''' inititializePDO or Clone.
    ''' </summary>
    Public ReadOnly Property AgentId() As String
        Get
            Return _agent.agent_uuid
        End Get
    End Property
    Public ReadOnly Property AgentOrgSite() As String
        Get
            Return _agent.agent_org_site
        End Get
    End Property
    Public Property TimeZone() As TimeZoneInfo
        Get
            Return _pdoTimezone
        End Get
        Set(ByVal value As TimeZoneInfo)
            _pdoTimezone = value
        End Set
    End Property

    Public WriteOnly Property setPdsRef() As Object
        Set(ByVal value As Object)
            _PDS = value
        End Set
    End Property
    ''' <summary>
    ''' The setter reads value.URL, so passing Nothing throws before the helper is updated.
    ''' </summary>
    Public Property connectToken() As Global.belmemex.util.ConnectionToken
        Set(ByVal value As Global.belmemex.util.ConnectionToken)
            _connectToken = value
            _ISOAP.setWebAddress = value.URL
        End Set
        Get
            Return _connectToken
        End Get
    End Property

    Public ReadOnly Property bypassLCPending() As Boolean
        Get
            Return _byPassSetPending
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Leaves _PDS and the token unset; Clone uses it and then fills the fields through the
    ''' setters.
    ''' </summary>
    Public Sub New()

    End Sub


    ''' <summary>
    ''' Returns True only when the fields that the test-setup token's mode needs are non-empty. NT
    ''' authentication needs Server and Database, SQL authentication also needs Login and Password,
    ''' and web service needs URL. Any other mode returns False. For example, SQL mode with Password
    ''' "" gives False. In VB a Nothing string equals "", so a missing field counts as empty.
    ''' </summary>
    Function areTSDFieldsValid() As Boolean
        Dim valid_fields As Boolean = False

        Try
            Select Case Me._TSDconnectToken.connectMode
                Case Global.belmemex.util.ConnectionToken.connectionType.NT_Authentication

                    ' The empty Then branch leaves valid_fields False; only the Else branch marks
                    ' the fields valid.
                    If Me._TSDconnectToken.Server = "" Or Me._TSDconnectToken.Database = "" Then
                    Else
                        valid_fields = True
                    End If
                Case Global.belmemex.util.ConnectionToken.connectionType.SQL_Authentication
                    If Me._TSDconnectToken.Server = "" Or Me._TSDconnectToken.Database = "" Or Me._TSDconnectToken.Login = "" Or Me._TSDconnectToken.Password = "" Then
                    Else
                        valid_fields = True
                    End If
                Case Global.belmemex.util.ConnectionToken.connectionType.WebService
                    If Me._TSDconnectToken.URL = "" Then
                    Else
                        valid_fields = True
                    End If
            End Select
        Catch ex As Exception
            valid_fields = False
        End Try

        Return valid_fields

    End Function

    '***************************************************************************************************************
    ' Constructors
    '
    Public Sub New(ByVal pdo_dll_location As String, ByVal connection_token As ConnectionToken)
        ' The URL is not pushed into the SOAP helper here; set the connectToken property or call
        ' setSoapValues for that.
        Me._connectToken = connection_token
        Me._pdoLocation = pdo_dll_location
        Me._PDS = New PDS
        Me._PDS.initializePds(pdo_dll_location)
        Return
    End Sub

    ''' <summary>
    ''' Each argument is applied only when it differs from its sentinel: -1 for app mode and time
    ''' zone, Nothing for licensing, agent and token, "" for location. Omitted arguments therefore
    ''' keep the current values. A non-empty location always replaces _PDS with a newly initialized
    ''' instance.
    ''' </summary>
    Public Sub inititializePDO(Optional current_app_mode As Global.belmemex.util.AppMode = -1, Optional currrent_license As Licensing = Nothing,
                               Optional current_agent As Global.belmemex.util.selection.Agent = Nothing, Optional ByVal pdl_location As String = "", Optional ByVal conn_token As Global.belmemex.util.ConnectionToken = Nothing,
                               Optional timezone_info As Object = -1, Optional set_soap_properties As Boolean = False, Optional soap_web_address As String = "",
                               Optional create_soap_log As Boolean = False, Optional compress_soap_calls As Boolean = True, Optional soap_web_security As Integer = 0)
        If Not conn_token Is Nothing Then
            Me._connectToken = conn_token
        End If

        If Not current_app_mode = -1 Then
            Me._appMode = current_app_mode
        End If

        If Not currrent_license Is Nothing Then
            Me._licensing = currrent_license
        End If

        If Not (current_agent Is Nothing) Then
            Me._agent = current_agent
        End If

        If Not pdl_location = "" Then
            Me._pdoLocation = pdl_location
            Me._PDS = New PDS
            Me._PDS.initializePds(pdl_location)
        End If

        ' The TypeOf test runs first, and OrElse stops there for a TimeZoneInfo, so the late-bound
        ' comparison with -1 is only made for other values.
        If TypeOf timezone_info Is TimeZoneInfo OrElse Not timezone_info = -1 Then
            Me._pdoTimezone = timezone_info
        End If

        If set_soap_properties Then
            ' SOAP settings change only when set_soap_properties is True; the other soap_*
            ' arguments are ignored otherwise.
            Call setSoapValues(soap_web_address, create_soap_log, compress_soap_calls, soap_web_security)
        End If
    End Sub
    ''' <summary>
    ''' Resets only the location and PDS; mode, licensing, agent and token are left as they are.
    ''' </summary>
    Public Sub inititializePDO(ByVal pdo_dll_location As String)
        Me._pdoLocation = pdo_dll_location
        Me._PDS = New PDS
        Me._PDS.initializePds(pdo_dll_location)
    End Sub

    ''' <summary>
    ''' This function allows the caller to make a copy of the currently running pdo without having to reinitialize it.
    ''' </summary>
    ''' <returns>A clone of the running pdo for your use</returns>
    ''' <remarks>You must cast this object coming back before using it: PDO_Connection = CType(Me.pdo.Clone, PDL.belmemex.pdl.PDL)</remarks>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy shares this instance's PDS object and gets the same mode, licensing, agent and
        ' location. The connection token, time zone, bypass flag, keys, certificates and SOAP
        ' settings are not copied, so the clone's SOAP helper starts with only the location. On
        ' any error the exception is shown and Nothing is returned.
        Try
            Dim new_pdl As New PDL
            new_pdl.setPdsRef = Me._PDS
            new_pdl.setAppMode = Me._appMode
            new_pdl.setLicensing = Me._licensing
            new_pdl.setAgent = Me._agent
            new_pdl.setLocation = Me._pdoLocation
            Return new_pdl
        Catch ex As Exception
            Call Global.belmemex.util.Debug.DisplayError(ex, "")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Only the reference is stored; ByRef does not let this class reassign the caller's variable
    ''' later.
    ''' </summary>
    Public Sub setMCEGoldRef(ByRef mcegold_ref As Object)
        _MCEGoldRef = mcegold_ref
    End Sub

    Public Sub setSoapValues(ByVal soap_web_address As String, ByVal create_soap_log As Boolean, ByVal compress_soap_calls As Boolean,
                                                 ByVal soap_web_security As Integer)
        Me._ISOAP.setSoapValues(soap_web_address, create_soap_log, compress_soap_calls, soap_web_security)
    End Sub

#Region "mode check"

    ''' <summary>
    ''' True for stand-alone local, field-tester local and field-tester network modes; site server
    ''' and any other mode give False.
    ''' </summary>
    Private Function HasLocalDB() As Boolean
        If isLocal() Or isFieldTesterNetwork() Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function isLocal() As Boolean
        If isStandAlone() Then
            Return True
        ElseIf isFieldTesterLocal() Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function isStandAlone() As Boolean
        If _appMode = AppMode.STAND_ALONE_LOCAL Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function isFieldTesterNetwork() As Boolean
        If _appMode = AppMode.FIELD_TESTER_NETWORK Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function isFieldTesterLocal() As Boolean
        If _appMode = AppMode.FIELD_TESTER_LOCAL Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function isServer() As Boolean
        If _appMode = AppMode.SITE_SERVER Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Both values come from the licensing object, so they throw until setLicensing or
    ''' inititializePDO has supplied one.
    ''' </summary>
    Private Function EnterpriseId() As Integer
        Return _licensing.EnterpriseID
    End Function
    Private Function SerialNumber() As Integer
        Return _licensing.SerialNumber
    End Function

#End Region


#Region " Login "

    ''' <summary>
    ''' Delegates to the PDS object at run time. Throw (ex) rethrows the same exception, which in
    ''' .NET restarts its stack trace at this method.
    ''' </summary>
    Public Function connect(ByVal connection_string As String) As Boolean
        Try

            Return _PDS.connect(connection_string)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    Public Sub setWebUI(ByRef ui_ref As Object)
        Try
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' The URL is not forwarded to the SOAP helper, unlike the connectToken setter.
    ''' </summary>
    Public Sub setWebPDOConnect(ByRef connect_token As ConnectionToken)
        Try
            Me._connectToken = connect_token
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the credentials and session data as one validateConnection SOAP request and reads back
    ''' a DataSet with results, Message and payload. Returns True only for a non-empty results code
    ''' other than -2, -1 or 0. results_str and login_error_string are filled whenever a reply is
    ''' parsed, even when the login fails.
    ''' </summary>
    Public Function validateConnection(ByVal user_name As String, ByVal password As String, ByVal app_mode As Integer, ByVal enterprise_id As String, ByRef agent_dataset As DataSet, ByVal serial_number As String,
                                       ByVal ui_start_mode As String, ByVal agent_login_method As String, ByRef results_str As String, ByRef login_error_string As String) As Boolean
        Dim parm(7) As String
        Dim values(7) As String
        Dim retVal As Boolean = False
        Dim returned_results As String = ""
        Dim returned_message As String = ""

        Dim AESKey As String = ""
        Dim encrypted_session_aes_key As String = ""
        Dim serverAESKey As String = ""


        Dim request As XmlDocument
        Dim results As XmlDocument
        Dim result As XmlNode
        Dim tmp_ds As New DataSet

        Try
            ' Encryption is used only when the token is for web services and also requires
            ' encryption. And evaluates both operands; the same test is repeated before signing
            ' and before decryption.
            If _connectToken.isWebServices And _connectToken.securityType = ConnectionToken.security_mode.Require_Encryption Then
                Try
                    ' Certificates are rebuilt from the token on every login, replacing those of
                    ' any earlier session.
                    _serverX509 = New x509Encryption(_connectToken.serverX509Certificate)
                    _myX509 = New x509Encryption(_connectToken.clientX509Certificate)

                    'have to figure out which mode we'll be running in so we encrpt what fields we need
                    _AESKey = AES_Encryption.GenerateEncryptionKey(_connectToken.AESKeySize)

                    'Encrypt the session key, userName and password using Server's X509 Public Key
                    AESKey = Convert.ToBase64String(_AESKey)
                    encrypted_session_aes_key = _serverX509.Encrypt(AESKey)

                    ' With login method "2" the user name and password go out unchanged, and
                    ' errors in this block are ignored.
                    If agent_login_method <> "2" Then
                        user_name = _serverX509.Encrypt(user_name)
                        password = _serverX509.Encrypt(password)
                    End If


                Catch ex As Exception
                    ' ignoring any error when we have a NT type of authentication
                    If agent_login_method <> "2" Then
                        ' The rethrow lands in the outer Catch, so validateConnection returns
                        ' False.
                        Throw
                    End If
                End Try
            Else
                ' Without encryption the payload slot carries "-1" in place of an encrypted key.
                encrypted_session_aes_key = "-1"
            End If

            'standard set of parameters for validateConnection
            parm(0) = "userName"
            ' Both arrays are dimensioned 7, which gives eight slots, and indexes 0 through 7 are
            ' all filled in this order. app_mode is converted implicitly from Integer to String.
            values(0) = user_name
            parm(1) = "password"
            values(1) = password
            parm(2) = "appMode"
            values(2) = app_mode
            parm(3) = "entID"
            values(3) = enterprise_id
            parm(4) = "serialNumber"
            values(4) = serial_number
            parm(5) = "UIStartMode"
            values(5) = ui_start_mode

            parm(6) = "payload"
            values(6) = encrypted_session_aes_key
            parm(7) = "agentLoginMethod"
            values(7) = agent_login_method

            request = buildInterfaceReqXML("belmemex_interface", "validateConnection",
                                   parm, values)

            'Before we send this function to the server we have to sign it if using x509 encryption
            If _connectToken.isWebServices And _connectToken.securityType = ConnectionToken.security_mode.Require_Encryption Then
                ' The request is signed with the client certificate after it is fully built and
                ' before it is sent.
                Call _myX509.signXML(request)
            End If

            results = _ISOAP.runSoapClsProcessInterface("validateConnection",
                                                        request, "", "")
            ' The response element's first child holds DataSet XML as text. If the element is
            ' missing, Item(0) is Nothing, the next line throws and the method returns False.
            result = results.GetElementsByTagName("validateConnectionResponse").Item(0)
            tmp_ds.ReadXml(New XmlTextReader(New StringReader(result.ChildNodes(0).InnerText)))

            ' Only the first row of the first table is read; a missing row or column throws and
            ' gives False.
            With tmp_ds.Tables(0).Rows(0)
                returned_results = .Item("results")
                returned_message = .Item("Message")
                serverAESKey = .Item("payload")
            End With

            'for the response from the server, the payload comes back x509 encrypted and the rest comes back with aes_key encryption
            If _connectToken.isWebServices And _connectToken.securityType = ConnectionToken.security_mode.Require_Encryption Then
                ' Order matters: the payload is decrypted with the client certificate and
                ' Base64-decoded into the server key before the message is AES-decrypted with this
                ' session's key.
                serverAESKey = _myX509.Decrypt(serverAESKey)
                _serverAESKey = Convert.FromBase64String(serverAESKey)
                returned_message = AES_Encryption.AES_Decrypt(returned_message, _AESKey, "")
            End If

            login_error_string = returned_message
            results_str = returned_results

            ' Example: a reply with results "7" goes to Case Else and succeeds, "0" fails, and ""
            ' fails through the empty-string check.
            Select Case returned_results
                Case "-2" 'validated but no agent account record
                    retVal = False
                Case "-1" 'failed to validate
                    retVal = False
                Case "0" 'No enterprise license is available
                    retVal = False
                Case Else
                    If returned_results = "" Then
                        'failed no password, username or other error that does not return str properly
                    Else
                        If _connectToken.isWebServices And _connectToken.securityType = ConnectionToken.security_mode.Require_Encryption Then
                            ' The keys and certificates reach the SOAP helper only after a
                            ' successful login, so later calls are encrypted only from then on.
                            Me._ISOAP.setSoapAESKeys(Me._serverAESKey, Me._AESKey)
                            Me._ISOAP.setSoapx509Encryption(Me._serverX509, Me._myX509)
                        End If

                        ' On success the decrypted message is parsed as the agent DataSet.
                        ' agent_dataset must already be an instance; if it is Nothing this throws
                        ' and returns False, although the SOAP helper already holds the new keys.
                        agent_dataset.ReadXml(New XmlTextReader(New StringReader(returned_message)))
                        retVal = True
                    End If
            End Select

        Catch ex As Exception
            ' Any failure, including a parse error, gives False; ByRef outputs not yet assigned
            ' keep their old values.
            retVal = False
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' A single placeholder parameter pair is sent. database_version is set only when the reply
    ''' parses, and any failure returns False without touching it.
    ''' </summary>
    Function getWebServicesMCEGoldVersion(ByRef database_version As String) As Boolean
        Dim parm(0) As String
        Dim values(0) As String

        Dim retVal As Boolean = False
        Dim req As XmlDocument
        Dim res As XmlDocument
        Dim temp_ds As New DataSet
        Dim result As XmlNode

        Try
            parm(0) = "filler"
            values(0) = "filler"
            req = buildInterfaceReqXML("belmemex_interface", "getWebServicesMCEGoldVersion",
                                       parm, values)
            res = Me._ISOAP.runSoapClsProcessInterface("getWebServicesMCEGoldVersion",
                                                       req, "", "")
            ' Unlike the next two calls, this one looks for a ...Response element; each tag name
            ' must match the server's reply exactly.
            result = res.GetElementsByTagName("getWebServicesMCEGoldVersionResponse").Item(0)
            temp_ds.ReadXml(New XmlTextReader(New StringReader(result.ChildNodes(0).InnerText)))

            With temp_ds.Tables(0).Rows(0)
                database_version = .Item("mcegold_version")
            End With

            retVal = True
        Catch ex As Exception
            retVal = False
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Same request pattern as the version call; return_authentication_mode comes from the first
    ''' row's authentication_mode column.
    ''' </summary>
    Function getLogInAuthenticationMode(ByRef return_authentication_mode As String) As Boolean
        Dim parm(0) As String
        Dim values(0) As String

        Dim retVal As Boolean = False
        Dim req As XmlDocument
        Dim res As XmlDocument
        Dim temp_ds As New DataSet
        Dim result As XmlNode

        Try
            parm(0) = "filler"
            values(0) = "filler"
            req = buildInterfaceReqXML("belmemex_interface", "getLogInAuthenticationMode",
                                       parm, values)
            res = Me._ISOAP.runSoapClsProcessInterface("getLogInAuthenticationMode",
                                                       req, "", "")
            result = res.GetElementsByTagName("getLogInAuthenticationModeResult").Item(0)
            temp_ds.ReadXml(New XmlTextReader(New StringReader(result.ChildNodes(0).InnerText)))

            With temp_ds.Tables(0).Rows(0)
                return_authentication_mode = .Item("authentication_mode")
            End With

            retVal = True
        Catch ex As Exception
            retVal = False
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Returns the parsed reply with its first table renamed oauth_settings, or Nothing if the
    ''' call, parsing or renaming fails.
    ''' </summary>
    Function getOathSettings() As DataSet
        Dim parm(0) As String
        Dim values(0) As String
        Dim oauth_settings_ds As DataSet = Nothing

        Dim req As XmlDocument
        Dim res As XmlDocument
        Dim temp_ds As New DataSet
        Dim result As XmlNode

        Try
            parm(0) = "filler"
            values(0) = "filler"
            req = buildInterfaceReqXML("belmemex_interface", "getOathSettings",
                                       parm, values)
            res = Me._ISOAP.runSoapClsProcessInterface("getOathSettings",
                                                       req, "", "")
            result = res.GetElementsByTagName("getOathSettingsResult").Item(0)
            oauth_settings_ds = New DataSet
            oauth_settings_ds.ReadXml(New XmlTextReader(New StringReader(result.ChildNodes(0).InnerText)))
            oauth_settings_ds.Tables(0).TableName = "oauth_settings"
        Catch ex As Exception
            oauth_settings_ds = Nothing
        End Try


        Return oauth_settings_ds
    End Function

#End Region

#Region " Site Segment "

    ''' <summary>
    ''' Each template getter sends only the SQL-authentication connection string. Errors are
    ''' swallowed, so a failed call returns the empty DataSet created on the first line. This one
    ''' goes through processGetObjectRequest; the getters below use getList.
    ''' </summary>
    Public Function getSegmentTemplate() As DataSet
        Dim retDSet As New DataSet
        Dim sparm() As String = {"sConnectToken"}
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString}
        ' Passed in the argument position where the segment queries pass row_count.
        Dim stopDate As String = ""

        Try
            retDSet = processGetObjectRequest("getSegmentTemplate", sparm, svalue, stopDate, Nothing, "")
        Catch ex As Exception
        End Try
        Return retDSet
    End Function

    Public Function getEnterpriseTemplate() As DataSet
        Dim retDSet As New DataSet
        Dim sparm() As String = {"sConnectToken"}
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString}
        Dim stopDate As String = ""

        Try
            retDSet = getList("getEnterpriseTemplate", sparm, svalue, stopDate, Nothing, "")
        Catch ex As Exception
        End Try
        Return retDSet
    End Function

    Public Function getSiteTemplate() As DataSet
        Dim retDSet As New DataSet
        Dim sparm() As String = {"sConnectToken"}
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString}
        Dim stopDate As String = ""

        Try
            retDSet = getList("getSiteTemplate", sparm, svalue, stopDate, Nothing, "")
        Catch ex As Exception
        End Try
        Return retDSet
    End Function

    Public Function getSiteDatabaseTemplate() As DataSet
        Dim retDSet As New DataSet
        Dim sparm() As String = {"sConnectToken"}
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString}
        Dim stopDate As String = ""

        Try
            retDSet = getList("getSiteDatabaseTemplate", sparm, svalue, stopDate, Nothing, "")
        Catch ex As Exception
        End Try
        Return retDSet
    End Function

    Public Function getSiteTypeTemplate() As DataSet
        Dim retDSet As New DataSet
        Dim sparm() As String = {"sConnectToken"}
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString}
        Dim stopDate As String = ""

        Try
            retDSet = getList("getSiteTypeTemplate", sparm, svalue, stopDate, Nothing, "")
        Catch ex As Exception
        End Try
        Return retDSet
    End Function


    ''' <summary>
    ''' Calls getSegmentListByType with fixed values for sg_db_site, sg_db_id and sg_type_code.
    ''' Unlike the template getters, it returns Nothing on error.
    ''' </summary>
    Public Function getSegmentTypeList(Optional ByVal site_code As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim out_ds As New DataSet

        Try
            out_ds = getSegmentListByType(site_code, "0000000000000000", "0", "0", count_only, row_count)

        Catch ex As Exception
            out_ds = Nothing
        End Try

        Return out_ds


    End Function

    'when passed a non-null site_code, returns all site types at specified site.
    'when passed a non-null sg_db_site, returns site type for specified sg_db_site, sg_db_id.
    'when passed a non-null sg_type_code, returns segements with that code.
    Public Function getSegmentListByType(Optional ByVal site_code As String = "", Optional ByVal sg_db_site As String = "", _
                                         Optional ByVal sg_db_id As String = "", Optional ByVal sg_type_code As String = "", _
                                         Optional ByVal count_only As Boolean = False, _
                                         Optional ByRef row_count As String = "") As DataSet

        Dim retDSet As DataSet = Nothing
        Dim sparm() As String = {"sConnectToken", "site_code", "sg_db_site", "sg_db_id", "sg_type_code", "count_only"}
        ' convertCountOnly turns the Boolean into the string form the request expects; row_count
        ' is passed ByRef through getList.
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString, site_code, sg_db_site, sg_db_id, sg_type_code, convertCountOnly(count_only)}

        Try
            ' A failure leaves retDSet as Nothing, so callers must check for Nothing rather than
            ' an empty set.
            retDSet = getList("getSegment", sparm, svalue, row_count, Nothing, "")
        Catch ex As Exception
        End Try

        Return retDSet
    End Function

    Public Function getSegment(ByVal segment_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim retDSet As DataSet = Nothing
        Dim sparm() As String = {"sConnectToken", "segment_uuid", "count_only"}
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_uuid, convertCountOnly(count_only)}

        Try
            ' Uses processGetObjectRequest, while getSegmentOnSite sends the same three parameters
            ' through getList under a different request name.
            retDSet = processGetObjectRequest("getSegment", sparm, svalue, row_count, Nothing, "")
        Catch ex As Exception
        End Try

        Return retDSet
    End Function
    Public Function getSegmentOnSite(ByVal segment_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim retDSet As DataSet = Nothing
        Dim sparm() As String = {"sConnectToken", "segment_uuid", "count_only"}
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_uuid, convertCountOnly(count_only)}

        Try
            retDSet = getList("getSegmentOnSite", sparm, svalue, row_count, Nothing, "")
        Catch ex As Exception
        End Try

        Return retDSet
    End Function


    Public Function getSegmentOnSiteViaSiteList(ByVal site_code_list As String, Optional ByVal is_virtual As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
        Dim retDSet As DataSet = Nothing
        Dim sparm() As String = {"sConnectToken", "site_code_list", "is_virtual", "count_only"}
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString, site_code_list, is_virtual, convertCountOnly(count_only)}

        Try
            ' Sends the same getSegmentOnSite request name as getSegmentOnSite, but with
            ' site_code_list and is_virtual in place of segment_uuid.
            retDSet = getList("getSegmentOnSite", sparm, svalue, row_count, Nothing, "")
        Catch ex As Exception
        End Try

        Return retDSet
    End Function

    ''' <summary>
    ''' Unlike the other getters, this one rethrows errors. After fetching, it post-processes the
    ''' data_value column only when the first table has that column and at least one row.
    ''' </summary>
    Public Function getSegmentRTConfigs(ByVal segment_site As String,
                                        ByVal segment_uuid As String,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
        Dim sparm() As String = {"sConnectToken", "segment_site", "segment_uuid", "count_only"}
        Dim svalue() As String = {_connectToken.GetSqlAuthenticationConnectionString, segment_site, segment_uuid, convertCountOnly(count_only)}

        Try
            Dim segment_rt_configs_dataset As New DataSet


            segment_rt_configs_dataset = getList("getSegmentRTConfigs", sparm, svalue, row_count, Nothing, "")

            If General.isValidDataset(segment_rt_configs_dataset) Then
                If segment_rt_configs_dataset.Tables(0).Columns.Contains("data_value") Then
                    If segment_rt_configs_dataset.Tables(0).Rows.Count > 0 Then
                        ' Only the first row decides the branch. A non-empty value there decrypts
                        ' the whole column; an empty one makes createNewStringColumn rebuild it
                        ' instead.
                        If segment_rt_configs_dataset.Tables(0).Rows(0)("data_value").ToString <> "" Then
                            Call decryptDataColumn(segment_rt_configs_dataset, "data_value", "")
                        Else
                            Call createNewStringColumn(segment_rt_configs_dataset, "data_value", True)
                        End If
                        ' Marks the rows unchanged, so the edits made here are not reported as
                        ' pending changes by DataSet.GetChanges.
                        segment_rt_configs_dataset.AcceptChanges()
                    End If
                End If
            End If

            Return segment_rt_configs_dataset
        Catch ex As Exception

            Throw (ex)

        End Try
    End Function

    ''' <summary>
    ''' An empty first table returns True without contacting the database. A Nothing dataset, or one
    ''' with no tables, throws, and the exception is rethrown to the caller.
    ''' </summary>
    Public Function removeSegmentRTConfigs(ByRef segment_rt_configs_dataset As DataSet) As Boolean
        Try
            If segment_rt_configs_dataset.Tables(0).Rows.Count > 0 Then
                Return removeFromDB("removeSegmentRTConfigs", segment_rt_configs_dataset)
            Else
                Return True
            End If

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function


#End Region

End Class
End Namespace
