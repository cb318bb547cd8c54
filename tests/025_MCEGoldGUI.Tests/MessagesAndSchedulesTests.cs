using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using MCEGoldGUI.Simplified;
using MCEGoldGUI.Simplified.Messaging;
using MCEGoldGUI.Simplified.Scheduler;
using Xunit;

namespace MCEGoldGUI.Tests
{
    /// <summary>
    /// The container's Compose and Schedules buttons (SimpleContainerController.DisplayComposeMessage and
    /// DisplaySchedules) on the active motor, with the rows the data layer reads put in the database.
    /// </summary>
    [Collection("analyst gui")]
    public class MessagesAndSchedulesTests
    {
        readonly AnalystGuiFixture _f;

        public MessagesAndSchedulesTests(AnalystGuiFixture f)
        {
            _f = f;
        }

        static Control Find(Control parent, string name)
        {
            return parent.Controls.Find(name, true).Single();
        }

        /// <summary>The asset chosen in the asset list, as the container hears of it.</summary>
        static void SelectAsset(string asset)
        {
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(null, new ZenroLin.AssetManager.Asset
            {
                AssetUUID = asset, AssetOrgSite = AnalystGuiFixture.AssetSite, UserTagIdent = "Pump 1",
                AssetType = belmemex.util.BelmemexAssetType.ASSET_TYPE_INDUCTION_MOTOR
            });
        }

        /// <summary>Answers every message box with its default button while the action runs; returns how many there were.</summary>
        static int AnsweringMessageBoxes(Action action)
        {
            int seen = 0;
            var answerer = new Timer { Interval = 200 };
            answerer.Tick += (o, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (f.GetType().Name.Contains("MessageBox"))
                    {
                        seen++;
                        f.Close();
                    }
                }
            };
            answerer.Start();
            try { action(); }
            finally { answerer.Stop(); }
            return seen;
        }

        string AddAgent(string first, string last)
        {
            string agent = Guid.NewGuid().ToString().ToUpper();
            _f.Exec("INSERT INTO agent (agent_uuid, name, org_agent_site, rstat_type_code) VALUES (@p0, @p1, @p2, 1)", agent, first, AnalystGuiFixture.AssetSite);
            _f.Exec("INSERT INTO belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code) VALUES (@p0, @p1, @p2, @p3, 1)", agent, first.ToLower(), first, last);
            return agent;
        }

        [Fact]
        public void ComposedMessageOnTheStatorsTestIsWrittenToTheDatabase()
        {
            string asset = _f.NewActiveInductionMotor();
            // The site the message is written from (its enterprise stamps the rows).
            _f.Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, rstat_type_code) VALUES (@p0, 7, 1, 'Plant', 1)", AnalystGuiFixture.AssetSite);
            // The asset note (message class 1, type 1) carries the section and test it is about as its characteristics 1 and 2 (the schema's).
            SimpleContainerController controller = _f.NewController();
            Form view = controller.GetContainerForm();
            view.Show();
            SelectAsset(asset);
            // The form the container's Compose button shows for the selected asset.
            var form = new FormCompose(Field<BelteDor.Messaging.MessagesBL>(controller, "messagesBL"), Field<BelteDor.AssetManager.AssetInfoBL>(controller, "assetInfoBL"), controller.CurrentSelection);
            form.Show();
            try
            {
                // The section list holds the motor's stator, and one of its tests is chosen.
                Assert.Equal("Stator", Find(form, "assetSectionCB").Text);
                var tests = (ComboBox)Find(form, "testCB");
                // Each caption on the line of its box (were one column: the three captions above the three boxes).
                Assert.Equal(new[] { Find(form, "testLB").Top, Find(form, "subjectLB").Top, Find(form, "assetSectionLB").Top }, new[] { tests.Top, Find(form, "subjectTB").Top, Find(form, "assetSectionCB").Top });
                tests.SelectedItem = tests.Items.Cast<ComboBoxItem>().Single(i => i.Text == "Polarization Index");
                Find(form, "subjectTB").Text = "Loose terminal";
                Find(form, "messageRTB").Text = "Terminal box lid found open.";

                Action save = () => typeof(FormCompose).GetMethod("saveBT_Click", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(form, new object[] { form, EventArgs.Empty });
                // Saved while the database cannot be reached: no "Message Saved Successfully", nothing written, the form stays open.
                _f.Token.Database = "unreachable";
                try { Assert.Equal(0, AnsweringMessageBoxes(save)); }
                finally { _f.Token.Database = AnalystGuiFixture.DatabaseName; }
                Assert.Null(_f.Scalar("SELECT msg_UUID FROM asset_msgs WHERE asset_UUID = @p0", asset));
                Assert.True(form.Visible);

                // "Message Saved Successfully" alone.
                Assert.Equal(1, AnsweringMessageBoxes(save));

                object msg = _f.Scalar("SELECT msg_UUID FROM asset_msgs WHERE asset_UUID = @p0", asset);
                Assert.NotNull(msg);
                Assert.Equal("Loose terminal", _f.Scalar("SELECT title FROM messages WHERE UUID = @p0", msg));
                // The body is kept Unicode-encoded behind the data layer's marker.
                Assert.EndsWith("Terminal box lid found open.", Encoding.Unicode.GetString((byte[])_f.Scalar("SELECT data_value FROM messages WHERE UUID = @p0", msg)));
                // The section and the test chosen go with it.
                Assert.Equal("1", _f.Scalar("SELECT data_value FROM msg_chr_data WHERE msg_UUID = @p0 AND belmemex_msg_nc_type_id = 1", msg));
                Assert.Equal("2", _f.Scalar("SELECT data_value FROM msg_chr_data WHERE msg_UUID = @p0 AND belmemex_msg_nc_type_id = 2", msg));
            }
            finally
            {
                form.Dispose();
                view.Dispose();
                controller.Dispose();
            }
        }

        /// <summary>A note on the asset by the agent, as the Compose window saves it (asset note: class 1, type 1).</summary>
        void AddNote(string asset, string agent, string title)
        {
            // The motor is installed in the plant: the message list lists the notes of installed assets.
            _f.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, rstat_type_code) VALUES (@p0, @p1, '2024-01-01', @p2, @p2, 1)",
                asset, Guid.NewGuid().ToString(), AnalystGuiFixture.AssetSite);
            string msg = Guid.NewGuid().ToString().ToUpper();
            _f.Exec("INSERT INTO messages (UUID, gmt_created, msg_type_id, agent_uuid, msg_class_id, data_value, title, rstat_type_code) VALUES (@p0, '2024-02-01 08:00:00', 1, @p1, 1, @p2, @p3, 1)",
                msg, agent, Encoding.Unicode.GetBytes(title), title);
            _f.Exec("INSERT INTO asset_msgs (asset_UUID, msg_UUID, asset_org_site, rstat_type_code) VALUES (@p0, @p1, @p2, 1)", asset, msg, AnalystGuiFixture.AssetSite);
        }

        [Fact]
        public void MessageCenterShowsTheNotesOfTheAssetSelectedWhileItIsOpen()
        {
            string agent = AddAgent("Terry", "Tester");
            string first = _f.NewActiveInductionMotor();
            AddNote(first, agent, "Loose terminal");
            string second = _f.NewActiveInductionMotor();
            AddNote(second, agent, "Bearing noise");

            SimpleContainerController controller = _f.NewController();
            Form view = controller.GetContainerForm();
            view.Show();
            SelectAsset(first);
            MessageCenter center = null;
            try
            {
                controller.DisplayMessageCenter();
                center = Find(view, "mainPanel").Controls.OfType<MessageCenter>().Single();
                ListView messages = (ListView)Find(center, "messagesListView");
                Assert.Equal(new[] { "Loose terminal" }, messages.Items.Cast<ListViewItem>().Select(i => i.SubItems[2].Text));

                // Another motor chosen in the asset list while the message center stays open: its notes alone.
                SelectAsset(second);
                Assert.Equal(new[] { "Bearing noise" }, messages.Items.Cast<ListViewItem>().Select(i => i.SubItems[2].Text));
            }
            finally
            {
                center?.CloseFormStackable();
                view.Dispose();
                controller.Dispose();
            }
        }

        static T Field<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(o);
        }

        [Fact]
        public void ScheduleListLoadsWithTheAssignedTestsAndMessage()
        {
            string asset = _f.NewActiveInductionMotor();
            string planner = AddAgent("Pat", "Planner");
            // The motor is installed in the plant: the schedule list lists the schedules of installed assets.
            _f.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, rstat_type_code) VALUES (@p0, @p1, '2024-01-01', @p2, @p2, 1)",
                asset, Guid.NewGuid().ToString(), AnalystGuiFixture.AssetSite);
            string msg = Guid.NewGuid().ToString().ToUpper();
            // The schedule's message (an asset schedule note: class 1, type 9).
            _f.Exec("INSERT INTO messages (UUID, gmt_created, msg_type_id, agent_uuid, msg_class_id, data_value, title, rstat_type_code) VALUES (@p0, '2024-02-01 08:00:00', 9, @p1, 1, @p2, 'Check', 1)",
                msg, planner, Encoding.ASCII.GetBytes("Bring the clamp meter."));
            // The tests assigned to the schedule, as the schedule editor writes them.
            string detail = "<NewDataSet><actions><belmemex_tech_class_id>1</belmemex_tech_class_id><test_type_id>2</test_type_id><belmemex_as_sect_id>1</belmemex_as_sect_id></actions></NewDataSet>";
            _f.Exec("INSERT INTO as_schedule (asset_UUID, asset_org_site, user_tag_ident, gmt_created, scheduled_date, by_agent_uuid, assigned_agent_uuid, agent_uuid, as_sched_config_id, msg_UUID, schedule_detail) VALUES (@p0, @p1, 'Insulation check', '2024-02-01', '2024-03-01', @p2, @p2, @p2, 0, @p3, @p4)",
                asset, AnalystGuiFixture.AssetSite, planner, msg, Encoding.ASCII.GetBytes(detail));

            SimpleContainerController controller = _f.NewController();
            Form view = controller.GetContainerForm();
            view.Show();
            SelectAsset(asset);
            try
            {
                Assert.Equal(0, AnsweringMessageBoxes(controller.DisplaySchedules));
                ScheduleCenter center = Find(view, "mainPanel").Controls.OfType<ScheduleCenter>().Single();
                ListView schedules = (ListView)Find(center, "scheduleLV");
                Assert.Equal("Insulation check", Assert.Single(schedules.Items.Cast<ListViewItem>()).Text);
                string content = Find(center, "messageContentLB").Text;
                Assert.Contains("Stator Polarization Index", content);
                Assert.Contains("Bring the clamp meter.", content);
            }
            finally
            {
                view.Dispose();
                controller.Dispose();
            }
        }
    }
}
