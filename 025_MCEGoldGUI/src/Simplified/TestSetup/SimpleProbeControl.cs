/*
 * Lets the user pick the probe for one test type and asset section of a test setup. The choices
 * come from the q_belmemex_test_probe table, and the current choice is the single
 * q_belmemex_ts_probe row matching the test type and the setup's section. InitializeControl must
 * run first, since it supplies the setup and fills the list. From then on, each change of the
 * combo selection writes the chosen probe id and name back into that row. When no probe is chosen
 * yet, a "Select a Probe" entry with id -1 is listed first and is never written to the row.
 */
using System;
using System.Data;
using System.Windows.Forms;

using ZenroLin;

namespace MCEGoldGUI.Simplified.TestSetup
{
    public partial class SimpleProbeControl : UserControl
    {
        /// <summary>
        /// Combo box entry whose ToString supplies the shown text; id -1 marks the placeholder,
        /// which has no row.
        /// </summary>
        private class ProbeDropDownItem
        {
            public int ProbeId { get; private set; }
            public string ProbeName { get; private set; }
            public DataRow Row { get; private set; }

            /// <summary>
            /// A null row throws at once instead of producing an entry without an id.
            /// </summary>
            public ProbeDropDownItem(DataRow row)
            {
                if (row != null)
                {
                    this.ProbeId = Int32.Parse(row["probe_id"].ToString());
                    this.ProbeName = row["probe_name"].ToString();
                    this.Row = row;
                }
                else
                {
                    throw new NullReferenceException("Empty row when attempting to create a ProbeDropDownitem");
                }
            }
            public ProbeDropDownItem(int probeId, string probeName)
            {
                this.ProbeId = probeId;
                this.ProbeName = probeName;
                this.Row = null;
            }
            public override string ToString()
            {
                return this.ProbeName;
            }
        }

        public BelmemexTestTypes TestType { get; private set; }
        ZenroLin.ITestSetup TestSetup { get; set; }

        public SimpleProbeControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Stores the setup and test type and then refills the list, so calling this again rebuilds
        /// the control for the new setup.
        /// </summary>
        public void InitializeControl(ref ZenroLin.ITestSetup testSetup, BelmemexTestTypes testType)
        {
            this.TestSetup = testSetup;
            this.TestType = testType;

            SetupControl();
        }

        private void SetupControl()
        {
            PopulateDownValues();
            if (!SetDropDownToSelectedProbe())
            {
                // The fallback picks the placeholder when there is one. Otherwise, such as when
                // the stored id is not in the list, it picks the lowest probe id, and the
                // resulting index change writes that probe into the setup row.
                this.cboxProbes.SelectedItem = this.cboxProbes.Items[0];
            }
        }

        /// <summary>
        /// Returns true only when a stored probe id other than -1 matches an entry; setting
        /// SelectedItem fires SelectedIndexChanged, which writes the same probe back to the row.
        /// </summary>
        private bool SetDropDownToSelectedProbe()
        {
            DataRow selectedProbeRow = this.GetSelectedProbeFromSetup();
            if (selectedProbeRow == null)
            {
                return false;
            }

            int selectedProbeId = Int32.Parse(selectedProbeRow["probe_id"].ToString());

            if (selectedProbeId == -1)
            {
                return false;
            }

            foreach (Object item in this.cboxProbes.Items)
            {
                ProbeDropDownItem currentDropDownItem = item as ProbeDropDownItem;
                if (currentDropDownItem.ProbeId == selectedProbeId)
                {
                    this.cboxProbes.SelectedItem = item;
                    return true;
                }
            }

            return false;
        }

        private void PopulateDownValues()
        {
            this.cboxProbes.Items.Clear();
            DataRow selectedProbeRow = this.GetSelectedProbeFromSetup();

            // The placeholder is added before the probes so it sits at index 0, where SetupControl
            // falls back to.
            if ((selectedProbeRow == null) || (Convert.ToInt32(selectedProbeRow["probe_id"]) == -1))
            {
                this.cboxProbes.Items.Add(new ProbeDropDownItem(-1, belmemex.util.MultiLang.Translate("Select a Probe")));
            }

            // Sorting by probe_id fixes the list order, so ids 5, 2 and 9 are listed as 2, 5, 9.
            DataRow[] rgoProbeList = this.TestSetup.TestSetupDS.Tables["q_belmemex_test_probe"].Select("", "probe_id ASC");
            if (rgoProbeList.Length == 0)
            {
                return;
            }

            foreach (DataRow dr in rgoProbeList)
            {
                this.cboxProbes.Items.Add(new ProbeDropDownItem(dr));
            }
        }

        private void cboxProbes_SelectedIndexChanged(object sender, EventArgs e)
        {
            DataRow selectedProbeRow = this.GetSelectedProbeFromSetup();
            SetValueForSelectedProbe(selectedProbeRow);
        }

        /// <summary>
        /// Returns the matching row; returns null with a warning when none match, and throws when
        /// more than one matches.
        /// </summary>
        private DataRow GetSelectedProbeFromSetup()
        {
            // The filter is built from two numbers, for example "test_type_id = 5 AND
            // belmemex_as_sect_id=1".
            string filter = string.Format("test_type_id = {0} AND belmemex_as_sect_id={1}", (int)this.TestType, (int)TestSetup.AssetSectionType);
            DataRow[] results = this.TestSetup.TestSetupDS.Tables["q_belmemex_ts_probe"].Select(filter);
            if (results.Length == 1)
            {
                return results[0];
            }
            
            if (results.Length > 1)//something is very wrong
            {
                throw new Exception("Too many entries for a probe value");                
            }

            Debug.Warning("Incorrect TestSetup/Bad Test Type Id: No probe entry exists for test type: " + TestType.ToString());
            return null;
        }

        private void SetValueForSelectedProbe(DataRow row)
        {
            ProbeDropDownItem selectedItem = this.cboxProbes.SelectedItem as ProbeDropDownItem;

            //If no valid probe exists, Do not change the dataset row
            if (selectedItem.ProbeId == -1 || row == null)
            {
                return;
            }

            //update dataset row.
            row["probe_id"] = selectedItem.ProbeId;
            row["probe_name"] = selectedItem.ProbeName;
        }
    }
}
