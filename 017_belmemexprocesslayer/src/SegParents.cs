using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;

using belmemex.util;

using Newtonsoft.Json;

namespace belmemex.processlayer
{
    public class SegParents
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
        /// Looks up the parent segments of one plant segment. With web services on, the JSON reply
        /// is returned as is; otherwise the local data source is read. A failure in the web path is
        /// rethrown unchanged to the caller.
        /// </summary>
        public ProcessLayerDef.AssetSpace.Segment.SegmentParents getSegmentParents(string segment_site, string segment_uuid)
        {
            ProcessLayerDef.AssetSpace.Segment.SegmentParents aa = new ProcessLayerDef.AssetSpace.Segment.SegmentParents();
            try
            {
                if (((dynamic)_pdl).connectToken.isWebServices)
                {
                    int actionCode = 1;

                    // The route is built by plain concatenation with no escaping, so a slash
                    // inside segment_site or segment_uuid adds an extra path level.
                    string APIcall = "api/segment/Parents/" + segment_site + '/' + segment_uuid;


                    webAPIInterfaces obj = new webAPIInterfaces();
                    string sRes = obj.runAPICall(ref _pdl, actionCode, APIcall);
                    // An empty reply body deserializes to null, so a caller must check the result
                    // before reading oParents.
                    aa = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.AssetSpace.Segment.SegmentParents>(sRes);
                }
                else
                {
                    aa = getSegmentParents_local(segment_site,segment_uuid);
                }

            }

           
            catch (Exception)
            {
                throw;
            }
            return aa;
        }

        /// <summary>
        /// Builds the parents of a segment from the local data source. Any error comes back as
        /// MessageCode 0 rather than as an exception. The id is taken as a string and is never
        /// parsed, so a malformed id is passed on to the query.
        /// </summary>
        public ProcessLayerDef.AssetSpace.Segment.SegmentParents getSegmentParents_local(string segment_site, string segment_uuid)
        {
            ProcessLayerDef.AssetSpace.Segment.SegmentParents aa = new ProcessLayerDef.AssetSpace.Segment.SegmentParents();
            try
            {
                ProcessLayerDef.AssetSpace.Segment.Segment oSegment = new ProcessLayerDef.AssetSpace.Segment.Segment();
                  oSegment.SegmentUUID = segment_uuid;
                  oSegment.SegmentSite = segment_site;
              


                ProcessLayerDef.AssetSpace.Segment.Parents oParents = new ProcessLayerDef.AssetSpace.Segment.Parents();
                List<ProcessLayerDef.AssetSpace.Segment.Segment> osegments = new List<ProcessLayerDef.AssetSpace.Segment.Segment>();


                string where = "";
                DataSet k = new DataSet();
                // This query takes four arguments, one fewer than the asset lookup. It is bound
                // only at run time through dynamic.
                k = ((dynamic)_pdl).getBelmeMexSegmentParentsList(segment_site, segment_uuid, false, where);

                // Only the first table is read. If there are no rows, the result is still a
                // success with an empty list.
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
                // The order here is id and then site, the reverse of the asset lookup; for example
                // "Fail/abc/S1". Anything that parses this text must allow for the difference.
                oMessage.MessageText = "Fail/" + segment_uuid + "/" + segment_site;


                aa.oParents = oParent;
                aa.oMessage = oMessage;


                return aa;
            }
        }
    }
}
