/*
 * Builds a nameplate summary for one asset, identified by organization site and UUID. It either
 * calls a web API and deserializes the JSON it returns, or it reads rows from the data layer
 * object held in _pdl. getAssetNPSummary picks the path from the connection token's isWebServices
 * flag, so setPDoRef must be called first, because both paths reach _pdl through dynamic dispatch.
 * The local path fills an Asset with its type, product-line type and manufacturer from the asset
 * query, then adds attribute values from a second query, and wraps the result with a success or
 * failure message.
 */
using Newtonsoft.Json;
using System;
using System.Data;
using System.Collections.Generic;
using ProcessLayerDef;
using ProcessLayerDef.AssetSpace.Nameplate;
using ProcessLayerDef.AssetSpace;

namespace belmemex.processlayer
{
    public class AssetNP
    {
        /// <summary>
        /// _pdl is reached only through dynamic casts, so its members are resolved at run time and
        /// a missing member throws then; ui, report and assemblyLocation are only assigned in this
        /// class.
        /// </summary>
        Object _pdl, ui, report;
        string assemblyLocation;

        public Object setReportRef { set { report = value; } }
        public string setLocation { set { assemblyLocation = value; } }

        public void setUIRef(ref Object ui)
        { this.ui = ui; }

        /// <summary>
        /// Stores the data layer object that both summary methods use; call this before either of
        /// them.
        /// </summary>
        public void setPDoRef(ref Object pdl)
        { _pdl = pdl; }

        public AssetNameplateSummary getAssetNPSummary(String asset_org_site, String asset_uuid)
        {
            AssetNameplateSummary oAssetSum;
            try
            {
                oAssetSum = new AssetNameplateSummary();
                // The connection token on the data layer decides between remote and local
                // retrieval, and any exception from either path, including a JSON parse error,
                // reaches the caller unchanged.
                if (((dynamic)_pdl).connectToken.isWebServices)
                {
                    // NPAPI goes to runAPICall with the relative route; for site S1 and UUID u the
                    // route is api/asset/NPSummary/S1/u.
                    int NPAPI = 1;
                    String api = "api/asset/NPSummary/" + asset_org_site + "/" + asset_uuid;

                    belmemex.util.webAPIInterfaces wInterface = new belmemex.util.webAPIInterfaces();

                    String response = wInterface.runAPICall(ref _pdl, NPAPI, api);

                    oAssetSum = JsonConvert.DeserializeObject<AssetNameplateSummary>(response);
                }
                else
                {
                    oAssetSum = getAssetNPSummary_local(asset_org_site, asset_uuid);
                }
            }
            catch (Exception)
            {
                throw;
            }

            return oAssetSum;
        }


        /// <summary>
        /// When the asset query gives a null set or no rows, this returns null. Any exception
        /// instead yields a summary with a null asset and a failure message, so nothing is thrown
        /// to the caller.
        /// </summary>
        public AssetNameplateSummary getAssetNPSummary_local(String asset_org_site, String asset_uuid)
        {
            AssetNameplateSummary oAssetSum = new AssetNameplateSummary();

            try
            {
                ProcessLayerDef.Asset oAsset = new ProcessLayerDef.Asset();
                // A malformed UUID string throws here, and the catch turns that into the failure
                // summary.
                oAsset.asset_UUID = new Guid(asset_uuid);
                oAsset.AssetOrgSite = asset_org_site;

                String err_txt = "";
                DataTable dt = new DataTable();
                DataSet ds = new DataSet();
                DataSet dap_ds_out = new DataSet();

                dt.Columns.Add("asset_org_site");
                dt.Columns.Add("asset_UUID");
                dt.Rows.Add(asset_org_site, asset_uuid);
                ds.Tables.Add(dt);


                ds = ((dynamic)_pdl).getAssetsList(asset_org_site, asset_uuid, false, ref err_txt);

                // A null set or an empty first table ends the method with null instead of a
                // failure message; a set with no tables throws and reaches the catch.
                if (ds == null || ds.Tables[0].Rows.Count == 0)
                { return null; }

                // Each row writes into the same oAsset, so with several rows the last row's values
                // remain, and the attribute query runs again for every row.
                foreach (DataRow row in ds.Tables[0].Rows)
                {
                    oAsset.Tag = row["user_tag_ident"].ToString();
                    oAsset.UserTag = row["lc_user_as_tag"].ToString();
                    oAsset.Circuit = row["circuit"].ToString();
                    oAsset.Criticality = row["criticality"].ToString();

                    AssetType oAssetType = new AssetType();
                    oAssetType.AssetDBSite = row["as_db_site"].ToString();
                    oAssetType.AssetDBID = row["as_db_id"].ToString();
                    oAssetType.AssetTypeCode = row["as_type_code"].ToString();
                    oAsset.oAssetType = oAssetType;

                    BELMEMEXAssetType oBELMEMEXAssetType = new BELMEMEXAssetType();
                    oBELMEMEXAssetType.BELMEMEXAssetTypeID = row["belmemex_as_type_id"].ToString();
                    oBELMEMEXAssetType.Tag = row["belmemex_as_type_name"].ToString();
                    oAsset.oBELMEMEXAssetType = oBELMEMEXAssetType;

                    Manufacturer oManuf = new Manufacturer();
                    oManuf.ManufTradeName = row["manuf_trade_name"].ToString();
                    oManuf.ManuID = row["lc_manu_id"].ToString();
                    // Tag repeats the trade name column rather than having a column of its own.
                    oManuf.Tag = row["manuf_trade_name"].ToString();
                    oAsset.oManuf = oManuf;

                    List<AssetAttribute> oAttributes = new List<AssetAttribute>();
                    // The attribute query depends only on the site and UUID, not on the current
                    // row; a null result or a missing first table throws and lands in the catch.
                    dap_ds_out = ((dynamic)_pdl).getBelmeMexAssetSummaryList(asset_org_site, asset_uuid);
                    foreach (DataRow drow in dap_ds_out.Tables[0].Rows)
                    {
                        AssetAttribute oAttribute = new AssetAttribute();
                        oAttribute.Tag = drow["belmemex_point_name"].ToString();
                        oAttribute.ShortTag = drow["belmemex_point_name_abbr"].ToString();
                        oAttribute.Decimal = drow["decimal_point"].ToString();
                        oAttribute.Order = drow["ordering_seq"].ToString();
                        PDMAASNCType oPDMAASNCType = new PDMAASNCType();
                        oPDMAASNCType.PDMAASNCTypeID = drow["belmemex_as_nc_type_id"].ToString();
                        oAttribute.oPDMAASNCType = oPDMAASNCType;
                        ValueContent oValueContent = new ValueContent();
                        oValueContent.Value = drow["data_value"].ToString();
                        UnitType oValueType = new UnitType();
                        // Tag and BELMEMEXTag on the unit both take eu_type_name.
                        oValueType.Tag = drow["eu_type_name"].ToString();
                        oValueType.BELMEMEXTag = drow["eu_type_name"].ToString();
                        oValueContent.oUnitType = oValueType;
                        oAttribute.oValueContent = oValueContent;
                        oAttributes.Add(oAttribute);
                    }
                    oAsset.oAttribute = oAttributes;
                }

                // Success uses code 1 and flag 1, and the failure path uses 0 and 0, so callers
                // can test either field.
                ProcessLayerDef.APIMessage rtMsg = new ProcessLayerDef.APIMessage();
                rtMsg.MessageCode = 1;
                rtMsg.Success = 1;
                rtMsg.MessageText = "Success";

                oAssetSum.oAsset = oAsset;
                oAssetSum.oMessage = rtMsg;

            }
            catch (Exception)
            {
                ProcessLayerDef.Asset rtVal = new ProcessLayerDef.Asset();
                rtVal = null;
                ProcessLayerDef.APIMessage rtMsg = new ProcessLayerDef.APIMessage();
                rtMsg.MessageCode = 0;
                rtMsg.Success = 0;
                // The failure text carries both keys, for example Fail/S1/u for site S1 and UUID
                // u.
                rtMsg.MessageText = "Fail/" + asset_org_site + "/" + asset_uuid;

                oAssetSum.oAsset = rtVal;
                oAssetSum.oMessage = rtMsg;
            }

            return oAssetSum;
        }
    }
}
