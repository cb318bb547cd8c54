/*
 * Issues and checks HS256 session tokens. Issuer and audience are both the same fixed string. Both
 * methods read MobileSessionKey.Current at call time, so a token verifies only while that property
 * returns the bytes it was signed with. Validation failures are reported as false rather than
 * thrown.
 */
using System;
using System.IdentityModel.Tokens.Jwt;
using System.Security.Claims;
using Microsoft.IdentityModel.Tokens;

namespace ProcessLayerAPI.Utils
{
    /// <summary>
    /// The mobile session token: a self-contained JWT (HS256, signed with MobileSessionKey.Current) that carries the user
    /// name and expires after the given minutes; valid when its signature verifies and it has not expired.
    /// </summary>
    public static class SecureTokenHelper
    {
        private const string Issuer = "ProcessLayerAPI";

        public static string GenerateSecureSessionToken(string user, int minutes)
        {
            // One timestamp feeds iat, nbf and exp, so the lifetime is exactly the given minutes;
            // 30 gives exp 30 minutes after iat.
            DateTime now = DateTime.UtcNow;
            var descriptor = new SecurityTokenDescriptor
            {
                Subject = new ClaimsIdentity(new[] { new Claim(ClaimTypes.Name, user ?? "") }),
                Issuer = Issuer,
                Audience = Issuer,
                IssuedAt = now,
                NotBefore = now,
                Expires = now.AddMinutes(minutes),
                SigningCredentials = new SigningCredentials(new SymmetricSecurityKey(MobileSessionKey.Current), SecurityAlgorithms.HmacSha256)
            };
            var handler = new JwtSecurityTokenHandler();
            return handler.WriteToken(handler.CreateToken(descriptor));
        }

        public static bool IsSecureTokenValid(string token)
        {
            if (string.IsNullOrWhiteSpace(token))
                return false;
            try
            {
                SecurityToken validated;
                new JwtSecurityTokenHandler().ValidateToken(token, new TokenValidationParameters
                {
                    ValidIssuer = Issuer,
                    ValidAudience = Issuer,
                    IssuerSigningKey = new SymmetricSecurityKey(MobileSessionKey.Current),
                    RequireExpirationTime = true,
                    ClockSkew = TimeSpan.Zero
                }, out validated);
                // The validated principal is discarded, so only pass or fail reaches the caller.
                return true;
            }
            catch (Exception)
            {
                // Bad signatures, malformed text, expiry and issuer or audience mismatches all
                // give the same false.
                return false;
            }
        }
    }
}
