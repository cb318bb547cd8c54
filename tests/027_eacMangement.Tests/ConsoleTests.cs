using System;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace eacMangement.Tests
{
    public class ConsoleTests : IClassFixture<EacConsoleFixture>
    {
        readonly EacConsoleFixture _eac;

        public ConsoleTests(EacConsoleFixture eac) { _eac = eac; }

        static T Field<T>(object o, string name) => (T)o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(o);

        static void Call(object o, string name, params object[] args) => o.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(o, args);

        /// <summary>The task queue viewer lists the EAC's tasks, newest first, with their EAM and the task type decoded.</summary>
        [Fact]
        public void TaskQueueListsTheTasksNewestFirst()
        {
            string connection = new eacDefinitions.dbcClass(System.IO.Path.Combine(_eac.Folder, "config.dbc")).LocalConnection.GetSqlAuthenticationConnectionString();
            System.Data.DataTable table = null;
            // A failed query shows its error in a message box: answered, so that the test fails instead of waiting.
            var shown = FormsTestSupport.MessageBoxAnswerer.Run(() =>
            {
                using (var viewer = new dataSetViewerForm(connection, 0))
                {
                    table = (System.Data.DataTable)Field<DataGridView>(viewer, "mainDGV").DataSource;
                }
            }, (caption, text) => DialogResult.OK);
            Assert.True(shown.Count == 0, string.Join(" / ", shown));
            Assert.Equal(2, table.Rows.Count);
            Assert.Equal("EAM Fan", table.Rows[0]["eam_name"]);
            Assert.Equal("EAM Pump", table.Rows[1]["eam_name"]);
            Assert.NotEqual("", table.Rows[1]["task_type"].ToString());
        }

        /// <summary>
        /// A command sent from the console (Send with getEACStatus) reaches the other clients of the hub as a BOD, and
        /// the EAC's reply through the hub shows in the console's log.
        /// </summary>
        [Fact]
        public void CommandGoesThroughTheHubAndTheReplyIsShown()
        {
            var received = new System.Collections.Concurrent.ConcurrentQueue<string>();
            bool connected = false;
            var eac = new signalRChatClient(_eac.HubUrl, "", m => received.Enqueue(m), ref connected);
            Assert.True(connected);
            try
            {
                using (var form = _eac.NewConsole())
                {
                    // The command box, Send and the log in sight in the console, none over another.
                    Func<string, System.Drawing.Rectangle> place = name =>
                    {
                        var control = Field<Control>(form, name);
                        var bounds = control.Bounds;
                        for (var parent = control.Parent; !(parent is Form); parent = parent.Parent) bounds.Offset(parent.Location);
                        return bounds;
                    };
                    var places = new[] { "sendTB", "sendBtn", "mainRTB" }.Select(place).ToArray();
                    Assert.All(places, p => Assert.True(form.ClientRectangle.Contains(p) && p.Width > 50, p.ToString()));
                    Assert.False(places[0].IntersectsWith(places[1]) || places[0].IntersectsWith(places[2]) || places[1].IntersectsWith(places[2]));
                    Field<TextBox>(form, "sendTB").Text = "getEACStatus";
                    Call(form, "sendBtn_Click", form, EventArgs.Empty);
                    Func<bool> command_received = () => received.Any(m => new eacDefinitions.bodInterface(m).getInterfaceName == "getEACStatus");
                    for (int i = 0; i < 50 && !command_received(); i++) Thread.Sleep(100);
                    Assert.True(command_received());

                    eac.SendToOtherClients("syncStatus", "\"message_text\" : \"EAC idle\"");
                    var log = Field<RichTextBox>(form, "mainRTB");
                    for (int i = 0; i < 50 && !log.Text.Contains("EAC idle"); i++) { Thread.Sleep(100); Application.DoEvents(); }
                    Assert.Contains("EAC idle", log.Text);
                }
            }
            finally
            {
                eac.disconnect();
            }
        }

        /// <summary>
        /// Get EAM Status and Get Task Status on an EAM's context menu go to every client of the hub, the console itself
        /// among them: the console stays responsive and shows each answer in its log.
        /// </summary>
        [Fact]
        public void EamMenusStatusCommandsShowTheirAnswerInTheLog()
        {
            string log = "";
            FormsTestSupport.MessageBoxAnswerer.Run(() =>
            {
                using (var form = _eac.NewConsole())
                {
                    form.Show();
                    var tree = Field<TreeView>(form, "mainTV");
                    var eam = tree.Nodes[0].Nodes[0];
                    Call(form, "eamTreeNode_NodeMouseClick", tree, new TreeNodeMouseClickEventArgs(eam, MouseButtons.Right, 1, eam.Bounds.X + 2, eam.Bounds.Y + 2));
                    Field<ToolStripMenuItem>(form, "getEAMStatusToolStripMenuItem").PerformClick();
                    Field<ToolStripMenuItem>(form, "getTaskStatusToolStripMenuItem").PerformClick();
                    var rtb = Field<RichTextBox>(form, "mainRTB");
                    for (int i = 0; i < 50 && !(rtb.Text.Contains(EacConsoleFixture.Eam1) && rtb.Text.Contains("77548106")); i++) { Thread.Sleep(100); Application.DoEvents(); }
                    log = rtb.Text;
                }
            }, (caption, text) => DialogResult.OK, null, 30000);
            Assert.Contains(EacConsoleFixture.Eam1, log);
            Assert.Contains("77548106-2831-49D7-9B78-057C10291EB3", log);
        }

        /// <summary>The console's tree, read from the EAC's local database at its start: the EAC (its alias and site) over the
        /// EAMs linked to it.</summary>
        [Fact]
        public void TreeShowsTheEacWithItsEams()
        {
            using (var form = _eac.NewConsole())
            {
                var tree = Field<TreeView>(form, "mainTV");
                Assert.Equal(1, tree.Nodes.Count);
                Assert.Equal("Plant EAC - [North Plant]", tree.Nodes[0].Text);
                Assert.Equal(EacConsoleFixture.EacUuid, tree.Nodes[0].Tag);
                Assert.Equal(new[] { "EAM Pump|" + EacConsoleFixture.Eam1, "EAM Fan|" + EacConsoleFixture.Eam2 },
                             tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text + "|" + n.Tag).ToArray());
            }
        }

        /// <summary>config.xml as the console's own repair writes it, the Files folder first (no settings file there) and the
        /// SignalR folder second: the console takes the settings file from the second and reads its database.</summary>
        [Fact]
        public void SettingsFileIsTakenFromTheSecondListedFolder()
        {
            string config = System.IO.Path.Combine(_eac.Folder, "config.xml");
            string kept = System.IO.File.ReadAllText(config);
            var paths = new System.Data.DataSet("interface").Tables.Add("dbc_output_paths");
            paths.Columns.Add("path");
            paths.Rows.Add(System.IO.Path.Combine(_eac.Folder, "Files", "config.dbc"));
            paths.Rows.Add(System.IO.Path.Combine(_eac.Folder, "config.dbc"));
            paths.DataSet.WriteXml(config);
            try
            {
                using (var form = _eac.NewConsole())
                {
                    var tree = Field<TreeView>(form, "mainTV");
                    Assert.Equal(1, tree.Nodes.Count);
                    Assert.Equal("Plant EAC - [North Plant]", tree.Nodes[0].Text);
                }
            }
            finally
            {
                System.IO.File.WriteAllText(config, kept);
            }
        }

        /// <summary>With no hub at the SignalR address the console opens unconnected and says so.</summary>
        [Fact]
        public void NoHubRunningLeavesTheConsoleUnconnected()
        {
            bool connected = true;
            new signalRChatClient("http://127.0.0.1:9/", "", m => { }, ref connected);
            Assert.False(connected);
        }
    }
}
