using System;
using System.Configuration;
using System.Data;
using System.IO;
using System.Reflection;

using updater;

namespace MCEWebUpdater
{
    /// <summary>
    /// The launcher's local files: the licence and settings file mcegold.dss and the connection file
    /// Req\mcegold.dbc in the MCEGold folder (both encoded, read and written by updater.encoder), the
    /// installed MCEGold version, the temp download folder and the update status file (.stu).
    /// A file that is missing or unreadable gives -1, false or "".
    /// </summary>
    public partial class UpdaterClient
    {
        private const string DssFileName = "mcegold.dss";
        private const string DbcFileName = "mcegold.dbc";
        private const string StuFileName = "MCEGoldUpdate.stu";

        private static string DssPath(string path)
        {
            return Path.Combine(path, DssFileName);
        }

        private string readDssValue(string path, string table, string column)
        {
            try
            {
                DataSet dss = getEncodedDataSet(DssPath(path));
                return Convert.ToString(dss.Tables[table].Rows[0][column]);
            }
            catch (Exception)
            {
                return "";
            }
        }

        /// <summary>The licensed app mode of the MCEGold folder path (table appmode), -1 when unknown.</summary>
        public int getAppMode(string path)
        {
            return new installations().getAppMode(DssPath(path));
        }

        public string getAppModeName(string path)
        {
            return readDssValue(path, "appmodename", "name");
        }

        public string getModelName(string path)
        {
            return new installations().getModelName(DssPath(path));
        }

        /// <summary>The enterprise id of the licence (table enterprise_info), -1 when unknown.</summary>
        public int getEnterprise(string path)
        {
            int id;
            return int.TryParse(readDssValue(path, "enterprise_info", "id"), out id) ? id : -1;
        }

        /// <summary>Whom MCEGold is licensed to (table license_to).</summary>
        public string getEnterpriseName(string path)
        {
            return readDssValue(path, "license_to", "name");
        }

        /// <summary>True when a connection of Req\mcegold.dbc goes through the web services (isSQL = 2).</summary>
        public bool isWebServices(string path)
        {
            try
            {
                DataSet dbc = getEncodedDataSet(Path.Combine(path, "Req", DbcFileName));
                foreach (DataRow row in dbc.Tables["connectionstring"].Rows)
                {
                    if (Convert.ToString(row["isSQL"]) == "2")
                    {
                        return true;
                    }
                }
            }
            catch (Exception)
            {
            }
            return false;
        }

        /// <summary>The version of the MCEGold program in folder path, "" when it is not there.</summary>
        public string getVersion(string path)
        {
            try
            {
                string appFileName = ConfigurationManager.AppSettings["AppFileName"] ?? "MCEGold.exe";
                return AssemblyName.GetAssemblyName(Path.Combine(path, appFileName)).Version.ToString();
            }
            catch (Exception)
            {
                return "";
            }
        }

        public bool isUpdaterVersionGreaterThanLocal(string remoteVersion, string localVersion)
        {
            return isGreater(remoteVersion, localVersion);
        }

        public bool isMCEGoldVersionGreaterThanLocal(string remoteVersion, string mcegoldPath)
        {
            return isGreater(remoteVersion, getVersion(mcegoldPath));
        }

        /// <summary>Compares dotted versions by number; an unreadable local version counts as older.</summary>
        private static bool isGreater(string remoteVersion, string localVersion)
        {
            Version remote;
            Version local;
            if (!Version.TryParse(remoteVersion, out remote))
            {
                return false;
            }
            if (!Version.TryParse(localVersion, out local))
            {
                return true;
            }
            return remote > local;
        }

        /// <summary>An encoded file as a DataSet (empty when it cannot be read).</summary>
        public DataSet getEncodedDataSet(string path)
        {
            return encoder.getEncodedXMLFileWithUnknownEncoding(path) ?? new DataSet();
        }

        public void OverwriteEncodedDataset(DataSet dataSet, string path)
        {
            StringWriter writer = new StringWriter();
            dataSet.WriteXml(writer);
            string xml = writer.ToString();
            encoder.WriteEncodedXMLFile(ref xml, path);
        }

        /// <summary>Empties the temp download folder, leaving it in place.</summary>
        public void RemoveTempDir(string path)
        {
            if (Directory.Exists(path))
            {
                Directory.Delete(path, true);
            }
            Directory.CreateDirectory(path);
        }

        private static string StuPath
        {
            get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, StuFileName); }
        }

        private static void writeStuFile(DateTime time, int success)
        {
            DataSet stu = new DataSet("update_status");
            DataTable table = stu.Tables.Add("mcegold_update");
            table.Columns.Add("date");
            table.Columns.Add("success");
            table.Rows.Add(time.ToString("yyyy-MM-dd HH:mm:ss"), success.ToString());
            stu.WriteXml(StuPath);
        }

        /// <summary>Marks an MCEGold update as begun and not yet finished.</summary>
        public static void createStuFileAndSetMCEGoldUpdateSuccessToFalse(DateTime time)
        {
            writeStuFile(time, 0);
        }

        public static void writeMCEGoldUpdatedSuccessfullyToStuFile(DateTime time, int success)
        {
            writeStuFile(time, success);
        }

        /// <summary>False when the last MCEGold update was begun and did not finish; true when none was tried.</summary>
        public static bool didMCEGoldUpdateSuccessfully()
        {
            if (!File.Exists(StuPath))
            {
                return true;
            }
            try
            {
                DataSet stu = new DataSet();
                stu.ReadXml(StuPath);
                return Convert.ToString(stu.Tables["mcegold_update"].Rows[0]["success"]) == "1";
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
