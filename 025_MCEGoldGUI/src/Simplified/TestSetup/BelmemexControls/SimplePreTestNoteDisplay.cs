/*
 * A modal dialog that shows a note's contents for editing. The caller reads NotesText after
 * ShowDialog returns OK.
 */
using ZenroLin.Messaging;
using System;
using System.Windows.Forms;

namespace MCEGoldGUI.Simplified.TestSetup.BelmemexControls
{
    public partial class SimplePreTestNoteDisplay : Form
    {
        #region Private Variables
        private PreTestNote note;
        #endregion

        public SimplePreTestNoteDisplay(PreTestNote _note)
        {
            InitializeComponent();

            note = _note;

            this.textBox1.Text = note.Contents;
            if (this.textBox1.Text.Length > 0)
            {
                // Puts the caret at the end with nothing selected, so typing continues the
                // existing text.
                this.textBox1.SelectionStart = this.textBox1.Text.Length;
                this.textBox1.SelectionLength = 0;
            }
        }

        #region Public methods
        public string NotesText
        {
            get { return textBox1.Text; }
        }
        #endregion

        private void btnSave_Click(object sender, EventArgs e)
        {
            // Setting DialogResult on a modal form closes it, and the value becomes ShowDialog's
            // return value.
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }
    }
}
