namespace MCEGoldGUI.Simplified
{
    partial class Home
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblWatchLists = new System.Windows.Forms.Label();
            this.watchListTree = new System.Windows.Forms.TreeView();
            this.lblSearch = new System.Windows.Forms.Label();
            this.txtSearch = new System.Windows.Forms.TextBox();
            this.btnSearch = new System.Windows.Forms.Button();
            this.assetListView = new System.Windows.Forms.ListView();
            this.colAsset = new System.Windows.Forms.ColumnHeader();
            this.colType = new System.Windows.Forms.ColumnHeader();
            this.colLocation = new System.Windows.Forms.ColumnHeader();
            this.colLastTest = new System.Windows.Forms.ColumnHeader();
            this.btnEmaxAutoTest = new System.Windows.Forms.Button();
            this.btnMceAutoTest = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblWatchLists
            // 
            this.lblWatchLists.Location = new System.Drawing.Point(8, 8);
            this.lblWatchLists.Name = "lblWatchLists";
            this.lblWatchLists.Size = new System.Drawing.Size(240, 20);
            this.lblWatchLists.TabIndex = 0;
            this.lblWatchLists.Text = "Watch Lists";
            // 
            // watchListTree
            // 
            this.watchListTree.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.watchListTree.HideSelection = false;
            this.watchListTree.Location = new System.Drawing.Point(8, 32);
            this.watchListTree.Name = "watchListTree";
            this.watchListTree.Size = new System.Drawing.Size(240, 420);
            this.watchListTree.TabIndex = 1;
            this.watchListTree.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.watchListTree_AfterSelect);
            // 
            // lblSearch
            // 
            this.lblSearch.Location = new System.Drawing.Point(260, 11);
            this.lblSearch.Name = "lblSearch";
            this.lblSearch.Size = new System.Drawing.Size(80, 20);
            this.lblSearch.TabIndex = 2;
            this.lblSearch.Text = "Asset Search";
            // 
            // txtSearch
            // 
            this.txtSearch.Location = new System.Drawing.Point(344, 8);
            this.txtSearch.Name = "txtSearch";
            this.txtSearch.Size = new System.Drawing.Size(300, 20);
            this.txtSearch.TabIndex = 3;
            this.txtSearch.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtSearch_KeyDown);
            // 
            // btnSearch
            // 
            this.btnSearch.Location = new System.Drawing.Point(652, 6);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(80, 24);
            this.btnSearch.TabIndex = 4;
            this.btnSearch.Text = "Search";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // assetListView
            // 
            this.assetListView.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.assetListView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colAsset,
            this.colType,
            this.colLocation,
            this.colLastTest});
            this.assetListView.FullRowSelect = true;
            this.assetListView.HideSelection = false;
            this.assetListView.Location = new System.Drawing.Point(260, 32);
            this.assetListView.MultiSelect = false;
            this.assetListView.Name = "assetListView";
            this.assetListView.Size = new System.Drawing.Size(580, 420);
            this.assetListView.TabIndex = 5;
            this.assetListView.UseCompatibleStateImageBehavior = false;
            this.assetListView.View = System.Windows.Forms.View.Details;
            this.assetListView.SelectedIndexChanged += new System.EventHandler(this.assetListView_SelectedIndexChanged);
            // 
            // colAsset
            // 
            this.colAsset.Text = "Asset";
            this.colAsset.Width = 200;
            // 
            // colType
            // 
            this.colType.Text = "Type";
            this.colType.Width = 130;
            // 
            // colLocation
            // 
            this.colLocation.Text = "Location";
            this.colLocation.Width = 110;
            // 
            // colLastTest
            // 
            this.colLastTest.Text = "Last Test";
            this.colLastTest.Width = 130;
            // 
            // btnEmaxAutoTest
            // 
            this.btnEmaxAutoTest.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnEmaxAutoTest.Location = new System.Drawing.Point(260, 460);
            this.btnEmaxAutoTest.Name = "btnEmaxAutoTest";
            this.btnEmaxAutoTest.Size = new System.Drawing.Size(140, 52);
            this.btnEmaxAutoTest.TabIndex = 6;
            this.btnEmaxAutoTest.Text = "EMAX Auto Test";
            this.btnEmaxAutoTest.UseVisualStyleBackColor = true;
            this.btnEmaxAutoTest.Click += new System.EventHandler(this.btnEmaxAutoTest_Click);
            // 
            // btnMceAutoTest
            // 
            this.btnMceAutoTest.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnMceAutoTest.Location = new System.Drawing.Point(408, 460);
            this.btnMceAutoTest.Name = "btnMceAutoTest";
            this.btnMceAutoTest.Size = new System.Drawing.Size(140, 52);
            this.btnMceAutoTest.TabIndex = 7;
            this.btnMceAutoTest.Text = "MCE Auto Test";
            this.btnMceAutoTest.UseVisualStyleBackColor = true;
            this.btnMceAutoTest.Click += new System.EventHandler(this.btnMceAutoTest_Click);
            // 
            // Home
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(850, 520);
            this.Controls.Add(this.lblWatchLists);
            this.Controls.Add(this.watchListTree);
            this.Controls.Add(this.lblSearch);
            this.Controls.Add(this.txtSearch);
            this.Controls.Add(this.btnSearch);
            this.Controls.Add(this.assetListView);
            this.Controls.Add(this.btnEmaxAutoTest);
            this.Controls.Add(this.btnMceAutoTest);
            this.Name = "Home";
            this.Text = "Home";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblWatchLists;
        private System.Windows.Forms.TreeView watchListTree;
        private System.Windows.Forms.Label lblSearch;
        private System.Windows.Forms.TextBox txtSearch;
        private System.Windows.Forms.Button btnSearch;
        private System.Windows.Forms.ListView assetListView;
        private System.Windows.Forms.ColumnHeader colAsset;
        private System.Windows.Forms.ColumnHeader colType;
        private System.Windows.Forms.ColumnHeader colLocation;
        private System.Windows.Forms.ColumnHeader colLastTest;
        private System.Windows.Forms.Button btnEmaxAutoTest;
        private System.Windows.Forms.Button btnMceAutoTest;
    }
}
