namespace ProcessLayerAPI.Models
{
    /// <summary>Body of POST api/Mobile/secure-auth: the encrypted "user|pass" (EncryptionHelper).</summary>
    public class LoginRequest
    {
        public string EncryptedCredentials { get; set; }
    }

    /// <summary>Body of POST api/Mobile/oauth-token-exchange: the identity provider's access token.</summary>
    public class OAuthTokenRequest
    {
        public string AccessToken { get; set; }
    }

    /// <summary>Body of POST api/Mobile/session-refresh.</summary>
    public class SessionRefreshRequest
    {
        public string RefreshToken { get; set; }
    }
}
