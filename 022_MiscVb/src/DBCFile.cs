/*
 * Loads a connection configuration file into a DataSet once, at construction, and then serves
 * connection tokens and last-used settings from that in-memory copy. Each later member reads or
 * writes tables of the shared _loginDS, so all of them depend on the constructor having loaded it.
 * The connection-token methods read the first row of a connect table and, for web connections, add
 * certificates found in local_security and server_security. The properties read and write row 0 of
 * the application and lastselection tables; a missing table makes the indexer return null, and an
 * empty one makes Rows[0] throw.
 */
using System;
using System.Data;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using belmemex.util;

namespace MiscVb
{
    public class DBCFile
    {
        /// <summary>
        /// Holds every table read from the configuration file; setters change only this copy, and
        /// no shown member writes it back to disk.
        /// </summary>
        private DataSet _loginDS;
        private string _mdbConfigPath;

        private const string _fileName = "mcegold.dbc";

        public DBCFile(string fileDirectoryPath)
        {
            // Combines the caller's directory with the fixed file name; ReadFile must run here
            // because every other member assumes _loginDS is populated.
            _mdbConfigPath = Path.Combine(fileDirectoryPath, _fileName);
            ReadFile(_mdbConfigPath);
        }

        private void ReadFile(string filePath)
        {
            // A new DataSet replaces any earlier contents, so each call rebuilds the configuration
            // from the file alone.
            _loginDS = new DataSet();
            // The Unicode reader is tried first, and the second reader runs only when it returns
            // false; both receive the same path, because the constructor passes _mdbConfigPath as
            // filePath.
            if (!General.GetUnicodeEncodedXMLFile(filePath, ref _loginDS))
            {
                var ms = new MemoryStream();
                General.getEncodedXMLFile(_mdbConfigPath, ref ms);
                _loginDS.ReadXml(ms);
            }
        }

        public ConnectionToken LocalServerConnectionToken()
        {
            // Uses only the first localserver row and always builds an SQL Server token with
            // security off, no certificates and the fixed port 1433.
            var rw = _loginDS.Tables["localserver"].Rows[0];
            return new ConnectionToken(ConnectionToken.connectionType.CONNECT_SSQL, Conversions.ToString(rw["userid"]), Conversions.ToString(rw["password"]), Conversions.ToString(rw["server"]), Conversions.ToString(rw["database"]), true, "1433", "", ConnectionToken.security_mode.enumSECURITY_OFF, null, null, 1, 15);
        }

        public ConnectionToken DBServerConnectionToken()
        {
            // usePort starts true and becomes false only when the column exists and holds "1"; a
            // "0" or DBNull leaves it true.
            var usePort = true;
            var port = "";
            int security = 0;
            DataRow rw = _loginDS.Tables["connectstring"].Rows[0];

            if (_loginDS.Tables["connectstring"].Columns.Contains("usePort"))
            {
                if (rw["usePort"] != DBNull.Value)
                {
                    if (Operators.ConditionalCompareObjectEqual(rw["usePort"], "1", false))
                        usePort = false;
                }
            }

            // The port column itself is not checked for existence; indexing a DataRow by a missing
            // column name throws, so connectstring must have a port column.
            if (rw["port"] != DBNull.Value)
                port = Conversions.ToString(rw["port"]);

            // Without a security column the mode stays 0 and is cast to security_mode for the
            // token.
            if (_loginDS.Tables["connectstring"].Columns.Contains("security"))
            {
                security = Conversions.ToInteger(rw["security"]);
            }

            X509Certificate2 client_certificate;
            X509Certificate2 server_certificate;

            client_certificate = null;
            server_certificate = null;

            // Stays 1 unless a matching local_security row supplies aes_key_size, and is passed
            // through to the token unchanged.
            int AES_Key_Size = 1;

            bool bSuccess;
            bSuccess = true;

            //legacy check for case where local_security still not set
            if ((_loginDS.Tables.Contains("local_security")))
            {
                // Certificates are loaded only for web connections, and only when a local_security
                // table exists; SQL tokens get null for both certificates.
                if (Operators.ConditionalCompareObjectEqual(rw["isSQL"], ConnectionToken.connectionType.CONNECT_WEB, false))
                {
                    //get local_security

                    DataRow[] foundSecurity;
                    // The certificate details are read from the first local_security row whose
                    // web_url matched.
                    foundSecurity = _loginDS.Tables["local_security"].Select(Conversions.ToString("web_url='" + rw["server"] + "'"));

                    try
                    {
                        //load the required certs always the client cert and then check server cert below if required
                        if (foundSecurity.Length > 0)
                        {
                            //primary record
                            DataRow rClientSecurity;
                            rClientSecurity = foundSecurity[0];
                            // location_type "0" looks the client certificate up by subject, "1"
                            // loads it from a file with its password; any other value leaves
                            // client_certificate null.
                            if (Operators.ConditionalCompareObjectEqual(rClientSecurity["location_type"], "0", false))  // localmachine
                            {
                                client_certificate = x509Encryption.GetX509Certificate(Conversions.ToString(rClientSecurity["certificate_subject"]));
                            } else if (Operators.ConditionalCompareObjectEqual(rClientSecurity["location_type"], "1", false))  //file
                            {
                                String message = "";
                                String sCertPath = getRelativeX509CertificatePath(Conversions.ToString(rClientSecurity["certificate_location"]));
                                client_certificate = x509Encryption.GetX509CertificateFromFilePath(sCertPath, Conversions.ToString(rClientSecurity["certificate_password"]), ref message);
                            }

                            if ((_loginDS.Tables["local_security"].Columns.Contains("aes_key_size")))
                            {
                                AES_Key_Size = Conversions.ToInteger(rClientSecurity["aes_key_size"]);
                            }
                            rClientSecurity = null;

                            //if there is a secondary table get that as well
                            if (_loginDS.Tables["server_security"].Rows.Count > 0)
                            {
                                DataRow rw1;
                                rw1 = _loginDS.Tables["server_security"].Rows[0];
                                string cert_location = getRelativeX509CertificatePath(Conversions.ToString(rw1["location"]));
                                server_certificate = x509Encryption.GetX509CertificateFromFilePath(cert_location);

                                rw1 = null;
                            }

                            // The non-short-circuit | evaluates both tests; the result is true
                            // only when both certificates were loaded.
                            if (client_certificate == null | server_certificate == null)
                                bSuccess = false;
                            else
                                bSuccess = true;
                        }
                    }
                    catch (Exception exc)
                    {
                        // Any exception from certificate loading is caught, so the token below is
                        // still built with whichever certificates were loaded before the failure.
                        bSuccess = false;
                    }
                }
            }

            // isSQL is converted to an integer and cast to connectionType, so it must hold a
            // numeric value; the trailing arguments are passed as fixed values.
            var objConnectionToken = new ConnectionToken((ConnectionToken.connectionType)Conversions.ToInteger(rw["isSQL"]), Conversions.ToString(rw["userid"]), Conversions.ToString(rw["password"]), 
                Conversions.ToString(rw["server"]), Conversions.ToString(rw["database"]), usePort, port, 
                Conversions.ToString(rw["alias"]), (ConnectionToken.security_mode)security, server_certificate, client_certificate, AES_Key_Size, 15);

            return objConnectionToken;
        }
        /// <summary>
        /// returns the tsd database connection token
        /// </summary>
        /// <returns></returns>
        public ConnectionToken DBServerConnectionToken_tsd()
        {
            var usePort = true;
            var port = "";
            int security = 0;
            // Follows the same steps as DBServerConnectionToken but reads tsd_connect_string; the
            // certificate lookup still uses the shared local_security and server_security tables,
            // matched on this row's server.
            DataRow rw = _loginDS.Tables["tsd_connect_string"].Rows[0];

            if (_loginDS.Tables["tsd_connect_string"].Columns.Contains("usePort"))
            {
                if (rw["usePort"] != DBNull.Value)
                {
                    // As in the main connection method, a value of "1" turns usePort off and
                    // anything else leaves it on.
                    if (Operators.ConditionalCompareObjectEqual(rw["usePort"], "1", false))
                        usePort = false;
                }
            }

            if (rw["port"] != DBNull.Value)
                port = Conversions.ToString(rw["port"]);

            if (_loginDS.Tables["tsd_connect_string"].Columns.Contains("security"))
            {
                security = Conversions.ToInteger(rw["security"]);
            }

            X509Certificate2 client_certificate;
            X509Certificate2 server_certificate;

            client_certificate = null;
            server_certificate = null;

            int AES_Key_Size = 1;

            bool bSuccess;
            bSuccess = true;

            //legacy check for case where local_security still not set
            if ((_loginDS.Tables.Contains("local_security")))
            {
                // Only web connections get certificates here too, matched on the tsd row's server
                // value.
                if (Operators.ConditionalCompareObjectEqual(rw["isSQL"], ConnectionToken.connectionType.CONNECT_WEB, false))
                {
                    //get local_security

                    DataRow[] foundSecurity;
                    // The same applies here: the certificate data comes from the first matching
                    // local_security row.
                    foundSecurity = _loginDS.Tables["local_security"].Select(Conversions.ToString("web_url='" + rw["server"] + "'"));

                    try
                    {
                        //load the required certs always the client cert and then check server cert below if required
                        if (foundSecurity.Length > 0)
                        {
                            //primary record
                            DataRow rClientSecurity;
                            rClientSecurity = foundSecurity[0];
                            if (Operators.ConditionalCompareObjectEqual(rClientSecurity["location_type"], "0", false))  // localmachine
                            {
                                client_certificate = x509Encryption.GetX509Certificate(Conversions.ToString(rClientSecurity["certificate_subject"]));
                            }
                            else if (Operators.ConditionalCompareObjectEqual(rClientSecurity["location_type"], "1", false))  //file
                            {
                                String message = "";
                                String sCertPath = getRelativeX509CertificatePath(Conversions.ToString(rClientSecurity["certificate_location"]));
                                client_certificate = x509Encryption.GetX509CertificateFromFilePath(sCertPath, Conversions.ToString(rClientSecurity["certificate_password"]), ref message);
                            }

                            if ((_loginDS.Tables["local_security"].Columns.Contains("aes_key_size")))
                            {
                                AES_Key_Size = Conversions.ToInteger(rClientSecurity["aes_key_size"]);
                            }
                            rClientSecurity = null;

                            //if there is a secondary table get that as well
                            if (_loginDS.Tables["server_security"].Rows.Count > 0)
                            {
                                DataRow rw1;
                                rw1 = _loginDS.Tables["server_security"].Rows[0];
                                string cert_location = getRelativeX509CertificatePath(Conversions.ToString(rw1["location"]));
                                server_certificate = x509Encryption.GetX509CertificateFromFilePath(cert_location);

                                rw1 = null;
                            }

                            // Both certificates must be non-null for the success flag to stay
                            // true.
                            if (client_certificate == null | server_certificate == null)
                                bSuccess = false;
                            else
                                bSuccess = true;
                        }
                    }
                    catch (Exception exc)
                    {
                        bSuccess = false;
                    }
                }
            }

            // The token is built the same way as the main one, from the tsd row plus any
            // certificates found.
            var objConnectionToken = new ConnectionToken((ConnectionToken.connectionType)Conversions.ToInteger(rw["isSQL"]), Conversions.ToString(rw["userid"]), Conversions.ToString(rw["password"]),
                Conversions.ToString(rw["server"]), Conversions.ToString(rw["database"]), usePort, port,
                Conversions.ToString(rw["alias"]), (ConnectionToken.security_mode)security, server_certificate, client_certificate, AES_Key_Size, 15);

            return objConnectionToken;
        }
        
        /// <summary>
        /// Returns its argument unchanged in both the normal and the exception path; the only
        /// effect is logging the path through Debug.WriteLine.
        /// </summary>
        private string getRelativeX509CertificatePath(string certificateFullPath)
        {
            string sRelativePath = certificateFullPath;
            try
            {
                Debug.WriteLine("Set CertPath = " + certificateFullPath);
            }
            catch (Exception exc)
            {
                Debug.DisplayError(exc, "Exception in relative X509 XML Path - ");
                sRelativePath = certificateFullPath;
            }

            return sRelativePath;
        }

        public ConnectionToken GetLocalServerLogin(AppMode applicationMode)
        {
            var objConnToken = new ConnectionToken();
            try
            {
                // Chooses the database name by mode: the second literal when the mode is live, the
                // first for every other mode.
                string db = !(applicationMode == AppMode.live) ? "mcegold_ft" : "mcegold_local";
                // The filter is built by joining the database name into a quoted string, so the
                // name must not contain a single quote.
                DataRow[] f = _loginDS.Tables["localserver"].Select(Conversions.ToString("database = '" + db.ToLower() + "'"));

                // When no row matches, the default-constructed token made above is returned.
                if (f.Length > 0)
                {
                    DataRow rw = f[0];

                    string userid;
                    if (_loginDS.Tables["localserver"].Columns.Contains("userid"))
                    {
                        // userid and password come from the matched row rw, the same entry as the
                        // server and database used below.
                        userid = Conversions.ToString(rw["userid"]);
                    }
                    else
                    {
                        // A table without a userid column falls back to the fixed login "sa".
                        userid = "sa";
                    }

                    string password;
                    if (_loginDS.Tables["localserver"].Columns.Contains("password"))
                    {
                        password = Conversions.ToString(rw["password"]);
                    }
                    else
                    {
                        // Without a password column the password comes from SQLSMO_Interface,
                        // keyed on the matched row's server name.
                        password = SQLSMO_Interface.getMCEGoldEEDefaultPassword(Conversions.ToString(rw["server"]));
                    }

                    // Like LocalServerConnectionToken, this builds an SQL Server token with
                    // security off and no certificates, but from the row matched by database name
                    // rather than the first row.
                    objConnToken = new ConnectionToken(ConnectionToken.connectionType.CONNECT_SSQL, userid, password, Conversions.ToString(rw["server"]), Conversions.ToString(rw["database"]), true, "1433", "", ConnectionToken.security_mode.enumSECURITY_OFF, null, null, 1, 15);
                }
            }
            catch (Exception exc)
            {
                // Errors are shown through Debug.DisplayError and not rethrown, so callers always
                // get a token back.
                Debug.DisplayError(exc, "");
            }

            return objConnToken;

        }

        public void SaveSelectedDisplayMode(int displayModeId)
        {

            // A DataColumn created from a name alone is of type string, so a value such as 3 is
            // stored as "3" and read back through DisplayMode with ToInteger.
            if (!(_loginDS.Tables["lastselection"].Columns.Contains("display_mode")))
                _loginDS.Tables["lastselection"].Columns.Add(new DataColumn("display_mode"));

            // Writes to row 0, so lastselection must already contain at least one row.
            _loginDS.Tables["lastselection"].Rows[0]["display_mode"] = displayModeId;
        }

        public string GetInitialDatabaseDirectory()
        {
            // The fallback directory is used unless every condition below holds.
            string dir = "C:\\";
            if (_loginDS.Tables.Contains("local_db_path"))
            {
                if (_loginDS.Tables["local_db_path"].Rows.Count > 0)
                {
                    var rw = _loginDS.Tables["local_db_path"].Rows[0];
                    // Only rows flagged attach_on_boot equal to 1 are used; for example, a
                    // full_path of D:\data\db.mdf yields D:\data, provided that directory exists.
                    if (Operators.ConditionalCompareObjectEqual(rw["attach_on_boot"], 1, false))
                    {
                        string d = Directory.GetParent(Conversions.ToString(rw["full_path"])).FullName;
                        if (Directory.Exists(d))
                            dir = d;
                    }
                    rw = null;
                }
            }
            return dir;
        }
        #region SessionManagement
        /// <summary>
        /// Adds the LogonToken column to the application table on first use and seeds row 0 with 0,
        /// so a first SessionId read returns "0".
        /// </summary>
        private void CheckForSessionColumn()
        {
            if (!_loginDS.Tables["application"].Columns.Contains("LogonToken"))
            {
                _loginDS.Tables["application"].Columns.Add("LogonToken");
                _loginDS.Tables["application"].Rows[0]["LogonToken"] = 0;
            }
        }
        #endregion
        #region Properties

        public bool isPractice
        {
            get
            {
                // Returns true only when the stored value compares equal to "1"; any other value,
                // including "0", gives false.
                if (Operators.ConditionalCompareObjectEqual(_loginDS.Tables["application"].Rows[0]["isPractice"], "1", false))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            set
            {
                if (value)
                {
                    // Writes 1 or 0, the values the getter reads back as true or false.
                    _loginDS.Tables["application"].Rows[0]["isPractice"] = 1;
                }
                else
                {
                    _loginDS.Tables["application"].Rows[0]["isPractice"] = 0;
                }
            }
        }

        public string SelectedUsername
        {
            get
            {
                return Conversions.ToString(_loginDS.Tables["lastselection"].Rows[0]["username"]);
            }
            set
            {
                _loginDS.Tables["lastselection"].Rows[0]["username"] = value;
            }
        }

        public AppMode AppMode
        {
            get
            {
                // The mode column holds the enum's integer value; the setter writes (int)value, so
                // a get after a set returns the same AppMode.
                return (AppMode)Conversions.ToInteger(_loginDS.Tables["application"].Rows[0]["mode"]);
            }
            set
            {
                _loginDS.Tables["application"].Rows[0]["mode"] = (int)value;
            }
        }
        public int DisplayMode
        {
            get
            {
                // A missing display_mode column means no mode was saved yet, reported as 0.
                if (_loginDS.Tables["lastselection"].Columns.Contains("display_mode"))
                    return Conversions.ToInteger(_loginDS.Tables["lastselection"].Rows[0]["display_mode"]);
                else
                    return 0;
            }
        }

        public string SelectedAlias
        {
            get
            {
                // Reads and writes the databasealias column of the first lastselection row.
                return Conversions.ToString(_loginDS.Tables["lastselection"].Rows[0]["databasealias"]);
            }
            set
            {
                _loginDS.Tables["lastselection"].Rows[0]["databasealias"] = value;
            }
        }
        #region SessionManagement
        public string SessionId
        {
            get
            {
                // Ensures the LogonToken column exists before reading, so the getter does not
                // throw on a file that lacks it.
                CheckForSessionColumn();
                return Conversions.ToString(_loginDS.Tables["application"].Rows[0]["LogonToken"]);
            }
            set
            {
                // The column check runs before writing as well, so a first write does not fail on
                // a missing column.
                CheckForSessionColumn();
                _loginDS.Tables["application"].Rows[0]["LogonToken"] = value;
            }
        }
        #endregion

        #endregion
    }
}
