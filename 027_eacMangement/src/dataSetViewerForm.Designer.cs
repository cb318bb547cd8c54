namespace eacMangement {
  partial class dataSetViewerForm {
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.DataGridView mainDGV;
    private System.Windows.Forms.SplitContainer mainSC;
    private System.Windows.Forms.CheckBox showDataBtn;
    private System.Windows.Forms.Button refreshBtn;

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing) {
      if (disposing && (components != null)) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent() {
      this.mainDGV = new System.Windows.Forms.DataGridView();
      this.mainSC = new System.Windows.Forms.SplitContainer();
      this.refreshBtn = new System.Windows.Forms.Button();
      this.showDataBtn = new System.Windows.Forms.CheckBox();
      ((System.ComponentModel.ISupportInitialize)(this.mainDGV)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.mainSC)).BeginInit();
      this.mainSC.Panel1.SuspendLayout();
      this.mainSC.Panel2.SuspendLayout();
      this.mainSC.SuspendLayout();
      this.SuspendLayout();
      // 
      // mainDGV
      // 
      this.mainDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.mainDGV.Dock = System.Windows.Forms.DockStyle.Fill;
      this.mainDGV.Location = new System.Drawing.Point(0, 0);
      this.mainDGV.Name = "mainDGV";
      this.mainDGV.Size = new System.Drawing.Size(803, 318);
      this.mainDGV.TabIndex = 0;
      // 
      // mainSC
      // 
      this.mainSC.Dock = System.Windows.Forms.DockStyle.Fill;
      this.mainSC.Location = new System.Drawing.Point(0, 0);
      this.mainSC.Name = "mainSC";
      this.mainSC.Orientation = System.Windows.Forms.Orientation.Horizontal;
      // 
      // mainSC.Panel1
      // 
      this.mainSC.Panel1.Controls.Add(this.showDataBtn);
      this.mainSC.Panel1.Controls.Add(this.refreshBtn);
      // 
      // mainSC.Panel2
      // 
      this.mainSC.Panel2.Controls.Add(this.mainDGV);
      this.mainSC.Size = new System.Drawing.Size(803, 350);
      this.mainSC.SplitterDistance = 28;
      this.mainSC.TabIndex = 1;
      // 
      // refreshBtn
      // 
      this.refreshBtn.Location = new System.Drawing.Point(514, 2);
      this.refreshBtn.Name = "refreshBtn";
      this.refreshBtn.Size = new System.Drawing.Size(75, 23);
      this.refreshBtn.TabIndex = 0;
      this.refreshBtn.Text = "Refresh";
      this.refreshBtn.UseVisualStyleBackColor = true;
      this.refreshBtn.Click += new System.EventHandler(this.refreshBtn_Click);
      // 
      // showDataBtn
      // 
      this.showDataBtn.AutoSize = true;
      this.showDataBtn.Location = new System.Drawing.Point(27, 9);
      this.showDataBtn.Name = "showDataBtn";
      this.showDataBtn.Size = new System.Drawing.Size(104, 17);
      this.showDataBtn.TabIndex = 1;
      this.showDataBtn.Text = "show data value";
      this.showDataBtn.UseVisualStyleBackColor = true;
      // 
      // dataSetViewerForm
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(803, 350);
      this.Controls.Add(this.mainSC);
      this.Name = "dataSetViewerForm";
      this.Text = "Local EAC Task";
      ((System.ComponentModel.ISupportInitialize)(this.mainDGV)).EndInit();
      this.mainSC.Panel1.ResumeLayout(false);
      this.mainSC.Panel1.PerformLayout();
      this.mainSC.Panel2.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.mainSC)).EndInit();
      this.mainSC.ResumeLayout(false);
      this.ResumeLayout(false);

    }

    #endregion
  }
}
