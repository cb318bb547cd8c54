/*
 * Runs as a launcher form that decides at startup whether to update the main application before
 * starting it. The constructor reads paths and keys from app settings into static fields, resolves
 * the enterprise id and API URL, then calls CheckMCEGoldUpdate. That method either launches the
 * app right away (no network, no matching release, nothing to install) or leaves the form showing
 * a version prompt. When the user clicks Update, DownloadSegments runs on a worker task: it
 * appends checksum-verified segments to a temp file, extracts and overwrites files, then turns the
 * buttons into launch and exit. Failures go through ErrorQuit, which still starts the installed
 * app and then ends the process.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows.Forms;

using log4net;
using belmemex.util;

using Entities;

using LicenseAgreement;

using MCEGoldUpdateManager;
using MCEWebUpdater;

namespace MCELauncher
{
    public partial class Progress : Form
    {
        private static FormProgress splashForm;
        public static FormProgress objfrmShowProgress;
        public static string uiPath;
        public static string startupPath;
        public static IProgress<int> progress;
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
        /// <summary>
        /// Set by the constructor and passed unchanged to the license check and as the command-line
        /// argument when the app is started.
        /// </summary>
        private static string _appMode;
        private static string apiServerInfo = "ApiServer.xml";

        public static ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);
        public static bool errorDownloading = false;
        /// <summary>
        /// Stays -1 until CheckMCEGoldUpdate reads it; releases are matched against this value,
        /// with DownloadOnly treated as Live.
        /// </summary>
        public static int AppModeID = -1;
        /// <summary>
        /// Read in the constructor, where it is needed to choose the API URL, and read again in
        /// CheckMCEGoldUpdate.
        /// </summary>
        public static int EnterpriseID = -1;
        /// <summary>
        /// SetStartupPath replaces it with the "-AM" form when the account-manager flag is true.
        /// </summary>
        public static string appLaunchName = "MCEGold.exe";
        public static bool isWS = false;

        //instance that is not static
        public MCEWebUpdater.UpdaterClient _updater;
        /// <summary>
        /// Result of ServerCheck; 0 means no network, and otherwise its integer value is the
        /// segment size that DownloadSegments advances by.
        /// </summary>
        private MCEWebUpdater.UpdaterClient.NetworkSpeed _speed;

        /// <summary>
        /// Selected release and its package, set by CheckMCEGoldUpdate and used by DownloadSegments
        /// after the user clicks Update.
        /// </summary>
        private EnterpriseInfo _entInfo;
        private PackageInfo _packInfo;

        /// <summary>
        /// Order matters: constLauncherPath must be set before getEnterprise and SetStartupPath
        /// read it, and constApiURL before CheckMCEGoldUpdate runs its server check. Each
        /// AppSettings lookup calls ToString, so a missing key throws here.
        /// </summary>
        public Progress(string _constAccountManager, string appMode)
        {
            InitializeComponent();
            _appMode = appMode;
            // Relative setting values are resolved against the folder of the running assembly, not
            // the current working directory.
            constTempPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), ConfigurationManager.AppSettings["TempPath"].ToString());
            constLauncherPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), ConfigurationManager.AppSettings["LauncherPath"].ToString());
            constMCEGoldPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), ConfigurationManager.AppSettings["MCEGoldPath"].ToString());
            constAccountManager = _constAccountManager;
            constAppFileName = ConfigurationManager.AppSettings["AppFileName"].ToString();
            constMissingFileCaption = ConfigurationManager.AppSettings["MissingFileCaption"].ToString();
            constNotFoundMessage = ConfigurationManager.AppSettings["NotFoundMessage"].ToString();
            constBELMEMEXProductID_Updater = ConfigurationManager.AppSettings["BELMEMEXProductID_Updater"].ToString();
            constBELMEMEXProductID_MCEGold = ConfigurationManager.AppSettings["BELMEMEXProductID_MCEGold"].ToString();
            constMCEWebUpdaterPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), ConfigurationManager.AppSettings["MCEWebUpdaterPath"].ToString());
            constBinPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), ConfigurationManager.AppSettings["BinPath"].ToString());
            _updater = new MCEWebUpdater.UpdaterClient();
            EnterpriseID = _updater.getEnterprise(constLauncherPath);
            // This is null when the updater config file is absent; see
            // UpdaterConfigFile.getWebApiUrl.
            constApiURL = UpdaterConfigFile.getWebApiUrl(EnterpriseID);
            this.CenterToScreen();
            SetStartupPath();
            // Runs before the constructor returns, so the whole update check, including its
            // blocking network calls, happens during construction.
            CheckMCEGoldUpdate();
        }

        /// <summary>
        /// Reports 0 through 99 with a 100 ms sleep between steps, about 10 seconds in all; a null
        /// reporter is allowed.
        /// </summary>
        public void DoProcessing(IProgress<int> progress)
        {
            for (var i = 0; i < 100; i++)
            {
                System.Threading.Thread.Sleep(100);

                if (progress != null) progress.Report(i);
            }
        }

        // The SynchronizationContext is captured as part of the    
        // the button click, it can then be used to update the UI   
        // from within the DoProcessing background thread           
        private async void button1_Click(object sender, EventArgs e)
        {
            IProgress<int> progress = new Progress<int>(percent =>
            {
                progressBar1.Value = percent;
            });

            // prevent the UI thread from being used   
            // in the background operation             
            await Task.Run(() => DoProcessing(progress));
        }

        /// <summary>
        /// Exceptions anywhere here, including faults surfaced by the blocking .Result calls, are
        /// logged and routed to ErrorQuit.
        /// </summary>
        public void CheckMCEGoldUpdate()
        {
            try
            {
                log.Debug("Running CheckMCEGoldUpdate");
                // Creates a fresh client that replaces the one built in the constructor.
                _updater = new MCEWebUpdater.UpdaterClient();

                log.Debug("About to read .dss file");

                //Get the apps current mode
                AppModeID = _updater.getAppMode(constLauncherPath);

                //reading the updateInfo and fetching the values at constant path "Updater\MCEGoldENT.dss" the value in 'downloadOnly' is read from the key 
                ////Indicating this is scheduled to transition to AppModeSales when it's set to True.  
                AppModeID = (AppModeID == (int)EnumAppModes.DownloadOnly) ? (int)EnumAppModes.Live : AppModeID;
                EnterpriseID = _updater.getEnterprise(constLauncherPath);
                //Start speed test and get a ttl level for mbps
                _speed = _updater.ServerCheck(constApiURL);

                //NetworkSpeed.NoNetwork
                if (_speed == 0)
                {
                    log.Debug("No network detected");
                    // With no network, the installed app is started without looking for updates.
                    LaunchMCEGold(uiPath, appLaunchName);
                    this.Close();
                }
                else
                {
                    //Clean up the temp folder prior to next update
                    _updater.RemoveTempDir(constTempPath);

                        //Check if there is an update available by enterprise id 
                        List<EnterpriseInfo> ent = _updater.UpdateAvailable(EnterpriseID, constApiURL).Result;

                        //Check that there is a MCEGold app and if enable download is allowed
                        _entInfo = null;
                        // Takes the first entry for the configured product that allows download
                        // and matches the current app mode; if none matches, _entInfo stays null
                        // and the app launches without updating.
                        foreach (EnterpriseInfo innerEnt in ent)
                        {
                            if (innerEnt.ReleaseInfo.BelmeMexProductID == constBELMEMEXProductID_MCEGold && innerEnt.EnableDownload == 1 && innerEnt.ReleaseInfo.AppModeId == AppModeID)
                            {
                                _entInfo = innerEnt;
                                break;
                            }
                        }

                        //new package info
                        _packInfo = new PackageInfo();

                        //If foundapp is not null show notification
                        if (_entInfo != null)
                        {
                            log.Debug("Update located:" + _entInfo.ReleaseInfoId.ToString());
                            //Retrieve Package info data by releaseinfo id
                            _packInfo = _updater.getPackageInfo(_entInfo.ReleaseInfoId, AppModeID, constApiURL).Result;

                            //If there is no info available process the app and exit
                            if (_packInfo == null || (UpdaterClient.didMCEGoldUpdateSuccessfully() && !_updater.isMCEGoldVersionGreaterThanLocal(_packInfo.ReleaseInfo.Version, constMCEGoldPath)))
                            {
                                // Reached when no package info came back, or when the previous
                                // update is recorded as successful and the server version is not
                                // newer than the local one.
                                LaunchMCEGold(uiPath, appLaunchName);
                                this.Close();
                            }
                            else
                            {
                                //Show notification and start download if user accepts
                                if (_updater.isMCEGoldVersionGreaterThanLocal(_packInfo.ReleaseInfo.Version, constMCEGoldPath))
                                {
                                    // The server version is newer, so the download is offered;
                                    // btnLeft still carries its designer caption, Update.
                                    lblMessage.Text = "New update is available: " + _packInfo.ReleaseInfo.Version.ToString()+Environment.NewLine+ "Would you like to download now?";
                                }
                                else
                                {
                                    // The server version is not newer but the previous update is
                                    // not recorded as successful, so the same version is offered
                                    // again.
                                    lblMessage.Text = "There was an error updating MCEGold to version " + _packInfo.ReleaseInfo.Version.ToString() + ". Try to update MCEGold again.";
                                }

                                // Hidden until the user accepts; btnLeft_Click makes it visible
                                // again.
                                progressBar1.Visible = false;
                            }
                        }
                        else
                        {
                            log.Debug("No update has been found");
                            LaunchMCEGold(uiPath, appLaunchName);
                            this.Close();
                        }
                }

            }
            catch (Exception ex)
            {
                log.Error("Error in main:" + ex.Message);
                ErrorQuit();
            } 
        }

        /// <summary>
        /// This method is used to download the update package in segments, then extract and install it
        /// This process begins when the Update button is clicked
        /// </summary>
        private void DownloadSegments()
        {
            // Byte offset requested from the server; it grows by downloadSegment after each
            // verified segment.
            int startPt = 0;
            bool downloadAgain = false;
            // The network-speed enum value, converted to an int, serves as the segment size for
            // both the offset and the progress calculation.
            int downloadSegment = Convert.ToInt32(_speed);
            // Marks the update as not yet successful before the first segment; only the branch
            // that finishes overwriting files writes the success value 1.
            UpdaterClient.createStuFileAndSetMCEGoldUpdateSuccessToFalse(DateTime.UtcNow);

            do
            {
                PackageSections section = _updater.RunDownloadSegment(constApiURL, startPt, constTempPath, this._entInfo, this._packInfo, _speed, AppModeID);
                // Hash of the received bytes, compared with the server's checksum; a mismatch ends
                // the process through ErrorQuit instead of retrying the segment.
                string checkSumHex = PackageSections.generateHashSum(section.Data);
                // Plain concatenation, so the file lands inside the temp folder only when
                // constTempPath ends with a directory separator.
                string filePath = constTempPath + _packInfo.FileName;
                FileStream FileWriter = null;

                //Check to make sure that the checksum are the same
                if (checkSumHex == section.CheckSum)
                {
                    startPt += downloadSegment;

                    // Calculate download percentage done
                    double percentSegment = startPt * .0001;
                    double percentFile = _packInfo.Size * .0001;
                    double percentIndicator = percentSegment / percentFile;
                    double progressPercent = percentIndicator * 100;
                    int percent = (int)progressPercent;

                    // Insure that the progress indicator doesn't go over 100%
                    if (percent >= 100)
                    {
                        // The last segment can push startPt past Size, for example 2500 of 2000
                        // would give 125, so the value is clamped to the ProgressBar's default
                        // maximum of 100, which Value must not exceed.
                        percent = 100;
                    }

                    // DownloadSegments runs on a worker task, so every UI change is marshalled to
                    // the UI thread through Invoke.
                    progressBar1.Invoke((Action)(() => progressBar1.Value = percent));

                    //Write data to the file
                    if (!File.Exists(filePath))
                    {
                        // Created empty on the first segment; later segments are appended to it.
                        FileStream fs = File.Create(filePath);
                        fs.Close();
                    }

                    using (FileWriter = new FileStream(filePath, FileMode.Append, FileAccess.Write))
                    {
                        // Writes ActualLength bytes of the buffer, not necessarily the whole Data
                        // array.
                        FileWriter.Write(section.Data, 0, section.ActualLength);
                        FileWriter.Close();
                    }

                    //Check to see if the download is complete
                    if (!section.FinalSection)
                    {
                        // Another segment follows, so the loop requests the next offset.
                        downloadAgain = true;
                    }
                    else
                    {
                        downloadAgain = false;
                        log.Debug("finished downloading segments");

                        progressBar1.Invoke((Action)(() => lblMessage.Text = "Extracting contents"));
                        _updater.ExtractZipFile(constTempPath, this._packInfo);

                        // Extraction failure is signalled through the static errDownloading flag;
                        // ErrorQuit exits the process, so nothing after it runs.
                        if (UpdaterClient.errDownloading)
                        {
                            ErrorQuit();
                        }

                        if (Directory.Exists(constTempPath))
                        {
                            log.Debug("Download finished");
                            progressBar1.Invoke((Action)(() => lblMessage.Text = "Overwriting files"));

                            // A false result from the overwrite also ends in ErrorQuit.
                            if (_updater.MCEGoldOverwriteFiles(constTempPath, constMCEGoldPath))
                            {
                                if (UpdaterClient.errDownloading)
                                {
                                    ErrorQuit();
                                }

                                progressBar1.Invoke((Action)(() => lblMessage.Text = "MCEGold has been updated!"));
                                // Records success value 1, the counterpart of the not-successful
                                // marker written before the loop.
                                UpdaterClient.writeMCEGoldUpdatedSuccessfullyToStuFile(DateTime.UtcNow, 1);
                                setLaunchButtons();
                            }
                            else
                            {
                                ErrorQuit();
                            }
                        }
                        else
                        {
                            ErrorQuit();
                        }
                    }
                }
                else
                {
                    log.Debug("Invalid checksum");
                    ErrorQuit();
                }
            } while (downloadAgain == true);
        }

        /// <summary>
        /// Puts the form in its finished state: btnLeft now launches and btnRight exits, and both
        /// click handlers tell the stages apart by these captions.
        /// </summary>
        private void setLaunchButtons()
        {
            progressBar1.Invoke((Action)(() => btnLeft.Visible = true));
            progressBar1.Invoke((Action)(() => btnRight.Visible = true));

            progressBar1.Invoke((Action)(() => btnRight.Text = "Exit"));
            progressBar1.Invoke((Action)(() => btnLeft.Text = "Launch MCEGold"));
        }

        /// <summary>
        /// Both paths are the launcher folder. Convert.ToBoolean accepts only "True" or "False" in
        /// any case and returns false for null, so any other account-manager value throws here.
        /// </summary>
        private static void SetStartupPath()
        {
            log.Debug("Running SetStartupPath");

            startupPath = constLauncherPath;
            uiPath = constLauncherPath;

            if (Convert.ToBoolean(constAccountManager))
            {
                appLaunchName = "MCEGold.exe -AM";
            }
        }

        /// <summary>
        /// Starts the installed app before exiting with code 1, so a failed update still tries to
        /// run what is on disk; it uses only static state, which lets the worker task call it.
        /// </summary>
        private static void ErrorQuit()
        {
            MessageBox.Show("Error updating MCEGold", "MCEGold Update Error", MessageBoxButtons.OK, MessageBoxIcon.Error);

            LaunchMCEGold(uiPath, appLaunchName);
            Environment.Exit(1);
        }

        /// <summary>
        /// When a license is required for this mode, the agreement dialog is shown modally; if the
        /// agreement is still required afterward, nothing is started.
        /// </summary>
        public static void LaunchMCEGold(string _path, string _launchName)
        {
            //Look to see if license agreement is accepted
            if (LicenseAgreementManager.isLicenseAgreementRequired() && LicenseAgreementManager.isLicenseRequiredForThisAppMode(_appMode))
            {
                LicenseAgreementForm licenseAgrForm = new LicenseAgreementForm();
                licenseAgrForm.StartPosition = FormStartPosition.CenterParent;
                licenseAgrForm.TopMost = true;
                licenseAgrForm.ShowDialog();

                if (LicenseAgreementManager.isLicenseAgreementRequired())
                {
                    // User hasn not accepted license agreement
                    return;
                }

                // Unless the user ticked the don't-show-again box, false is passed to
                // isLicenseAgreementAccepted after the dialog closes.
                if(!licenseAgrForm.dontShowLicenseAgainCheked) {
                    LicenseAgreementManager.isLicenseAgreementAccepted(false);
                }
            }

            // The started file is constAppFileName in the given folder, with _appMode as its
            // argument; _launchName appears only in the missing-file message.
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

        /// <summary>
        /// Acts on the current caption: Cancel, shown before and during the download, and Exit,
        /// shown after setLaunchButtons, both end the process with code 0.
        /// </summary>
        private void btnRight_Click(object sender, EventArgs e)
        {
            if (btnRight.Text == "Cancel")
            {
                log.Debug("User has denied update");
                Environment.Exit(0);
            }
            else
            {
                if (btnRight.Text == "Exit")
                {
                    log.Debug("User has finished update and wishes to exit program");
                    Environment.Exit(0);
                }
            }
        }

        /// <summary>
        /// The same button reads Update at first and Launch MCEGold after setLaunchButtons.
        /// </summary>
        private void btnLeft_Click(object sender, EventArgs e)
        {
            try
            {
                if (btnLeft.Text == "Launch MCEGold")
                {
                    LaunchMCEGold(uiPath, appLaunchName);
                    this.Close();
                }
                else
                {
                    progressBar1.Visible = true;
                    log.Debug("User has allowed update");
                    lblMessage.Text = "Downloading MCEGold Package";
                    btnLeft.Visible = false;

                    // Runs the download off the UI thread; the continuation fires only when
                    // DownloadSegments throws, logging the base exception and calling ErrorQuit.
                    // The surrounding try/catch sees only errors raised while starting the task.
                    Task.Factory.StartNew(() => DownloadSegments()).ContinueWith(t =>
                    {
                        log.Error("Error downloading:" + t.Exception.GetBaseException().Message);
                        ErrorQuit();
                    }, TaskContinuationOptions.OnlyOnFaulted);
                }
            }
            catch (Exception ex)
            {
                log.Error("Error in left button:" + ex.Message);
                ErrorQuit();
            }
        }

        /// <summary>
        /// Any close of the form, including the Close in btnLeft_Click after launching, ends the
        /// whole process with code 0.
        /// </summary>
        private void Progress_FormClosing(object sender, FormClosingEventArgs e)
        {
            Environment.Exit(0);
        }
    }
}
