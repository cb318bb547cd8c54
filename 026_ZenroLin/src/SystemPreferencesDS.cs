using System;
using System.Data;

namespace ZenroLin
{
    /// <summary>
    /// The system preferences as a typed dataset: one SystemPrefs table whose first row
    /// (PreferenceOptions.PREF_GLOBAL) holds the program-wide settings, read and saved as XML.
    /// </summary>
    [Serializable]
    public class SystemPreferencesDS : DataSet
    {
        public SystemPreferencesDS()
        {
            DataSetName = "SystemPreferencesDS";
            Tables.Add(new SystemPrefsDataTable());
        }

        public SystemPrefsDataTable SystemPrefs
        {
            get { return (SystemPrefsDataTable)Tables["SystemPrefs"]; }
        }

        public class SystemPrefsDataTable : DataTable
        {
            public SystemPrefsDataTable() : base("SystemPrefs")
            {
                // 0 Celsius, 1 Fahrenheit (SpecialTemps).
                Columns.Add("SpecialTempDisplay", typeof(int)).DefaultValue = (int)SpecialTemps.DISPLAY_DEGREES_C;
                // 0 detaches the database on close without asking, 1 leaves it attached, 2 asks.
                Columns.Add("DetachDatabaseOnCloseOptions", typeof(int)).DefaultValue = 0;
                // 0 shows every site in the navigator, 1 the agent's own.
                Columns.Add("ShowAllSites", typeof(int)).DefaultValue = 0;
                // Whether saving a test offers a message: the callers' SystemPrefsBoolean values.
                Columns.Add("CreateMessageAfterSaveTest", typeof(int)).DefaultValue = 0;
            }

            public SystemPrefsRow this[int index]
            {
                get { return (SystemPrefsRow)Rows[index]; }
            }

            public int Count
            {
                get { return Rows.Count; }
            }

            public SystemPrefsRow NewSystemPrefsRow()
            {
                return (SystemPrefsRow)NewRow();
            }

            public void AddSystemPrefsRow(SystemPrefsRow row)
            {
                Rows.Add(row);
            }

            protected override Type GetRowType()
            {
                return typeof(SystemPrefsRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new SystemPrefsRow(builder);
            }

            protected override DataTable CreateInstance()
            {
                return new SystemPrefsDataTable();
            }
        }

        public class SystemPrefsRow : DataRow
        {
            internal SystemPrefsRow(DataRowBuilder builder) : base(builder) { }

            public int SpecialTempDisplay
            {
                get { return Convert.ToInt32(this["SpecialTempDisplay"]); }
                set { this["SpecialTempDisplay"] = value; }
            }

            public int DetachDatabaseOnCloseOptions
            {
                get { return Convert.ToInt32(this["DetachDatabaseOnCloseOptions"]); }
                set { this["DetachDatabaseOnCloseOptions"] = value; }
            }

            public int ShowAllSites
            {
                get { return Convert.ToInt32(this["ShowAllSites"]); }
                set { this["ShowAllSites"] = value; }
            }

            public int CreateMessageAfterSaveTest
            {
                get { return Convert.ToInt32(this["CreateMessageAfterSaveTest"]); }
                set { this["CreateMessageAfterSaveTest"] = value; }
            }
        }
    }
}
