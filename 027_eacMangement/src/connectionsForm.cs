using System;
using System.Data;
using System.Windows.Forms;

namespace eacMangement
{
    /// <summary>
    /// The EAC's connections (network, local, bus and SignalR settings of its config.dbc) for reading and editing. They
    /// can be changed only while the EAC service is stopped (column width 1; 0 shows them read-only); Save writes the
    /// file back.
    /// </summary>
    public class connectionsForm : Form
    {
        private readonly PropertyGrid _grid = new PropertyGrid { Dock = DockStyle.Fill, ToolbarVisible = false };
        private readonly Button _saveBtn = new Button { Text = "Save", Dock = DockStyle.Bottom };
        private eacDefinitions.dbcClass _dbc;
        private string _dbcPath;

        public connectionsForm()
        {
            Text = "Connections";
            Width = 600;
            Height = 500;
            Controls.Add(_grid);
            Controls.Add(_saveBtn);
            _saveBtn.Click += saveBtn_Click;
        }

        public void formInitialize(int columnWidth, string dbcPath, ref eacDefinitions.dbcClass dbc, ref DataSet configDS)
        {
            _dbc = dbc;
            _dbcPath = dbcPath;
            _grid.SelectedObject = dbc;
            _grid.Enabled = columnWidth > 0;
            _saveBtn.Enabled = columnWidth > 0 && dbc != null;
        }

        private void saveBtn_Click(object sender, EventArgs e)
        {
            string error_message = "";
            if (!_dbc.saveFile(_dbcPath, ref error_message))
            {
                MessageBox.Show(error_message, "Connections");
                return;
            }
            Close();
        }
    }
}
