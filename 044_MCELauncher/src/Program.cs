/*
 * Starts MCEGold, after optionally applying a server-side auto configuration and updating the
 * updater. Main allows only one running copy, works out account-manager or MCEGold mode, builds
 * paths from app settings, and reads mode and enterprise data through UpdaterClient. When the
 * server is unreachable, or the app mode is not 2, 3 or 4 with web services, it launches MCEGold
 * directly. Otherwise it shows a splash screen and runs CheckWebUpdater, then either handles
 * server maintenance or hands control to the Progress form. The methods share static state: the
 * paths, _updater, AppModeID, _appMode and uiPath. SetStartupPath must run before LaunchMCEGold so
 * that uiPath and appLaunchName are set.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Text;
using System.Windows.Forms;
using System.Reflection;
using System.IO;
using System.Xml;
using log4net;
using System.Configuration;
using MCEWebUpdater;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using Microsoft.Win32;
using WebApiModel;
using LicenseAgreement;
using Entities;

namespace MCELauncher
{
    public class StartupMCE
    {
        /// <summary>
        /// Logger named after the declaring type, StartupMCE.
        /// </summary>
        public static log4net.ILog log = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);
        public static bool errorDownloading = false;
        public static FormProgress objfrmShowProgress;
        public static string uiPath;
        public static string startupPath;
        public static string constTempPath;
        public static string constLauncherPath;
        public static string constMCEGoldPath;
        public static string constAccountManager;
        public static string constAppFileName;
        public static string constMissingFileCaption;
        public static string constNotFoundMessage;
        public static string constApiURL;
        public static string constBELMEMEXProductID_Updater;
        public static string constBELMEMEXProductID_MCEGold;
        public static string constMCEWebUpdaterPath;
        public static string constBinPath;
        public static int constMCELauncherAppMode;


        /// <summary>
        /// Stays -1 until Main reads the real values from the launcher path; CheckWebUpdater later
        /// sets AppModeID to 0.
        /// </summary>
        public static int AppModeID = -1;
        public static int EnterpriseID = -1;
        /// <summary>
        /// Shown only in the missing-file message of LaunchMCEGold; SetStartupPath appends " -AM"
        /// in account-manager mode.
        /// </summary>
        public static string appLaunchName = "MCEGold.exe";
        public static Boolean isWS = false;
        /// <summary>
        /// Normalised to "-am" or "MCEGold" for the known arguments, but any other first argument
        /// is kept as given; it is passed to the started program and to the licence mode check.
        /// </summary>
        static string _appMode;
        static Boolean _isWebService;
        /// <summary>
        /// Shared client whose server status fields Main reads after CheckWebUpdater, which
        /// replaces it with a new instance.
        /// </summary>
        private static UpdaterClient _updater;
        /// <summary>
        /// Table and column in the local mcegold.dss dataset that hold the last applied
        /// auto-configuration time, as "yyyy-MM-dd HH.mm.ss" or "0" when none has been applied.
        /// </summary>
        private const string DssTableNameLiscencse = "license_to";
        private const string DssColumnAutoConfigTimeName = "AutoConfigNetworkTime";


        [STAThread]
        static void Main(string[] args)
        {
            log4net.Config.XmlConfigurator.Configure();
            // The list includes this process, so a count above one means another copy is already
            // running.
            if (System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess().ProcessName).Length > 1)
            {
                log.Warn("MCELaunch already running.");
                MessageBox.Show("MCELaunch is already running", "MCELaunch");
                return;
            }

            // "-am" and "AccountManager" both select account-manager mode, and "MCEGold" clears
            // it; with any other argument constAccountManager stays null.
            if (args.Length != 0)
            {
                _appMode = args[0];
                if (_appMode == "-am" || _appMode == "AccountManager")
                {
                    _appMode = "-am";
                    constAccountManager = "true";
                }
                else if (_appMode == "MCEGold")
                {
                    constAccountManager = "false";
                }
            }
            else
            {
                // Without arguments the "AccountManager" setting decides the mode, so "true" gives
                // "-am" and "false" gives "MCEGold"; the value must parse as a boolean.
                constAccountManager = ConfigurationManager.AppSettings["AccountManager"].ToString();
                _appMode = Convert.ToBoolean(constAccountManager) ? "-am" : "MCEGold";
            }

            // Each path is the configured relative folder combined with the folder that contains
            // the executing assembly.
            constLauncherPath = Path.Combine((Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)), ConfigurationManager.AppSettings["LauncherPath"].ToString());
            constMCEGoldPath = Path.Combine((Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)), ConfigurationManager.AppSettings["MCEGoldPath"].ToString());
            constBinPath = Path.Combine((Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)), ConfigurationManager.AppSettings["BinPath"].ToString());
            constAppFileName = ConfigurationManager.AppSettings["AppFileName"].ToString();

            UpdaterClient client = new UpdaterClient();

            // The launcher folder is the source of the app mode, the web-service flag and the
            // enterprise id.
            AppModeID = client.getAppMode(constLauncherPath);
            _isWebService = client.isWebServices(constLauncherPath);
            EnterpriseID = client.getEnterprise(constLauncherPath);
            constBELMEMEXProductID_MCEGold = ConfigurationManager.AppSettings["BELMEMEXProductID_MCEGold"].ToString();
            string EnterpriseName = Convert.ToString(client.getEnterpriseName(constLauncherPath));
            // The Web API URL depends on the enterprise id read just above.
            constApiURL = UpdaterConfigFile.getWebApiUrl(EnterpriseID);

            // initialize the webclient using specific speed
            _updater = new UpdaterClient();
            _updater.InitNetworking(constApiURL);
            // first check to see if we are connected to enterprise server
            // check server before getting into any launch requests
            UpdaterClient.NetworkSpeed serverSpeed = _updater.ServerCheck(constApiURL);
            // With no reachable server, MCEGold is launched from its last configuration and the
            // process exits, so neither auto configuration nor the update check runs.
            if (serverSpeed == UpdaterClient.NetworkSpeed.SERVER_SPEED_NONE)
            {
                log.Debug("No network detected");
                SetStartupPath();
                LaunchMCEGold(uiPath, appLaunchName);
                System.Environment.Exit(0);
            }
            log.Debug("Entering auto config.");
            // Runs before any update check; its boolean result is ignored.
            CheckForAutoConfiguration(constApiURL, EnterpriseID, constBELMEMEXProductID_MCEGold, AppModeID.ToString());

            // The URL is read again because auto configuration may have just rewritten Updater.cfg
            // and the dbc file.
            constApiURL = UpdaterConfigFile.getWebApiUrl(EnterpriseID);

                // Only app modes 2, 3 and 4 with web services go through the splash and update
                // path; every other case launches directly.
                if ((AppModeID == 2 || AppModeID == 3 || AppModeID == 4) && _isWebService)
                {
                    string _version = client.getVersion(constMCEGoldPath);
                    string _mode = client.getAppModeName(constLauncherPath);
                    string _model = client.getModelName(constLauncherPath);
                    UI.SplashScreen frmMessage = null;
                    frmMessage = new UI.SplashScreen(_version, EnterpriseName, _mode, _model);
                    frmMessage.StartPosition = FormStartPosition.CenterScreen;
                    frmMessage.Show();
                    // Pumps pending messages so the splash screen paints before the blocking
                    // update work begins.
                    Application.DoEvents();

                    // These settings are read only here, because only the update path uses them.
                    constTempPath = Path.Combine((Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)), ConfigurationManager.AppSettings["TempPath"].ToString());
                    constMissingFileCaption = ConfigurationManager.AppSettings["MissingFileCaption"].ToString();
                    constNotFoundMessage = ConfigurationManager.AppSettings["NotFoundMessage"].ToString();
                    constBELMEMEXProductID_Updater = ConfigurationManager.AppSettings["BELMEMEXProductID_Updater"].ToString();
                    constMCEWebUpdaterPath = Path.Combine((Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)), ConfigurationManager.AppSettings["MCEWebUpdaterPath"].ToString());
                    constMCELauncherAppMode = Convert.ToInt32(ConfigurationManager.AppSettings["MCELauncherAppMode"].ToString());

                    // May end the process itself, through Mover.exe or ErrorQuit; otherwise it
                    // leaves AppModeID at 0 and _updater as a new client.
                    CheckWebUpdater();

                    // A server status of 0 is treated as maintenance. Task type 1 still launches
                    // from the last configuration unless the mode is 4; the mode is read from disk
                    // again because CheckWebUpdater zeroed AppModeID.
                    if (_updater != null && _updater.mcegoldServerStatus == 0)
                    {
                        // we close the splash screen
                        frmMessage.Close();
                        // verify the type of maintenance
                        if (_updater.mcegoldServerTaskType == 1 && client.getAppMode(constLauncherPath)!=4)
                        {
                            // server in maintenance we continue to use the last configuration
                            SetStartupPath();
                            LaunchMCEGold(uiPath, appLaunchName);
                        }
                        else
                        {
                            // In this branch Main ends without launching anything.
                            MessageBox.Show("MCEGold Server is under maintenance please try again later. ", "Server Maintenance", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                    else
                    {
                        // The splash is closed after the Progress form is built, and
                        // Application.Run is entered only when that form is not already disposed.
                        Progress frm = new Progress(constAccountManager , _appMode);
                        frmMessage.Close();
                        if (!frm.IsDisposed)
                        {
                            frm.TopMost = true;
                            frm.BringToFront();

                            Application.Run(frm);
                        }
                    }
                }
                else
                {
                    SetStartupPath();
                    LaunchMCEGold(uiPath, appLaunchName);
                }
        }

        /// <summary>
        /// Returns true only when a newer server configuration was downloaded and written. It
        /// compares the server time with the time stored in mcegold.dss, asks the user, and writes
        /// certificates into the Req folder. It then rewrites MCEGold.dbc (and Updater.cfg when one
        /// is sent) and stores the server time locally.
        /// </summary>
        private static bool CheckForAutoConfiguration(string constApiURL, int EnterpriseID, string constBELMEMEXProductID_MCEGold, string appModeName)
        {
            if (_updater == null)
            {
                _updater = new UpdaterClient();
            }
            
            Boolean succeeded = false;

            // the dashboard auto configuration is 2 , but we need to compare with Model 3 for both compact and premium
            if (appModeName=="2")
            {
                // Mode "2" is queried as "3", so both variants receive the same server package.
                appModeName = "3";
            }

                // .Result blocks on the asynchronous call.
                string timeElement = _updater.GetAutoConfigurationUpdateTime(EnterpriseID, appModeName, constBELMEMEXProductID_MCEGold, constApiURL).Result;
            DateTime dateAutoConfigRemote;
            string cfgPath = "";

            string localDss = Path.Combine((Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)), "mcegold.dss");
            localDss = Path.Combine((Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)), ConfigurationManager.AppSettings["LauncherPath"].ToString(), "mcegold.dss");
            // Taking the directory name twice climbs from the dss file to the assembly folder when
            // LauncherPath is one segment: for a LauncherPath of "UI" the result is <exe
            // folder>\Updater\ref\Updater.cfg.
            cfgPath = Path.Combine((Path.GetDirectoryName(Path.GetDirectoryName(localDss)))
                , "Updater"
                , "ref"
                , "Updater.cfg");
            var lastUpdateSetting = _updater.getEncodedDataSet(localDss);

            // 1. get the server's update time
            if (!DateTime.TryParse(timeElement, out dateAutoConfigRemote))
            {
                log.Debug("Cannot find configuration for the given entID");
                log.Warn("Cannot find configuration for the given entID.");
                return false;
            }

            // now we check with the local to compare
            DialogResult dr;
            string AutoTimeLocal = timeElement.ToString();
            // From here the server string must match "yyyy-MM-dd HH:mm:ss" exactly; otherwise
            // ParseExact throws, and nothing in this method or in Main catches it.
            dateAutoConfigRemote = DateTime.ParseExact(AutoTimeLocal, "yyyy-MM-dd HH:mm:ss", null);
                // 2. we compare to see, if we perform any auto configuration
                try
                {
                    // The local time uses dots in its time part ("HH.mm.ss"), unlike the server's
                    // colons; "0" marks that no configuration has been applied yet.
                    string AutoTimeLocalStr = lastUpdateSetting.Tables[DssTableNameLiscencse].Rows[0][DssColumnAutoConfigTimeName].ToString();

                    if (AutoTimeLocalStr == "0" || AutoTimeLocalStr==null)
                    {
                        log.Debug("Auto configurationnone previous is found; updating");
                    }
                    else
                    {
                        DateTime? dateAutoConfigLocal = DateTime.ParseExact(AutoTimeLocalStr.ToString(), "yyyy-MM-dd HH.mm.ss", null);
                        // Only a local time strictly earlier than the server's leads on; an equal
                        // or later one returns false.
                        if (dateAutoConfigLocal < dateAutoConfigRemote)
                        {
                            log.Debug("Auto configuration is found and needed; updating");
                        }
                        else
                        {
                            log.Debug("Auto Configuration is found but not needed");
                            return false;
                        }
                    }
                }
                catch (Exception e)
                {
                    // A missing table row, a missing column or an unparsable local time all end
                    // here. A missing column is added in memory as "0" and is saved only if the
                    // download later completes; in every case execution falls through to the
                    // prompt.
                    if (lastUpdateSetting.Tables[DssTableNameLiscencse].Columns.Contains(DssColumnAutoConfigTimeName))
                    {
                        log.Debug("Auto configuration error: column time exists, exception : " + e.Message);
                    }
                    else
                    {
                        log.Debug("Auto configuration error: cannot find the LOCAL last update time; creating");
                        lastUpdateSetting.Tables[DssTableNameLiscencse].Columns.Add(DssColumnAutoConfigTimeName, typeof(string));
                        lastUpdateSetting.Tables[DssTableNameLiscencse].Rows[0][DssColumnAutoConfigTimeName] = "0";
                    }
                }

            // Answering No returns false with nothing written.
            dr = MessageBox.Show("Auto configurations are found and needed, download now?. ", "Auto configuration", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);

            if (dr == DialogResult.No)
                {
                    return false;
                }

                log.Debug("Auto configuration package downloading");
                // A null package returns false before any file is touched.
                AutoConfigWebApiModel autoConfig = _updater.GetAutoConfiguration(EnterpriseID, appModeName, constBELMEMEXProductID_MCEGold, constApiURL).Result;
                if (autoConfig == null)
                {
                    log.Debug("Auto configuration is null.");
                    return false;
                }

                succeeded = true;
                byte[] bCER = autoConfig.autoConfig.Configurations;
                // The package is ASCII XML holding tables CER, PFX, DBC and CFG, each with a
                // "byte" column. CER and PFX hold base64 data, DBC and CFG hold XML text, and the
                // PFX row's Name gives the certificate file name.
                string sCfgFile_CSV = System.Text.Encoding.ASCII.GetString(bCER, 0, bCER.Length);
                DataSet autoConfigDS = new DataSet();
                autoConfigDS.ReadXml(new XmlTextReader(new StringReader(sCfgFile_CSV)));
                // global byte
                string globalCerStr = autoConfigDS.Tables["CER"].Rows[0]["byte"].ToString();
                byte[] bGlobalCER = Convert.FromBase64String(globalCerStr);
                // local byte
                string localPFXToDoStr = autoConfigDS.Tables["PFX"].Rows[0]["Name"].ToString();
                string localPFXStr = autoConfigDS.Tables["PFX"].Rows[0]["byte"].ToString();
                byte[] bLocalPFX = Convert.FromBase64String(localPFXStr);
                // dss content
                DataSet newDSS = new DataSet();
                newDSS.ReadXml(new XmlTextReader(new StringReader(autoConfigDS.Tables["DBC"].Rows[0]["byte"].ToString())));
                // CFG is optional: when the table is absent, Tables["CFG"] returns null and the
                // resulting NullReferenceException is ignored, leaving Updater.cfg unchanged.
                try
                {
                // write compact configuration
                DataSet newDSSForCFG = new DataSet();
                newDSSForCFG.ReadXml(new XmlTextReader(new StringReader(autoConfigDS.Tables["CFG"].Rows[0]["byte"].ToString())));

                _updater.OverwriteEncodedDataset(newDSSForCFG, cfgPath);

                }
                catch (System.NullReferenceException)
                {
                // no xml cfg file this time sent by the auto config. simply ignore
                }
                

                
                constLauncherPath = Path.Combine((Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)), ConfigurationManager.AppSettings["LauncherPath"].ToString());
                // The Req folder is located by walking up from the assembly; see
                // getMCEGoldReqFolderLocation.
                string reqPath = getMCEGoldReqFolderLocation();
                string newDSSPath = Path.Combine(reqPath, "MCEGold.dbc");
                // The existing dbc is read before it is overwritten so the last username can be
                // carried over.
                var oldDSS = _updater.getEncodedDataSet(newDSSPath);

                string serverCerPath = Path.Combine(reqPath, "MCEGoldServer.cer");
                string localPFXPath = Path.Combine(reqPath, localPFXToDoStr);
                // The server-supplied name must resolve inside Req, so a name such as "..\x.pfx"
                // returns false before either file is written.
                if (!IsPathInsideFolder(localPFXPath, reqPath))
                {
                    log.Warn("Auto configuration certificate name is not a file inside the Req folder: " + localPFXToDoStr);
                    return false;
                }
                // Both files are overwritten when they already exist.
                File.WriteAllBytes(serverCerPath, bGlobalCER);
                File.WriteAllBytes(localPFXPath, bLocalPFX);


                // The new dbc is pointed at the certificate files just written.
                newDSS.Tables["local_security"].Rows[0]["certificate_location"] = localPFXPath;

                newDSS.Tables["server_security"].Rows[0]["location"] = serverCerPath;
                try
                {
                    // The previous username is kept; if the old dbc lacks that table or row, it
                    // becomes empty.
                    newDSS.Tables["lastselection"].Rows[0]["username"] = oldDSS.Tables["lastselection"].Rows[0]["username"];
                }
                catch (Exception)
                {
                    newDSS.Tables["lastselection"].Rows[0]["username"] = "";
                }

                if (newDSS.Tables.Contains("localserver"))
                {
                    try
                    {
                        // The local server is set to this machine's host name followed by
                        // "\MCEGold_EE"; any failure here is ignored.
                        newDSS.Tables["localserver"].Rows[0]["server"] = System.Net.Dns.GetHostName() + Path.DirectorySeparatorChar + "MCEGold_EE";
                    }
                    catch (Exception)
                    {
                    }
                }

                var newDSSLoaded = _updater.getEncodedDataSet(newDSSPath);
                // Replaces the dbc in the Req folder with the new dataset.
                _updater.OverwriteEncodedDataset(newDSS, newDSSPath);



                // now we save the last update time
                DataRow drLastUpdate = lastUpdateSetting.Tables[DssTableNameLiscencse].Rows[0];
                // Saved in the dotted format that the ParseExact call above expects, so the next
                // run finds the times equal and skips the download.
                drLastUpdate[DssColumnAutoConfigTimeName] = dateAutoConfigRemote.ToString("yyyy-MM-dd HH.mm.ss");
                _updater.OverwriteEncodedDataset(lastUpdateSetting, localDss);

                log.Debug("Auto configuration finished");
                return succeeded;
        }

        /// <summary>
        /// Both paths are made absolute, and the folder gets exactly one trailing separator so that
        /// "Req2\a.pfx" does not match "Req". The comparison ignores case.
        /// </summary>
        private static bool IsPathInsideFolder(string path, string folder)
        {
            string fullPath = Path.GetFullPath(path);
            string fullFolder = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            return fullPath.StartsWith(fullFolder, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Starts from the assembly's file path and looks for "Recon" when that path contains "bin"
        /// (case-sensitive), and for "UI" otherwise. It climbs one parent at a time until that
        /// subfolder exists, then returns &lt;found&gt;\UI\Req or &lt;found&gt;\UI\bin\Req.
        /// </summary>
        private static string getMCEGoldReqFolderLocation()
        {
            var currentFolder = Assembly.GetExecutingAssembly().Location;
            var partialfolder = "UI";
            bool ui = true;
            if (currentFolder.Contains("bin"))
            {
                partialfolder = "Recon";
                ui = false;
            }
            bool keepLooking = true;

            do
            {
                // The first pass combines a file path, which is never a directory, so the search
                // always starts by moving up. If no ancestor matches, GetParent returns null at
                // the root and FullName throws.
                var fullD = Path.Combine(currentFolder, partialfolder);
                if (!Directory.Exists(fullD))
                {
                    // keep going up
                    currentFolder = Directory.GetParent(currentFolder).FullName;
                }
                else
                {
                    keepLooking = false;
                }
            } while (keepLooking);


            currentFolder = Path.Combine(currentFolder, "UI");
            if (!ui)
                currentFolder = Path.Combine(currentFolder, "bin");
            return Path.Combine(currentFolder, "Req");
        }



        /// <summary>
        /// Checks the existence of MCEWebUpdater directory and the Updater.exe
        /// </summary>
        private static void CheckWebUpdater()
        {
            try
            {
                log.Debug("Running CheckWebUpdater");
                _updater = new UpdaterClient();
                log.Debug("About to read .dss file");
                // This 0 is the app mode later passed to RunDownload, and it stays in the shared
                // field after this method returns.
                AppModeID = 0;
                EnterpriseID = _updater.getEnterprise(constLauncherPath);
                    log.Debug("About to read .dbc file");


                    // initialize the webclient using specific speed
                    UpdaterClient.NetworkSpeed serverSpeed = _updater.ServerCheck(constApiURL);
                    // An unreachable server skips the update check, and Main continues with the
                    // current updater.
                    if (serverSpeed == UpdaterClient.NetworkSpeed.SERVER_SPEED_NONE)
                    {
                        log.Debug("Not web services install");
                        return;
                    }

                    // The temp folder is cleared first so the extraction below finds only this
                    // download.
                    _updater.RemoveTempDir(constTempPath);

                    var updateAvaiable = _updater.UpdateAvailable(EnterpriseID, constApiURL).Result;

                    EnterpriseInfo info = null;
                // When the server reports status 0, the method returns without updating and Main
                // handles maintenance.
                if (_updater.mcegoldServerStatus == 0)
                {
                    return;
                }


                // Takes the first release whose product id matches the updater's and whose
                // download is enabled.
                foreach (EnterpriseInfo ei in updateAvaiable)
                    {
                        if (ei.ReleaseInfo.BelmeMexProductID == constBELMEMEXProductID_Updater && ei.EnableDownload == 1)
                        {
                            info = ei;
                            break;
                        }
                    }

                    PackageInfo updatePackageInfo = new PackageInfo();
                    if (info != null)
                    {
                        log.Debug("Update located:" + info.ReleaseInfoId.ToString());

                    // A null package info ends the check without updating.
                    updatePackageInfo = _updater.getPackageInfo(info.ReleaseInfoId, constMCELauncherAppMode, constApiURL).Result;
                    if (updatePackageInfo == null)
                    {
                        return;
                    }

                    // now we compare local version say if not equal to download
                    if (_updater.isUpdaterVersionGreaterThanLocal(updatePackageInfo.ReleaseInfo.Version, UpdaterConfigFile.getRefFolderVersion()) == false)
                    {
                    log.Info("Local version is greater than the update version from DB:" + updatePackageInfo.ReleaseInfo.Version);
                        return;
                    }


                    log.Debug("Downloading MCELaunch updater");
                    // Waits for the download, then checks the static error flag; ErrorQuit
                    // launches MCEGold and exits the process.
                    _updater.RunDownload(constApiURL, constTempPath, info, updatePackageInfo, serverSpeed, AppModeID).Wait();

                        if (UpdaterClient.errDownloading)
                        {
                            ErrorQuit();
                        }

                    // A failed extraction also goes through ErrorQuit.
                    if (!_updater.ExtractZipFile(constTempPath, updatePackageInfo))
                        {
                            ErrorQuit();
                        }
						
                        var refFile = ConfigurationManager.AppSettings["refFileName"].ToString();

						string _tempFolder = constTempPath;

						string[] _tempSubfolder = Directory.GetDirectories(_tempFolder);
						// Takes the first subfolder of the extracted package; with none, indexing
						// throws, and the catch below logs it.
						string _tempSubfolderName = _tempSubfolder[0];
						string[] foldercontent = Directory.GetFiles(_tempSubfolderName);

						// When the refFile folder is present and the file count equals the
						// configured number, the files are copied straight into the MCEWebUpdater
						// folder and Main continues; otherwise Mover.exe does the replacement.
						if (Directory.Exists(Path.Combine(_tempSubfolderName,refFile))
							&& foldercontent.Length == Convert.ToInt32(ConfigurationManager.AppSettings["numberOfFilesForRefFolderUpdate"]))
                        {
                            _updater.MCEGoldOverwriteFiles(constTempPath, constMCEWebUpdaterPath);
                        }

                        else if (Directory.Exists(constTempPath))
                        {
							// we will need to run a file to overwrite (mover) because the updater is no longer updatable
							log.Debug("Download finished");
							ProcessStartInfo move = new ProcessStartInfo();
						move.FileName = Path.Combine(constMCEWebUpdaterPath, "Mover.exe");
						
						// Mover.exe receives "AccountManager" or "MCEGold", the same forms Main
						// accepts as its first argument.
						if (Convert.ToBoolean(constAccountManager))
						{
							move.Arguments = "AccountManager";
						}
						else
						{
							move.Arguments = "MCEGold";
						}
                        move.WindowStyle = ProcessWindowStyle.Hidden;
						// The launcher neither waits for Mover.exe nor continues: it exits right
						// after starting it.
						System.Diagnostics.Process.Start(move);
							log.Debug("Ran Mover.exe");
                            System.Environment.Exit(0);


						}
                }
                    else
                    {
                    // no update
                    log.Debug("No update has been found");
                }
            }
                catch (Exception ex)
                {
                    // Any failure during the check is logged only, and Main goes on to the
                    // maintenance or Progress step.
                    log.Error("Error in main:" + ex.Message);
                }
        }

        /// <summary>
        /// Sets uiPath to the bin path when the launcher path contains "recon" in any case, and to
        /// the launcher path otherwise. In account-manager mode it adds " -AM" to the display name;
        /// the name is never reset, so this is one-way.
        /// </summary>
        private static void SetStartupPath()
        {
            log.Debug("Running SetStartupPath");
            startupPath = constLauncherPath;
            if (startupPath.ToLower().Contains("recon"))
            {
                uiPath = constBinPath;
            }
            else
            {
                uiPath = constLauncherPath;
            }

            if (Convert.ToBoolean(constAccountManager))
            {
                appLaunchName = "MCEGold.exe -AM";
            }
        }

        private static void ErrorQuit()
        {
            // Reached only on a failed download or extraction; it still tries to start MCEGold
            // before exiting.
            MessageBox.Show("Error updating MCEGold", "MCEGold Update Error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
            LaunchMCEGold(uiPath, appLaunchName);
            System.Environment.Exit(0);
        }

        /// <summary>
        /// When the licence is required for this mode with web services, the agreement dialog is
        /// shown, and launching stops if the licence is still required afterwards. Unless "don't
        /// show again" was ticked, the agreement is marked not accepted. The launch starts
        /// constAppFileName with _appMode as its argument; _launchName appears only in the
        /// missing-file message.
        /// </summary>
        public static void LaunchMCEGold(string _path, string _launchName)
        {
            if (LicenseAgreementManager.isLicenseAgreementRequired() && LicenseAgreementManager.isLicenseRequiredForThisAppMode(_appMode) && _isWebService)
            {
                LicenseAgreementForm licenseAgreementForm = new LicenseAgreementForm();
                licenseAgreementForm.StartPosition = FormStartPosition.CenterParent;
                licenseAgreementForm.ShowDialog();
                if (LicenseAgreementManager.isLicenseAgreementRequired())
                {
                    //launching is cancelled
                    return;
                }
                if (!licenseAgreementForm.dontShowLicenseAgainCheked)
                {
                    LicenseAgreementManager.isLicenseAgreementAccepted(false);//set let the MCEGold know that license agreement should be shown therefore it will check load configuration
                }
            }

			// If the file is missing, two messages are shown, the first with the expected path,
			// and nothing is started.
			if (File.Exists(Path.Combine(_path, constAppFileName)))
            {
                Process.Start(Path.Combine(_path, constAppFileName), _appMode);
            }
            else
            {
                MessageBox.Show(Path.Combine(_path, _launchName), constMissingFileCaption, MessageBoxButtons.OK, MessageBoxIcon.Information);
                MessageBox.Show(constNotFoundMessage, constMissingFileCaption, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
    }
}
