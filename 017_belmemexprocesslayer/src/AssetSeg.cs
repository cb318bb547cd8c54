/*
 * Lists the assets on one segment, identified by site and UUID. It either calls a web API and
 * deserializes the JSON it returns, or it reads rows from the data layer object in _pdl.
 * getAssetsOnSegment picks the path from the connection token's isWebServices flag, so setPDoRef
 * must run first. The local path turns each row of the segment query into an Asset with its type,
 * product-line type, health level and manufacturer, and returns the list with a success message;
 * any exception yields a list holding one null entry plus a failure message.
 */
using Newtonsoft.Json;
using System;
using System.Data;
using System.Collections.Generic;
using ProcessLayerDef;
using ProcessLayerDef.AssetSpace;
using ProcessLayerDef.AssetSpace.Segment;

namespace belmemex.processlayer
{
    public class AssetSeg
    {
        /// <summary>
        /// _pdl is used only through dynamic casts, so its members resolve at run time; the other
        /// fields are assigned but not read in this class.
        /// </summary>
        Object _pdl, ui, report;
        string assemblyLocation;

        public Object setReportRef { set { report = value; } }
        public string setLocation { set { assemblyLocation = value; } }

        public void setUIRef(ref Object ui)
        { this.ui = ui; }

        public void setPDoRef(ref Object pdl)
        { _pdl = pdl; }

        public AssetsOnSegment getAssetsOnSegment(String segment_site, String segment_uuid)
        {
            AssetsOnSegment oAssetSum;
            try
            {
                oAssetSum = new AssetsOnSegment();
                // The connection token's flag chooses remote or local retrieval, and exceptions
                // from either path, such as a JSON parse error, pass to the caller unchanged.
                if (((dynamic)_pdl).connectToken.isWebServices)
                {
                    int APIID = 1;
                    // For site S1 and segment UUID s, the route sent with APIID is
                    // api/asset/Segment/S1/s.
                    String api = "api/asset/Segment/" + segment_site + "/" + segment_uuid;
                    belmemex.util.webAPIInterfaces wInterface = new belmemex.util.webAPIInterfaces();

                    String response = wInterface.runAPICall(ref _pdl, APIID, api);

                    oAssetSum = JsonConvert.DeserializeObject<AssetsOnSegment>(response);
                }
                else
                {
                    oAssetSum = getAssetsOnSegment_local(segment_site, segment_uuid);
                }
            }
            catch (Exception)
            {
                throw;
            }

            return oAssetSum;
        }


        /// <summary>
        /// An empty query result gives an empty list with a success message, so this never returns
        /// null. A null set or a missing first table throws at the loop and produces the failure
        /// result.
        /// </summary>
        public AssetsOnSegment getAssetsOnSegment_local(String segment_site, String segment_UUID)
        {
            AssetsOnSegment oAssetSum = new AssetsOnSegment();
            try
            {
                ProcessLayerDef.AssetSpace.Segment.Segment oSeg = new ProcessLayerDef.AssetSpace.Segment.Segment();
                oSeg.SegmentUUID = segment_UUID;
                oSeg.SegmentSite = segment_site;
                List<ProcessLayerDef.Asset> oAssets = new List<ProcessLayerDef.Asset>();

                String err_txt = "";
                DataSet ds = new DataSet();

                ds = ((dynamic)_pdl).getAssetsOnSegmentList(segment_site, segment_UUID, "", false, ref err_txt);
                
                foreach (DataRow row in ds.Tables[0].Rows)
                {
                    ProcessLayerDef.Asset oAsset = new ProcessLayerDef.Asset();
                    // An empty or malformed asset_uuid throws, and that discards the whole list,
                    // not just this row.
                    oAsset.asset_UUID = new Guid(row["asset_uuid"].ToString());
                    oAsset.AssetOrgSite = row["ais_asset_org_site"].ToString();
                    oAsset.AssetID = row["asset_id"].ToString();
                    oAsset.Tag = row["user_tag_ident"].ToString();
                    oAsset.UserTag = row["lc_user_as_tag"].ToString();
                    oAsset.Criticality = row["criticality"].ToString();
                    oAsset.Circuit = row["circuit"].ToString();
                    oAsset.ModelCreated = row["lc_model_created"].ToString();
                    oAsset.GMTInstalled = row["gmt_installed"].ToString();
                    oAsset.Order = row["ordering_seq"].ToString();
                    oAsset.Criticality = row["criticality"].ToString();
                    oAsset.AALocalAS = row["lc_aa_local_as"].ToString();
                    oAsset.AATmpID = row["lc_aa_tmp_id"].ToString();
                    // drive must convert to a 16-bit number: 0 gives false and any other value
                    // gives true, while a database null or non-numeric text throws.
                    oAsset.DriveAvailable = Convert.ToBoolean(Convert.ToInt16(row["drive"]));
                    // DriveEnabled depends only on whether drive_asset_UUID has text, with blank
                    // or whitespace counting as absent, and is set apart from DriveAvailable.
                    if (string.IsNullOrWhiteSpace(row["drive_asset_UUID"].ToString()))
                        oAsset.DriveEnabled = false;
                    else
                        oAsset.DriveEnabled = true;
                    AssetType oAssetType = new AssetType();
                    oAssetType.AssetDBSite = row["as_db_site"].ToString();
                    oAssetType.AssetDBID = row["as_db_id"].ToString();
                    oAssetType.AssetTypeCode = row["as_type_code"].ToString();
                    oAsset.oAssetType = oAssetType;
                    BELMEMEXAssetType oBELMEMEXAssetType = new BELMEMEXAssetType();
                    oBELMEMEXAssetType.BELMEMEXAssetTypeID = row["belmemex_as_type_id"].ToString();
                    oBELMEMEXAssetType.Tag = row["belmemex_as_type_name"].ToString();
                    oAsset.oBELMEMEXAssetType = oBELMEMEXAssetType;
                    HealthAssessment oHealthAssessment = new HealthAssessment();
                    HealthLevelType oHealthLevelType = new HealthLevelType();
                    // The health level's name, scale and display colour come from the same row as
                    // the asset, so each asset carries its own current level.
                    oHealthLevelType.BELMEMEXTag = row["belmemex_health_name"].ToString();
                    oHealthLevelType.HealthScale = row["lc_health_level_id"].ToString();
                    oHealthLevelType.ColorCode = row["lc_color_code"].ToString();
                    oHealthAssessment.oHealthLevelType = oHealthLevelType;
                    oAsset.oHealthAssessment = oHealthAssessment;
                    Manufacturer oManuf = new Manufacturer();
                    oManuf.ManuID = row["lc_manu_id"].ToString();
                    // The manufacturer name here comes from man_manuf_trade_name, while the
                    // nameplate query reads manuf_trade_name.
                    oManuf.Tag = row["man_manuf_trade_name"].ToString();
                    oAsset.oManuf = oManuf;

                    oAssets.Add(oAsset);
                }
                ProcessLayerDef.APIMessage rtMsg = new ProcessLayerDef.APIMessage();
                rtMsg.MessageCode = 1;
                rtMsg.Success = 1;
                rtMsg.MessageText = "Success";
                oAssetSum.oAssetList = oAssets;
                oAssetSum.oMessage = rtMsg;

            }
            catch (Exception)
            {
                // The failure list holds exactly one null element rather than being empty, so code
                // that walks oAssetList must check for null. The message names only the segment
                // UUID, for example Fail/s.
                List<ProcessLayerDef.Asset> rtVal = new List<ProcessLayerDef.Asset>();
                ProcessLayerDef.Asset oAsset = new ProcessLayerDef.Asset();
                oAsset = null;
                rtVal.Add(oAsset);
                ProcessLayerDef.APIMessage rtMsg = new ProcessLayerDef.APIMessage();
                rtMsg.MessageCode = 0;
                rtMsg.Success = 0;
                rtMsg.MessageText = "Fail/" + segment_UUID;
                oAssetSum.oAssetList = rtVal;
                oAssetSum.oMessage = rtMsg;
            }

            return oAssetSum;
        }
    }
}
