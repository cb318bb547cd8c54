using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using BelteDor.AssetManager.Repositories;
using ZenroLin;
using ZenroLin.AssetManager;
using ZenroLin.Emax.Test;
using ZenroLin.Events;
using ZenroLin.Mce.Test;

namespace BelteDor.AssetManager
{
    /// <summary>
    /// Business Logic for Test Setup
    /// <remarks>
    /// The EmaxTestSetup and McTestSetup class sit above this and are handed to the session object. Once a new setup is read, 
    /// or one of the fields is directly modified with the internal class the EMaxTestSetupSaved or 
    /// MCETStSup saved is raised and consumed by the Session.Init() method. this way all new listners are updated with the
    /// correctly cached object. 
    /// </remarks>
    /// </summary>
    /// <seealso cref="ZenroLin.Emax.Test.EmateTestSetup" />
    /// <seealso cref="ZenroLin.Mce.Test.McesTestSetup" />
    public class TestSetupBL
    {
        #region Attributes

        private ITestSetupRepository testSetupRepository;
        private IPdL pdoReference;

        #endregion

        #region Constructors

        public TestSetupBL(ITestSetupRepository testSetupDAL, IPdL pdoReference)
        {
            this.testSetupRepository = testSetupDAL;
            this.pdoReference = pdoReference;
        }

        #endregion;

        #region Methods

        /// <summary>
        /// Gets the test setup dataset for selection.
        /// </summary>
        /// <param name="selectionIdent">The selection ident.</param>
        /// <returns></returns>
        public DataSet GetTestSetupDatasetForSelection(SelectionIdentifier selectionIdent)
        {
            return testSetupRepository.GetTestSetupForAsset(selectionIdent.AssetOrgSite, selectionIdent.AssetUUID.ToString());
        }

        /// <summary>
        /// Retrieves a set of all the asset sections that can be tested for the provided asset.
        /// </summary>
        /// <param name="assetIdent">The asset selection identifier.</param>
        /// <returns>Dictionary containing the various section and their class types (MCE or Emax).</returns>
        public List<BelmemexTechSummaryAttributes> GetAssetSectionsAvailableToTest(SelectionIdentifier assetIdent)
        {
            var assetSections = new List<BelmemexTechSummaryAttributes>();

            // Rows are read from every table in the returned set, not one named table.
            var testSections = testSetupRepository.GetTestableAssetSections(assetIdent);

            foreach (DataTable table in testSections.Tables)
            {
                foreach (DataRow row in table.Rows)
                {
                    var section = new BelmemexTechSummaryAttributes();

                    section.AssetSectionName = row["belmemex_as_sect_name"].ToString();
                    // Parse throws on a non-numeric or null id; the int is cast to the enum
                    // without a range check.
                    section.AssetSectionType = (BelmemexSectionType)(int.Parse(row["belmemex_as_sect_id"].ToString()));
                    section.TechClass = (BelmemexTechClass)(int.Parse(row["belmemex_tech_class_id"].ToString()));
                    section.TechClassName = row["belmemex_class_name"].ToString();

                    assetSections.Add(section);
                }
            }

            return assetSections;
        }

        /// <summary>
        /// Retrieves a technology summary for tests that have been performed in the selected asset.
        /// </summary>
        /// <param name="assetSelectionIdent">The query parameter to retrieve information about the selected asset.</param>
        /// <returns>
        /// A list of Assets which have previous summary objects
        /// </returns>
        public List<BelmemexAssetTechSummary> GetAssetTechSummary(SelectionIdentifier assetSelectionIdent)
        {
            // Reads through the pdl reference, not the test setup repository, and passes only the
            // asset UUID.
            var techSummaryTable = pdoReference.getBelmeMexTechSummaryByAssetList(assetSelectionIdent.AssetUUID.ToString(), true, "", "");
            var tablerows = techSummaryTable.Tables["q_belmemex_tech_summary_by_asset_id"].Select();
            var assetTestSummaries = new List<BelmemexAssetTechSummary>();

            foreach (var row in tablerows)
            {
                var assetSummary = new BelmemexAssetTechSummary();
                // Direct string casts throw InvalidCastException when the column holds DBNull.
                assetSummary.AssetSectionName = (string)row["belmemex_as_sect_name"];
                assetSummary.AssetSectionType = (BelmemexSectionType)(int.Parse(row["belmemex_as_sect_id"].ToString()));
                assetSummary.TechClass = (BelmemexTechClass)(int.Parse(row["belmemex_tech_class_id"].ToString()));
                assetSummary.TechClassName = (string)row["belmemex_class_name"];
                assetSummary.TestName = (string)row["test_name"];
                assetSummary.TestType = (BelmemexTestTypes)(int.Parse(row["test_type_id"].ToString()));
                assetSummary.TestOrderingSequence = int.Parse(row["test_ordering_seq"].ToString());
                // The section and tech class ids are kept both as enums and as raw ints.
                assetSummary.belmemexAsSectID = int.Parse(row["belmemex_as_sect_id"].ToString());
                assetSummary.belmemexTechClassID = int.Parse(row["belmemex_tech_class_id"].ToString());
                assetTestSummaries.Add(assetSummary);
            }
            return assetTestSummaries;
        }

        /// <summary>
        /// Gets the test setup by test type.
        /// </summary>
        /// <param name="selection">The selection.</param>
        /// <param name="argumentsDS">The arguments ds.</param>
        /// <returns></returns>
        public DataSet GetTestSetupByTestType(SelectionIdentifier selection, DataSet argumentsDS)
        {
            return this.pdoReference.getTestSetupByTestType(selection.AssetOrgSite, selection.AssetUUID.ToString(), argumentsDS);
        }

        /// <summary>
        /// Updates the test setup.
        /// </summary>
        /// <param name="selection">Selection object.</param>
        /// <param name="testSetup">Test Setup object.</param>
        public void UpdateTestSetup(SelectionIdentifier selection, DataSet testSetup)
        {
            this.testSetupRepository.UpdateTestSetup(selection, testSetup);
        }

        /// <summary>
        /// Gets the BELMEMEX te sttypes by asset list.
        /// </summary>
        /// <param name="asset_org_site">The asset_org_site.</param>
        /// <param name="asset_UUID">The asset_ UUID.</param>
        /// <returns></returns>
        public DataSet GetBelmeMexTestTypesByAsset(string asset_org_site, string asset_UUID)
        {
            return testSetupRepository.GetBelmeMexTestTypesByAsset(asset_org_site, asset_UUID);
        }

        /// <summary>
        /// Alloweds to forward settings.
        /// </summary>
        /// <param name="testSetup">The test setup.</param>
        /// <returns></returns>
        public bool AllowedToForwardSettings(ITestSetup testSetup)
        {
            // Surge shaker and sweep frequency response settings are never forwarded.
            if (testSetup.TestType == BelmemexTestTypes.SurgeShaker || testSetup.TestType == BelmemexTestTypes.SweepFrequencyResponse)
            {
                return false;
            }

            int c = testSetupRepository.TestPerformedCount(
                testSetup.SelectionIdentification, 
                testSetup.TechClass, 
                testSetup.AssetSectionType);
            // Forwarding is only allowed while no test has been performed for this asset, tech
            // class and section.
            if (c > 0)
            {
                return false;
            }
            return true;
        }

        
        /// <summary>
        /// Forwards the settings to all tests.
        /// </summary>
        /// <param name="testSetup">The test setup.</param>
        public void ForwardSettingsToAllTests(ITestSetup testSetup) 
        {
            // Other tech classes do nothing. A failed as-cast passes null and makes the forward
            // method throw.
            if (testSetup.TechClass == BelmemexTechClass.EMax)
            {
                Debug.Info("Forwarding EMax settings for: "+ testSetup.SelectionIdentification.AssetUUID.ToString());
                ForwardEmaxTestSettings(testSetup as BaseEmaxTestSetup);
            }

            if (testSetup.TechClass == BelmemexTechClass.MCE)
            {
                Debug.Info("Forwarding MCE settings for: " + testSetup.SelectionIdentification.AssetUUID.ToString());
                ForwardMCETestSettings(testSetup as BaseMceTestSetup);
            }
        }

        /// <summary>
        /// Forwards the MCE test settings.
        /// </summary>
        /// <param name="testSetup">The test setup.</param>
        private void ForwardMCETestSettings(BaseMceTestSetup testSetup)
        {
            try
            {
                //consistent for both
                ForwardTestLocationValues(testSetup);

                // The MCE forward copies test location plus the two long values; unlike Emax,
                // errors are rethrown.
                ForwardNCTypeSetting(testSetup, (int) BelmemexTestSetupNumericItem.LongValueBeforePeak); // long before
                ForwardNCTypeSetting(testSetup, (int)BelmemexTestSetupNumericItem.LongValueAtPeak); // long at peak
            }
            catch (Exception ex)
            {

                Debug.DisplayError(ex, "");
                throw;
            }

        }

        /// <summary>
        /// Forwards the patterns or values from the current test setup to all test types.
        /// </summary>
        private static void ForwardNCTypeSetting(ITestSetup testSetup, int TsNcId)
        {
            // Filter without test type picks the value for every test type of this section and
            // tech class.
            var longvalueBeforeWhere = string.Format("ts_nc_id='{0}' and belmemex_as_sect_id={1} AND belmemex_tech_class_id={2}", TsNcId, (int)testSetup.AssetSectionType,
                                           (int)testSetup.TechClass);
            var longvalueBeforeWhere2 = string.Format("test_type_id={0} AND {1}", (int)testSetup.TestType, longvalueBeforeWhere);
            var longValueBeforeRows = testSetup.TestSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select(longvalueBeforeWhere2);

            // Only forwards when exactly one source row matches; none or duplicates leave the data
            // unchanged.
            if (longValueBeforeRows.Length == 1)
            {
                // double.Parse uses the current culture and throws on DBNull's empty text.
                var LongBeforeVal = double.Parse(longValueBeforeRows[0]["data_value"].ToString());
                var rowsAll = testSetup.TestSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select(longvalueBeforeWhere);
                foreach (var row in rowsAll)
                {
                    row["data_value"] = LongBeforeVal;
                }
                
            }
        }

        /// <summary>
        /// Forwards the test settings of the current Emax test setup to all 
        /// relevant test types.
        /// </summary>
        /// <param name="testSetup">The test setup.</param>
        private void ForwardEmaxTestSettings(BaseEmaxTestSetup testSetup)
        {
            try
            {
                ForwardProbeValues(testSetup);

                var sectionTypeId = (int)testSetup.AssetSectionType;
                //frequency
                var lineFreqAllRows = testSetup.TestSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select(string.Format(
                        "(ts_nc_id='{0}' or ts_nc_id='{1}') and belmemex_as_sect_id={2} and belmemex_tech_class_id=2", (int)BelmemexTestSetupListItem.LineFrequency, (int)BelmemexTestSetupListItem.DCLineFrequency, sectionTypeId));
                foreach (var row in lineFreqAllRows)
                {
                    row["data_value"] = testSetup.LineFrequency;
                }

                //transformer ratio
                var ctTransformerScaleAllRows =
                    testSetup.TestSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select(
                        string.Format("ts_nc_id='{0}' and belmemex_as_sect_id={1} " + 
                        "and belmemex_tech_class_id=2 and not(test_type_id={2} or test_type_id={3})", 
                        (int)BelmemexTestSetupNumericItem.CurrentTransformerScale, sectionTypeId, 
                        (int)BelmemexTestTypes.SurgeShaker, (int)BelmemexTestTypes.SweepFrequencyResponse));
                foreach (var row in ctTransformerScaleAllRows)
                {
                    row["data_value"] = testSetup.CurrentTransformerScale;
                }

                //long before
                string longvalueBeforeWhere = string.Format("test_type_id={0} AND belmemex_as_sect_id={1} AND ts_nc_id={2}", 
                            (int)testSetup.TestType, sectionTypeId, (int)BelmemexTestSetupNumericItem.PdConditionValueBeforePeak);
                var longValueBeforeRows = testSetup.TestSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select(longvalueBeforeWhere);
                if (longValueBeforeRows.Length > 0)
                {
                    var longValueBeforeData = longValueBeforeRows[0]["data_value"];

                    var longBeforeForAllRows =
                        testSetup.TestSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select(
                            string.Format("ts_nc_id='{0}' and belmemex_as_sect_id={1} " + 
                                          "and belmemex_tech_class_id=2 and not(test_type_id={2} or test_type_id={3})",
                                          (int)BelmemexTestSetupNumericItem.PdConditionValueBeforePeak, sectionTypeId,
                                          (int)BelmemexTestTypes.SurgeShaker, (int)BelmemexTestTypes.SweepFrequencyResponse));
                    foreach (var row in longBeforeForAllRows)
                    {
                        row["data_value"] = longValueBeforeData;
                    }
                }

                ForwardTestLocationValues(testSetup);
                
            }
            catch (Exception ex)
            {

                Debug.DisplayError(ex, "");
                throw;
            }
        }

        /// <summary>
        /// Forwards the test location values to all other tests for the Mce test setup.
        /// </summary>
        /// <param name="testSetup">The test setup.</param>
        private static void ForwardTestLocationValues(ITestSetup testSetup)
        {
            //  get the current locations value
            var whereClause =
                string.Format("belmemex_tech_class_id={0} AND test_type_id={1} AND belmemex_as_sect_id={2}",
                              (int) testSetup.TechClass, (int) testSetup.TestType,
                              (int) testSetup.AssetSectionType);

            // Expects at least one location row for the current test; none throws
            // IndexOutOfRangeException.
            var currentLocationRows = testSetup.TestSetupDS.Tables["q_belmemex_ts_test_locations_by_asset_id"].Select(whereClause);
            var currentLocationValue = currentLocationRows[0]["test_loc_item_id"];

            //select all other rows and change the values.
            var where = string.Format("belmemex_as_sect_id={0} AND belmemex_tech_class_id={1}",
                                      (int)testSetup.AssetSectionType, (int)testSetup.TechClass);
            // Includes the current test's own row, which gets its own value back.
            var otherLocationRows = testSetup.TestSetupDS.Tables["q_belmemex_ts_test_locations_by_asset_id"].Select(where);

            foreach (var row in otherLocationRows)
            {
                row["test_loc_item_id"] = currentLocationValue;
            }
        }

        /// <summary>
        /// Forward the probe information to all Emax ("Standard" for MCE) tests.
        /// </summary>
        /// <param name="testSetup">The current test setup.</param>
        private static void ForwardProbeValues(BaseEmaxTestSetup testSetup)
        {
            // Surge shaker and sweep frequency keep their own probe.
            string whereClause = string.Format("belmemex_tech_class_id='{0}' AND belmemex_as_sect_id='{1}' and not(test_type_id={2} or test_type_id={3})",
                (int)testSetup.TechClass, (int)testSetup.AssetSectionType, (int)BelmemexTestTypes.SurgeShaker, (int)BelmemexTestTypes.SweepFrequencyResponse);

            var allRows = testSetup.TestSetupDS.Tables["q_belmemex_ts_probe"].Select(whereClause);
            foreach (var row in allRows)
            {
                row["probe_id"] = testSetup.Probe.Id;
                row["probe_name"] = testSetup.Probe.Name;
            }

        }
        #endregion


    }
}
