/*
 * Declares the shared data types: test-setup objects, asset selection keys, message and schedule
 * records, and loaders that copy values out of ADO.NET DataSets. Most test-setup properties keep
 * no value of their own: each builds a filter on test type, section and item id, selects rows from
 * the q_belmemex_ts_num_data_by_asset table of the DataSet given at construction, then parses or
 * writes the data_value column, so edits live in that shared DataSet. MessageUtil appends or
 * updates rows in message template tables and marks them pending in replication mode.
 * TechComponentLoader copies the first row of each component table into plain holder objects.
 */
using System;
using System.Collections.Generic;
using System.Data;
using belmemex.util;
using ZenroLin.Messaging;
using ZenroLin.SiteInfo;
using ZenroLin.TechComponentInfo;

#region ~UI classes~


/// <summary>
/// Pairs display text with any value; ToString returns Text, so a list control that shows items
/// through ToString displays Text while code reads Value.
/// </summary>
public class ComboBoxItem
{
    public string Text { get; set; }
    public object Value { get; set; }
    public override string ToString()
    {
        return Text;
    }
}

#endregion

namespace ZenroLin
{
    /// <summary>
    /// Settings for one test, read from and written to rows of the q_belmemex_ts_num_data_by_asset
    /// table in a shared dataset; changes go into that dataset and are not saved here.
    /// </summary>
    public abstract class AbstractBaseTestSetup : ITestSetup
    {
        /// <summary>
        /// Only the reference to the DataSet is stored, so setter calls write into the caller's
        /// DataSet; ref merely allows reassigning the argument, which this constructor does not do.
        /// A null DataSet throws NullReferenceException before any property is set.
        /// </summary>
        public AbstractBaseTestSetup(ref DataSet testSetupDS, BelmemexTestTypes testType, BelmemexSectionType sectionType, int belmemexAsSectID, int belmemexTechClassID, int hasDrive, int exciteType)
        {
            if (testSetupDS == null) throw new NullReferenceException("TestSetupDataset is null");
            TestSetupDS = testSetupDS;
            TestType = testType;
            AssetSectionType = sectionType;
            _belmemexAsSectID = belmemexAsSectID;
            _belmemexTechClassID = belmemexTechClassID;
            _hasDrive = hasDrive;
            _exciteType = exciteType;
            // SetSelection has to run after TestSetupDS is assigned, because it reads that table.
            SetSelection();
        }

        /// <summary>
        /// Leaves hasDrive and exciteType at 0.
        /// </summary>
        public AbstractBaseTestSetup(ref DataSet testSetupDS, BelmemexTestTypes testType, BelmemexSectionType sectionType, int belmemexAsSectID, int belmemexTechClassID)
        {
            if (testSetupDS == null) throw new NullReferenceException("TestSetupDataset is null");
            TestSetupDS = testSetupDS;
            TestType = testType;
            AssetSectionType = sectionType;
            _belmemexAsSectID = belmemexAsSectID;
            _belmemexTechClassID = belmemexTechClassID;
            SetSelection();
        }

        /// <summary>
        /// Takes the asset site and UUID from the first row of the table, whatever its test type or
        /// section; with no rows SelectionIdentification keeps its default, whose strings are null.
        /// </summary>
        private void SetSelection()
        {
            var rows = TestSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select();
            if (rows.Length > 0)
            {
                var row = rows[0];
                // Both arguments are strings, so the two-string constructor is chosen over the one
                // with optional parameters: it logs a deprecation warning and leaves AssetType at
                // its default value.
                SelectionIdentification = new SelectionIdentifier(row["asset_org_site"].ToString(), row["asset_UUID"].ToString());
            }
        }

        private int _belmemexAsSectID = 0;
        public int belmemexAsSectID { get { return _belmemexAsSectID; } }
        private int _belmemexTechClassID = 0;
        public int belmemexTechClassID { get { return _belmemexTechClassID; } }

        private int _hasDrive = 0;
        public int hasDrive { get { return _hasDrive; } }

        private int _exciteType = 0;
        public int exciteType { get { return _exciteType; } }

        public DataSet TestSetupDS { get; protected set; }
        /// <summary>
        /// Publicly settable, so callers can point the setup at another asset without touching the
        /// DataSet.
        /// </summary>
        public SelectionIdentifier SelectionIdentification { get; set; }
        public BelmemexTestTypes TestType { get; protected set; }

        public BelmemexSectionType AssetSectionType { get; set; }

        /// <summary>
        /// Reads test_name from the first row matching this setup's test type and section.
        /// </summary>
        public virtual string TestName
        {
            get { return GetFirstNumDataRow()["test_name"].ToString(); }
        }

        public abstract BelmemexTechClass TechClass { get; }
        public abstract string TechClassName { get; }

        protected DataRow GetFirstNumDataRow()
        {
            // Both enums are cast to int and pasted into a DataTable.Select filter: test type 4
            // with section 1 gives "test_type_id=4 AND belmemex_as_sect_id=1". The section value
            // comes from AssetSectionType, not from belmemexAsSectID.
            string query = string.Format("test_type_id={0} AND belmemex_as_sect_id={1}", (int)TestType, (int)AssetSectionType);
            DataRow[] rows = TestSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select(query);
            // Throws IndexOutOfRangeException when no row matches.
            return rows[0];
        }
        /// <summary>
        /// Adding ts_nc_id narrows the rows to one setup item; the array can be empty, and then
        /// every getter and setter below throws IndexOutOfRangeException on rows[0].
        /// </summary>
        protected DataRow[] GetNumDataRows(int listItem)
        {
            string query = string.Format("test_type_id={0} AND belmemex_as_sect_id={1} AND ts_nc_id={2}", (int)TestType, (int)AssetSectionType, listItem);
            DataRow[] rows = TestSetupDS.Tables["q_belmemex_ts_num_data_by_asset"].Select(query);
            return rows;
        }
        protected int GetListValue(BelmemexTestSetupListItem listItem)
        {
            DataRow[] rows = GetNumDataRows((int)listItem);
            // The value goes through its string form, so a stored "5" gives 5, while "5.5" or a
            // DBNull (which becomes "") throws FormatException.
            return Int32.Parse(rows[0]["data_value"].ToString());
        }
        protected float GetNumericListValue(BelmemexTestSetupNumericItem numericItem)
        {
            DataRow[] rows = GetNumDataRows((int)numericItem);
            // float.Parse uses the current culture, so the decimal separator must match the
            // culture the value was written in; only the first matching row is read.
            return float.Parse(rows[0]["data_value"].ToString());
        }
        protected void SetListValue(BelmemexTestSetupListItem listItem, int value)
        {
            DataRow[] rows = GetNumDataRows((int)listItem);
            // Only the first matching row changes; the row becomes modified inside the DataSet and
            // stays so until its owner saves or accepts the changes.
            rows[0]["data_value"] = value;
        }
        protected void SetNumericListValue(BelmemexTestSetupNumericItem numericItem, float value)
        {
            DataRow[] rows = GetNumDataRows((int)numericItem);
            rows[0]["data_value"] = (float)value;
        }

        /// <summary>
        /// Swaps only the DataSet; SelectionIdentification is not recomputed and still holds values
        /// read from the previous DataSet.
        /// </summary>
        public void ResetTestSetupDataSet(DataSet ds)
        {
            TestSetupDS = ds;
        }
    }

    /// <summary>
    /// Identifies an asset by org site and UUID, with an optional asset type; as a struct it is
    /// copied on assignment, so changing a copy leaves the original as it was.
    /// </summary>
    public struct SelectionIdentifier
    {
        public SelectionIdentifier(string assetOrgSite, string assetUUID) : this()
        {
            Debug.Warning("DEPRECATION WARNING: Instantiated a new SelectionIdentifier() using assetID as string.");
            AssetOrgSite      = assetOrgSite;
            AssetUUID    = assetUUID;
        }
        /// <summary>
        /// Stores the ToString results of any objects, so a null argument throws
        /// NullReferenceException.
        /// </summary>
        public SelectionIdentifier(object assetOrgSite, object assetUUID) : this()
        {
            Debug.Warning("DEPRECATION WARNING: Instantiated a new SelectionIdentifier() using assetID as string.");
            AssetOrgSite      = assetOrgSite.ToString();
            AssetUUID    = assetUUID.ToString();
        }
        /// <summary>
        /// An empty or omitted assetTypeId gives UnKnown; otherwise the text must parse as an
        /// integer, so "3" becomes (BelmemexAssetType)3 and non-numeric text throws
        /// FormatException. A call with exactly two strings binds to the two-string overload, not
        /// to this one.
        /// </summary>
        public SelectionIdentifier(string assetOrgSite, string assetTypeId = "", string assetUUID = "") : this()
        {
            if (String.IsNullOrEmpty(assetTypeId))
                AssetType = BelmemexAssetType.UnKnown;
            else AssetType = (BelmemexAssetType)Int32.Parse(assetTypeId);

            AssetOrgSite  = assetOrgSite;
            AssetUUID = assetUUID;
        }
        
        public SelectionIdentifier(string assetOrgSite, BelmemexAssetType assetType, string assetUUID) : this()
        {
            AssetType = assetType;
            AssetOrgSite  = assetOrgSite;
            AssetUUID = assetUUID;
        }
        
        public string AssetUUID { get; set; }
        public string AssetOrgSite { get; set; }
        public BelmemexAssetType AssetType   { get; set; }

        /// <summary>
        /// AssetOrgSite must be non-null and non-empty, while AssetUUID is only compared with "",
        /// so a null AssetUUID still returns true; AssetType plays no part.
        /// </summary>
        public bool isValid()
        {
            if(string.IsNullOrEmpty(AssetOrgSite)) return false;
            if(AssetUUID == "") return false;
            return true;
        }
    }

    public struct Probe
    {
        public Probe(int id, string name) : this()
        {
            Id = id;
            Name = name;
        }
        public int Id { get; set; }
        public string Name { get; set; }
    }

    public class TestTypeSelectionEventArgs : EventArgs
    {
        public TestTypeSelectionEventArgs(BelmemexAssetTechSummary techSummary)
        {
            TechSummary = techSummary;
        }
        public BelmemexAssetTechSummary TechSummary { get; set; }
    }

    public struct TestDataIdentifierArgs
    {
        public SelectionIdentifier Selection { get; set; }
        public BelmemexSectionType SectionType { get; set; }
        public BelmemexTestTypes TestType { get; set; }
        public DateTime TestDate { get; set; }
        public BelmemexTechClass TechClass { get; set; }
    }

    public class BelmemexAssetTechSummary
    {
        public BelmemexSectionType AssetSectionType { get; set; }
        public BelmemexTechClass TechClass { get; set; }
        public string TechClassName { get; set; }
        public string AssetSectionName { get; set; }
        public BelmemexTestTypes TestType { get; set; }
        public string TestName { get; set; }
        public int TestOrderingSequence { get; set; }
        public int belmemexAsSectID { get; set; }
        public int belmemexTechClassID { get; set; }
    }

    /// <summary>
    /// Both fields are public and mutable, so a handler can swap the setup or the note before
    /// saving.
    /// </summary>
    public class SaveTestSetupRequestedArgs
    {
        public ITestSetup TestSetup;
        public PreTestNote Note;
        public SaveTestSetupRequestedArgs(ITestSetup testSetup, PreTestNote note)
        {
            TestSetup = testSetup;
            Note = note;
        }

        /// <summary>
        /// A save with no pre-test note.
        /// </summary>
        public SaveTestSetupRequestedArgs(ITestSetup testSetup) : this(testSetup, null) { }
    }
}

namespace ZenroLin.SiteInfo
{
    public class CurrentSiteInfo
    {
        public string SiteCode { get; set; }

        public CurrentSiteInfo(string siteCode)
        {
            SiteCode = siteCode;
        }
    }
}

namespace ZenroLin.TechComponentInfo
{

    /// <summary>
    /// Container class for the Emax Tech component.
    /// </summary>
    public class EmaxTechComp : ITechComp
    {
        public int componentID { get; set; }
        public int belmemexTechClassID { get; set; }


        public string techTypeName { get; set; }

        public int boardType { get; set; }
        public int accessRight { get; set; }
    }

    /// <summary>
    /// Container class for the MCE Tech component.
    /// </summary>
    public class MCETechComp : ITechComp
    {
        public int componentID { get; set; }
        public int belmemexTechClassID { get; set; }

        public string techTypeName { get; set; }

        public int voltage { get; set; }
        public int accessRight { get; set; }
    }

    /// <summary>
    /// Each section is optional: a missing table leaves its holder null, the lock-out list empty or
    /// LockOutComp at 0.
    /// </summary>
    public class TechComponentLoader
    {
        public List<int> LockOutAssetTypes = new List<int>();
        public EmaxTechComp EmaxComp { get; set; }
        public MCETechComp MCEComp { get; set; }

        public int LockOutComp { get; set; }

        /// <summary>
        /// A null dssDataset throws NullReferenceException at the first Tables access.
        /// </summary>
        public TechComponentLoader(DataSet dssDataset)
        {
            // Table names match case-insensitively when only one table differs by case, which is
            // how the "MCE" lookups in FillMceTechObj reach the table checked as "mce" here.
            if (dssDataset.Tables.Contains("mce"))
            {
                MCEComp = new MCETechComp();
                // The holder is created first and filled in place, so a parse failure part way
                // through leaves the fields already set.
                MCEComp = FillMceTechObj(dssDataset, MCEComp);
            }

            if (dssDataset.Tables.Contains("emax"))
            {
                EmaxComp = new EmaxTechComp();
                EmaxComp = FillEmaxTechObj(dssDataset, EmaxComp);
            }

            if (dssDataset.Tables.Contains("lockout_asset_type"))
            {
                // Replaces the empty default list with one id per row.
                LockOutAssetTypes = addLockOutTypesToList(dssDataset.Tables["lockout_asset_type"]);
            }

            if (dssDataset.Tables.Contains("lockout_ComponentName"))
            {

                // Only the first row is read; an empty table throws IndexOutOfRangeException and
                // non-numeric text throws FormatException, both out of the constructor.
                LockOutComp = Int32.Parse(dssDataset.Tables["lockout_ComponentName"].Rows[0]["ComponentName"].ToString());

            }
            else
            {

                LockOutComp = 0;
            }

        }

        private List<int> addLockOutTypesToList(DataTable lockoutTable)
        {
            var results = new List<int>();
            foreach (DataRow row in lockoutTable.Rows)
            {

                // Throws on a null or non-numeric belmemex_as_type_id; no rows gives an empty list.
                results.Add(int.Parse(row["belmemex_as_type_id"].ToString()));
            }

            return results;
        }

        /// <summary>
        /// Reads the first row field by field in order; the empty catch stops at the first failure
        /// (no row, no column, non-numeric text or a non-string tech_type_name), so later fields
        /// keep their defaults and the partly filled holder is returned.
        /// </summary>
        private MCETechComp FillMceTechObj(DataSet dssDataset, MCETechComp mceComponent)
        {
            try
            {
                mceComponent.componentID = Int32.Parse(dssDataset.Tables["MCE"].Rows[0]["ComponentName"].ToString());
                mceComponent.belmemexTechClassID = Int32.Parse(dssDataset.Tables["MCE"].Rows[0]["belmemex_tech_class_id"].ToString());
                // A direct string cast: a DBNull tech_type_name throws InvalidCastException, which
                // the catch swallows, leaving voltage and accessRight unset.
                mceComponent.techTypeName = (string)dssDataset.Tables["MCE"].Rows[0]["tech_type_name"];
                mceComponent.voltage = Int32.Parse(dssDataset.Tables["MCE"].Rows[0]["Voltage"].ToString());
                mceComponent.accessRight = Int32.Parse(dssDataset.Tables["MCE"].Rows[0]["access_right"].ToString());

            }
            catch (Exception)
            {
            }
            return mceComponent;
        }

        /// <summary>
        /// Same pattern as FillMceTechObj for the emax table, with BoardType in place of Voltage.
        /// </summary>
        private EmaxTechComp FillEmaxTechObj(DataSet dssDataset, EmaxTechComp emaxComponent)
        {
            try
            {
                emaxComponent.componentID = Int32.Parse(dssDataset.Tables["emax"].Rows[0]["ComponentName"].ToString());
                emaxComponent.belmemexTechClassID = Int32.Parse(dssDataset.Tables["emax"].Rows[0]["belmemex_tech_class_id"].ToString());
                emaxComponent.techTypeName = (string)dssDataset.Tables["emax"].Rows[0]["tech_type_name"];
                emaxComponent.boardType = Int32.Parse(dssDataset.Tables["emax"].Rows[0]["BoardType"].ToString());
                emaxComponent.accessRight = Int32.Parse(dssDataset.Tables["emax"].Rows[0]["access_right"].ToString());

            }
            catch (Exception)
            {
            }

            return emaxComponent;
        }
    }
}


namespace ZenroLin.Scheduler
{

    /// <summary>
    /// Plain field holder for one schedule record; every value except the id is kept as a string,
    /// and nothing here parses or checks them.
    /// </summary>
    public class AssetSchedule
    {


        public int assetScheduleId;
        public string scheduleCreatedDate;
        public string scheduleDate;
        public string byAgentSite;
        public string byAgentUUID;
        public string byAgentFirstName;
        public string byAgentLastName;
        public string lcDefualtMessage;
        public string assignedAgentSite;
        public string assignedAgentUUID;
        public string assignedAgentFirstName;
        public string assignedAgentLastName;
        public string scheduleName;
        public string messageUUId;

    }

    public class AssetScheduleAduit
    {
        public string assetScheduleId;
        public string asScheduleAuditDbSite;
        public string asScheduleAuditDbId;
        public string asScheduleAuditTypeCode;
        public string byAgentSite;
        public string byAgentId;
        public string gmtAudit;
        public string messageUUId;
        public string gmtLastUpdated;
        public string lastUpdatedDbSite;
        public string lastUpdatedDbId;
        public string rstatTypeCode;
        public string lcIsPending;
        public string auditStatusString;
        public string orderingSequence;

    }


}

namespace ZenroLin.Messaging
{
    /// <summary>
    /// Same fields as the Scheduler class of this name, minus scheduleName and messageUUId; code
    /// that imports both namespaces has to qualify the name.
    /// </summary>
    public class AssetSchedule
    {


        public int assetScheduleId;
        public string scheduleCreatedDate;
        public string scheduleDate;
        public string byAgentSite;
        public string byAgentUUID;
        public string byAgentFirstName;
        public string byAgentLastName;
        public string lcDefualtMessage;
        public string assignedAgentSite;
        public string assignedAgentUUID;
        public string assignedAgentFirstName;
        public string assignedAgentLastName;

    }

    public class AssetScheduleAduit
    {
        public string assetScheduleId;
        public string asScheduleAuditDbSite;
        public string asScheduleAuditDbId;
        public string asScheduleAuditTypeCode;
        public string byAgentSite;
        public string byAgentUUID;
        public string gmtAudit;
        public string messageUUId;
        public string gmtLastUpdated;
        public string lastUpdatedDbSite;
        public string lastUpdatedDbId;
        public string rstatTypeCode;
        public string lcIsPending;
        public string auditStatusString;
        public string orderingSequence;

    }

    /// <summary>
    /// Holds a file attachment; InsertMsgBlobRow reads only FileName, FileExtenstion, DateCreated
    /// and BlobData.
    /// </summary>
    public class MessageBlob
    {
        public string messageId;
        public string FileName;
        public string FileExtenstion;
        public string DateCreated;
        public byte[] BlobData;


        public string messageBlobId;
        public string gmtCreated;

        public string gmtLastUpdated;
        public string lastUpdateDbSite;
        public string lastUpdateDbId;

        public string rstatTypecode;
        public int lcIsPending;
    }

    /// <summary>
    /// Keeps the app mode and agent identity so InsertMessageRow can stamp them on each row; the
    /// other methods take the app mode as an argument and do not read these properties.
    /// </summary>
    public class MessageUtil
    {
        public AppMode AppMode { get; set; }
        public string AgentOrgSite { get; set; }
        public string AgentId { get; set; }

        public MessageUtil(AppMode appMode, string agentOrgSite, string agent_uuid)
        {
            AppMode = appMode;
            AgentOrgSite = agentOrgSite;
            AgentId = agent_uuid;
        }

        /// <summary>
        /// Fills a new q_belmemex_msg_tmp row from the arguments and this object's agent site and
        /// id, then adds it to the table; it exists only in the DataSet, in state Added, until the
        /// caller saves it. A missing table or column throws.
        /// </summary>
        public void InsertMessageRow(ref DataSet MsgTemplateDS, string msgClassId, string messageTypeId, string msg, string title, string dateCreated)
        {
            DataRow dr = MsgTemplateDS.Tables["q_belmemex_msg_tmp"].NewRow();
            dr["msg_class_id"] = msgClassId;
            dr["msg_type_id"] = messageTypeId;
            dr["data_value"] = msg;
            dr["org_agent_site"] = AgentOrgSite;
            dr["agent_uuid"] = AgentId;
            dr["title"] = title;
            dr["gmt_created"] = dateCreated;

            // Replication mode marks the row pending with lc_ispending 1; any other mode writes 0,
            // and the methods below follow the same rule.
            if (AppMode == AppMode.ReplicationMode)
            {
                dr["lc_ispending"] = 1;
            }
            else { dr["lc_ispending"] = 0; }

            MsgTemplateDS.Tables["q_belmemex_msg_tmp"].Rows.Add(dr);
        }

        /// <summary>
        /// Throws IndexOutOfRangeException if no row has this type id; the id is pasted into the
        /// filter, so it must be a numeric literal.
        /// </summary>
        /// <summary>
        /// The message characteristic a q_belmemex_msg_chr_tmp row holds: its belmemex_msg_nc_type_id.
        /// </summary>
        public enum MsgChrKeyType
        {
            TB_TO_BE_REFACTORED_BELMEMEX_AS_SECT = 1,
            BELMEMEX_Test = 2
        }

        /// <summary>
        /// Sets the row of that characteristic, as the string form below does.
        /// </summary>
        public void UpdateMsgChrData(ref DataSet MsgTemplateDataSet, AppMode app_mode, MsgChrKeyType key, object data_value)
        {
            // The enum's integer value becomes the filter text, so BELMEMEX_Test gives
            // "belmemex_msg_nc_type_id = 2"; a null data_value throws NullReferenceException.
            UpdateMsgChrData(ref MsgTemplateDataSet, app_mode, ((int)key).ToString(), data_value.ToString());
        }

        /// <summary>
        /// Changes the first row with that type id in place, setting rstat_type_code to 1 and the
        /// pending flag from app_mode; no row is ever added.
        /// </summary>
        public void UpdateMsgChrData(ref DataSet MsgTemplateDataSet, AppMode app_mode, string belmemex_msg_nc_type_id, string data_value)
        {
            DataRow dr = MsgTemplateDataSet.Tables["q_belmemex_msg_chr_tmp"].Select("belmemex_msg_nc_type_id = " + belmemex_msg_nc_type_id)[0];
            dr["rstat_type_code"] = 1;
            dr["data_value"] = data_value;
            if (app_mode == AppMode.ReplicationMode)
            {
                dr["lc_ispending"] = 1;
            }
            else { dr["lc_ispending"] = 0; }
        }

        /// <summary>
        /// Adds one q_belmemex_asset_msg_tmp row with the selection's site and UUID; a null
        /// AssetUUID throws NullReferenceException on ToString.
        /// </summary>
        public void InsertAssetMsgRow(ref DataSet MsgTemplateDataSet, AppMode app_mode, SelectionIdentifier selection)
        {


            DataRow dataRow = MsgTemplateDataSet.Tables["q_belmemex_asset_msg_tmp"].NewRow();

            dataRow["asset_org_site"] = selection.AssetOrgSite;
            dataRow["asset_UUID"] = selection.AssetUUID.ToString();

            dataRow["rstat_type_code"] = 1;
            if (app_mode == AppMode.ReplicationMode)
            {
                dataRow["lc_ispending"] = 1;
            }
            else { dataRow["lc_ispending"] = 0; }

            MsgTemplateDataSet.Tables["q_belmemex_asset_msg_tmp"].Rows.Add(dataRow);
        }

        public void InsertMsgBlobRow(ref DataSet MsgTemplateDataSet, AppMode app_mode, MessageBlob msb)
        {
            long random;
            DataRow dataRow = MsgTemplateDataSet.Tables["q_belmemex_msg_blob_tmp"].NewRow();
            
            // create a random number
            Random rN;
            // Seeding from a new Guid's hash keeps instances made in quick succession from sharing
            // a seed; Next returns 0 up to int.MaxValue - 1, which becomes msg_blob_data_id.
            rN = new Random(Guid.NewGuid().GetHashCode());
            random = rN.Next();

            dataRow = MsgTemplateDataSet.Tables["q_belmemex_msg_blob_tmp"].NewRow();

            dataRow["msg_blob_data_id"] = random;
            dataRow["name"] = msb.FileName;
            dataRow["extension"] = msb.FileExtenstion;
            dataRow["gmt_created"] = msb.DateCreated;
            dataRow["image_data"] = msb.BlobData;
            dataRow["rstat_type_code"] = 1;

            if (app_mode == AppMode.ReplicationMode)
            {
                dataRow["lc_ispending"] = 1;
            }
            else { dataRow["lc_ispending"] = 0; }

            MsgTemplateDataSet.Tables["q_belmemex_msg_blob_tmp"].Rows.Add(dataRow);
        }
    }

    /// <summary>
    /// A Message whose type is fixed to preNotes and class to asset; each new note starts dirty,
    /// and DSTag carries a DataSet with it.
    /// </summary>
    public class PreTestNote : Message
    {
        public bool isDirty { get; set; }

        /// <summary>
        /// Only the getter is overridden: the inherited setter still writes the base backing field,
        /// but reads always return preNotes.
        /// </summary>
        public override BelmemexMessageTypes MessageType
        {
            get { return BelmemexMessageTypes.preNotes; }
        }
        /// <summary>
        /// The setter discards its value, so MessageClass always reads asset.
        /// </summary>
        public BelmemexMessageClasses MessageClass
        {
            get { return BelmemexMessageClasses.asset; }
            set { }
        }

        public BelmemexTestTypes TestType;
        public BelmemexSectionType SectionType;
        public DataSet DSTag;

        public PreTestNote()
        {
            isDirty = true;
        }
    }
    /// <summary>
    /// Plain holder for asset, message and agent details; nothing here fills or checks them.
    /// </summary>
    public class Message
    {
        public Message() { }


        public string AssetUUID { get; set; }
        public string AssetOrgSite { get; set; }
        public string SegmentUUID { get; set; }
        public string SegmentSite { get; set; }
        public string AssetName { get; set; }
        public string AssetType { get; set; }


        public string MessageUUId { get; set; }
        public string Subject { get; set; }
        public string Contents { get; set; }
        public DateTime DateCreated { get; set; }

        public virtual BelmemexMessageTypes MessageType { get; set; }
        public string MessageTypeName { get; set; }

        public string AgentId { get; set; }

        public string AgentFirstName { get; set; }
        public string AgentLastName { get; set; }
    }
}
namespace ZenroLin.Mce.Test
{
    /// <summary>
    /// Adds no setting properties; the constructor fixes TestType to BAR_TO_BAR and defaults the
    /// section to Stator and every id to 0.
    /// </summary>
    public class BarToBarTestSetup : BaseMceTestSetup
    {
        public BarToBarTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator, int belmemexAsSectID = 0, int belmemexTechClassID = 0,
                                    int hasDrive = 0, int exciteType = 0)
            : base(ref testSetupDataset, BelmemexTestTypes.BAR_TO_BAR, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType)
        {

        }

        /// <summary>
        /// Overriding only the getter keeps the inherited setter, so assignments are accepted but
        /// LowLimitEnabled always reads false.
        /// </summary>
        public override bool LowLimitEnabled
        {
            get { return false; }
        }
    }
    /// <summary>
    /// Fixes the tech class to MCE for every MCE test type; unlike the setting properties,
    /// LowLimitEnabled lives in memory and is never written to the DataSet.
    /// </summary>
    public class BaseMceTestSetup : AbstractBaseTestSetup
    {
        public BaseMceTestSetup(ref DataSet testSetupDS, BelmemexTestTypes testType, BelmemexSectionType sectionType, int belmemexAsSectID, int belmemexTechClassID,
                                    int hasDrive, int exciteType)
            : base(ref testSetupDS, testType, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType)
        {
        }

        /// <summary>
        /// A setup of any MCE test type, with no section or tech class ids.
        /// </summary>
        public BaseMceTestSetup(ref DataSet testSetupDS, BelmemexTestTypes testType, BelmemexSectionType sectionType)
            : this(ref testSetupDS, testType, sectionType, 0, 0, 0, 0)
        {
        }

        public override BelmemexTechClass TechClass
        {
            get { return BelmemexTechClass.MCE; }
        }

        public override string TechClassName
        {
            get { return "MCE"; }
        }

        public virtual bool LowLimitEnabled { get; set; }
    }
    /// <summary>
    /// Each property maps to one setup item: the getter reads and parses the first matching row and
    /// the setter writes it, so nothing is cached and two reads differ if the DataSet changed in
    /// between.
    /// </summary>
    public class ACStandardTestSetup : BaseMceTestSetup
    {
        public ACStandardTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator,
                                    int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0)
            : base(ref testSetupDataset, BelmemexTestTypes.AC_STANDARD, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType)
        {
        }

        public Enums.MceTestFrequency TestFrequency
        {
            // The parsed integer is cast to the enum without a range check, so a stored number
            // with no named member comes back as that number.
            get { return (Enums.MceTestFrequency)GetListValue(BelmemexTestSetupListItem.TestFrequency); }
            set { SetListValue(BelmemexTestSetupListItem.TestFrequency, (int)value); }
        }

        public Enums.Voltage Voltage
        {
            get { return (Enums.Voltage)GetListValue(BelmemexTestSetupListItem.Voltage); }
            set { SetListValue(BelmemexTestSetupListItem.Voltage, (int)value); }
        }

        public float LowLimitShutOff
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff, value); }
        }

        public float MotorTemperature
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature, value); }
        }

        public Enums.ChargeTime ChargeTime
        {
            get { return (Enums.ChargeTime)GetListValue(BelmemexTestSetupListItem.ChargeTime); }
            set { SetListValue(BelmemexTestSetupListItem.ChargeTime, (int)value); }
        }
    }
    /// <summary>
    /// Same items as ACStandardTestSetup, but TestType is DC_STANDARD, so its rows are selected
    /// with a different test_type_id.
    /// </summary>
    public class DCStandardTestSetup : BaseMceTestSetup
    {
        public DCStandardTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator, int belmemexAsSectID = 0, int belmemexTechClassID = 0,
                                    int hasDrive = 0, int exciteType = 0)
            : base(ref testSetupDataset, BelmemexTestTypes.DC_STANDARD, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType)
        {
        }

        //Expose the Enums/ properties
        public Enums.MceTestFrequency TestFrequency
        {
            get { return (Enums.MceTestFrequency)GetListValue(BelmemexTestSetupListItem.TestFrequency); }
            set { SetListValue(BelmemexTestSetupListItem.TestFrequency, (int)value); }
        }

        public Enums.Voltage Voltage
        {
            get { return (Enums.Voltage)GetListValue(BelmemexTestSetupListItem.Voltage); }
            set { SetListValue(BelmemexTestSetupListItem.Voltage, (int)value); }
        }

        public float LowLimitShutOff
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff, value); }
        }

        public float MotorTemperature
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature, value); }
        }

        public Enums.ChargeTime ChargeTime
        {
            get { return (Enums.ChargeTime)GetListValue(BelmemexTestSetupListItem.ChargeTime); }
            set { SetListValue(BelmemexTestSetupListItem.ChargeTime, (int)value); }
        }
    }
    /// <summary>
    /// Exposes the same DataSet-backed items as the standard setups, plus AutoButtonTriggered.
    /// </summary>
    public class MceAutoTestSetup : BaseMceTestSetup
    {
        /// <summary>
        /// Held only in this object: it is never written to the DataSet and starts false for each
        /// new setup.
        /// </summary>
        private bool _fromAutoButton = false;

        public MceAutoTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator, int belmemexAsSectID = 0, int belmemexTechClassID = 0,
                                int hasDrive = 0, int exciteType = 0)
            : base(ref testSetupDataset, BelmemexTestTypes.AUTO, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType)
        {
        }

        public Enums.MceTestFrequency TestFrequency
        {
            get { return (Enums.MceTestFrequency)GetListValue(BelmemexTestSetupListItem.TestFrequency); }
            set { SetListValue(BelmemexTestSetupListItem.TestFrequency, (int)value); }
        }

        public Enums.Voltage Voltage
        {
            get { return (Enums.Voltage)GetListValue(BelmemexTestSetupListItem.Voltage); }
            set { SetListValue(BelmemexTestSetupListItem.Voltage, (int)value); }
        }

        public float LowLimitShutOff
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff, value); }
        }

        public float MotorTemperature
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature, value); }
        }

        public Enums.ChargeTime ChargeTime
        {
            get { return (Enums.ChargeTime)GetListValue(BelmemexTestSetupListItem.ChargeTime); }
            set { SetListValue(BelmemexTestSetupListItem.ChargeTime, (int)value); }
        }

        public bool AutoButtonTriggered
        {
            get { return _fromAutoButton; }
            set { _fromAutoButton = value; }
        }

    }
    /// <summary>
    /// Same items under the BANK_RESISTOR test type; a missing row for any item throws
    /// IndexOutOfRangeException when that property is read or set.
    /// </summary>
    public class ResistorBankTestSetup : BaseMceTestSetup
    {
        public ResistorBankTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator, int belmemexAsSectID = 0, int belmemexTechClassID = 0,
                                    int hasDrive = 0, int exciteType = 0)
            : base(ref testSetupDataset, BelmemexTestTypes.BANK_RESISTOR, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType)
        {

        }

        public Enums.MceTestFrequency TestFrequency
        {
            get { return (Enums.MceTestFrequency)GetListValue(BelmemexTestSetupListItem.TestFrequency); }
            set { SetListValue(BelmemexTestSetupListItem.TestFrequency, (int)value); }
        }

        public Enums.Voltage Voltage
        {
            get { return (Enums.Voltage)GetListValue(BelmemexTestSetupListItem.Voltage); }
            set { SetListValue(BelmemexTestSetupListItem.Voltage, (int)value); }
        }

        public float LowLimitShutOff
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff, value); }
        }

        public float MotorTemperature
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature, value); }
        }

        public Enums.ChargeTime ChargeTime
        {
            get { return (Enums.ChargeTime)GetListValue(BelmemexTestSetupListItem.ChargeTime); }
            set { SetListValue(BelmemexTestSetupListItem.ChargeTime, (int)value); }
        }

    }


}
