/*
 * Scheduler repository that maps IPdL schedule summary and audit DataSets to ZenroLin.Scheduler
 * objects and passes the name and schedule list DataSets through unchanged. The IPdL is taken from
 * ReferenceHolder at construction, so InitializePdo must have run first. Mapping methods rethrow
 * failures unchanged; the name list call logs the error before rethrowing.
 */
using System;
using System.Collections.Generic;

using BelteDor.Scheduler;
using ZenroLin;
using belmemex.util;
using LantaNor;
using System.Data;


namespace LantaNor.Scheduler
{
    public class SchedulerDAL:ISchedulerRepository
    {
        #region constructor
        /// <summary>
        /// Copied once from ReferenceHolder.Pdl; null if the holder was not initialised before
        /// construction.
        /// </summary>
        public IPdL Pdo { get; set; }
        public SchedulerDAL()
        {
            Pdo = ReferenceHolder.Pdl;
        }
        #endregion


        /// <summary>
        /// Maps every row of q_belmemex_as_schedule_summary_list to an AssetSchedule; an empty table
        /// gives an empty list, and a missing table throws.
        /// </summary>
        public List<ZenroLin.Scheduler.AssetSchedule> GetAsScheduleSummaryList(string asset_org_site, string asset_UUID, bool getStructureOnly)
        {
            try
            {
                List<ZenroLin.Scheduler.AssetSchedule> asScheduleList = new List<ZenroLin.Scheduler.AssetSchedule>();
                DataSet dataSet = Pdo.getAsScheduleSummaryList(asset_org_site, asset_UUID, getStructureOnly);
                // Indexing Tables by name returns null when the table is absent, and reading Rows
                // then throws NullReferenceException.
                foreach(DataRow row in dataSet.Tables["q_belmemex_as_schedule_summary_list"].Rows)
                {
                    ZenroLin.Scheduler.AssetSchedule asSchedule = new ZenroLin.Scheduler.AssetSchedule();
                    // The int unbox needs an Int32 in the column; DBNull or any other type throws
                    // InvalidCastException.
                    asSchedule.assetScheduleId = (int)row["as_schedule_id"];
                    asSchedule.scheduleCreatedDate = row["gmt_created"].ToString();
                    asSchedule.scheduleDate = row["scheduled_date"].ToString();
                    asSchedule.byAgentSite = row["by_agent_site"].ToString();
                    asSchedule.byAgentUUID = row["by_agent_uuid"].ToString();
                    asSchedule.byAgentFirstName = row["by_agent_first_name"].ToString();
                    asSchedule.byAgentLastName = row["by_agent_last_name"].ToString();
                    // The default message is always empty; it is not read from the row.
                    asSchedule.lcDefualtMessage = "";
                    asSchedule.assignedAgentSite = row["assigned_agent_site"].ToString();
                    asSchedule.assignedAgentUUID = row["assigned_agent_uuid"].ToString();
                    asSchedule.assignedAgentFirstName = row["assigned_agent_first_name"].ToString();
                    asSchedule.assignedAgentLastName = row["assigned_agent_last_name"].ToString();
                    // msg_UUID links a schedule to a message; a DBNull value becomes an empty
                    // string through ToString.
                    asSchedule.messageUUId = row["msg_UUID"].ToString();
                    asScheduleList.Add(asSchedule);
                }
                return asScheduleList;
            }
            catch
            {
                throw;
            }
        }
       
        /// <summary>
        /// Builds one audit entry per row of q_belmemex_as_sched_audit; column values are kept as
        /// strings.
        /// </summary>
        public List<ZenroLin.Scheduler.AssetScheduleAduit> GetAssetscheduleAuditList(string schedule_id,string asset_org_site, string asset_UUID)
        {
            try
            {
                List<ZenroLin.Scheduler.AssetScheduleAduit> assetScheduleAudit = new List<ZenroLin.Scheduler.AssetScheduleAduit>();
                // schedule_id, site and UUID are the only filters; the wrapper leaves every other
                // audit filter empty.
                DataSet dataSet = Pdo.getAssetscheduleAuditList(schedule_id,asset_org_site, asset_UUID);
                foreach (DataRow row in dataSet.Tables["q_belmemex_as_sched_audit"].Rows)
                {
                    ZenroLin.Scheduler.AssetScheduleAduit scheduleAudit = new ZenroLin.Scheduler.AssetScheduleAduit();
                    scheduleAudit.assetScheduleId = row["as_sched_id"].ToString();
                    scheduleAudit.asScheduleAuditDbSite = row["as_sched_audit_db_site"].ToString();
                    // Reads the audit id column, separate from the DbSite field above.
                    scheduleAudit.asScheduleAuditDbId = row["as_sched_audit_db_id"].ToString();
                    scheduleAudit.asScheduleAuditTypeCode = row["as_sched_audit_type_code"].ToString();
                    // by_agent_uuid fills byAgentId on this type.
                    scheduleAudit.byAgentId = row["by_agent_uuid"].ToString();
                    scheduleAudit.byAgentSite = row["by_agent_site"].ToString();
                    scheduleAudit.gmtAudit = row["gmt_audit"].ToString();
                    scheduleAudit.messageUUId = row["msg_UUID"].ToString();
                    scheduleAudit.gmtLastUpdated = row["gmt_last_updated"].ToString();
                    scheduleAudit.orderingSequence = row["ordering_seq"].ToString();
                    // The audit status text comes from the row's name column.
                    scheduleAudit.auditStatusString = row["name"].ToString();
                    assetScheduleAudit.Add(scheduleAudit);
                }
                return assetScheduleAudit;
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// The error is shown through Debug.DisplayError and then rethrown, so the caller still
        /// receives it.
        /// </summary>
        public DataSet getAsSheduleNameList(string asset_org_site, string asset_UUID)
        {
            try
            {
                return Pdo.getAsSheduleNameList(asset_org_site, asset_UUID);
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
                throw;
            }
        }
        /// <summary>
        /// Returns the wrapper's DataSet with no handling; only scheduleId filters the query.
        /// </summary>
        public DataSet getAssetScheduleList(string scheduleId)
        {
            return Pdo.getAssetScheduleList(scheduleId);
        }
    }
}
