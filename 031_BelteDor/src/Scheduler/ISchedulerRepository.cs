using System.Collections.Generic;
using System.Data;
using ZenroLin.Scheduler;

namespace BelteDor.Scheduler
{
    /// <summary>
    /// Schedule data access; the audit and summary methods have the same signatures as those in the
    /// messaging repository.
    /// </summary>
    public interface ISchedulerRepository
    {
        #region Methods

        /// <summary>
        /// Gets the assetscheduleaudit list.
        /// </summary>
        /// <param name="schedule_id">The schedule_id.</param>
        /// <param name="asset_org_site">The asset_org_site.</param>
        /// <param name="asset_UUID">The asset_UUID.</param>
        /// <returns></returns>
        List<AssetScheduleAduit> GetAssetscheduleAuditList(string schedule_id, string asset_org_site, string asset_UUID);

        /// <summary>
        /// Gets the assetscheduleSummarylist.
        /// </summary>
        /// <param name="asset_org_site">The asset_org_site.</param>
        /// <param name="asset_UUID">The asset_UUID.</param>
        /// <param name="getStructureOnly">if set to <c>true</c> [get structure only].</param>
        /// <returns></returns>
        List<AssetSchedule> GetAsScheduleSummaryList(string asset_org_site, string asset_UUID, bool getStructureOnly);

        /// <summary>
        /// Gets the schedule name sand ids
        /// </summary>
        /// <param name="asset_org_site">The asset_org_site.</param>
        /// <param name="asset_UUID">The asset_UUID.</param>
        /// <returns></returns>
        DataSet getAsSheduleNameList(string asset_org_site, string asset_UUID);

        /// <summary>
        /// Gets the asset schedule set.
        /// </summary>
        /// <param name="scheduleId">The schedule identifier.</param>
        /// <returns></returns>
        DataSet getAssetScheduleList(string scheduleId);

        #endregion


    }
}
