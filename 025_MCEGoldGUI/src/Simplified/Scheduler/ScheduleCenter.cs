/*
 * Shows the schedules of one selected asset and, for the schedule picked, its audit trail and a
 * composed message text. The constructor loads the schedule list at once, and selecting its first
 * row raises SelectedIndexChanged. That handler fetches the audit rows and builds the message
 * panel from the schedule's XML detail, the asset's test types and the stored message. Picking an
 * audit row replaces that panel with the audit's own message. selectedAsset is the shared state
 * every load reads; column clicks sort the schedule list through ListViewItemComparer.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using BelteDor.Agent;
using BelteDor.AssetManager;
using BelteDor.Messaging;
using BelteDor.Scheduler;
using ZenroLin;
using ZenroLin.Events;
using ZenroLin.Messaging;
using ZenroLin.Scheduler;
using ZenroLin.Simplified;
using belmemex.util;
using Message = ZenroLin.Messaging.Message;
using AssetSchedule = ZenroLin.Scheduler.AssetSchedule;
using AssetScheduleAduit = ZenroLin.Scheduler.AssetScheduleAduit;

namespace MCEGoldGUI.Simplified.Scheduler
{
    public partial class ScheduleCenter : Form, IFormStackable
    {
        //variables
        private int lastColumnSelected = 0;
        /// <summary>
        /// -1 means no column has been sorted yet, so the first click on any column, including
        /// column 0, starts ascending.
        /// </summary>
        private int sortColumn = -1;

        //properties
        public SchedulerBL SchedulerBL { get; set; }
        public AgentInfoBL AgentInfoBL { get; set; }
        public MessagesBL MessagesBL { get; set; }
        public TestSetupBL TestSetupBL { get; set; }
        /// <summary>
        /// Read by every load for the org site and UUID; HandleAssetSelectionChanged replaces it
        /// without reloading either list.
        /// </summary>
        public SelectionIdentifier selectedAsset { get; set; }

        public ScheduleCenter(SchedulerBL schedulerBL, AgentInfoBL agentInfoBL,
            MessagesBL messagesBL, TestSetupBL testSetupBL, SelectionIdentifier currentSelection)
        {
            InitializeComponent();
            this.SchedulerBL = schedulerBL;
            this.selectedAsset = currentSelection;
            this.AgentInfoBL = agentInfoBL;
            this.MessagesBL = messagesBL;
            this.TestSetupBL = testSetupBL;

            // Runs only after all properties are set, because selecting the first row here fires
            // scheduleLV_SelectedIndexChanged, which reads SchedulerBL, AgentInfoBL, MessagesBL,
            // TestSetupBL and selectedAsset.
            PopulateScheduleListView();
        }

        private void RegisterEvents()
        {
            ScheduleCreationEvents.Changed += new ScheduleCreationEventHandler(HandleScheduleCreated);
            AssetSelectionEvents.Changed += new AssetSelectedEventHandler(HandleAssetSelectionChanged);
        }

        /// <summary>
        /// get asset schedule list and populate it in list view
        /// </summary>
        public void PopulateScheduleListView()
        {
            // Appends to scheduleLV without clearing it, so HandleScheduleCreated clears both
            // lists before calling again. Any failure, including a null selectedAsset, ends in one
            // error box and keeps the rows added before it.
            try
            {
                IList<AssetSchedule> assetScheduleList = SchedulerBL.GetAsScheduleSummaryList(selectedAsset.AssetOrgSite.ToString(),
                    selectedAsset.AssetUUID.ToString(), true);
                foreach (AssetSchedule scheduleObj in assetScheduleList)
                {
                    ListViewItem item = new ListViewItem(scheduleObj.scheduleName.ToString());
                    // The stored date is reparsed and shown as MM/dd/yyyy in the invariant
                    // culture, the same form ListViewItemComparer parses back when sorting by
                    // date.
                    DateTime scheduleDate = DateTime.Parse(scheduleObj.scheduleDate.ToString());

                    item.SubItems.Add(scheduleDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture).Trim());
                    item.SubItems.Add(scheduleObj.byAgentFirstName.ToString() + " " + scheduleObj.byAgentLastName);
                    item.SubItems.Add(scheduleObj.byAgentFirstName.ToString() + " " + scheduleObj.byAgentLastName.ToString());
                    // The schedule object rides in Tag so the selection handler can read its id
                    // and message UUID.
                    item.Tag = scheduleObj;
                    scheduleLV.Items.Add(item);
                }

                if (scheduleLV.Items.Count > 0)
                {
                    // Selecting row 0 raises SelectedIndexChanged, which loads the audit list and
                    // message text; HideSelection false keeps the highlight visible after focus
                    // leaves the list.
                    scheduleLV.HideSelection = false;
                    scheduleLV.Items[0].Selected = true;
                    scheduleLV.Select();
                }
            }
            catch (Exception)
            {
                MessageBox.Show(MultiLang.Translate("Error loading schedule list"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        public void CloseFormStackable()
        {
            Close();
        }

        /// <summary>
        /// audit list view slelect item changed
        /// </summary>
        private void auditLV_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // A change of selection can raise this event once with nothing selected; the count
                // check skips that pass.
                if (auditLV.SelectedItems.Count > 0)
                {
                    AssetScheduleAduit auditObj = (AssetScheduleAduit)auditLV.SelectedItems[0].Tag;
                    // Replaces the combined section/test text built by loadMessageContent with
                    // only this audit entry's message.
                    Message message = MessagesBL.GetAuditDisplayMessage(auditObj.messageUUId);
                    messageContentLB.Text = message.Contents.ToString();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// load message contnt and audit data for the selected schedule
        /// </summary>
        private void scheduleLV_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (scheduleLV.SelectedItems.Count > 0)
                {
                    // Cleared before fetching so rows from the previously selected schedule never
                    // mix with the new ones.
                    auditLV.Items.Clear();
                    AssetSchedule scheduleObj = (AssetSchedule)scheduleLV.SelectedItems[0].Tag;
                    IList<AssetScheduleAduit> auditList = SchedulerBL.GetAssetscheduleAuditList(scheduleObj.assetScheduleId.ToString(),
                        selectedAsset.AssetOrgSite.ToString(), selectedAsset.AssetUUID.ToString());
                    // Runs before the audit loop; if it throws, it has already shown its own error
                    // box, and the catch below then clears auditLV and shows a second one.
                    loadMessageContent(scheduleObj, selectedAsset);

                    foreach (AssetScheduleAduit aduitObj in auditList)
                    {
                        //get agent detail
                        DataSet agentDs = AgentInfoBL.getBelmemexAgent(aduitObj.byAgentId);
                        ListViewItem item = new ListViewItem(aduitObj.auditStatusString.ToString());

                        // Only the first 19 characters of gmtAudit are parsed; a shorter string
                        // throws and lands in the catch.
                        string updateDateStr = BelmemexTimeZoneInformation.FormatDisplayDateTime(
                            DateTime.Parse(aduitObj.gmtAudit.Substring(0, 19)));
                        item.SubItems.Add(updateDateStr);
                        // Expects at least one agent row; an unknown agent id throws, and the
                        // audit list is then cleared.
                        item.SubItems.Add(agentDs.Tables["q_belmemex_belmemex_agent"].Rows[0]["logon"].ToString());
                        item.Tag = aduitObj;
                        auditLV.Items.Add(item);
                    }
                }
            }
            catch (Exception)
            {
                auditLV.Items.Clear();
                MessageBox.Show(MultiLang.Translate("Error loading schedule audit list"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// populate message content
        /// </summary>
        /// <param name="schedule"></param>
        private void loadMessageContent(AssetSchedule schedule, SelectionIdentifier currentAsset)
        {
            try
            {
                // Built as this header line, then one indented "  section test" line per matched
                // action, a blank line, and finally the stored message after its label.
                string messageBody = MultiLang.Translate("Assigned Section/Test:");
                DataSet testTypeByAssetDs = TestSetupBL.GetBelmeMexTestTypesByAsset(currentAsset.AssetOrgSite.ToString(),
                    currentAsset.AssetUUID.ToString());
                DataSet scheduleDs = SchedulerBL.getAssetScheduleList(schedule.assetScheduleId.ToString());
                DataSet scheduleActionDs = getActionAssignedDS(scheduleDs);

                // Each action from the schedule's XML detail is matched on tech class, test type
                // and section ids against the asset's test types; an action with no match or more
                // than one match adds no line.
                foreach (DataRow dr in scheduleActionDs.Tables["actions"].Rows)
                {
                    string query = "belmemex_tech_class_id = '" + dr["belmemex_tech_class_id"] + "' AND " +
                        "test_type_id = '" + dr["test_type_id"] + "' AND " +
                        "belmemex_as_sect_id = '" + dr["belmemex_as_sect_id"] + "'";
                    DataRow[] result = testTypeByAssetDs.Tables["q_belmemex_test_type_by_asset_id"].Select(query);

                    if (result.Length == 1)
                    {
                        //construct the message
                        string belmemexAsSectName = result[0]["belmemex_as_sect_name"].ToString();
                        string testName = result[0]["test_name"].ToString();
                        messageBody += Environment.NewLine + "  " + belmemexAsSectName + " " + testName;
                    }
                }
                Message msgObj = new Message();
                msgObj = MessagesBL.GetAuditDisplayMessage(schedule.messageUUId);
                messageContentLB.Text = messageBody + Environment.NewLine + Environment.NewLine +
                    MultiLang.Translate("Message: ") + msgObj.Contents;
            }
            catch (Exception ex)
            {
                MessageBox.Show(MultiLang.Translate("Error loading message content"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                throw ex;
            }
        }

        /// <summary>
        /// Turns the schedule_detail XML in the first row of q_belmemex_as_schedule into a DataSet
        /// whose tables follow the XML elements; loadMessageContent reads its actions table. An
        /// empty result table throws on Rows[0].
        /// </summary>
        private DataSet getActionAssignedDS(DataSet ds)
        {
            byte[] byteArray;
            //create memory stream
            ASCIIEncoding asciiEnc = new ASCIIEncoding();
            MemoryStream ms = new MemoryStream();
            BinaryWriter binaryWriter = new BinaryWriter(ms);

            //get asset schedule xml string and convert to memory stream
            byteArray = asciiEnc.GetBytes(ds.Tables["q_belmemex_as_schedule"].Rows[0]["schedule_detail"].ToString());
            ms.Write(byteArray, 0, byteArray.Length);
            // Rewound so the reader starts at the first byte just written.
            ms.Position = 0;

            //construct dataset
            DataSet rtnDs = new DataSet();
            XmlReaderSettings readerSettings = new XmlReaderSettings();
            // A document carrying a DTD makes the reader throw, and with no resolver no external
            // resource is fetched.
            readerSettings.DtdProcessing = DtdProcessing.Prohibit;
            readerSettings.XmlResolver = null;
            rtnDs.ReadXml(XmlReader.Create(ms, readerSettings));
            return rtnDs;
        }

        /// <summary>
        /// Only records the new asset; the lists already shown stay as they are until the next
        /// reload.
        /// </summary>
        public void HandleAssetSelectionChanged(object sender, AssetSelectedChangedEventArgs e)
        {
            SelectionIdentifier selectAsset = new SelectionIdentifier();

            try
            {
                selectAsset.AssetUUID = e.Asset.AssetUUID;
                selectAsset.AssetOrgSite = e.Asset.AssetOrgSite;
                this.selectedAsset = selectAsset;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public void HandleScheduleCreated(object sender, ScheduleCreationEventArgs e)
        {
            try
            {
                // Matched on UUID alone, without comparing the org site. Both lists are cleared
                // because PopulateScheduleListView only appends.
                if (e.SelectedAsset.AssetUUID == selectedAsset.AssetUUID)
                {
                    scheduleLV.Items.Clear();
                    auditLV.Items.Clear();
                    PopulateScheduleListView();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// sort the list view based on the column
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void scheduleLV_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Clicking a new column starts ascending; clicking the same column again flips between
            // ascending and descending.
            if (e.Column != sortColumn)
            {
                // Set the sort column to the new column.
                sortColumn = e.Column;
                // Set the sort order to ascending by default.
                scheduleLV.Sorting = SortOrder.Ascending;
            }
            else
            {
                // Determine what the last sort order was and change it.
                if (scheduleLV.Sorting == SortOrder.Ascending)
                    scheduleLV.Sorting = SortOrder.Descending;
                else
                    scheduleLV.Sorting = SortOrder.Ascending;
            }

            // Call the sort method to manually sort.
            scheduleLV.Sort();
            // Set the ListViewItemSorter property to a new ListViewItemComparer
            // object.
            this.scheduleLV.ListViewItemSorter = new ListViewItemComparer(e.Column,
                scheduleLV.Sorting);
        }
    }

    /// <summary>
    /// Orders ListView rows by one subitem column, comparing the texts as dates when both parse and
    /// as culture-sensitive strings otherwise.
    /// </summary>
    class ListViewItemComparer : IComparer
    {
        private int col;
        private SortOrder order;
        public ListViewItemComparer()
        {
            col = 0;
            order = SortOrder.Ascending;
        }
        public ListViewItemComparer(int column, SortOrder order)
        {
            col = column;
            this.order = order;
        }
        public int Compare(object x, object y)
        {
            int returnVal;
            // If either text fails to parse as a date, that pair is compared as strings, so name
            // and agent columns sort alphabetically while the date column sorts by calendar,
            // putting a later year after an earlier one even when its month text is smaller.
            try //try to sort list as date
            {
                DateTime stringX = DateTime.Parse(((ListViewItem)x).SubItems[col].Text, CultureInfo.InvariantCulture);
                DateTime stringY = DateTime.Parse(((ListViewItem)y).SubItems[col].Text, CultureInfo.InvariantCulture);
                returnVal = DateTime.Compare(stringX, stringY);
            }
            catch //sort list as string
            {
                // Specify the sort order based on the ListViewItemComparer object.
                returnVal = String.Compare(((ListViewItem)x).SubItems[col].Text, ((ListViewItem)y).SubItems[col].Text);
            }

            // Ascending and None leave the comparison as it is.
            if (order == SortOrder.Descending)
                // Multiply by -1 because when the order is descending, the return value should be multiplied by -1.
                returnVal *= -1;

            return returnVal;
        }
    }
}
