/*
 * A Windows Forms view of the messages attached to one selected asset: a sortable list on one side
 * of a split container, and the chosen message's text, header labels and attachments on the other.
 * Messages are fetched through messagesBL, stripped of NC, Maintenance and WorkOrder types, sorted
 * oldest first by creation date and rendered as rows whose Tag holds the Message. The type combo
 * box, the global refresh event and the asset-selection event all clear the rows and refill them
 * with the combo's current type value, replacing the list field each time. Selecting a row loads
 * that message's notes DataSet, which fills the content box, the asset-section and test-type
 * labels, and the attachment combo. The open and save buttons fetch the chosen attachment's blob.
 * The two static event subscriptions made in the constructor are removed only by
 * CloseFormStackable.
 */
namespace MCEGoldGUI.Simplified.Messaging
{
    using BelteDor.Messaging;
    using ZenroLin;
    using ZenroLin.AssetManager;
    using ZenroLin.Events;
    using ZenroLin.Messaging;
    using ZenroLin.Simplified;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.IO;
    using System.Linq;
    using System.Windows.Forms;

    using belmemex.util;
    using Message = ZenroLin.Messaging.Message;
    using MCEGoldGUI.Simplified.Scheduler;

    public class MessageCenter : BelmemexForm, IFormStackable
    {
        /// <summary>
        /// Holds the most recently fetched, filtered and date-sorted messages; every reload
        /// replaces it rather than merging into it.
        /// </summary>
        private IList<Message> list = new List<Message>();
        private MessagesBL messagesBL;
        /// <summary>
        /// The asset whose messages are shown; HandleMessageListRefresh compares its AssetUUID, and
        /// HandleAssetSelectionChanged replaces it.
        /// </summary>
        private SelectionIdentifier selectedAsset;
        private System.Windows.Forms.SplitContainer messagesContainer;
        private System.Windows.Forms.ListView messagesListView;
        private System.Windows.Forms.ColumnHeader dateCreatedCol;
        private System.Windows.Forms.Label agentNameValLB;
        private System.Windows.Forms.ColumnHeader subjectLVCol;
        private System.Windows.Forms.ColumnHeader userNameLVCol;
        private System.Windows.Forms.ColumnHeader assetTypeLVCol;
        private System.Windows.Forms.ColumnHeader messageTypeLVCol;
        private System.Windows.Forms.Panel messageHeaderPNL;
        private System.Windows.Forms.Label agentLB;
        private System.Windows.Forms.Label subjectLB;
        private System.Windows.Forms.Label subjectValLB;
        private System.Windows.Forms.ComboBox messageTypesCB;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ColumnHeader attachmentCOL;
        private ImageList imageList1;
        private Label attachmentLB;
        private ComboBox attachmentCB;
        private Button saveAttachementBT;
        private Button openAttachementBT;
        private Label testTypeLB;
        private Label assetSectionLB;
        private Label testTypeValueLb;
        private Label assetSectionValueLB;
        private System.Windows.Forms.TextBox messageContentRTB;
        /// <summary>
        /// Index of the last clicked column; starting at -1 makes the first click on any column,
        /// including column 0, count as a new column and sort ascending.
        /// </summary>
        private int sortColumn = -1;
        private System.ComponentModel.IContainer components = null;

        public MessageCenter(MessagesBL messagesBL, SelectionIdentifier currentSelection)
        {
            this.InitializeComponent();
            this.messagesBL = messagesBL;
            this.messagesContainer.Paint += new PaintEventHandler(this.messagesContainer_Paint);
            this.selectedAsset = currentSelection;
            // The first fetch uses the same value as the first combo entry, which
            // initializeMessageTypeComboBox later selects, so the initial rows match the initial
            // combo selection.
            string messageTypeID = string.Empty;
            try
            {
                list = GetMessagesList(selectedAsset, messageTypeID);
                // DateCreated is turned into text and parsed back with DateTime.Parse, both using
                // the current culture, then ordered ascending so the oldest message comes first.
                list = list.OrderBy(e => DateTime.Parse(e.DateCreated.ToString())).ToList();
                messageTypeID = initializeMessageTypeComboBox(list);
                PopulateMessageList(selectedAsset, list);
                // Runs after the rows exist; selecting row 0 raises SelectedIndexChanged, which
                // loads that message's content and attachments.
                this.initialzieListViewAndMessageSelection(messagesListView);
                // Registration comes last, so setting SelectedIndex to 0 inside
                // initializeMessageTypeComboBox does not trigger comboBoxIndexChanged and fetch a
                // second time.
                RegisterEvents();
            }
            catch (Exception ex)
            {
                // Any failure in the load sequence leaves the form open with whatever was filled
                // before the exception.
                MessageBox.Show(MultiLang.Translate("Error Loading Message Center"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                Debug.DisplayError(ex, "");
            }
        }

        /// <summary>
        /// With no rows, nothing is selected and the subject and agent value labels keep their
        /// designer visibility.
        /// </summary>
        private void initialzieListViewAndMessageSelection(ListView messageLV)
        {
            if (messageLV.Items.Count > 0)
            {
                messageLV.Items[0].Selected = true;
                subjectValLB.Visible = true;
                agentNameValLB.Visible = true;
            }
        }

        private void RegisterEvents()
        {
            // Both are static events, so the form stays subscribed and reachable through them
            // until UnRegisterEvents runs.
            MessageControllerEvents.Refresh += new MessageCotrollerEventHandler(HandleMessageListRefresh);
            AssetSelectionEvents.Changed += new AssetSelectedEventHandler(HandleAssetSelectionChanged);
            messageTypesCB.SelectedIndexChanged += new EventHandler(comboBoxIndexChanged);
        }

        /// <summary>
        /// Clears the rows and refetches for the chosen type; an exception is shown and then
        /// rethrown to the event dispatcher.
        /// </summary>
        private void comboBoxIndexChanged(object sender, EventArgs e)
        {
            this.messagesListView.Items.Clear();
            // A type entry's Value is an int, so an entry holding 3 passes "3" to GetMessagesList,
            // while the "View all messages" entry passes its string value unchanged.
            ComboBoxItem selected = (ComboBoxItem)this.messageTypesCB.SelectedItem;
            string messageTypeId = selected.Value.ToString();
            try
            {
                list = GetMessagesList(selectedAsset, messageTypeId);
                list = list.OrderBy(e1 => DateTime.Parse(e1.DateCreated.ToString())).ToList();
                PopulateMessageList(selectedAsset, list);
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "In comboBoxIndexChanged");
                throw;
            }
        }

        private void UnRegisterEvents()
        {
            // Removal works with new delegate instances because delegates compare equal when
            // target and method match.
            MessageControllerEvents.Refresh -= new MessageCotrollerEventHandler(HandleMessageListRefresh);
            AssetSelectionEvents.Changed -= new AssetSelectedEventHandler(HandleAssetSelectionChanged);
        }

        /// <summary>
        /// Builds the combo: first the "View all messages" entry, then one entry per enum member
        /// that occurs in the given list, in Enum.GetValues order. Types removed by
        /// filterMessageList never get an entry. Returns the selected entry's value, which is
        /// always the first entry's.
        /// </summary>
        private string initializeMessageTypeComboBox(IList<Message> list)
        {
            ComboBoxItem viewAllItem = new ComboBoxItem();
            viewAllItem.Text = MultiLang.Translate("View all messages");
            viewAllItem.Value = "";
            messageTypesCB.Items.Add(viewAllItem);
            try
            {
                Array types = System.Enum.GetValues(typeof(BelmemexMessageTypes));

                foreach (BelmemexMessageTypes typeId in types)
                {
                    IList<Message> filteredList = list.Where(e => e.MessageType == typeId).ToList();
                    if (filteredList.Count > 0)
                    {
                        var item = new ComboBoxItem();
                        // The display text is taken from the first matching message's
                        // MessageTypeName, not from the enum member name.
                        item.Text = filteredList[0].MessageTypeName;
                        // Stored as an int so that ToString later produces the numeric id
                        // GetAssetMessages receives.
                        item.Value = Convert.ToInt32(filteredList[0].MessageType);
                        messageTypesCB.Items.Add(item);
                    }
                }
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "In initializeMessageTypeComboBox");
                throw;
            }

            this.messageTypesCB.SelectedIndex = 0;
            ComboBoxItem selected = (ComboBoxItem)messageTypesCB.SelectedItem;
            string messageTypeId = selected.Value.ToString();
            return messageTypeId;
        }

        private void messagesListView_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Clearing the rows also raises this event with no selection, and in that case the
                // content pane is left unchanged.
                if (messagesListView.SelectedItems.Count > 0)
                {
                    // Tag carries the Message set in PopulateMessageList.
                    var message = (Message)messagesListView.SelectedItems[0].Tag;
                    PopulateMessageContent(message.MessageUUId.ToString());
                    this.agentNameValLB.Text = message.AgentLastName;
                    this.subjectValLB.Text = message.Subject;
                    loadAttachmentsComboBox(message.MessageUUId.ToString());
                }
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "In messageListView_SelectedIndexChanged");
                throw;
            }
        }

        /// <summary>
        /// Clears the previous message's attachments, then shows the combo, both buttons and the
        /// label together only when the blob list table exists and has rows. Each row becomes an
        /// entry with the file name as text. Returns true in that case and false when the four
        /// controls are hidden.
        /// </summary>
        private bool loadAttachmentsComboBox(string messageId)
        {    
            attachmentCB.ResetText();
            attachmentCB.Items.Clear();
            MessageBlob blob = new MessageBlob();
            DataSet me = messagesBL.GetMessageNotes(messageId);
            // DataTableCollection's string indexer returns null for a missing table name, so a
            // missing table is handled like an empty one.
            if ((me.Tables["q_belmemex_msg_blob_data_list"] != null) 
                && (me.Tables["q_belmemex_msg_blob_data_list"].Rows.Count > 0))
            {
                attachmentCB.Visible = true;
                openAttachementBT.Visible = true;
                saveAttachementBT.Visible = true;
                attachmentLB.Visible = true;
                foreach (DataRow row in me.Tables["q_belmemex_msg_blob_data_list"].Rows)
                {
                    var item = new ComboBoxItem();
                    item.Text = row["name"].ToString();
                    // The blob id string stored here is what the open and save handlers pass to
                    // GetMessageBlobData.
                    item.Value = row["msg_blob_data_id"].ToString();
                    attachmentCB.Items.Add(item);
                }
            }
            else
            {
                attachmentCB.Visible = false;
                openAttachementBT.Visible = false;
                saveAttachementBT.Visible = false;
                attachmentLB.Visible = false;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Loads the message's notes DataSet, updates the header labels through
        /// GetAssetSectionTestTypeString, and shows data_value from the first q_belmemex_msg row.
        /// </summary>
        private void PopulateMessageContent(string messageId)
        {
            string assetSectionTestType;
            DataSet me = messagesBL.GetMessageNotes(messageId);
            assetSectionTestType = GetAssetSectionTestTypeString(me);
            // An empty q_belmemex_msg table makes Rows[0] throw, and the selection handler reports
            // the exception and rethrows it.
            this.messageContentRTB.Text = me.Tables["q_belmemex_msg"].Rows[0]["data_value"].ToString();
        }

        /// <summary>
        /// Hides all four header labels first, so a message without those values shows none of
        /// them. Then, for each q_belmemex_msg_chr_data row with a non-empty data_value, it looks
        /// up the matching msg_value_list row. Type id "1" fills the asset-section pair, "2" fills
        /// the test-type pair, and other ids are skipped.
        /// </summary>
        private string GetAssetSectionTestTypeString(DataSet messageInfo)
        {
            string AssetSectionTestType = "";
            assetSectionValueLB.Visible = false;
            testTypeValueLb.Visible = false;
            assetSectionLB.Visible = false;
            testTypeLB.Visible = false;
            foreach (DataRow row in messageInfo.Tables["q_belmemex_msg_chr_data"].Rows)
            {
                try
                {
                    string msgTypeId = row["belmemex_msg_nc_type_id"].ToString();
                    string  msgValId = row["data_value"].ToString();
                    if (msgValId != "")
                    {
                        // Single quotes are doubled for DataTable.Select literals; a value O'Neil
                        // becomes 'O''Neil' in the expression.
                        string filterString = "belmemex_msg_nc_type_id = '" + msgTypeId.Replace("'", "''") + "' AND msg_value_id = '" + msgValId.Replace("'", "''") + "'";
                        DataRow[] selectedMsgs = messageInfo.Tables["msg_value_list"].Select(filterString); 
                        if (msgTypeId == "1")
                        {
                            assetSectionLB.Visible = true;
                            assetSectionValueLB.Visible = true;
                            // If no msg_value_list row matches, selectedMsgs[0] throws; the catch
                            // below displays it and rethrows.
                            assetSectionValueLB.Text = selectedMsgs[0]["msg_value"].ToString();
                        }
                        else if (msgTypeId == "2")
                        {
                            testTypeLB.Visible = true;
                            testTypeValueLb.Visible = true;
                            testTypeValueLb.Text = selectedMsgs[0]["msg_value"].ToString();
                        }
                    }
                }
                catch (Exception ex)
                {
                    Debug.DisplayError(ex, "in GetAssetSectionTestTypeString");
                    throw;
                }
            }
            return AssetSectionTestType;
        }

        /// <summary>
        /// Reacts only when the event's AssetUUID matches the shown asset, and keeps the combo's
        /// current type filter.
        /// </summary>
        private void HandleMessageListRefresh(object sender, MessageCotrollerEventArgs e)
        {
            if (e.SelectedAsset.AssetUUID == this.selectedAsset.AssetUUID)
            {
                this.messagesListView.Items.Clear();
                ComboBoxItem selected = (ComboBoxItem)this.messageTypesCB.SelectedItem;
                string messageTypeId = selected.Value.ToString();

                this.list = this.GetMessagesList(this.selectedAsset, messageTypeId);
                list = this.list.OrderBy(e1 => DateTime.Parse(e1.DateCreated.ToString())).ToList();
                this.PopulateMessageList(this.selectedAsset, this.list);
            }
        }

        /// <summary>
        /// Accepts any asset without comparing UUIDs, rebuilds selectedAsset from the event's org
        /// site, type and UUID, and refetches with the current type filter. The combo entries built
        /// at construction are kept.
        /// </summary>
        private void HandleAssetSelectionChanged(object sender, AssetSelectedChangedEventArgs e)
        {
            this.selectedAsset = new SelectionIdentifier(e.Asset.AssetOrgSite, e.Asset.AssetType, e.Asset.AssetUUID);
            ComboBoxItem selected = (ComboBoxItem)this.messageTypesCB.SelectedItem;
            string messageTypeId = selected.Value.ToString();
            this.messagesListView.Items.Clear();
            this.list = this.GetMessagesList(this.selectedAsset, messageTypeId);
            list = this.list.OrderBy(e1 => DateTime.Parse(e1.DateCreated.ToString())).ToList();
            // PopulateMessageList renders only its list argument, so the identifier built here
            // does not change the rows.
            this.PopulateMessageList(new SelectionIdentifier(e.Asset.AssetOrgSite, e.Asset.AssetUUID), this.list);
        }

        private void PopulateMessageListByMessageTypeId(SelectionIdentifier selection)
        {
            IList<Message> tmpList = new List<Message>();
        }

        /// <summary>
        /// Passes the asset UUID as a string, the org site and the type id to messagesBL, then
        /// removes the excluded types.
        /// </summary>
        private IList<Message> GetMessagesList(SelectionIdentifier selection, string messageTypeId)
        {
            IList<Message> tmpList = new List<Message>();
            tmpList = messagesBL.GetAssetMessages(selection.AssetUUID.ToString(), selection.AssetOrgSite, messageTypeId);
            tmpList = filterMessageList(tmpList);
            return tmpList;
        }

        /// <summary>
        /// Appends rows without clearing, so callers clear the ListView first. The item text stays
        /// empty and shows only the paperclip image. The sub-items fill the remaining five columns
        /// in the order declared in InitializeComponent. Each row costs one GetMessageNotes call
        /// through hasAttachment.
        /// </summary>
        private void PopulateMessageList(SelectionIdentifier selection, IList<Message> list)
        {
            try
            {
                foreach (Message msg in list)
                {
                    ListViewItem row = new ListViewItem();
                    if (hasAttachment(msg))
                    {
                        // Index 0 is the only image in imageList1, the paperclip icon.
                        row.ImageIndex = 0;
                    }
                    row.SubItems.Add(msg.DateCreated.ToShortDateString());
                    row.SubItems.Add(msg.Subject);
                    row.SubItems.Add(msg.AgentFirstName + " " + msg.AgentLastName);
                    row.SubItems.Add(msg.AssetType);
                    row.SubItems.Add(msg.MessageTypeName);
                    row.Tag = msg;
                    this.messagesListView.Items.Add(row);
                }
            }
            catch (Exception ex)
            {
                // An exception stops the loop, but the rows already added stay in the list.
                Debug.DisplayError(ex, "");
            }
        }

        /// <summary>
        /// Applies the same test as loadAttachmentsComboBox: the blob list table exists and has at
        /// least one row.
        /// </summary>
        private bool hasAttachment (Message msg)
        {
            DataSet me = messagesBL.GetMessageNotes(msg.MessageUUId.ToString());
            if ((me.Tables["q_belmemex_msg_blob_data_list"] != null) 
                && (me.Tables["q_belmemex_msg_blob_data_list"].Rows.Count > 0))
            {
                return true;
             }
            return false;  
         }

        /// <summary>
        /// Same selection rule as initializeMessageTypeComboBox, but Value holds the enum itself,
        /// so ToString yields the member name rather than the numeric id.
        /// </summary>
        private void addAvailableMessageTypesToComboBox(IList<Message> list)
        {
            Array types = System.Enum.GetValues(typeof(BelmemexMessageTypes));
            foreach (BelmemexMessageTypes typeId in types)
            {
                IList<Message> filteredList = list.Where(e => e.MessageType == typeId).ToList();
                if (filteredList.Count > 0)
                {
                    var item = new ComboBoxItem();
                    item.Text = filteredList[0].MessageTypeName;
                    item.Value = filteredList[0].MessageType;
                    this.messageTypesCB.Items.Add(item);
                }
            }
        }

        /// <summary>
        /// Drops NC, Maintenance and WorkOrder messages and keeps the order of the rest.
        /// </summary>
        private IList<Message> filterMessageList(IList<Message> list)
        {
            IList<Message> filteredList = list.Where(e => (e.MessageType != BelmemexMessageTypes.NC &&
                                                              e.MessageType != BelmemexMessageTypes.Maintenance &&
                                                              e.MessageType != BelmemexMessageTypes.WorkOrder)
                                                              ).ToList();
            return filteredList;
        }

        //// Paint the drag handle (three small circles in the middle of the splitter bar)
        public void messagesContainer_Paint(object sender, PaintEventArgs e)
        {
            var s = sender as SplitContainer;
            Point[] pt = new Point[3]; // three circles
            int wh = s.Width;
            int ht = s.Height;
            int sd = s.SplitterDistance;
            int sw = s.SplitterWidth;

            /* I calculate the center of the splitter bar and then use that to
             * calculate the center of each of the three circles. The circles
             * are spaced 10 px apart along the bar. */
            if (s.Orientation == Orientation.Horizontal)
            {
                // Horizontal bar, for example Width 400, SplitterDistance 150 and SplitterWidth 4:
                // the centre is (200,152) and the other dots are (190,152) and (210,152).
                pt[0] = new Point(wh / 2, sd + sw / 2);
                pt[1] = new Point(pt[0].X - 10, pt[0].Y);
                pt[2] = new Point(pt[0].X + 10, pt[0].Y);
            }
            else
            {
                // Vertical bar, for example Height 300 with the same distance and width:
                // (152,150), (152,140) and (152,160).
                pt[0] = new Point(sd + sw / 2, ht / 2);
                pt[1] = new Point(pt[0].X, pt[0].Y - 10);
                pt[2] = new Point(pt[0].X, pt[0].Y + 10);
            }
            /* With the circle center positions established, I set an offset
             * of 2 px (intentionally not wanting a nice even 3) and then paint
             * a ControlDark colored ellipse. I then offset the positions by 1px
             * in both directions and paint an identically sized ControlLight
             * solid elipse over the original. This gives the appearance of a
             * raised effect. */
            foreach (Point p in pt)
            {
                Point p1 = p;
                // For centre (200,152), the dark 3x3 square starts at (198,150) and the light one
                // at (199,151).
                p1.Offset(-2, -2);
                e.Graphics.FillEllipse(SystemBrushes.ControlDark,
                     new Rectangle(p1, new Size(3, 3)));
                p1.Offset(1, 1);
                e.Graphics.FillEllipse(SystemBrushes.ControlLight,
                     new Rectangle(p1, new Size(3, 3)));
            }
        }

        /// <summary>
        /// Appends rows for the current list field without fetching or clearing; the combo value
        /// read here is not passed on.
        /// </summary>
        private void AssetSelectionChanged(Asset newAsset)
        {
            ComboBoxItem selected = (ComboBoxItem)this.messageTypesCB.SelectedItem;
            string messageTypeId = selected.Value.ToString();
            this.PopulateMessageList(new SelectionIdentifier(newAsset.AssetOrgSite, newAsset.AssetUUID), this.list);
        }

        public void CloseFormStackable()
        {
            // Unsubscribing before Close drops the static event references to this form.
            this.UnRegisterEvents();
            Close();
        }

        /// <summary>
        /// Proposes the blob's own file name, writes BlobData through a BinaryWriter, and closes
        /// it. Cancelling the dialog writes nothing. File.Create replaces an existing file of the
        /// same name.
        /// </summary>
        private void saveFileToLocal (MessageBlob mb)
        {
            SaveFileDialog sf = new SaveFileDialog();
            sf.FileName = mb.FileName;
            sf.Filter = MultiLang.Translate("All files (*.*)") + "|*.*";
            sf.Title = MultiLang.Translate("Save File As");
            sf.RestoreDirectory = true;

            if (sf.ShowDialog() == DialogResult.OK)
            {
                string saveToFile = sf.FileName;
                FileStream stream = System.IO.File.Create(saveToFile);
                BinaryWriter writer = new BinaryWriter(stream);
                writer.Write(mb.BlobData);
                writer.Close();
            }
        }

        private void openAttachementFile(MessageBlob mb)
        {
            // the attachment is written to the user's documents folder
            string path = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

            // GetFileName removes any directory part from the stored name, so the file always
            // lands directly in the documents folder.
            string fileName = Path.GetFileName(mb.FileName);
            string filePath = Path.Combine(path, fileName);
            int copy = 1;
            while (System.IO.File.Exists(filePath))
            {
                // Tries numbered names until one is free; if report.pdf exists, it tries "report
                // (1).pdf", then "report (2).pdf".
                filePath = Path.Combine(path, Path.GetFileNameWithoutExtension(fileName) + " (" + copy++ + ")" + Path.GetExtension(fileName));
            }

            // File.Create leaves the file open for writing, so we need to store a reference to it
            FileStream stream = System.IO.File.Create(filePath);

            // Now the file can be filled
            BinaryWriter writer = new BinaryWriter(stream);
            writer.Write(mb.BlobData);
            // Closing the writer also closes the FileStream, so the file is released before
            // another program opens it.
            writer.Close();

            System.Diagnostics.Process opener = new System.Diagnostics.Process();
            // The target is the written document itself, started with the Open verb.
            opener.StartInfo.FileName = filePath;
            opener.StartInfo.Verb = "Open";
            opener.StartInfo.CreateNoWindow = true;
            opener.Start();
        }

        /// <summary>
        /// Fetches the selected attachment's blob by id and opens it; with nothing selected in the
        /// combo, it shows an information box instead.
        /// </summary>
        private void openAttachementBT_Click(object sender, EventArgs e)
        {
            ComboBoxItem selection = (ComboBoxItem)this.attachmentCB.SelectedItem;
            if (selection != null)
            {
                string blobDataId = selection.Value.ToString();
                MessageBlob blob = new MessageBlob();
                blob = messagesBL.GetMessageBlobData(blobDataId);
                openAttachementFile(blob);
            }
            else
            {
                MessageBox.Show(MultiLang.Translate("Please select an attachment"), MultiLang.Translate("Select attachment"), MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same selection rule as the open button, but the blob is written to a location the user
        /// chooses.
        /// </summary>
        private void saveAttachementBT_Click(object sender, EventArgs e)
        {
            ComboBoxItem selection = (ComboBoxItem)this.attachmentCB.SelectedItem;
            if (selection != null)
            {
                string blobDataId = selection.Value.ToString();
                MessageBlob blob = new MessageBlob();
                blob = messagesBL.GetMessageBlobData(blobDataId);
                saveFileToLocal(blob);
            }
            else
            {
                MessageBox.Show(MultiLang.Translate("Please select an attachment"), MultiLang.Translate("Select attachment"), MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        // Determine whether the column is the same as the last column clicked.
        private void messagesListView_ColumnClick(object sender, ColumnClickEventArgs e)
       {
            // Setting ListViewItemSorter in WinForms also re-sorts the items, so the comparer for
            // the clicked column and direction applies at the end of this handler.
            if (e.Column != sortColumn)
            {
                // Set the sort column to the new column.
                sortColumn = e.Column;
                // Set the sort order to ascending by default.
                this.messagesListView.Sorting = SortOrder.Ascending;
            }
            else
            {
                // Determine what the last sort order was and change it.
                if (this.messagesListView.Sorting == SortOrder.Ascending)
                    this.messagesListView.Sorting = SortOrder.Descending;
                else
                    this.messagesListView.Sorting = SortOrder.Ascending;
            }

            // Call the sort method to manually sort.
            messagesListView.Sort();
            // Set the ListViewItemSorter property to a new ListViewItemComparer
            // object.
            this.messagesListView.ListViewItemSorter = new ListViewItemComparer(e.Column, messagesListView.Sorting);
        }

        /// <summary>
        /// components owns imageList1; event subscriptions are not undone here, only in
        /// CloseFormStackable.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates every control, so it must run before any field is used. Text, position and size
        /// come from resources keyed by control name. It wires the column-click, row-selection and
        /// button-click handlers; the splitter Paint handler is added in the constructor
        /// afterwards.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MessageCenter));
            this.messagesContainer = new System.Windows.Forms.SplitContainer();
            this.saveAttachementBT = new System.Windows.Forms.Button();
            this.openAttachementBT = new System.Windows.Forms.Button();
            this.attachmentLB = new System.Windows.Forms.Label();
            this.attachmentCB = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.messageTypesCB = new System.Windows.Forms.ComboBox();
            this.messagesListView = new System.Windows.Forms.ListView();
            this.attachmentCOL = new System.Windows.Forms.ColumnHeader();
            this.dateCreatedCol = new System.Windows.Forms.ColumnHeader();
            this.subjectLVCol = new System.Windows.Forms.ColumnHeader();
            this.userNameLVCol = new System.Windows.Forms.ColumnHeader();
            this.assetTypeLVCol = new System.Windows.Forms.ColumnHeader();
            this.messageTypeLVCol = new System.Windows.Forms.ColumnHeader();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.messageHeaderPNL = new System.Windows.Forms.Panel();
            this.testTypeValueLb = new System.Windows.Forms.Label();
            this.assetSectionValueLB = new System.Windows.Forms.Label();
            this.testTypeLB = new System.Windows.Forms.Label();
            this.assetSectionLB = new System.Windows.Forms.Label();
            this.subjectValLB = new System.Windows.Forms.Label();
            this.agentLB = new System.Windows.Forms.Label();
            this.subjectLB = new System.Windows.Forms.Label();
            this.agentNameValLB = new System.Windows.Forms.Label();
            this.messageContentRTB = new System.Windows.Forms.TextBox();
            ((System.ComponentModel.ISupportInitialize)(this.messagesContainer)).BeginInit();
            this.messagesContainer.Panel1.SuspendLayout();
            this.messagesContainer.Panel2.SuspendLayout();
            this.messagesContainer.SuspendLayout();
            this.messageHeaderPNL.SuspendLayout();
            this.SuspendLayout();
            // 
            // messagesContainer
            // 
            resources.ApplyResources(this.messagesContainer, "messagesContainer");
            this.messagesContainer.Name = "messagesContainer";
            // 
            // messagesContainer.Panel1
            // 
            this.messagesContainer.Panel1.BackColor = System.Drawing.Color.WhiteSmoke;
            this.messagesContainer.Panel1.Controls.Add(this.saveAttachementBT);
            this.messagesContainer.Panel1.Controls.Add(this.openAttachementBT);
            this.messagesContainer.Panel1.Controls.Add(this.attachmentLB);
            this.messagesContainer.Panel1.Controls.Add(this.attachmentCB);
            this.messagesContainer.Panel1.Controls.Add(this.label1);
            this.messagesContainer.Panel1.Controls.Add(this.messageTypesCB);
            this.messagesContainer.Panel1.Controls.Add(this.messagesListView);
            // 
            // messagesContainer.Panel2
            // 
            this.messagesContainer.Panel2.BackColor = System.Drawing.SystemColors.Control;
            this.messagesContainer.Panel2.Controls.Add(this.messageContentRTB);
            this.messagesContainer.Panel2.Controls.Add(this.messageHeaderPNL);
            // 
            // saveAttachementBT
            // 
            this.saveAttachementBT.BackColor = System.Drawing.Color.Gainsboro;
            resources.ApplyResources(this.saveAttachementBT, "saveAttachementBT");
            this.saveAttachementBT.Name = "saveAttachementBT";
            this.saveAttachementBT.UseVisualStyleBackColor = false;
            this.saveAttachementBT.Click += new System.EventHandler(this.saveAttachementBT_Click);
            // 
            // openAttachementBT
            // 
            this.openAttachementBT.BackColor = System.Drawing.Color.Gainsboro;
            resources.ApplyResources(this.openAttachementBT, "openAttachementBT");
            this.openAttachementBT.Name = "openAttachementBT";
            this.openAttachementBT.UseVisualStyleBackColor = false;
            this.openAttachementBT.Click += new System.EventHandler(this.openAttachementBT_Click);
            // 
            // attachmentLB
            // 
            resources.ApplyResources(this.attachmentLB, "attachmentLB");
            this.attachmentLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.attachmentLB.Name = "attachmentLB";
            // 
            // attachmentCB
            // 
            resources.ApplyResources(this.attachmentCB, "attachmentCB");
            this.attachmentCB.FormattingEnabled = true;
            this.attachmentCB.Name = "attachmentCB";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.label1.Name = "label1";
            // 
            // messageTypesCB
            // 
            resources.ApplyResources(this.messageTypesCB, "messageTypesCB");
            this.messageTypesCB.FormattingEnabled = true;
            this.messageTypesCB.Name = "messageTypesCB";
            // 
            // messagesListView
            // 
            resources.ApplyResources(this.messagesListView, "messagesListView");
            this.messagesListView.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.messagesListView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.attachmentCOL,
            this.dateCreatedCol,
            this.subjectLVCol,
            this.userNameLVCol,
            this.assetTypeLVCol,
            this.messageTypeLVCol});
            this.messagesListView.FullRowSelect = true;
            this.messagesListView.LargeImageList = this.imageList1;
            this.messagesListView.Name = "messagesListView";
            this.messagesListView.SmallImageList = this.imageList1;
            this.messagesListView.StateImageList = this.imageList1;
            this.messagesListView.UseCompatibleStateImageBehavior = false;
            this.messagesListView.View = System.Windows.Forms.View.Details;
            this.messagesListView.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.messagesListView_ColumnClick);
            this.messagesListView.SelectedIndexChanged += new System.EventHandler(this.messagesListView_SelectedIndexChanged);
            // 
            // attachmentCOL
            // 
            resources.ApplyResources(this.attachmentCOL, "attachmentCOL");
            // 
            // dateCreatedCol
            // 
            resources.ApplyResources(this.dateCreatedCol, "dateCreatedCol");
            // 
            // subjectLVCol
            // 
            resources.ApplyResources(this.subjectLVCol, "subjectLVCol");
            // 
            // userNameLVCol
            // 
            resources.ApplyResources(this.userNameLVCol, "userNameLVCol");
            // 
            // assetTypeLVCol
            // 
            resources.ApplyResources(this.assetTypeLVCol, "assetTypeLVCol");
            // 
            // messageTypeLVCol
            // 
            resources.ApplyResources(this.messageTypeLVCol, "messageTypeLVCol");
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "paperclip4_black.ico");
            // 
            // messageHeaderPNL
            // 
            resources.ApplyResources(this.messageHeaderPNL, "messageHeaderPNL");
            this.messageHeaderPNL.BackColor = System.Drawing.Color.WhiteSmoke;
            this.messageHeaderPNL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.messageHeaderPNL.Controls.Add(this.testTypeValueLb);
            this.messageHeaderPNL.Controls.Add(this.assetSectionValueLB);
            this.messageHeaderPNL.Controls.Add(this.testTypeLB);
            this.messageHeaderPNL.Controls.Add(this.assetSectionLB);
            this.messageHeaderPNL.Controls.Add(this.subjectValLB);
            this.messageHeaderPNL.Controls.Add(this.agentLB);
            this.messageHeaderPNL.Controls.Add(this.subjectLB);
            this.messageHeaderPNL.Controls.Add(this.agentNameValLB);
            this.messageHeaderPNL.Name = "messageHeaderPNL";
            // 
            // testTypeValueLb
            // 
            this.testTypeValueLb.BackColor = System.Drawing.Color.Transparent;
            this.testTypeValueLb.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.testTypeValueLb, "testTypeValueLb");
            this.testTypeValueLb.Name = "testTypeValueLb";
            // 
            // assetSectionValueLB
            // 
            this.assetSectionValueLB.BackColor = System.Drawing.Color.Transparent;
            this.assetSectionValueLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.assetSectionValueLB, "assetSectionValueLB");
            this.assetSectionValueLB.Name = "assetSectionValueLB";
            // 
            // testTypeLB
            // 
            this.testTypeLB.BackColor = System.Drawing.Color.Transparent;
            this.testTypeLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.testTypeLB, "testTypeLB");
            this.testTypeLB.Name = "testTypeLB";
            // 
            // assetSectionLB
            // 
            this.assetSectionLB.BackColor = System.Drawing.Color.Transparent;
            this.assetSectionLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.assetSectionLB, "assetSectionLB");
            this.assetSectionLB.Name = "assetSectionLB";
            // 
            // subjectValLB
            // 
            this.subjectValLB.BackColor = System.Drawing.Color.Transparent;
            this.subjectValLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.subjectValLB, "subjectValLB");
            this.subjectValLB.Name = "subjectValLB";
            // 
            // agentLB
            // 
            this.agentLB.BackColor = System.Drawing.Color.Transparent;
            this.agentLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.agentLB, "agentLB");
            this.agentLB.Name = "agentLB";
            // 
            // subjectLB
            // 
            this.subjectLB.BackColor = System.Drawing.Color.Transparent;
            this.subjectLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.subjectLB, "subjectLB");
            this.subjectLB.Name = "subjectLB";
            // 
            // agentNameValLB
            // 
            this.agentNameValLB.BackColor = System.Drawing.Color.Transparent;
            this.agentNameValLB.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            resources.ApplyResources(this.agentNameValLB, "agentNameValLB");
            this.agentNameValLB.Name = "agentNameValLB";
            // 
            // messageContentRTB
            // 
            resources.ApplyResources(this.messageContentRTB, "messageContentRTB");
            this.messageContentRTB.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.messageContentRTB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.messageContentRTB.Name = "messageContentRTB";
            this.messageContentRTB.ReadOnly = true;
            // 
            // MessageCenter
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.messagesContainer);
            this.Name = "MessageCenter";
            this.messagesContainer.Panel1.ResumeLayout(false);
            this.messagesContainer.Panel1.PerformLayout();
            this.messagesContainer.Panel2.ResumeLayout(false);
            this.messagesContainer.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.messagesContainer)).EndInit();
            this.messagesContainer.ResumeLayout(false);
            this.messageHeaderPNL.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
