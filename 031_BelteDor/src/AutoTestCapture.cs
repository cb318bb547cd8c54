/*
 * Runs one automatic online capture and turns it into four saved tests: demodulation, rotor
 * evaluation, eccentricity and power quality. RunTest prepares the main ATD and loads sample
 * counts and rates for the four test types. It then captures raw data once through
 * ClsTest.AutoCapture and hands each array to its own ActiveTestData. Each sub-test is configured
 * from the test setup and tech summary datasets, then calculated and saved in a fixed order,
 * because the rotor and eccentricity steps read the speed found by demodulation. The shared
 * _refs.ActiveSelection is rewritten before each calculation. Failed saves are reported together
 * at the end.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using ZenroLin;
using System.Data;
using System.Diagnostics;
using Emax.belmemex.emax;
using Emax.belmemex.emax.calculations;
using ZenroLin.belmemex.emax;
using ZenroLin.Emax.Test;
using belmemex.util;
namespace BelteDor {
    /// <summary>
    /// The caller must assign DemodATD, RotEvalATD, EccenATD and PowerATD before calling RunTest,
    /// because RunTest uses them without creating them. Only ATD is created when it is null.
    /// </summary>
    public class AutoTestCapture {
        /// <summary>
        /// The shared reference holder is passed by ref into the capture, calculation and retriever
        /// objects. Its ActiveSelection is overwritten once per sub-test during RunTest.
        /// </summary>
        private ReferenceObjects _refs;
        /// <summary>
        /// Created once from the UI reference and reused. SetupCalculationLog is called on it
        /// before each sub-test's calculation.
        /// </summary>
        private CalculationLog _calculationLog;
        /// <summary>
        /// Supplies the phase angle, the Mtap voltage flag, the asset identification, the test
        /// setup dataset, the line frequency and the asset section type used by RunTest.
        /// </summary>
        private EmaxAutoTestSetup testSetup = null;

        #region Properties

        //EMax Active Test Data Objects
        public ActiveTestData ATD { get; set; }
        /// <summary>
        /// Its demod.Speed and Speed_lc_status, set by CalculateAndSaveDemodTest, are read
        /// afterwards by the rotor and eccentricity steps.
        /// </summary>
        public ActiveTestData DemodATD { get; set; }
        public ActiveTestData RotEvalATD { get; set; }
        public ActiveTestData EccenATD { get; set; }
        public ActiveTestData PowerATD { get; set; }

        #endregion Properties

        /// <summary>
        /// Only stores the references and builds the calculation log; none of the ActiveTestData
        /// properties are created here.
        /// </summary>
        public AutoTestCapture(EmaxAutoTestSetup emaxTestSetup, ReferenceObjects refs) {
            this._refs = refs;
            testSetup = emaxTestSetup;
            object jetRunTest = _refs.GetComponentRef("MCIRunM");
            this._calculationLog = new CalculationLog(_refs.UI);
        }
            

        /// <summary>
        /// Sets WyeConnection to true only for PhaseAngle.Wye; every other value gives false. ATD
        /// must already exist, so RunTest calls this after creating ATD.
        /// </summary>
        private void SetWyeConnectionSwitch(DataSet dsTestSetup) {
                if (this.testSetup.PhaseAngle == PhaseAngle.Wye)
                    this.ATD.com.WyeConnection = true;
                else
                    this.ATD.com.WyeConnection = false;
        }

        /// <summary>
        /// Returns the test_loc_item_id of the first matching row, or 0 when no row matches.
        /// int.Parse throws if the stored value is not an integer.
        /// </summary>
        private int GetSelectedTestLocation(DataSet testSetupDS) {
            var locs = testSetupDS.Tables["q_belmemex_ts_test_locations_by_asset_id"].Select("test_type_id = '16'");//GIS sensor test
            if (locs.Length != 0)
                return int.Parse(locs[0]["test_loc_item_id"].ToString());
            else
                return 0;
        }

        /// <summary>
        /// Always returns the main ATD. It returns early, with nothing calculated or saved, when
        /// test definitions cannot be loaded or the capture reports an error. Any exception is
        /// displayed and then rethrown.
        /// </summary>
        public ActiveTestData RunTest() {
            #region Set up
            try {
                // An existing ATD is reused rather than replaced, so any values set on it earlier
                // carry over into this run.
                if (this.ATD == null)
                    this.ATD = new ActiveTestData();

                this.ATD.setpdoRef(_refs.Pdo);
                this.ATD.setUiRef(_refs.UI);
                this.ATD.assemblyLocation = _refs.Location;
                this.ATD.com.m_TestTypeId = BelmemexTestTypes.OnlineCapture;
                this.ATD.com.m_AssetUUID = this.testSetup.SelectionIdentification.AssetUUID.ToString();
                this.ATD.com.m_AssetOrgSite = this.testSetup.SelectionIdentification.AssetOrgSite;
                DataSet dsTestSetup = this.testSetup.TestSetupDS;
                this.SetWyeConnectionSwitch(dsTestSetup);
                bool usingMtapPT = this.testSetup.UseMtap2Voltage;
                this.ATD.com.m_UsingMtapPT = usingMtapPT;
                // Runs after m_UsingMtapPT is set on ATD, so that Mtap sees the current flag.
                Mtap.SetMtapInfoOnATD(this.ATD);

                // The test type assigned here later selects the tech summary row, the test
                // template and the branch taken in SetAutoTestPropertiesOnAtd for each sub-test.
                this.DemodATD.com.m_TestTypeId = BelmemexTestTypes.OnlineBroken;
                this.RotEvalATD.com.m_TestTypeId = BelmemexTestTypes.OnlineRotorR;
                this.EccenATD.com.m_TestTypeId = BelmemexTestTypes.OnlineAirGapEccen;
                this.PowerATD.com.m_TestTypeId = BelmemexTestTypes.OnlinePowerQuality;

                // The list order sets the order of the per-test setup loop and of the names in the
                // failed-save message.
                List<ActiveTestData> testATDs = new List<ActiveTestData>();
                testATDs.Add(this.DemodATD);
                testATDs.Add(this.RotEvalATD);
                testATDs.Add(this.EccenATD);
                testATDs.Add(this.PowerATD);

                DataSet dsEMaxDefinition = new DataSet();
                string[,] tDefs = null;
                String[] tDesired = { "11", "13", "14", "15" };
                EmaxDefinition objMX = new EmaxDefinition(this.ATD.assemblyLocation);

                // If the definition array for the desired IDs cannot be built, nothing is captured
                // and ATD is returned unchanged.
                if (!objMX.GetTestDefArray(ref tDefs, tDesired))
                    return this.ATD;

                // Each GetTestDef call fills one count and one rate through ref. noticeREM is
                // shared, so each call overwrites the previous text.
                string noticeREM = "";
                long numSam = 0;
                long RevSpaceIndex = 0;
                long NumCompositeAvg = 0;
                long NumRevAvg = 0;
                float numsampSec = 0;
                float RevSpaceIndexRate = 0;
                float compositeRate = 0;
                float revAvgRate = 0;
                objMX.GetTestDef((int)BelmemexTestTypes.OnlineBroken, ref numSam, ref numsampSec, ref noticeREM);
                // The rotor-evaluation definition is read into RevSpaceIndex. That value becomes
                // RotEval.SampNum and is passed to AutoCapture by ref, which may replace it.
                objMX.GetTestDef((int)BelmemexTestTypes.OnlineRotorR, ref RevSpaceIndex, ref RevSpaceIndexRate, ref noticeREM);
                objMX.GetTestDef((int)BelmemexTestTypes.OnlineAirGapEccen, ref NumCompositeAvg, ref compositeRate, ref noticeREM);
                objMX.GetTestDef((int)BelmemexTestTypes.OnlinePowerQuality, ref NumRevAvg, ref revAvgRate, ref noticeREM);

                DemodATD.demod.SampNum = numSam;
                // RotEval.SampNum holds a float, so the long count is cast.
                RotEvalATD.RotEval.SampNum = (float)RevSpaceIndex;
                EccenATD.eccen.SampNum = NumCompositeAvg;
                PowerATD.power.SampNum = NumRevAvg;

                DemodATD.demod.SampFreqFactor = numsampSec;
                RotEvalATD.RotEval.SampFreqFactor = RevSpaceIndexRate;
                EccenATD.eccen.SampFreqFactor = compositeRate;
                PowerATD.power.SampFreqFactor = revAvgRate;

                #endregion Set up
                //////////////////////////////////////////////////////
                // TEST RUN ((Computer reads/captures from EMax))   //
                //////////////////////////////////////////////////////
                Debug.WriteLine("Beginning AutoCapture");
                Emax.belmemex.emax.ClsTest ClaTest = new Emax.belmemex.emax.ClsTest(ref this._refs);
                Int32[] Power = null;
                float powerSampFreq = 0;
                Int32[] Eccen = null;
                float eccenSampFreq = 0;
                Int32[] Demod = null;
                float demodSampFreq = 0;
                Int32[] RotEval = null;
                float rotEvalSampFreq = 0;
                float RotevalSampFreqFactor = 0;

                // AutoCapture fills the four raw arrays and their sampling frequencies through
                // ref. It can also update RevSpaceIndex and RotevalSampFreqFactor, which then
                // replace the RotEval count and factor taken from the test definition.
                bool noerror = ClaTest.AutoCapture(tDefs, this.testSetup.LineFrequency,
                                                      ref Power, ref powerSampFreq, ref Eccen, ref eccenSampFreq,
                                                      ref Demod, ref demodSampFreq, ref RotEval, ref rotEvalSampFreq,
                                                      ref RevSpaceIndex, ref RotevalSampFreqFactor, ATD);

                // The returned arrays and frequencies are copied onto the sub-tests before noerror
                // is checked, so a failed capture still leaves whatever AutoCapture returned on
                // them.
                PowerATD.power.RawData = Power;
                PowerATD.power.SampFreq = (float)powerSampFreq;
                EccenATD.eccen.rawData = Eccen;
                EccenATD.eccen.SampFreq = (float)eccenSampFreq;
                DemodATD.demod.rawData = Demod;
                DemodATD.demod.SampFreq = (float)demodSampFreq;
                RotEvalATD.RotEval.rawData = RotEval;
                RotEvalATD.RotEval.SampFreq = (float)rotEvalSampFreq;
                RotEvalATD.RotEval.SampNum = (float)RevSpaceIndex;
                RotEvalATD.RotEval.SampFreqFactor = RotevalSampFreqFactor;

                // After a capture error, no sub-test is calculated or saved and every
                // m_IsTestSaved stays as it was.
                if (!noerror) 
                    return this.ATD;
                //////////////////////////////////////////////////////
                //            CALCULATION AND SAVE TIME             //
                //////////////////////////////////////////////////////
                DateTime GMTTestTime = System.DateTime.Now.ToUniversalTime();
                // Loads the asset's tech summary once. The per-test loop and
                // SetActiveselectionPropertiesToCurrentTest both look up rows in it by test type.
                IPdL iPdm = _refs.Pdo as IPdL;DataSet  dsAssetTechSummary = iPdm.getBelmeMexTechSummaryByAssetList(_refs.ActiveSelection.test.asset_UUID, false, "", "");
                int testlocid = GetSelectedTestLocation(dsTestSetup);

                // The same UTC time, location and Mtap flag go to every sub-test. m_IsTestSaved is
                // reset to false, so only a successful save in this run can set it to true.
                foreach (ActiveTestData atd in testATDs) {
                    atd.setUiRef(_refs.UI);
                    atd.assemblyLocation = _refs.Location;
                    atd.setpdoRef(_refs.Pdo);
                    atd.com.m_IsTestSaved = false;
                    atd.com.isAutoTest = true;
                    atd.com.FormSizeIsCompact = true;
                    atd.com.m_UsingMtapPT = usingMtapPT;
                    atd.com.m_testLocItemID = testlocid;
                    // Takes the name from the first summary row for the test type. If no row
                    // exists, indexing [0] throws, and the catch displays the error and rethrows
                    // it.
                    atd.com.m_TestName = dsAssetTechSummary.Tables["q_belmemex_tech_summary_by_asset_id"]
                        .Select("test_type_id = " + ((int)atd.com.m_TestTypeId).ToString())[0]["test_name"].ToString();
                    // All four sub-tests share one GMT time, so their stored stamps differ only by
                    // the type suffix that convertTestDateTime appends.
                    atd.com.m_GMTTestDateTime = DateTimeMassager.convertTestDateTime(GMTTestTime, atd.com.m_TestTypeId);
                    atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(GMTTestTime);
                    atd.com.m_Mode = Mode.CaptureAndLoad;
                    atd.com.dsTestSetup = dsTestSetup;
                    // Each sub-test inherits the data quality recorded on the main ATD, which was
                    // passed to AutoCapture.
                    atd.com.m_TestDataQuality = ATD.com.m_TestDataQuality;
                    ATDRetriever at = new ATDRetriever(ref _refs);
                    // Common data is retrieved before the auto-test properties and template are
                    // applied. The eccentricity step later reads m_NPBars and the demodulation
                    // step reads m_NPSpeed from this data.
                    at.GetCommonActiveData(atd);
                    SetAutoTestPropertiesOnAtd(atd, atd.com.m_TestTypeId, dsTestSetup);
                    atd.com.m_TestDataTemplate = (_refs.Pdo as IPdL).getBelmeMexTestTemplate(atd.com.m_TestTypeId, testSetup.AssetSectionType, testSetup.SelectionIdentification);
                }

                // The order must stay as it is: demodulation first, because rotor evaluation and
                // eccentricity read DemodATD.demod speed and status. Each calculation is preceded
                // by the ActiveSelection update for its own test type.
                Debug.WriteLine("Beginning Demod");
                SetActiveselectionPropertiesToCurrentTest(dsAssetTechSummary, BelmemexTestTypes.OnlineBroken);
                CalculateAndSaveDemodTest(DemodATD, dsTestSetup, GMTTestTime);
                Debug.WriteLine("Beginning RotEval");
                SetActiveselectionPropertiesToCurrentTest(dsAssetTechSummary, BelmemexTestTypes.OnlineRotorR);
                CalculateAndSaveRotorEvalTest(RotEvalATD, DemodATD.demod);
                Debug.WriteLine("Beginning Eccentricity");
                SetActiveselectionPropertiesToCurrentTest(dsAssetTechSummary, BelmemexTestTypes.OnlineAirGapEccen);
                CalculateAndSaveEccentricityTest(EccenATD, DemodATD.demod);
                Debug.WriteLine("Beginning Power");
                // Power always gets the same tech type constant before its calculation.
                PowerATD.power.BelmemexTechTypeId = GetCorrectTechTypeId();
                SetActiveselectionPropertiesToCurrentTest(dsAssetTechSummary, BelmemexTestTypes.OnlinePowerQuality);
                CalculateAndSavePowerTest(PowerATD);

                DisplayFailedTestSaves(testATDs);

                // The non-short-circuit & evaluates all four flags. Only when every save succeeded
                // do the modes switch to LoadFromFile; otherwise all four stay CaptureAndLoad.
                if (DemodATD.com.m_IsTestSaved & RotEvalATD.com.m_IsTestSaved & EccenATD.com.m_IsTestSaved & PowerATD.com.m_IsTestSaved) {
                    DemodATD.com.m_Mode = Mode.LoadFromFile;
                    RotEvalATD.com.m_Mode = Mode.LoadFromFile;
                    EccenATD.com.m_Mode = Mode.LoadFromFile;
                    PowerATD.com.m_Mode = Mode.LoadFromFile;
                }
                // The power test's formatted stamp, including its type suffix, becomes the
                // selection's log file time.
                _refs.ActiveSelection.actualLogFileTime = PowerATD.com.m_GMTTestDateTime;
                return this.ATD;

            } catch (Exception ex) {
                // The error is shown to the user and then rethrown unchanged to the caller.
                Debug.DisplayError(ex);
                throw;
            } finally {
            }
        }

        /// <summary>
        /// Returns the same constant on every call.
        /// </summary>
        private int GetCorrectTechTypeId() {
            return (int)ATDTechTypes.EXISTINGSENSORMOTORPOWERQ;
        }

        /// <summary>
        /// Copies setup values from the test setup dataset onto the part of atd that matches
        /// testTypeId. Rows are filtered to the shared location test types, and the first matching
        /// row wins. A missing row leaves the field unchanged, while an unparsable value throws.
        /// Test types not handled by the switch get only the Mtap step.
        /// </summary>
        private void SetAutoTestPropertiesOnAtd(ActiveTestData atd, BelmemexTestTypes testTypeId, DataSet ds) {
            DataRow[] dra = null;
            // This filter is appended to every numeric lookup and also used alone for the probe
            // lookup, except in the inrush branch.
            String testLocItemTest = "(test_type_id='16' OR test_type_id='18')";
            switch (testTypeId) {
                // Eccentricity stores CarrierFreq through int.Parse, while the power and rotor
                // branches use float.Parse. A stored value such as "60.5" would therefore throw
                // here.
                case BelmemexTestTypes.OnlineAirGapEccen: {
                        if (testTypeId == BelmemexTestTypes.OnlineAirGapEccen)
                            dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='19' AND " + testLocItemTest);//Carrier Frequency
                        else
                            dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='24' AND " + testLocItemTest);//Carrier Frequency Alternate Source
                        if (dra.Length != 0) 
                            atd.eccen.CarrierFreq = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='1' AND " + testLocItemTest);//Current Transformer Ratio
                        if (dra.Length != 0) 
                            atd.eccen.CurrentTransformer = float.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_probe"].Select(testLocItemTest);//Probe Setting
                        if (dra.Length != 0) 
                            atd.eccen.ProbeSetting = int.Parse(dra[0]["probe_id"].ToString());
                        break;
                    }
                // This case filters on test type 12 instead of the shared location filter.
                case BelmemexTestTypes.OnlineInrushRotorR: {
                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("test_type_id='12' AND ts_nc_id='19'"); //Carrier Frequency
                        if (dra.Length != 0) 
                            atd.inrush.CarrierFreq = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("test_type_id='12' AND ts_nc_id='1'"); //Current Transformer Ratio
                        if (dra.Length != 0) 
                            atd.inrush.CurrentTransformer = float.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("test_type_id='12' AND ts_nc_id='2'"); //Trigger Type
                        if (dra.Length != 0) 
                            atd.inrush.TriggerType = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("test_type_id='12' AND ts_nc_id='4'"); //Channel
                        if (dra.Length != 0)
                            atd.inrush.Channel = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("test_type_id='12' AND ts_nc_id='5'"); //Capture Length
                        if (dra.Length != 0) 
                            atd.inrush.CaptureLength = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("test_type_id='12' AND ts_nc_id='6'"); //Pre-Trigger Length Index
                        if (dra.Length != 0) 
                            atd.inrush.PreTriggerLengthIndex = int.Parse(dra[0]["data_value"].ToString());

                        // Unlike the numeric values above, the probe setting still uses the shared
                        // location filter.
                        dra = ds.Tables["q_belmemex_ts_probe"].Select(testLocItemTest);//Probe Setting
                        if (dra.Length != 0) 
                            atd.inrush.ProbeSetting = int.Parse(dra[0]["probe_id"].ToString());
                        break;
                    }
                // The three power variants share this branch. Only OnlinePowerQuality reads
                // carrier frequency from ts_nc_id 19; the other two variants read ts_nc_id 24.
                case BelmemexTestTypes.OnlinePowerQuality:
                case BelmemexTestTypes.OnlinePowerQuality2:
                case BelmemexTestTypes.OnlinePowerQualityJock: {
                        if (testTypeId == BelmemexTestTypes.OnlinePowerQuality)
                            dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='19' AND " + testLocItemTest);//Carrier Frequency
                        else
                            dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='24' AND " + testLocItemTest);//Carrier Frequency Alternate Source
                        if (dra.Length != 0) 
                            atd.power.CarrierFreq = float.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='1' AND " + testLocItemTest);//Current Transformer Ratio
                        if (dra.Length != 0) 
                            atd.power.CurrentTransformer = float.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='7' AND " + testLocItemTest);//Potential Transformer Ratio
                        if (dra.Length != 0) 
                            atd.power.PotentialTransformer = float.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='8' AND " + testLocItemTest);//Phase Config
                        if (dra.Length != 0) 
                            atd.power.PhaseConfiguration = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='9' AND " + testLocItemTest);//Phase Rotation Sequence
                        if (dra.Length != 0) 
                            atd.power.PhaseRotationSeq = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='21' AND " + testLocItemTest);//Phase Angle
                        if (dra.Length != 0) 
                            atd.power.PhaseAngle = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='12' AND " + testLocItemTest);//Missing Currents
                        if (dra.Length != 0) 
                            atd.power.MissingCurrents = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_probe"].Select(testLocItemTest);//Probe Setting
                        if (dra.Length != 0) 
                            atd.power.ProbeSetting = int.Parse(dra[0]["probe_id"].ToString());
                        break;
                    }
                // OnlineRotorR reads carrier frequency from ts_nc_id 19, and OnlineRotorR2 reads
                // it from ts_nc_id 24.
                case BelmemexTestTypes.OnlineRotorR:
                case BelmemexTestTypes.OnlineRotorR2: {
                        if (testTypeId == BelmemexTestTypes.OnlineRotorR) 
                            dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='19' AND " + testLocItemTest);//Carrier Frequency
                        else 
                            dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='24' AND " + testLocItemTest);//Carrier Frequency Alternate Source
                        if (dra.Length != 0) 
                            atd.RotEval.CarrierFreq = float.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='1' AND " + testLocItemTest);//Current Transformer Ratio
                        if (dra.Length != 0) 
                            atd.RotEval.CurrentTransformer = float.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_probe"].Select(testLocItemTest);//Probe Setting
                        if (dra.Length != 0) 
                            atd.RotEval.ProbeSetting = int.Parse(dra[0]["probe_id"].ToString());
                        break;
                    }
                case BelmemexTestTypes.OnlineBroken: {
                        if (testTypeId == BelmemexTestTypes.OnlineBroken) 
                            dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='19' AND " + testLocItemTest);//Carrier Frequency
                        else 
                            dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='24' AND " + testLocItemTest);//Carrier Frequency Alternate Source
                        if (dra.Length != 0) 
                            atd.demod.CarrierFreq = int.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_num_data_by_asset"].Select("ts_nc_id='1' AND " + testLocItemTest);//Current Transformer Ratio
                        if (dra.Length != 0) 
                            atd.demod.CurrentTransformer = float.Parse(dra[0]["data_value"].ToString());

                        dra = ds.Tables["q_belmemex_ts_probe"].Select(testLocItemTest);//Probe Setting
                        if (dra.Length != 0) 
                            atd.demod.ProbeSetting = int.Parse(dra[0]["probe_id"].ToString());
                        break;
                    }
            }
            // Runs after the switch for every test type, including types that no case matched.
            Mtap.SetMtapInfoOnATD(atd);
        }

        /// <summary>
        /// Joins the names of unsaved tests with ", ", for example "Eccentricity, Power" when those
        /// two failed. No message is shown when every test saved.
        /// </summary>
        private void DisplayFailedTestSaves(List<ActiveTestData> testATDs) {
            String tnames = "";
            foreach (ActiveTestData atd in testATDs) {
                if (!atd.com.m_IsTestSaved) {
                    if (!String.IsNullOrEmpty(tnames))
                        tnames += ", ";
                    tnames += atd.com.m_TestName;
                }
            }
            if (!String.IsNullOrEmpty(tnames)) {
                tnames = MultiLang.TranslateFormat("The following test did not save: {0}", tnames);
                InformUser.ProgramError(tnames, MultiLang.Translate("Save Failed"));
            }
        }

        /// <summary>
        /// Copies section and class details from the first summary row for the test type into the
        /// shared selection. tech_type_id is set to "2" for every test. If no row matches, drs[0]
        /// throws.
        /// </summary>
        private void SetActiveselectionPropertiesToCurrentTest(DataSet dsAssetTechSummary, BelmemexTestTypes testTypeId) {
            DataRow[] drs = null;
            drs = dsAssetTechSummary.Tables["q_belmemex_tech_summary_by_asset_id"]
                    .Select("test_type_id = " + ((int)testTypeId).ToString());
            _refs.ActiveSelection.test.belmemex_as_sect_id = drs[0]["belmemex_as_sect_id"].ToString();
            _refs.ActiveSelection.test.tech_type_id = "2";
            _refs.ActiveSelection.test.belmemex_as_sect_name = drs[0]["belmemex_as_sect_name"].ToString();
            _refs.ActiveSelection.test.belmemex_class_name = drs[0]["belmemex_class_name"].ToString();
        }

        /// <summary>
        /// If CalcPower fails, the method returns before defaults or saving, leaving m_IsTestSaved
        /// false so the test is listed as unsaved.
        /// </summary>
        private void CalculateAndSavePowerTest(ActiveTestData powerATD) {
            this._calculationLog.SetupCalculationLog(powerATD);
            Emax.belmemex.emax.calculations.Power calcPA = new Emax.belmemex.emax.calculations.Power(ref this._refs, ref powerATD);
            if (!calcPA.CalcPower(true, 1)) {
                return;
            }
            // Defaults are applied after the calculation and before the save.
            Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(powerATD);
            SavePowerData savepa = new SavePowerData(ref powerATD);
            // The saved flag is set only when Save returns true.
            if (savepa.Save(false, null, true)) {
                powerATD.com.m_IsTestSaved = true;
            }

        }

        /// <summary>
        /// Speed is copied from the demodulation result, and NPBars from the common data retrieved
        /// earlier.
        /// </summary>
        private void CalculateAndSaveEccentricityTest(ActiveTestData eccenATD, ActiveTestData.clsDemodulation demodData) {
            eccenATD.eccen.Speed = demodData.Speed;
            eccenATD.eccen.Spec.NPBars = (int)eccenATD.com.m_NPBars;
            this._calculationLog.SetupCalculationLog(eccenATD);
            Emax.belmemex.emax.calculations.Eccen calcEccen = new Emax.belmemex.emax.calculations.Eccen(ref this._refs, ref eccenATD);
            // When the demodulation speed status is not GoodSpeed, the copied speed is replaced by
            // a fixed value and the status is marked Bad_No_Speed before the spectrum is
            // calculated.
            if (demodData.Speed_lc_status != (short)Emax.belmemex.emax.ltstx.LTSpeedListing.GoodSpeed) {
                eccenATD.eccen.Speed_lc_status = LCStatus.Bad_No_Speed;
                eccenATD.eccen.Speed = 4;
            }
            if (!calcEccen.CalcSpectrum(true, false, false, false, null)) {
                return;
            }
            Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(eccenATD);
            // After a successful spectrum, the chart limits and then the eccentricity points are
            // calculated, before the save.
            calcEccen.calcChartMaxMin();
            calcEccen.CalcSpectrumEccenPoints(false, false, true);
            SaveEccentricityData saveec = new SaveEccentricityData(ref eccenATD);
            if (saveec.Save(false, null, true)) {
                eccenATD.com.m_IsTestSaved = true;
            }
        }

        private void CalculateAndSaveRotorEvalTest(ActiveTestData RotEvalATD, ActiveTestData.clsDemodulation demodData) {
            RotEvalATD.RotEval.Speed = demodData.Speed;
            // When the demodulation speed is not GoodSpeed, both speed and slip statuses become
            // Invalid and fixed speed and slip values are set before the spectrum.
            if (demodData.Speed_lc_status != (short)Emax.belmemex.emax.ltstx.LTSpeedListing.GoodSpeed) {
                RotEvalATD.RotEval.Speed_lc_status = (int)Emax.belmemex.emax.ltstx.LTSpeedListing.Invalid;
                RotEvalATD.RotEval.Slip_lc_status = (int)Emax.belmemex.emax.ltstx.LTSpeedListing.Invalid;
                RotEvalATD.RotEval.Slip = 2;
                RotEvalATD.RotEval.Speed = 4;
            }
            this._calculationLog.SetupCalculationLog(RotEvalATD);
            Emax.belmemex.emax.calculations.RotEval calcRotEval = new Emax.belmemex.emax.calculations.RotEval(ref _refs, ref RotEvalATD);
            if (!calcRotEval.CalcSpectrum(true, false, 1)) {
                return;
            }
            // PFAmp runs only with a positive speed and GoodSpeed status. When demodulation speed
            // was not good, the status was already set to Invalid, so this step is skipped. Both
            // sides of & are evaluated.
            if (RotEvalATD.RotEval.Speed > 0 & RotEvalATD.RotEval.Speed_lc_status == (int)Emax.belmemex.emax.ltstx.LTSpeedListing.GoodSpeed) {
                Emax.belmemex.emax.EmaxCalculations.PFAmp(RotEvalATD);
            }
            Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(RotEvalATD);
            SaveRotorEvaluationData saveRE = new SaveRotorEvaluationData(ref RotEvalATD);
            if (saveRE.Save(false, null, true)) {
                RotEvalATD.com.m_IsTestSaved = true;
            }

        }

        /// <summary>
        /// Must run before the rotor and eccentricity steps. If CalcSpectrum fails, the speed
        /// fields keep their previous values, and those later steps still read them.
        /// </summary>
        private void CalculateAndSaveDemodTest(ActiveTestData DemodATD, DataSet dsTestSetup, DateTime testTime) {
            DemodATD.demod.NPOperatingSpeed = DemodATD.com.m_NPSpeed;
            this._calculationLog.SetupCalculationLog(DemodATD);
            Emax.belmemex.emax.calculations.Demod calcDemod = new Emax.belmemex.emax.calculations.Demod(ref _refs, ref DemodATD, null);
            if (!calcDemod.CalcSpectrum(true, false, null, false)) {
                return;
            }
            float spd = 0;
            // VerifySpeed returns a verdict and writes a speed into spd. Only Accepted and
            // UserSpeedAccepted keep that speed; any other verdict resets spd to 0.
            SpeedVerification sv = calcDemod.VerifySpeed(DemodATD, ref spd);
            if (sv == SpeedVerification.Accepted || sv == SpeedVerification.UserSpeedAccepted) {
                DemodATD.demod.Speed = spd;
            } else {
                spd = 0;
            }
            // For example, an accepted 1780 gives Speed 1780 with GoodSpeed. A rejected verdict,
            // or an accepted value of 0 or below, gives Speed 0 with Invalid status.
            if (spd > 0) {
                DemodATD.demod.Speed = spd;
                DemodATD.demod.Speed_lc_status = (int)Emax.belmemex.emax.ltstx.LTSpeedListing.GoodSpeed;
            } else {
                DemodATD.demod.Speed = 0;
                DemodATD.demod.Speed_lc_status = (int)Emax.belmemex.emax.ltstx.LTSpeedListing.Invalid;
            }
            Emax.belmemex.emax.EmaxCalculations.SetDefaultValues(DemodATD);
            SaveDemodData savedmod = new SaveDemodData(ref DemodATD);
            if (savedmod.Save(false, null, true)) {
                DemodATD.com.m_IsTestSaved = true;
            }

        }
    }
}
