/*
 * Reads the mobile sign-in settings from two places. Session-lifetime values come from appSettings
 * and are re-read on every property access, with no caching. Load queries db_info once for a
 * single XML blob, parses it into a DataSet, and copies fields from the first row of each relevant
 * table. Load then logs one diagnostic line through the caller's log callback. Load catches
 * nothing, so connection, query, XML and conversion errors reach the caller.
 */
using System;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Text;

namespace ProcessLayerAPI.Utils
{
    /// <summary>How the mobile app signs in: the authentication_mode of db_info's login_method (0 own account, 2 OAuth).</summary>
    public enum MobileAuthMode
    {
        Native = 0,
        OAuth = 2
    }

    /// <summary>
    /// The mobile sign-in settings: the server's sign-in mode and OAuth client settings from the database's db_info row
    /// (its data_value XML, tables login_method and oauth_settings, as the desktop login reads them), and the session
    /// lifetimes from the appSettings Mobile:SessionMinutes, Mobile:RefreshIdleDays, Mobile:RevalidateHours and
    /// Mobile:RequireLocalAuth (30 minutes, 30 days, 24 hours, false when not set).
    /// </summary>
    public class MobileAuthConfig
    {
        /// <summary>
        /// Stays 0 (Native) when login_method is absent or empty; any other integer is stored as
        /// read.
        /// </summary>
        public int AuthMode { get; private set; }
        public string ClientId { get; private set; } = "";
        public string TenantId { get; private set; } = "";
        public string RedirectUrl { get; private set; } = "";
        public string Endpoint { get; private set; } = "";
        public string OAuthVersion { get; private set; } = "";
        public string Scopes { get; private set; } = "";
        /// <summary>
        /// Load always sets this: "db_info:no_data_value" on an early return, otherwise the mode
        /// and completeness summary.
        /// </summary>
        public string Diagnostic { get; private set; } = "";

        public bool HasOAuthSettings
        {
            // RedirectUrl, OAuthVersion and Scopes do not count toward completeness, and
            // whitespace-only values count as missing.
            get { return !string.IsNullOrWhiteSpace(ClientId) && !string.IsNullOrWhiteSpace(TenantId) && !string.IsNullOrWhiteSpace(Endpoint); }
        }

        /// <summary>
        /// Only "true", in any letter case, gives true; "yes" or "1" give false.
        /// </summary>
        public static bool RequireLocalAuth { get { return Setting("Mobile:RequireLocalAuth", "false").Equals("true", StringComparison.OrdinalIgnoreCase); } }
        public static int SessionMinutes { get { return IntSetting("Mobile:SessionMinutes", 30); } }
        public static int RefreshIdleDays { get { return IntSetting("Mobile:RefreshIdleDays", 30); } }
        public static int RevalidateHours { get { return IntSetting("Mobile:RevalidateHours", 24); } }

        private static string Setting(string name, string fallback)
        {
            string value = ConfigurationManager.AppSettings[name];
            return string.IsNullOrWhiteSpace(value) ? fallback : value.Trim();
        }

        private static int IntSetting(string name, int fallback)
        {
            int value;
            // An unset value, "0", "-5" or "abc" all give the fallback; "45" gives 45.
            return int.TryParse(Setting(name, ""), out value) && value > 0 ? value : fallback;
        }

        public static MobileAuthConfig Load(string connectionString, Action<string> log)
        {
            MobileAuthConfig cfg = new MobileAuthConfig();
            DataSet settings = new DataSet();
            using (SqlConnection connection = new SqlConnection(connectionString))
            using (SqlCommand command = new SqlCommand(
                "SELECT data_value FROM db_info WHERE version_id <> -1 AND version_id <> 0 ORDER BY version_id DESC", connection))
            {
                connection.Open();
                // ExecuteScalar returns the first column of the first row, so the descending order
                // picks the highest version_id other than 0 and -1; it returns null when no row
                // matches.
                object value = command.ExecuteScalar();
                if (value == null || value == DBNull.Value)
                {
                    cfg.Diagnostic = "db_info:no_data_value";
                    log("db_info holds no data_value - native sign-in");
                    // The early return leaves AuthMode 0 and every OAuth field empty.
                    return cfg;
                }
                // A binary column is read as ASCII, so any byte above 127 becomes '?'.
                string xml = value is byte[] ? Encoding.ASCII.GetString((byte[])value) : value.ToString();
                settings.ReadXml(new StringReader(xml));
            }

            if (settings.Tables.Contains("login_method") && settings.Tables["login_method"].Rows.Count > 0)
                cfg.AuthMode = Convert.ToInt32(settings.Tables["login_method"].Rows[0]["authentication_mode"]);

            if (settings.Tables.Contains("oauth_settings") && settings.Tables["oauth_settings"].Rows.Count > 0)
            {
                // Only the first row is used; later rows are ignored.
                DataRow row = settings.Tables["oauth_settings"].Rows[0];
                cfg.ClientId = Column(row, "mcegold_client_id");
                cfg.TenantId = Column(row, "mcegold_tenant_id");
                cfg.RedirectUrl = Column(row, "mcegold_redirect_url");
                cfg.Endpoint = Column(row, "mcegold_endpoint");
                cfg.OAuthVersion = Column(row, "mcegold_oauth_version");
                cfg.Scopes = Column(row, "mcegold_scopes");
            }
            // For example, "db_info:authentication_mode=2;oauth_settings=complete".
            cfg.Diagnostic = "db_info:authentication_mode=" + cfg.AuthMode + ";oauth_settings=" + (cfg.HasOAuthSettings ? "complete" : "incomplete");
            log(cfg.Diagnostic);
            return cfg;
        }

        private static string Column(DataRow row, string name)
        {
            // An absent column gives ""; a DBNull value also becomes "" through ToString.
            return row.Table.Columns.Contains(name) ? row[name].ToString() : "";
        }
    }
}
