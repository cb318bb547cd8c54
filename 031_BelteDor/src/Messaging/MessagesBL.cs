#region Namespaces

using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using ZenroLin;
using ZenroLin.AgentInfo;
using ZenroLin.Messaging;
using ZenroLin.SiteInfo;

#endregion

namespace BelteDor.Messaging
{
    /// <summary>
    /// Thin layer over the messaging repository. Read methods differ in failure handling: some
    /// swallow exceptions and return null, others rethrow, so callers must check which one they
    /// call.
    /// </summary>
    public class MessagesBL
    {
        #region Properties

        public IMessagesRespository MessagingRespository { get; set; }
        public CurrentAgentInfo AgentInfo { get; set; }
        public CurrentSiteInfo SiteInfo { get; set; }

        #endregion

        #region Constrcutors

        /// <summary>
        /// Plain assignments cannot throw, so the catch never runs; a null repository is accepted
        /// here and only fails on first use.
        /// </summary>
        public MessagesBL(IMessagesRespository messagingRepository, CurrentAgentInfo agentInfo, CurrentSiteInfo siteInfo)
        {
            try
            {
                MessagingRespository = messagingRepository;
                AgentInfo = agentInfo;
                SiteInfo = siteInfo;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex);
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Gets the asset messages.
        /// </summary>
        /// <param name="assetUUID">The asset uuid.</param>
        /// <param name="assetOrgSite">The asset org site.</param>
        /// <param name="messageTypeId">The message type id.</param>
        /// <returns></returns>
        public IList<Message> GetAssetMessages(string assetUUID, string assetOrgSite, string messageTypeId)
        {
            try
            {
                // Argument order differs from this method's signature: the repository takes org
                // site first, then asset UUID.
                return MessagingRespository.GetAssetMessagesList(assetOrgSite, assetUUID, messageTypeId); 
            }
            catch (Exception)
            {
                // Any repository failure turns into null, so callers cannot tell a failed query
                // from a missing list.
                return null;
            }
        }

        /// <summary>
        /// Gets the message.
        /// </summary>
        /// <param name="messageUUId">The message uu id.</param>
        /// <returns></returns>
        public Message GetMessage(string messageUUId)
        {
            try
            {
                var message = MessagingRespository.GetMessage(messageUUId);
                return message;
            }
            catch (Exception)
            {
                return null;
            }   
        }

        /// <summary>
        /// Gets the pre test note.
        /// </summary>
        /// <param name="messageID">The message identifier.</param>
        /// <returns></returns>
        public PreTestNote GetPreTestNote(string messageID)
        {
            // Unlike its neighbours this has no catch, so repository exceptions reach the caller.
            var preTestNote = MessagingRespository.GetPreTestNote(messageID);
            return preTestNote;
        }


        /// <summary>
        /// Gets the pre test notes.
        /// </summary>
        /// <param name="selection">The selection.</param>
        /// <returns></returns>
        public List<PreTestNote> GetPreTestNotes(SelectionIdentifier selection)
        {
            // The message type filter is the integer value of BelmemexMessageTypes.preNotes passed as a
            // string.
            var messages = GetAssetMessages(selection.AssetUUID.ToString(), selection.AssetOrgSite, ((int)BelmemexMessageTypes.preNotes).ToString());
            
            // A null list here means the lookup threw, and is passed on as null rather than an
            // empty list.
            if (messages == null)
            {
                return null;
            }
            var preTests = new List<PreTestNote>();

            foreach (var message in messages)
            {
                // One repository call per message; a null note is still added, so the result can
                // hold null entries.
                var preTestNote = GetPreTestNote(message.MessageUUId);
                preTests.Add(preTestNote);
            }
            return preTests;
        }

        /// <summary>
        /// Gets the message notes.
        /// </summary>
        /// <param name="messageId">The message identifier.</param>
        /// <returns></returns>
        public DataSet GetMessageNotes(string messageId)
        {
            try
            {
                var notes = MessagingRespository.GetMessageNotes(messageId);
                return notes;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Gets the MSG template.
        /// </summary>
        /// <param name="msgClassId">The MSG class id.</param>
        /// <param name="msgTypeId">The MSG type id.</param>
        /// <param name="templateDs">The template ds.</param>
        /// <returns></returns>
        public DataSet GetMsgTemplate(string msgClassId, string msgTypeId, DataSet templateDs)
        {
            try
            {
                return MessagingRespository.GetMsgTemplate(msgClassId, msgTypeId, templateDs);
            }
            catch (Exception)
            {

                throw;
            }
        }

        /// <summary>
        /// Creates the asset MSG.
        /// </summary>
        /// <param name="messageDS">The message ds.</param>
        /// <param name="siteCode">The site code.</param>
        /// <returns></returns>
        public bool CreateAssetMsg(DataSet messageDS, string siteCode)
        {
            try
            {
                return MessagingRespository.CreateAssetMsg(messageDS, siteCode);
            }
            catch (Exception)
            {

                throw;
            }
        }

        public List<AssetSchedule> GetAsScheduleSummaryList(string asset_org_site, string asset_UUID, bool getStructureOnly)
            {
                try
                {
                    return MessagingRespository.GetAsScheduleSummaryList(asset_org_site, asset_UUID, getStructureOnly);

                }
                catch
                {

                    throw;
                }
            }


            public List<AssetScheduleAduit> GetAssetscheduleAuditList(string schedule_id, string asset_org_site, string asset_UUID)
            {

                try
                { return MessagingRespository.GetAssetscheduleAuditList(schedule_id, asset_org_site, asset_UUID); }
                catch
                {
                    throw;
                }
            }

        public Message GetAuditDisplayMessage(string messageId)
        {
            try
            {
                var message = MessagingRespository.GetAuditDisplayMessage(messageId);

                return message;
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Gets the message blob data.
        /// </summary>
        /// <param name="messageBlobId">The message blob identifier.</param>
        /// <returns></returns>
        public MessageBlob GetMessageBlobData(string messageBlobId)
        {
            try
            {
                var blob = MessagingRespository.GetMessageBlobData(messageBlobId);
                return blob;

            }
            catch (Exception ex)
            {
                // Failure is shown to the user and returned as null instead of thrown.
                Debug.DisplayError(ex, "Failed to create message blob data object");
                return null;
            }
        }

        /// <summary>
        /// Updates the message such as pretest notes. This operation is limitted to message notes,
        /// without changing the submit date and user who changed the pretest note.
        /// </summary>
        /// <param name="notes">The notes.</param>
        /// <param name="siteCode">The site code.</param>
        public void UpdatePreTestNotes(List<PreTestNote> notes, string siteCode)
        {
            try
            {
                //only update if pretestnotes have been modified.
                var modifiedNotes = notes.Where(x => x.isDirty).ToList();
                if (modifiedNotes.Count > 0)
                {
                    // The first dirty note's DataSet is copied as the base, so the notes' own
                    // DataSets are not changed by the merges below.
                    var copy = (modifiedNotes[0].DSTag as DataSet).Copy();

                    // The loop starts at 0, so the first note merges into its own copy; the rows
                    // match, so the data is not duplicated.
                    for (int i = 0; i < modifiedNotes.Count; i++)
                    {
                        // Every dirty note's DSTag must be a DataSet holding these three tables,
                        // or the cast or lookup fails and the catch rethrows.
                        copy.Merge((modifiedNotes[i].DSTag as DataSet).Tables["q_belmemex_msg"].Select());
                        copy.Merge((modifiedNotes[i].DSTag as DataSet).Tables["q_belmemex_asset_msg_list"].Select());
                        copy.Merge((modifiedNotes[i].DSTag as DataSet).Tables["q_belmemex_msg_chr_data"].Select());
                    }
                    // All modified notes go in a single EditMessage call; a false result is only
                    // logged as a warning, not thrown.
                    var success = MessagingRespository.EditMessage(copy, siteCode);
                    if (!success)
                    {
                        Debug.Warning("Failed to save the pretest notes!");
                    }

                }
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
                throw;
            }
        }

        #endregion
    }
}
