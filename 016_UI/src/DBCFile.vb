' Loads one XML configuration file into an in-memory DataSet and turns its tables into connection
' tokens, the last login selection and application flags. The constructor reads the file once.
' Every getter and setter then works on that DataSet, and changes reach disk only when SaveFile or
' SaveConnectionSelection writes it back as Unicode-encoded XML. Most accessors read row 0 of
' their table, so each settings table needs at least one row. Login defaults also draw on
' My.Settings, whose saved values take precedence over the file's lastselection row.
Imports ZenroLin.DataSetFilesDS
Imports ZenroLin.SystemPreferencesDS
Imports belmemex.util
Imports System.IO
Imports System.Data.SqlClient
Imports belmemex.entities

Public Class DBCFile

    ''' <summary>
    ''' The single in-memory copy of the whole file. All members read and change it, so edits are
    ''' lost unless a save method runs afterwards.
    ''' </summary>
    Private _loginDS As DataSet
    ''' <summary>
    ''' Built once in the constructor. The parameterless SaveFile and SaveConnectionSelection both
    ''' write back to this path.
    ''' </summary>
    Private _mdbConfigPath As String
    Private Const _fileName As String = "mcegold.dbc"

    Public Sub New(file_directory_path As String)
        _mdbConfigPath = Path.Combine(file_directory_path, _fileName)
        ReadFile(_mdbConfigPath)
    End Sub

    ''' <summary>
    ''' Tries the Unicode-encoded reader first. When that reader reports False, the other encoded
    ''' reader fills a MemoryStream, and ReadXml parses the stream into the same DataSet.
    ''' </summary>
    Private Sub ReadFile(file_full_path As String)
        _loginDS = New DataSet
        If General.GetUnicodeEncodedXMLFile(file_full_path, _loginDS) = False Then
            Dim cryptDBC = New MemoryStream
            General.getEncodedXMLFile(_mdbConfigPath, cryptDBC)
            _loginDS.ReadXml(cryptDBC)
        End If
    End Sub

    Public Function SaveFile() As Boolean
        Return SaveFile(_mdbConfigPath)
    End Function

    Public Function SaveFile(file_full_path As String) As Boolean
        ' GetXml serialises the data without a schema, so columns added at run time (display_mode,
        ' isEAC, LogonToken and others) are written as ordinary elements.
        Dim newXML = _loginDS.GetXml
        Return General.WriteUnicodeEncodedXmlFile(newXML, file_full_path)
    End Function

    ''' <summary>
    ''' Uses the first localserver row with fixed settings: SQL type, SSL flag True, port "1433",
    ''' empty alias, unspecified security, no certificates, and the values 1 and 15. It throws if
    ''' the table is absent or has no rows.
    ''' </summary>
    Public Function LocalServerConnectionToken() As ConnectionToken
        Dim tableRow = _loginDS.Tables("localserver").Rows(0)

        Return New ConnectionToken(ConnectionToken.connectionType.isSQL,
                                  tableRow("userid"),
                                  tableRow("password"),
                                  tableRow("server"),
                                  tableRow("database"),
                                  True, "1433", "",
                                  ConnectionToken.security_mode.Unspecified,
                                  Nothing,
                                  Nothing,
                                  1, 15)
    End Function

    ''' <summary>
    ''' Each bus accessor returns "" when the file has no bus table, so an empty result means no bus
    ''' settings exist. When the table is present, row 0 must exist, and ToString turns a DBNull
    ''' cell into "".
    ''' </summary>
    Public Function AzureBusAddress() As String
        If _loginDS.Tables.Contains("bus") Then
            Dim tableRow = _loginDS.Tables("bus").Rows(0)
            Return tableRow("address").ToString
        Else
            Return ""
        End If
    End Function

    Public Function AzureBusSenderTopic() As String
        If _loginDS.Tables.Contains("bus") Then
            Dim tableRow = _loginDS.Tables("bus").Rows(0)
            Return tableRow("sender_topic").ToString
        Else
            Return ""
        End If
    End Function

    Public Function AzureBusReceiverTopic() As String
        If _loginDS.Tables.Contains("bus") Then
            Dim tableRow = _loginDS.Tables("bus").Rows(0)
            Return tableRow("receiver_topic").ToString
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' ETC mode looks for mcegold_local; every other mode looks for mcegold_ft. Server and database
    ''' come from the matching row, and so do userid and password. A
    ''' missing userid column gives "sa", and a missing password column asks SQLSMO_Interface for
    ''' the server's default. With no match or on any error, this returns an empty ConnectionToken,
    ''' never Nothing.
    ''' </summary>
    Public Function GetLocalServerLogin(application_mode As AppMode) As ConnectionToken
        Dim to_return = New ConnectionToken
        Try
            Dim looking_database As String
            If application_mode = AppMode.ETC Then
                looking_database = "mcegold_local"
            Else
                looking_database = "mcegold_ft"
            End If
            Dim localServers = _loginDS.Tables("localserver").Select("database = '" & looking_database.ToLower & "'")
            If localServers.Length > 0 Then

                ' When several rows match, only the first is used.
                Dim serverRow = localServers(0)
                Dim userid As String
                Dim password As String
                If _loginDS.Tables("localserver").Columns.Contains("userid") Then
                    userid = serverRow("userid")
                Else
                    userid = "sa"
                End If

                If _loginDS.Tables("localserver").Columns.Contains("password") Then
                    password = serverRow("password")
                Else
                    Dim sqlInterface As New Global.belmemex.util.SQLSMO_Interface
                    password = sqlInterface.getMCEGoldEEDefaultPassword(serverRow("server"))
                End If

                to_return = New ConnectionToken(ConnectionToken.connectionType.isSQL,
                                                userid,
                                                password,
                                                serverRow("server"),
                                                serverRow("database"),
                                                True, "1433", "",
                                                ConnectionToken.security_mode.Unspecified,
                                                Nothing,
                                                Nothing,
                                                1, 15)
                serverRow = Nothing
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        Return to_return
    End Function

    ''' <summary>
    ''' Builds a token holding only Database, Login and Password, to prefill a login. Each field
    ''' comes from My.Settings when that value is non-empty, otherwise from row 0 of lastselection.
    ''' The saved setting password is decrypted with SimpleAES, while the file's password column is
    ''' used as stored. A missing password column gives "".
    ''' </summary>
    Public Function GetLastSelectionConnectionInformation() As ConnectionToken
        Dim to_return = New ConnectionToken
        Dim AESObjext = New SimpleAES
        With to_return

            ' Each field is chosen on its own, so one token can combine a database from the
            ' settings with a login from the file.
            If String.IsNullOrEmpty(My.Settings.LastLoginDatabase) = False Then
                .Database = My.Settings.LastLoginDatabase
            Else
                .Database = _loginDS.Tables("lastselection").Rows(0)("databasealias")
            End If

            If String.IsNullOrEmpty(My.Settings.LastLoginName) = False Then
                .Login = My.Settings.LastLoginName
            Else
                .Login = _loginDS.Tables("lastselection").Rows(0)("username")
            End If

            If String.IsNullOrEmpty(My.Settings.LastLoginPassword) = False Then
                .Password = AESObjext.DecryptString(My.Settings.LastLoginPassword)
            Else
                If _loginDS.Tables("lastselection").Columns.Contains("password") Then
                    .Password = _loginDS.Tables("lastselection").Rows(0)("password")
                Else
                    .Password = ""
                End If
            End If
        End With
        Return to_return
    End Function

    ''' <summary>
    ''' Writes the current DataSet to the load path, then copies the lastselection row into
    ''' My.Settings. The password is encrypted and stored only when non-empty, so an empty entry
    ''' keeps the earlier saved password. Errors are logged and shown as a translated message, not
    ''' thrown.
    ''' </summary>
    Public Sub SaveConnectionSelection(password_text As String)
        Try
            Dim aesObject = New SimpleAES
            Dim newXML = _loginDS.GetXml
            ' The file is written before the settings are copied, so values set through
            ' SelectedUsername, SelectedAlias, SaveSelectedDisplayMode and
            ' SaveUserAuthenticationMode must be set before this call.
            General.WriteUnicodeEncodedXmlFile(newXML, _mdbConfigPath)
            With My.Settings
                .LastLoginName = _loginDS.Tables("lastselection").Rows(0)("username")
                If String.IsNullOrEmpty(password_text) = False Then
                    .LastLoginPassword = aesObject.EncryptToString(password_text)
                End If
                .LastLoginDatabase = _loginDS.Tables("lastselection").Rows(0)("databasealias")
                If _loginDS.Tables("lastselection").Columns.Contains("display_mode") Then
                    .LastLoginDisplayMode = _loginDS.Tables("lastselection").Rows(0)("display_mode")
                End If

            End With
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(MultiLang.Translate("Error Updating Login File"), MultiLang.Translate("Login"))

        End Try
    End Sub

    ''' <summary>
    ''' Adds the display_mode column on first use, so files without it can hold the choice. The
    ''' value stays in memory until a save, and row 0 must exist.
    ''' </summary>
    Public Sub SaveSelectedDisplayMode(display_mode_id As Integer)
        If Not _loginDS.Tables("lastselection").Columns.Contains("display_mode") Then
            _loginDS.Tables("lastselection").Columns.Add(New DataColumn("display_mode"))
        End If
        _loginDS.Tables("lastselection").Rows(0)("display_mode") = display_mode_id
    End Sub

    ''' <summary>
    ''' Same pattern as SaveSelectedDisplayMode, for the user_authentication_mode column.
    ''' </summary>
    Public Sub SaveUserAuthenticationMode(user_authentication_mode As String)
        If Not _loginDS.Tables("lastselection").Columns.Contains("user_authentication_mode") Then
            _loginDS.Tables("lastselection").Columns.Add(New DataColumn("user_authentication_mode"))
        End If
        _loginDS.Tables("lastselection").Rows(0)("user_authentication_mode") = user_authentication_mode
    End Sub

    ''' <summary>
    ''' Returns "0" when the column was never added. When it exists, a DBNull cell gives "" through
    ''' ToString.
    ''' </summary>
    Public Function getUserAuthenticationMode() As String
        Dim authentication_mode = "0" 'general
        If _loginDS.Tables("lastselection").Columns.Contains("user_authentication_mode") Then
            authentication_mode = _loginDS.Tables("lastselection").Rows(0)("user_authentication_mode").ToString
        End If
        Return authentication_mode
    End Function

    ''' <summary>
    ''' Builds one token for each connectionstring row that has a non-empty alias, and returns an
    ''' empty list when the table is absent. Rows whose isSQL value equals isWeb go through a
    ''' certificate check only if a local_security table exists. Such a row is dropped when a
    ''' matching local_security row yields a missing certificate or throws.
    ''' </summary>
    Public Function GetConnections() As List(Of ConnectionToken)
        Dim to_return = New List(Of ConnectionToken)
        If _loginDS.Tables("connectionstring") IsNot Nothing Then
            Dim connectionRows = _loginDS.Tables("connectionstring").Select("alias not is null")

            For Each connect_string In connectionRows
                ' Defaults are SSL on, an empty port and security 0. A usePort value of "1" turns
                ' SSL off.
                Dim useSSL = True
                Dim port = ""
                Dim sql_security = 0
                If _loginDS.Tables("connectionstring").Columns.Contains("usePort") Then
                    If Not connect_string("usePort") Is System.DBNull.Value Then
                        If connect_string("usePort") = "1" Then useSSL = False
                    End If
                End If
                If Not connect_string("port") Is System.DBNull.Value Then port = connect_string("port")

                If _loginDS.Tables("connectionstring").Columns.Contains("security") Then sql_security = connect_string("security")
                If connect_string("alias") IsNot System.DBNull.Value Then
                    If connect_string("alias") <> "" Then
                        Dim sender_certificate As System.Security.Cryptography.X509Certificates.X509Certificate2 = Nothing
                        Dim receiver_certificate As System.Security.Cryptography.X509Certificates.X509Certificate2 = Nothing
                        Dim key_size = 1
                        Dim logonSecurityOK As Boolean = True

                        ' When no local_security row matches the web server URL, logonSecurityOK
                        ' stays True, and the token is built without certificates and with key
                        ' size 1.
                        If _loginDS.Tables.Contains("local_security") Then 'test to determine there is local security
                            If connect_string("isSQL") = ConnectionToken.connectionType.isWeb Then
                                Dim localSecurity = _loginDS.Tables("local_security").Select("web_url='" & connect_string("server") & "'")
                                Try
                                    If localSecurity.Length > 0 Then
                                        Dim tempLocalSecurity = localSecurity(0)
                                        ' With location_type "0", the receiver certificate is
                                        ' looked up by subject. With "1", it is loaded from a file
                                        ' path remapped by getRelativeX509CertificatePath, using
                                        ' the stored password. Any other value leaves it Nothing,
                                        ' which then fails the check below.
                                        If tempLocalSecurity("location_type") = "0" Then
                                            receiver_certificate = x509Encryption.GetX509Certificate(tempLocalSecurity("certificate_subject"))
                                        ElseIf tempLocalSecurity("location_type") = "1" Then 'file security
                                            Dim errorMsg As String = ""
                                            Dim relativePath = getRelativeX509CertificatePath(tempLocalSecurity("certificate_location"))
                                            receiver_certificate = x509Encryption.GetX509CertificateFromFilePath(relativePath, tempLocalSecurity("certificate_password"), errorMsg)
                                        End If
                                        If _loginDS.Tables("local_security").Columns.Contains("aes_key_size") Then key_size = tempLocalSecurity("aes_key_size")
                                        tempLocalSecurity = Nothing

                                        ' The sender certificate always comes from the first
                                        ' server_security row. An empty table leaves it Nothing. A
                                        ' missing table throws, and the Catch below drops the
                                        ' connection the same way.
                                        If _loginDS.Tables("server_security").Rows.Count > 0 Then
                                            Dim serverSecurity = _loginDS.Tables("server_security").Rows(0)
                                            Dim relativePath = getRelativeX509CertificatePath(serverSecurity("location"))
                                            sender_certificate = x509Encryption.GetX509CertificateFromFilePath(relativePath)
                                            serverSecurity = Nothing
                                        End If
                                        ' Both certificates must load; either one being Nothing
                                        ' excludes this connection.
                                        If (receiver_certificate Is Nothing Or sender_certificate Is Nothing) Then
                                            logonSecurityOK = False
                                        Else
                                            logonSecurityOK = True
                                        End If
                                    End If
                                Catch ex As Exception
                                    logonSecurityOK = False
                                End Try
                            End If
                        End If

                        If logonSecurityOK Then
                            Dim newConnectionToken = New ConnectionToken(CType(connect_string("isSQL"), ConnectionToken.connectionType),
                                                    connect_string("userid"),
                                                    connect_string("password"),
                                                    connect_string("server"),
                                                    connect_string("database"),
                                                                     useSSL, port, connect_string("alias"),
                                                                     sql_security, sender_certificate,
                                                                     receiver_certificate, key_size, 15)
                            ' authenticationmode is optional. A conversion error is ignored and
                            ' leaves the default of 0.
                            Dim authenticationMode = 0
                            Try
                                If _loginDS.Tables("connectionstring").Columns.Contains("authenticationmode") Then
                                    authenticationMode = connect_string("authenticationmode")
                                End If
                            Catch ex As Exception

                            End Try
                            newConnectionToken.loginAuthenticationMode = authenticationMode
                            to_return.Add(newConnectionToken)
                        End If

                    End If
                End If

            Next
        End If

        Return to_return
    End Function

    Private Function getRelativeX509CertificatePath(certificate_full_path As String) As String

        Dim to_return = certificate_full_path
        Try

            Dim fullPath = certificate_full_path
            Debug.WriteLine("Set CertPath = " & certificate_full_path)
            If fullPath.ToLower.Contains("ui\req\") Then 'only provide relative path for entities in ui\req
                Dim uiEndingIndex = fullPath.ToLower.LastIndexOf("ui\")
                ' Together with the next line, this takes the substring from uiEndingIndex to the
                ' end of the path.
                Dim partialLength = fullPath.Length - uiEndingIndex
                Dim partialString = fullPath.Substring(fullPath.Length - partialLength) 'contains only ui on
                Debug.WriteLine("String Ending = " & partialString)
                Debug.WriteLine("StartUp = " & Application.StartupPath)
                Dim startupIndex = Application.StartupPath.ToLower.LastIndexOf("\ui") 'need to remove the last ui -- ui may be included in the certificate search
                Debug.WriteLine("startUpIndex = " & startupIndex)
                If startupIndex > 0 Then
                    Dim startupPath = Application.StartupPath.Substring(0, startupIndex)
                    Debug.WriteLine("StartPath Ending = " & startupPath)
                    to_return = Path.Combine(startupPath, partialString) 'include the full path with relative files for the starting path
                    Debug.WriteLine("Returned Full Path = " & to_return)
                Else
                    to_return = certificate_full_path
                End If

            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "Exception in relative X509 XML Path - ")
            to_return = certificate_full_path
        End Try

        Return to_return
    End Function

    ''' <summary>
    ''' Returns the folder of the database path that DetachOnShutdown.addLocalAttachedToDBC records,
    ''' when attach_on_boot is 1 and the folder still exists. Otherwise it returns "C:\". Example:
    ''' full_path "D:\Data\x.mdf" gives "D:\Data".
    ''' </summary>
    Public Function GetInitialDatabaseDirectory() As String
        Dim to_return = "C:\"
        If _loginDS.Tables.Contains("local_db_path") Then
            If _loginDS.Tables("local_db_path").Rows.Count > 0 Then
                Dim db_row = _loginDS.Tables("local_db_path").Rows(0)
                If db_row("attach_on_boot") = 1 Then
                    Dim direPath = Directory.GetParent(db_row("full_path")).FullName
                    If Directory.Exists(direPath) Then to_return = direPath
                End If
                db_row = Nothing
            End If
        End If
        Return to_return

    End Function

    ''' <summary>
    ''' Adds LogonToken with the value 0 the first time it is needed, so SessionId can read and
    ''' write it in files that lack the column. Row 0 of application must exist.
    ''' </summary>
    Private Sub CheckForSessionColumn()
        If Not _loginDS.Tables("application").Columns.Contains("LogonToken") Then
            _loginDS.Tables("application").Columns.Add("LogonToken")
            _loginDS.Tables("application").Rows(0)("LogonToken") = 0
        End If

    End Sub

    ''' <summary>
    ''' The setter stores 1 or 0. Columns loaded from schema-less XML hold strings, so the getter
    ''' compares against "1".
    ''' </summary>
    Public Property isPractice() As Boolean
        Get
            If _loginDS.Tables("application").Rows(0)("isPractice") = "1" Then
                Return True
            Else
                Return False
            End If

        End Get
        Set(value As Boolean)
            If (value) Then
                _loginDS.Tables("application").Rows(0)("isPractice") = 1
            Else
                _loginDS.Tables("application").Rows(0)("isPractice") = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' False when the file has no isEAC column.
    ''' </summary>
    Public ReadOnly Property isEACEnabled() As Boolean
        Get
            If _loginDS.Tables("application").Columns.Contains("isEAC") Then
                If _loginDS.Tables("application").Rows(0)("isEAC") = "1" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        End Get

    End Property

    ''' <summary>
    ''' Adds isEAC on first use and stores "1" or "0". Any exception, such as a missing application
    ''' table or row, is swallowed, and the value is left unset.
    ''' </summary>
    Public WriteOnly Property setEACEnabled() As Boolean

        Set(value As Boolean)
            Try
                If Not _loginDS.Tables("application").Columns.Contains("isEAC") Then
                    _loginDS.Tables("application").Columns.Add("isEAC")
                End If

                Dim eac = "1"
                If Not value Then
                    eac = "0"
                End If
                With _loginDS.Tables("application")
                    .Rows(0)("isEAC") = eac
                End With

            Catch ex As Exception

            End Try


        End Set
    End Property

    Public Property SelectedUsername() As String
        Get
            Return _loginDS.Tables("lastselection").Rows(0)("username")
        End Get
        Set(value As String)
            _loginDS.Tables("lastselection").Rows(0)("username") = value
        End Set
    End Property

    ''' <summary>
    ''' The mode is stored as an integer, and the getter converts the cell back to AppMode with
    ''' CType.
    ''' </summary>
    Public Property AppMode() As AppMode
        Get
            Return CType(_loginDS.Tables("application").Rows(0)("mode"), AppMode)
        End Get
        Set(value As AppMode)
            _loginDS.Tables("application").Rows(0)("mode") = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' 0 when no display mode has been saved yet.
    ''' </summary>
    Public ReadOnly Property DisplayMode() As Integer
        Get
            If _loginDS.Tables("lastselection").Columns.Contains("display_mode") Then
                Return (_loginDS.Tables("lastselection").Rows(0)("display_mode"))
            End If
            Return 0
        End Get
    End Property

    Public Property SelectedAlias() As String
        Get
            Return _loginDS.Tables("lastselection").Rows(0)("databasealias")
        End Get
        Set(value As String)
            _loginDS.Tables("lastselection").Rows(0)("databasealias") = value
        End Set
    End Property
    ''' <summary>
    ''' Both accessors call CheckForSessionColumn first, so the LogonToken column exists before it
    ''' is read or written.
    ''' </summary>
    Public Property SessionId() As String
        Get
            CheckForSessionColumn()
            Return _loginDS.Tables("application").Rows(0)("LogonToken")
        End Get
        Set(value As String)
            CheckForSessionColumn()
            _loginDS.Tables("application").Rows(0)("LogonToken") = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the online cell of the first cloud_status row when that table exists. Otherwise it
    ''' returns True.
    ''' </summary>
    Public Function isMCEGoldServerStatusOnline() As Boolean

        If _loginDS.Tables.Contains("cloud_status") Then
            Return _loginDS.Tables("cloud_status").Rows(0)("online")
        End If

        Return True

    End Function





End Class
