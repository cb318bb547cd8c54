/*
 * Builds the segment layout of one site, identified by its site code, by one of two routes. The
 * first route calls a web API and deserializes the JSON it returns. The second reads a DataSet
 * from the process-layer object and maps each row to a segment with its type and child link. The
 * process-layer object must be set through setPDoRef before any layout call, because the route
 * choice itself reads it.
 */
using System.Collections.Generic;
using System.Data;
using System.Xml.Serialization;
using ProcessLayerDef;

using Newtonsoft.Json;
using ProcessLayerDef.Site;

namespace belmemex.processlayer.site
{
    public class SiteLayout_interface
    {
   

        #region Inits
        public void setUIRef(ref object ui)
        {
            this.ui = ui;
        }
        /// <summary>
        /// The object is kept as dynamic, so connectToken and getSiteSegmentChildrenList are bound
        /// only at run time. A member missing on it fails at the call, not at compile time.
        /// </summary>
        public void setPDoRef(ref object pdl)
        {
            this._pdl = pdl;
        }
        public object setReportRef
        {
            set { this.report = value; }
        }

        public string setLocation
        {
            set { assemblyLocation = value; }
        }
       
        /// <summary>
        /// This is read on every call, so a change to the token switches the route for the next
        /// layout request.
        /// </summary>
        public bool isWebServices()
        {
            
            return this._pdl.connectToken.isWebServices;
          
        }
        #endregion
        private dynamic _pdl = null;
        private object ui = null;
        private object report = null;
        private string assemblyLocation;

        #region Layout

        /// <summary>
        /// Gets site Layout
        /// </summary>
        /// <param name="site_code"></param>
        /// <returns></returns>
        public SiteLayout getSiteLayout(string site_code)
        {
            SiteLayoutInfo res;
            SiteLayout layout;
            try
            {
                res = new SiteLayoutInfo();
                layout = new SiteLayout();
                if (isWebServices())
                {
                    int opt = 1;
                    // The site code is appended as is: "S1" gives "api/sitelayout/S1".
                    string theURL = "api/sitelayout/" + site_code;
                    
                    belmemex.util.webAPIInterfaces api = new belmemex.util.webAPIInterfaces();
                    string strRes =  api.runAPICall(ref this._pdl, opt,theURL);
                    // The deserialized object replaces the empty layout created above, so the
                    // JSON's shape alone decides what the caller gets.
                    layout = Newtonsoft.Json.JsonConvert.DeserializeObject<SiteLayout>(strRes);
                }
                else
                {

                    layout = getSiteLayout_local(site_code);
                }
              
            }
            catch (System.Exception ex)
            {

                // A bare throw passes the exception on with its original stack trace.
                throw;
            }
            return layout;
        }
        /// <summary>
        /// Local route. Its result carries the requested site code and, when rows are found, one
        /// segment per row.
        /// </summary>
        public SiteLayout getSiteLayout_local(string site_code)
        {
            SiteLayout res;
            try
            {
                res = new SiteLayout();
                res.site = site_code;
                DataSet theDS = new DataSet();
                string errm = "";
                // The call is made once; a null DataSet leaves the segment list empty and errm
                // holds the store's message.
                do
                {
                    theDS = _pdl.getSiteSegmentChildrenList(site_code, false, ref errm);
                }
                while (false);
                
            
                List<Segment> theSegments = new List<Segment>();
                if (theDS != null)
                {
                    // The DataSet must contain a table named segment_children. If that table is
                    // absent, the lookup returns null and the loop throws.
                    foreach (DataRow dataRow in theDS.Tables["segment_children"].Rows)
                    {
                        Segment s = new Segment();
                        s.SegmentSite = dataRow["segment_site"].ToString();
                        s.SegmentUUID = dataRow["segment_uuid"].ToString();
                        s.Tag = dataRow["user_tag_ident"].ToString();
                        s.order = dataRow["ordering_seq"].ToString();
                        s.isVirtualSegment = dataRow["is_parent_virtual"].ToString();
                        // Only the exact text "0" means no drive. A NULL column becomes "" through
                        // ToString, so it counts as having a drive.
                        if(dataRow["segment_has_drive"].ToString() == "0")
                        {
                            s.hasDrive = false;
                        }
                        else
                        {
                            s.hasDrive = true;
                        }
                        // A non-null eam_UUID must be valid Guid text. Otherwise the Guid
                        // constructor throws, and the catch below rethrows that.
                        if (!dataRow.IsNull("eam_UUID"))
                        {
                            s.eamUUID = new System.Guid(dataRow["eam_UUID"].ToString());
                            s.hasEAMAttached = true;
                        }
                        else
                        {
                            s.hasEAMAttached = false;
                        }
                        SegmentType type = new SegmentType();
                        type.SegmentDBSite = dataRow["sg_type_sg_db_site"].ToString();
                        type.SegmentDBID = dataRow["sg_type_sg_db_id"].ToString();
                        type.SegmentTypeCode = dataRow["sg_type_sg_type_code"].ToString();
                        s.oSegmentType = type;
                        // Each row gets its own Segment with a single ChildLink. Rows sharing a
                        // segment_uuid are not merged.
                        ChildLink theChild = new ChildLink();
                        theChild.SegmentUUID = dataRow["child_segment_uuid"].ToString();
                        // The child's site is taken from the row's segment_site column, so it
                        // always matches its parent segment's site.
                        theChild.SegmentSite = dataRow["segment_site"].ToString();
                        
                        s.oChildLink = theChild;

                        theSegments.Add(s);
                    }
                }
                // Success and "Complete" are set whether or not any rows were read, so an empty
                // list also reports success.
                res.oSegment = theSegments;
                APIMessage msg = new APIMessage();
                msg.Success = 1;
                msg.MessageCode = 1;
                msg.MessageText = "Complete";
                res.Message = msg;
            }
            catch (System.Exception ex)
            {

                throw;
            }
            return res;
        }
  
        #endregion
    }
}
