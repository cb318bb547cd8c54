/*
 * Credentials and a token as three plain text properties, null until set.
 */
namespace ProcessLayerDef.Security
{
    public class LoginInfo
    {
        public string Username { get; set; }

        public string Password { get; set; }

        public string Token { get; set; }
    }
}
