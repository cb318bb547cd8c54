namespace MCEGoldGUI.Simplified.Scheduler
{
    partial class ScheduleCenter
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ScheduleCenter));
            this.scheduleCenterSPC = new System.Windows.Forms.SplitContainer();
            this.scheduleLV = new System.Windows.Forms.ListView();
            this.scheduleNameCOL = new System.Windows.Forms.ColumnHeader();
            this.scheduleDateCOL = new System.Windows.Forms.ColumnHeader();
            this.createdByCOL = new System.Windows.Forms.ColumnHeader();
            this.assignedToCOL = new System.Windows.Forms.ColumnHeader();
            this.scheduleStatusLB = new System.Windows.Forms.Label();
            this.auditLV = new System.Windows.Forms.ListView();
            this.statusCOL = new System.Windows.Forms.ColumnHeader();
            this.updatedOnCOL = new System.Windows.Forms.ColumnHeader();
            this.updatedByCOL = new System.Windows.Forms.ColumnHeader();
            this.scheduleLB = new System.Windows.Forms.Label();
            this.messageContentLB = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.agentValLB = new System.Windows.Forms.Label();
            this.agentLB = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.scheduleCenterSPC)).BeginInit();
            this.scheduleCenterSPC.Panel1.SuspendLayout();
            this.scheduleCenterSPC.Panel2.SuspendLayout();
            this.scheduleCenterSPC.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // scheduleCenterSPC
            // 
            resources.ApplyResources(this.scheduleCenterSPC, "scheduleCenterSPC");
            this.scheduleCenterSPC.Name = "scheduleCenterSPC";
            // 
            // scheduleCenterSPC.Panel1
            // 
            this.scheduleCenterSPC.Panel1.Controls.Add(this.scheduleLV);
            this.scheduleCenterSPC.Panel1.Controls.Add(this.scheduleStatusLB);
            this.scheduleCenterSPC.Panel1.Controls.Add(this.auditLV);
            this.scheduleCenterSPC.Panel1.Controls.Add(this.scheduleLB);
            // 
            // scheduleCenterSPC.Panel2
            // 
            this.scheduleCenterSPC.Panel2.Controls.Add(this.messageContentLB);
            this.scheduleCenterSPC.Panel2.Controls.Add(this.panel1);
            // 
            // scheduleLV
            // 
            resources.ApplyResources(this.scheduleLV, "scheduleLV");
            this.scheduleLV.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.scheduleNameCOL,
            this.scheduleDateCOL,
            this.createdByCOL,
            this.assignedToCOL});
            this.scheduleLV.FullRowSelect = true;
            this.scheduleLV.Name = "scheduleLV";
            this.scheduleLV.UseCompatibleStateImageBehavior = false;
            this.scheduleLV.View = System.Windows.Forms.View.Details;
            this.scheduleLV.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.scheduleLV_ColumnClick);
            this.scheduleLV.SelectedIndexChanged += new System.EventHandler(this.scheduleLV_SelectedIndexChanged);
            // 
            // scheduleNameCOL
            // 
            resources.ApplyResources(this.scheduleNameCOL, "scheduleNameCOL");
            // 
            // scheduleDateCOL
            // 
            resources.ApplyResources(this.scheduleDateCOL, "scheduleDateCOL");
            // 
            // createdByCOL
            // 
            resources.ApplyResources(this.createdByCOL, "createdByCOL");
            // 
            // assignedToCOL
            // 
            resources.ApplyResources(this.assignedToCOL, "assignedToCOL");
            // 
            // scheduleStatusLB
            // 
            resources.ApplyResources(this.scheduleStatusLB, "scheduleStatusLB");
            this.scheduleStatusLB.Name = "scheduleStatusLB";
            // 
            // auditLV
            // 
            resources.ApplyResources(this.auditLV, "auditLV");
            this.auditLV.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.statusCOL,
            this.updatedOnCOL,
            this.updatedByCOL});
            this.auditLV.FullRowSelect = true;
            this.auditLV.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.auditLV.Name = "auditLV";
            this.auditLV.UseCompatibleStateImageBehavior = false;
            this.auditLV.View = System.Windows.Forms.View.Details;
            this.auditLV.SelectedIndexChanged += new System.EventHandler(this.auditLV_SelectedIndexChanged);
            // 
            // statusCOL
            // 
            resources.ApplyResources(this.statusCOL, "statusCOL");
            // 
            // updatedOnCOL
            // 
            resources.ApplyResources(this.updatedOnCOL, "updatedOnCOL");
            // 
            // updatedByCOL
            // 
            resources.ApplyResources(this.updatedByCOL, "updatedByCOL");
            // 
            // scheduleLB
            // 
            resources.ApplyResources(this.scheduleLB, "scheduleLB");
            this.scheduleLB.Name = "scheduleLB";
            // 
            // messageContentLB
            // 
            resources.ApplyResources(this.messageContentLB, "messageContentLB");
            this.messageContentLB.BackColor = System.Drawing.Color.White;
            this.messageContentLB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.messageContentLB.Name = "messageContentLB";
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.agentValLB);
            this.panel1.Controls.Add(this.agentLB);
            this.panel1.Name = "panel1";
            // 
            // agentValLB
            // 
            resources.ApplyResources(this.agentValLB, "agentValLB");
            this.agentValLB.Name = "agentValLB";
            // 
            // agentLB
            // 
            resources.ApplyResources(this.agentLB, "agentLB");
            this.agentLB.Name = "agentLB";
            // 
            // ScheduleCenter
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.scheduleCenterSPC);
            this.Name = "ScheduleCenter";
            this.scheduleCenterSPC.Panel1.ResumeLayout(false);
            this.scheduleCenterSPC.Panel1.PerformLayout();
            this.scheduleCenterSPC.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.scheduleCenterSPC)).EndInit();
            this.scheduleCenterSPC.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.SplitContainer scheduleCenterSPC;
        private System.Windows.Forms.ListView scheduleLV;
        private System.Windows.Forms.Label scheduleStatusLB;
        private System.Windows.Forms.Label scheduleLB;
        private System.Windows.Forms.ListView auditLV;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label messageContentLB;
        private System.Windows.Forms.ColumnHeader scheduleNameCOL;
        private System.Windows.Forms.ColumnHeader scheduleDateCOL;
        private System.Windows.Forms.ColumnHeader createdByCOL;
        private System.Windows.Forms.ColumnHeader assignedToCOL;
        private System.Windows.Forms.ColumnHeader statusCOL;
        private System.Windows.Forms.ColumnHeader updatedOnCOL;
        private System.Windows.Forms.ColumnHeader updatedByCOL;
        private System.Windows.Forms.Label agentValLB;
        private System.Windows.Forms.Label agentLB;
    }
}
