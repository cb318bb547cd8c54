using System;
using System.Configuration;
using System.Data;
using System.IO;

namespace LicenseAgreement
{
    /// <summary>
    /// The end-user licence agreement gate in front of MCEGold. Acceptance is kept in
    /// license\license_agreement.xml beside the launcher; without that file, or until the user accepts in
    /// LicenseAgreementForm, the agreement is required. The launch modes it is shown for are the appSetting
    /// LicenseAgreementAppModes (comma separated; every mode when it is not set).
    /// </summary>
    public static class LicenseAgreementManager
    {
        private const string TableName = "license_agreement";
        private const string ColumnName = "accepted";

        public static string LicenseFolder
        {
            get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "license"); }
        }

        private static string StatePath
        {
            get { return Path.Combine(LicenseFolder, "license_agreement.xml"); }
        }

        public static bool isLicenseAgreementRequired()
        {
            try
            {
                if (!File.Exists(StatePath))
                {
                    return true;
                }
                DataSet state = new DataSet();
                state.ReadXml(StatePath);
                return !Convert.ToBoolean(state.Tables[TableName].Rows[0][ColumnName]);
            }
            catch (Exception)
            {
                return true;
            }
        }

        public static bool isLicenseRequiredForThisAppMode(string appMode)
        {
            string modes = ConfigurationManager.AppSettings["LicenseAgreementAppModes"];
            if (string.IsNullOrEmpty(modes))
            {
                return true;
            }
            foreach (string mode in modes.Split(','))
            {
                if (mode.Trim().Equals(appMode, StringComparison.OrdinalIgnoreCase))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>Stores whether the agreement is accepted (false: it is shown again at the next start).</summary>
        public static bool isLicenseAgreementAccepted(bool accepted)
        {
            Directory.CreateDirectory(LicenseFolder);
            DataSet state = new DataSet("license");
            DataTable table = state.Tables.Add(TableName);
            table.Columns.Add(ColumnName);
            table.Columns.Add("date");
            table.Rows.Add(accepted.ToString(), DateTime.UtcNow.ToString("yyyy-MM-dd HH:mm:ss"));
            state.WriteXml(StatePath);
            return accepted;
        }
    }
}
