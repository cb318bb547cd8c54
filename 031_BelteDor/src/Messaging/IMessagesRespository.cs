using System.Collections.Generic;
using System.Data;
using ZenroLin.Messaging;

namespace BelteDor.Messaging
{
    /// <summary>
    /// Message data access. GetAssetMessagesList takes org site before asset UUID, and all three
    /// filters default to empty strings.
    /// </summary>
    public interface IMessagesRespository
    {
        #region Methods

        /// <summary>
        /// Gets the asset messages list.
        /// </summary>
        /// <param name="assetOrgSite">The asset org site.</param>
        /// <param name="assetUUID">The asset UUID.</param>
        /// <param name="messageTypeId">The message type identifier.</param>
        /// <returns></returns>
        List<Message> GetAssetMessagesList(string assetOrgSite = "", string assetUUID = "", string messageTypeId = "");

        /// <summary>
        /// Gets the message.
        /// </summary>
        /// <param name="MessageUUId">The message uu id.</param>
        /// <returns></returns>
        Message GetMessage(string MessageUUId);

        /// <summary>
        /// Gets the pre test note.
        /// </summary>
        /// <param name="MessageUUId">The message uu id.</param>
        /// <returns></returns>
        PreTestNote GetPreTestNote(string MessageUUId);

        /// <summary>
        /// Gets the BELMEMEX message notes.
        /// </summary>
        /// <param name="MessageUUId">The message uu id.</param>
        /// <returns></returns>
        DataSet GetMessageNotes(string MessageUUId);

        /// <summary>
        /// Gets the MSG template.
        /// </summary>
        /// <param name="msgClassID">The MSG class identifier.</param>
        /// <param name="msgTypeID">The MSG type identifier.</param>
        /// <param name="messageDefDS">The message definition ds.</param>
        /// <returns></returns>
        DataSet GetMsgTemplate(string msgClassID, string msgTypeID, DataSet messageDefDS);

        /// <summary>
        /// Creates the asset MSG.
        /// </summary>
        /// <param name="messageDS">The message ds.</param>
        /// <param name="siteCode">The site code.</param>
        /// <returns></returns>
        bool CreateAssetMsg(DataSet messageDS, string siteCode);

        /// <summary>
        /// Gets the assetschedule audit list.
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
        /// Gets the audit display message.
        /// </summary>
        /// <param name="MessageUUId">The message uu id.</param>
        /// <returns></returns>
        Message GetAuditDisplayMessage(string MessageUUId);

        /// <summary>
        /// Gets  messages blob data
        /// </summary>
        /// <param name="messageBlobId">The message blob identifier.</param>
        /// <returns></returns>
        /// 
         MessageBlob GetMessageBlobData(string messageBlobId);

         /// <summary>
         /// Saves an edited message set; false means the save did not succeed.
         /// </summary>
         bool EditMessage(DataSet editMessageDS, string siteCode);

        #endregion

    }
}
