/*
 * Lets the user edit a low limit value and switch the low limit shutoff on or off, reading and
 * writing numeric rows in the test setup's shared DataSet. InitializeControl must be called first.
 * It stores the setup, then either loads the label, value and checkbox, or hides the label and
 * text box when no enabled row exists for the setup's test type and asset section. Edits flow back
 * the other way: valid in-range text is written to the value row's data_value, and the checkbox
 * writes 1 or 2 to the enabled row's data_value.
 */
using ZenroLin;
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    public partial class SimpleLowLimitShutoff : UserControl
    {
        #region variables
        private ITestSetup testSetup;
        /// <summary>
        /// Table holding the numeric rows, which are looked up by ts_nc_id, test_type_id and
        /// belmemex_as_sect_id.
        /// </summary>
        private static string NUM_DATA_ASSET_TABLE = "q_belmemex_ts_num_data_by_asset";

        public BelmemexTestSetupNumericItem TsNcId
        {
            get;
            private set;
        }
        #endregion

        #region Constructor
        public SimpleLowLimitShutoff()
        {
            InitializeComponent();
        }
        #endregion 

        #region public methods

        public void InitializeControl(ref ITestSetup testSetup)
        {
            this.testSetup = testSetup;
            this.TsNcId = BelmemexTestSetupNumericItem.TsLowLimitEnabled;

            // Only the enabled item's row is checked here. SetupControl also reads the value row,
            // and GetNumDataRow throws if that row is missing.
            if (this.EntryExists())
                SetupControl();
            else
            {
                Debug.Info(string.Format("No entry was found, hiding numeric entry for ts_nc_id: {0}",TsNcId));
                this.lblPoint.Visible = false;
                this.tboxPointValue.Visible = false;
            }
          

        }

        #endregion

        #region private methods

        private void SetupControl()
        {
            SetLabelText();
            GetSelectedValue();
        }

        private void SetLabelText()
        {
            // The label text comes from the enabled row's ts_point_name, not from the value row.
            lblPoint.Text = GetNumDataRow(BelmemexTestSetupNumericItem.TsLowLimitEnabled)["ts_point_name"].ToString();
        }

        private bool EntryExists()
        {
            string queryString = string.Format("ts_nc_id = {0} AND test_type_id = {1} AND belmemex_as_sect_id={2}", (int)TsNcId, (int)testSetup.TestType, (int)testSetup.AssetSectionType);
            DataRow[] foundRows = TestSetupDS.Tables[NUM_DATA_ASSET_TABLE].Select(queryString);

            // Uses the same three keys as GetNumDataRow, and any number of matches above zero
            // counts as present.
            return (foundRows.Length > 0);
        }

        private DataRow GetNumDataRow(BelmemexTestSetupNumericItem tsNcId)
        {
            string queryString = string.Format("ts_nc_id = {0} AND test_type_id = {1} AND belmemex_as_sect_id={2}",(int)tsNcId, (int)testSetup.TestType, (int)testSetup.AssetSectionType);
            DataRow[] foundRows = TestSetupDS.Tables[NUM_DATA_ASSET_TABLE].Select(queryString);
            // One match is the normal case. With several, a warning is logged and the first row in
            // table order is used. With none, the error is logged and an exception goes to the
            // caller.
            if (foundRows.Length == 1)
                return foundRows[0];
            else if (foundRows.Length > 1)
            {
                Debug.Warning("There was more than one entry found for the query inside of SimpleTestListItem.cs GetNumDataRow(). Returning the first entry!");
                return foundRows[0];
            }
            else
            {
                Debug.Danger("TestSetupDS turned up nothing for the specified ts_list_id in GetNumDataRow()");
                throw new Exception("Missing Info, SimpleTestListItem.cs::GetNumDataRow()");
            }
                
        }

        private void GetSelectedValue()
        {
            DataRow numDataRow = GetNumDataRow(BelmemexTestSetupNumericItem.TsLowLimitValue);
            string data = numDataRow["data_value"].ToString();
            // Setting Text raises tboxPointValue_TextChanged, so the formatted value is parsed
            // again, range-checked and, if in range, written back to data_value.
            this.tboxPointValue.Text = ResolutionFormatter.DecimalFormat(float.Parse(data), int.Parse(numDataRow["decimal_point"].ToString()));

            string val = GetNumDataRow(BelmemexTestSetupNumericItem.TsLowLimitEnabled)["data_value"].ToString();
            // The stored value is parsed as a double and truncated, so "2" and "2.5" both give 2
            // and uncheck the box, while any other value, including 0, checks it. When this
            // changes Checked, checkBox1_CheckedChanged writes 1 or 2 back, so a stored 0 becomes
            // 1.
            int shutoff_enabled_val = (int)double.Parse(val);
            if (shutoff_enabled_val == 2)
            {
                checkBox1.Checked = false;
            }
            else
            {
                checkBox1.Checked = true;
            }
        }
        private DataSet TestSetupDS
        {
            get { return testSetup.TestSetupDS; }
        }

        private void tboxPointValue_TextChanged(object sender, EventArgs e)
        {
            double val;
            // Unparsable or out-of-range text turns red and leaves data_value unchanged. Valid
            // text turns black and is stored at once, on every keystroke.
            if (Double.TryParse(this.tboxPointValue.Text, out val))
            {
                if (InputIsWithinRange(val))
                {
                    DisplayValuesAsCorrect();
                    SetValueOnNumData(BelmemexTestSetupNumericItem.TsLowLimitValue, val);
                }
                else
                {
                    DisplayInCorrectValues();
                }
            }
            else
            {
                this.DisplayInCorrectValues();
            }
        }

        private void DisplayInCorrectValues()
        {
            this.tboxPointValue.ForeColor = Color.Red;
        }

        private void DisplayValuesAsCorrect()
        {
            this.tboxPointValue.ForeColor = Color.Black;
        }

        /// <summary>
        /// Bounds come from the value row's min_value and max_value and are inclusive: with min 0
        /// and max 100, 100 passes and 100.1 fails.
        /// </summary>
        private bool InputIsWithinRange(double value)
        {
            DataRow numDataRow = GetNumDataRow(BelmemexTestSetupNumericItem.TsLowLimitValue);
            double min = double.Parse(numDataRow["min_value"].ToString());
            double max = double.Parse(numDataRow["max_value"].ToString());

            if (value >= min && value <= max)
                return true;
            else
                return false;
        }

        private void SetValueOnNumData(BelmemexTestSetupNumericItem tsNcId, double value)
        {

            DataRow numDataRow = GetNumDataRow(tsNcId);
            // The row lives in the setup's shared DataSet, so the new value is seen by everything
            // else that reads that table.
            numDataRow["data_value"] = (object)value;
        }


        #endregion

        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            // When no enabled row exists the control is partly hidden, and this guard keeps
            // GetNumDataRow from throwing on the missing row.
            if (!this.EntryExists())
                return;
            if (checkBox1.Checked)
            {
                // 1 is written for checked and 2 for unchecked, the same encoding GetSelectedValue
                // reads back.
                SetValueOnNumData(BelmemexTestSetupNumericItem.TsLowLimitEnabled, 1);
            }
            else
            {
                SetValueOnNumData(BelmemexTestSetupNumericItem.TsLowLimitEnabled, 2);
            }
        }
    }
}
