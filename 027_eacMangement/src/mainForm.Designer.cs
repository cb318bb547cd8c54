namespace eacMangement
{
    partial class mainForm
    {
        private enum eam_status
        {
            normal = 0,
            missing_on_local_system = 1,
            scm_mismatch = 2
        }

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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(mainForm));
            this.contentSC = new System.Windows.Forms.SplitContainer();
            this.mainTV = new System.Windows.Forms.TreeView();
            this.rightPanelSC = new System.Windows.Forms.SplitContainer();
            this.mainRTB = new System.Windows.Forms.RichTextBox();
            this.clientListCB = new System.Windows.Forms.ComboBox();
            this.sendTB = new System.Windows.Forms.TextBox();
            this.sendBtn = new System.Windows.Forms.Button();
            this.mainSC = new System.Windows.Forms.SplitContainer();
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.eACToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.setStatusToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.EACIdleToolStripMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.EACActiveToolStripMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.EACShutdownToolStripMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.winServEACStartTool = new System.Windows.Forms.ToolStripMenuItem();
            this.EACWinServStart = new System.Windows.Forms.ToolStripMenuItem();
            this.EACWinServStop = new System.Windows.Forms.ToolStripMenuItem();
            this.EACWinServRestart = new System.Windows.Forms.ToolStripMenuItem();
            this.registerEACServiceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.unregisterEACServiceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.locationToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.buildTreeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewTaskQueueToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.signalRToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.signalRReconnectToolMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.signalRStartToolStripMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.signalRStopToolStripMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.signalRReStartToolStripMenu = new System.Windows.Forms.ToolStripMenuItem();
            this.locationToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.connectionsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.EAMContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.getEAMStatusToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.saveSimFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.getTaskStatusToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.scheduleToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.contentSC)).BeginInit();
            this.contentSC.Panel1.SuspendLayout();
            this.contentSC.Panel2.SuspendLayout();
            this.contentSC.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rightPanelSC)).BeginInit();
            this.rightPanelSC.Panel1.SuspendLayout();
            this.rightPanelSC.Panel2.SuspendLayout();
            this.rightPanelSC.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.mainSC)).BeginInit();
            this.mainSC.Panel1.SuspendLayout();
            this.mainSC.Panel2.SuspendLayout();
            this.mainSC.SuspendLayout();
            this.menuStrip1.SuspendLayout();
            this.EAMContextMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // contentSC
            // 
            resources.ApplyResources(this.contentSC, "contentSC");
            this.contentSC.Name = "contentSC";
            // 
            // contentSC.Panel1
            // 
            this.contentSC.Panel1.Controls.Add(this.mainTV);
            // 
            // contentSC.Panel2
            // 
            this.contentSC.Panel2.Controls.Add(this.rightPanelSC);
            // 
            // mainTV
            // 
            resources.ApplyResources(this.mainTV, "mainTV");
            this.mainTV.Name = "mainTV";
            this.mainTV.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.eamTreeNode_NodeMouseClick);
            // 
            // rightPanelSC
            // 
            resources.ApplyResources(this.rightPanelSC, "rightPanelSC");
            this.rightPanelSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.rightPanelSC.Name = "rightPanelSC";
            // 
            // rightPanelSC.Panel1
            // 
            this.rightPanelSC.Panel1.Controls.Add(this.mainRTB);
            // 
            // rightPanelSC.Panel2
            // 
            this.rightPanelSC.Panel2.Controls.Add(this.clientListCB);
            this.rightPanelSC.Panel2.Controls.Add(this.sendTB);
            this.rightPanelSC.Panel2.Controls.Add(this.sendBtn);
            // 
            // mainRTB
            // 
            this.mainRTB.BackColor = System.Drawing.SystemColors.ActiveCaptionText;
            resources.ApplyResources(this.mainRTB, "mainRTB");
            this.mainRTB.ForeColor = System.Drawing.SystemColors.Window;
            this.mainRTB.Name = "mainRTB";
            this.mainRTB.ReadOnly = true;
            // 
            // clientListCB
            // 
            this.clientListCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.clientListCB.FormattingEnabled = true;
            resources.ApplyResources(this.clientListCB, "clientListCB");
            this.clientListCB.Name = "clientListCB";
            this.clientListCB.SelectedIndexChanged += new System.EventHandler(this.clientListCB_SelectedIndexChanged);
            // 
            // sendTB
            // 
            resources.ApplyResources(this.sendTB, "sendTB");
            this.sendTB.Name = "sendTB";
            // 
            // sendBtn
            // 
            resources.ApplyResources(this.sendBtn, "sendBtn");
            this.sendBtn.Name = "sendBtn";
            this.sendBtn.UseVisualStyleBackColor = true;
            this.sendBtn.Click += new System.EventHandler(this.sendBtn_Click);
            // 
            // mainSC
            // 
            resources.ApplyResources(this.mainSC, "mainSC");
            this.mainSC.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.mainSC.Name = "mainSC";
            // 
            // mainSC.Panel1
            // 
            this.mainSC.Panel1.Controls.Add(this.menuStrip1);
            // 
            // mainSC.Panel2
            // 
            this.mainSC.Panel2.Controls.Add(this.contentSC);
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.eACToolStripMenuItem1,
            this.signalRToolStripMenuItem1,
            this.connectionsToolStripMenuItem});
            resources.ApplyResources(this.menuStrip1, "menuStrip1");
            this.menuStrip1.Name = "menuStrip1";
            // 
            // eACToolStripMenuItem1
            // 
            this.eACToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.setStatusToolStripMenuItem,
            this.winServEACStartTool,
            this.registerEACServiceToolStripMenuItem,
            this.unregisterEACServiceToolStripMenuItem,
            this.locationToolStripMenuItem,
            this.buildTreeToolStripMenuItem,
            this.viewTaskQueueToolStripMenuItem,
            this.scheduleToolStripMenuItem});
            this.eACToolStripMenuItem1.Name = "eACToolStripMenuItem1";
            resources.ApplyResources(this.eACToolStripMenuItem1, "eACToolStripMenuItem1");
            this.eACToolStripMenuItem1.Click += new System.EventHandler(this.eACToolStripMenuItem1_Click);
            this.eACToolStripMenuItem1.MouseHover += new System.EventHandler(this.eACToolStripMenuItem1_MouseHover);
            // 
            // setStatusToolStripMenuItem
            // 
            this.setStatusToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.EACIdleToolStripMenu,
            this.EACActiveToolStripMenu,
            this.EACShutdownToolStripMenu});
            this.setStatusToolStripMenuItem.Name = "setStatusToolStripMenuItem";
            resources.ApplyResources(this.setStatusToolStripMenuItem, "setStatusToolStripMenuItem");
            // 
            // EACIdleToolStripMenu
            // 
            this.EACIdleToolStripMenu.Name = "EACIdleToolStripMenu";
            resources.ApplyResources(this.EACIdleToolStripMenu, "EACIdleToolStripMenu");
            this.EACIdleToolStripMenu.Click += new System.EventHandler(this.EACIdleToolStripMenu_Click);
            // 
            // EACActiveToolStripMenu
            // 
            this.EACActiveToolStripMenu.Name = "EACActiveToolStripMenu";
            resources.ApplyResources(this.EACActiveToolStripMenu, "EACActiveToolStripMenu");
            this.EACActiveToolStripMenu.Click += new System.EventHandler(this.EACActiveToolStripMenu_Click);
            // 
            // EACShutdownToolStripMenu
            // 
            this.EACShutdownToolStripMenu.Name = "EACShutdownToolStripMenu";
            resources.ApplyResources(this.EACShutdownToolStripMenu, "EACShutdownToolStripMenu");
            this.EACShutdownToolStripMenu.Click += new System.EventHandler(this.EACShutdownToolStripMenu_Click);
            // 
            // winServEACStartTool
            // 
            this.winServEACStartTool.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.EACWinServStart,
            this.EACWinServStop,
            this.EACWinServRestart});
            this.winServEACStartTool.Name = "winServEACStartTool";
            resources.ApplyResources(this.winServEACStartTool, "winServEACStartTool");
            this.winServEACStartTool.MouseHover += new System.EventHandler(this.winServEACStartTool_MouseHover);
            // 
            // EACWinServStart
            // 
            this.EACWinServStart.Name = "EACWinServStart";
            resources.ApplyResources(this.EACWinServStart, "EACWinServStart");
            this.EACWinServStart.Click += new System.EventHandler(this.EACWinServStart_Click);
            // 
            // EACWinServStop
            // 
            this.EACWinServStop.Name = "EACWinServStop";
            resources.ApplyResources(this.EACWinServStop, "EACWinServStop");
            this.EACWinServStop.Click += new System.EventHandler(this.EACWinServStop_Click);
            // 
            // EACWinServRestart
            // 
            this.EACWinServRestart.Name = "EACWinServRestart";
            resources.ApplyResources(this.EACWinServRestart, "EACWinServRestart");
            this.EACWinServRestart.Click += new System.EventHandler(this.EACWinServRestart_Click);
            // 
            // registerEACServiceToolStripMenuItem
            // 
            this.registerEACServiceToolStripMenuItem.Name = "registerEACServiceToolStripMenuItem";
            resources.ApplyResources(this.registerEACServiceToolStripMenuItem, "registerEACServiceToolStripMenuItem");
            this.registerEACServiceToolStripMenuItem.Click += new System.EventHandler(this.registerEACServiceToolStripMenuItem_Click);
            // 
            // unregisterEACServiceToolStripMenuItem
            // 
            this.unregisterEACServiceToolStripMenuItem.Name = "unregisterEACServiceToolStripMenuItem";
            resources.ApplyResources(this.unregisterEACServiceToolStripMenuItem, "unregisterEACServiceToolStripMenuItem");
            this.unregisterEACServiceToolStripMenuItem.Click += new System.EventHandler(this.unregisterEACServiceToolStripMenuItem_Click);
            // 
            // locationToolStripMenuItem
            // 
            this.locationToolStripMenuItem.Name = "locationToolStripMenuItem";
            resources.ApplyResources(this.locationToolStripMenuItem, "locationToolStripMenuItem");
            this.locationToolStripMenuItem.Click += new System.EventHandler(this.locationToolStripMenuItem_Click);
            // 
            // buildTreeToolStripMenuItem
            // 
            this.buildTreeToolStripMenuItem.Name = "buildTreeToolStripMenuItem";
            resources.ApplyResources(this.buildTreeToolStripMenuItem, "buildTreeToolStripMenuItem");
            this.buildTreeToolStripMenuItem.Click += new System.EventHandler(this.buildTreeToolStripMenuItem_Click);
            // 
            // viewTaskQueueToolStripMenuItem
            // 
            this.viewTaskQueueToolStripMenuItem.Name = "viewTaskQueueToolStripMenuItem";
            resources.ApplyResources(this.viewTaskQueueToolStripMenuItem, "viewTaskQueueToolStripMenuItem");
            this.viewTaskQueueToolStripMenuItem.Click += new System.EventHandler(this.viewTaskQueueToolStripMenuItem_Click);
            // 
            // signalRToolStripMenuItem1
            // 
            this.signalRToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.signalRReconnectToolMenu,
            this.signalRStartToolStripMenu,
            this.signalRStopToolStripMenu,
            this.signalRReStartToolStripMenu,
            this.locationToolStripMenuItem1});
            this.signalRToolStripMenuItem1.Name = "signalRToolStripMenuItem1";
            resources.ApplyResources(this.signalRToolStripMenuItem1, "signalRToolStripMenuItem1");
            this.signalRToolStripMenuItem1.Click += new System.EventHandler(this.signalRToolStripMenuItem1_Click);
            this.signalRToolStripMenuItem1.MouseHover += new System.EventHandler(this.signalRToolStripMenuItem1_MouseHover);
            // 
            // signalRReconnectToolMenu
            // 
            this.signalRReconnectToolMenu.Name = "signalRReconnectToolMenu";
            resources.ApplyResources(this.signalRReconnectToolMenu, "signalRReconnectToolMenu");
            this.signalRReconnectToolMenu.Click += new System.EventHandler(this.signalRReconnectToolMenu_Click);
            // 
            // signalRStartToolStripMenu
            // 
            this.signalRStartToolStripMenu.Name = "signalRStartToolStripMenu";
            resources.ApplyResources(this.signalRStartToolStripMenu, "signalRStartToolStripMenu");
            this.signalRStartToolStripMenu.Click += new System.EventHandler(this.signalRStartToolStripMenu_Click);
            // 
            // signalRStopToolStripMenu
            // 
            this.signalRStopToolStripMenu.Name = "signalRStopToolStripMenu";
            resources.ApplyResources(this.signalRStopToolStripMenu, "signalRStopToolStripMenu");
            this.signalRStopToolStripMenu.Click += new System.EventHandler(this.signalRStopToolStripMenu_Click);
            // 
            // signalRReStartToolStripMenu
            // 
            this.signalRReStartToolStripMenu.Name = "signalRReStartToolStripMenu";
            resources.ApplyResources(this.signalRReStartToolStripMenu, "signalRReStartToolStripMenu");
            this.signalRReStartToolStripMenu.Click += new System.EventHandler(this.signalRReStartToolStripMenu_Click);
            // 
            // locationToolStripMenuItem1
            // 
            this.locationToolStripMenuItem1.Name = "locationToolStripMenuItem1";
            resources.ApplyResources(this.locationToolStripMenuItem1, "locationToolStripMenuItem1");
            this.locationToolStripMenuItem1.Click += new System.EventHandler(this.locationToolStripMenuItem1_Click);
            // 
            // connectionsToolStripMenuItem
            // 
            this.connectionsToolStripMenuItem.Name = "connectionsToolStripMenuItem";
            resources.ApplyResources(this.connectionsToolStripMenuItem, "connectionsToolStripMenuItem");
            this.connectionsToolStripMenuItem.Click += new System.EventHandler(this.connectionsToolStripMenuItem_Click);
            // 
            // EAMContextMenu
            // 
            this.EAMContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.getEAMStatusToolStripMenuItem,
            this.saveSimFileToolStripMenuItem,
            this.getTaskStatusToolStripMenuItem});
            this.EAMContextMenu.Name = "EACContextMenu";
            resources.ApplyResources(this.EAMContextMenu, "EAMContextMenu");
            // 
            // getEAMStatusToolStripMenuItem
            // 
            this.getEAMStatusToolStripMenuItem.Name = "getEAMStatusToolStripMenuItem";
            resources.ApplyResources(this.getEAMStatusToolStripMenuItem, "getEAMStatusToolStripMenuItem");
            this.getEAMStatusToolStripMenuItem.Click += new System.EventHandler(this.getEAMStatusToolStripMenuItem_Click);
            // 
            // saveSimFileToolStripMenuItem
            // 
            this.saveSimFileToolStripMenuItem.Name = "saveSimFileToolStripMenuItem";
            resources.ApplyResources(this.saveSimFileToolStripMenuItem, "saveSimFileToolStripMenuItem");
            // 
            // getTaskStatusToolStripMenuItem
            // 
            this.getTaskStatusToolStripMenuItem.Name = "getTaskStatusToolStripMenuItem";
            resources.ApplyResources(this.getTaskStatusToolStripMenuItem, "getTaskStatusToolStripMenuItem");
            this.getTaskStatusToolStripMenuItem.Click += new System.EventHandler(this.getTaskStatusToolStripMenuItem_Click);
            // 
            // scheduleToolStripMenuItem
            // 
            this.scheduleToolStripMenuItem.Name = "scheduleToolStripMenuItem";
            resources.ApplyResources(this.scheduleToolStripMenuItem, "scheduleToolStripMenuItem");
            this.scheduleToolStripMenuItem.Click += new System.EventHandler(this.scheduleToolStripMenuItem_Click);
            // 
            // mainForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.mainSC);
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "mainForm";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Form1_Closing);
            this.contentSC.Panel1.ResumeLayout(false);
            this.contentSC.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.contentSC)).EndInit();
            this.contentSC.ResumeLayout(false);
            this.rightPanelSC.Panel1.ResumeLayout(false);
            this.rightPanelSC.Panel2.ResumeLayout(false);
            this.rightPanelSC.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rightPanelSC)).EndInit();
            this.rightPanelSC.ResumeLayout(false);
            this.mainSC.Panel1.ResumeLayout(false);
            this.mainSC.Panel1.PerformLayout();
            this.mainSC.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.mainSC)).EndInit();
            this.mainSC.ResumeLayout(false);
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.EAMContextMenu.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TextBox sendTB;
        private System.Windows.Forms.Button sendBtn;
        private System.Windows.Forms.SplitContainer contentSC;
        private System.Windows.Forms.SplitContainer rightPanelSC;
        private System.Windows.Forms.SplitContainer mainSC;
        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem connectionsToolStripMenuItem;
        private System.Windows.Forms.TreeView mainTV;
        private System.Windows.Forms.ComboBox clientListCB;
        private System.Windows.Forms.ToolStripMenuItem eACToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem setStatusToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem EACIdleToolStripMenu;
        private System.Windows.Forms.ToolStripMenuItem EACActiveToolStripMenu;
        private System.Windows.Forms.ToolStripMenuItem EACShutdownToolStripMenu;
        private System.Windows.Forms.ToolStripMenuItem signalRToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem signalRReconnectToolMenu;
        private System.Windows.Forms.ToolStripMenuItem signalRStartToolStripMenu;
        private System.Windows.Forms.ToolStripMenuItem signalRStopToolStripMenu;
        private System.Windows.Forms.ToolStripMenuItem signalRReStartToolStripMenu;
        private System.Windows.Forms.ToolStripMenuItem winServEACStartTool;
        private System.Windows.Forms.ToolStripMenuItem EACWinServStart;
        private System.Windows.Forms.ToolStripMenuItem EACWinServStop;
        private System.Windows.Forms.ToolStripMenuItem EACWinServRestart;
        private System.Windows.Forms.ToolStripMenuItem registerEACServiceToolStripMenuItem;
        private System.Windows.Forms.RichTextBox mainRTB;
        private System.Windows.Forms.ToolStripMenuItem locationToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem locationToolStripMenuItem1;
        private System.Windows.Forms.ContextMenuStrip EAMContextMenu;
        private System.Windows.Forms.ToolStripMenuItem getEAMStatusToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem saveSimFileToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem getTaskStatusToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem unregisterEACServiceToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem buildTreeToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem viewTaskQueueToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem scheduleToolStripMenuItem;

        private bool _signalRValid = false;
        private string _signalRURL = "http://localhost:1338/";
        private string _signalRProcName = "SignalRSelfHost";
        private string _signalREXEFilePath = "";

        private string _eacWinServName = "EAC Service";
        private string _EACEXEFilePath = "";

        private string _dbcFileName = "config.dbc";
        private string _dbcPath = "";
        private string _configFilepath = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "config.xml");

        private System.Data.DataSet _configDS = new System.Data.DataSet();

        private eacDefinitions.dbcClass _eacDBC;
        private signalRChatClient _chatProgram;
        private winServiceClass _eacWinServ;

        /// <summary>
        /// Colours for RTB depending on origins from internal or external signalR connections
        /// </summary>
        private System.Drawing.Color _colorLocalTB = System.Drawing.Color.Cyan;
        private System.Drawing.Color _colorExternalTB = System.Drawing.Color.LawnGreen;

        private bool _formInitialized = false;
    }
}
