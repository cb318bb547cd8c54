/*
 * Shows and edits one numeric test-setup value: a label plus a text box tied to a single row of
 * q_belmemex_ts_num_data_by_asset in the shared test setup DataSet. InitializeControl must run
 * first; it stores the ITestSetup and point id, then either hides both controls when no row
 * matches or sets the label and fills the text box. Every lookup re-queries that row by point id,
 * test type and section type. Typed values are parsed and range-checked against the row's min and
 * max, and valid ones are written back to data_value.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ZenroLin;
using belmemex.util;

namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    public partial class SimpleTestNumericItem : UserControl
    {
        //variables
        private static string NUM_DATA_ASSET_TABLE = "q_belmemex_ts_num_data_by_asset";
        private ITestSetup testSetup;
        /// <summary>
        /// Set just before the text box receives a converted Fahrenheit value, so the TextChanged
        /// that follows skips writing that value back; any TextChanged that reaches the range check
        /// clears it.
        /// </summary>
        public bool changedCToF = false;
        /// <summary>
        /// True once the label shows °F; later valid edits then also mark the row pending through
        /// lc_isPending.
        /// </summary>
        public bool workingInF = false;

        //Properties
        public BelmemexTestSetupNumericItem TsNcId { get; private set; }

        public SimpleTestNumericItem()
        {
            InitializeComponent();
        }

        /// <summary>
        /// p is only dereferenced for a Motor Temp row, where it must expose
        /// SystemPreferences.SystemPrefs[0].SpecialTempDisplay; a null p there throws at runtime
        /// through the dynamic binder.
        /// </summary>
        public void InitializeControl(ref ITestSetup testSetup, BelmemexTestSetupNumericItem tsNcId, dynamic p = null)
        {
            this.testSetup = testSetup;
            this.TsNcId = tsNcId;

            if (EntryExists())
            {
                SetupControl(p);
            }
            else
            {
                Debug.Info(string.Format("No entry was found, hiding numeric entry for ts_nc_id: {0}", tsNcId));
                lblPoint.Visible = false;
                tboxPointValue.Visible = false;
            }
        }

        private void SetupControl(dynamic sysPref = null)
        {
            SetLabelText(sysPref);
            GetSelectedValue(sysPref);
        }

        //Helper methods
        private bool EntryExists()
        {
            // Same filter as GetNumDataRow; this only reports whether any row matches, so
            // duplicates still show the control.
            string queryString = string.Format("ts_nc_id = {0} AND test_type_id = {1} AND belmemex_as_sect_id={2}",
                    (int)TsNcId, (int)testSetup.TestType, (int)testSetup.AssetSectionType);

            DataRow[] entries = this.TestSetupDS.Tables[NUM_DATA_ASSET_TABLE].Select(queryString);
            return (entries.Length != 0);
        }

        private DataRow GetNumDataRow()
        {
            string queryString = string.Format("ts_nc_id = {0} AND test_type_id = {1} AND belmemex_as_sect_id={2}",
                (int)TsNcId, (int)testSetup.TestType, (int)testSetup.AssetSectionType);
            // Re-run on every call, so each read and write reaches whichever row currently
            // matches; duplicates resolve to the first row and no match throws.
            DataRow[] selectedListEntries = this.TestSetupDS.Tables[NUM_DATA_ASSET_TABLE].Select(queryString);

            if (selectedListEntries.Length == 1)
            {
                return selectedListEntries[0];
            }
            else if (selectedListEntries.Length > 1)
            {
                belmemex.util.Debug.Warning("There was more than one entry found for the query inside of SimpleTestListItem.cs GetNumDataRow(). Returning the first entry!");
                return selectedListEntries[0];
            }
            else
            {
                belmemex.util.Debug.Danger("TestSetupDS turned up nothing for the specified ts_list_id in GetNumDataRow()");
                throw new Exception("Missing Info, SimpleTestListItem.cs::GetNumDataRow()");
            }
        }

        private void SetLabelText(dynamic p = null)
        {
            if (GetNumDataRow()["ts_point_name"].ToString() == "Motor Temp")
            {
                if(p.SystemPreferences.SystemPrefs[0].SpecialTempDisplay)
                {
                    //Displaying in Fahrenheit by default
                    this.workingInF = true;
                    this.lblPoint.Text = "Motor Temp °F";
                }
                else
                {
                    this.lblPoint.Text = "Motor Temp °C";
                }
            }
            else
            {
                this.lblPoint.Text = GetNumDataRow()["ts_point_name"].ToString();
            }
        }

        private void GetSelectedValue(dynamic p = null)
        {
            DataRow selectedRow = GetNumDataRow();

            // Both parses use the current culture; a non-numeric data_value or decimal_point
            // throws out of InitializeControl.
            float dataValue = Single.Parse(selectedRow["data_value"].ToString());
            int dDecimal = Int32.Parse(selectedRow["decimal_point"].ToString());
            if(selectedRow["ts_point_name"].ToString() == "Motor Temp")
            {
                if (p.SystemPreferences.SystemPrefs[0].SpecialTempDisplay)
                {
                    // Set before Text is assigned so the TextChanged raised by that assignment
                    // sees it.
                    this.changedCToF = true;
                    tboxPointValue.Text = General.ConvertCelsiusToFahrenheit(Convert.ToDouble(dataValue)).ToString();
                }
                else
                {
                    // In this branch and the non-Motor branch, changedCToF is still false when
                    // Text is assigned, so the TextChanged it raises writes the parsed formatted
                    // value back to data_value if it lies within range.
                    tboxPointValue.Text = belmemex.common.ResolutionFormatter.DecimalFormat(dataValue, dDecimal);
                    this.changedCToF = false;
                }
            }
            else
            {
                tboxPointValue.Text = belmemex.common.ResolutionFormatter.DecimalFormat(dataValue, dDecimal);
                this.changedCToF = false;
            }
        }

        private DataSet TestSetupDS
        {
            get { return testSetup.TestSetupDS; }
        }

        private void tboxPointValue_TextChanged(object sender, EventArgs e)
        {
            double value;
            // Unparsable text turns red and leaves data_value unchanged.
            if (Double.TryParse(tboxPointValue.Text, out value))
            {
                if (InputIsWithinRange(value))
                {
                    DisplayValuesAsCorrect();
                    if (this.changedCToF == true)
                    {
                        this.changedCToF = false;
                    }
                    else
                    {
                        SetValueOnNumData(value, this.workingInF);
                    }
                }
                else
                {
                    this.changedCToF = false;
                    DisplayInCorrectValues();
                }
            }
            else
            {
                DisplayInCorrectValues();
            }
        }

        private void DisplayInCorrectValues()
        {
            tboxPointValue.ForeColor = Color.Red;
        }

        private void DisplayValuesAsCorrect()
        {
            tboxPointValue.ForeColor = Color.Black;
        }

        private bool InputIsWithinRange(double value)
        {
            DataRow selectedRow = GetNumDataRow();

            double minValue = Double.Parse(selectedRow["min_value"].ToString());
            double maxValue = Double.Parse(selectedRow["max_value"].ToString());

            // Bounds are inclusive and reread from the row each time: with min 0 and max 100, both
            // 0 and 100 pass and 100.1 fails.
            if (value >= minValue && value <= maxValue)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        private void SetValueOnNumData(double value, bool isFahrenheit)
        {
            // The row is looked up again for each write; data_value receives the number as typed,
            // and lc_isPending is set to "1" only when working in Fahrenheit.
            GetNumDataRow()["data_value"] = value;
            if (isFahrenheit)
            {
                GetNumDataRow()["lc_isPending"] = "1";
            }
        }
    }
}
