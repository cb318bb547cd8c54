/*
 * Test setup repository over the shared IPdL: it reads an asset's testable sections, its test
 * setup DataSet and its test types, and saves an edited setup back. It also counts an asset's test
 * events by tech class and section. The IPdL reference is taken from ReferenceHolder when the
 * object is built, so the holder must be initialised first. Asset identity travels either as a
 * SelectionIdentifier or as separate site and UUID strings, and is always passed on as strings.
 */
using BelteDor.AssetManager.Repositories;
using ZenroLin;
using System.Data;

namespace LantaNor.Emax
{
    public class EmaxTestSetupDAL : ITestSetupRepository
    {
        public IPdL PdoReference { get; set; }

        // ============
        // CONSTRUCTORS
        // ============

        public EmaxTestSetupDAL()
        {
            PdoReference = ReferenceHolder.Pdl;
        }

        /// <summary>
        /// Builds a DataSet with one table of two untyped columns and a single row pairing the Emax
        /// Auto test type with the Stator section.
        /// </summary>
        private DataSet CreateEmaxAutoTestSetupParamsDataset()
        {
            DataSet emaxAutoTestSetupParamDS = new DataSet();
            DataTable emaxAutoTestSetupParamDT = new DataTable();

            emaxAutoTestSetupParamDT.Columns.Add("test_type_id");
            emaxAutoTestSetupParamDT.Columns.Add("ref_belmemex_as_sect_id");

            DataRow testSetupParamRow = emaxAutoTestSetupParamDT.NewRow();
            testSetupParamRow["test_type_id"] = BelmemexTestTypes.EMax_Auto;    // 16 = Emax Auto aka MARK II Robot Setup
            testSetupParamRow["ref_belmemex_as_sect_id"] = BelmemexSectionType.Stator; // 1 = Stator

            emaxAutoTestSetupParamDT.Rows.Add(testSetupParamRow);
            emaxAutoTestSetupParamDS.Tables.Add(emaxAutoTestSetupParamDT);
            return emaxAutoTestSetupParamDS;
        }

        public DataSet GetTestableAssetSections(SelectionIdentifier assetIdent)
        {
            DataSet testableSections = PdoReference.getBelmeMexSectionsByAssetList(assetIdent.AssetOrgSite, assetIdent.AssetUUID.ToString());
            return testableSections;
        }

        public DataSet GetTestSetupForAsset(string assetOrgSite, string assetUUID)
        {
            DataSet testSetup =
                PdoReference.getTestSetupDatasetByAsset(assetOrgSite, assetUUID);
            return testSetup;
        }

        /// <summary>
        /// The literal true asks the wrapper to convert pending Motor Temp values before saving;
        /// see PdLWrapper.editAssetTestSetupDataset for which rows that touches.
        /// </summary>
        public void UpdateTestSetup(SelectionIdentifier assetIdent, DataSet testSetup)
        {
            PdoReference.editAssetTestSetupDataset(testSetup, assetIdent.AssetOrgSite, true);
        }

		public DataSet GetBelmeMexTestTypesByAsset(string asset_org_site, string asset_UUID)
		{
		    return PdoReference.getBelmeMexTestTypesByAssetList(asset_org_site, asset_UUID);
		}

        /// <summary>
        /// Runs the test-event query in count-only mode, filtered by tech class and section as
        /// their integer values, and returns the count written into the ref string.
        /// </summary>
        public int TestPerformedCount(SelectionIdentifier assetIdent, BelmemexTechClass techType, BelmemexSectionType sectionType)
        {
            string testCount = "";
            DataSet testData = PdoReference.getTestEventsByAssetList(assetIdent.AssetOrgSite.ToString(), assetIdent.AssetUUID.ToString(),
                ref testCount, ((int)techType).ToString(), "", ((int)sectionType).ToString(), "", "", "", true);
            // The events DataSet is not used; if the call leaves testCount empty or non-numeric,
            // int.Parse throws a FormatException.
            return int.Parse(testCount);
        }
    }
}
