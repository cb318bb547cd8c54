/*
 * Shows one test-setup list option as a label and a drop-down, backed by two tables of the DataSet
 * owned by the injected ITestSetup. InitializeControl must run after construction. It stores the
 * test setup and list id, then either hides the control when q_belmemex_ts_num_data_by_asset has
 * no matching row, or sets the label, builds the drop-down from q_belmemex_ts_list_values and
 * selects the value stored in that row. After that, each drop-down change writes the chosen
 * ListValue back into the row's data_value and notifies SelectionChanged subscribers. Rules tied
 * to the test type trim the list: the HiPot minimum current is capped at 60 for the two AC test
 * types, and the InRush capture windows of 1 and 5 depend on channel count, trigger and asset
 * type.
 */
using ZenroLin;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace MCEGoldGUI.Simplified.TestSetup
{
    public class SimpleTestSetupListItem : UserControl
    {
        /// <summary>
        /// Every lookup in this control filters this table on ts_list_id, test_type_id and
        /// belmemex_as_sect_id together, so changing one filter means changing all three copies of it.
        /// </summary>
        private static string NUM_DATA_ASSET_TABLE = "q_belmemex_ts_num_data_by_asset";

        /// <summary>
        /// Set only by InitializeControl; its int value is the ts_list_id used in every table
        /// filter of this control.
        /// </summary>
        public ZenroLin.BelmemexTestSetupListItem TsListId { get; private set; }

        /// <summary>
        /// A public delegate field rather than an event. It is raised with the selected
        /// TestListItem on the initial selection and again on each later change.
        /// </summary>
        public EventHandler<SelectionChangedEventArgs> SelectionChanged;

        /// <summary>
        /// Null until InitializeControl runs, so every lookup through TestSetupDS must come after
        /// that call.
        /// </summary>
        ZenroLin.ITestSetup testSetup;

        public SimpleTestSetupListItem()
        {
            InitializeComponent();
        }

        public void InitializeControl(ref ZenroLin.ITestSetup testSetup, ZenroLin.BelmemexTestSetupListItem tsListId)
        {
            Debug.Info("Starting InitializeControl for tsListId: " + tsListId.ToString() + "...");

            // Both fields must be assigned before EntryExists, which builds its filter from them.
            this.testSetup = testSetup;
            this.TsListId = tsListId;

            // EntryExists guards SetupControl, because GetNumDataRow throws when no row matches.
            if (EntryExists())
            {
                SetupControl();
            }
            else
            {
                Debug.Info(String.Format("No entry was found, hiding numeric entry for ts_list_id: {0}", tsListId));

                // Returned 0 records, no need to show numeric entry
                this.Visible = false;
                lblPoint.Visible = false;
                cboxListValues.Visible = false;
            }

            Debug.Success("Finished InitializeControl for tsListId: " + tsListId.ToString());
        }

        private bool EntryExists()
        {
            // For example, list id 7, test type 3 and section 2 give "ts_list_id = 7 AND
            // test_type_id = 3 AND belmemex_as_sect_id=2".
            string findThisRow = String.Format("ts_list_id = {0} AND test_type_id = {1} AND belmemex_as_sect_id={2}",
                (int)this.TsListId,
                (int)this.testSetup.TestType,
                (int)this.testSetup.AssetSectionType
            );

            DataRow[] numDataRowList = this.TestSetupDS.Tables[NUM_DATA_ASSET_TABLE].Select(findThisRow);

            return numDataRowList.Length != 0;
        }

        private void SetupControl()
        {
            // Order matters: the drop-down must be filled before GetSelectedValue searches its
            // Items.
            SetLabelText();
            SetDropDownValues();
            GetSelectedValue();
        }

        private void GetSelectedValue()
        {
            // The stored value is compared numerically, so a data_value of "10" matches an item
            // whose ListValue is 10.0.
            double selectedValue = double.Parse(this.GetNumDataRow()["data_value"].ToString());
            bool result = false;

            foreach (var item in cboxListValues.Items)
            {
                var testListItem = (TestListItem)item;

                if (testListItem.ListValue == selectedValue)
                {
                    // Setting SelectedItem also fires cboxListValues_SelectedIndexChanged, which
                    // writes the value back into the row.
                    cboxListValues.SelectedItem = item;
                    RaiseSelectionChanged(testListItem);
                    result = true;
                    break;
                }
            }
            // If nothing was set, select the first option
            if (!result)
            {
                // Falls back to the first entry when the stored value is not in the list, for
                // example because filtering removed it. Indexing Items[0] assumes at least one
                // item survived the filtering.
                cboxListValues.SelectedItem = cboxListValues.Items[0];
            }
        }

        /// <summary>
        /// Every read and write in this control goes through the test setup's DataSet, so changes
        /// land in that shared object.
        /// </summary>
        private DataSet TestSetupDS => testSetup.TestSetupDS;

        /// <summary>
        /// Rebuilds the drop-down from q_belmemex_ts_list_values in ascending ts_list_value order; an
        /// empty result is treated as a fatal configuration error.
        /// </summary>
        private void SetDropDownValues()
        {
            // Clearing also resets the selection to -1, which the SelectedIndex < 0 check in
            // RemoveUnwantedCaptureLengths relies on.
            this.cboxListValues.Items.Clear();

            var dataRowList = this.TestSetupDS.Tables["q_belmemex_ts_list_values"].Select(
                String.Format("ts_list_id = {0}", (int)TsListId),
                "ts_list_value ASC" // order by ts_list_value in ascending order
            );

            if (dataRowList.Length != 0)
            {
                foreach (var dataRow in dataRowList)
                {
                    double item = double.Parse(dataRow["ts_list_value"].ToString());

                    // For HiPot minimum current under ACStandard or SynchronousAcStandard, values
                    // above 60 are left out. For example, rows 20, 40, 60 and 80 produce the items
                    // 20, 40 and 60.
                    if (TsListId == ZenroLin.BelmemexTestSetupListItem.HiPotMinCurrent && testSetup.TestType == BelmemexTestTypes.ACStandard)
                    {
                        if (item <= 60) { cboxListValues.Items.Add(new TestListItem(dataRow)); }
                    }
                    else if (TsListId == ZenroLin.BelmemexTestSetupListItem.HiPotMinCurrent && testSetup.TestType == BelmemexTestTypes.SynchronousAcStandard)
                    {
                        if (item <= 60) { cboxListValues.Items.Add(new TestListItem(dataRow)); }
                    }
                    else
                    {
                        cboxListValues.Items.Add(new TestListItem(dataRow));
                    }
                }

                // Runs only after all items are added, because it removes from and selects within
                // the finished list.
                RemoveInvalidCaptureLengths();
            }
            else
            {
                Debug.Danger("TestSetupDS turned up nothing for the specified ts_list_id when populating the dropdown");
                // An empty list would leave nothing to select, so initialization is aborted here.
                throw new Exception();
            }
        }

        /// <summary>
        /// Only the CaptureWindow list is trimmed. DCInRush always loses its 1 and 5 entries, while
        /// InRush keeps each entry only when the matching Should… method returns true.
        /// </summary>
        private void RemoveInvalidCaptureLengths()
        {
            if (TsListId == ZenroLin.BelmemexTestSetupListItem.CaptureWindow && testSetup.TestType == BelmemexTestTypes.DCInRush)
            {
                RemoveUnwantedCaptureLengths(false, false);
            }

            if (TsListId == ZenroLin.BelmemexTestSetupListItem.CaptureWindow && testSetup.TestType == BelmemexTestTypes.InRush)
            {
                RemoveUnwantedCaptureLengths(
                    ShouldDisplayOneSecondCaptureLength(),
                    ShouldDisplayFiveSecondCaptureLength()
                );
            }
        }

        private void RemoveUnwantedCaptureLengths(bool displayOneSecondCapture, bool displayFiveSecondCapture)
        {
            try
            {
                List<TestListItem> dropTheseItems = new List<TestListItem>();
                // Items to drop are collected first and removed in a second loop, so the Items
                // collection is not changed while it is being enumerated.
                foreach (TestListItem item in cboxListValues.Items)
                {
                    if (!displayFiveSecondCapture)
                    {
                        if (item.ListValue == 5) { dropTheseItems.Add(item); }
                    }

                    if (!displayOneSecondCapture)
                    {
                        if (item.ListValue == 1) { dropTheseItems.Add(item); }
                    }
                }

                foreach (TestListItem item in dropTheseItems)
                {
                    cboxListValues.Items.Remove(item);
                }

                // After the Clear in SetDropDownValues nothing is selected yet, so an initial item
                // is picked here. With exactly one matching data row it is the item whose Caption
                // equals data_value; otherwise it is the first item, which requires the list to be
                // non-empty.
                if (cboxListValues.SelectedIndex < 0)
                {
                    string dataFilter = String.Format("ts_list_id = {0} AND test_type_id = {1} AND belmemex_as_sect_id={2}",
                        (int)TsListId,
                        (int)testSetup.TestType,
                        (int)testSetup.AssetSectionType
                    );

                    var dataRowList = TestSetupDS.Tables[NUM_DATA_ASSET_TABLE].Select(dataFilter);

                    if (dataRowList.Length == 1)
                    {
                        foreach (var item in cboxListValues.Items)
                        {
                            TestListItem testListItem = (TestListItem)item;
                            // Compared as text, so data_value "5" matches caption "5" but not
                            // "5.0". When no caption matches, nothing is selected and
                            // GetSelectedValue chooses later.
                            if (testListItem.Caption == dataRowList[0]["data_value"].ToString())
                            {
                                cboxListValues.SelectedItem = item;
                            }
                        }
                    }
                    else
                    {
                        cboxListValues.SelectedIndex = 0;
                    }
                }
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
                // The error is shown and then rethrown, so it propagates out of InitializeControl.
                throw;
            }
        }

        /// <summary>
        /// Reached only when TestType is InRush, so the as-cast relies on the setup then being an
        /// InRushTestSetup. A DriveOut trigger returns false whatever the channel count.
        /// ThreeChannel or SixChannel returns true only for induction or synchronous motors, and
        /// any other capture type returns false.
        /// </summary>
        private bool ShouldDisplayOneSecondCaptureLength()
        {
            var typedTestSetup = testSetup as ZenroLin.Emax.Test.InRushTestSetup;
            if (typedTestSetup.TriggerType == ZenroLin.InRushTriggerTypes.DriveOut)
            {
                return false;
            }
            else if (typedTestSetup.CaptureType == ZenroLin.InRushCaptureTypes.ThreeChannel)
            {
                return AssetTypeIsValidForSixChannel();
            }
            else if (typedTestSetup.CaptureType == ZenroLin.InRushCaptureTypes.SixChannel)
            {
                if (AssetTypeIsValidForSixChannel())
                {
                    return true;
                }
            }

            return false;
        }

        private bool ShouldDisplayFiveSecondCaptureLength()
        {
            // Five seconds requires a SixChannel capture on an induction or synchronous motor. For
            // example, ThreeChannel on an induction motor keeps 1 but removes 5.
            ZenroLin.Emax.Test.InRushTestSetup typedTestSetup = testSetup as ZenroLin.Emax.Test.InRushTestSetup;

            switch (typedTestSetup.CaptureType)
            {
                case ZenroLin.InRushCaptureTypes.SixChannel:
                    return AssetTypeIsValidForSixChannel();
                default:
                    return false;
            }
        }

        private bool AssetTypeIsValidForSixChannel()
        {
            // Only induction and synchronous motor asset types qualify; every other asset type
            // falls to default and returns false.
            switch (testSetup.SelectionIdentification.AssetType)
            {
                case belmemex.util.BelmemexAssetType.ASSET_TYPE_INDUCTION_MOTOR:
                    return true;
                case belmemex.util.BelmemexAssetType.ASSET_TYPE_SYNCHRONOUS_MOTOR:
                    return true;
                default:
                    return false;
            }
        }

        private void SetLabelText()
        {
            this.lblPoint.Text = this.GetNumDataRow()["ts_point_name"].ToString();
        }

        private DataRow GetNumDataRow()
        {
            return GetNumDataRow(this.TsListId, this.testSetup.TestType, this.testSetup.AssetSectionType);
        }

        private DataRow GetNumDataRow(ZenroLin.BelmemexTestSetupListItem tsListItem, BelmemexTestTypes testType, ZenroLin.BelmemexSectionType sectionType)
        {
            // The filter uses this control's TsListId and the test setup's current TestType and
            // AssetSectionType, the same three values EntryExists uses.
            string findThisRow = String.Format("ts_list_id = {0} AND test_type_id = {1} AND belmemex_as_sect_id={2}",
                (int)this.TsListId,
                (int)this.testSetup.TestType,
                (int)this.testSetup.AssetSectionType
            );

            DataRow[] numDataRowList = this.TestSetupDS.Tables[NUM_DATA_ASSET_TABLE].Select(findThisRow);

            // With duplicate rows the first one wins after a warning. With no rows an exception is
            // thrown, which the EntryExists check avoids during initialization.
            if (numDataRowList.Length == 1)
            {
                return numDataRowList[0];
            }
            else if (numDataRowList.Length > 1)
            {
                Debug.Warning("There was more than one entry found for the query inside of SimpleTestListItem.cs GetNumDataRow(). Returning the first entry!");
                return numDataRowList[0];
            }
            else
            {
                Debug.Danger("TestSetupDS turned up nothing for the specified ts_list_id in GetNumDataRow()");
                throw new Exception("Missing Info, SimpleTestListItem.cs::GetNumDataRow()");
            }
        }

        private void cboxListValues_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                var typedSender = sender as ComboBox;

                // SelectedItem is null after Items.Clear, so that change is ignored.
                if (typedSender.SelectedItem != null)
                {
                    var test = (TestListItem)typedSender.SelectedItem;

                    // The row is updated before subscribers are told, so a handler reading
                    // data_value sees the new value.
                    SetValueOnNumData(test);

                    RaiseSelectionChanged(test);
                }
            }
            catch (Exception ex)
            {
                // Errors here are shown but not rethrown, unlike in RemoveUnwantedCaptureLengths.
                Debug.DisplayError(ex, "");
            }
        }

        private void RaiseSelectionChanged(TestListItem item)
        {
            if (this.SelectionChanged != null)
                this.SelectionChanged(this, new SelectionChangedEventArgs(item));
        }

        private void SetValueOnNumData(TestListItem item)
        {
            // Stores the numeric ListValue, not the caption, in data_value.
            this.GetNumDataRow()["data_value"] = item.ListValue;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The DropDownList style makes the box non-editable, so every selection is one of the
        /// added TestListItem objects, which the casts in this control depend on.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SimpleTestSetupListItem));
            this.lblPoint = new System.Windows.Forms.Label();
            this.cboxListValues = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // lblPoint
            // 
            resources.ApplyResources(this.lblPoint, "lblPoint");
            this.lblPoint.Name = "lblPoint";
            // 
            // cboxListValues
            // 
            resources.ApplyResources(this.cboxListValues, "cboxListValues");
            this.cboxListValues.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboxListValues.FormattingEnabled = true;
            this.cboxListValues.Name = "cboxListValues";
            this.cboxListValues.SelectedIndexChanged += new System.EventHandler(this.cboxListValues_SelectedIndexChanged);
            // 
            // SimpleTestSetupListItem
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.cboxListValues);
            this.Controls.Add(this.lblPoint);
            this.Name = "SimpleTestSetupListItem";
            this.ResumeLayout(false);
        }

        #region Designer Variables

        private System.Windows.Forms.Label lblPoint;
        private System.Windows.Forms.ComboBox cboxListValues;
        /// <summary>
        /// Stays null unless designer components are added; Dispose checks for that case.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #endregion
    }
}
