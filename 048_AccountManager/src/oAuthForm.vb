' Checks that an OpenID configuration endpoint can be reached, then tries to get an OAuth access
' token, showing each outcome in a text box and a status message. The caller sets the connection
' values with formInitialize before the form is shown, because the Shown handler reads them.
' getToken starts only if the endpoint test passes. It stores the token, its "ver" claim and a
' pass flag, which callers read through the read-only properties. While getToken runs,
' _processRunning blocks the close button.
Imports belmemex.util

Public Class oAuthForm
    Private _apiScopes As String = ""
    Private _clientID As String = ""
    Private _clientURL As String = ""
    Private _clientSecret As String = ""
    Private _redirectURI As String = ""
    Private _tenantID As String = ""
    Private _openIdConfigurationEndpoint As String = ""

    ''' <summary>
    ''' Set to True only for the duration of getToken; closeBtn_Click checks it before allowing
    ''' Close.
    ''' </summary>
    Private _processRunning As Boolean = False
    Private _oAuthConnectionPassed As Boolean = False
    ''' <summary>
    ''' Stays "2" unless a non-empty token is returned, when it takes the token's "ver" claim.
    ''' </summary>
    Private _oAuthVersion As String = "2"
    Private _oAuthToken As String = ""

    ''' <summary>
    ''' 0 selects GetAccessTokenAsync; any other value selects GetSilentAccessTokenAsync followed by
    ''' ValidateToken.
    ''' </summary>
    Private _mode As Integer = 0

    Public ReadOnly Property DID_OAUTH_PASS() As Boolean
        Get
            Return _oAuthConnectionPassed
        End Get
    End Property

    Public ReadOnly Property GET_OAUTH_VERSION() As String
        Get
            Return _oAuthVersion
        End Get
    End Property

    Public ReadOnly Property GET_OAUTH_TOKEN() As String
        Get
            Return _oAuthToken
        End Get
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BringToFront()
        CenterToParent()
    End Sub

    ''' <summary>
    ''' Only stores values; call it before Show, since the Shown handler uses these fields straight
    ''' away.
    ''' </summary>
    Public Sub formInitialize(ByVal app_mode As Integer, ByVal client_id As String, ByVal client_url As String, ByVal redirect_url As String, ByVal api_scopes As String, ByVal tenant_id As String, ByVal open_api_endpoint As String, ByVal client_secret As String)
        _mode = app_mode
        _apiScopes = api_scopes
        _clientID = client_id
        _clientURL = client_url
        _clientSecret = client_secret
        _redirectURI = redirect_url
        _tenantID = tenant_id
        _openIdConfigurationEndpoint = open_api_endpoint
    End Sub

    ''' <summary>
    ''' Handles Shown despite its name, so it runs once the form is visible; DoEvents lets the form
    ''' paint before the blocking endpoint test.
    ''' </summary>
    Private Sub oAuthForm_Load(sender As Object, e As EventArgs) Handles MyBase.Shown
        Windows.Forms.Application.DoEvents()

        If testWebServicesConnection() Then
            setURLTextBox("Passed", Color.LightGreen)
            ' Set before getToken so this shows while the request runs; its result replaces this
            ' text later.
            setOauthTextBox(MultiLang.Translate("Pending"))
            ' getToken is an Async Sub, so this call returns at its first Await and the handler
            ' ends while the request continues.
            getToken()
        Else
            ' getToken is skipped here, so the token stays "" and the version keeps its default.
            _oAuthConnectionPassed = False
            setURLTextBox("Failed", Color.Red)
            Windows.Forms.Application.DoEvents()
        End If
    End Sub

    Private Sub setOauthTextBox(ByVal display_text As String, Optional ByVal back_color As Color = Nothing)
        oAuthValidationTB.Text = display_text
        ' An omitted color arrives as Color.Empty, which leaves the current background unchanged.
        If Not back_color.IsEmpty Then oAuthValidationTB.BackColor = back_color
        Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub setURLTextBox(ByVal display_text As String, Optional ByVal back_color As Color = Nothing)
        urlConnectionTestTB.Text = display_text
        If Not back_color.IsEmpty Then urlConnectionTestTB.BackColor = back_color
        Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Passes only if OpenRead returns a stream; the response body is never read. The call runs on
    ''' the UI thread.
    ''' </summary>
    Private Function testWebServicesConnection() As Boolean
        testWebServicesConnection = False

        setURLTextBox("Testing", Color.LightGreen)

        Try
            Using client = New System.Net.WebClient()
                Using stream = client.OpenRead(_openIdConfigurationEndpoint)
                    'open api endpoint address worked, so we should be fine.
                    testWebServicesConnection = True
                End Using
            End Using
        Catch ex2 As System.Net.WebException
            ' Every exception, of either type, is reported as a failed connection.
            testWebServicesConnection = False
        Catch ex As Exception
            testWebServicesConnection = False
        End Try
    End Function

    Private Sub closeBtn_Click(sender As Object, e As EventArgs) Handles closeBtn.Click
        ' Prevents closing the form while the token request is still running.
        If _processRunning Then
            MessageBox.Show("A Process is running." & Environment.NewLine & "Please wait until it has completed and try closing later", "Process Running", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Me.Close()
        End If
    End Sub

    Private Async Sub getToken()
        _processRunning = True
        Dim id_used As Boolean = False

        Dim oAuthClient As oAuthClass

        oAuthClient = New oAuthClass(Me, _clientID, _tenantID, _redirectURI, _apiScopes, _openIdConfigurationEndpoint, _clientSecret, 2, _clientURL)

        Try
            If (_mode = 0) Then
                'live mode, so make a true connection.
                _oAuthToken = Await oAuthClient.GetAccessTokenAsync()
                ' An empty token is treated as failure for this path.
                If _oAuthToken = "" Then
                    statusTB.Text = "Could not validate OAuth Account." & Environment.NewLine & "Please check your credentials and try again later."
                    _oAuthConnectionPassed = False
                    setOauthTextBox(MultiLang.Translate("Failed"), Color.Red)
                Else
                    ' The "ver" claim from the token is stored so GET_OAUTH_VERSION reflects the
                    ' token that was received.
                    _oAuthVersion = oAuthClient.GetTokenPropertyValue(_oAuthToken, "ver")
                    statusTB.Text = MultiLang.Translate("All fields passed validation testing")
                    _oAuthConnectionPassed = True
                    setOauthTextBox(MultiLang.Translate("Passed"), Color.LightGreen)
                End If
            Else
                _oAuthToken = Await oAuthClient.GetSilentAccessTokenAsync()
                If _oAuthToken = "" Then
                    statusTB.Text = oAuthClient.GET_TOKEN_VALIDATION_ERROR
                    _oAuthConnectionPassed = False
                    setOauthTextBox(MultiLang.Translate("Failed"), Color.Red)
                Else
                    _oAuthVersion = oAuthClient.GetTokenPropertyValue(_oAuthToken, "ver")

                    ' A silent token counts as passed only if ValidateToken also returns True;
                    ' otherwise the client's validation error text is shown.
                    id_used = Await oAuthClient.ValidateToken(_oAuthToken)

                    If id_used Then
                        statusTB.Text = MultiLang.Translate("All fields passed validation testing")
                        _oAuthConnectionPassed = True
                        setOauthTextBox(MultiLang.Translate("Passed"), Color.LightGreen)
                    Else
                        statusTB.Text = oAuthClient.GET_TOKEN_VALIDATION_ERROR
                        _oAuthConnectionPassed = False
                        setOauthTextBox(MultiLang.Translate("Failed"), Color.Red)
                    End If

                End If
            End If

        Catch ex As Exception
            ' Exceptions from any Await surface here, since an Async Sub has no caller to pass
            ' them to.
            statusTB.Text = ex.Message
            _oAuthConnectionPassed = False
            setOauthTextBox(MultiLang.Translate("Failed"), Color.Red)
        End Try

        ' Reached after both the success and the caught failure paths, which lets closeBtn close
        ' the form again.
        _processRunning = False
    End Sub
End Class
