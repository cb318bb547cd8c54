/*
 * Fills a drop-down with the displayable items of the test location that matches the setup's asset
 * section, tech class, drive and excite type. It keeps the chosen item in the setup's test
 * location row. InitializeControl must run first: it rebuilds the list and preselects the stored
 * item or a default one. From then on, the selection handler writes each chosen item id back into
 * the DataSet. Lookup failures while filling are shown through Debug.DisplayError.
 */
using ZenroLin;
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    public partial class SimpleTestLocation : UserControl
    {
        #region Constructor
        public SimpleTestLocation()
        {
            InitializeComponent();
        }
        #endregion 

        ITestSetup TestSetup { get; set; }

        #region public methods
        public void InitializeControl(ref ITestSetup testSetup)
        {
            Debug.Info("SimpleTestLocation initializeControl");
            TestSetup = testSetup;
            SetupControl();
        }
        #endregion

        #region private methods 
       private void SetupControl()
        {
            PopulateDownValues();
        }

        private void PopulateDownValues()
        {
            try
            {
                string queryString;
                DataRow[] foundRows;
                // Stays 0 when the stored item id is not among the displayed rows, so the first
                // item is chosen.
                int selectedIndex = 0;
                int index=0;

                Debug.Info("PopulateDownValues Clearing items...");
                cboxTestLocations.Items.Clear();

                queryString = string.Format("belmemex_as_sect_id={0} and belmemex_tech_class_id={1} and has_drive={2} and excite_type={3}",
                    TestSetup.belmemexAsSectID,
                    TestSetup.belmemexTechClassID,
                    TestSetup.hasDrive,
                    TestSetup.exciteType);
                foundRows = TestSetupDS.Tables["q_belmemex_test_locations_by_asset_id"].Select(queryString);

                int test_loc_id = -1;
                int test_loc_item_id = -1;

                // Only the first matching location is used. When none matches, indexing throws,
                // the catch below shows the error, and the list stays empty.
                test_loc_id = int.Parse(foundRows[0]["test_loc_id"].ToString());

                // Only rows with display=1 are listed, sorted by ordering_seq, so each item's
                // combo index follows this order.
                foundRows = TestSetupDS.Tables["q_belmemex_test_loc_items_by_location"].Select("test_loc_id=" + test_loc_id.ToString() + " and display=1", "ordering_seq ASC");
                Debug.Info("Rows Count in test locations: " + foundRows.Count<DataRow>().ToString());
                
                test_loc_item_id = GetSelectedLocationItemId(test_loc_id);//get selected test location item
                
                foreach (DataRow row in foundRows)
                {
                    int item_id = int.Parse(row["test_loc_item_id"].ToString());
                    if (item_id == test_loc_item_id)
                        selectedIndex = index;

                    // An ordering_seq of -1 shows just the name; otherwise the number is prefixed,
                    // so sequence 3 and name "Main" give "3 - Main". Each item carries its
                    // test_loc_item_id as its tag.
                    if (row["ordering_seq"].ToString() == "-1")
                        cboxTestLocations.Items.Add(new belmemex.util.GuiItem(row["name"].ToString(), item_id));
                    else
                        cboxTestLocations.Items.Add(new belmemex.util.GuiItem(row["ordering_seq"].ToString() + " - " + row["name"].ToString(), item_id));
                    ++index;
                }
                
                // Setting SelectedIndex raises SelectedIndexChanged when the index changes, which
                // stores the item in the setup row, so a default chosen here is written back too.
                cboxTestLocations.SelectedIndex = selectedIndex;
                
            }
            catch (Exception e)
            {
                Debug.DisplayError(e);
            }

        }

        /// <summary>
        /// The stored selection wins. Otherwise the default is the first displayed item of this
        /// location with test_loc_type_id=0. If neither exists, indexing throws and
        /// PopulateDownValues catches it.
        /// </summary>
        private int GetSelectedLocationItemId(int testLocID)
        {
            string queryString = string.Format("test_type_id={0} AND belmemex_as_sect_id={1} and belmemex_tech_class_id={2}", (int)TestSetup.TestType, (int)TestSetup.AssetSectionType, TestSetup.belmemexTechClassID);
            DataRow[] foundRows = TestSetupDS.Tables["q_belmemex_ts_test_locations_by_asset_id"].Select(queryString);

            if (foundRows.Count() > 0)
            {
                DataRow row = foundRows[0];
                int index = int.Parse(row["test_loc_item_id"].ToString()); //get selected test location item
                return index;
            }
            foundRows = TestSetupDS.Tables["q_belmemex_test_loc_items_by_location"].Select("test_loc_id=" + testLocID.ToString() + " and display=1 and test_loc_type_id=0");
            return int.Parse(foundRows[0]["test_loc_item_id"].ToString());
        }

        private DataSet TestSetupDS
        {
            get { return TestSetup.TestSetupDS; }
        }
        #endregion

        private void cboxTestLocations_SelectedIndexChanged(object sender, EventArgs e)
        {


            belmemex.util.GuiItem item = this.cboxTestLocations.SelectedItem as belmemex.util.GuiItem;
            // The tag holds the test_loc_item_id set when the list was filled.
            int index = (int)item.Tag;

            SetSelectedTestLocation(index);
        }

        private void SetSelectedTestLocation(int locationId)
        {
            // Filters by test type, asset section and tech class. If no row matches, the selection is not
            // stored.
            string queryString = string.Format("test_type_id={0} AND belmemex_as_sect_id={1} and belmemex_tech_class_id={2}", (int)TestSetup.TestType, (int)TestSetup.AssetSectionType, TestSetup.belmemexTechClassID);
            DataRow[] foundRows = TestSetupDS.Tables["q_belmemex_ts_test_locations_by_asset_id"].Select(queryString);
            if (foundRows.Length != 0)
            {
                foundRows[0]["test_loc_item_id"] = locationId;
            }
        }


    }
}
