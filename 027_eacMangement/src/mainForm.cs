/*
 * Runs a WinForms console that starts and connects to a local SignalR host, controls the "EAC
 * Service" Windows service, logs traffic in a coloured text box and shows an EAC node with its EAM
 * children in a tree. The constructor order matters: executable paths come first, then config.xml,
 * then the DBC file, which may replace the default SignalR URL before the first connection.
 * Incoming messages enter through signalRCallback and are dispatched by receivedMessages to the
 * log or to one of the two tree builders. Outgoing commands go through _chatProgram. Most methods
 * share _eacDBC, _configDS, _chatProgram, _signalRValid and _formInitialized.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using System.Security;
using System.ServiceProcess;
using System.Configuration.Install;
using System.Data;
using System.Data.SqlClient;
using System.IO.Ports;
using System.Diagnostics;

namespace eacMangement
{
    public partial class mainForm : Form
    {
        public mainForm()
        {
            InitializeComponent();

            // Must run first, because loadConfigDataSet and setDBCConnPath both derive their
            // search folders from _EACEXEFilePath and _signalREXEFilePath.
            setOtherEXEFileLocations();

            // The config must be loaded before setDBCConnPath, which reads its dbc_output_paths
            // rows.
            loadConfigDataSet();

            // This may overwrite _signalRURL from the DBC, so it has to come before
            // initSignalRConnection.
            setDBCConnPath();

            // The status lines this writes are discarded, because _formInitialized is still false
            // and sendToScreen ignores text until then.
            initSignalRConnection();

            setWinServController();

            buildClientListCBWithInterfaces();

            // The image list is installed before the tree is built, so the ImageKey names that
            // buildTreeview assigns have images to refer to.
            setTreeViewImageList();
            // This reads the local SQL database through _eacDBC. Any failure, including a null
            // _eacDBC when no DBC file was found, is caught inside and leaves the tree empty.
            buildTreeview();

            // From here on sendToScreen writes to mainRTB.
            this._formInitialized = true;

            // This launches the SignalR host only if it is not already running, then drops the
            // connection made at startup and connects again.
            startAndConnectToSignalR();
        }

        /// <summary>
        /// Derives EAC.exe and SignalRSelfHost.exe paths from where this program runs. If a folder
        /// named "bin" (any case) appears in the start path, three levels are climbed. For example,
        /// X\eacMangement\eacMangement\bin\Debug gives X\eacMangement\EAC\EAC\bin\EAC.exe.
        /// Otherwise the exes sit in sibling folders: X\Mgmt gives X\EAC\EAC.exe and
        /// X\SignalRSelfHost\SignalRSelfHost.exe.
        /// </summary>
        private void setOtherEXEFileLocations()
        {
            // The path is split into whole folder names, so only a folder named exactly "bin" in
            // any case matches; a folder such as "binaries" does not.
            if (Application.StartupPath.ToLower().Split(Path.DirectorySeparatorChar).Contains("bin"))
            {
                _EACEXEFilePath = Directory.GetParent(Directory.GetParent(Directory.GetParent(Application.StartupPath).ToString()).ToString()).ToString();
                _EACEXEFilePath = Path.Combine(_EACEXEFilePath, "EAC", "EAC", "bin");

                _signalREXEFilePath = Directory.GetParent(Directory.GetParent(Directory.GetParent(Application.StartupPath).ToString()).ToString()).ToString();
                _signalREXEFilePath = Path.Combine(_signalREXEFilePath, "SignalRSelfHost", "SignalRSelfHost", "bin");
            }
            else
            {
                _EACEXEFilePath = Directory.GetParent(Application.StartupPath).ToString();
                _EACEXEFilePath = Path.Combine(_EACEXEFilePath, "EAC");

                _signalREXEFilePath = Directory.GetParent(Application.StartupPath).ToString();
                _signalREXEFilePath = Path.Combine(_signalREXEFilePath, "SignalRSelfHost");
            }

            // Both branches produce only a folder, so the file names are appended here for either
            // layout.
            _EACEXEFilePath = Path.Combine(_EACEXEFilePath, "EAC.exe");
            _signalREXEFilePath = Path.Combine(_signalREXEFilePath, "SignalRSelfHost.exe");
        }

        /// <summary>
        /// The first row of dbc_output_paths whose file exists is used, so row order in config.xml
        /// decides which DBC wins. If no usable row exists, a recursive search runs instead. If
        /// that search also fails, _eacDBC stays null and _signalRURL keeps its default.
        /// </summary>
        public void setDBCConnPath()
        {
            bool valid_found = false;
            //try to retrieve the value for _dbcPath from _configDS
            if (_configDS.Tables.Contains("dbc_output_paths"))
            {
                // The loop visits every row, but the valid_found check keeps the first match, so
                // later rows cannot override an earlier one.
                foreach (DataRow row in _configDS.Tables["dbc_output_paths"].Rows)
                {
                    // Rows with an empty path or a file that does not exist are skipped, not
                    // treated as errors.
                    if (!valid_found && row["path"].ToString().Length > 0 && File.Exists(row["path"].ToString()))
                    {
                        _dbcPath = row["path"].ToString();
                        valid_found = true;
                    }
                }
            }

            if (valid_found)
            {
                // If the DBC has a signalR section, its ADDRESS replaces the default URL that
                // initSignalRConnection will use.
                _eacDBC = new eacDefinitions.dbcClass(_dbcPath);
                if (_eacDBC.signalR != null)
                {
                    _signalRURL = _eacDBC.signalR.ADDRESS;
                }
            }
            else
            {
                //Try to find the DBC file relative to the EAC install location, start by looking one directory up
                bool file_found = false;
                // For _EACEXEFilePath X\EAC\EAC.exe the search root is X\EAC, and findFile
                // descends through every subfolder below it.
                string directory_path = Directory.GetParent(_EACEXEFilePath).ToString();
                findFile(_dbcFileName, directory_path, ref file_found, ref _dbcPath);
                if (file_found)
                {                   
                    _eacDBC = new eacDefinitions.dbcClass(_dbcPath);
                    if (_eacDBC.signalR != null)
                    {
                        _signalRURL = _eacDBC.signalR.ADDRESS;
                    }
                }
            }
            
        }

        public void loadConfigDataSet()
        {
            // Without a config.xml, an in-memory set is built with one table, dbc_output_paths,
            // holding a single "path" column and no rows, which triggers the repair below.
            if (!File.Exists(_configFilepath))
            {
                _configDS = new System.Data.DataSet("interface");
                System.Data.DataTable dt;
                
                dt = new System.Data.DataTable("dbc_output_paths");
                dt.Columns.Add("path");
                _configDS.Tables.Add(dt);
            }
            else
            {
                _configDS = new System.Data.DataSet();
                // ReadXml infers the schema from the file, so if the file has no dbc_output_paths
                // element the table is missing and no repair runs.
                _configDS.ReadXml(_configFilepath);
            }
            bool fix_needed = false;
            if (_configDS.Tables.Contains("dbc_output_paths"))
            {
                // Repair is needed when the table has no rows, or when the first column of the
                // first row is empty; later rows are not inspected.
                if (_configDS.Tables["dbc_output_paths"].Rows.Count <=0)
                {
                    fix_needed = true;
                }
                else
                {
                    if (_configDS.Tables["dbc_output_paths"].Rows[0][0].ToString().Length == 0)
                    {
                        fix_needed = true;
                    }

                }
            }
            if (fix_needed)
            {
                // All existing rows are discarded and up to two candidate paths are added. The
                // order matters, because setDBCConnPath uses the first row whose file exists.
                _configDS.Tables["dbc_output_paths"].Rows.Clear();
                //Try to find the DBC file relative to the EAC install location, start by looking in File
                DataRow dr = _configDS.Tables["dbc_output_paths"].NewRow();
                // For X\EAC\EAC.exe this gives X\EAC\Files, so the candidate path is
                // X\EAC\Files\config.dbc.
                string directory = Path.Combine(Directory.GetParent(_EACEXEFilePath).ToString(), "Files");
                // Only the folder's existence is checked here; whether config.dbc exists is
                // checked later in setDBCConnPath.
                if (Directory.Exists(directory))
                {
                    dr["path"] = Path.Combine(directory, _dbcFileName);
                    _configDS.Tables["dbc_output_paths"].Rows.Add(dr);
                }


                //Try to find the DBC file relative to the singalR install location, start by looking in singalR path
                dr = _configDS.Tables["dbc_output_paths"].NewRow();
                // For X\SignalRSelfHost\SignalRSelfHost.exe this gives X\SignalRSelfHost, so the
                // candidate path is X\SignalRSelfHost\config.dbc.
                directory = Directory.GetParent(_signalREXEFilePath).ToString();
                if (Directory.Exists(directory))
                {
                    dr["path"] = Path.Combine(directory, _dbcFileName);
                    _configDS.Tables["dbc_output_paths"].Rows.Add(dr);
                }
                // The file is written even when neither folder existed and the table is empty, so
                // the repair runs again on every start until a row sticks.
                _configDS.WriteXml(_configFilepath);
            }
            
        }

        /// <summary>
        /// Search in all root and subdirs from a starting path for a file name
        /// </summary>
        /// <param name="file_name"></param>
        /// <param name="directory_path"></param>
        /// <param name="file_found"></param>
        /// <param name="file_path"></param>
        private void findFile(string file_name, string directory_path, ref bool file_found, ref string file_path)
        {
            // The file_found flag is shared through ref across the whole recursion. Once any call
            // sets it, every call still pending returns without doing anything.
            string current_path = Path.Combine(directory_path, file_name);
            if (!file_found)
            {
                if (File.Exists(current_path))
                {
                    file_path = current_path;
                    file_found = true;
                }
                else
                {
                    //Check all subdirectories
                    string[] directories = Directory.GetDirectories(directory_path);
                    string new_dir_path = "";
                    foreach (string directory in directories)
                    {
                        // Directory.GetDirectories already returns full paths, and Path.Combine
                        // returns its second argument unchanged when that argument is rooted, so
                        // new_dir_path is just the subfolder path.
                        new_dir_path = Path.Combine(directory_path, directory);
                        // The search is depth-first in the order GetDirectories returns, so the
                        // first match found wins even if a shallower copy exists in a later
                        // sibling.
                        findFile(file_name, new_dir_path,ref file_found, ref file_path);
                        if (file_found)
                        {
                            break;
                        }
                    }
                }

            }
        }

        public void setWinServController()
        {
            _eacWinServ = new winServiceClass(_eacWinServName);
        }

        public void editToClientCB(eacDefinitions.bodInterface newObj)
        {

        }

        public void signalRCallback(string message)
        {
            // Handed to signalRChatClient as its message callback. It parses the message, then
            // passes the raw text on to receivedMessages, which parses it a second time.
            eacDefinitions.bodInterface newObj = new eacDefinitions.bodInterface(message);
            string sender_id = newObj.getSenderID();
            string interface_name = newObj.getInterfaceName;

            receivedMessages(message);
        }

        public void receivedMessages(string value)
        {

            eacDefinitions.bodInterface newObj = new eacDefinitions.bodInterface(value);
            string messageSent = "";
            string nounStr = newObj.getNounVal();
            object nounObj = newObj.getNounValAsType();
            bool valid_send = false;

            // A message whose eam_action_type is "9" rebuilds the tree from SQL whatever its
            // interface name is, and nothing is logged for it.
            string eam_action_type = newObj.getPropertyValue("eam_action_type", false);
            if (eam_action_type == "9")
            {
                buildTreeview();
            }
            else
            {
                // Names are compared after lowercasing, so "getEACStatus" and "geteacstatus" take
                // the same branch.
                switch (newObj.getInterfaceName.ToLower())
                {
                    // These two interfaces are accepted and ignored.
                    case "syncconnectedeamlist":
                    case "syncopscenter":
                        break;
                    case "syncretrieveddata":
                        
                        string task_id = newObj.getTaskID();
                        // A task id of abc is logged as "task [abc] upsynced".
                        messageSent = "task [" + task_id + "] upsynced";
                        valid_send = true;
                        break;
                    case "status":
                    case "syncstatus":
                        // Only the message_text property is shown, not the whole noun.
                        messageSent = newObj.getPropertyValue("message_text",false);
                        valid_send = true;
                        break;
                    case "geteacstatus":
                        messageSent = nounStr;
                        valid_send = true;
                        break;
                    case "geteamstate":
                        messageSent = nounStr;
                        valid_send = true;
                        break;
                    case "geteacstructure":
                        // The noun carries the structure as JSON. The tree is replaced from it and
                        // nothing is logged.
                        buildTreeview(nounStr);
                        break;
                    case "client":
                        editToClientCB(newObj);
                        break;
                    default:
                        // Any interface not listed has its noun text logged as it is.
                        messageSent = nounStr;
                        valid_send = true;
                        break;
                }
                if (valid_send)
                {
                    // Text received from outside is drawn in _colorExternalTB, which sets it apart
                    // from local status lines.
                    sendToScreenFromExternal(messageSent);
                }
            }

        }

        private void buildClientListCBWithInterfaces()
        {
            // The list is cleared first, so calling this again does not add duplicates. Choosing
            // an entry copies its text into sendTB, and sendBtn then sends that text as the
            // interface name.
            clientListCB.Items.Clear();
            clientListCB.Items.Add("getEACStatus");
            clientListCB.Items.Add("processStartupSequence");
            clientListCB.Items.Add("processShutdownSequence");
            clientListCB.Items.Add("processSetIdleState");
            clientListCB.Items.Add("syncReferences");
            clientListCB.Items.Add("syncTaskOnly");
            clientListCB.Items.Add("syncTasks");
            clientListCB.Items.Add("stopEAMs");
            clientListCB.Items.Add("startEAMs");
            clientListCB.Items.Add("getEACStructure");
            clientListCB.Items.Add("getTaskState");
            clientListCB.Items.Add("getEAMState");
        }

        private void buildTreeview(string nounStr)
        {
            eacDefinitions.eacStructureJson temp;
            // The EAC label is built as "ident : site [uuid]"; for example, ident A1, site S2 and
            // uuid u7 give "A1 : S2 [u7]".
            temp = JsonConvert.DeserializeObject<eacDefinitions.eacStructureJson>(nounStr);

            TreeNode eacRoot = new TreeNode(temp.eac.user_tag_ident + " : " + temp.eac.site_code + " [" + temp.eac.eac_UUID + "]");
            TreeNode eamNode;
            // Each eam_list entry is read dynamically. Its eam_UUID goes into Tag, which the click
            // handler and buildSCMNodes later read as a string.
            foreach(dynamic actual_eam_struct in temp.eam_list)
            {
                eamNode = new TreeNode(actual_eam_struct.user_tag_ident);
                eamNode.Tag = actual_eam_struct.eam_UUID;
                eacRoot.Nodes.Add(eamNode);
            }
            // The nodes are built before the thread check. Off the UI thread the whole method runs
            // again through Invoke with the same string, so the JSON is parsed twice.
            if (this.InvokeRequired)
            {
                this.Invoke(new Action<string>(buildTreeview),
                    new object[] { nounStr });
                return;
            }
            // The existing tree is replaced entirely, not merged.
            this.mainTV.Nodes.Clear();
            this.mainTV.Nodes.Add(eacRoot);
            this.mainTV.ExpandAll();
        }

        private void buildTreeview()
        {
            string connection_string;
            System.Data.DataSet eam_ds = new DataSet();
            System.Data.DataSet conn_ds = new DataSet();
            System.Data.DataSet site_ds = new DataSet();

            // The call is moved to the UI thread before any query runs, so the SQL work below also
            // runs on the UI thread.
            if (this.InvokeRequired)
            {
                this.Invoke(new Action(buildTreeview));
                return;
            }

            // Any failure lands in the empty catch and leaves the previous tree on screen. This
            // includes a null _eacDBC, a failed query whose null DataSet is then indexed, and a
            // status value that cannot be parsed.
            try
            {
                connection_string = _eacDBC.LocalConnection.GetSqlAuthenticationConnectionString();

                // eam is sorted by name, but nodes are added in eam_on_eac row order, which
                // decides the order on screen.
                eam_ds = runSQLQuery("select * from eam order by user_tag_ident asc", connection_string);
                conn_ds = runSQLQuery("select * from eam_on_eac", connection_string);
                // Only the first site row is used for the label.
                site_ds = runSQLQuery("select site.* from eac_on_site left join site on eac_on_site.site_code = site.site_code", connection_string);

                string eac_name_str = _eacDBC.eacInfo.ALIAS;
                System.Data.DataSet asset_ds = new DataSet();
                asset_ds = runSQLQuery("select asset.user_tag_ident, eam_on_segment.eam_UUID from eam_on_segment left join asset_on_segment on eam_on_segment.segment_id=asset_on_segment.segment_id left join asset on asset_on_segment.asset_UUID= asset.UUID", connection_string);
                // For ALIAS Main and site ident North the label is "Main - [North]"; with no site
                // row it is "Main - [No site linked]".
                if (site_ds.Tables[0].Rows.Count > 0)
                    eac_name_str += " - [" + site_ds.Tables[0].Rows[0]["user_tag_ident"].ToString() + "]";
                else
                    eac_name_str += " - [No site linked]";

                TreeNode eacNode = new TreeNode(eac_name_str);
                eacNode.Tag = _eacDBC.eacInfo.UUID;
                eacNode.ImageKey = "eac_icon";
                eacNode.SelectedImageKey = "eac_icon";

                // A node is added for an eam_on_eac row only if the eam table has a matching UUID;
                // rows without a match are skipped.
                foreach (System.Data.DataRow row in conn_ds.Tables[0].Rows)
                {
                    // The filter is a DataTable.Select expression built from the UUID text, not a
                    // SQL query.
                    DataRow[] eam_rows = eam_ds.Tables[0].Select("UUID='" + row["eam_uuid"].ToString() + "'");
                    if (eam_rows.Length > 0)
                    {
                        string eam_name_str = eam_rows[0]["user_tag_ident"].ToString();
                        if (asset_ds.Tables.Count > 0)
                        {
                            // Only the first linked asset is shown; for example, EAM "E1" linked
                            // to asset "P3" shows as "E1 [P3]".
                            DataRow[] asset_rows = asset_ds.Tables[0].Select("eam_uuid='" + row["eam_uuid"].ToString() + "'");
                            if (asset_rows.Length > 0)
                            {
                                eam_name_str += " [" + asset_rows[0]["user_tag_ident"].ToString() + "]";
                            }
                        }
                        TreeNode eamNode = new TreeNode(eam_name_str);
                        eamNode.Tag = row["eam_uuid"].ToString();

                        string eam_status_str = "0";
                        if (eam_ds.Tables[0].Columns.Contains("eam_status"))
                        {
                            // The numeric status becomes an enum name, for example 2 becomes
                            // "scm_mismatch", which matches the image key added in
                            // setTreeViewImageList. Enum.GetName gives null for values other than
                            // 0, 1 and 2.
                            eam_status_str = Enum.GetName(typeof(eam_status), Int32.Parse(eam_rows[0]["eam_status"].ToString()));
                        }
                        eamNode.ImageKey = eam_status_str;
                        eamNode.SelectedImageKey = eam_status_str;

                        eacNode.Nodes.Add(eamNode);
                    }
                }

                if (this.InvokeRequired)
                {
                    this.Invoke(new Action<string>(buildTreeview));
                    return;
                }

                // The new EAC node replaces the entire tree, so any SCM children loaded earlier
                // are dropped.
                this.mainTV.Nodes.Clear();
                this.mainTV.Nodes.Add(eacNode);
                this.mainTV.ExpandAll();


            }
            catch (Exception ex)
            {
            }

        }

        private void buildSCMNodes(TreeNode eamNode)
        {
            System.Data.DataSet scm_ds = new DataSet();
            // Tag holds the EAM UUID set by either tree builder.
            string eam_uuid = (string)eamNode.Tag;
            string connection_string = _eacDBC.LocalConnection.GetSqlAuthenticationConnectionString();
            // The UUID is passed as a SQL parameter, and a null Tag is sent as DBNull.
            scm_ds = runSQLQuery("select * from scm_on_eam where eam_uuid=@eam_uuid", connection_string, new SqlParameter("@eam_uuid", (object)eam_uuid ?? DBNull.Value));
            // A null result means the query failed. The message contains "ERROR", so sendToScreen
            // draws it in orange.
            if (scm_ds == null)
            {
                sendToScreenFromLocal("Loading SCMs ERROR");
                return;
            }
            bool is_new;
            // New SCM nodes are matched by serial number against existing child text, so repeated
            // clicks add only new ones and never remove any. With children A and B and rows A, B
            // and C, only C is added.
            foreach(System.Data.DataRow row in scm_ds.Tables[0].Rows)
            {
                is_new = true;
                if (eamNode.Nodes.Count>0)
                {
                    foreach(TreeNode existing_scm in eamNode.Nodes)
                    {
                        if (existing_scm.Text == row["scm_serial_number"].ToString())
                        {
                            is_new = false;
                            break;
                        }
                    }
                }
                if (is_new)
                {
                    TreeNode scmNode = new TreeNode(row["scm_serial_number"].ToString());
                    eamNode.Nodes.Add(scmNode);
                }
            }
            if (this.InvokeRequired)
            {
                this.Invoke(new Action<string>(buildTreeview),
                    new object[] { eamNode });
                return;
            }
            // The clicked EAM node is expanded so the SCM children just loaded are visible.
            eamNode.ExpandAll();
        }

        private void setTreeViewImageList()
        {
            this.mainTV.ImageList = new ImageList();
            this.mainTV.ImageList.ImageSize = new Size(16, 16);
            // The three status images are keyed by the eam_status enum names, which are the same
            // strings buildTreeview assigns to ImageKey.
            this.mainTV.ImageList.Images.Add(eam_status.normal.ToString(), getImageForEAMStatus(eam_status.normal));
            this.mainTV.ImageList.Images.Add(eam_status.missing_on_local_system.ToString(), getImageForEAMStatus(eam_status.missing_on_local_system));
            this.mainTV.ImageList.Images.Add(eam_status.scm_mismatch.ToString(), getImageForEAMStatus(eam_status.scm_mismatch));


            this.mainTV.ImageList.Images.Add("site_icon",getImageFromPath("base_site.ico"));
            // The EAC root node in buildTreeview uses the "eac_icon" key.
            this.mainTV.ImageList.Images.Add("eac_icon", getImageFromPath("pdmaeye.ico"));
        }

        private string fullPathLocation(string file_name)
        {
            // With StartupPath C:\App and file x.ico this gives C:\App\Req\icons\x.ico.
            string req_location = Path.Combine(Path.Combine(Application.StartupPath, "Req"), "icons");
            return Path.Combine(req_location, file_name);
        }

        private Image getImageFromPath(string file_name)
        {
            try
            {
                // Image.FromFile keeps the file open for as long as the Image is alive. A missing
                // or unreadable file gives null.
                Image image = Image.FromFile(fullPathLocation(file_name));
                return image;
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        private Image getImageForEAMStatus(eam_status status)
        {
            try
            {
                Image new_image;
                // Each status maps to its own icon file. Any other value cast to eam_status gets
                // the default icon.
                switch (status)
                {
                    case eam_status.normal:
                        new_image = Image.FromFile(fullPathLocation("condition_normal.ico"));
                        break;
                    case eam_status.missing_on_local_system:
                        new_image = Image.FromFile(fullPathLocation("condition_unassigned.ico"));
                        break;
                    case eam_status.scm_mismatch:
                        new_image = Image.FromFile(fullPathLocation("condition_observe.ico"));
                        break;
                    default:
                        new_image = Image.FromFile(fullPathLocation("pdmaeye.ico"));
                        break;
                }
                return new_image;
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        /// Returns null on any failure, including a failed open. Most callers index Tables[0]
        /// directly, so a failure surfaces as an exception in the caller.
        /// </summary>
        private System.Data.DataSet runSQLQuery(string query_string, string connection_string, params SqlParameter[] parameters)
        {
            System.Data.DataSet new_ds = new DataSet();
            try
            {
                // Both objects are disposed when the block ends, whether it succeeds or throws.
                using (SqlConnection new_con = new SqlConnection(connection_string))
                using (SqlDataAdapter da = new SqlDataAdapter(query_string, new_con))
                {
                    // Opening explicitly means connection failures are also caught below and
                    // turned into a null result.
                    new_con.Open();
                    // With no parameters passed, the params array is empty and AddRange adds
                    // nothing.
                    da.SelectCommand.Parameters.AddRange(parameters);
                    // Fill puts the results into a table that becomes Tables[0], which is what
                    // callers index.
                    da.Fill(new_ds);
                }

            }
            catch (Exception ex)
            {
                new_ds = null;
            }
            return new_ds;
        }

        private void getEAMStatusToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                eacDefinitions.bodInterface newObj;
                // EAMContextMenu.Tag is the UUID of the right-clicked EAM node; Tag u1 gives
                // "EamState":{"eam_uuid":"u1"}.
                string nounStr = "\"EamState\":{\"eam_uuid\":\"" + EAMContextMenu.Tag + "\"}";
                newObj = new eacDefinitions.bodInterface("getEamState", "9.0", "1.0", "1337", "", "", "", "", "", nounStr, false);
                // Unlike the send box, this goes through sendToAllClient. Any exception is
                // swallowed by the empty catch.
                sendToAllClient("getEamState", nounStr);

            }
            catch (Exception ex)
            {
            }

        }

        private void eamTreeNode_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {

            // The node is looked up from the click coordinates.
            TreeNode selectedNode = mainTV.GetNodeAt(e.X, e.Y);
            //ContextMenu
            if (e.Button == MouseButtons.Right)
            {
                // Level 1 is an EAM node directly under the EAC root. The root (level 0) and SCM
                // children (level 2) get no menu.
                if (selectedNode.Level == 1)
                {
                    // Storing the UUID on the menu tells getEAMStatusToolStripMenuItem_Click which
                    // EAM was chosen.
                    this.EAMContextMenu.Tag = selectedNode.Tag;
                    this.EAMContextMenu.Show(Cursor.Position);
                }


            }
            if (e.Button == MouseButtons.Left)
            {
                if (selectedNode.Level == 1)
                {
                    // A left click loads or refreshes the SCM children of the clicked EAM node.
                    buildSCMNodes(selectedNode);
                }
            }
        }

        private void sendBtn_Click(object sender, EventArgs e)
        {
            // An empty send box sends nothing.
            if (this.sendTB.Text.Length > 0)
            {
                string nounStr = "";
                string default_reciever_uuid = "eda6e1dd-e768-4562-ae4c-5d42fa4111b4";

                // Three interface names get a full prebuilt body. Any other text, including every
                // name in clientListCB, is sent with an empty noun.
                switch(sendTB.Text)
                {
                    case "getMeventNumData":
                        nounStr = "{\"getMeventNumData\": {\"releaseID\": \"9.0\",\"versionID\": \"1.0\",\"applicationArea\": {\"sender\": {\"logicalID\": \"728684258\",\"taskID\": \"\"},\"receiver\": {\"logicalID\": \"" + default_reciever_uuid + "\"},\"creationDateTime\": \"\",\"bODID\": \"\"},\"dataArea\": {\"get\": { },\"meventNumData\": {\"task_uuid\" : \"3b3b3aff-1854-4819-acb4-3587128591a7\", \"asset_uuid\" : \"ce8a3b64-bf70-49a5-923b-0f853c025698\", \"section_id\" : \"1\", \"test_type_id\" : \"13\", \"min_gmt_event\" : \"2020-10-19T21:26:39.000000000\", \"max_gmt_event\" : \"2020-10-21T21:26:39.000000000\", \"belmemex_mloc_type_id\" : \"2,19,82,59\", \"message\" : \"getMeventNumData\" }}}}";
                        break;
                    case "processInstallEAMImage":
                        string eam_serial_number = "";
                        string version = "";
                        string image_path = "";
                        nounStr = "{\"processInstallEAMImage\": {\"releaseID\": \"9.0\",\"versionID\": \"1.0\",\"applicationArea\": {\"sender\": {\"logicalID\": \"728684258\",\"taskID\": \"\"},\"receiver\": {\"logicalID\": \"" + default_reciever_uuid + "\"},\"creationDateTime\": \"\",\"bODID\": \"\"},\"dataArea\": {\"get\": { },\"installEAMImage\": {\"eam_serial_number\" : \"" + eam_serial_number + "\", \"version\" : \"" + version + "\", \"image_path\" : \"" + image_path + "\", \"message\" : \"processInstallEAMImage\" }}}}";
                        break;
                    case "updateAssetConfiguration":
                        nounStr = "{\"updateAssetConfiguration\": {\"releaseID\": \"9.0\",\"versionID\": \"1.0\",\"applicationArea\": {\"sender\": {\"logicalID\": \"728684258\",\"taskID\": \"\"},\"receiver\": {\"logicalID\": \"" + default_reciever_uuid + "\"},\"creationDateTime\": \"\",\"bODID\": \"\"},\"dataArea\": {\"update\": { },\"assetConfiguration\": { \"asset_uuid\" : \"F72F32C2-0D64-49FD-9BC7-8EA3783EA415\", \"message\" : \"updateAssetConfiguration\" }}}}";
                        break;
                    default:
                        nounStr = "";
                        break;
                    }
                // The text typed in sendTB is itself the interface name.
                SendToOtherClients(sendTB.Text, nounStr);

            }

        }

        private void sendToAllClient(string interface_name, string message)
        {
            // These wrappers all forward to the same _chatProgram instance, which
            // initSignalRConnection replaces on every reconnect.
            _chatProgram.sendToAllClient(interface_name,message);
        }

        private void SendStatus(string message)
        {
            // The text is wrapped as a bare property fragment; "ok" becomes "message" : "ok".
            SendToOtherClients("syncStatus", "\"message\" : \"" + message + "\"");
        }

        private void SendToOtherClients(string interface_name,string message)
        {
            _chatProgram.SendToOtherClients(interface_name,message);
        }

        public void SendToSpecificClient(string client_id, string interface_name,string message)
        {
            _chatProgram.SendToSpecificClient(client_id, interface_name, message);
        }

        private void connectionsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            connectionsForm new_form = new connectionsForm();
            int form_column_width = 0;
            // Passes 1 when the EAC service is not running and 0 when it is.
            if (!_eacWinServ.isServiceStarted())
            {
                form_column_width = 1;
            }
            // _eacDBC and _configDS are passed by ref, so the dialog can replace them.
            new_form.formInitialize(form_column_width,_dbcPath, ref _eacDBC, ref _configDS);
            new_form.ShowDialog();
            // The config is saved after the dialog closes, whatever the user did in it.
            _configDS.WriteXml(_configFilepath);
        }

        private void signalRToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            enableDisableSignalRMenus();

        }

        private void signalRToolStripMenuItem1_MouseHover(object sender, EventArgs e)
        {
            enableDisableSignalRMenus();
        }

        private void enableDisableSignalRMenus()
        {
            // The menus follow whether a process with that name exists, not whether _chatProgram
            // is connected.
            if (isProcessRunning(_signalRProcName))
            {
                this.signalRReconnectToolMenu.Enabled = true;
                this.signalRStartToolStripMenu.Enabled = false;
                this.signalRStopToolStripMenu.Enabled = true;
            }
            else
            {
                this.signalRReconnectToolMenu.Enabled = false;
                this.signalRStartToolStripMenu.Enabled = true;
                this.signalRStopToolStripMenu.Enabled = false;
            }

        }

        private void eACToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            enableDisableEACMenus();
        }

        private void eACToolStripMenuItem1_MouseHover(object sender, EventArgs e)
        {
            enableDisableEACMenus();

        }

        private void enableDisableEACMenus()
        {
            // Status commands are only offered while the Windows service is running.
            if (this._eacWinServ.isServiceStarted())
            {
                setStatusToolStripMenuItem.Enabled = true;
            }
            else
            {
                setStatusToolStripMenuItem.Enabled = false;
            }

            string present_path = "";
            // Register is offered only when no service with that name is registered yet.
            if (winServiceClass.isServiceRegistered(_eacWinServName, ref present_path))
            {
                registerEACServiceToolStripMenuItem.Enabled = false;
            }
            else
            {
                registerEACServiceToolStripMenuItem.Enabled = true;
            }
        }

        private void winServEACStartTool_MouseHover(object sender, EventArgs e)
        {
            // Start is offered only while the service is stopped; Stop and Restart only while it
            // runs.
            if (this._eacWinServ.isServiceStarted())
            {
                EACWinServStart.Enabled = false;
                EACWinServStop.Enabled = true;
                EACWinServRestart.Enabled = true;
            }
            else
            {
                EACWinServStart.Enabled = true;
                EACWinServStop.Enabled = false;
                EACWinServRestart.Enabled = false;
            }
        }

        private void registerEACServiceToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string present_path = "";
            // Nothing happens if the service is already registered.
            if (!winServiceClass.isServiceRegistered(_eacWinServName,ref present_path))
            {
                string message = "";
                string[] commands = { "" };
                sendToScreenFromLocal("Registering EAC");
                if (winServiceClass.registerWinService(_EACEXEFilePath, commands, ref message))
                {
                    // Registration is checked again before the start mode is set to automatic, and
                    // a failed check is logged along with the installer message.
                    if (winServiceClass.isServiceRegistered(_eacWinServName,ref present_path))
                    {
                        sendToScreenFromLocal("Setting EAC Startup to Automatic");
                        winServiceClass.setWinServiceStartMode(_eacWinServName, startupType.automatic);
                    }
                    else
                    {
                        sendToScreenFromLocal("Registering EAC FAILED - " + message);
                    }

                }
                else
                {
                    sendToScreenFromLocal("Registering EAC ERROR - " + message);
                }
            }
        }

        private void EACIdleToolStripMenu_Click(object sender, EventArgs e)
        {
            // The three set-status items send fixed bodies; only the interface name differs
            // between them.
            SendToOtherClients("processSetIdleState", "\"message\" : \"something\"");
        }

        private void EACShutdownToolStripMenu_Click(object sender, EventArgs e)
        {
            SendToOtherClients("processShutdownSequence", "\"message\" : \"something\"");
        }

        private void EACActiveToolStripMenu_Click(object sender, EventArgs e)
        {
            SendToOtherClients("processStartupSequence", "\"message\" : \"something\"");
        }

        private void EACWinServStart_Click(object sender, EventArgs e)
        {
            sendToScreenFromLocal("Starting EAC");
            // The result is read back afterwards. A success line is logged only if the service
            // reports started, and nothing is logged if it does not.
            this._eacWinServ.StartService(500);
            if (this._eacWinServ.isServiceStarted())
            {
                sendToScreenFromLocal("EAC Started");
            }
        }

        private void EACWinServRestart_Click(object sender, EventArgs e)
        {
            sendToScreenFromLocal("ReStarting EAC");
            this._eacWinServ.RestartService(500);
            if (this._eacWinServ.isServiceStarted())
            {
                sendToScreenFromLocal("EAC ReStarted");
            }
        }

        private void EACWinServStop_Click(object sender, EventArgs e)
        {
            sendToScreenFromLocal("Stopping EAC via Windows Services");
            this._eacWinServ.StopService(500);
            if (!this._eacWinServ.isServiceStarted())
            {
                sendToScreenFromLocal("EAC Windows Services STOPPED");
            }
        }

        private void signalRReconnectToolMenu_Click(object sender, EventArgs e)
        {
            // The old connection is closed before initSignalRConnection replaces _chatProgram.
            disconnectSignalRConnection();
            initSignalRConnection();
        }

        private void signalRStartToolStripMenu_Click(object sender, EventArgs e)
        {
            startAndConnectToSignalR();
        }

        private void startAndConnectToSignalR()
        {
            // The host is launched only when no process named SignalRSelfHost exists.
            if (!isProcessRunning(_signalRProcName))
            {
                sendToScreenFromLocal("Starting SignalR");
                startProgramMinimized(_signalREXEFilePath);
                sendToScreenFromLocal("SignalR Started");
            }
            // This reconnects every time, even when the host was already running.
            disconnectSignalRConnection();
            initSignalRConnection();
        }

        private void signalRStopToolStripMenu_Click(object sender, EventArgs e)
        {
            if (isProcessRunning(_signalRProcName))
            {
                sendToScreenFromLocal("Stopping SignalR");
                // This stops the host process only; the client connection held by _chatProgram is
                // not closed.
                stopProcess(_signalRProcName);
                sendToScreenFromLocal("SignalR Stopped");
            }
        }

        private void signalRReStartToolStripMenu_Click(object sender, EventArgs e)
        {
            if (isProcessRunning(_signalRProcName))
            {
                sendToScreenFromLocal("Stopping SignalR");
                stopProcess(_signalRProcName);
                sendToScreenFromLocal("SignalR Stopped");
            }
            // The host is started even if it was not running before, but the client is not
            // reconnected here.
            sendToScreenFromLocal("Starting SignalR");
            startProgramMinimized(_signalREXEFilePath);
            sendToScreenFromLocal("SignalR Started");
        }

        private void stopProcess(string process_name)
        {
            Process[] proc = null;
            try
            {
                // Only the first process with that name is killed. With none, proc[0] throws, so
                // callers check isProcessRunning first.
                proc = Process.GetProcessesByName(process_name);

                //Kill the process.
                Process proc_temp = proc[0];
                if (!proc_temp.HasExited)
                {
                    proc_temp.Kill();
                }
            }
            finally
            {
                // Every Process handle returned is disposed, even when the code above throws.
                if (proc != null)
                {
                    foreach (Process p in proc)
                    {
                        p.Dispose();
                    }
                }
            }
        }

        private bool isProcessRunning(string process_name)
        {
            Process[] proc = null;
            bool is_running = false;
            try
            {
                // GetProcessesByName takes the name without ".exe".
                proc = Process.GetProcessesByName(process_name);
                if (proc.Length > 0)
                {
                    is_running = true;
                }
            }
            finally
            {
                if (proc != null)
                {
                    foreach (Process p in proc)
                    {
                        p.Dispose();
                    }
                }
            }
            return is_running;
        }

        /// <summary>
        /// Startup a local (same directory as this application) EXE in Minimized mode
        /// </summary>
        /// <param name="file_path"></param>
        private void startProgramMinimized(string file_path)
        {
            // A missing file does nothing at all: no exception and no message.
            if (System.IO.File.Exists(file_path))
            {
                System.Diagnostics.ProcessStartInfo info = new System.Diagnostics.ProcessStartInfo(file_path)
                {
                    WindowStyle = System.Diagnostics.ProcessWindowStyle.Minimized
                };

                System.Diagnostics.Process.Start(info);
            }
        }

        public void initSignalRConnection()
        {
            try
            {
                sendToScreenFromLocal("Connecting to signalR");
                // The client sets _signalRValid through ref and calls signalRCallback for each
                // message it receives.
                _chatProgram = new signalRChatClient(_signalRURL, "EAC Connected", new Action<string>(signalRCallback), ref _signalRValid);
                if (_signalRValid)
                {
                    sendToScreenFromLocal("signalR connected");
                }
                else
                {
                    sendToScreenFromLocal("signalR could not connect");
                }
            }
            catch (Exception ex)
            {
                // A constructor exception is reported with its message.
                _signalRValid = false;
                sendToScreenFromLocal("signalR could not connect - " + ex.Message);
            }

        }

        public void disconnectSignalRConnection()
        {
            try
            {
                // If _chatProgram is null or the disconnect throws, the catch still clears the
                // flag.
                _chatProgram.disconnect();
                sendToScreenFromLocal("Disconnecting from signalR");
                _signalRValid = false;
            }
            catch(Exception ex)
            {
                _signalRValid = false;
            }
        }

        private void sendToScreenFromLocal(string text_to_send)
        {
            sendToScreen(text_to_send, _colorLocalTB);
        }

        private void sendToScreenFromExternal(string text_to_send)
        {
            sendToScreen(text_to_send, _colorExternalTB);
        }

        private void sendToScreen(string text_to_send, Color text_color)
        {
            // Text sent before the constructor finishes is dropped.
            if(this._formInitialized)
            {
                // Calls from other threads are re-run on the UI thread with the same text and
                // colour.
                if (this.InvokeRequired)
                {
                    this.Invoke(new Action<string, Color>(sendToScreen), new object[] { text_to_send, text_color });

                    return;
                }
                // Any text containing "error" in any case is drawn in orange, for example
                // "Registering EAC ERROR - x".
                if (text_to_send.ToLower().Contains("error"))
                {
                    text_color = Color.Orange;
                }
                string[] all_lines = mainRTB.Lines;

                // Once the box holds more than 200 lines, the oldest line is dropped before each
                // append, which keeps the box at about 200 lines.
                if (all_lines.Length > 200)
                {

                    var skipped = all_lines.Skip(1);
                    mainRTB.Lines = skipped.ToArray();
                    Application.DoEvents();
                }
                //Set the RichTextBoxs color
                mainRTB.SelectionColor = text_color;
                // The selection colour is set first, so the appended text is drawn in it.
                mainRTB.AppendText(text_to_send + Environment.NewLine);
                // Moving the caret to the end and scrolling keeps the newest line in view.
                mainRTB.SelectionStart = mainRTB.Text.Length;
                mainRTB.ScrollToCaret();
                // DoEvents repaints the log at once, even during long work on the UI thread.
                Application.DoEvents();
            }
        }

        private void Form1_Closing(object sender, FormClosingEventArgs e)
        {
            // The SignalR connection is closed as the form closes; the host process keeps running.
            disconnectSignalRConnection();
        }

        private void locationToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string send_text = "File location : " + _EACEXEFilePath;

            if (!File.Exists(_EACEXEFilePath))
                send_text += " - NOT FOUND";
            else
            {
                // The /select switch opens Explorer with EAC.exe highlighted. If the file is
                // missing, only the NOT FOUND line is logged.
                string args = "/select, \"" + _EACEXEFilePath + "\"";
                System.Diagnostics.Process.Start("explorer.exe", args);
            }
            sendToScreenFromLocal(send_text);
        }

        private void locationToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            string send_text = "File location : " + _signalREXEFilePath;

            if (!File.Exists(_signalREXEFilePath))
                send_text += " - NOT FOUND";
            else
            {
                // Works the same way as the EAC location item, but for SignalRSelfHost.exe.
                string args = "/select, \"" + _signalREXEFilePath + "\"";
                System.Diagnostics.Process.Start("explorer.exe", args);
            }
            sendToScreenFromLocal(send_text);
        }

        private void getTaskStatusToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                eacDefinitions.bodInterface newObj;
                // The task UUID is fixed, so this always asks about the same task, and any failure
                // is swallowed.
                string nounStr = "\"TaskStatus\":{\"task_uuid\":\"77548106-2831-49D7-9B78-057C10291EB3\"}";
                newObj = new eacDefinitions.bodInterface("getTaskStatus", "9.0", "1.0", "1337", "", "", "", "", "", nounStr, false);
                sendToAllClient("getTaskStatus",  nounStr);

            }
            catch (Exception ex)
            {
            }
        }

        private void clientListCB_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Choosing an entry replaces the send box text; sending still needs sendBtn.
            this.sendTB.Text = clientListCB.SelectedItem.ToString();
        }

        private void unregisterEACServiceToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string present_path = "";
            if (winServiceClass.isServiceRegistered(_eacWinServName, ref present_path))
            {
                string message = "";
                sendToScreenFromLocal("Un Registering EAC");
                // The service is removed by EAC.exe path, not by service name.
                if (winServiceClass.unRegisterWinService(_EACEXEFilePath, ref message))
                {
                    sendToScreenFromLocal("EAC UnRegistered");

                }
                else
                {
                    sendToScreenFromLocal("UnRegistering EAC ERROR - " + message);
                }
            }
            else
            {
                sendToScreenFromLocal(_eacWinServName + " is NOT registered");
            }
        }

        private void buildTreeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            buildTreeview();
        }

        private void viewTaskQueueToolStripMenuItem_Click(object sender, EventArgs e)
        {
            showTaskQueueDataSet();
        }

        private void showTaskQueueDataSet()
        {
            // Mode 0 here and 1 in scheduleToolStripMenuItem_Click; the viewer decides what each
            // shows.
            dataSetViewerForm main_form = new dataSetViewerForm(_eacDBC.LocalConnection.GetSqlAuthenticationConnectionString(), 0);
            main_form.ShowDialog();
        }

        private void scheduleToolStripMenuItem_Click(object sender, EventArgs e)
        {
            dataSetViewerForm main_form = new dataSetViewerForm(_eacDBC.LocalConnection.GetSqlAuthenticationConnectionString(), 1);
            main_form.ShowDialog();
        }
    }
}
