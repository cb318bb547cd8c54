using ProcessLayerAPI.Utils; // Utils namespace for SecureTokenHelper and MobileAuthConfig

namespace ProcessLayerAPI.Controllers
{
    public class MobileSessionTokenGenerator
    {
        public int tokenExpirationMinutes = MobileAuthConfig.SessionMinutes;

        public string GenerateSessionToken(string username) // Method to generate secure token with configurable expiration
        {
            return SecureTokenHelper.GenerateSecureSessionToken(username, tokenExpirationMinutes); // Call SecureTokenHelper to generate secure token
        }

        public static bool IsTokenValid(string sessionToken) // Method to validate secure token
        {
            return SecureTokenHelper.IsSecureTokenValid(sessionToken); // Call SecureTokenHelper to validate secure token
        }
    }
}
