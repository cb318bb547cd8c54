using System;
using System.Data;
using System.Linq;
using ZenroLin.Emax.Test;
using ZenroLin;

namespace BelteDor
{
    ///<summary>
    /// This entity is simply a replacement for the former BelteDor.test. 
    /// This is the motherload for all data capture. Since it doesn't have any of the
    /// business logic of the Test class, it makes more sense simply to have a separate data entity
    /// to handle data capture
    ///</summary>
    public class EmaxDataCapture
    {
        /// <summary>
        /// One calculation log serves every capture method on this instance. Each run sets it up
        /// twice: once from the ATD for data capture and once under a graph title.
        /// </summary>
        private Emax.belmemex.emax.CalculationLog calculationLog;
        private ReferenceObjects refs;

        /// <summary>
        /// The references are kept for the whole lifetime of the instance. Every ATD, test driver
        /// and calculator built here receives them.
        /// </summary>
        public EmaxDataCapture(ReferenceObjects references)
        {
            this.calculationLog = new Emax.belmemex.emax.CalculationLog(references.UI);
            this.refs = references;
        }

        /// <summary>
        /// Builds an ATD from the AC power setup, captures from the core board, then runs the power
        /// calculations. If capture or calculation fails, the partly filled ATD is returned without
        /// default values or graph log setup. Exceptions are displayed and then rethrown.
        /// </summary>
        public ZenroLin.belmemex.emax.ActiveTestData Power(PowerTestSetup testSetup)
        {
            try
            {
                ZenroLin.belmemex.emax.ActiveTestData atd = CreateAtdWithCommonProperties(testSetup);
                ZenroLin.belmemex.emax.ActiveTestData.clsPower power = atd.power;

                power.CarrierFreq = (float)testSetup.LineFrequency;
                power.CurrentTransformer = testSetup.CurrentTransformerScale;
                power.PotentialTransformer = testSetup.PotentialTransformerScale;
                power.PhaseConfiguration = Convert.ToInt32(testSetup.PhaseConfiguration);
                power.PhaseRotationSeq = Convert.ToInt32(testSetup.PhaseSequence);
                power.PhaseAngle = Convert.ToInt32(testSetup.PhaseAngle);
                power.MissingCurrents = (int)testSetup.MissingCurrent;
                power.ProbeSetting = testSetup.Probe.Id;
                power.BelmemexTechTypeId = GetCurrentTechTypeId();

                // Check for connection to MTAP
                try
                {
                    // Any failure while reading the MTAP state is only logged, and the test
                    // carries on. In that case m_UsingMtapPT and the MTAP info on the ATD are left
                    // as CreateAtdWithCommonProperties produced them.
                    bool IsMtapConnected = Emax.belmemex.emax.Mtap.IsConnected(refs.GetComponentRef("MCIRunM"));
                    atd.com.m_UsingMtapPT = IsMtapConnected;
                    Debug.WriteLine(":: ATD.com.m_UsingMtapPT is " + atd.com.m_UsingMtapPT.ToString());

                    // Save MTAP information to ATD
                    Emax.belmemex.emax.Mtap.SetMtapInfoOnATD(atd);

                }
                catch (Exception ex)
                {
                    Debug.WriteLine("Attempted to get the MTAP PT value from the test selection window: FAILED");
                }

                // Check that the Probe is valid before beginning data capture
                if(atd.power.ProbeSetting == -1)
                {
                    // A ProbeSetting of -1 means no probe was chosen. The check comes before any
                    // capture, so nothing is read from the board without a probe.
                    throw new Exception(belmemex.util.MultiLang.Translate("Probe not selected. Please select a probe through the test selection screen and save the test setup in order to run this test."));
                }


                // For AC power, a zero phase angle marks a delta connection and any other angle
                // marks wye. DriveInput decides this from PhaseConfiguration instead.
                if (testSetup.PhaseAngle == PhaseAngle.Zero)
                {
                    atd.com.WyeConnection = false;
                }
                else
                {
                    atd.com.WyeConnection = true;
                }
                
                // Capture the data from the core board
                Emax.belmemex.emax.ClsTest testDriver = new Emax.belmemex.emax.ClsTest(ref refs);
                // On a failed capture the method returns before the calculation log is set up and
                // before the test time is stamped.
                if (!testDriver.PowerCapture(atd, 1)) // 2 = DC
                {
                    Debug.Danger("Test.PowerCapture returned false");
                    // should return, calc's down the road blow up the program
                    return atd;
                }

                // Setup common settings on calclog for data capturing
                this.calculationLog.SetupCalculationLog(atd);

                // Update ATD with test date
                this.SetTestTimeOnAtdToNow(atd);

                // Perform Calcs
                Emax.belmemex.emax.calculations.Power calcPower = new Emax.belmemex.emax.calculations.Power(ref refs, ref atd);
                // The second argument selects the AC calculation path. DCPower passes 2 for DC.
                if(!calcPower.CalcPower(true, 1)) // 1 = AC
                {
                    Debug.Danger("power.CalcPower returned false");
                    // should return, calc's down the road blow up the program
                    return atd;
                }

                // Log some specific Calc Params in testdata
                Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(atd);

                // Setup calclog for graphing
                this.calculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph");

                // Reaching this point means capture and calculation both succeeded, and default
                // values and the graph log are set.
                return atd;
            }
            catch (Exception exc)
            {
                Debug.DisplayError(exc,"");
                throw;
            }
        }

        /// <summary>
        /// DC counterpart of Power. There is no MTAP check and no probe check, and the connection
        /// is always treated as wye.
        /// </summary>
        public ZenroLin.belmemex.emax.ActiveTestData DCPower(DCPowerTestSetup testSetup)
        {
            try
            {
                ZenroLin.belmemex.emax.ActiveTestData atd = CreateAtdWithCommonProperties(testSetup);
                ZenroLin.belmemex.emax.ActiveTestData.clsPower power = atd.power;

                power.CarrierFreq = (float)testSetup.CarrierFrequency;
                power.CurrentTransformer = testSetup.CurrentTransformerScale;
                power.PotentialTransformer = testSetup.PotentialTransformerScale;
                power.ProbeSetting = testSetup.Probe.Id;
                power.BelmemexTechTypeId = GetCurrentTechTypeId();

                // DC power has no phase angle or configuration to decide from, so the connection
                // is set to wye unconditionally.
                atd.com.WyeConnection = true;

                // Capture the data from the core board
                Emax.belmemex.emax.ClsTest testDriver = new Emax.belmemex.emax.ClsTest(ref refs);
                if (!testDriver.PowerCapture(atd, 2)) // 2 = DC
                {
                    Debug.Danger("Test.PowerCapture returned false");
                    // should return, calc's down the road blow up the program
                    return atd;
                }

                // Setup calclog for data capturing
                this.calculationLog.SetupCalculationLog(atd);

                // Update ATD with test date
                this.SetTestTimeOnAtdToNow(atd);

                // Perform Calcs
                Emax.belmemex.emax.calculations.Power calcPower = new Emax.belmemex.emax.calculations.Power(ref refs, ref atd);
                // Mode 2 runs the DC branch of the power calculation on the data just captured.
                if(!calcPower.CalcPower(true, 2)) // 1 = AC
                {
                    Debug.Warning("power.CalcPower returned false");
                    // should return, calc's down the road blow up the program
                    return atd;
                }

                // Log some specific Calc Params in testdata
                Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(atd);

                // Setup common settings on calclog to graphing
                this.calculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph");

                return atd;
            }
            catch (Exception exc)
            {
                Debug.DisplayError(exc,"");
                throw;
            }
        }

        /// <summary>
        /// Every power and DC power ATD is stamped with tech type 8.
        /// </summary>
        int GetCurrentTechTypeId()
        {
            // shouldn't be hard-coding these in here, but better than directly in the atd itself here
            return 8;
        }

        /// <summary>
        /// Demodulation capture and spectrum analysis. Unlike the other tests, exceptions are
        /// rethrown here without being displayed.
        /// </summary>
        public ZenroLin.belmemex.emax.ActiveTestData Demod(DemodTestSetup testSetup)
        {
            try
            {
                ZenroLin.belmemex.emax.ActiveTestData atd = CreateAtdWithCommonProperties(testSetup);
                ZenroLin.belmemex.emax.ActiveTestData.clsDemodulation demod = atd.demod;

                // The nameplate speed comes from the common active data that
                // CreateAtdWithCommonProperties loaded. This line must therefore come after that
                // call.
                demod.NPOperatingSpeed = atd.com.m_NPSpeed;
                demod.CarrierFreq = testSetup.LineFrequency;
                demod.CurrentTransformer = testSetup.CurrentTransformerScale;
                demod.ProbeSetting = testSetup.Probe.Id;

                // Capture the data from the core board
                Emax.belmemex.emax.ClsTest testDriver = new Emax.belmemex.emax.ClsTest(ref refs);
                if (!testDriver.DemodCapture(atd, 1)) // 1 = Current 2 = DC
                {
                    Debug.Warning("DemodCapture returned false");
                    return atd;
                }

                // Setup common settings on calclog for data capturing
                this.calculationLog.SetupCalculationLog(atd);

                // Update ATD with test date
                this.SetTestTimeOnAtdToNow(atd);

                // Perform Calcs
                Emax.belmemex.emax.calculations.Demod calcDemod = new Emax.belmemex.emax.calculations.Demod(ref refs, ref atd);
                // The spectrum needs the captured data and the test time that the preceding steps
                // set on the ATD.
                if (!calcDemod.CalcSpectrum(true, false))
                {
                    Debug.Warning("CalcSpectrum returned false");
                    return atd;
                }

                // Setup calclog for graphing
                this.calculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph");

                // Log some specific Calc Params in testdata
                Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(atd);

                return atd;
            }
            catch
            {
                throw;
            }
        }

        // formerly RunCurrentTest
        public ZenroLin.belmemex.emax.ActiveTestData RotorEval(RotorEvaluationTestSetup testSetup)
        {
            try
            {
                ZenroLin.belmemex.emax.ActiveTestData atd = CreateAtdWithCommonProperties(testSetup);
                ZenroLin.belmemex.emax.ActiveTestData.clsRotorEvaluation rotEval = atd.RotEval;

                // Populate shared settings from test selection screen
                rotEval.CurrentTransformer = testSetup.CurrentTransformerScale;
                rotEval.CarrierFreq = (float)testSetup.LineFrequency;
                rotEval.ProbeSetting = testSetup.Probe.Id;

                // Setup common settings on calclog for data capturing
                this.calculationLog.SetupCalculationLog(atd);

                // Capture the data from the core board
                Emax.belmemex.emax.ClsTest testDriver = new Emax.belmemex.emax.ClsTest(ref refs);
                // Mode 1 selects the AC current capture.
                if (!testDriver.RotEvalCurrentCapture(atd, 1))
                {
                    Debug.Warning("RotEvalCurrentCapture returned false");
                    return atd;
                }

                // Reset the temp and test time
                SetTestTimeOnAtdToNow(atd);

                // Perform Calcs
                Emax.belmemex.emax.calculations.RotEval calcRotorEval = new Emax.belmemex.emax.calculations.RotEval(ref refs, ref atd);
                // The last argument matches the capture mode: 1 here, 2 in DCCurrentAnalysis.
                if (!calcRotorEval.CalcSpectrum(true, false, 1))
                {
                    Debug.Warning("CalcSpectrum returned false");
                    return atd;
                }

                // Log some specific Calc Params in the test data
                Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(atd);

                // Setup calclog for graphing
                this.calculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph");

                return atd;
            }
            catch (Exception exc)
            {
                Debug.DisplayError(exc,"in EmaxInterface.RunCurrentTest");
                throw;
            }
        }

        public ZenroLin.belmemex.emax.ActiveTestData InRush(InRushTestSetup testSetup)
        {
            try
            {
                ZenroLin.belmemex.emax.ActiveTestData atd = CreateAtdWithCommonProperties(testSetup);

                // The trigger level is taken from the setup's trigger factor, not from a raw
                // current value.
                atd.inrush.TriggerCurrent = testSetup.GetTriggerFactor();
                atd.inrush.CaptureType = testSetup.CaptureType;
                atd.inrush.PotentialTransformer = testSetup.PotentialTransformerScale;
                atd.inrush.PhaseAngle = (int)testSetup.PhaseAngle;
                atd.inrush.PhaseConfiguration = (int)testSetup.PhaseConfiguration;
                atd.inrush.MissingCurrents = (int)testSetup.MissingCurrent;
                atd.inrush.CarrierFreq = testSetup.LineFrequency;
                atd.inrush.CurrentTransformer = testSetup.CurrentTransformerScale;
                atd.inrush.TriggerType = Convert.ToInt32(testSetup.TriggerType);
                atd.inrush.Channel = Convert.ToInt32(testSetup.TriggerChannel);
                // Enum values are stored as plain ints on the ATD. Their numeric order has to
                // match what the capture code expects.
                atd.inrush.CaptureLength = (int)testSetup.CaptureLength;
                atd.inrush.PreTriggerLengthIndex = Convert.ToInt32(testSetup.PreTriggerLength);
                atd.inrush.ProbeSetting = testSetup.Probe.Id;

                // Setup common settings on calclog for data capturing
                this.calculationLog.SetupCalculationLog(atd);

                // Capture the data from the core board
                Emax.belmemex.emax.ClsTest testDriver = new Emax.belmemex.emax.ClsTest(ref refs);
                // Mode 1 is AC inrush. DCInRush passes 2 with the same ATD section.
                if (!testDriver.InRushCapture(atd, 1)) // AC
                {
                    Debug.Warning("InRushCapture returned false");
                    return atd;
                }

                // Reset the temp and test time
                SetTestTimeOnAtdToNow(atd);

                // Perform Calcs
                Emax.belmemex.emax.calculations.InRush calcInRush = new Emax.belmemex.emax.calculations.InRush(ref refs, ref atd);
                // The second argument repeats the capture mode, so it must stay in step with the
                // value passed to InRushCapture.
                if (!calcInRush.CalcSpectrum(false, 1, false))
                {
                    Debug.Warning("CalcSpectrum returned false");
                    return atd;
                }

                // Log some specific Calc Params in the test data
                Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(atd);

                // Setup common settings on calclog to graphing
                this.calculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph");

                return atd;
            }
            catch (Exception exc)
            {
                Debug.DisplayError(exc,"in EmaxInterface.RunInRushTest");
                throw;
            }
        }

        public ZenroLin.belmemex.emax.ActiveTestData Eccentricity(EccentricityTestSetup testSetup)
        {
            try
            {
                // For eccentricity, only the current transformer scale is taken from the setup.
                // Everything else comes from the common properties.
                ZenroLin.belmemex.emax.ActiveTestData atd = CreateAtdWithCommonProperties(testSetup);
                atd.eccen.CurrentTransformer = testSetup.CurrentTransformerScale;

                // Capture the data from the core board
                Emax.belmemex.emax.ClsTest ecentricityCapture = new Emax.belmemex.emax.ClsTest(ref refs);
                // Eccentricity capture takes no AC/DC mode argument.
                bool captureResult = ecentricityCapture.EccenCurrentCapture(atd);
                if (!captureResult)
                {
                    Debug.Warning("EccenCurrentCapture returned false");
                    return atd;
                }

                // Setup common settings on calclog to data capture
                this.calculationLog.SetupCalculationLog(atd);

                // Reset the temp and test time
                SetTestTimeOnAtdToNow(atd);

                // Perform Calcs
                Emax.belmemex.emax.calculations.Eccen calcEccentricity = new Emax.belmemex.emax.calculations.Eccen(ref refs, ref atd);
                if (!calcEccentricity.CalcSpectrum(true, false, false, false))
                {
                    Debug.Warning("CalcSpectrum returned false");
                    return atd;
                }

                // Log some specific Calc Params in the test data
                Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(atd);

                // Setup common settings on calclog to graphing
                this.calculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph");

                return atd;
            }
            catch (Exception exc)
            {
                Debug.DisplayError(exc,"in EmaxInterface.RunEccenTest");
                throw;
            }
        }
        
        // Formerly RunDcCurrentTest
        public ZenroLin.belmemex.emax.ActiveTestData DCCurrentAnalysis(DCCurrentAnalysisTestSetup testSetup)
        {
            try
            {
                // DC current analysis reuses the RotEval section of the ATD, not a section of its
                // own.
                ZenroLin.belmemex.emax.ActiveTestData atd = CreateAtdWithCommonProperties(testSetup);

                atd.RotEval.CarrierFreq = (float)testSetup.CarrierFrequency;

                atd.RotEval.CurrentTransformer = testSetup.CurrentTransformerScale;
                atd.RotEval.ProbeSetting = testSetup.Probe.Id;

                // Capture the data from the core board
                Emax.belmemex.emax.ClsTest testDriver = new Emax.belmemex.emax.ClsTest(ref refs);
                // Mode 2 is the DC capture. The same value goes to CalcSpectrum below.
                if (!testDriver.RotEvalCurrentCapture(atd, 2))
                {
                    Debug.Warning("RotEvalCurrentCapture returned false");
                    return atd;
                }

                // Setup common settings on calclog to data capture
                this.calculationLog.SetupCalculationLog(atd);

                // Reset the temp and test time
                SetTestTimeOnAtdToNow(atd);

                // Perform Calcs
                Emax.belmemex.emax.calculations.RotEval calRotorEval = new Emax.belmemex.emax.calculations.RotEval(ref refs, ref atd);
                if (!calRotorEval.CalcSpectrum(true, false, 2))
                {
                    Debug.Warning("CalcSpectrum returned false");
                    return atd;
                }

                // Log some specific Calc Params in the test data
                Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(atd);

                // Setup common settings on calclog to graphing
                this.calculationLog.SetupCalculationLog("DC Current Test Graphs");

                return atd;
            }
            catch (Exception exc)
            {
                Debug.DisplayError(exc);
                throw;
            }
        }

        /// <summary>
        /// The drive input is captured and calculated through the AC power path. The graph log
        /// title marks it as DC Drive Input.
        /// </summary>
        public ZenroLin.belmemex.emax.ActiveTestData DriveInput(DriveInputTestSetup testSetup)
        {
            try
            {
                ZenroLin.belmemex.emax.ActiveTestData atd = CreateAtdWithCommonProperties(testSetup);

                atd.power.CarrierFreq = (float)testSetup.LineFrequency;
                atd.power.CurrentTransformer = testSetup.CurrentTransformerScale;
                atd.power.PotentialTransformer = testSetup.PotentialTransformerScale;
                atd.power.ProbeSetting = testSetup.Probe.Id;
                atd.power.PhaseRotationSeq = Convert.ToInt32(testSetup.PhaseSequence);
                atd.power.PhaseConfiguration = Convert.ToInt32(testSetup.PhaseConfiguration);
                atd.power.MissingCurrents = Convert.ToInt32(testSetup.MissingCurrent);
                atd.power.PhaseAngle = Convert.ToInt32(testSetup.PhaseAngle);
                
                // PhaseConfiguration decides Wye or Delta.
                if (atd.power.PhaseConfiguration == 2)
                {
                    atd.com.WyeConnection = false;
                }
                else
                {
                    atd.com.WyeConnection = true;
                }

                // Capture the data from the core board
                Emax.belmemex.emax.ClsTest testDriver = new Emax.belmemex.emax.ClsTest(ref refs);
                if (!testDriver.PowerCapture(atd, 1)) // AC
                {
                    Debug.Warning("Returning false from DriveInput PowerCapture");
                    return atd;
                }

                // Setup common settings on calclog to data capture
                this.calculationLog.SetupCalculationLog(atd);

                // Reset the temp and test time
                // For some reason we have to "mockup" the timestamp of a capture
                SetTestTimeOnAtdToNow(atd);

                // Perform Calcs
                Emax.belmemex.emax.calculations.Power calcPower = new Emax.belmemex.emax.calculations.Power(ref refs, ref atd);
                if (!calcPower.CalcPower(true, 1)) // AC
                {
                    Debug.Warning("Returning false from DriveInput CalcPower");
                    return atd;
                }

                // Log some specific Calc Params in the test data
                Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(atd);

                // Setup common settings on calclog to graphing
                this.calculationLog.SetupCalculationLog("DC Drive Input Graphs");

                return atd;
            }
            catch (Exception exc)
            {
                Debug.DisplayError(exc);
                throw;
            }
        }

        public ZenroLin.belmemex.emax.ActiveTestData DCInRush(DCInRushTestSetup testSetup)
        {
            try
            {
                ZenroLin.belmemex.emax.ActiveTestData atd = CreateAtdWithCommonProperties(testSetup);

                // DC inrush sets no phase, potential transformer or capture type fields. Only
                // trigger, channel, length, frequency, CT and probe are set.
                atd.inrush.TriggerCurrent = testSetup.GetTriggerFactor();
                atd.inrush.CarrierFreq = testSetup.CarrierFrequency;
                atd.inrush.CurrentTransformer = testSetup.CurrentTransformerScale;
                atd.inrush.Channel = (int)testSetup.TriggerChannel;
                atd.inrush.TriggerType = (int)testSetup.TriggerType;
                atd.inrush.PreTriggerLengthIndex = (int)testSetup.PreTriggerLength;
                atd.inrush.ProbeSetting = testSetup.Probe.Id;
                atd.inrush.CaptureLength = (int)testSetup.CaptureLength;

                // Setup common settings on calclog to data capture
                this.calculationLog.SetupCalculationLog(atd);

                // Capture the data from the core board
                Emax.belmemex.emax.ClsTest testDriver = new Emax.belmemex.emax.ClsTest(ref refs);
                // Mode 2 selects the DC inrush capture, and CalcSpectrum below receives the same
                // value.
                if(!testDriver.InRushCapture(atd, 2)) // DC
                {
                    Debug.Warning("Returning false from inrush capture");
                    return atd;
                }

                // Reset the temp and test time
                SetTestTimeOnAtdToNow(atd);

                // Perform Calcs
                Emax.belmemex.emax.calculations.InRush calcInRush = new Emax.belmemex.emax.calculations.InRush(ref refs, ref atd);
                if (!calcInRush.CalcSpectrum(false, 2, false))
                {
                    Debug.Warning("Returning false from inrush CalcSpectrum");
                    return atd;
                }

                // Log some specific Calc Params in the test data
                Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(atd);

                // Setup common settings on calclog to graphing
                this.calculationLog.SetupCalculationLog("DC Inrush Graphs");

                return atd;
            }
            catch (Exception exc)
            {
                Debug.DisplayError(exc);
                throw;
            }
        }

        /// <summary>
        /// Stamps the ATD with the current UTC time in two forms: one converted per test type for
        /// storage and one formatted for display. Each test calls it after a successful capture, so
        /// the time reflects when the capture finished.
        /// </summary>
        private void SetTestTimeOnAtdToNow(ZenroLin.belmemex.emax.ActiveTestData atd)
        {
            // Update the ATD with the test date and time
            DateTime universalTime = System.DateTime.Now.ToUniversalTime();
            // m_TestTypeId must already be set, because the conversion depends on it.
            atd.com.m_GMTTestDateTime = DateTimeMassager.convertTestDateTime(universalTime,atd.com.m_TestTypeId);
            atd.com.m_GMTDisplayTestDateTime = belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(universalTime);
        }

        /// <summary>
        /// Builds the ATD that every test starts from. The order matters: references, test type and
        /// template come first, then the common active data, and then the location lookup that
        /// needs the asset section id filled by that data.
        /// </summary>
        private ZenroLin.belmemex.emax.ActiveTestData CreateAtdWithCommonProperties(ITestSetup testSetup)
        {
            ZenroLin.belmemex.emax.ActiveTestData atd = new ZenroLin.belmemex.emax.ActiveTestData();
            atd.setUiRef(this.refs.UI);
            atd.assemblyLocation = this.refs.Location;
            atd.setpdoRef(this.refs.Pdo);

            atd.com.m_TestTypeId = testSetup.TestType;
            atd.com.m_TestName = testSetup.TestName;
            // reference for control default report
            atd.com.controlDefTestName = testSetup.TestName;

            // Put ActiveTestData object into active test mode
            // Used to set trigger mode
            atd.com.m_Mode = Mode.Relative;

            // The setup DataSet is kept on the ATD and is also queried below for the test
            // location.
            atd.com.dsTestSetup = testSetup.TestSetupDS;

            atd.com.m_TestDataTemplate = ((IPdL)refs.Pdo).getBelmeMexTestTemplate(
                testSetup.TestType,
                testSetup.AssetSectionType,
                testSetup.SelectionIdentification);

            // When a test is first performed, this value is set to false before being set to true when a test is saved.
            atd.com.m_IsTestSaved = false;

            Emax.belmemex.emax.ATDRetriever retriever = new Emax.belmemex.emax.ATDRetriever(ref this.refs);
            // This fills m_BelmemexAssetSectionId, among other values, and the filter below depends
            // on it.
            retriever.GetCommonActiveData(atd, null, false);

            // For example, test type 5 and section 12 give "test_type_id = '5' and
            // belmemex_as_sect_id = '12'".
            string filterExpression = "test_type_id = '" + ((int)atd.com.m_TestTypeId) + "' and belmemex_as_sect_id = '" + atd.com.m_BelmemexAssetSectionId + "'";
            DataRow[] locations = testSetup.TestSetupDS.Tables["q_belmemex_ts_test_locations_by_asset_id"].Select(filterExpression);
            // Only the first matching location is used. When nothing matches, the location id
            // becomes 0. int.Parse throws if the stored value is not numeric.
            if (locations.Length > 0)
            {
                atd.com.m_testLocItemID = int.Parse(locations[0]["test_loc_item_id"].ToString());
            }
            else
            {
                atd.com.m_testLocItemID = 0;
            }

            return atd;

        }
    }
}
