/*
 * Loads device configuration from an XML settings file into a DataSet, then turns row 0 of each
 * section into typed objects: network and local database connections, a signalR endpoint, a bus,
 * the eac identity, EAM settings and local and server security. The constructor reads the file
 * once. Callers change values through the properties. saveFile then rebuilds the whole DataSet
 * from those objects through initConfigDS and writes it out, so anything the objects do not carry
 * is not saved. When the file is missing or the load throws, initConfigDS leaves an empty schema,
 * and objects not yet built stay null.
 */
using Microsoft.Win32;
using Newtonsoft.Json.Linq;
using belmemex.util;
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Management;

namespace eacDefinitions
{
    public class dbcClass
    {
        // private parameters
        private string _filePath;
        /// <summary>
        /// Null unless the loaded network_server row has a non-empty server; while it is null,
        /// saveFile writes empty strings for that section.
        /// </summary>
        private ConnectionToken _networkConn;
        /// <summary>
        /// Built from local_server only when its server value is non-empty.
        /// </summary>
        private ConnectionToken _localConn;
        /// <summary>
        /// Null unless the signal_r row has a non-empty address; _bus follows the same rule with
        /// the bus address.
        /// </summary>
        private signalR _signalR;
        private eacBus _bus;
        /// <summary>
        /// Created only when the eac row has a non-empty uuid, so a file without one leaves eacInfo
        /// null.
        /// </summary>
        private eacObject _eacInfo;
        /// <summary>
        /// Set from the eam_settings table, or to defaults when that table is absent, whenever the
        /// load gets that far; the two security fields below behave the same way.
        /// </summary>
        private eamSettings _eacSettings;
        private localSecurity _localSecurity;
        private serverSecurity _serverSecurity;
        /// <summary>
        /// Holds the parsed file after loading. saveFile rebuilds it from the typed fields, so its
        /// loaded contents are not what gets written.
        /// </summary>
        private System.Data.DataSet _configDS = new System.Data.DataSet();
        /*
         <settings>
            <application>
                <mode></mode>
                <isPractice></isPractice>
                <LogonToken></LogonToken>
            </application>
            <network_server>
                <alias></alias>
                <databasetype></databasetype>
                <server></server>
                <database></database>
                <userid></userid>
                <password></password>
                <isSQL></isSQL>
                <usePort></usePort>
                <port></port>
            </network_server>
            <local_server>
                <alias></alias>
                <databasetype></databasetype>
                <server></server>
                <database></database>
                <userid></userid>
                <password></password>
                <isSQL></isSQL>
                <usePort></usePort>
                <port></port>
            </local_server>
            <eac>
                <alias></alias>
                <enterprise_id></enterprise_id>
                <uuid></uuid>
            </eac>
            <eam_settings>
                <run_surveillance>1</run_surveillance>
                <surveillance_test_type_id>13</surveillance_test_type_id>
            </eam_settings>
        </settings>
         */
        public dbcClass(string filePath)
        {
            // constructor
            if (File.Exists(filePath))
            {
                // Set only when the file exists; saveFile(ref) reuses it as its target path.
                _filePath = filePath;
                try
                {
                    // Each section below reads Rows[0] of a named table. A missing table or one
                    // without rows throws, and control goes to the catch, which resets the DataSet
                    // to the empty schema.
                    this._configDS = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(filePath);
                    // network server
                    System.Data.DataRow RW = this._configDS.Tables["network_server"].Rows[0];
                    // An empty server value means no network connection is configured, so
                    // _networkConn stays null.
                    if (RW["server"].ToString().Length > 0)
                    {
                        this._networkConn = new ConnectionToken(RW["isSQL"].ToString(), RW["userid"].ToString(), RW["password"].ToString(), RW["server"].ToString(), RW["database"].ToString(), RW["usePort"].ToString(), RW["port"].ToString(), RW["alias"].ToString());
                        // security_type is optional. When present it must hold an integer, because
                        // Int32.Parse throws on other text, such as an empty value, and that
                        // aborts the rest of the load.
                        if (this._configDS.Tables["network_server"].Columns.Contains("security_type"))
                            this._networkConn.securityType = (ConnectionToken.security_mode)Int32.Parse(RW["security_type"].ToString());
                    }
                    // local server
                    RW = this._configDS.Tables["local_server"].Rows[0];
                    // The local connection uses the same empty-server rule but never sets a
                    // security type.
                    if (RW["server"].ToString().Length > 0)
                    {
                        this._localConn = new ConnectionToken(RW["isSQL"].ToString(), RW["userid"].ToString(), RW["password"].ToString(), RW["server"].ToString(), RW["database"].ToString(), RW["usePort"].ToString(), RW["port"].ToString(), RW["alias"].ToString());
                    }
                    // signal r
                    RW = this._configDS.Tables["signal_r"].Rows[0];
                    // signalR and the bus below are only built from a non-empty address; their
                    // name and topic values are passed as read, even when empty.
                    if (RW["address"].ToString().Length > 0)
                    {
                        this._signalR = new signalR(RW["name"].ToString(), RW["address"].ToString());
                    }
                    // bus
                    RW = this._configDS.Tables["bus"].Rows[0];
                    if (RW["address"].ToString().Length > 0)
                    {
                        this._bus = new eacBus(RW["sender_topic"].ToString(), RW["receiver_topic"].ToString(), RW["address"].ToString());
                    }
                    // eac
                    RW = this._configDS.Tables["eac"].Rows[0];
                    // The eac identity is only built when uuid is non-empty; otherwise _eacInfo
                    // stays null.
                    if (RW["uuid"].ToString().Length > 0)
                    {
                        // A non-empty motherboard_serial in the file wins over the live board, so
                        // the hardware serial from WMI is read only when the file holds none.
                        string motherboardID = "";
                        if (this._configDS.Tables["eac"].Columns.Contains("motherboard_serial"))
                        {
                            if (this._configDS.Tables["eac"].Rows[0]["motherboard_serial"].ToString() != "")
                            {
                                motherboardID = this._configDS.Tables["eac"].Rows[0]["motherboard_serial"].ToString();
                            }
                        }
                        if (motherboardID == "") motherboardID = GetMotherboardID();
                        // on_prem is true only for the exact text "1"; a missing column, "0",
                        // "true" or a blank value all give false.
                        bool onprem = false;
                        if (this._configDS.Tables["eac"].Columns.Contains("on_prem"))
                        {
                            if (this._configDS.Tables["eac"].Rows[0]["on_prem"].ToString() == "1")
                                onprem = true;
                        }
                        // Without an enterprise_id column, alias, enterprise id and uuid are all
                        // passed as empty strings, even though uuid was non-empty; only the
                        // motherboard serial and on_prem are kept.
                        if (this._configDS.Tables["eac"].Columns.Contains("enterprise_id"))
                        {
                            // The argument order is alias, enterprise_id, uuid, motherboard
                            // serial, on_prem; saveFile writes the same values back through ALIAS,
                            // ENTID, UUID, MOTHERBOARD_SERIAL and ONPREM.
                            this._eacInfo = new eacObject(RW["alias"].ToString(), RW["enterprise_id"].ToString(), RW["uuid"].ToString(), motherboardID, onprem);
                        }
                        else
                        {
                            this._eacInfo = new eacObject("", "", "", motherboardID, onprem);
                        }
                    }
                    // eam_settings 
                    if (this._configDS.Tables.Contains("eam_settings"))
                    {
                        this._eacSettings = new eamSettings(this._configDS.Tables["eam_settings"]);
                    }
                    else
                    {
                        this._eacSettings = new eamSettings();
                    }
                    // local_security
                    if (this._configDS.Tables.Contains("local_security"))
                    {
                        this._localSecurity = new localSecurity(this._configDS.Tables["local_security"]);
                    }
                    else
                    {
                        this._localSecurity = new localSecurity();
                    }
                    // server_security
                    if (this._configDS.Tables.Contains("server_security"))
                    {
                        this._serverSecurity = new serverSecurity(this._configDS.Tables["server_security"]);
                    }
                    else
                    {
                        this._serverSecurity = new serverSecurity();
                    }
                }
                catch (System.Exception ex)
                {
                    // Any failure above lands here and the exception is dropped. The DataSet
                    // becomes the empty schema, objects already built keep their values, and the
                    // rest stay null.
                    this.initConfigDS();
                }
            }
            else
            {
                // A missing file gives the same empty schema and leaves every typed field null,
                // including the settings and security objects.
                this.initConfigDS();
            }
        }
        /// <summary>
        /// Queries WMI's Win32_BaseBoard class and returns the SerialNumber of the first object
        /// found; the break stops after that one. It returns an empty string when the query yields
        /// no objects.
        /// </summary>
        public static string GetMotherboardID()
        {
            string mbInfo = string.Empty;
            ObjectQuery wmiQuery = new ObjectQuery("SELECT SerialNumber FROM Win32_BaseBoard");
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(wmiQuery);
            foreach (ManagementObject WmiObject in searcher.Get())
            {
                mbInfo = WmiObject["SerialNumber"].ToString();
                break;
            }
            return mbInfo;
        }
        /// <summary>
        /// Replaces _configDS with a DataSet named settings that holds every table and column
        /// saveFile assigns, but no rows. saveFile depends on these columns existing before it sets
        /// them.
        /// </summary>
        public void initConfigDS()
        {
            this._configDS = new DataSet("settings");
            // user interface
            DataTable DT = new DataTable("application");
            DT.Columns.Add("mode");
            DT.Columns.Add("isPractice");
            DT.Columns.Add("LogonToken");
            this._configDS.Tables.Add(DT);
            // network 
            DT = new DataTable("network_server");
            DT.Columns.Add("alias");
            DT.Columns.Add("databasetype");
            DT.Columns.Add("server");
            DT.Columns.Add("database");
            DT.Columns.Add("userid");
            DT.Columns.Add("password");
            DT.Columns.Add("isSQL");
            DT.Columns.Add("usePort");
            DT.Columns.Add("port");
            DT.Columns.Add("security_type");
            this._configDS.Tables.Add(DT);
            // local 
            DT = new DataTable("local_server");
            DT.Columns.Add("alias");
            DT.Columns.Add("databasetype");
            DT.Columns.Add("server");
            DT.Columns.Add("database");
            DT.Columns.Add("userid");
            DT.Columns.Add("password");
            DT.Columns.Add("isSQL");
            DT.Columns.Add("usePort");
            DT.Columns.Add("port");
            DT.Columns.Add("security");
            this._configDS.Tables.Add(DT);
            DT = new DataTable("eac");
            DT.Columns.Add("alias");
            DT.Columns.Add("enterprise_id");
            DT.Columns.Add("uuid");
            DT.Columns.Add("on_prem");
            DT.Columns.Add("motherboard_serial");
            this._configDS.Tables.Add(DT);
            DT = new DataTable("signal_r");
            DT.Columns.Add("name");
            DT.Columns.Add("address");
            this._configDS.Tables.Add(DT);
            DT = new DataTable("bus");
            DT.Columns.Add("sender_topic");
            DT.Columns.Add("receiver_topic");
            DT.Columns.Add("address");
            this._configDS.Tables.Add(DT);

            // These columns match the ones the eamSettings DataTable constructor reads, so a saved
            // file loads back into the same values.
            DT = new DataTable("eam_settings");
            DT.Columns.Add("run_surveillance");
            DT.Columns.Add("surveillance_test_type_id");
            DT.Columns.Add("eam_timer_interval_in_seconds");
            DT.Columns.Add("surveillance_interval_in_seconds");
            DT.Columns.Add("synch_interval_in_seconds");
            DT.Columns.Add("upsync_surveillance_tests");
            DT.Columns.Add("surveillance_test_upsync_interval");
            DT.Columns.Add("max_days_to_save_local_test");
            this._configDS.Tables.Add(DT);
            // local_security
            DT = new DataTable("local_security");
            DT.Columns.Add("web_url");
            DT.Columns.Add("aes_key_size");
            DT.Columns.Add("location_type");
            DT.Columns.Add("store_name");
            DT.Columns.Add("store_location");
            DT.Columns.Add("certificate_subject");
            DT.Columns.Add("certificate_location");
            DT.Columns.Add("certificate_password");
            this._configDS.Tables.Add(DT);
            // server_security
            DT = new DataTable("server_security");
            DT.Columns.Add("certificate_location");
            this._configDS.Tables.Add(DT);
        }
       
        /// <summary>
        /// This and the properties below expose the fields directly; whatever is assigned through
        /// them is what the next saveFile writes.
        /// </summary>
        public eamSettings EamSettings
        {
            get
            {
                return this._eacSettings;
            }
            set
            {
                this._eacSettings = value;
            }
        }
        /// <summary>
        /// Returns null when no network server was configured or the load failed before that
        /// section.
        /// </summary>
        public ConnectionToken NetWorkConnection {
            get
            {
                return this._networkConn;
            }
            set
            {
                this._networkConn = value;
            }
        }
        /// <summary>
        /// Returns null when the local_server row had no server or the load failed before reaching
        /// it.
        /// </summary>
        public ConnectionToken LocalConnection
        {
            get
            {
                return this._localConn;
            }
            set
            {
                this._localConn = value;
            }
        }
        public eacBus Bus
        {
            get
            {
                return this._bus;
            }
            set
            {
                this._bus = value;
            }
        }
        public signalR signalR
        {
            get
            {
                return this._signalR;
            }
            set
            {
                this._signalR = value;
            }
        }
        /// <summary>
        /// Returns null when the eac row had no uuid, the file was missing, or the load failed
        /// earlier.
        /// </summary>
        public eacObject eacInfo
        {
            get
            {
                return this._eacInfo;
            }
            set
            {
                this._eacInfo = value;
            }
        }
        /// <summary>
        /// ServerSecurity and LocalSecurity are null only when the file was missing or the load
        /// failed before their sections.
        /// </summary>
        public serverSecurity ServerSecurity
        {
            get { return this._serverSecurity; }
            set { this._serverSecurity = value;}
        }
        public localSecurity LocalSecurity
        {
            get { return this._localSecurity; }
            set { this._localSecurity = value; }
        }
        /// <summary>
        /// Saves back to the path the constructor loaded from.
        /// </summary>
        public bool saveFile(ref string error_message)
        {
            return saveFile(this._filePath, ref error_message);
        }
        /// <summary>
        /// Rebuilds the DataSet from the typed fields, one row per table, serializes it with GetXml
        /// and writes it to savePath. It returns true on success. On any exception it returns false
        /// and puts the exception message in error_message, which is left untouched on success. The
        /// application table gets no row, so its values are not written.
        /// </summary>
        public bool saveFile(string savePath, ref string error_message)
        {
            bool rtn = false;
            try
            {
                // reinit
                this.initConfigDS();
                System.Data.DataRow RW = this._configDS.Tables["network_server"].NewRow();
                if (this._networkConn != null)
                {
                    // internal and external access
                    RW["server"] = this._networkConn.Server;
                    // isSQL codes are PG as 1, MSSQLS as 0 and JSON as 2; for JSON the server
                    // column holds the URL instead of Server. A mode not listed here leaves isSQL
                    // unset.
                    switch (this._networkConn.connectMode)
                    {
                        case ConnectionToken.connectionType.PG:
                            RW["isSQL"] = "1";
                            break;
                        case ConnectionToken.connectionType.MSSQLS:
                            RW["isSQL"] = "0";
                            break;
                        case ConnectionToken.connectionType.JSON:
                            RW["isSQL"] = "2";
                            RW["server"] = this._networkConn.URL;
                            break;
                    }
                    RW["userid"] = this._networkConn.Login;
                    RW["password"] = this._networkConn.Password;
                    RW["database"] = this._networkConn.Database;
                    // The bool is written as 1 or 0.
                    if (this._networkConn.useDynamicPort)
                        RW["usePort"] = "1";
                    else
                        RW["usePort"] = "0";
                    RW["port"] = this._networkConn.portNumber;
                    RW["alias"] = this._networkConn.ConnectionAlias;
                    // Stored as the enum's integer, which the constructor reads back with
                    // Int32.Parse.
                    RW["security_type"] = (int)(this._networkConn.securityType);
                }
                else
                {
                    RW["isSQL"] = "";
                    RW["userid"] = "";
                    RW["password"] = "";
                    RW["server"] = "";
                    RW["database"] = "";
                    RW["usePort"] = "";
                    RW["port"] = "";
                    RW["alias"] = "";
                    RW["security_type"] = 0;
                }
                this._configDS.Tables["network_server"].Rows.Add(RW);
                RW = this._configDS.Tables["local_server"].NewRow();
                if (this._localConn != null)
                {
                    // The local row always writes isSQL and usePort as 1 and uses the database
                    // name as its alias, whatever the token holds.
                    RW["isSQL"] = "1";
                    RW["userid"] = this._localConn.Login;
                    RW["password"] = this._localConn.Password;
                    RW["server"] = this._localConn.Server;
                    RW["database"] = this._localConn.Database;
                    RW["usePort"] = "1";
                    RW["port"] = this._localConn.portNumber;
                    RW["alias"] = this._localConn.Database;
                }
                else
                {
                    RW["isSQL"] = "";
                    RW["userid"] = "";
                    RW["password"] = "";
                    RW["server"] = "";
                    RW["database"] = "";
                    RW["usePort"] = "";
                    RW["port"] = "";
                    RW["alias"] = "";
                }
                this._configDS.Tables["local_server"].Rows.Add(RW);
                RW = this._configDS.Tables["signal_r"].NewRow();
                if (this._signalR != null)
                {
                    // NAME and ADDRESS go back to the name and address columns the constructor
                    // reads.
                    RW["name"] = this._signalR.NAME;
                    RW["address"] = this._signalR.ADDRESS;
                }
                else
                {
                    RW["name"] = "";
                    RW["address"] = "";
                }
                this._configDS.Tables["signal_r"].Rows.Add(RW);
                RW = this._configDS.Tables["bus"].NewRow();
                if (this._bus != null)
                {
                    RW["sender_topic"] = this._bus.SENDER_TOPIC;
                    RW["receiver_topic"] = this._bus.RECEIVER_TOPIC ;
                    RW["address"] = this._bus.ADDRESS;
                }
                else
                {
                    RW["sender_topic"] = "";
                    RW["receiver_topic"] = "";
                    RW["address"] = "";
                }
                this._configDS.Tables["bus"].Rows.Add(RW);
                RW = this._configDS.Tables["eac"].NewRow();
                if (this._eacInfo != null)
                {
                    RW["alias"] = this._eacInfo.ALIAS;
                    RW["enterprise_id"] = this._eacInfo.ENTID;
                    RW["uuid"] = this._eacInfo.UUID;
                    // The serial in effect, whether it came from the file or from WMI, is saved
                    // and wins on the next load.
                    RW["motherboard_serial"] = this._eacInfo.MOTHERBOARD_SERIAL;
                    // Convert.ToInt16 turns the bool into 1 or 0, the form the constructor's
                    // on_prem check expects.
                    RW["on_prem"] = Convert.ToInt16(this._eacInfo.ONPREM);
                }
                else
                {
                    RW["alias"] = "";
                    RW["enterprise_id"] = "";
                    RW["uuid"] = "";
                    RW["motherboard_serial"] = "";
                    RW["on_prem"] = 0;
                }
                this._configDS.Tables["eac"].Rows.Add(RW);
                RW = this._configDS.Tables["eam_settings"].NewRow();
                if (this._eacSettings != null)
                {
                    // Booleans are written as 1 or 0, which the eamSettings table constructor
                    // reads back as true or false.
                    if (this._eacSettings.RUN_SURVEILLANCE)
                        RW["run_surveillance"] = "1";
                    else
                        RW["run_surveillance"] = "0";
                    RW["surveillance_test_type_id"] = this._eacSettings.SURVEILLANCE_TEST_TYPE_ID;
                    // Intervals are held in milliseconds and written as seconds: 30000 ms becomes
                    // 30.
                    RW["eam_timer_interval_in_seconds"] = this._eacSettings.testingIntervalInMilliSeconds/1000;
                    RW["synch_interval_in_seconds"] = this._eacSettings.synchIntervalInMilliSeconds/1000;
                    RW["surveillance_interval_in_seconds"] = (this._eacSettings.surveillanceTestingIntervalInMilliSeconds/1000);
                    if (this._eacSettings.UPSYNC_SURVEILLANCE_TESTS)
                        RW["upsync_surveillance_tests"] = "1";
                    else
                        RW["upsync_surveillance_tests"] = "0";
                    RW["surveillance_test_upsync_interval"] = this._eacSettings.SURVEILLANCE_UPSYNC_INTERVAL_IN_HOURS;
                    // getMaximumDaysToSaveLocalTests returns the current value, not the default.
                    RW["max_days_to_save_local_test"] = this._eacSettings.getMaximumDaysToSaveLocalTests;
                    
                }
                else
                {
                    // With no settings object, a fresh eamSettings supplies the defaults. That
                    // writes run 1, test type 13, a 30 s timer, 120 s synch and surveillance
                    // intervals, upsync 1 with a 1 hour interval, and 4 days.
                    eamSettings defaultSettings = new eamSettings();
                    RW["run_surveillance"] = defaultSettings.defaultRunSurveillanceAsString;
                    RW["surveillance_test_type_id"] = defaultSettings.defaultSurveillanceTestType;
                    RW["eam_timer_interval_in_seconds"] = defaultSettings.defaultTestingIntervalInMilliSeconds/1000;
                    RW["synch_interval_in_seconds"] = defaultSettings.defaultSynchIntervalInMilliSeconds/1000;
                    RW["surveillance_interval_in_seconds"] = (defaultSettings.surveillanceTestingIntervalInMilliSeconds/1000);
                    RW["upsync_surveillance_tests"] = defaultSettings.defaultUpsyncSurveillanceAsString;
                    RW["surveillance_test_upsync_interval"] = defaultSettings.defaultSurveillanceUpsyncInterval;
                    RW["max_days_to_save_local_test"] = defaultSettings.defaultMaximumDaysToSaveLocalTests;
                    
                }
                this._configDS.Tables["eam_settings"].Rows.Add(RW);
                // local_security
                RW = this._configDS.Tables["local_security"].NewRow();
                if (this._localSecurity != null)
                {
                    RW["web_url"] = this._localSecurity.WEB_URL;
                    RW["aes_key_size"] = this._localSecurity.AES_KEY_SIZE;
                    RW["location_type"] = this._localSecurity.LOCATION_TYPE;
                    RW["store_name"] = this._localSecurity.STORE_NAME;
                    RW["store_location"] = this._localSecurity.STORE_LOCATION;
                    RW["certificate_subject"] = this._localSecurity.CERTIFICATE_SUBJECT;
                    RW["certificate_location"] = this._localSecurity.CERTIFICATE_LOCATION;
                    RW["certificate_password"] = this._localSecurity.CERTIFICATE_PASSWORD;
                }
                else
                {
                    RW["web_url"] = "";
                    RW["aes_key_size"] = "";
                    RW["location_type"] = "";
                    RW["store_name"] = "";
                    RW["store_location"] = "";
                    RW["certificate_subject"] = "";
                    RW["certificate_location"] = "";
                    RW["certificate_password"] = "";
                    
                }
                this._configDS.Tables["local_security"].Rows.Add(RW);
                // server_security
                RW = this._configDS.Tables["server_security"].NewRow();
                // Only the certificate location is stored for the server section.
                if (this._serverSecurity != null)
                {
                    RW["certificate_location"] = this._serverSecurity.CERTIFICATE_LOCATION;
                }
                else
                {
                    RW["certificate_location"] = "";

                }
                this._configDS.Tables["server_security"].Rows.Add(RW);



                // save
                string xmlString = this._configDS.GetXml();
                // Exceptions from GetXml or from this writer are both caught below and reported
                // through error_message.
                belmemex.util.General.WriteEncodedXMLFile(ref xmlString, savePath);
                rtn = true;
            }
            catch (System.Exception X)
            {
                // Only the message is kept, so callers must check the return value to know whether
                // the file was written.
                error_message = X.Message;
                rtn = false;
            }
            return rtn;
        }
        
        /// <summary>
        /// Adds an eam_settings table with only run_surveillance and surveillance_test_type_id when
        /// the DataSet lacks one; an existing table is left as it is.
        /// </summary>
        private void checkEAMSettingsTable(ref System.Data.DataSet DS)
        {
            if (!DS.Tables.Contains("eam_settings"))
            {
                System.Data.DataTable DT = new System.Data.DataTable("eam_settings");
                DT.Columns.Add("run_surveillance");
                DT.Columns.Add("surveillance_test_type_id");
                DS.Tables.Add(DT);
            }
            
        }
    }
    
}
