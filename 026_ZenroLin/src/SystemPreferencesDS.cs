/*
 * Defines a DataSet of two typed tables, SystemPrefs and StationTester, each paired with a row
 * class whose properties read and write columns by name. The constructor adds both tables, and the
 * table properties find them by name and cast them. Each table overrides GetRowType and
 * NewRowFromBuilder so that every row it creates is its typed row class, and overrides
 * CreateInstance so that copies keep the typed table. Column defaults fill a new row before any
 * property is set.
 */
using System;
using System.Data;

namespace ZenroLin
{
    /// <summary>
    /// The system preferences as a typed dataset: one SystemPrefs table whose first row
    /// (PreferenceOptions.PREF_GLOBAL) holds the program-wide settings, and one StationTester
    /// table whose first row holds this station's search settings, read and saved as XML.
    /// </summary>
    [Serializable]
    public class SystemPreferencesDS : DataSet
    {
        public SystemPreferencesDS()
        {
            // The DataSetName becomes the root element name when the set is written as XML.
            DataSetName = "SystemPreferencesDS";
            Tables.Add(new SystemPrefsDataTable());
            Tables.Add(new StationTesterDataTable());
        }

        public SystemPrefsDataTable SystemPrefs
        {
            // The cast holds because the constructor added a SystemPrefsDataTable under this name.
            get { return (SystemPrefsDataTable)Tables["SystemPrefs"]; }
        }

        /// <summary>
        /// The search settings of this station (one row): the site it searches by default and
        /// which kinds of partial search the asset search offers.
        /// </summary>
        public StationTesterDataTable StationTester
        {
            get { return (StationTesterDataTable)Tables["StationTester"]; }
        }

        public class SystemPrefsDataTable : DataTable
        {
            public SystemPrefsDataTable() : base("SystemPrefs")
            {
                // 0 Celsius, 1 Fahrenheit (SpecialTemps).
                Columns.Add("SpecialTempDisplay", typeof(int)).DefaultValue = (int)SpecialTemps.DISPLAY_DEGREES_C;
                // 0 detaches the database on close without asking, 1 leaves it attached, 2 asks.
                Columns.Add("DetachDatabaseOnCloseOptions", typeof(int)).DefaultValue = 0;
                // ShowAllSitesDataOptions: 0 hides the navigator's site panel, 1 shows all sites.
                Columns.Add("ShowAllSites", typeof(int)).DefaultValue = 0;
                // Whether saving a test offers a message: CreateMessageAfterTestDataOptions.
                Columns.Add("CreateMessageAfterSaveTest", typeof(int)).DefaultValue = 0;
            }

            /// <summary>
            /// Rows[index] throws IndexOutOfRangeException on an empty table, so reading row
            /// PREF_GLOBAL needs at least one added row.
            /// </summary>
            public SystemPrefsRow this[int index]
            {
                get { return (SystemPrefsRow)Rows[index]; }
            }

            public int Count
            {
                get { return Rows.Count; }
            }

            /// <summary>
            /// NewRow gives a detached row that already holds the column defaults (for example
            /// SpecialTempDisplay 0, Celsius). The row joins the table only through
            /// AddSystemPrefsRow.
            /// </summary>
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

            /// <summary>
            /// Every row this table builds comes from here, which is what makes the casts in the
            /// indexer and in NewSystemPrefsRow hold.
            /// </summary>
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new SystemPrefsRow(builder);
            }

            /// <summary>
            /// DataTable.Clone and Copy call this, so a copy is again a SystemPrefsDataTable with
            /// typed rows.
            /// </summary>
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
                // Convert.ToInt32 throws InvalidCastException if the cell holds DBNull. The setter
                // stores the raw int, so any value outside the option enums is kept as is.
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

        public class StationTesterDataTable : DataTable
        {
            public StationTesterDataTable() : base("StationTester")
            {
                // An empty site code is the default, so a fresh row names no site.
                Columns.Add("DefaultSiteCode", typeof(string)).DefaultValue = "";
                // Off: a search must match the asset name or id exactly.
                Columns.Add("AllowPartialSearch", typeof(bool)).DefaultValue = true;
                Columns.Add("NamePartialSearch", typeof(bool)).DefaultValue = true;
                Columns.Add("IdPartialSearch", typeof(bool)).DefaultValue = true;
                Columns.Add("DisplayOnScreenKeyboard", typeof(bool)).DefaultValue = false;
            }

            /// <summary>
            /// Like the SystemPrefs indexer, this throws IndexOutOfRangeException until a row has
            /// been added.
            /// </summary>
            public StationTesterRow this[int index]
            {
                get { return (StationTesterRow)Rows[index]; }
            }

            public int Count
            {
                get { return Rows.Count; }
            }

            /// <summary>
            /// The new row holds the defaults of all five columns: an empty site code, all three
            /// partial-search flags true, and the on-screen keyboard off.
            /// </summary>
            public StationTesterRow NewStationTesterRow()
            {
                return (StationTesterRow)NewRow();
            }

            public void AddStationTesterRow(StationTesterRow row)
            {
                Rows.Add(row);
            }

            protected override Type GetRowType()
            {
                return typeof(StationTesterRow);
            }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new StationTesterRow(builder);
            }

            protected override DataTable CreateInstance()
            {
                return new StationTesterDataTable();
            }
        }

        public class StationTesterRow : DataRow
        {
            internal StationTesterRow(DataRowBuilder builder) : base(builder) { }

            public string DefaultSiteCode
            {
                // Convert.ToString turns DBNull into an empty string. Unlike the int and bool
                // getters, this getter does not throw on a null cell.
                get { return Convert.ToString(this["DefaultSiteCode"]); }
                set { this["DefaultSiteCode"] = value; }
            }

            public bool AllowPartialSearch
            {
                // Convert.ToBoolean throws InvalidCastException on DBNull. Like the other bool
                // getters here, it relies on the column default or an explicit value.
                get { return Convert.ToBoolean(this["AllowPartialSearch"]); }
                set { this["AllowPartialSearch"] = value; }
            }

            public bool NamePartialSearch
            {
                get { return Convert.ToBoolean(this["NamePartialSearch"]); }
                set { this["NamePartialSearch"] = value; }
            }

            public bool IdPartialSearch
            {
                get { return Convert.ToBoolean(this["IdPartialSearch"]); }
                set { this["IdPartialSearch"] = value; }
            }

            public bool DisplayOnScreenKeyboard
            {
                get { return Convert.ToBoolean(this["DisplayOnScreenKeyboard"]); }
                set { this["DisplayOnScreenKeyboard"] = value; }
            }
        }
    }
}
