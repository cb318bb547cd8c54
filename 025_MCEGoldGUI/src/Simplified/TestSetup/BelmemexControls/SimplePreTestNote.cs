/*
 * Shows a button whose image tells whether a pre-test note exists for the current test, and lets
 * the user edit that note in a modal dialog. Notes are fetched from MessagesBL by the setup's
 * selection identification and narrowed to the setup's test type. Saving writes the text into the
 * note and its q_belmemex_msg row, hands the whole list back to MessagesBL, then reloads.
 * InitializeControl must be called before the button is used, because LoadData and the click
 * handler depend on MessagingBL and the setup.
 */
using MCEGoldGUI.Simplified;
using BelteDor.Messaging;
using ZenroLin;
using ZenroLin.Enums;
using ZenroLin.Messaging;
using System;
using System.Linq;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    public partial class SimplePreTestNote : UserControl
    {
        #region Private Variables
        /// <summary>
        /// The note for the current test type. It stays null when none was found, until the Note
        /// property creates one.
        /// </summary>
        private PreTestNote note;
        private List<PreTestNote> pretestNotes;
        private MessagesBL MessagingBL { get; set; }
        private ITestSetup TestSetup { get; set; }
        #endregion

        #region Constructor
        public SimplePreTestNote()
        {
            InitializeComponent();
        }
        #endregion

        #region Public Methods
        public void InitializeControl(MessagesBL messagingBL, ITestSetup testSetup)
        {
            this.MessagingBL = messagingBL;
            TestSetup = testSetup;
            LoadData();
        }


        

        /// <summary>
        /// This hides Control.Refresh: it reloads the notes and the button image instead of
        /// repainting. Calls made through a Control reference still reach the base method.
        /// </summary>
        public void Refresh()
        {
            LoadData();

        }
        #endregion

        #region Private methods
        private void LoadData()
        {
            if (MessagingBL != null)
            {
                pretestNotes = MessagingBL.GetPreTestNotes(TestSetup.SelectionIdentification);

                // When the list is null, note keeps whatever it held before, and the image is set
                // from that.
                if (pretestNotes != null)
                {
                    note = pretestNotes.Where(x => x.TestType == this.TestSetup.TestType).FirstOrDefault();
                }

                SetButtonText(note);

            }
            else
            {
                Debug.Danger("MessagingBL was null inside the pretest note control");
            }
        }

        /// <summary>
        /// The "exists" image is used only when the note has contents that differ from the test
        /// name, ignoring case. For example, contents "Abc" with test name "ABC" still show the
        /// plain image.
        /// </summary>
        private void SetButtonText(PreTestNote note)
        {
            if (note == null)
            {
                btnViewMessage.Image = imageList1.Images["pret_test_notes.png"];
            }
            else
            {
                if (note.Contents == null)
                {
                    btnViewMessage.Image = imageList1.Images["pret_test_notes.png"];
                }
                else if (note.Contents.ToLower() == TestSetup.TestName.ToLower())
                {
                    btnViewMessage.Image = imageList1.Images["pret_test_notes.png"];
                }
                else
                {
                    btnViewMessage.Image = imageList1.Images["pret_test_notes_exist (2).png"];
                }
            }
        }
        /// <summary>
        /// Creates an empty note on first access when none was loaded, so the dialog always has a
        /// note to edit.
        /// </summary>
        public PreTestNote Note
        {
            get
            {
                if (note == null)
                {
                    note = new PreTestNote();
                }
                return note;
            }
        }
        /// <summary>
        /// Finds the note's row in its own DataSet by msg_UUID. It copies the contents in and marks
        /// the note dirty only when the text differs from the stored data_value.
        /// </summary>
        private void UpdateNoteInDataset()
        {
            if (note != null)
            {
                string queryString = string.Format("msg_UUID='{0}'", note.MessageUUId.ToString());
                DataRow[] foundRows = note.DSTag.Tables["q_belmemex_msg"].Select(queryString);
                if (foundRows.Length > 0)
                {
                    string previousContent = foundRows[0]["data_value"].ToString();
                    if (note.Contents != previousContent)
                    {
                        foundRows[0]["data_value"] = note.Contents;
                        note.isDirty = true;
                    }
                }
            }
        }
        private void richTextBox1_TextChanged(object sender, EventArgs e)
        {
            UpdateNoteInDataset();

        }
        private void richTextBox1_KeyPress(object sender, KeyPressEventArgs e)
        {
            UpdateNoteInDataset();
        }


        #endregion

        /// <summary>
        /// Shared by Popup and Draw, so the measured tooltip size fits the text that is drawn in
        /// the same font.
        /// </summary>
        private Font ToolTipFont = new Font("Microsoft Sans Serif", 12);

        

        private void btnViewMessage_Click(object sender, EventArgs e)
        {
            // Any exception from the dialog, the row update or the save is caught below and shown.
            // Cancel leaves both the note and the DataSet unchanged.
            try
            {
                // The Note property is used rather than the field so that a missing note is
                // created before the dialog opens.
                SimplePreTestNoteDisplay display = new SimplePreTestNoteDisplay(this.Note);
                DialogResult dr = display.ShowDialog();

                if (dr == DialogResult.OK)
                {
                    // The note and its q_belmemex_msg row are both updated before the list is saved.
                    // Refresh then reloads the notes and resets the button image.
                    note.Contents = display.NotesText;
                    // A newly created note is added to the list so that UpdatePreTestNotes
                    // receives it; when the list itself is null, nothing is added.
                    if (pretestNotes != null && !pretestNotes.Contains(note))
                    {
                        pretestNotes.Add(note);
                    }

                    string queryString = string.Format("msg_UUID='{0}'", note.MessageUUId.ToString());
                    DataRow[] foundRows = note.DSTag.Tables["q_belmemex_msg"].Select(queryString);
                    if (foundRows.Length > 0)
                    {
                        string previousContent = foundRows[0]["data_value"].ToString();
                        if (note.Contents != previousContent)
                        {
                            foundRows[0]["data_value"] = note.Contents;
                            note.isDirty = true;
                        }
                    }


                    MessagingBL.UpdatePreTestNotes(pretestNotes, note.AssetOrgSite);
                    this.Refresh();
                }
            }
            catch(Exception ex)
            {
                Debug.DisplayError(ex);
            }
        }

        private void toolTip1_Draw(object sender, DrawToolTipEventArgs e)
        {
            e.DrawBackground();
            e.DrawBorder();

            Rectangle rec = e.Bounds;
            // The drawing rectangle is 5 pixels wider than the bounds, giving the text a little
            // extra room before it wraps.
            rec.Width = e.Bounds.Width + 5;
            e.Graphics.DrawString(e.ToolTipText, ToolTipFont, Brushes.Black, rec);

           
        }

        private void toolTip1_Popup(object sender, PopupEventArgs e)
        {
            // The size is measured in ToolTipFont because OwnerDraw makes Draw paint with that
            // font rather than the default one.
            e.ToolTipSize = TextRenderer.MeasureText(toolTip1.GetToolTip(e.AssociatedControl), ToolTipFont);
        }

    }
}
