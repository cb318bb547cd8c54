' Lets the user edit two sets of OAuth settings, labelled MCEGold and PdMAEYE, which are kept as
' XML inside the first row of a caller-supplied DataSet. formInitialize fills the text boxes from
' that XML. Any edit clears the matching "validated" flag and disables Apply. The test buttons run
' a modal oAuthForm and record whether it passed and the OAuth version it reports. Apply becomes
' available once the tests allow it, checks that the URLs respond, and writes the fields back as a
' single-row "oauth_settings" table into the same XML column. VALID_CHANGES tells the caller
' whether that write succeeded.
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports belmemex.util

Public Class oAuthSettingsForm
    ''' <summary>
    ''' Kept by reference, so Apply writes straight into the caller's DataSet; row 0 of table 0 must
    ''' have a "data_value" column holding the settings XML.
    ''' </summary>
    Private _dbInfo As DataSet 'Must contain the encryption key
    ''' <summary>
    ''' True only while areALLURLsValid is probing URLs; the Close button refuses to close while it
    ''' is set.
    ''' </summary>
    Private _runingSomething As Boolean = False
    ''' <summary>
    ''' Read by the caller after the form closes; becomes True only when Apply has written the new
    ''' XML into _dbInfo.
    ''' </summary>
    Public VALID_CHANGES As Boolean = False
    ''' <summary>
    ''' Each validated flag is set by its test button and cleared by any edit to that group's text
    ''' boxes; together they decide whether Apply is enabled.
    ''' </summary>
    Private _megoldOAuthValidated As Boolean = False
    ''' <summary>
    ''' Version reported by the last passing test in this session; stays empty until a test passes,
    ''' and that empty value is what gets saved.
    ''' </summary>
    Private _megoldOAuthVersion As String = ""
    Private _eacOAuthValidated As Boolean = False
    Private _eacOAuthVersion As String = ""
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler mcegoldClientIDTB.TextChanged, AddressOf MCEGold_TextChanged
        ' Every MCEGold box shares one handler, so changing any field, including by code, forces a
        ' new test before Apply.
        AddHandler mcegoldClientURLTB.TextChanged, AddressOf MCEGold_TextChanged
        AddHandler mcegoldClientSecretTB.TextChanged, AddressOf MCEGold_TextChanged
        AddHandler mcegoldRedirectTB.TextChanged, AddressOf MCEGold_TextChanged
        AddHandler mcegoldScopesTB.TextChanged, AddressOf MCEGold_TextChanged
        AddHandler mcegoldTenantIDTB.TextChanged, AddressOf MCEGold_TextChanged
        AddHandler mcegoldEndpointTB.TextChanged, AddressOf MCEGold_TextChanged


        ' PdMAEYE boxes get their own handler, so editing them leaves the MCEGold result
        ' untouched.
        AddHandler eacClientIDTB.TextChanged, AddressOf EAC_TextChanged
        AddHandler eacClientURLTB.TextChanged, AddressOf EAC_TextChanged
        AddHandler eacClientSecretTB.TextChanged, AddressOf EAC_TextChanged
        AddHandler eacRedirectTB.TextChanged, AddressOf EAC_TextChanged
        AddHandler eacScopesTB.TextChanged, AddressOf EAC_TextChanged
        AddHandler eacTenantIDTB.TextChanged, AddressOf EAC_TextChanged
        AddHandler eacEndpointTB.TextChanged, AddressOf EAC_TextChanged

    End Sub
    ''' <summary>
    ''' Order matters: loading sets the box texts, which fires the TextChanged handlers and clears
    ''' both flags, so enableApplyButton runs afterwards to leave Apply disabled until a test
    ''' passes.
    ''' </summary>
    Public Sub formInitialize(ByRef incoming_db_info As DataSet)
        _dbInfo = incoming_db_info
        loadOAthSettingsFromDBInfo()
        Me.enableApplyButton()
        Me.CenterToScreen()
    End Sub


    ''' <summary>
    ''' Clears only the MCEGold result and disables Apply outright; enableApplyButton is not re-run
    ''' here, so Apply stays off until the next test.
    ''' </summary>
    Private Sub MCEGold_TextChanged(sender As Object, e As EventArgs)
        _megoldOAuthValidated = False
        applyAuthModeBtn.Enabled = False
    End Sub
    Private Sub EAC_TextChanged(sender As Object, e As EventArgs)
        _eacOAuthValidated = False
        applyAuthModeBtn.Enabled = False
    End Sub
    ''' <summary>
    ''' Parses the XML in row 0, column "data_value" into a scratch DataSet and copies the first
    ''' "oauth_settings" row into the text boxes. Any exception is swallowed, so the boxes filled
    ''' before the failure keep their values.
    ''' </summary>
    Private Sub loadOAthSettingsFromDBInfo()
        Dim t_ds As New DataSet

        Try

            t_ds.ReadXml(New StringReader(CStr(_dbInfo.Tables(0).Rows(0).Item("data_value"))))

            If t_ds.Tables.Contains("oauth_settings") Then
                If t_ds.Tables("oauth_settings").Rows.Count > 0 Then

                    Dim oAuth_row As DataRow
                    oAuth_row = t_ds.Tables("oauth_settings").Rows(0)

                    mcegoldClientIDTB.Text = oAuth_row("mcegold_client_id").ToString
                    ' The client URL columns are looked up before reading; every other column is
                    ' read directly and throws if it is missing.
                    If t_ds.Tables("oauth_settings").Columns.Contains("mcegold_client_url") Then
                        mcegoldClientURLTB.Text = oAuth_row("mcegold_client_url").ToString
                    End If

                    mcegoldClientSecretTB.Text = oAuth_row("mcegold_client_secret").ToString
                    mcegoldRedirectTB.Text = oAuth_row("mcegold_redirect_url").ToString
                    mcegoldScopesTB.Text = oAuth_row("mcegold_scopes").ToString
                    mcegoldTenantIDTB.Text = oAuth_row("mcegold_tenant_id").ToString
                    mcegoldEndpointTB.Text = oAuth_row("mcegold_endpoint").ToString


                    eacClientIDTB.Text = oAuth_row("eac_client_id").ToString
                    If t_ds.Tables("oauth_settings").Columns.Contains("eac_client_url") Then
                        eacClientURLTB.Text = oAuth_row("eac_client_url").ToString
                    End If

                    eacClientSecretTB.Text = oAuth_row("eac_client_secret").ToString
                    eacRedirectTB.Text = oAuth_row("eac_redirect_url").ToString
                    eacScopesTB.Text = oAuth_row("eac_scopes").ToString
                    eacTenantIDTB.Text = oAuth_row("eac_tenant_id").ToString
                    eacEndpointTB.Text = oAuth_row("eac_endpoint").ToString

                    ' Nothing is read back for the version columns, so _megoldOAuthVersion and
                    ' _eacOAuthVersion start empty on each opening.
                    oAuth_row = Nothing
                End If
            End If
        Catch ex As Exception
            'do nothing 
        End Try
    End Sub
    ''' <summary>
    ''' Creates the "oauth_settings" table with all sixteen string columns, but only when the table
    ''' is missing. A table that already came from stored XML is used as-is.
    ''' </summary>
    Private Sub buildOAuthTable(ByRef incoming_dataset As DataSet)
        If incoming_dataset.Tables.Contains("oauth_settings") = False Then
            incoming_dataset.Tables.Add("oauth_settings")
            incoming_dataset.Tables("oauth_settings").Columns.Add("mcegold_client_id")
            incoming_dataset.Tables("oauth_settings").Columns.Add("mcegold_client_url")
            incoming_dataset.Tables("oauth_settings").Columns.Add("mcegold_client_secret")
            incoming_dataset.Tables("oauth_settings").Columns.Add("mcegold_redirect_url")
            incoming_dataset.Tables("oauth_settings").Columns.Add("mcegold_scopes")
            incoming_dataset.Tables("oauth_settings").Columns.Add("mcegold_tenant_id")
            incoming_dataset.Tables("oauth_settings").Columns.Add("mcegold_endpoint")
            incoming_dataset.Tables("oauth_settings").Columns.Add("mcegold_oauth_version")

            incoming_dataset.Tables("oauth_settings").Columns.Add("eac_client_id")
            incoming_dataset.Tables("oauth_settings").Columns.Add("eac_client_url")
            incoming_dataset.Tables("oauth_settings").Columns.Add("eac_client_secret")
            incoming_dataset.Tables("oauth_settings").Columns.Add("eac_redirect_url")
            incoming_dataset.Tables("oauth_settings").Columns.Add("eac_scopes")
            incoming_dataset.Tables("oauth_settings").Columns.Add("eac_tenant_id")
            incoming_dataset.Tables("oauth_settings").Columns.Add("eac_endpoint")
            incoming_dataset.Tables("oauth_settings").Columns.Add("eac_oauth_version")
            ' Commits the new schema so that only the row added later counts as a change.
            incoming_dataset.AcceptChanges()
        End If
    End Sub
    ''' <summary>
    ''' True only when both groups pass their checks; And evaluates both sides.
    ''' </summary>
    Private Function areAllFieldsFilled() As Boolean
        Dim fields_all_filled As Boolean = False

        fields_all_filled = areAllMCEGoldFieldsFilled() And areAllEACFieldsFilled()

        Return fields_all_filled
    End Function
    Private Function areAllMCEGoldFieldsFilled() As Boolean
        Dim fields_all_filled As Boolean = False

        ' Checks six MCEGold fields for non-empty text without trimming, so a box holding only
        ' spaces counts as filled.
        If mcegoldClientIDTB.Text.Length > 0 And mcegoldClientURLTB.Text.Length > 0 And mcegoldRedirectTB.Text.Length > 0 And
            mcegoldScopesTB.Text.Length > 0 And mcegoldTenantIDTB.Text.Length > 0 And mcegoldEndpointTB.Text.Length > 0 Then
            fields_all_filled = True
        End If

        Return fields_all_filled
    End Function
    Private Function areAllEACFieldsFilled() As Boolean
        Dim fields_all_filled As Boolean = False

        ' Seven PdMAEYE fields are checked here, the client secret among them.
        If eacClientIDTB.Text.Length > 0 And eacClientURLTB.Text.Length > 0 And eacClientSecretTB.Text.Length > 0 And
            eacRedirectTB.Text.Length > 0 And eacScopesTB.Text.Length > 0 And eacTenantIDTB.Text.Length > 0 And eacEndpointTB.Text.Length > 0 Then
            fields_all_filled = True
        End If

        Return fields_all_filled
    End Function
    ''' <summary>
    ''' Appends one translated line per failing URL to return_message (passed ByRef) and returns
    ''' False if any fails. The MCEGold redirect and endpoint are always probed. The PdMAEYE ones
    ''' are probed only when non-blank, so an empty PdMAEYE group does not block Apply.
    ''' </summary>
    Private Function areALLURLsValid(ByRef return_message As String) As Boolean
        Dim return_bool As Boolean = True

        ' Starts the list on a new line under the caller's heading text.
        return_message &= Environment.NewLine

        _runingSomething = True

        If WebsiteExists(Me.mcegoldRedirectTB.Text) = False Then
            return_message &= MultiLang.Translate(" - MCEGold Redirect URL") & Environment.NewLine
            return_bool = False
        End If


        If WebsiteExists(Me.mcegoldEndpointTB.Text) = False Then
            return_message &= MultiLang.Translate(" - MCEGold EndPoint URL") & Environment.NewLine
            return_bool = False
        End If


        If eacRedirectTB.Text.Trim <> "" Then
            If WebsiteExists(Me.eacRedirectTB.Text) = False Then
                return_message &= MultiLang.Translate(" - PdMAEYE Redirect URL") & Environment.NewLine
                return_bool = False
            End If
        End If


        If eacEndpointTB.Text.Trim <> "" Then
            If WebsiteExists(Me.eacEndpointTB.Text) = False Then
                return_message &= MultiLang.Translate(" - PdMAEYE EndPoint URL") & Environment.NewLine
                return_bool = False
            End If
        End If

        _runingSomething = False


        Return return_bool
    End Function

    ''' <summary>
    ''' Returns True only if WebClient.OpenRead gets a response stream. HTTP error statuses, bad URL
    ''' syntax, empty input and network failures all raise exceptions, and each of these gives
    ''' False.
    ''' </summary>
    Public Function WebsiteExists(ByVal incoming_url As String) As Boolean

        Dim return_bool As Boolean = False
        Try

            Using client = New System.Net.WebClient()
                ' The stream is opened only to prove the URL answers; nothing is read from it.
                Using stream = client.OpenRead(incoming_url)
                    return_bool = True
                End Using
            End Using
        Catch ex As System.Net.WebException
            return_bool = False
        Catch ex As System.Exception
            return_bool = False
        End Try

        Return return_bool
    End Function

    ''' <summary>
    ''' Blocks closing while _runingSomething is True and shows a message instead.
    ''' </summary>
    Private Sub closeAuthModeBtn_Click(sender As Object, e As EventArgs) Handles closeAuthModeBtn.Click
        If _runingSomething = True Then
            MessageBox.Show(MultiLang.TranslateFormat("A process is still running.{0}Please wait until it is complete to try closing again", Environment.NewLine), MultiLang.Translate("Active Process"), MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Copies every MCEGold box into its PdMAEYE counterpart only when the box is checked;
    ''' unchecking leaves the text alone. The copies fire EAC_TextChanged, so the PdMAEYE group must
    ''' be tested again.
    ''' </summary>
    Private Sub copySettingsCB_CheckedChanged(sender As Object, e As EventArgs) Handles copySettingsCB.CheckedChanged
        If Me.copySettingsCB.Checked Then
            eacClientIDTB.Text = mcegoldClientIDTB.Text
            eacClientURLTB.Text = mcegoldClientURLTB.Text
            eacClientSecretTB.Text = mcegoldClientSecretTB.Text
            eacRedirectTB.Text = mcegoldRedirectTB.Text
            eacScopesTB.Text = mcegoldScopesTB.Text
            eacTenantIDTB.Text = mcegoldTenantIDTB.Text
            eacEndpointTB.Text = mcegoldEndpointTB.Text
        End If
    End Sub
    ''' <summary>
    ''' Apply reaches this point only when enableApplyButton allowed it. URL probing runs first. If
    ''' it passes, the stored XML is re-read, the settings table is rebuilt to one row and the
    ''' result is written back.
    ''' </summary>
    Private Sub applyAuthModeBtn_Click(sender As Object, e As EventArgs) Handles applyAuthModeBtn.Click
        'apply's the new oauth setting to the DB info
        Dim return_message As String = MultiLang.Translate("The following URLs could not be validated : ")
        ' On failure the form stays open so the fields can be corrected.
        If Not Me.areALLURLsValid(return_message) Then
            MessageBox.Show(MultiLang.TranslateFormat("{0}Please check the fields and try again", return_message), MultiLang.Translate("Invalid URLs"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Dim incoming_dataset As New DataSet

            Try
                'get the DS from the DBInfo and assign it to the DS we are using for this form
                incoming_dataset.ReadXml(New StringReader(CStr(_dbInfo.Tables(0).Rows(0).Item("data_value"))))

                'add table
                buildOAuthTable(incoming_dataset)
                ' Removes earlier rows so that exactly one settings row is stored; readers take
                ' row 0.
                incoming_dataset.Tables("oauth_settings").Rows.Clear()

                Dim t_dr As DataRow
                t_dr = incoming_dataset.Tables("oauth_settings").NewRow

                t_dr.Item("mcegold_client_id") = Me.mcegoldClientIDTB.Text
                t_dr.Item("mcegold_client_url") = Me.mcegoldClientURLTB.Text
                t_dr.Item("mcegold_client_secret") = Me.mcegoldClientSecretTB.Text
                t_dr.Item("mcegold_redirect_url") = Me.mcegoldRedirectTB.Text
                t_dr.Item("mcegold_scopes") = Me.mcegoldScopesTB.Text
                t_dr.Item("mcegold_tenant_id") = Me.mcegoldTenantIDTB.Text
                t_dr.Item("mcegold_endpoint") = Me.mcegoldEndpointTB.Text
                ' The version values come from the last passing test for each group in this
                ' session.
                t_dr("mcegold_oauth_version") = _megoldOAuthVersion

                t_dr.Item("eac_client_id") = Me.eacClientIDTB.Text
                t_dr.Item("eac_client_url") = Me.eacClientURLTB.Text
                t_dr.Item("eac_client_secret") = Me.eacClientSecretTB.Text
                t_dr.Item("eac_redirect_url") = Me.eacRedirectTB.Text
                t_dr.Item("eac_scopes") = Me.eacScopesTB.Text
                t_dr.Item("eac_tenant_id") = Me.eacTenantIDTB.Text
                t_dr.Item("eac_endpoint") = Me.eacEndpointTB.Text
                t_dr("eac_oauth_version") = _eacOAuthVersion
                ' If a table read from older XML lacks one of these columns, the assignments above
                ' throw and the catch reports a save error instead.
                incoming_dataset.Tables("oauth_settings").Rows.Add(t_dr)


                incoming_dataset.AcceptChanges()
                ' GetXml serialises the whole DataSet, so other tables held in the same XML are
                ' kept alongside the new row.
                _dbInfo.Tables(0).Rows(0).Item("data_value") = incoming_dataset.GetXml
                VALID_CHANGES = True
            Catch ex As Exception
                Debug.DisplayError(ex, "OAuth Save Error")
                MessageBox.Show(MultiLang.TranslateFormat("An error occurred while trying to save the settings.{0}Please check the fields and try again", Environment.NewLine), MultiLang.Translate("Error Saving Settings"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                VALID_CHANGES = False
            End Try

            ' Closes on success and after a save error; the caller tells the two apart by
            ' VALID_CHANGES.
            Me.Close()

        End If



    End Sub

    ''' <summary>
    ''' Fills an empty client URL from the tenant ID, but only when the endpoint points at the
    ''' Microsoft login host. Example: tenant "abc" with an endpoint containing "v2.0" gives the
    ''' login host followed by "abc/v2.0"; without "v2.0" it ends at "abc". An existing client URL
    ''' is never overwritten.
    ''' </summary>
    Private Sub mcegoldFieldTB_Leave(sender As Object, e As EventArgs) Handles mcegoldTenantIDTB.Leave, mcegoldClientIDTB.Leave
        If mcegoldClientURLTB.Text.Trim().Length = 0 And mcegoldTenantIDTB.Text.Trim().Length > 0 Then
            If mcegoldEndpointTB.Text.Contains("https://login.microsoftonline.com/") Then
                mcegoldClientURLTB.Text = "https://login.microsoftonline.com/" & mcegoldTenantIDTB.Text.Trim()
                If mcegoldEndpointTB.Text.Contains("v2.0") Then
                    mcegoldClientURLTB.Text &= "/v2.0"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same derivation as the MCEGold handler, applied to the PdMAEYE boxes.
    ''' </summary>
    Private Sub eacFieldTB_Leave(sender As Object, e As EventArgs) Handles eacTenantIDTB.Leave, eacClientIDTB.Leave
        If eacClientURLTB.Text.Trim().Length = 0 And eacTenantIDTB.Text.Trim().Length > 0 Then
            If eacEndpointTB.Text.Contains("https://login.microsoftonline.com/") Then
                eacClientURLTB.Text = "https://login.microsoftonline.com/" & eacTenantIDTB.Text.Trim()
                If eacEndpointTB.Text.Contains("v2.0") Then
                    eacClientURLTB.Text &= "/v2.0"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The test is refused unless areAllMCEGoldFieldsFilled passes. The trimmed values are passed
    ''' to oAuthForm with 0 as the first argument, and its result is read after the modal dialog
    ''' closes.
    ''' </summary>
    Private Sub testMCEGoldConnectionBtn_Click(sender As Object, e As EventArgs) Handles testMCEGoldConnectionBtn.Click
        If Not areAllMCEGoldFieldsFilled() Then
            MessageBox.Show(MultiLang.Translate("Please fill in all MCEGold fields"), MultiLang.Translate("Empty Fields"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim oAuthForm As New oAuthForm()
            oAuthForm.formInitialize(0, mcegoldClientIDTB.Text.Trim(), mcegoldClientURLTB.Text.Trim(), mcegoldRedirectTB.Text.Trim(),
                                     mcegoldScopesTB.Text.Trim(), mcegoldTenantIDTB.Text.Trim(), mcegoldEndpointTB.Text.Trim(), mcegoldClientSecretTB.Text.Trim())
            oAuthForm.ShowDialog()
            _megoldOAuthValidated = oAuthForm.DID_OAUTH_PASS
            ' A failed test clears the flag but keeps any version recorded by an earlier pass.
            If _megoldOAuthValidated Then
                _megoldOAuthVersion = oAuthForm.GET_OAUTH_VERSION
            End If
            Me.enableApplyButton()
        End If
    End Sub

    ''' <summary>
    ''' Apply is enabled when both groups have passed. It is also enabled when MCEGold has passed
    ''' and every PdMAEYE box is empty. Example: MCEGold passed and only the PdMAEYE scopes box
    ''' holds text, so Apply stays disabled until that group is tested or cleared. A passing PdMAEYE
    ''' test alone never enables it.
    ''' </summary>
    Private Sub enableApplyButton()
        applyAuthModeBtn.Enabled = False
        If _megoldOAuthValidated And _eacOAuthValidated Then
            applyAuthModeBtn.Enabled = True
        Else
            If _megoldOAuthValidated Then
                If eacClientIDTB.Text.Length = 0 And eacClientURLTB.Text.Length = 0 And eacClientSecretTB.Text.Length = 0 And
                    eacRedirectTB.Text.Length = 0 And eacScopesTB.Text.Length = 0 And eacTenantIDTB.Text.Length = 0 And eacEndpointTB.Text.Length = 0 Then
                    applyAuthModeBtn.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Downloads a JSON configuration document and returns 2 if its "issuer", or failing that its
    ''' "authorization_endpoint", contains "v2.0", and 1 otherwise. Example: an issuer without
    ''' "v2.0" and an authorization endpoint containing "v2.0" gives 2. Any download or parse error
    ''' is written to the console and gives the default 2.
    ''' </summary>
    Public Async Function CheckOpenIdVersion(config_endpoint As String) As Task(Of Integer)
        Dim open_Id_version As Integer = 2 ' Default to 2 if we can't determine the version

        Using httpClient As New Net.Http.HttpClient()
            Try
                Dim response As String = Await httpClient.GetStringAsync(config_endpoint)
                Dim configJson As JObject = JObject.Parse(response)
                Dim issuer As String = configJson.Value(Of String)("issuer")

                If Not String.IsNullOrEmpty(issuer) AndAlso issuer.Contains("v2.0") Then
                    open_Id_version = 2
                Else
                    Dim authorizationEndpoint As String = configJson.Value(Of String)("authorization_endpoint")
                    If Not String.IsNullOrEmpty(authorizationEndpoint) AndAlso authorizationEndpoint.Contains("v2.0") Then
                        open_Id_version = 2
                    Else
                        open_Id_version = 1
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine($"Error checking configuration: {ex.Message}")
            End Try
        End Using

        Return open_Id_version
    End Function

    ''' <summary>
    ''' Mirrors the MCEGold test for the PdMAEYE fields, passing 1 as oAuthForm's first argument.
    ''' The handler is declared Async but awaits nothing, so it runs synchronously.
    ''' </summary>
    Private Async Sub testPdMAEYEConnectionBtn_Click(sender As Object, e As EventArgs) Handles testPdMAEYEConnectionBtn.Click
        If Not areAllEACFieldsFilled() Then
            MessageBox.Show(MultiLang.Translate("Please fill in all PdMAEYE fields"), MultiLang.Translate("Empty Fields"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Dim oAuthForm As New oAuthForm()
            oAuthForm.formInitialize(1, eacClientIDTB.Text.Trim(), eacClientURLTB.Text.Trim(), eacRedirectTB.Text.Trim(),
                                     eacScopesTB.Text.Trim(), eacTenantIDTB.Text.Trim(), eacEndpointTB.Text.Trim(), eacClientSecretTB.Text.Trim())
            oAuthForm.ShowDialog()
            _eacOAuthValidated = oAuthForm.DID_OAUTH_PASS
            If _eacOAuthValidated Then
                _eacOAuthVersion = oAuthForm.GET_OAUTH_VERSION
            End If
            Me.enableApplyButton()
        End If


    End Sub

End Class
