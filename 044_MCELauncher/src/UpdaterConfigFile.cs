/*
 * Reads the encoded updater configuration file under the application folder to choose the web API
 * URL, and reads a reference-folder version from the same file. getWebApiUrl decodes the file into
 * a DataSet and picks the beta or production server name, depending on whether the enterprise id
 * is listed as beta. It stores that name in the first row of the API server table, writes the
 * whole DataSet back in encoded form and returns the stored URL. The file path is built once from
 * two app settings when the class is first used.
 */
using System;
using System.Configuration;
using System.Data;
using System.IO;
using updater;

namespace MCELauncher
{
    class UpdaterConfigFile
    {
        private static string _configFileName = ConfigurationManager.AppSettings["UpdaterConfig"].ToString();
        private static string _refFileName = ConfigurationManager.AppSettings["RefFileName"].ToString();
        /// <summary>
        /// The path is the base directory, then the RefFileName folder, then the UpdaterConfig file
        /// name; a missing setting makes the type initializer throw.
        /// </summary>
        private static string _updaterConfigFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, _refFileName, _configFileName);

        public static string getWebApiUrl(int entID)
        {
            string _prodApiServer;
            string _betaApiServer;

            if (System.IO.File.Exists(_updaterConfigFile))
            {
                _prodApiServer = "";
                _betaApiServer = "";

                //Convert .dss file into an xml
                MemoryStream ms = new MemoryStream();
                belmemex.util.General.getEncodedXMLFile(_updaterConfigFile, ref ms);

                //Create new dataset
                DataSet readerDataSet = new DataSet();
                readerDataSet.ReadXml(ms);

                // If a table other than api_server_table is absent, the lookup yields null and the
                // exception is caught below, which returns the server_url already in the file
                // without rewriting it.
                try
                {
                    if (readerDataSet.Tables.Contains("api_server_opptions"))
                    {
                        // Renames the table so the lookups below and any rewritten file both use
                        // api_server_options.
                        readerDataSet.Tables["api_server_opptions"].TableName = "api_server_options";
                    }

                    // When several rows carry the same label, the last one wins.
                    foreach (DataRow row in readerDataSet.Tables["api_server_options"].Rows)
                    {
                        if (row["production"].ToString().Equals("beta"))
                        {
                            _betaApiServer = row["server_name"].ToString();
                        }
                        else
                        {
                            if (row["production"].ToString().Equals("production"))
                            {
                                _prodApiServer = row["server_name"].ToString();
                            }
                        }
                    }

                    // With entID 42 and a beta_enterprises row whose enterprise_id is "42", the
                    // beta server name is stored and returned; otherwise the loop ends and the
                    // production name is used.
                    foreach (DataRow row in readerDataSet.Tables["beta_enterprises"].Rows)
                    {
                        if (row["enterprise_id"].ToString().Equals(entID.ToString()))
                        {
                            //Beta version
                            try
                            {
                                // A failure to store or write the beta value is ignored, and the
                                // method returns whatever server_url then holds.
                                readerDataSet.Tables["api_server_table"].Rows[0]["server_url"] = _betaApiServer;
                                WriteNewUpdaterFile(readerDataSet);
                            }
                            catch (Exception)
                            {
                            }

                            return (string)readerDataSet.Tables["api_server_table"].Rows[0]["server_url"];
                        }
                    }

                    //Production version
                    readerDataSet.Tables["api_server_table"].Rows[0]["server_url"] = _prodApiServer;
                    WriteNewUpdaterFile(readerDataSet);

                    return (string)readerDataSet.Tables["api_server_table"].Rows[0]["server_url"];
                }
                catch (Exception)
                {
                    //Production version - catch from no beta file
                    return (string)readerDataSet.Tables["api_server_table"].Rows[0]["server_url"];
                }
            }
            else
            {
                // Without the config file there is no URL; the Progress constructor stores this
                // null as constApiURL.
                return null;
            }
        }

        /// <summary>
        /// Serializes the entire DataSet, including any table rename, and overwrites the config
        /// file in encoded form.
        /// </summary>
        private static void WriteNewUpdaterFile(DataSet configDS)
        {
            StringWriter stringWriter = new StringWriter();
            configDS.WriteXml(stringWriter);

            string newXMLFile = stringWriter.ToString();

            encoder.WriteEncodedXMLFile(ref newXMLFile, _updaterConfigFile);
        }

        /// <summary>
        /// Decodes through encoder.getEncodedXMLFile, while getWebApiUrl uses
        /// belmemex.util.General. It returns the first column of the first row, or null when the
        /// table has no rows; an absent table makes the Rows lookup throw.
        /// </summary>
        public  static string getRefFolderVersion()
        {
            MemoryStream ms = new MemoryStream();
            encoder.getEncodedXMLFile(_updaterConfigFile, ref ms);

            DataSet readerDS = new DataSet();
            readerDS.ReadXml(ms);

            if (readerDS.Tables["ref_folder_version_table"].Rows.Count == 0)
            {
                return null;
            }
            else
            {
                string refFolderVersion = Convert.ToString(readerDS.Tables["ref_folder_version_table"].Rows[0][0]);
                return refFolderVersion;
            }
        }
    }
}
