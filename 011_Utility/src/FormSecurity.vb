#Region " Imports "

Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.IO
Imports System.Security.Cryptography

#End Region

Partial Public Class FormSecurity
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Class required objects "

    Public MyParent
    Public MainForm

    'private nearly universal
    Private _assemblyLocation As String
    Private _applicationMode As belmemex.util.AppMode
    Private _dbcFullPath As String
    Private _locationType As Integer

    ' x509 certificate vars
    Private _certificateSubject As String ' registry cert search term
    Private _certificateLocation As String ' full file path
    Private _certificatePassword As String = ""

    'security location variables
    Private _localCertificateLocation As String
    Private _serverCertificateLocation As String

    'default certificate locations
    Private _defaultServerCertName As String = "MCEGoldServer.cer"
    Private _defaultLocalPFXCertName As String = "ClientCert.pfx"

    'cert object
    Private _serverCert As X509Certificate2

    'size of the aes key required by the server.
    Private _aesKeysize As Integer

#End Region

    ''' <summary>
    ''' Order matters here. The URL label must be set before fillFieldsWithDBCInfo, because rows are
    ''' matched against it. The combo boxes must be filled before it, because it sets their
    ''' SelectedIndex. loadX509LB runs last, because it reads the restored store, location and
    ''' subject. The store controls start disabled and are enabled only when a source radio button
    ''' becomes checked.
    ''' </summary>
    Public Sub formInitialize(ByVal assembly_location As String, ByVal application_mode As belmemex.util.AppMode, ByVal dbc_full_path As String, ByVal website_url As String, ByVal server_cert As X509Certificate2, ByVal aes_key_size As Integer)
        getCertsBtn.Enabled = False
        storeNameCB.Enabled = False
        storeLocCB.Enabled = False
        x509LB.Enabled = False
        x509FileSelectorBtn.Enabled = False

        ' set the assembly location. This should be the application's folder and the ui/req folder within that
        _assemblyLocation = getUIReqPath(assembly_location)
        _applicationMode = application_mode
        _dbcFullPath = dbc_full_path
        ' This may be Nothing. The server check on submit then fails until the server certificate
        ' is refreshed.
        _serverCert = server_cert
        ' Saved as aes_key_size on submit. testWebServices replaces it with the server's
        ' payload_size.
        _aesKeysize = aes_key_size

        'certificate location is in the root
        _serverCertificateLocation = Path.Combine(_assemblyLocation, _defaultServerCertName)

        'show the website url
        webServicesLocationLabel.Text = website_url

        ' fill the x509 type information
        loadRegisteredX509Options()

        ' fill fields with dbc info.
        fillFieldsWithDBCInfo()

        ' load the x509 list box with all existing certs in selected store and location and pick selected item
        loadX509LB(_certificateSubject)

    End Sub

#Region " DBC Read Functions "

    ''' <summary>
    ''' Gets the web service path form the application. 
    ''' </summary>
    ''' <param name="incoming_path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getUIReqPath(ByVal incoming_path As String) As String
        Dim uiPath As String = ""
        Dim full_path As String = incoming_path
        Dim index As Integer
        ' This is the folder name searched for. It is replaced by "recon" when the startup path
        ' ends in "bin".
        Dim log_name As String = "mcegold"
        Try
            uiPath = incoming_path.ToLower()
            If (Application.StartupPath.EndsWith("bin")) Then
                log_name = "recon"
            End If
            ' The search runs on the lowercased path, so it ignores case, but the returned path is
            ' lowercased up to the cut.
            index = uiPath.LastIndexOf(log_name)
            ' A match at position 0, or no match, returns the lowercased input unchanged. Example:
            ' "D:\Apps\MCEGold\Client" becomes "d:\apps\mcegold", then "d:\apps\mcegold\UI\Req".
            If (index > 0) Then
                uiPath = uiPath.Remove((index + (log_name.Length)))
                uiPath = Path.Combine(uiPath, Path.Combine("UI", "Req"))
            End If
        Catch e As Exception
            ' On any exception the original path is returned without lowercasing.
            uiPath = full_path
        End Try
        Return uiPath
    End Function

    ''' <summary>
    ''' Loads the internal x509 vars based on the existing items in a certificate load direction
    ''' </summary>
    Private Sub loadRegisteredX509Options()
        Try
            'store location
            storeLocCB.Items.Clear()
            ' The order of the items added here is persisted. updateConnection saves SelectedIndex
            ' as store_name and store_location, and fillFieldsWithDBCInfo restores them by index.
            ' Reordering or inserting items changes what existing connection files select.
            Dim storeName As FormSecurity.x509RegisteredStoreName
            Dim storeLoc As New FormSecurity.x509RegisteredStoreLocation(StoreLocation.CurrentUser, "Current User")
            storeLocCB.Items.Add(storeLoc)

            storeLoc = New FormSecurity.x509RegisteredStoreLocation(StoreLocation.LocalMachine, "Local Machine")
            storeLocCB.Items.Add(storeLoc)
            storeLocCB.SelectedIndex = 0

            'store name
            storeNameCB.Items.Clear()

            storeName = New FormSecurity.x509RegisteredStoreName(System.Security.Cryptography.X509Certificates.StoreName.AddressBook, "Address Book")
            storeNameCB.Items.Add(storeName)

            storeName = New FormSecurity.x509RegisteredStoreName(System.Security.Cryptography.X509Certificates.StoreName.AuthRoot, "Auth Root")
            storeNameCB.Items.Add(storeName)

            storeName = New FormSecurity.x509RegisteredStoreName(System.Security.Cryptography.X509Certificates.StoreName.CertificateAuthority, "Certificate Authority")
            storeNameCB.Items.Add(storeName)

            storeName = New FormSecurity.x509RegisteredStoreName(System.Security.Cryptography.X509Certificates.StoreName.Disallowed, "Disallowed")
            storeNameCB.Items.Add(storeName)

            storeName = New FormSecurity.x509RegisteredStoreName(System.Security.Cryptography.X509Certificates.StoreName.My, "My")
            storeNameCB.Items.Add(storeName)

            storeName = New FormSecurity.x509RegisteredStoreName(System.Security.Cryptography.X509Certificates.StoreName.Root, "Root")
            storeNameCB.Items.Add(storeName)

            storeName = New FormSecurity.x509RegisteredStoreName(System.Security.Cryptography.X509Certificates.StoreName.TrustedPeople, "Trusted People")
            storeNameCB.Items.Add(storeName)

            storeName = New FormSecurity.x509RegisteredStoreName(System.Security.Cryptography.X509Certificates.StoreName.TrustedPublisher, "Trusted Publisher")
            storeNameCB.Items.Add(storeName)
            ' Index 4 is "My", matching the order of the adds above.
            storeNameCB.SelectedIndex = 4
        Catch ex As Exception
            MessageBox.Show(belmemex.util.MultiLang.Translate("Couldn't load X509 type information. - ") & ex.Message, "MCEGold", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the x509 certificates available based on the existing ds information
    ''' </summary>
    Private Sub getCertsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles getCertsBtn.Click
        ' Passes an empty subject, so the list reloads for the chosen store without restoring a
        ' selection.
        loadX509LB("")
    End Sub

    Private Sub loadX509LB(Optional ByVal selectedCertSubject As String = "")
        Dim tempStoreName As StoreName
        Dim tempStoreLoc As StoreLocation
        Dim store As X509Store = Nothing
        Dim certificates As X509Certificate2Collection
        Dim selectedIndex As Integer = -1
        Dim currentIndex As Integer = 0
        Try
            ' SelectedItem is Object, so Value is late-bound. CInt turns the wrapper's enum into
            ' the number the typed variables take.
            tempStoreName = CInt(storeNameCB.SelectedItem.Value)
            tempStoreLoc = CInt(storeLocCB.SelectedItem.Value)

            ' The store is opened read-only; it is only listed.
            store = New X509Store(tempStoreName, tempStoreLoc)
            store.Open(OpenFlags.ReadOnly)

            certificates = store.Certificates
            x509LB.Items.Clear()

            For Each cert As X509Certificate2 In certificates
                ' Only subject strings are stored; testLocalCertValidation later finds the
                ' certificate by this string.
                x509LB.Items.Add(cert.Subject)
                ' The comparison is exact. When several certificates share a subject, the last one
                ' is selected.
                If (selectedCertSubject = cert.Subject) Then
                    selectedIndex = currentIndex
                End If
                currentIndex += 1
            Next

            ' Without a match nothing is selected, so areAllNecessaryUserFieldsFilled fails until
            ' the user picks one.
            If (selectedIndex >= 0) Then : x509LB.SelectedIndex = selectedIndex : End If
        Catch ex As Exception
            MessageBox.Show(belmemex.util.MultiLang.Translate("Couldn't load X509 certificates. - ") & ex.Message, "MCEGold", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            If (store IsNot Nothing) Then : store.Close() : End If
        End Try
    End Sub

#End Region

#Region " Web Service Location "

    ''' <summary>
    ''' Tests the web service reference by sending off a test soap request, waiting for response and displaying the result
    ''' </summary>
    Public Function testWebServices() As Boolean
        Dim tempWebService As New clsISOAP
        Dim tempArray(0) As String
        Dim ArrayData(0) As String
        Dim results As Boolean = False
        Dim SoapRequest As String = ""
        Dim LogPath As String = ""
        Dim logTransaction As Boolean = False
        Dim xmlDoc As New XmlDocument
        Dim db_version As String = ""
        Dim message As String = ""
        Dim server_version As String = ""

        Try
            tempArray(0) = "filler"
            ArrayData(0) = "filler"

            tempWebService.setLocation = Application.StartupPath
            ' this should always be true when running in the development environment
            If Application.StartupPath.EndsWith("bin") Then : logTransaction = True : End If
            tempWebService.createLogFlag = logTransaction

            SoapRequest = tempWebService.getSoapRequest(webServicesLocationLabel.Text, "testConnection", tempArray, ArrayData, LogPath, False, Nothing)

            ' Escaped markup becomes real elements before parsing, so the tags looked up below can
            ' be found by GetElementsByTagName.
            SoapRequest = SoapRequest.Replace("&lt;", "<").Replace("&gt;", ">")
            xmlDoc.LoadXml(SoapRequest)

            ' A missing tag makes the (0) lookup yield Nothing, and InnerXml then throws into the
            ' catch.
            server_version = xmlDoc.GetElementsByTagName("results")(0).InnerXml
            db_version = xmlDoc.GetElementsByTagName("db_version")(0).InnerXml
            message = xmlDoc.GetElementsByTagName("message")(0).InnerXml

            '--
            ' read the security type that should be used in this installation. 
            Dim security_mode As belmemex.util.ConnectionToken.security_mode = CType(CInt(xmlDoc.GetElementsByTagName("security")(0).InnerXml), belmemex.util.ConnectionToken.security_mode)

            '--
            ' store the payload size
            _aesKeysize = CInt(xmlDoc.GetElementsByTagName("payload_size")(0).InnerXml)
            ' Both fields are set before the save dialog. They keep the fetched values even when
            ' the dialog is cancelled, while serverSecurityLabel still names the previous file.
            _serverCert = x509Encryption.getCertificateFromSignedXML(xmlDoc)

            '--
            ' store the server cert in the same location as the local certs
            Dim fileLocation As String = ""
            Dim sfd As New System.Windows.Forms.SaveFileDialog
            sfd.InitialDirectory = _assemblyLocation
            sfd.FileName = _defaultServerCertName
            sfd.ValidateNames = True

            If (sfd.ShowDialog() = Windows.Forms.DialogResult.OK) Then

                fileLocation = sfd.FileName
                If (File.Exists(fileLocation)) Then : File.Delete(fileLocation) : End If

                'save file
                Dim cert As New X509Certificate2()
                ' Export with Cert writes only the public certificate, so the saved file holds no
                ' private key, as testServerCertValidation requires.
                IO.File.WriteAllBytes(fileLocation, _serverCert.Export(X509ContentType.Cert))
                If (File.Exists(fileLocation)) Then
                    cert = New X509Certificate2(fileLocation)
                End If

                ' display label
                serverSecurityLabel.Text = fileLocation
            End If

            results = True
        Catch ex As Exception
            results = False
            MessageBox.Show(belmemex.util.MultiLang.Translate("Couldn't test the web service connection. - ") & ex.Message, "MCEGold", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        Return results
    End Function

    ''' <summary>
    ''' Back function. Refreshes the connection information in the parent and closes this form.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Back()
        ' MyParent is untyped, so this call is late-bound. The parent is refreshed before this
        ' form closes so it shows the saved connection.
        Me.MyParent.getDBConnectionInfo()
        ClassEvents.Back(Me.MainForm, Me.MyParent)
        Me.Close()
        Me.Dispose()
    End Sub

    '''<summary>
    ''' Closes both this form and the main form
    ''' </summary>
    '''<remarks></remarks>
    Public Sub CloseForm()
        ' References are cleared before closing so this form no longer points at either form.
        Me.MyParent = Nothing
        Me.MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

#End Region

#Region " Event Functions "

    Private Sub fileSelectorBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles x509FileSelectorBtn.Click
        Dim ofd As New OpenFileDialog
        ofd.InitialDirectory = _assemblyLocation
        ofd.FileName = _defaultLocalPFXCertName
        ofd.Filter = "X509 Certificate|*.pfx|All Files (*.*)|*.*"
        ofd.DefaultExt = "pfx"
        ofd.ValidateNames = True
        ' _certificatePassword is passed ByRef, so a password accepted in the prompt is kept for
        ' submit. The label changes only when the file passes validation.
        If (ofd.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            'get file location
            Dim fileLocation As String = ofd.FileName

            ' test if local cert is valid first
            If (Not testLocalCertValidation(fileLocation, _certificatePassword, True)) Then
                MessageBox.Show(belmemex.util.MultiLang.Translate("The local certificate is invalid. Please select a different certificate."), belmemex.util.MultiLang.Translate("Invalid X509 Certificate"), MessageBoxButtons.OK)
                Return
            End If

            'update label
            fileLocationLabel.Text = fileLocation
        End If
    End Sub

    Private Sub getWSSecurity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles getWSSecurity.Click
        testWebServices()
    End Sub

    ''' <summary>
    ''' cataches the submit button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub submitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles submitBtn.Click
        ' test if all fields are filled.
        If (areAllNecessaryUserFieldsFilled()) Then
            ' test the validity of the certificates.
            If (Not testServerCertValidation()) Then
                MessageBox.Show(belmemex.util.MultiLang.Translate("The server certificate is invalid. Please refresh your server certificate."), belmemex.util.MultiLang.Translate("Invalid Server Certificate"), MessageBoxButtons.OK)
                Return
            End If

            ' No prompt is allowed here. The file must open with the password kept from selection
            ' or read from the connection file.
            If (Not testLocalCertValidation(fileLocationLabel.Text, _certificatePassword, False)) Then
                MessageBox.Show(belmemex.util.MultiLang.Translate("The local certificate is invalid. Please select a different certificate."), belmemex.util.MultiLang.Translate("Invalid X509 Certificate"), MessageBoxButtons.OK)
                Return
            End If

            ' if successful, update the database connection file
            updateConnection()
        End If
    End Sub

#End Region

#Region " Validations "

    ''' <summary>
    ''' Tests if all fields in this form are filled
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function areAllNecessaryUserFieldsFilled() As Boolean
        Dim passed As Boolean = True

        ' connection name
        If (connectionNameTB.TextLength = 0) Then
            passed = False
        End If

        If (passed) Then
            If (localX509FromStoreRB.Checked()) Then
                If (x509LB.SelectedIndex < 0) Then : passed = False : End If
            ElseIf (FromCertFileLocationRB.Checked()) Then
                If (fileLocationLabel.Text.Trim() = "") Then : passed = False : End If
            Else
                ' Having neither source chosen counts as an empty field.
                passed = False
            End If
        End If

        'server
        If (passed) Then
            If (serverSecurityLabel.Text.Trim() = "") Then : passed = False : End If
        End If

        If (Not passed) Then
            ' This function shows the message itself, so callers only return.
            MessageBox.Show(belmemex.util.MultiLang.Translate("One or more fields are empty. Please ensure all fields are filled."), belmemex.util.MultiLang.Translate("Empty Field(s)"), MessageBoxButtons.OK)
        End If

        Return passed
    End Function

#End Region

#Region " Form Info Updates "

    ''' <summary>
    ''' Fills the form with information from the database connection file
    ''' </summary>
    Public Sub fillFieldsWithDBCInfo()
        Dim ds As New DataSet

        ' A missing file only warns; the form keeps its defaults.
        If (File.Exists(_dbcFullPath)) Then
            Try
                ds = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(_dbcFullPath)


                ' Single quotes in the URL are doubled for the Select filter, so a'b becomes
                ' 'a''b'. A missing connectionstring table throws into the catch.
                If (ds IsNot Nothing) Then
                    '--
                    ' Connection Information
                    Dim drArray As DataRow() = ds.Tables("connectionstring").Select("server='" & webServicesLocationLabel.Text.Replace("'", "''") & "'")

                    '--
                    ' populate the fields with values from the database.
                    If (drArray.Length > 0) Then
                        connectionNameTB.Text = drArray(0).Item("alias").ToString()
                    End If

                    '--
                    ' Local Security Information
                    If (ds.Tables.Contains("local_security")) Then
                        ' Only the first row is read, and only when its web_url equals the trimmed
                        ' URL shown.
                        If (ds.Tables("local_security").Rows.Count > 0) Then
                            Dim dr As DataRow = ds.Tables("local_security").Rows(0)

                            If (dr("web_url").ToString() = webServicesLocationLabel.Text.Trim()) Then
                                ' location_type is compared as the text "0" (store) or "1" (file),
                                ' the same strings updateConnection writes. Checking a radio
                                ' button fires its CheckedChanged handler, which enables the
                                ' matching controls.
                                If (dr.Item("location_type") = "0") Then
                                    localX509FromStoreRB.Checked = True

                                    'certificate search variables
                                    _certificateSubject = CStr(dr.Item("certificate_subject"))
                                    ' These are list indexes, not enum values. They depend on the
                                    ' item order built in loadRegisteredX509Options, and an index
                                    ' out of range throws into the catch below.
                                    storeNameCB.SelectedIndex = CInt(dr.Item("store_name"))
                                    storeLocCB.SelectedIndex = CInt(dr.Item("store_location"))
                                ElseIf (dr.Item("location_type") = "1") Then
                                    FromCertFileLocationRB.Checked = True

                                    ' certificate file system variables
                                    fileLocationLabel.Text = CStr(dr.Item("certificate_location"))
                                    _certificatePassword = CStr(dr.Item("certificate_password"))

                                    If (_certificatePassword Is Nothing) Then : _certificatePassword = "" : End If

                                End If
                            End If

                            dr = Nothing
                        End If
                    End If

                    If (ds.Tables.Contains("server_security")) Then
                        If (ds.Tables("server_security").Rows.Count > 0) Then
                            Dim dr As DataRow = ds.Tables("server_security").Rows(0)
                            ' Without a row, the default path set in formInitialize stays and is
                            ' shown even if that file does not exist.
                            _serverCertificateLocation = dr.Item("location").ToString()
                            dr = Nothing
                        End If
                    End If
                    serverSecurityLabel.Text = _serverCertificateLocation
                End If

            Catch ex As Exception
                MessageBox.Show(belmemex.util.MultiLang.Translate("Invalid database connection information."), belmemex.util.MultiLang.Translate("Invalid database connection information."), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        Else
            MessageBox.Show(belmemex.util.MultiLang.Translate("Invalid database setup"), belmemex.util.MultiLang.Translate("File warning"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' tests if the server certificate is valid
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function testServerCertValidation() As Boolean
        Try
            ' Valid means the certificate is present and has no private key. A Nothing certificate
            ' throws and returns False.
            Return Not _serverCert.HasPrivateKey
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' tests if this local certificate is valid based on the input password. if it is not, and the allow password input is set to true, then a dialog will show and prompt the user
    ''' to enter a password.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function testLocalCertValidation(ByVal cert_path As String, ByRef cert_password As String, ByVal allow_password_input As Boolean) As Boolean
        Try
            '-- determine the local certificate
            Dim localCert As X509Certificate2

            ' The file loader fills errorString. The password prompt opens only when that text
            ' contains "password is not correct", so this depends on the loader's exact wording.
            Dim errorString As String = ""
            Dim passed As Boolean = True
            ' The source is chosen by the radio button, not by cert_path. In store mode cert_path
            ' and cert_password are not used.
            If (localX509FromStoreRB.Checked()) Then
                ' The certificate is looked up by the subject string shown in the list. With
                ' nothing selected this throws, and the method returns False.
                localCert = x509Encryption.GetX509Certificate(x509LB.SelectedItem.ToString())
            Else
                ' we either load the cert for just testing without a password, and if it is not valid show the password.
                localCert = x509Encryption.GetX509CertificateFromFilePath(cert_path, cert_password, errorString)

                ' now we go check if the password was invalid and if we should ask for it again. if we should, then we instigate the return of password form
                If (errorString.Contains("password is not correct") And allow_password_input) Then
                    Dim dPasswordForm As New x509PasswordForm

                    ' initialize the form as try to ask for the password again.
                    dPasswordForm.formInitialize(cert_path)
                    Dim res As DialogResult = dPasswordForm.ShowDialog()

                    ' if the password was valid, we will set it and return true. otherwise WE will return false
                    If (dPasswordForm.isPasswordValid) Then
                        ' If the prompt does not validate, localCert stays as first loaded,
                        ' possibly Nothing. HasPrivateKey then throws, and the method returns
                        ' False.
                        localCert = dPasswordForm.getLocalCert
                        cert_password = dPasswordForm.certificatePassword
                    End If
                End If
            End If

            '-- check if the certificate has a private key. if it does, return true, otherwise return false
            Dim passed_key As Boolean = localCert.HasPrivateKey()

            '-- test encryption/decryption (should work if it passed key above.
            Dim cert_toolkit = New x509Encryption(localCert)
            ' A round trip that throws makes the method return False. Otherwise the private key
            ' check alone decides the result.
            Dim test As String = "test"
            Dim test_encrypted As String = cert_toolkit.Encrypt(test)
            Dim test_decrypted As String = cert_toolkit.Decrypt(test_encrypted)

            ' dispose/release all references
            cert_toolkit = Nothing

            Return passed_key
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

#Region " Update Connection Information "

    ''' <summary>
    ''' updates the connection. updates the DCB information as well as the table information
    ''' </summary>
    Private Sub updateConnection()
        Dim ds As New DataSet
        Try
            ds = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(_dbcFullPath)

            ' When the file yields no data set, nothing is written and no message is shown.
            If (ds IsNot Nothing) Then
                ' Columns are added before any value is set, because assigning to a missing column
                ' throws.
                Try
                    ' Connection String Table - if these columns don't exist, add them.
                    If (Not ds.Tables("connectionstring").Columns.Contains("isSQL")) Then
                        Dim dc As New DataColumn("isSQL")
                        ds.Tables("connectionstring").Columns.Add(dc)
                    End If

                    If (Not ds.Tables("connectionstring").Columns.Contains("usePort")) Then
                        Dim dc As New DataColumn("usePort")
                        ds.Tables("connectionstring").Columns.Add(dc)
                    End If

                    If (Not ds.Tables("connectionstring").Columns.Contains("port")) Then
                        Dim dc As New DataColumn("port")
                        ds.Tables("connectionstring").Columns.Add(dc)
                    End If

                    If (Not ds.Tables("connectionstring").Columns.Contains("security")) Then
                        Dim dc As New DataColumn("security")
                        ds.Tables("connectionstring").Columns.Add(dc)
                    End If

                    Dim dr As DataRow

                    '==
                    ' Create the connection string

                    If (ds.Tables("connectionstring").Rows.Count > 0) Then
                        ' Only the first row is updated; any other rows are written back
                        ' unchanged.
                        Dim cRow As DataRow = ds.Tables("connectionstring").Rows(0)

                        cRow("alias") = connectionNameTB.Text
                        cRow("databasetype") = "SQL"
                        cRow("server") = webServicesLocationLabel.Text
                        cRow("isSQL") = 2
                        cRow("usePort") = 0
                        cRow("port") = "1091"
                        cRow("security") = Convert.ToInt32(1)
                        cRow("database") = ""
                        cRow("userid") = ""
                        cRow("password") = ""
                        cRow = Nothing
                    Else
                        ' These values must match the branch above, so that a new row and an
                        ' updated row are saved alike.
                        Dim cRow As DataRow = ds.Tables("connectionstring").NewRow()
                        cRow("alias") = connectionNameTB.Text
                        cRow("databasetype") = "SQL"
                        cRow("server") = webServicesLocationLabel.Text
                        cRow("isSQL") = 2
                        cRow("usePort") = 0
                        cRow("port") = "1091"
                        cRow("security") = Convert.ToInt32(1)
                        cRow("database") = ""
                        cRow("userid") = ""
                        cRow("password") = ""
                        ds.Tables("connectionstring").Rows.Add(cRow)
                    End If

                    '================================================================================================
                    ' local security table
                    If (Not ds.Tables.Contains("local_security")) Then
                        ' A new table gets every column the row below assigns.
                        Dim dtUpdate As New DataTable("local_security")
                        dtUpdate.Columns.Add("web_url")
                        dtUpdate.Columns.Add("aes_key_size")
                        dtUpdate.Columns.Add("location_type")
                        dtUpdate.Columns.Add("store_name")
                        dtUpdate.Columns.Add("store_location")
                        dtUpdate.Columns.Add("certificate_subject")
                        dtUpdate.Columns.Add("certificate_location")
                        dtUpdate.Columns.Add("certificate_password")

                        ds.Tables.Add(dtUpdate)
                        ds.AcceptChanges()
                    End If

                    If (ds.Tables("local_security").Rows.Count > 0) Then
                        dr = ds.Tables("local_security").Rows(0)
                    Else
                        ' A row from NewRow stays detached until it is added below. The count
                        ' check then still reads 0, so the new row is added exactly once.
                        dr = ds.Tables("local_security").NewRow()
                    End If

                    dr("web_url") = webServicesLocationLabel.Text
                    dr("aes_key_size") = _aesKeysize
                    If (localX509FromStoreRB.Checked) Then

                        dr("location_type") = "0"
                        ' Indexes are saved so that fillFieldsWithDBCInfo can restore the combo
                        ' boxes by SelectedIndex.
                        dr("store_name") = storeNameCB.SelectedIndex
                        dr("store_location") = storeLocCB.SelectedIndex
                        dr("certificate_subject") = x509LB.SelectedItem.ToString()
                        dr("certificate_location") = ""
                        dr("certificate_password") = ""

                    Else

                        dr("location_type") = "1"
                        dr("store_name") = ""
                        dr("store_location") = ""
                        dr("certificate_subject") = ""
                        dr("certificate_location") = fileLocationLabel.Text
                        dr("certificate_password") = _certificatePassword

                    End If

                    If (ds.Tables("local_security").Rows.Count = 0) Then
                        ds.Tables("local_security").Rows.Add(dr)
                        ds.AcceptChanges()
                    End If

                    '================================================================================================
                    ' server security table
                    If (Not ds.Tables.Contains("server_security")) Then
                        Dim dtUpdate As New DataTable("server_security")
                        Dim dcUpdate As DataColumn
                        ' Create column and add to the table.
                        dcUpdate = New DataColumn("location")
                        dtUpdate.Columns.Add(dcUpdate)

                        ds.Tables.Add(dtUpdate)
                        ds.AcceptChanges()
                    End If

                    If (ds.Tables("server_security").Rows.Count > 0) Then
                        dr = ds.Tables("server_security").Rows(0)
                    Else
                        dr = ds.Tables("server_security").NewRow()
                    End If

                    dr("location") = serverSecurityLabel.Text

                    If (ds.Tables("server_security").Rows.Count = 0) Then
                        ds.Tables("server_security").Rows.Add(dr)
                        ds.AcceptChanges()
                    End If

                    ' GetXml writes the data without a schema.
                    Dim xml As String = ds.GetXml()
                    belmemex.util.General.WriteUnicodeEncodedXmlFile(xml, _dbcFullPath)

                    MessageBox.Show(belmemex.util.MultiLang.Translate("Database connection updated"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Catch ex As Exception
                    ' This is rethrown to the outer catch, which shows the message and logs the
                    ' error.
                    Throw ex
                End Try
            End If

        Catch ex As Exception
            MessageBox.Show(belmemex.util.MultiLang.Translate("File could not be updated"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Debug.DisplayError(ex, "updateConnection Error")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Each handler sets all five controls, so it acts only for the button that became checked.
    ''' </summary>
    Private Sub localX509FromStoreRB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles localX509FromStoreRB.CheckedChanged
        If (localX509FromStoreRB.Checked) Then
            getCertsBtn.Enabled = True
            storeNameCB.Enabled = True
            storeLocCB.Enabled = True
            x509LB.Enabled = True
            x509FileSelectorBtn.Enabled = False
        End If
    End Sub

    Private Sub FromCertFileLocationRB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FromCertFileLocationRB.CheckedChanged
        If (FromCertFileLocationRB.Checked) Then
            getCertsBtn.Enabled = False
            storeNameCB.Enabled = False
            storeLocCB.Enabled = False
            x509LB.Enabled = False
            x509FileSelectorBtn.Enabled = True
        End If
    End Sub

#Region " Inner Classes "

    ' this class is used to populate a combobox with all remaining store names available to you. This class is used in the comboboxes for the x509 certificate loading.
    Public Class x509RegisteredStoreName

        ' class variables
        Private _storeName As StoreName
        ''' <summary>
        ''' This is the text shown in the combo box through ToString.
        ''' </summary>
        Private _displayName As String

        ''' <summary>
        ''' Initializes the x509 registered store name object to hold a store name variable and a string display variable that will be displayed in comboboxes for ease of access.
        ''' </summary>
        ''' <param name="store_name"></param>
        ''' <param name="display_name"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal store_name As StoreName, ByVal display_name As String)
            _storeName = store_name
            _displayName = display_name
        End Sub

        ''' <summary>
        ''' override the string return for easier reading in listboxes
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ToString() As String
            Return System.String.Format("{0}", _displayName)
        End Function

        ''' <summary>
        ''' returns the store name to be compared
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Value() As StoreName
            Return _storeName
        End Function

    End Class

    ' this class is used to populate a combobox with all remaining store locations available to you. This class is used in the comboboxes for the x509 certificate loading.
    Public Class x509RegisteredStoreLocation

        ' class variables
        Private _storeLocation As StoreLocation
        Private _displayName As String

        ''' <summary>
        ''' Initializes the x509 registered store location object to hold a store location variable and a string display variable that will be displayed in comboboxes for ease of access.
        ''' </summary>
        ''' <param name="store_loc"></param>
        ''' <param name="display_name"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal store_loc As StoreLocation, ByVal display_name As String)
            _storeLocation = store_loc
            _displayName = display_name
        End Sub

        ''' <summary>
        ''' override the string return for easier reading in listboxes
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ToString() As String
            Return System.String.Format("{0}", _displayName)
        End Function

        ''' <summary>
        ''' returns the store location to be compared
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Value() As StoreName
            ' The location is returned through the StoreName type. loadX509LB converts it back by
            ' number with CInt, so only the underlying integer is carried.
            Return CType(_storeLocation, StoreName)
        End Function

    End Class

#End Region

End Class
