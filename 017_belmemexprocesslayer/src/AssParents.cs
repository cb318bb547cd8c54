using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;

using belmemex.util;

using Newtonsoft.Json;

namespace belmemex.processlayer
{
    public class AssParents
    {
        // here we declare a generic object that will be the reference to the main Process Data Object.
        private object _pdl;

        // here we declaure a generic object. this obj will be the reference to the UI object declared and used in main Plate class
        private object ui;

        // here we declare a generic object that will be the reference to the report object declared and used in main plate class
        private object report;


        // this is the execuatble appliction folder locate

        string assemblyLocation;

        // this method sets a reference to the report object
        public object setReportRef
        {
            set
            {
                report = value;
            }
        }

        // this method sets the application folder location
        public string setLocation
        {
            set
            {
                assemblyLocation = value;
            }
        }

        // this method sets a reference to the UI object
        public void setUIRef(ref object ui)
        {
            this.ui = ui;
        }

        public void setPDoRef(ref object pdl)
        {
            _pdl = pdl;
        }

        /// <summary>
        /// Looks up the parent segments of one asset. With web services on, the JSON reply is
        /// returned as is; otherwise the local data source is read. A failure in the web path is
        /// rethrown unchanged to the caller, and no failure message is built for it.
        /// </summary>
        public ProcessLayerDef.AssetSpace.Segment.AssetParents getSegmentParents(string asset_org_site, string asset_uuid)
        {
            ProcessLayerDef.AssetSpace.Segment.AssetParents aa = new ProcessLayerDef.AssetSpace.Segment.AssetParents();
            try
            {
                if (((dynamic)_pdl).connectToken.isWebServices)
                {
                    int actionCode = 1;

                    // The route is built by plain concatenation with no escaping, so a site or id
                    // holding a slash or a space changes the path sent to the service.
                    string APIcall = "api/Asset/Parents/" + asset_org_site + '/' + asset_uuid;


                    webAPIInterfaces obj = new webAPIInterfaces();
                    string sRes = obj.runAPICall(ref _pdl, actionCode, APIcall);
                    // If the service replies with an empty body, the deserializer gives null, so a
                    // caller must check the result before reading oParents.
                    aa = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.AssetSpace.Segment.AssetParents>(sRes);
                }
                else
                {
                    aa = getAssetParents_local(asset_org_site, asset_uuid);
                }

            }

           
            catch (Exception)
            {
                throw;
            }
            return aa;
        }

        /// <summary>
        /// Builds the parents of an asset from the local data source. It never throws: any error,
        /// including a malformed asset_uuid, comes back as MessageCode 0 with an empty Parents
        /// object.
        /// </summary>
        public ProcessLayerDef.AssetSpace.Segment.AssetParents getAssetParents_local(string asset_org_site, string asset_uuid)
        {
            ProcessLayerDef.AssetSpace.Segment.AssetParents aa = new ProcessLayerDef.AssetSpace.Segment.AssetParents();
            try
            {
                ProcessLayerDef.Asset oAsset = new ProcessLayerDef.Asset();
                  oAsset.AssetOrgSite = asset_org_site;

                  // new Guid throws FormatException on a malformed id, which sends control to the
                  // catch block before any query is run.
                  oAsset.asset_UUID = new System.Guid(asset_uuid);
              


                ProcessLayerDef.AssetSpace.Segment.Parents oParents = new ProcessLayerDef.AssetSpace.Segment.Parents();
                List<ProcessLayerDef.AssetSpace.Segment.Segment> osegments = new List<ProcessLayerDef.AssetSpace.Segment.Segment>();


                string where = "";
                DataSet k = new DataSet();
                // The call is made through dynamic, so a wrong name or argument list surfaces only
                // at run time, and it is caught below as a failure.
                k = ((dynamic)_pdl).getBelmeMexAssetParentsList(asset_org_site, asset_uuid, false, where, false);

                // Only the first table is read. If the query finds no rows, the result is still a
                // success with an empty SegmentList.
                foreach (DataRow kRow in k.Tables[0].Rows)
                {
                    ProcessLayerDef.AssetSpace.Segment.Segment segment = new ProcessLayerDef.AssetSpace.Segment.Segment();
                    segment.SegmentSite = kRow["segment_site"].ToString();
                    segment.SegmentUUID = kRow["segment_uuid"].ToString();
                    segment.Tag = kRow["user_tag_ident"].ToString();
                    osegments.Add(segment);
                }




                oParents.SegmentList = osegments;

                ProcessLayerDef.APIMessage oMessage = new ProcessLayerDef.APIMessage();
                oMessage.MessageCode = 1;
                oMessage.Success = 1;
                oMessage.MessageText = "Success";

                aa.oParents = oParents;
                aa.oMessage = oMessage;

                return aa;
            }
            catch (Exception)
            {


                List<ProcessLayerDef.Asset> l = new List<ProcessLayerDef.Asset>();

                ProcessLayerDef.AssetSpace.Segment.Parents oParent = new ProcessLayerDef.AssetSpace.Segment.Parents();
                ProcessLayerDef.APIMessage oMessage = new ProcessLayerDef.APIMessage();
                oMessage.MessageCode = 0;
                oMessage.Success = 0;
                // The failure text holds the site and then the id, for example "Fail/S1/abc".
                oMessage.MessageText = "Fail/" + asset_org_site + "/" + asset_uuid;


                aa.oParents = oParent;
                aa.oMessage = oMessage;


                return aa;
            }
        }
    }
}
