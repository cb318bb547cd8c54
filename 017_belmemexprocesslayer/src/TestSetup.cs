/*
 * Builds a test setup summary for one asset. In web mode it fetches JSON from a REST path. In
 * local mode it filters the asset's tech summary rows to certain test-type and section pairs and
 * passes those pairs to getTestSetupByTestType. It then maps the numeric setup rows and the first
 * probe row into an AssetTestSetupSummary. A returnMessage string gathers progress notes so that a
 * thrown message shows how far the build got. setPDoRef must be called first, because every query
 * goes through _pdl by dynamic binding.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;

namespace belmemex.processlayer
{
    public class TestSetup
    {
        object _pdl = null;
        private object ui = null;
        private object report = null;
        private string assemblyLocation;

        public object setReportRef
        {
            set
            {
                this.report = value;
            }
        }
        public string setLocation
        {
            set
            {
                this.assemblyLocation = value;
            }
        }
        public void setUIRef(ref object ui)
        {

            this.ui = ui;
        }
        public void setPDoRef(ref object pdl)
        {
            this._pdl = pdl;
        }
        public bool isWebServices()
        {
            return ((dynamic)this._pdl).connectToken.isWebServices;
        }


        /// <summary>
        /// Chooses the web or local path per call from the connect token held by _pdl.
        /// </summary>
        public ProcessLayerDef.AssetTestSetupSummary getAssetTSSSummary(string asset_org_site, string asset_uuid)
        {
            ProcessLayerDef.TestSetupInfo tsi;
            ProcessLayerDef.AssetTestSetupSummary ats;

            try
            {
                tsi = new ProcessLayerDef.TestSetupInfo();
                ats = new ProcessLayerDef.AssetTestSetupSummary();

                //who it id data web or local
                if (this.isWebServices())
                {
                    int method = 1;
                    // Example: site "A1" and uuid "abc" give "api/test/testsetup/A1/abc".
                    string api = "api/test/testsetup/" + asset_org_site + "/" + asset_uuid;

                    util.webAPIInterfaces iwebAPIInterfaces = new util.webAPIInterfaces();
                    string results = iwebAPIInterfaces.runAPICall(ref _pdl, method, api);
                    ats = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.AssetTestSetupSummary>(results);
                }
                else
                {
                    ats = this.getAssetTSSSummary_local(asset_org_site, asset_uuid);
                }
            }
            catch (Exception ex)
            {
                throw;
            }

            return ats;
        }
        /// <summary>
        /// Returns null when the summary query yields nothing. Returns a bare summary with no asset
        /// or message when rows exist but none pass the filter. Otherwise it returns a filled
        /// summary. Failures surface as a plain Exception carrying the progress text.
        /// </summary>
        public ProcessLayerDef.AssetTestSetupSummary getAssetTSSSummary_local(string asset_org_site, string asset_uuid)
        {
            ProcessLayerDef.AssetTestSetupSummary ats;
            string returnMessage = "new asset instance created";

            try
            {
                ats = new ProcessLayerDef.AssetTestSetupSummary();

                string assetSection = "";


                DataSet returnSet = new DataSet();
                DataSet returnSet2 = new DataSet();
                DataSet returnSetTS = new DataSet();
                DataSet patientSet = new DataSet();

                string assetSectionID = string.Empty;

                DataTable dtpatientSet = new DataTable("patients");
                dtpatientSet.Columns.Add("asset_org_site");
                dtpatientSet.Columns.Add("asset_UUID");
                dtpatientSet.Rows.Add(new object[] { asset_org_site, asset_uuid});
                patientSet.Tables.Add(dtpatientSet);

                returnSet = ((dynamic)this._pdl).getBelmeMexTechSummaryByAssetList(asset_uuid, true, "", "", false, ref assetSection);

                // The null test comes first so that Tables[0] is never read on a null set. A set
                // with no tables still throws here and is wrapped as ERROR 2.
                if (returnSet == null || returnSet.Tables[0].Rows.Count == 0)
                {
                    return null;
                }

                DataRow[] results = new DataRow[returnSet.Tables[0].Rows.Count];
                // A row passes with test type 16 or 17 and section 1, 2, 8, 17, 18 or 24, or with
                // test type 17 or 18 and section 4 or 20. Example: type 18 with section 1 fails;
                // type 17 with section 20 passes.
                results = returnSet.Tables[0].Select("((test_type_id='16' or test_type_id='17') and belmemex_as_sect_id in(1,2,8,17,18,24)) or "
                + " ((test_type_id='18' or test_type_id='17') and (belmemex_as_sect_id='4' or belmemex_as_sect_id='20'))");

                if (results.Length != 0)
                {
                    assetSectionID = results[0]["belmemex_as_sect_id"].ToString();

                    // Each matched row becomes one pair here, with its section stored under
                    // ref_belmemex_as_sect_id. This table is the only table handed on in ds.
                    DataTable dtandkeys = new DataTable();
                    dtandkeys.Columns.Add("test_type_id");
                    dtandkeys.Columns.Add("ref_belmemex_as_sect_id");

                    for (int i = 0; i < results.Length; i++)
                    {
                        DataRow dr = dtandkeys.NewRow();
                        dr["test_type_id"] = results[i]["test_type_id"];
                        dr["ref_belmemex_as_sect_id"] = results[i]["belmemex_as_sect_id"];
                        dtandkeys.Rows.Add(dr);
                    }
                    DataSet ds = new DataSet();
                    ds.Tables.Add(dtandkeys);

                    // Later code looks up the returned tables by name. DataSet returns null for an
                    // unknown table name, so a missing table fails at its first use.
                    returnSet2 = ((dynamic)this._pdl).getTestSetupByTestType(asset_org_site, asset_uuid, ds);

                    ProcessLayerDef.Asset asset = new ProcessLayerDef.Asset();

                    // Each step appends a marker, so the message shows which step failed, for
                    // example an invalid GUID. The rethrown exception is caught again by the outer
                    // catch, so this progress text appears twice in the final message.
                    try
                    {
                        returnMessage = returnMessage + System.Environment.NewLine + "assetUUID = " + asset_uuid;
                        asset.asset_UUID = new Guid(asset_uuid);
                        returnMessage = returnMessage + System.Environment.NewLine + "UUID assigned";
                        asset.AssetOrgSite = asset_org_site;
                        returnMessage = returnMessage + System.Environment.NewLine + "assetOrgId assigned";
                        ats.oAsset = asset;
                        returnMessage = returnMessage + System.Environment.NewLine + "end catch";
                    }
                    catch (Exception ex)
                    {
                        // ERROR 1 is appended without a preceding newline.
                        returnMessage = returnMessage + "ERROR 1 - " + ex.Message; 
                        throw new Exception(returnMessage);
                    }

                    ProcessLayerDef.TestSetup.TestSetupObj ts = new ProcessLayerDef.TestSetup.TestSetupObj();
                    List<ProcessLayerDef.TestSetup.TestSetupAttribute> lts = new List<ProcessLayerDef.TestSetup.TestSetupAttribute>();

                    // This needs returnSet2 to contain a table named
                    // "q_belmemex_ts_num_data_by_asset". All values are copied as strings in row
                    // order, and ValueClass is always set to "Number".
                    foreach (DataRow dr in returnSet2.Tables["q_belmemex_ts_num_data_by_asset"].Rows)
                    {
                        ProcessLayerDef.TestSetup.TestSetupAttribute tsa = new ProcessLayerDef.TestSetup.TestSetupAttribute();
                        tsa.TSID = dr["ts_id"].ToString();
                        tsa.Tag = dr["ts_point_name"].ToString();
                        tsa.ShortTag = dr["ts_point_name_abbr"].ToString();
                        tsa.Decimal = dr["decimal_point"].ToString();
                        tsa.Order = dr["ordering_seq"].ToString();


                        // Every attribute gets its own type, value and unit objects, so the list
                        // shares no instances between rows.
                        ProcessLayerDef.TestSetup.TestSetupType tst = new ProcessLayerDef.TestSetup.TestSetupType();
                        tst.TSNCID = dr["ts_nc_id"].ToString();
                        tst.ValueClass = "Number";


                        ProcessLayerDef.TestSetup.TestSetupValueContent tsvc = new ProcessLayerDef.TestSetup.TestSetupValueContent();
                        tsvc.value = dr["data_value"].ToString();

                        ProcessLayerDef.TestSetup.TestSetupUnitType tsut = new ProcessLayerDef.TestSetup.TestSetupUnitType();
                        tsut.Tag = dr["eu_name"].ToString();
                        // The unit's own Tag comes from eu_name, while ts_caption is kept
                        // separately as BELMEMEXTag.
                        tsut.BELMEMEXTag = dr["ts_caption"].ToString();

                        tsvc.TSUnitType = tsut;


                        tsa.TSType = tst;
                        tsa.TSValueContent = tsvc;



                        lts.Add(tsa);
                    }

                    ts.oTestSetupAttribute = lts;
                    ats.TS = ts;



                    ProcessLayerDef.TestSetup.TestSetupProbe tsp = new ProcessLayerDef.TestSetup.TestSetupProbe();
                    // This reads only row 0 of "q_belmemex_ts_probe". An empty table throws here,
                    // and that exception surfaces through the ERROR 2 wrapper.
                    tsp.ProbeID = returnSet2.Tables["q_belmemex_ts_probe"].Rows[0]["probe_id"].ToString();
                    tsp.Tag = returnSet2.Tables["q_belmemex_ts_probe"].Rows[0]["probe_name"].ToString();

                    ProcessLayerDef.TestSetup.TestSetupTestType tstt = new ProcessLayerDef.TestSetup.TestSetupTestType();
                    tstt.TestTypeID = returnSet2.Tables["q_belmemex_ts_probe"].Rows[0]["test_type_id"].ToString();
                    tsp.TSTestType = tstt;

                    ProcessLayerDef.TestSetup.TestSetupAssetSectionType tsast = new ProcessLayerDef.TestSetup.TestSetupAssetSectionType();
                    tsast.AssetSectionID = returnSet2.Tables["q_belmemex_ts_probe"].Rows[0]["belmemex_as_sect_id"].ToString();
                    tsp.TSAssetSectionType = tsast;

                    ProcessLayerDef.TechClassType tct = new ProcessLayerDef.TechClassType();
                    tct.TechClassID = returnSet2.Tables["q_belmemex_ts_probe"].Rows[0]["belmemex_tech_class_id"].ToString();
                    tsp.oTechClassType = tct;

                    // The probe list always holds exactly one entry, taken from the first probe
                    // row.
                    List<ProcessLayerDef.TestSetup.TestSetupProbe> ltsp = new List<ProcessLayerDef.TestSetup.TestSetupProbe>();
                    ltsp.Add(tsp);
                    ats.TSProbes = ltsp;

                    ProcessLayerDef.APIMessage am = new ProcessLayerDef.APIMessage();

                    am.Success = 1;
                    am.MessageCode = 1;
                    // The "Complete" message is set only in the matched-rows branch, so the bare
                    // summary returned on no match carries no message.
                    am.MessageText = "Complete";

                    ats.Message = am;

                }
            }
            catch (Exception ex)
            {
                // The new Exception keeps only message text. The original exception's type and
                // stack trace are not attached as an inner exception.
                returnMessage = returnMessage + "ERROR 2 - " + ex.Message;
                throw new Exception(returnMessage); 
            }

            

            return ats;
        }
    }
}
