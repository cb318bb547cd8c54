using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using ZenroLin;
using ZenroLin.Scheduler;

namespace BelteDor.Scheduler
{
    /// <summary>
    /// Performs business logic related to asset schedules.
    /// </summary>
    public class SchedulerBL
    {
        /// <summary> 
        /// Gets or sets the schedule repository. 
        /// </summary> 
        ///<value>The schedule repository.</value> 
        public ISchedulerRepository ScheduleReporsitory
        {
            get;
            set;
        }

        /// <summary> 
        /// Initializes a new instance of the <see cref="SchedulerBL"/> class. 
        /// </summary> 
        /// <param name="schedulerRepository">The schedule repository.</param> 
        public SchedulerBL(ISchedulerRepository schedulerRepository)
        {
            // The repository is kept as given and is used by every method here.
            this.ScheduleReporsitory = schedulerRepository;
        }

        #region WorkItems
        #region GetAllWorkItems
        /// <summary> 
        /// Gets the schedule summary list of an asset.
        /// </summary> 
        public List<AssetSchedule> GetAsScheduleSummaryList(string asset_org_site, string asset_UUID,bool getStructureOnly)
        {
            try
            {
                // Summaries come from the repository, and then their display names are replaced
                // with names from a separate name query.
                List<AssetSchedule> schedulesRes = new List<AssetSchedule>();
                //Name format is not correct in schedule cell upon loading 
                DataSet schedules = ScheduleReporsitory.getAsSheduleNameList(asset_org_site, asset_UUID);
                schedulesRes = ScheduleReporsitory.GetAsScheduleSummaryList(asset_org_site, asset_UUID, getStructureOnly);
                foreach (DataRow dr in schedules.Tables["q_belmemex_as_schedule_name_list"].Rows)
                {
                    // Rows are matched on the string form of the schedule id. A name row with no
                    // matching summary is skipped.
                    AssetSchedule match = schedulesRes.Where(c => c.assetScheduleId.ToString() == dr["as_schedule_id"].ToString()).FirstOrDefault();
                    if (match != null)
                        match.scheduleName = dr["user_tag_ident"].ToString();
                }
                return schedulesRes;
            }
            catch
            {
                throw;
            }

        }
        /// <summary> 
        /// Gets the schedule audit list.
        /// </summary> 
               
        public List<AssetScheduleAduit> GetAssetscheduleAuditList(string schedule_id, string asset_org_site, string asset_UUID)
        {
            try
            {
                // This passes through to the repository. Repository exceptions reach the caller
                // unchanged.
                return ScheduleReporsitory.GetAssetscheduleAuditList(schedule_id, asset_org_site, asset_UUID);
            }
            catch
            {
                throw;
            }

        }

        #region reportLink Schedule Methods
        public  DataSet getAssetScheduleList(string scheduleId)
        {
           
            // The DataSet is returned exactly as the repository builds it, for report links.
            return ScheduleReporsitory.getAssetScheduleList(scheduleId);
        }
        #endregion reportLink Schedule Methods
        #endregion GetAllWorkItems
        #endregion WorkItems
    }
}
