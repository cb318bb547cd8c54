/*
 * Lets a user compose a message about the currently selected asset: a subject and body, an
 * optional section and test picked from two linked combo boxes, and any number of file
 * attachments. The constructor loads the sections for the asset, and selecting a section fills the
 * test list. Attachments collect in messageBlobList as raw bytes and are listed in a label. Saving
 * validates the text fields, then builds a DataSet from a message template through MessageUtil
 * (header row, asset row, section and test data, one row per attachment) and passes it to
 * MessagesBL; on success a list refresh event is raised and the form closes.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using ZenroLin;
using ZenroLin.Messaging;
using ZenroLin.Events;
using BelteDor.Messaging;
using BelteDor.AssetManager;
using belmemex.util;

namespace MCEGoldGUI.Simplified.Messaging
{
    public partial class FormCompose : BelmemexForm, ZenroLin.Simplified.IFormStackable
    {
        #region Fields
        private MessagesBL messagesBL = null;
        private SelectionIdentifier selectedAsset;
        private AssetInfoBL assetInfoBL;
        /// <summary>
        /// Attachments in the order they were added; saveMessage writes one blob row for each.
        /// </summary>
        private List<MessageBlob> messageBlobList = new List<MessageBlob>();
        #endregion

        #region Constructor
        public FormCompose(MessagesBL messagesBL, AssetInfoBL assetInfoBL, SelectionIdentifier currentSelection)
        {
            InitializeComponent();

            this.messagesBL = messagesBL;
            this.assetInfoBL = assetInfoBL;
            this.selectedAsset = currentSelection;

            // Replaces the tooltip text set by the designer resources with a translated string.
            this.toolTip1.SetToolTip(this.attachBT, MultiLang.Translate("Add attachment"));

            // Runs after the fields are assigned because it reads selectedAsset and assetInfoBL;
            // selecting the first section there raises SelectedIndexChanged, which fills the test
            // list.
            fillSectionComboBox();
        }
        #endregion

        #region Methods

        #region AssetReport controls
        /// <summary>
        /// cbi.Value holds the section id as a string. The list is rebuilt from the named table,
        /// and no test is preselected, so SelectedItem stays null until the user picks one and
        /// saveMessage then leaves out test data.
        /// </summary>
        private void fillTestComboBox(ComboBoxItem cbi)
        {
            testCB.Items.Clear();

            string belmemex_as_sect_id = (cbi.Value).ToString();

            DataSet ds = assetInfoBL.getBelmeMexTestTypesBySectionList(belmemex_as_sect_id);

            foreach (DataRow row in ds.Tables["q_belmemex_test_type_by_asset_section"].Rows)
            {
                ComboBoxItem cbiInspection = new ComboBoxItem();
                cbiInspection.Text = row["test_name"].ToString();
                cbiInspection.Value = row["test_type_id"].ToString();
                testCB.Items.Add(cbiInspection);
            }
        }

        private void fillSectionComboBox()
        {
            this.assetSectionCB.Items.Clear();

            DataSet assSectDs = this.assetInfoBL.getBelmeMexSectionsByAssetList(this.selectedAsset.AssetOrgSite.ToString(), this.selectedAsset.AssetUUID.ToString());

            // Removes duplicates by display name, so only the first id seen for a name is kept:
            // rows (Hull, 7), (Hull, 9), (Deck, 3) give two items, Hull→7 and Deck→3.
            List<string> sectionNames = new List<string>(); //Keep Track of Section Display Strings

            //Build List
            foreach (DataRow row in assSectDs.Tables["section_by_asset_id"].Rows)
            {
                if (!sectionNames.Contains(row["belmemex_as_sect_name"].ToString()))
                {
                    ComboBoxItem cbiAssetSections = new ComboBoxItem();
                    cbiAssetSections.Text = row["belmemex_as_sect_name"].ToString();
                    cbiAssetSections.Value = row["belmemex_as_sect_id"].ToString();
                    this.assetSectionCB.Items.Add(cbiAssetSections);

                    sectionNames.Add(row["belmemex_as_sect_name"].ToString());
                }
            }

            // With no sections both combo boxes stay empty, and both ids are null at save time.
            if (this.assetSectionCB.Items.Count > 0)
            {
                this.assetSectionCB.SelectedIndex = 0;
            }
        }
        #endregion

        /// <summary>
        /// Unsubscribes from the static event before closing so it no longer refers to this form.
        /// </summary>
        public void CloseFormStackable()
        {
            UnRegisterEvents();
            this.Close();
        }

        #region Event Management Methods
        private void RegisterEvents()
        {
            AssetSelectionEvents.Changed += HandleAssetSelectionChanged;
        }

        private void UnRegisterEvents()
        {
            AssetSelectionEvents.Changed -= HandleAssetSelectionChanged;
        }

        private void HandleAssetSelectionChanged(object sender, AssetSelectedChangedEventArgs e)
        {
        }
        #endregion EndEventManagement

        #endregion Methods

        #region Events
        #region UI Controls

        private void assetSectionCB_SelectedIndexChanged(object sender, EventArgs e)
        {
            fillTestComboBox((ComboBoxItem)this.assetSectionCB.SelectedItem);   
        }

        /// <summary>
        /// The refresh event and the confirmation appear only when saveMessage returns true;
        /// otherwise the form stays open with the entered text.
        /// </summary>
        private void saveBT_Click(object sender, EventArgs e)
        {
            if (this.saveMessage())
            {
                MessageControllerEvents.RaiseMessageListRefreshEvent(this, this.selectedAsset);
                MessageBox.Show(MultiLang.Translate("Message Saved Successfully"), MultiLang.Translate("Message Saved"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.Close();
            }
        }

        /// <summary>
        /// Returns false when validation fails, when CreateAssetMsg reports failure (after a
        /// message box), or when any exception is thrown (with no message). The sender id and the
        /// template id are both fixed at 1.
        /// </summary>
        private bool saveMessage()
        {
            bool hasSaveSucceeded = true;

            const int messageFromId = 1;
            const int msgTemplateId = 1;
            
            ComboBoxItem assetSectionCB = (ComboBoxItem)this.assetSectionCB.SelectedItem;
            ComboBoxItem testCB = (ComboBoxItem)this.testCB.SelectedItem;


            // The fill methods store values as strings, hence the casts; null means nothing is
            // selected, and the matching UpdateMsgChrData call is then skipped.
            string assetSectionId = assetSectionCB != null ? ((string)assetSectionCB.Value) : null;
            string testId = testCB != null ? ((string)testCB.Value) : null;

            if(this.validateMessage())
            {
                //Timestamp
                string timestamp;

                // Local time converted to UTC in the sortable "s" pattern, followed by nine zero
                // fraction digits, giving the shape yyyy-MM-ddTHH:mm:ss.000000000.
                DateTime curr_date = DateTime.Now;

                curr_date = curr_date.ToUniversalTime();
                timestamp = curr_date.ToString("s") + ".000000000";

                //Try to save the Message
                try
                {
                    DataSet ds = new DataSet();
                    // Every later call gets ds by ref and adds to the DataSet that GetMsgTemplate
                    // returned, so the template has to be fetched before any row is inserted.
                    MessageUtil msgUtil = new MessageUtil(CurrentAppInfo.AppMode, this.messagesBL.AgentInfo.AgentOrgSite, messagesBL.AgentInfo.AgentId);

                    //Retrieve Template
                    ds = this.messagesBL.GetMsgTemplate(messageFromId.ToString(), msgTemplateId.ToString(), ds);

                    //Add Row to TB_MSG_HDR
                    msgUtil.InsertMessageRow(ref ds, messageFromId.ToString(), msgTemplateId.ToString(), this.messageRTB.Text, this.subjectTB.Text, timestamp);

                    //Build the basic Asset_Msg Row
                    msgUtil.InsertAssetMsgRow(ref ds, CurrentAppInfo.AppMode, this.selectedAsset);

                    //Associate the bits of information that this message identifies and just by virtue of the Template
                    if (assetSectionId != null)
                    {
                        msgUtil.UpdateMsgChrData(ref ds, CurrentAppInfo.AppMode, MessageUtil.MsgChrKeyType.TB_TO_BE_REFACTORED_BELMEMEX_AS_SECT, assetSectionId);
                    }

                    if (testId != null)
                    {
                        msgUtil.UpdateMsgChrData(ref ds, CurrentAppInfo.AppMode, MessageUtil.MsgChrKeyType.BELMEMEX_Test, testId); 
                    }
                    
                    //Add the Attachment Blobs
                    foreach (MessageBlob mbo in this.messageBlobList)
                    {
                        msgUtil.InsertMsgBlobRow(ref ds, CurrentAppInfo.AppMode, mbo);
                    }
                    //Call to Insert Message into DB
                    bool bMessageCreateSucceeded = messagesBL.CreateAssetMsg(ds, this.messagesBL.SiteInfo.SiteCode);

                    // A false result from the business layer counts as a failed save, the same as
                    // an exception.
                    if (!bMessageCreateSucceeded)
                    {
                        MessageBox.Show(MultiLang.Translate("Creating Asset Message Failed!"));
                        hasSaveSucceeded = false;
                    }
                }
                catch (Exception)
                {
                    return false;
                }
            }
            else
            {
                hasSaveSucceeded = false;
            }

            return hasSaveSucceeded;
        }

        /// <summary>
        /// Checks both fields and shows a box for each empty one, so two boxes can appear. Only
        /// exactly empty text fails; whitespace passes.
        /// </summary>
        private bool validateMessage()
        {
            bool bIsValid = true;

            if (this.subjectTB.Text == "") 
            {
                MessageBox.Show(MultiLang.Translate("Please enter in a Message Subject."), MultiLang.Translate("Add Message"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                bIsValid = false;
            }

            if (this.messageRTB.Text == "") 
            {
                MessageBox.Show(MultiLang.Translate("Please enter in a Message."), MultiLang.Translate("Add Message"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                bIsValid = false;
            }
            return bIsValid;
        }

        private void closeBT_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void attachBT_Click(object sender, EventArgs e)
        {
            string blob = "";
            FileInfo fi;

            OpenFileDialog dialog = new OpenFileDialog();

            try
            {
                dialog.RestoreDirectory = true;

                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    fi = new FileInfo(dialog.FileName);

                    // fi.Name includes the extension. Names of 50 or more characters are rejected
                    // and nothing is attached, while "report.pdf" (10 characters) passes.
                    if (fi.Name.Length >= 50)
                    {
                        MessageBox.Show(MultiLang.Translate("Filename length can be no longer than 45 characters, please rename the file and try again"), MultiLang.Translate("Filename Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else
                    {
                        // The file is Base64-encoded here and decoded again by
                        // addToMessageBlobObjectList, so the list ends up holding the raw bytes.
                        blob = attachFile(dialog.FileName);

                        addToMessageBlobObjectList(blob, fi, ref this.messageBlobList);

                        // The label is rebuilt from the whole list after each addition.
                        this.attachmentDisplayLB.Text = getAttachmentsDisplayString(this.messageBlobList);
                    }
                }
            }
            catch (Exception)
            {
                //do nothing
            }
        }

        /// <summary>
        /// Joins the file names, each followed by "; ", so two files give "a.pdf; b.txt; " with a
        /// trailing separator; an empty list gives "".
        /// </summary>
        private string getAttachmentsDisplayString(List<MessageBlob> mbList)
        {
            string attachmentString = "";

            foreach (MessageBlob mb in mbList)
            {
                attachmentString = attachmentString + mb.FileName + "; ";
            }

            return attachmentString;
        }

        /// <summary>
        /// Reads the file bytes with General.filetoBinary and returns them as Base64. Exceptions
        /// are rethrown to attachBT_Click, whose catch leaves the list and label unchanged.
        /// </summary>
        private string attachFile(string path)
        {
            try
            {
                string blob;

                byte[] binData = General.filetoBinary(path);

                blob = Convert.ToBase64String(binData);

                return blob;
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// DateCreated is the attach time in UTC in the "s" pattern, with no fraction digits,
        /// unlike the message timestamp built in saveMessage.
        /// </summary>
        private void addToMessageBlobObjectList(string blob, FileInfo fi, ref List<MessageBlob> msbList)
        {

            byte[] bData;
            bData = Convert.FromBase64String(blob);

            MessageBlob mb = new MessageBlob();
            mb.FileName = fi.Name;
            mb.FileExtenstion = fi.Extension;
            mb.DateCreated = DateTime.Now.ToUniversalTime().ToString("s");
            mb.BlobData = (bData);
            msbList.Add(mb);
        }
        #endregion
        #endregion
    }
}
