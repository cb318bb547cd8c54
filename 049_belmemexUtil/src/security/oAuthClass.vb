' Gets, checks and keeps OAuth tokens for sign-in. GetAccessTokenAsync reads the provider's OpenID
' configuration, posts a client-credentials request to its token endpoint and hands the token to
' every object registered through AddFormToList. ValidateToken checks the token's claims locally
' before it fetches the provider's published keys to check the signature. SaveToken and
' SaveLastLoginFile write SimpleAES-encrypted files that GetSilentAccessTokenAsync and
' getLastLoggedInUserInfo read back, all through FilePath, so writer and reader use the same
' folder. GetAccessTokenAsync, GetSilentAccessTokenAsync and ValidateToken report failure by
' returning "" or False with the reason in GET_TOKEN_VALIDATION_ERROR, and each clears it first,
' so it describes only the latest call.
Imports System.Net.Http
Imports System.Security.Cryptography
Imports System.Threading.Tasks
Imports System.Web.Script.Serialization

Namespace belmemex.util

    ''' <summary>
    ''' OAuth / OpenID Connect sign-in against the identity provider the database names
    ''' (db_info oauth settings: client id, tenant, redirect address, scopes, OpenID configuration
    ''' address, secret, token version, client address). The interactive sign-in host is not part
    ''' of the program: a token is requested from the provider's token endpoint (found through its
    ''' OpenID configuration) with the client's id and secret, over HttpClient; when the provider
    ''' cannot be reached the request fails and the token is "". Tokens are checked against the
    ''' provider's signing keys (RS256), issuer tenant, audience and expiry.
    ''' The last sign-in (e-mail and Windows account SID) and the token are kept, protected with
    ''' SimpleAES, in the user's application-data folder for the off-line log-in.
    ''' </summary>
    Public Class oAuthClass

        ''' <summary>
        ''' Both file names are joined to the folder by FilePath, so a save and the read that
        ''' follows it must pass the same folder argument ("" for the user's local application
        ''' data).
        ''' </summary>
        Private Const LAST_LOGIN_FILE As String = "oauth_last_login.dat"
        Private Const TOKEN_FILE As String = "oauth_token.dat"

        Private ReadOnly _form As Object
        Private ReadOnly _clientId As String
        Private ReadOnly _tenantId As String
        Private ReadOnly _redirectUri As String
        Private ReadOnly _scopes As String
        Private ReadOnly _openIdConfigurationEndpoint As String
        Private ReadOnly _clientSecret As String
        Private ReadOnly _version As Integer
        Private ReadOnly _clientUrl As String
        ''' <summary>
        ''' Objects that receive each new token from GetAccessTokenAsync; it is filled only through
        ''' AddFormToList, so targets must be added before the token is requested.
        ''' </summary>
        Private ReadOnly _forms As New List(Of Object)

        ''' <summary>Why the last token request or check failed.</summary>
        Public Property GET_TOKEN_VALIDATION_ERROR As String = ""

        ''' <summary>
        ''' Null settings are stored as "", so the later checks against "" (configuration address,
        ''' redirect address, client id, tenant) treat a missing setting and an empty one alike.
        ''' </summary>
        Public Sub New(ByVal form As Object, ByVal client_id As String, ByVal tenant_id As String, ByVal redirect_uri As String,
                       ByVal scopes As String, ByVal open_id_configuration_endpoint As String, ByVal client_secret As String,
                       ByVal oauth_version As Integer, ByVal client_url As String)
            _form = form
            _clientId = If(client_id, "")
            _tenantId = If(tenant_id, "")
            _redirectUri = If(redirect_uri, "")
            _scopes = If(scopes, "")
            _openIdConfigurationEndpoint = If(open_id_configuration_endpoint, "")
            _clientSecret = If(client_secret, "")
            _version = oauth_version
            _clientUrl = If(client_url, "")
        End Sub

        ''' <summary>An object (the data layer) that gets each new token through its SetOAuthToken.</summary>
        Public Sub AddFormToList(ByVal target As Object)
            ' The Contains check keeps a target from being added twice, so each target gets each
            ' token once; Nothing is ignored.
            If target IsNot Nothing AndAlso Not _forms.Contains(target) Then _forms.Add(target)
        End Sub

        ''' <summary>
        ''' An explicit configuration address always wins; otherwise the address is built from the
        ''' tenant, with a "/v2.0" path segment only when the token version is 2. With neither a
        ''' tenant nor an address it returns "", and both callers turn that into an error.
        ''' </summary>
        Private Function ConfigurationAddress() As String
            If _openIdConfigurationEndpoint <> "" Then Return _openIdConfigurationEndpoint
            If _tenantId = "" Then Return ""
            Dim path = If(_version = 2, "/v2.0/.well-known/openid-configuration", "/.well-known/openid-configuration")
            Return "https://login.microsoftonline.com/" & _tenantId & path
        End Function

        ''' <summary>
        ''' GetStringAsync throws on a non-success status, and the cast throws when the top-level
        ''' JSON is an array, since JavaScriptSerializer gives a Dictionary only for a JSON object;
        ''' callers let these reach their Catch.
        ''' </summary>
        Private Shared Async Function GetJsonAsync(ByVal client As HttpClient, ByVal address As String) As Task(Of Dictionary(Of String, Object))
            Dim text = Await client.GetStringAsync(address).ConfigureAwait(False)
            Return DirectCast(New JavaScriptSerializer().DeserializeObject(text), Dictionary(Of String, Object))
        End Function

        ''' <summary>A token from the provider; "" (with the reason in GET_TOKEN_VALIDATION_ERROR) when none is had.</summary>
        Public Async Function GetAccessTokenAsync() As Task(Of String)
            Dim token As String = ""
            Try
                GET_TOKEN_VALIDATION_ERROR = ""
                Dim address = ConfigurationAddress()
                ' Thrown rather than returned so the single Catch below sets the error text and
                ' the "" result.
                If address = "" Then Throw New InvalidOperationException("No OpenID configuration address is set.")
                Using client As New HttpClient
                    ' A provider that does not answer within 30 seconds raises an exception, which
                    ' ends in the Catch with token "".
                    client.Timeout = TimeSpan.FromSeconds(30)
                    Dim configuration = Await GetJsonAsync(client, address).ConfigureAwait(False)
                    Dim token_endpoint = CStr(configuration("token_endpoint"))
                    Dim fields As New Dictionary(Of String, String) From {
                        {"grant_type", "client_credentials"},
                        {"client_id", _clientId},
                        {"client_secret", _clientSecret},
                        {"scope", _scopes}}
                    ' The redirect address is sent only when one is configured; an empty field
                    ' would otherwise be posted.
                    If _redirectUri <> "" Then fields("redirect_uri") = _redirectUri
                    Using response = Await client.PostAsync(token_endpoint, New FormUrlEncodedContent(fields)).ConfigureAwait(False)
                        Dim text = Await response.Content.ReadAsStringAsync().ConfigureAwait(False)
                        Dim answer = DirectCast(New JavaScriptSerializer().DeserializeObject(text), Dictionary(Of String, Object))
                        ' A failed status or an answer without access_token raises an error
                        ' carrying the provider's error_description when given, else the HTTP
                        ' reason phrase. A non-JSON answer already throws in DeserializeObject
                        ' above.
                        If Not response.IsSuccessStatusCode OrElse Not answer.ContainsKey("access_token") Then
                            Throw New InvalidOperationException(If(answer.ContainsKey("error_description"), CStr(answer("error_description")), response.ReasonPhrase))
                        End If
                        token = CStr(answer("access_token"))
                    End Using
                End Using
                ' Reached only after a token was received, since any earlier failure jumps to the
                ' Catch, so targets never receive "". The token is not written to disk here;
                ' SaveToken does that separately.
                For Each target In _forms
                    Try
                        ' Late-bound property set on an Object; a target without SetOAuthToken, or
                        ' one that throws, is only logged, and the remaining targets are still
                        ' updated.
                        target.SetOAuthToken = token
                    Catch ex As Exception
                        Debug.WriteLine("oAuthClass: " & ex.Message)
                    End Try
                Next
            Catch ex As Exception
                GET_TOKEN_VALIDATION_ERROR = ex.Message
                token = ""
            End Try
            Return token
        End Function

        ''' <summary>The kept token while it has not expired; else "" (with the reason in GET_TOKEN_VALIDATION_ERROR).</summary>
        Public Function GetSilentAccessTokenAsync() As Task(Of String)
            GET_TOKEN_VALIDATION_ERROR = ""
            ' The kept token is read and checked for expiry only; no provider call is made, and
            ' the result is wrapped in an already completed task.
            Dim token = ReadProtectedFile(TOKEN_FILE, "")
            If token = "" Then
                GET_TOKEN_VALIDATION_ERROR = "No earlier sign-in is kept."
            ElseIf TokenExpired(token) Then
                GET_TOKEN_VALIDATION_ERROR = "The kept sign-in has expired."
                token = ""
            End If
            Return Task.FromResult(token)
        End Function

        ''' <summary>
        ''' True when the token is signed by one of the provider's keys, was issued for this
        ''' client, names the tenant in its issuer and has not expired.
        ''' </summary>
        Public Async Function ValidateToken(ByVal token As String) As Task(Of Boolean)
            Try
                GET_TOKEN_VALIDATION_ERROR = ""
                ' A JWT has exactly three dot-separated Base64Url parts: header, claims and
                ' signature.
                Dim parts = If(token, "").Split("."c)
                If parts.Length <> 3 Then Throw New InvalidOperationException("The token is not a JWT.")
                Dim header = DecodePart(parts(0))
                Dim claims = DecodePart(parts(1))
                If Not header.ContainsKey("alg") OrElse CStr(header("alg")) <> "RS256" Then Throw New InvalidOperationException("The token is not signed with RS256.")
                ' The expiry, audience and tenant checks run before any network call, so a token
                ' that fails them is refused even when the provider cannot be reached.
                If TokenExpired(token) Then Throw New InvalidOperationException("The token has expired.")
                If _clientId <> "" AndAlso Not AudienceMatches(claims) Then Throw New InvalidOperationException("The token was issued for another client.")
                ' The tenant check passes when the issuer contains the tenant id anywhere,
                ' ignoring case; it is skipped when no tenant is configured.
                If _tenantId <> "" AndAlso (Not claims.ContainsKey("iss") OrElse CStr(claims("iss")).IndexOf(_tenantId, StringComparison.OrdinalIgnoreCase) < 0) Then
                    Throw New InvalidOperationException("The token was issued by another tenant.")
                End If

                Dim address = ConfigurationAddress()
                If address = "" Then Throw New InvalidOperationException("No OpenID configuration address is set.")
                ' Without a kid in the header every published key is tried in turn.
                Dim key_id = If(header.ContainsKey("kid"), CStr(header("kid")), "")
                Using client As New HttpClient
                    client.Timeout = TimeSpan.FromSeconds(30)
                    Dim configuration = Await GetJsonAsync(client, address).ConfigureAwait(False)
                    Dim keys = Await GetJsonAsync(client, CStr(configuration("jwks_uri"))).ConfigureAwait(False)
                    ' The signature covers the header and claims text exactly as it was sent,
                    ' joined by a dot, not a re-serialization of the decoded JSON.
                    Dim signed = Encoding.ASCII.GetBytes(parts(0) & "." & parts(1))
                    Dim signature = Base64UrlDecode(parts(2))
                    For Each key As Dictionary(Of String, Object) In DirectCast(keys("keys"), Object())
                        ' A key is skipped only when both sides name a kid and they differ; a key
                        ' without a kid is still tried.
                        If key_id <> "" AndAlso key.ContainsKey("kid") AndAlso CStr(key("kid")) <> key_id Then Continue For
                        If Not key.ContainsKey("n") OrElse Not key.ContainsKey("e") Then Continue For
                        Using rsa As New RSACryptoServiceProvider
                            ' Only the modulus and exponent are imported, so this RSA object holds
                            ' just the public key; VerifyData on RSACryptoServiceProvider checks a
                            ' PKCS#1 v1.5 signature over the SHA-256 hash.
                            rsa.ImportParameters(New RSAParameters With {.Modulus = Base64UrlDecode(CStr(key("n"))), .Exponent = Base64UrlDecode(CStr(key("e")))})
                            If rsa.VerifyData(signed, CryptoConfig.MapNameToOID("SHA256"), signature) Then Return True
                        End Using
                    Next
                End Using
                ' Reached when no key verified, including when the key set is empty or every key
                ' was skipped.
                Throw New InvalidOperationException("The token's signature does not match the provider's keys.")
            Catch ex As Exception
                GET_TOKEN_VALIDATION_ERROR = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Passes when any audience, whether aud is a single string or a JSON array, contains the
        ''' client id ignoring case; a token without aud fails.
        ''' </summary>
        Private Function AudienceMatches(ByVal claims As Dictionary(Of String, Object)) As Boolean
            If Not claims.ContainsKey("aud") Then Return False
            Dim audiences As New List(Of String)
            If TypeOf claims("aud") Is Object() Then
                For Each item In DirectCast(claims("aud"), Object())
                    audiences.Add(CStr(item))
                Next
            Else
                audiences.Add(CStr(claims("aud")))
            End If
            Return audiences.Exists(Function(x) x.IndexOf(_clientId, StringComparison.OrdinalIgnoreCase) >= 0)
        End Function

        ''' <summary>
        ''' Any doubt counts as expired: a missing exp, a malformed token or a decode error all
        ''' return True. Expiry is inclusive: with now = 1000 and exp = 1000 the token is already
        ''' expired.
        ''' </summary>
        Private Shared Function TokenExpired(ByVal token As String) As Boolean
            Try
                Dim claims = DecodePart(token.Split("."c)(1))
                If Not claims.ContainsKey("exp") Then Return True
                Return LoginTokenKey.UnixSeconds(DateTime.UtcNow) >= CLng(claims("exp"))
            Catch ex As Exception
                Return True
            End Try
        End Function

        ''' <summary>
        ''' Base64Url leaves out padding, so it is restored from the length. For example, 22
        ''' characters give 22 Mod 4 = 2, "==" is appended, and the 24 characters decode to 16
        ''' bytes. A remainder of 1 is never valid Base64, so FromBase64String throws.
        ''' </summary>
        Private Shared Function Base64UrlDecode(ByVal text As String) As Byte()
            Dim value = text.Replace("-"c, "+"c).Replace("_"c, "/"c)
            Select Case value.Length Mod 4
                Case 2 : value &= "=="
                Case 3 : value &= "="
            End Select
            Return Convert.FromBase64String(value)
        End Function

        Private Shared Function DecodePart(ByVal part As String) As Dictionary(Of String, Object)
            Dim json = Encoding.UTF8.GetString(Base64UrlDecode(part))
            Return DirectCast(New JavaScriptSerializer().DeserializeObject(json), Dictionary(Of String, Object))
        End Function

        ''' <summary>A claim of the token's payload as text ("" when it has none).</summary>
        Public Function GetTokenPropertyValue(ByVal token As String, ByVal property_name As String) As String
            ' Any decode failure is logged and gives "", the same result as a missing claim.
            Try
                Dim claims = DecodePart(token.Split("."c)(1))
                If claims.ContainsKey(property_name) Then Return Convert.ToString(claims(property_name))
            Catch ex As Exception
                Debug.WriteLine("GetTokenPropertyValue: " & ex.Message)
            End Try
            Return ""
        End Function

        ''' <summary>The e-mail the token names (email, else upn, else preferred_username).</summary>
        Public Shared Function GetEMailFromTokenValues(ByVal token As String) As String
            ' The claims are tried in this order and the first non-empty one wins; unlike the
            ' other readers here, failures are not caught, so a malformed token throws too.
            Dim claims = DecodePart(token.Split("."c)(1))
            For Each name In {"email", "upn", "preferred_username", "unique_name"}
                If claims.ContainsKey(name) AndAlso Convert.ToString(claims(name)) <> "" Then Return Convert.ToString(claims(name))
            Next
            Throw New InvalidOperationException("The token names no e-mail.")
        End Function

        ''' <summary>The SID of the signed-in Windows account (the user name where the system has no SIDs).</summary>
        Public Shared Function getLoginSID() As String
            Try
                Dim identity = Security.Principal.WindowsIdentity.GetCurrent()
                If identity.User IsNot Nothing Then Return identity.User.Value
            Catch ex As Exception
                Debug.WriteLine("getLoginSID: " & ex.Message)
            End Try
            Return Environment.UserDomainName & "\" & Environment.UserName
        End Function

        Private Shared Function FilePath(ByVal file_name As String, ByVal folder As String) As String
            ' An empty folder resolves to a "belmemex" folder under the user's local application
            ' data.
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "belmemex")
            Return Path.Combine(folder, file_name)
        End Function

        Private Shared Sub WriteProtectedFile(ByVal file_name As String, ByVal folder As String, ByVal text As String)
            Dim target = FilePath(file_name, folder)
            ' Creates the folder on the first save; an existing file is overwritten.
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.WriteAllText(target, New SimpleAES().EncryptToString(text))
        End Sub

        Private Shared Function ReadProtectedFile(ByVal file_name As String, ByVal folder As String) As String
            Dim source = FilePath(file_name, folder)
            ' A missing file gives "", which callers read as nothing being kept.
            If Not File.Exists(source) Then Return ""
            Return New SimpleAES().DecryptString(File.ReadAllText(source))
        End Function

        ''' <summary>Keeps the token for a later silent sign-in (folder "" = the user's application data).</summary>
        Public Shared Sub SaveToken(ByVal token As String, ByVal folder As String)
            WriteProtectedFile(TOKEN_FILE, folder, token)
        End Sub

        ''' <summary>Keeps the token's e-mail and this Windows account's SID as the last sign-in.</summary>
        Public Shared Sub SaveLastLoginFile(ByVal token As String, ByVal folder As String)
            ' The e-mail and SID are joined by one line feed, the layout getLastLoggedInUserInfo
            ' splits on. A token that names no e-mail throws before anything is written.
            WriteProtectedFile(LAST_LOGIN_FILE, folder, GetEMailFromTokenValues(token) & vbLf & getLoginSID())
        End Sub

        ''' <summary>The last sign-in's e-mail and SID; both "" when none is kept.</summary>
        Public Shared Sub getLastLoggedInUserInfo(ByRef user_name As String, ByRef sid As String, Optional ByVal folder As String = "")
            user_name = ""
            sid = ""
            Try
                ' Exactly two lines are required. A missing file gives "", which splits into one
                ' element, so both outputs stay "". Read or decryption errors are logged and leave
                ' them "" as well.
                Dim lines = ReadProtectedFile(LAST_LOGIN_FILE, folder).Split(ControlChars.Lf)
                If lines.Length = 2 Then
                    user_name = lines(0)
                    sid = lines(1)
                End If
            Catch ex As Exception
                Debug.WriteLine("getLastLoggedInUserInfo: " & ex.Message)
            End Try
        End Sub

    End Class

End Namespace
