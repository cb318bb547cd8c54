' Checks that the OAuth server is reachable by opening the OpenID configuration endpoint, then
' either requests an access token through oAuthClass or, when offline in local mode, falls back to
' the last logged-in Windows account or a PIN entry. formInitialize must run before the form is
' shown, because the Shown handler reads the endpoint and client settings it stores. Results are
' left in the public fields AUTHENTICATION_MODE, VALID_USING_PIN, PIN_USER_NAME,
' VALID_OAUTH_VALIDATION and AUTH_TOKEN for the caller to read after the form closes.
' _processRunning keeps the close button from closing the form while a token request is in flight.
Imports System.ComponentModel
Imports System.Net

Imports belmemex.util

Public Class oAuthForm
    ''' <summary>
    ''' Chooses the offline behaviour: MCEGoldLocal offers the last-login fallback, and
    ''' MCEGoldWebServices saves the token after a successful request.
    ''' </summary>
    Private _mcegoldAppMode As AppMode
    ''' <summary>
    ''' Late-bound; getToken assigns and calls its OAuthClass member, so the object passed in must
    ''' expose one.
    ''' </summary>
    Private _mainFormRef As Object
    Private _pdlRef As Object
    Private _apiScopes As String = ""
    Private _clientID As String = ""
    Private _clientURL As String = ""
    Private _clientSecret As String = ""
    Private _redirectURI As String = ""
    Private _tenantID As String = ""
    Private _openIdConfigurationEndpoint As String = ""
    Private _oAuthVersion As Integer = 2

    Private _processRunning As Boolean = False
    ''' <summary>
    ''' Lifetime in seconds of a time key: 900 is 15 minutes. The same span is used to generate a
    ''' key after a SID match and to validate a typed PIN.
    ''' </summary>
    Private _passKeyTimeSpanInseconds As Integer = 900

    ''' <summary>
    ''' Stays "2" after a successful online token request; both the PIN login and the offline
    ''' last-login path set it to "3".
    ''' </summary>
    Public AUTHENTICATION_MODE As String = "2"
    Public VALID_USING_PIN As Boolean = False
    Public PIN_USER_NAME As String = ""
    Public VALID_OAUTH_VALIDATION As Boolean = False
    Public AUTH_TOKEN As String = ""

    Public Sub New()

        InitializeComponent()

        ' Fixed layout for the connection-test view; the PIN button stays hidden until an offline
        ' path reveals it.
        Me.Size = New Size(390, 287)
        Me.closeBtn.Location = New Point(149, 191)
        Me.loadPinPanelBtn.Visible = False
        Me.TopMost = True
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Only stores its arguments, with no checks, so empty or wrong values show up later as a
    ''' failed connection test or token request.
    ''' </summary>
    Public Sub formInitialize(ByRef main_form As Object, ByRef pdl_ref As Object, ByVal mcegold_app_mode As AppMode,
                              client_id As String, client_url As String, redirect_url As String, api_scopes As String,
                              tenant_id As String, open_api_endpoint As String, client_secret As String, oauth_version As Integer)

        _mainFormRef = main_form
        _pdlRef = pdl_ref
        _mcegoldAppMode = mcegold_app_mode

        _apiScopes = api_scopes
        _clientID = client_id
        _clientURL = client_url
        _clientSecret = client_secret
        _redirectURI = redirect_url
        _tenantID = tenant_id
        _openIdConfigurationEndpoint = open_api_endpoint
        _oAuthVersion = oauth_version

    End Sub

    ''' <summary>
    ''' Bound to Shown rather than Load, so the form is already visible during the blocking
    ''' connection test; DoEvents lets it paint first.
    ''' </summary>
    Private Sub oAuthForm_Load(sender As Object, e As EventArgs) Handles Me.Shown

        Application.DoEvents()

        If testWebServicesConnection() Then

            setURLTextBox(MultiLang.Translate("Passed"), Color.LightGreen)
            Me.setOauthTextBox(MultiLang.Translate("Pending"))
            ' getToken is an Async Sub and is not awaited, so this handler returns at once and
            ' getToken closes the form itself on success.
            Me.getToken()

        Else

            setURLTextBox(MultiLang.Translate("Failed"), Color.Red)
            Me.closeBtn.Visible = True

            If Me._mcegoldAppMode = AppMode.MCEGoldLocal Then

                Dim last_username As String = Nothing
                Dim last_sid As String = Nothing

                Me.emailTB.ReadOnly = True
                ' Fills last_username and last_sid through ByRef arguments.
                oAuthClass.getLastLoggedInUserInfo(last_username, last_sid)

                Dim disp_pin_username_box As Boolean = False

                ' In VB a Nothing string compares equal to "", so a missing SID takes this branch
                ' too; the form closes with AUTH_TOKEN still empty.
                If last_sid = "" Then

                    Me.emailTB.ReadOnly = False

                    System.Windows.Forms.MessageBox.Show(MultiLang.TranslateFormat("Windows Login Credentials do not match last OAuth Logon or are not available.{0}Reconnect to the Internet to renew OAuth Logon Credentials", Environment.NewLine),
                                                         MultiLang.Translate("Windows Account Mismatch"),
                                                         System.Windows.Forms.MessageBoxButtons.OK,
                                                         System.Windows.Forms.MessageBoxIcon.Information)

                    Me.Close()
                Else

                    If MessageBox.Show(MultiLang.Translate("Would you like to proceed with last Authentication?"),
                                           MultiLang.Translate("OAuth Authentication Not Available"),
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Question) = DialogResult.Yes Then

                        Dim current_logged_in_sid As String = oAuthClass.getLoginSID()

                        Debug.WriteLine("last email - " + last_username)
                        Debug.WriteLine("last SID - " + last_sid)

                        Me.emailTB.Text = last_username

                        Debug.WriteLine("current SID - " + current_logged_in_sid)

                        ' Both SIDs are trimmed before comparing. On a match, a fresh time key for
                        ' the last user becomes AUTH_TOKEN and the mode becomes "3" without any
                        ' PIN being typed.
                        If current_logged_in_sid.Trim() = last_sid.Trim() Then

                            disp_pin_username_box = False
                            Me.AUTHENTICATION_MODE = "3"
                            Me.VALID_USING_PIN = True
                            Me.AUTH_TOKEN = TimeKeyClass.TimeKeyGenerate(last_username, _passKeyTimeSpanInseconds)
                            Me.PIN_USER_NAME = last_username
                            Me.VALID_OAUTH_VALIDATION = True

                            Me.setOauthTextBox(MultiLang.Translate("Passed"), Color.LightGreen)
                        Else
                            Me.AUTH_TOKEN = ""
                            System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Windows Login Credentials do not match last OAuth Logon"),
                                             MultiLang.Translate("Windows Account Mismatch"),
                                             System.Windows.Forms.MessageBoxButtons.OK,
                                             System.Windows.Forms.MessageBoxIcon.Information)

                        End If

                        ' Every outcome on the offline local path closes the form, leaving the
                        ' caller to read the public fields.
                        Me.Close()
                    Else
                        Me.Close()
                    End If
                End If

                If disp_pin_username_box Then
                    Me.statusTB.Text = MultiLang.TranslateFormat("Could not connect to OAuth Server.{0}You can try logging into MCEGold Local using your PIN", Environment.NewLine)
                    closeBtn.Location = New Point(235, 178)
                    Me.loadPinPanelBtn.Visible = True
                End If
            Else
                ' Outside local mode there is no fallback, so the visible close button is the only
                ' way out.
                Me.statusTB.Text = MultiLang.TranslateFormat("Could not connect to OAuth Server.{0}Please check your Internet connection and try again later.", Environment.NewLine)

            End If

            Application.DoEvents()

        End If

    End Sub

    Private Sub setOauthTextBox(display_text As String, Optional back_color As Color = Nothing)
        oAuthValidationTB.Text = display_text
        ' An omitted colour defaults to Color.Empty, whose IsEmpty is True, so the existing
        ' background is kept.
        If Not back_color.IsEmpty Then oAuthValidationTB.BackColor = back_color
        ' Pumps messages so the new text paints even while the UI thread is busy with synchronous
        ' work.
        Application.DoEvents()
    End Sub

    Private Sub setURLTextBox(display_text As String, Optional back_color As Color = Nothing)
        urlConnectionTestTB.Text = display_text
        If Not back_color.IsEmpty Then urlConnectionTestTB.BackColor = back_color
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Success only means the endpoint could be opened; the stream is never read. Any exception,
    ''' web-related or not, yields False.
    ''' </summary>
    Private Function testWebServicesConnection() As Boolean
        Dim connection_ok As Boolean = False

        With Me

            setURLTextBox(MultiLang.Translate("Testing"), Color.LightGreen)

            Try
                Using client As New WebClient
                    Using stream As IO.Stream = client.OpenRead(Me._openIdConfigurationEndpoint)
                        connection_ok = True
                    End Using
                End Using
            Catch ex As WebException
                connection_ok = False
            Catch ex As Exception
                connection_ok = False
            End Try

            Return connection_ok

        End With

    End Function

    Private Sub closeBtn_Click(sender As Object, e As EventArgs) Handles closeBtn.Click

        ' True only while getToken awaits the token request.
        If _processRunning Then

            MessageBox.Show(MultiLang.TranslateFormat("A Process is running.{0}Please wait until it has completed and try closing later", Environment.NewLine),
                            MultiLang.Translate("Process Running"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)

        Else

            Me.Close()

        End If

    End Sub

    Private Sub pinCloseBtn_Click(sender As Object, e As EventArgs) Handles pinCloseBtn.Click
        Me.Close()
    End Sub

    Private Sub loadPinPanelBtn_Click(sender As Object, e As EventArgs) Handles loadPinPanelBtn.Click
        ' Collapsing the split container's first panel leaves only the second panel on screen.
        mainSC.Panel1Collapsed = True
    End Sub

    Private Sub pinLoginBtn_Click(sender As Object, e As EventArgs) Handles pinLoginBtn.Click

        Dim valid_pin_userid As Boolean = False

        ' Both the email and PIN boxes must be non-empty; whitespace-only input passes this check,
        ' because the values are trimmed only later.
        If (emailTB.Text.Length > 0 And pinTB.Text.Length > 0) = False Then

            MessageBox.Show(MultiLang.Translate("Please ensure all fields are filled."),
                            MultiLang.Translate("Missing Fields"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
        Else

            ' These are set before validation, so they stay set even when the PIN is rejected and
            ' only VALID_OAUTH_VALIDATION reports the failure.
            Me.AUTHENTICATION_MODE = "3"
            Me.VALID_USING_PIN = True

            ' The PIN is checked as a time key tied to the trimmed email, using the same
            ' 900-second span that TimeKeyGenerate uses.
            Me.VALID_OAUTH_VALIDATION = TimeKeyClass.TimeKeyValidate(pinTB.Text.Trim(), emailTB.Text.Trim(), Me._passKeyTimeSpanInseconds)

            If Me.VALID_OAUTH_VALIDATION = False Then

                Me.AUTH_TOKEN = ""
                MessageBox.Show(MultiLang.Translate("This PassCode is invalid. Please check the PassCode and try again"),
                                MultiLang.Translate("Invalid PassCode"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)

            Else

                Me.PIN_USER_NAME = emailTB.Text.Trim()
                ' On success the validated PIN itself becomes the token returned to the caller.
                Me.AUTH_TOKEN = pinTB.Text.Trim()
                Me.Close()

            End If

        End If

    End Sub

    Private Async Sub getToken()
        _processRunning = True

        Try

            ' Creates a new oAuthClass on the main form each time, passing this form and every
            ' setting stored by formInitialize.
            _mainFormRef.OAuthClass = New oAuthClass(Me, _clientID, _tenantID, _redirectURI, _apiScopes, _openIdConfigurationEndpoint,
                                             _clientSecret, _oAuthVersion, _clientURL)
            ' register a reference in the oAuth Class to the pdlUserControl
            _mainFormRef.OAuthClass.AddFormToList(_pdlRef)

            ' If the call throws, AUTH_TOKEN keeps its earlier value, normally "", so the failure
            ' branch below runs.
            AUTH_TOKEN = Await _mainFormRef.OAuthClass.GetAccessTokenAsync()

        Catch ex As Exception
            Debug.WriteLine("OAuth token request failed - " + ex.ToString())
        End Try

        ' Cleared on both success and failure, so the close button works again before the result
        ' is shown.
        _processRunning = False

        If AUTH_TOKEN = "" Then

            VALID_OAUTH_VALIDATION = False
            statusTB.Text = MultiLang.TranslateFormat("Could not validate OAuth Account.{0}Please check your credentials and try again later.", Environment.NewLine)
            Me.setOauthTextBox(MultiLang.Translate("Failed"), Color.Red)
            closeBtn.Visible = True

        Else
            ' The token and last-login file are saved only in web-services mode, each with an
            ' empty second argument.
            If Me._mcegoldAppMode = AppMode.MCEGoldWebServices Then
                oAuthClass.SaveToken(AUTH_TOKEN, "")
                oAuthClass.SaveLastLoginFile(AUTH_TOKEN, "")
            End If

            Me.setOauthTextBox(MultiLang.Translate("Passed"), Color.LightGreen)
            ' A successful online login closes the form, and the caller then reads AUTH_TOKEN and
            ' the other public fields.
            Me.Close()
        End If

    End Sub

End Class
