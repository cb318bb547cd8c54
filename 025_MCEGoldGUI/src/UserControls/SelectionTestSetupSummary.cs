/*
 * Loads the test setup for a selection on a background thread and shows five results in labels.
 * InitializeControl must be called first: it stores the two business-logic objects and starts a
 * load through RefreshData. DoWork fetches the tech summary and builds an argument DataSet from
 * the rows that match, then asks testSetupBL for the setup. The completion handler discards
 * results from every worker except the most recently started one, and then DisplayTestSetupData
 * fills the labels.
 */
namespace MCEGoldGUI.UserControls
{
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Windows.Forms;
    using belmemex.util;
    using BelteDor;
    using BelteDor.AssetManager;
    using ZenroLin;

    /// <summary>
    /// This class defines that logic for displaying a summary
    /// table of the test setup for the selected asset.
    /// </summary>
    public class SelectionTestSetupSummary : UserControl
    {
        private AssetInfoBL assetInfoBL;

        private SelectionIdentifier currentSelection;

        /// <summary>
        /// The only worker whose completion may update the labels; RefreshData sets it just before
        /// each start.
        /// </summary>
        private BackgroundWorker latestWorker;

        private TestSetupBL testSetupBL;

        public SelectionTestSetupSummary()
        {
            this.InitializeComponent();

            // DoWork is wired in InitializeComponent; the completion handler is attached here in
            // code.
            this.backgroundWorker1.RunWorkerCompleted += this.bgWorker_RunWorkerCompleted;
        }

        /// <summary>
        /// Must run before any load, because DoWork dereferences assetInfoBL and testSetupBL.
        /// </summary>
        public void InitializeControl(AssetInfoBL assetInfoLogic, TestSetupBL testSetupLogic, SelectionIdentifier selection)
        {
            this.assetInfoBL = assetInfoLogic;
            this.testSetupBL = testSetupLogic;
            this.currentSelection = selection;
            this.RefreshData(this.currentSelection);
        }

        /// <summary>
        /// When backgroundWorker1 is still running, a new one-off worker runs the same DoWork, so
        /// the loads can overlap, and only the most recently started load sets the labels.
        /// </summary>
        private void RefreshData(SelectionIdentifier currentSelection)
        {
            if (!this.backgroundWorker1.IsBusy)
            {
                // latestWorker is set before RunWorkerAsync, so the completion check already sees
                // it when that worker finishes.
                this.latestWorker = this.backgroundWorker1;
                this.backgroundWorker1.RunWorkerAsync(currentSelection);
            }
            else
            {
                // A new worker is needed because calling RunWorkerAsync on a busy BackgroundWorker
                // throws InvalidOperationException.
                var subworker = new BackgroundWorker();
                this.latestWorker = subworker;
                subworker.RunWorkerCompleted += this.bgWorker_RunWorkerCompleted;
                subworker.DoWork += this.backgroundWorker1_DoWork;
                subworker.RunWorkerAsync(currentSelection);
            }
        }

        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            // Runs on a worker thread, so it reads only the argument and the logic objects and
            // does not touch any label.
            SelectionIdentifier currentSelectionArgument = (SelectionIdentifier)e.Argument;

            var dsLegacyTestSetup = this.assetInfoBL.GetBelmemexAssetSummaryList(currentSelectionArgument);
            // The selection passed in e.Argument is used for every call below as well.
            var dsTechSummary = this.assetInfoBL.GetBelmemexAssetTechSummaryList(currentSelectionArgument, true);
            // CreateArgumentDataset returns null when no rows match, and that null is passed on
            // unchanged to GetTestSetupByTestType.
            var dsArguments = this.CreateArgumentDataset(dsTechSummary);
            var ds = this.testSetupBL.GetTestSetupByTestType(currentSelectionArgument, dsArguments);
            // The completion handler reads this result; when the load was started from the UI
            // thread, that handler runs on the UI thread.
            e.Result = ds;
        }

        /// <summary>
        /// If DoWork threw, the error is reported and no labels are updated.
        /// </summary>
        private void bgWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Suppose selection X is loading on backgroundWorker1 and a second call starts a
            // subworker for Y. When X finishes, its sender is not latestWorker, so its result is
            // dropped.
            if (sender != this.latestWorker)
            {
                return;
            }

            if (e.Error != null)
            {
                Debug.DisplayError(e.Error, string.Empty);
                return;
            }

            // If Result is not a DataSet, the cast gives null; DisplayTestSetupData then fails
            // inside its try block and the error is shown.
            this.DisplayTestSetupData(e.Result as DataSet);
        }

        private void DisplayTestSetupData(DataSet testSetupDS)
        {
            // A missing table or column, or a value that fails to parse, jumps to the catch.
            // Labels set before the failure keep their new text, and later labels keep their old
            // text.
            try
            {
                // Uses the first row whose ts_nc_id is 15 and falls back to "-" when there is
                // none.
                DataRow[] drTestSetup = testSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='15'");

                if (drTestSetup.Length > 0)
                {
                    this.lblMceVoltage.Text = drTestSetup[0]["data_value"].ToString();
                }
                else
                {
                    this.lblMceVoltage.Text = "-";
                }

                // This default stays when the probe table is empty or no row passes the filter
                // below.
                this.lblProbes.Text = MultiLang.Translate("None Selected");

                if (testSetupDS.Tables["q_belmemex_ts_probe"].Rows.Count > 0)
                {
                    // Skips rows with probe_id -1 and rows with test types 12 and 22; the
                    // probe_name of the first remaining row is shown.
                    string filter = "probe_id <> -1 AND test_type_id <> '12' AND test_type_id <> '22'";

                    drTestSetup = testSetupDS.Tables["q_belmemex_ts_probe"].Select(filter);

                    if (drTestSetup.Length > 0)
                    {
                        this.lblProbes.Text = drTestSetup[0]["probe_name"].ToString();
                    }
                }

                drTestSetup = testSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id = '1'");

                if (drTestSetup.Length > 0)
                {
                    // float.Parse and int.Parse use the current culture. decimal_point gives the
                    // digit count passed to ResolutionFormatter.DecimalFormat.
                    float value = float.Parse(drTestSetup[0]["data_value"].ToString());
                    int decPt = int.Parse(drTestSetup[0]["decimal_point"].ToString());

                    this.lblCTRatio.Text = ResolutionFormatter.DecimalFormat(value, decPt);
                }
                else
                {
                    this.lblCTRatio.Text = "-";
                }

                drTestSetup = testSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id = '7'");

                if (drTestSetup.Length > 0)
                {
                    float value = float.Parse(drTestSetup[0]["data_value"].ToString());
                    int decPt = int.Parse(drTestSetup[0]["decimal_point"].ToString());

                    this.lblPTRatio.Text = ResolutionFormatter.DecimalFormat(value, decPt);
                }
                else
                {
                    this.lblPTRatio.Text = "-";
                }

                // Reads the first table by position rather than by name, matching test_type_id 16
                // together with ts_nc_id 8.
                drTestSetup = testSetupDS.Tables[0].Select("test_type_id='16' AND ts_nc_id='8'");

                if (drTestSetup.Length > 0)
                {
                    this.lblConfiguration.Text = drTestSetup[0]["ts_caption"].ToString();
                }
                else
                {
                    this.lblConfiguration.Text = "-";
                }
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, string.Empty);
            }
        }

        /// <summary>
        /// Builds a one-table DataSet of test_type_id and ref_belmemex_as_sect_id pairs from the
        /// matching tech-summary rows. Returns null when nothing matches or an error occurs.
        /// </summary>
        private DataSet CreateArgumentDataset(DataSet dsTechSummary)
        {
            DataSet ds;

            try
            {
                // Keeps rows with test type 16 or 17 in sections 1, 2, 8, 17, 18 or 24, and rows
                // with test type 18 or 17 in sections 4 or 20.
                string filter = "((test_type_id='16' or test_type_id='17') and belmemex_as_sect_id in(1,2,8,17,18,24))"
                                + " or ((test_type_id='18' or test_type_id='17') and (belmemex_as_sect_id='4' or belmemex_as_sect_id='20'))";

                DataRow[] drTechSummary = dsTechSummary.Tables[0].Select(filter);

                if (drTechSummary.Length > 0)
                {
                    string ref_belmemex_as_sect_id = drTechSummary[0]["belmemex_as_sect_id"].ToString();

                    var dt = new DataTable();

                    dt.Columns.Add("test_type_id");
                    dt.Columns.Add("ref_belmemex_as_sect_id");

                    // Copies each matching row's test type and section id; two rows (16, 1) and
                    // (18, 4) give a two-row table.
                    for (int index = 0; index <= drTechSummary.Length - 1; index++)
                    {
                        DataRow dr = dt.NewRow();
                        dr["test_type_id"] = drTechSummary[index]["test_type_id"];
                        dr["ref_belmemex_as_sect_id"] = drTechSummary[index]["belmemex_as_sect_id"];
                        dt.Rows.Add(dr);
                    }

                    ds = new DataSet();
                    ds.Tables.Add(dt);

                    return ds;
                }

                // Reached only when no tech-summary row matches the filter.
                return null;
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, string.Empty);
                return null;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components is null unless the designer created it, so it is disposed only when
            // present.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelectionTestSetupSummary));
            this.pnlAutoTestSetup = new System.Windows.Forms.FlowLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this.lblMceVoltage = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.lblProbes = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.lblCTRatio = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.lblPTRatio = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.lblConfiguration = new System.Windows.Forms.Label();
            this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.pnlAutoTestSetup.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlAutoTestSetup
            // 
            this.pnlAutoTestSetup.Controls.Add(this.label1);
            this.pnlAutoTestSetup.Controls.Add(this.lblMceVoltage);
            this.pnlAutoTestSetup.Controls.Add(this.label2);
            this.pnlAutoTestSetup.Controls.Add(this.lblProbes);
            this.pnlAutoTestSetup.Controls.Add(this.label3);
            this.pnlAutoTestSetup.Controls.Add(this.lblCTRatio);
            this.pnlAutoTestSetup.Controls.Add(this.label4);
            this.pnlAutoTestSetup.Controls.Add(this.lblPTRatio);
            this.pnlAutoTestSetup.Controls.Add(this.label5);
            this.pnlAutoTestSetup.Controls.Add(this.lblConfiguration);
            resources.ApplyResources(this.pnlAutoTestSetup, "pnlAutoTestSetup");
            this.pnlAutoTestSetup.Name = "pnlAutoTestSetup";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // lblMceVoltage
            // 
            resources.ApplyResources(this.lblMceVoltage, "lblMceVoltage");
            this.lblMceVoltage.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblMceVoltage.Name = "lblMceVoltage";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // lblProbes
            // 
            resources.ApplyResources(this.lblProbes, "lblProbes");
            this.lblProbes.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblProbes.Name = "lblProbes";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // lblCTRatio
            // 
            resources.ApplyResources(this.lblCTRatio, "lblCTRatio");
            this.lblCTRatio.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblCTRatio.Name = "lblCTRatio";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // lblPTRatio
            // 
            resources.ApplyResources(this.lblPTRatio, "lblPTRatio");
            this.lblPTRatio.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblPTRatio.Name = "lblPTRatio";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // lblConfiguration
            // 
            resources.ApplyResources(this.lblConfiguration, "lblConfiguration");
            this.lblConfiguration.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblConfiguration.Name = "lblConfiguration";
            // 
            // backgroundWorker1
            // 
            this.backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorker1_DoWork);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.pnlAutoTestSetup);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // SelectionTestSetupSummary
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox1);
            this.Name = "SelectionTestSetupSummary";
            this.pnlAutoTestSetup.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.ComponentModel.IContainer components = null;
        private FlowLayoutPanel pnlAutoTestSetup;
        private Label label1;
        private Label lblMceVoltage;
        private Label label2;
        private Label lblProbes;
        private Label label3;
        private Label lblCTRatio;
        private Label label4;
        private Label lblPTRatio;
        private Label label5;
        private Label lblConfiguration;
        /// <summary>
        /// Reused for every load that starts while it is idle; overlapping loads get their own
        /// one-off workers in RefreshData.
        /// </summary>
        private BackgroundWorker backgroundWorker1;
        private GroupBox groupBox1;

        #endregion Component Designer generated code
    }
}
