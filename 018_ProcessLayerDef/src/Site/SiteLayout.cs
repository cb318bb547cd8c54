/*
 * Describes a site's tree for a response: SiteLayout lists Segments, each with its type and one
 * ChildLink, and SiteCondition pairs a site with asset classes and conditions; both carry an
 * APIMessage.
 */
using System.Collections.Generic;

namespace ProcessLayerDef.Site
{
    public class ChildLink
    {
        public System.Guid UUID;
        public string SegmentSite;
        public string SegmentUUID;
    }
    public class Segment
    {
        public System.Guid UUID;
        public string SegmentSite;
        public string SegmentUUID;
        public string isVirtualSegment;
        public string Tag;
        public SegmentType oSegmentType;
        public ChildLink oChildLink;
        /// <summary>
        /// Text, so "10" sorts before "2" under string ordering.
        /// </summary>
        public string order;
        public bool hasEAMAttached;
        public System.Guid eamUUID;
        public bool hasDrive;
        /// <summary>
        /// Classified by SegmentDBSite alone with a case-sensitive comparison; a type with any
        /// other code is neither folder nor segment, and a null oSegmentType throws.
        /// </summary>
        public bool isFolder()
        {
            return this.oSegmentType.SegmentDBSite == "000003F0066FD34F";
        }
        public bool isSegment()
        {
            return this.oSegmentType.SegmentDBSite == "0000000000000000";
        }
    }
    public class SegmentType
    {
        public System.Guid UUID;
        public string SegmentDBSite;
        public string SegmentDBID;
        public string SegmentTypeCode;
        public string Tag;
    }
    public class SiteCondition
    {
        public string site;
        public List<ProcessLayerDef.AssetSpace.AssetClass> AssetClasses;
        public List<ProcessLayerDef.AssetSpace.Conditions.AssetCondition> AssetConditions;
        public APIMessage Message;
    }
    public class SiteLayout
    {
        public string site;
        public List<Segment> oSegment;
        public APIMessage Message;
    }
}
