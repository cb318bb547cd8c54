using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using MCEGoldGUI.Emax.Simplified.TestSetup;
using MCEGoldGUI.Mce.Simplified.TestSetup;
using MCEGoldGUI.Simplified;
using Xunit;
using ZenroLin;
using ZenroLin.Simplified;

namespace MCEGoldGUI.Tests
{
    [Collection("analyst gui")]
    public class SimplifiedGuiTests
    {
        readonly AnalystGuiFixture _f;

        public SimplifiedGuiTests(AnalystGuiFixture f)
        {
            _f = f;
        }

        static Control Find(Control parent, string name)
        {
            return parent.Controls.Find(name, true).Single();
        }

        /// <summary>
        /// Opens the test selection of a tech class as the container's test setup button does once
        /// AbilityToTest.AllowedToTest has let the user test (tester, licence and rights are checked there).
        /// </summary>
        static TestSelectionForm OpenTestSelection(SimpleContainerController controller, Form view, BelmemexTechClass techClass)
        {
            string step = techClass == BelmemexTechClass.MCE ? "ShowMceTestSetup" : "ShowEmaxTestSetup";
            typeof(SimpleContainerController).GetMethod(step, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(controller, null);
            return Find(view, "mainPanel").Controls.OfType<TestSelectionForm>().Single();
        }


        [Fact]
        public void ContainerStacksAndClosesFormsByCategoryAndShowsNavigation()
        {
            SimpleContainerController controller = _f.NewController();
            Form view = controller.GetContainerForm();
            view.Show();
            try
            {
                // Home alone: Exit in place of Back, Home disabled.
                Assert.IsType<Home>(Find(view, "mainPanel").Controls[0]);
                Assert.True(Find(view, "btnExit").Visible);
                Assert.False(Find(view, "btnBack").Visible);
                Assert.False(Find(view, "btnHome").Enabled);

                var emax1 = new TestSelectionForm();
                var emax2 = new TestSelectionForm();
                var messages = new TestSelectionForm();
                controller.AddForm(emax1, DisplayCategory.Emax);
                controller.AddForm(emax2, DisplayCategory.Emax);
                controller.AddForm(messages, DisplayCategory.Messages);
                Assert.True(Find(view, "btnBack").Visible);
                Assert.False(Find(view, "btnExit").Visible);
                Assert.True(Find(view, "btnHome").Enabled);

                // Back closes the top form of the top category only.
                controller.CloseTopMostForm();
                Assert.True(messages.IsDisposed);
                Assert.False(emax2.IsDisposed);
                controller.CloseTopMostForm();
                Assert.True(emax2.IsDisposed);
                Assert.False(emax1.IsDisposed);

                // Home closes every other category and leaves Exit.
                controller.DisplayHome();
                Assert.True(emax1.IsDisposed);
                Assert.True(Find(view, "btnExit").Visible);
                Assert.False(Find(view, "btnHome").Enabled);
            }
            finally
            {
                view.Dispose();
                controller.Dispose();
            }
        }

        [Theory]
        [InlineData(BelmemexTechClass.MCE, new[] { "AC Standard", "Polarization Index", "RIC", "Step Voltage", "MCE Auto" },
            new[] { typeof(ACStandardTestSetupForm), typeof(PolarizationIndexTestSetupForm), typeof(RICTestSetupForm), typeof(StepVoltageTestSetupForm), typeof(ACStandardTestSetupForm) })]
        [InlineData(BelmemexTechClass.EMax, new[] { "Demodulation", "Power", "EMAX Auto", "Eccentricity", "Rotor Evaluation", "In-Rush", "DC Power", "DC Current", "DC In-Rush" },
            new[] { typeof(FormBasicTestSetup), typeof(FormPowerTestSetup), typeof(EmaxAutoTestSetupForm), typeof(FormBasicTestSetup),
                    typeof(FormBasicTestSetup), typeof(MCEGoldGUI.Emax.Simplified.TestSetup.Forms.InRushTestSetupForm), typeof(FormBasicDCTestSetup), typeof(FormBasicDCTestSetup),
                    typeof(MCEGoldGUI.Emax.Simplified.TestSetup.Forms.DCInRushTestSetupForm) })]
        public void TestSelectionShowsTheSetupFormOfEachTestTypeOfTheAsset(BelmemexTechClass techClass, string[] testNames, Type[] formTypes)
        {
            _f.NewActiveInductionMotor();
            SimpleContainerController controller = _f.NewController();
            Form view = controller.GetContainerForm();
            view.Show();
            try
            {
                TestSelectionForm selection = OpenTestSelection(controller, view, techClass);
                Control panel = Find(selection, "buttonPanel");
                Button[] buttons = panel.Controls.OfType<Button>().ToArray();
                Assert.Equal(testNames, buttons.Select(b => b.Text).ToArray());
                // The buttons lie in their panel's sight (was 100 x 12: none showed); the set-up panel's empty label takes no room
                // (was a 160 x 20 "Label", drawn over the set-up form's View Message).
                Assert.All(buttons, b => Assert.True(panel.ClientRectangle.Contains(b.Bounds), b.Text + " " + b.Bounds));
                Assert.Equal(0, Find(selection, "label1").Width);

                for (int i = 0; i < buttons.Length; i++)
                {
                    selection.SelectTestToDisplay(((BelmemexAssetTechSummary)buttons[i].Tag).TestType);
                    Form shown = Find(selection, "testSetupPanel").Controls.OfType<Form>().First(f => f.Visible);
                    Assert.IsType(formTypes[i], shown);
                    Assert.Equal(((BelmemexAssetTechSummary)buttons[i].Tag).TestType, ((ITestSetupView)shown).TestSetup.TestType);
                    // Its Start button in the form's sight (the form was 176 x 108), its placeholder picture blank: not opaque black.
                    var start = (Button)Find(shown, "btnStart");
                    Assert.True(shown.ClientRectangle.Contains(start.Bounds), start.Bounds.ToString());
                    var image = (System.Drawing.Bitmap)start.ImageList.Images[start.ImageIndex];
                    Assert.Equal(0, image.GetPixel(image.Width / 2, image.Height / 2).A);
                }
            }
            finally
            {
                view.Dispose();
                controller.Dispose();
            }
        }

        [Fact]
        public void SetupEditSavedFromTheSetupFormLandsInTheDatabase()
        {
            string asset = _f.NewActiveInductionMotor();
            // A stator MCE test has been performed, so the save is not offered for forwarding to all tests.
            _f.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id) VALUES (@p0, '2020-01-02 03:04:05', 1, 1, @p1, 1)", asset, AnalystGuiFixture.AssetSite);
            SimpleContainerController controller = _f.NewController();
            Form view = controller.GetContainerForm();
            view.Show();
            try
            {
                TestSelectionForm selection = OpenTestSelection(controller, view, BelmemexTechClass.MCE);
                selection.SelectTestToDisplay(BelmemexTestTypes.PolarizationIndex);
                var form = (PolarizationIndexTestSetupForm)Find(selection, "testSetupPanel").Controls.OfType<Form>().First(f => f.Visible);
                Assert.Equal("500", ((ComboBox)Find(Find(form, "VoltageControl"), "cboxListValues")).Text);
                // Its Simple Test Setup button in Start's row, as on the other set-up forms (was at 8,292, 64 high: cut off in
                // the program's set-up panel, 334 high in the main window).
                Assert.Equal(Find(form, "btnStart").Top, Find(form, "simpleTestSetup").Top);

                // The full set-up (the form's button) opens in its dialog; there the user picks 1000 V and saves, then
                // closes it. The "saved" message box is answered as the user would.
                bool[] enabled = null;
                string lowLimitText = null;
                var closer = new Timer { Interval = 300 };
                closer.Tick += (o, e) => { foreach (Form f in Application.OpenForms.Cast<Form>().ToList()) { if (f.GetType().Name.Contains("MessageBox")) f.Close(); } };
                var user = new Timer { Interval = 300 };
                user.Tick += (o, e) =>
                {
                    user.Stop();
                    Form dialog = Application.OpenForms.OfType<MCEGoldGUI.Emax.Simplified.TestSetup.Forms.SimpleTestSetupDisplay>().Single();
                    try
                    {
                        var voltage = (ComboBox)Find(Find(dialog, "VoltageControl"), "cboxListValues");
                        var save = (Button)Find(dialog, "btnSave");
                        enabled = new[] { voltage.Enabled, save.Enabled };
                        lowLimitText = Find(Find(dialog, "simpleLowLimitShutoff1"), "checkBox1").Text;
                        voltage.SelectedIndex = voltage.Items.Cast<object>().ToList().FindIndex(v => v.ToString() == "1000");
                        save.PerformClick();
                    }
                    finally
                    {
                        dialog.Close();
                    }
                };
                closer.Start();
                user.Start();
                ((Button)Find(form, "simpleTestSetup")).PerformClick();
                closer.Stop();

                // Its voltage box and Save button can be used (were greyed out: Mono's ShowDialog disabled the set-up form in it).
                Assert.Equal(new[] { true, true }, enabled);
                // The low-limit check box has no placeholder text (was "Check Box"; its lblPoint names the point).
                Assert.Equal("", lowLimitText);
                Assert.Equal(1000.0, Convert.ToDouble(_f.Scalar("SELECT data_value FROM ts_asset_num_data WHERE asset_UUID = @p0 AND ts_id = 1", asset)));
                // The set-up the form's Start hands on to the test, and its voltage box, have the value saved.
                Assert.Equal(ZenroLin.Enums.Voltage.OneThousand, ((ZenroLin.Mce.Test.PITestSetup)form.TestSetup).Voltage);
                Assert.Equal("1000", ((ComboBox)Find(Find(form, "VoltageControl"), "cboxListValues")).Text);
            }
            finally
            {
                view.Dispose();
                controller.Dispose();
            }
        }
    }
}
