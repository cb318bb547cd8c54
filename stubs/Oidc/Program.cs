// Stand-in for an OpenID Connect identity provider (the sign-in service the mobile app's OAuth sign-in uses, whose
// access tokens the ProcessLayer Web API (009, Utils/OAuthValidator) validates). HTTPS on this machine, with a
// certificate for 127.0.0.1 it makes at its first start (PEM at --cert, default out/Oidc/oidc.pem, for the client to
// trust, the key beside it in oidc.pem.pfx), and an RSA signing key it makes at each start:
//   GET  /.well-known/openid-configuration   the discovery document (issuer = https://127.0.0.1:<port>, jwks_uri)
//   GET  /discovery/keys                     the signing keys (JWKS: kty RSA, kid, n, e)
//   POST /token  (form: client_id, username[, login]) signs the user in: an RS256 access token for the audience
//                                            client_id, with the claims email = username and preferred_username = login
//                                            (default username), valid one hour
// Command line: --port N (default 8443), --cert <pem path>.
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Text.Json;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;

namespace OidcStandIn
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            int port = 8443;
            string certPath = Path.Combine(AppContext.BaseDirectory, "oidc.pem");
            for (int i = 0; i < args.Length - 1; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[++i]);
                else if (args[i] == "--cert") certPath = Path.GetFullPath(args[++i]);
            }
            // The certificate is made once and kept beside its PEM (<cert>.pfx), so the client trusts it once
            // (under Mono: cert-sync --user <cert>).
            X509Certificate2 certificate = File.Exists(certPath + ".pfx")
                ? X509CertificateLoader.LoadPkcs12FromFile(certPath + ".pfx", null)
                : MakeCertificate();
            File.WriteAllBytes(certPath + ".pfx", certificate.Export(X509ContentType.Pfx));
            File.WriteAllText(certPath, certificate.ExportCertificatePem());
            RSA signing = RSA.Create(2048);
            string kid = Convert.ToHexString(SHA256.HashData(signing.ExportRSAPublicKey())).Substring(0, 16);
            string issuer = "https://127.0.0.1:" + port;

            var builder = WebApplication.CreateSlimBuilder();
            builder.WebHost.ConfigureKestrel(k => k.Listen(System.Net.IPAddress.Loopback, port, l => l.UseHttps(certificate)));
            var app = builder.Build();
            app.MapGet("/.well-known/openid-configuration", () => Results.Text(JsonSerializer.Serialize(new Dictionary<string, object>
            {
                ["issuer"] = issuer,
                ["jwks_uri"] = issuer + "/discovery/keys",
                ["token_endpoint"] = issuer + "/token",
                ["response_types_supported"] = new[] { "token" },
                ["subject_types_supported"] = new[] { "public" },
                ["id_token_signing_alg_values_supported"] = new[] { "RS256" }
            }), "application/json"));
            app.MapGet("/discovery/keys", () =>
            {
                RSAParameters p = signing.ExportParameters(false);
                return Results.Text(JsonSerializer.Serialize(new { keys = new[] { new { kty = "RSA", use = "sig", alg = "RS256", kid, n = B64Url(p.Modulus), e = B64Url(p.Exponent) } } }), "application/json");
            });
            app.MapPost("/token", async (HttpRequest request) =>
            {
                var form = await request.ReadFormAsync();
                string clientId = form["client_id"], user = form["username"], login = form["login"];
                if (string.IsNullOrWhiteSpace(clientId) || string.IsNullOrWhiteSpace(user))
                    return Results.Text("{\"error\":\"invalid_request\"}", "application/json", statusCode: 400);
                long now = DateTimeOffset.UtcNow.ToUnixTimeSeconds();
                string header = B64Url(JsonSerializer.SerializeToUtf8Bytes(new { alg = "RS256", typ = "JWT", kid }));
                string payload = B64Url(JsonSerializer.SerializeToUtf8Bytes(new Dictionary<string, object>
                {
                    ["iss"] = issuer, ["aud"] = clientId, ["sub"] = user, ["email"] = user, ["preferred_username"] = string.IsNullOrWhiteSpace(login) ? user : login,
                    ["iat"] = now, ["nbf"] = now, ["exp"] = now + 3600
                }));
                string signature = B64Url(signing.SignData(Encoding.ASCII.GetBytes(header + "." + payload), HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1));
                return Results.Text(JsonSerializer.Serialize(new { access_token = header + "." + payload + "." + signature, token_type = "Bearer", expires_in = 3600 }), "application/json");
            });
            Console.WriteLine("OIDC stand-in listening on " + issuer + "/, certificate " + certPath);
            app.Run();
        }

        static X509Certificate2 MakeCertificate()
        {
            using RSA key = RSA.Create(2048);
            var request = new CertificateRequest("CN=127.0.0.1, O=MCEGold OIDC stand-in", key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
            var san = new SubjectAlternativeNameBuilder();
            san.AddIpAddress(System.Net.IPAddress.Loopback);
            request.CertificateExtensions.Add(san.Build());
            request.CertificateExtensions.Add(new X509EnhancedKeyUsageExtension(new OidCollection { new Oid("1.3.6.1.5.5.7.3.1") }, false));
            using X509Certificate2 made = request.CreateSelfSigned(DateTimeOffset.UtcNow.AddDays(-1), DateTimeOffset.UtcNow.AddYears(1));
            return X509CertificateLoader.LoadPkcs12(made.Export(X509ContentType.Pfx), null);
        }

        static string B64Url(byte[] data) => Convert.ToBase64String(data).TrimEnd('=').Replace('+', '-').Replace('/', '_');
    }
}
