/*
 * Message and schedule repository that turns IPdL DataSets into message, pre-test note, schedule,
 * audit and blob objects. Single-message reads fetch one DataSet with getMsg and pick rows out of
 * its q_belmemex_msg, q_belmemex_asset_msg_list and q_belmemex_msg_chr_data tables by a msg_UUID
 * filter. List reads map every row of a named table to one object each. Error handling varies by
 * method: some log and return null, some log and rethrow, others rethrow unchanged or have no
 * handler at all, so callers must be ready for both null results and exceptions.
 */
using BelteDor.Scheduler;
using BelteDor.Messaging;
using LantaNor;
using ZenroLin;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using belmemex.util;
using ZenroLin.Messaging;



namespace LantaNor.Messaging
{
    public class MessagesDAL : IMessagesRespository
    {

        /// <summary>
        /// Set from ReferenceHolder.Pdl in the constructor; null if the holder was not initialised
        /// first.
        /// </summary>
        public IPdL PdO { get; set; }
        public MessagesDAL()
        {
            PdO = ReferenceHolder.Pdl;
        }
        /// <summary>
        /// The rstat filter is fixed to "1", and the message type and asset are the only other
        /// filters passed; Contents is left empty in every list item.
        /// </summary>
        List<ZenroLin.Messaging.Message> IMessagesRespository.GetAssetMessagesList(string assetOrgSite, string assetUUID,string messageTypeId)
        {
            // This call sits outside the try, so a failure here propagates, while mapping errors
            // below are logged and turn into a null result.
            DataSet ds = PdO.getAssetMsgList((string)assetOrgSite, (string)"", (string)assetUUID, (string)messageTypeId, (string)"", (string)"", (string)"", (string)"", (string)"1");
            try
            {
                var assetMessageList = (from row in ds.Tables["q_belmemex_asset_msg_list"].AsEnumerable()
                                        select new ZenroLin.Messaging.Message()
                                        {
                                            // gmt_created keeps only its first 19 characters
                                            // before conversion; a shorter value throws inside the
                                            // try and the whole list becomes null.
                                            MessageUUId = row["msg_UUID"].ToString(),
                                            Subject = (string)row["title"],
                                            Contents = "",
                                            DateCreated = Convert.ToDateTime(row["gmt_created"].ToString().Substring(0, 19)),
                                            AgentFirstName = (string)row["agent_first_name"],
                                            AgentLastName = (string)row["agent_last_name"],
                                            MessageType = (BelmemexMessageTypes)row["msg_type_id"],
                                            MessageTypeName = (string)row["msg_type_name"],
                                            AssetName = (String)row["user_tag_ident"],
                                            AssetType = (String)row["belmemex_as_type_name"],
                                        }).ToList<ZenroLin.Messaging.Message>();

                return assetMessageList;
            }
            catch (Exception ex)
            {
                Debug.DisplayError(ex, "");
                return null;
            }


        }
        /// <summary>
        /// Any exception from getMsg is swallowed and null is returned, so callers cannot tell a
        /// failure from an empty result.
        /// </summary>
        DataSet IMessagesRespository.GetMessageNotes(string messageId)
        {
            try
            {
                return PdO.getMsg(messageId);
            }
            catch (Exception)
            {
                return null;
            }
        }
        /// <summary>
        /// Needs a q_belmemex_msg row and a q_belmemex_asset_msg_list row with the same msg_UUID;
        /// if either is missing, indexing [0] throws and the error is logged and rethrown.
        /// </summary>
        Message IMessagesRespository.GetMessage(string messageUUId)
        {
            //the return value of the messageDS must have column title for q_belmemex_msg
             try
            {
                DataSet dsMsg = PdO.getMsg(messageUUId.ToString());
                // The id goes into a DataTable.Select expression inside single quotes, so an id
                // containing a quote changes the filter.
                string fltr = string.Format("msg_UUID='{0}'", messageUUId);
                DataRow reqRow = dsMsg.Tables["q_belmemex_msg"].Select(fltr)[0];
                ZenroLin.Messaging.Message msgForReturn = new ZenroLin.Messaging.Message();

                msgForReturn.MessageUUId = reqRow["msg_UUID"].ToString();
                msgForReturn.Subject = (string)reqRow["title"];
                msgForReturn.Contents = (string)reqRow["data_value"];
                msgForReturn.AgentFirstName = (string)reqRow["agent_first_name"];
                msgForReturn.AgentLastName = (string)reqRow["agent_last_name"];
                msgForReturn.AgentId = (string)reqRow["agent_uuid"];
                // Unlike the list method, the full gmt_created text is parsed here without
                // trimming.
                msgForReturn.DateCreated = DateTime.Parse(reqRow["gmt_created"].ToString());
                msgForReturn.MessageType = (BelmemexMessageTypes)reqRow["msg_type_id"];

                // Asset and segment fields come from the asset message table, matched with the
                // same filter.
                DataRow asMsgReqRow = dsMsg.Tables["q_belmemex_asset_msg_list"].Select(fltr)[0];
                msgForReturn.AssetUUID = asMsgReqRow["asset_UUID"].ToString();
                msgForReturn.AssetOrgSite = (string)asMsgReqRow["asset_org_site"];

                // These direct string casts throw InvalidCastException when the column holds
                // DBNull.
                msgForReturn.SegmentUUID = (string)asMsgReqRow["segment_uuid"];
                msgForReturn.SegmentSite = (string)asMsgReqRow["segment_site"];
                return msgForReturn;
            }
            catch(Exception e)
            {
                Debug.DisplayError(e, "");
                throw;
            }
        }

        /// <summary>
        /// Same message fields as GetMessage, read from q_belmemex_msg only, so asset and segment
        /// properties stay unset and no asset message row is needed.
        /// </summary>
        Message IMessagesRespository.GetAuditDisplayMessage(string messageUUId)
        {
            try
            {
                DataSet dsMsg = PdO.getMsg(messageUUId.ToString());
                string fltr = string.Format("msg_UUID='{0}'", messageUUId);
                DataRow reqRow = dsMsg.Tables["q_belmemex_msg"].Select(fltr)[0];
                ZenroLin.Messaging.Message msgForReturn = new ZenroLin.Messaging.Message();

                msgForReturn.MessageUUId = reqRow["msg_UUID"].ToString();
                msgForReturn.Subject = (string)reqRow["title"];
                msgForReturn.Contents = (string)reqRow["data_value"];
                msgForReturn.AgentFirstName = (string)reqRow["agent_first_name"];
                msgForReturn.AgentLastName = (string)reqRow["agent_last_name"];
                msgForReturn.AgentId = (string)reqRow["agent_uuid"];
                msgForReturn.DateCreated = DateTime.Parse(reqRow["gmt_created"].ToString());
                msgForReturn.MessageType = (BelmemexMessageTypes)reqRow["msg_type_id"];

                return msgForReturn;
            }
            catch (Exception e)
            {
                Debug.DisplayError(e, "");
                throw;
            }
        }


        /// <summary>
        /// Has no handler, so a missing row, a bad cast or the type check below throws straight to
        /// the caller.
        /// </summary>
        public PreTestNote GetPreTestNote(string messageUUId)
        {
            DataSet dsMsg = PdO.getMsg(messageUUId.ToString());
            string fltr = string.Format("msg_UUID='{0}'", messageUUId);
            DataRow reqRow = dsMsg.Tables["q_belmemex_msg"].Select(fltr)[0];
            bool isDirty = false;
            // DSTag keeps the fetched DataSet on the note, and isDirty starts false.
            ZenroLin.Messaging.PreTestNote noteForReturn = new ZenroLin.Messaging.PreTestNote() { DSTag = dsMsg, MessageUUId = reqRow["msg_UUID"].ToString(), Subject = (string)reqRow["title"], Contents = (string)reqRow["data_value"] 
            , AgentFirstName = (string)reqRow["agent_first_name"], AgentLastName = (string)reqRow["agent_last_name"], AgentId = (string)reqRow["agent_uuid"], DateCreated = DateTime.Parse(reqRow["gmt_created"].ToString().Substring(0, 19)), isDirty = isDirty};


            // Compares the row's msg_type_id with the MessageType the new PreTestNote already
            // carries; a mismatch throws before the asset and character-data tables are read.
            if (((BelmemexMessageTypes)reqRow["msg_type_id"]) != noteForReturn.MessageType)
            {
                throw new InvalidOperationException("Attempting to create a pretest note when the message is not a pretest note");
            }

            DataRow assetMsgReqRow = dsMsg.Tables["q_belmemex_asset_msg_list"].Select(fltr)[0];
            noteForReturn.AssetUUID = assetMsgReqRow["asset_UUID"].ToString(); 
            noteForReturn.AssetOrgSite = (string)assetMsgReqRow["asset_org_site"];

            noteForReturn.SegmentUUID = (string)assetMsgReqRow["segment_uuid"];
            noteForReturn.SegmentSite = (string)assetMsgReqRow["segment_site"];


            // The test type comes from the character-data row for this message, whose data_value
            // must hold an integer id, for example "16" becomes BelmemexTestTypes value 16.
            DataRow msgCharDataReq = dsMsg.Tables["q_belmemex_msg_chr_data"].Select(fltr)[0];

            noteForReturn.TestType = (BelmemexTestTypes)int.Parse(msgCharDataReq["data_value"].ToString());

            return noteForReturn;
        }

        /// <summary>
        /// messageDefDS is handed on to the wrapper, which passes it by ref to the PDL call.
        /// </summary>
        public DataSet GetMsgTemplate(string msgClassID, string msgTypeID, DataSet messageDefDS)
        {
            try
            {
                DataSet referenceDS = PdO.getMsgTemplate(msgClassID, msgTypeID, messageDefDS);
                return referenceDS;
            }
            catch(Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Returns the success flag from the PDL create call; exceptions are rethrown unchanged.
        /// </summary>
        public bool CreateAssetMsg(DataSet messageDS, string siteCode)
        {
            try
            {
                bool transactionSucces = PdO.CreateAssetMsg(messageDS, siteCode);
                return transactionSucces;
            }
            catch(Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Each row of q_belmemex_as_schedule_summary_list becomes one AssetSchedule, with the
        /// default message left empty.
        /// </summary>
        public List<AssetSchedule> GetAsScheduleSummaryList(string asset_org_site, string asset_UUID, bool getStructureOnly)
        {
            try
            {
                List<AssetSchedule> asScheduleList = new List<AssetSchedule>();
                DataSet dataSet = PdO.getAsScheduleSummaryList(asset_org_site, asset_UUID, getStructureOnly);
                foreach (DataRow row in dataSet.Tables["q_belmemex_as_schedule_summary_list"].Rows)
                {
                    AssetSchedule asSchedule = new AssetSchedule();
                    // Unboxing to int requires the column to hold an Int32; any other stored type
                    // or DBNull throws InvalidCastException.
                    asSchedule.assetScheduleId = (int)row["as_schedule_id"];
                    asSchedule.scheduleCreatedDate = row["gmt_created"].ToString();
                    asSchedule.scheduleDate = row["scheduled_date"].ToString();
                    asSchedule.byAgentSite = row["by_agent_site"].ToString();
                    asSchedule.byAgentUUID = row["by_agent_uuid"].ToString();
                    asSchedule.byAgentFirstName = row["by_agent_first_name"].ToString();
                    asSchedule.byAgentLastName = row["by_agent_last_name"].ToString();
                    asSchedule.lcDefualtMessage = "";
                    asSchedule.assignedAgentSite = row["assigned_agent_site"].ToString();
                    asSchedule.assignedAgentUUID = row["assigned_agent_uuid"].ToString();
                    asSchedule.assignedAgentFirstName = row["assigned_agent_first_name"].ToString();
                    asSchedule.assignedAgentLastName = row["assigned_agent_last_name"].ToString();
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
        /// Every audit column is copied as its string form, so DBNull values become empty strings
        /// rather than errors.
        /// </summary>
        public List<AssetScheduleAduit> GetAssetscheduleAuditList(string schedule_id, string asset_org_site, string asset_UUID)
        {
            try
            {
                List<AssetScheduleAduit> assetScheduleAudit = new List<AssetScheduleAduit>();
                DataSet dataSet = PdO.getAssetscheduleAuditList(schedule_id, asset_org_site, asset_UUID);
                foreach (DataRow row in dataSet.Tables["q_belmemex_as_sched_audit"].Rows)
                {
                    AssetScheduleAduit scheduleAudit = new AssetScheduleAduit();
                    scheduleAudit.assetScheduleId = row["as_sched_id"].ToString();
                    scheduleAudit.asScheduleAuditDbSite = row["as_sched_audit_db_site"].ToString();
                    scheduleAudit.asScheduleAuditDbId = row["as_sched_audit_db_id"].ToString();
                    scheduleAudit.asScheduleAuditTypeCode = row["as_sched_audit_type_code"].ToString();
                    scheduleAudit.byAgentUUID = row["by_agent_uuid"].ToString();
                    scheduleAudit.byAgentSite = row["by_agent_site"].ToString();
                    scheduleAudit.gmtAudit = row["gmt_audit"].ToString();
                    scheduleAudit.messageUUId = row["msg_UUID"].ToString();
                    scheduleAudit.gmtLastUpdated = row["gmt_last_updated"].ToString();
                    scheduleAudit.orderingSequence = row["ordering_seq"].ToString();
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
        /// Reads only the first row of q_belmemex_msg_blob_data; an empty table throws
        /// IndexOutOfRangeException, and there is no handler here.
        /// </summary>
        public MessageBlob GetMessageBlobData(string messageBlobId)
        {
            MessageBlob msgBlob = new MessageBlob();
            DataSet dataSet = PdO.getMsgBlobData(messageBlobId);
            DataTable table = dataSet.Tables["q_belmemex_msg_blob_data"];
            msgBlob.messageId = table.Rows[0]["msg_UUID"].ToString();
            msgBlob.messageBlobId = table.Rows[0]["msg_blob_data_id"].ToString();
            msgBlob.FileName = table.Rows[0]["name"].ToString();
            msgBlob.FileExtenstion = table.Rows[0]["extension"].ToString();
            // The cast needs image_data to hold a byte array; DBNull throws InvalidCastException.
            msgBlob.BlobData = (byte[])table.Rows[0]["image_data"];
            msgBlob.gmtCreated = table.Rows[0]["gmt_created"].ToString();
            msgBlob.gmtLastUpdated = table.Rows[0]["gmt_last_updated"].ToString();
            msgBlob.lastUpdateDbSite = table.Rows[0]["last_upd_db_site"].ToString();
            msgBlob.lastUpdateDbId = table.Rows[0]["last_upd_db_id"].ToString();
            msgBlob.rstatTypecode = table.Rows[0]["rstat_type_code"].ToString();
            // Convert.ToInt32 turns the pending flag into 0 or another integer; DBNull becomes 0.
            msgBlob.lcIsPending= Convert.ToInt32(table.Rows[0]["lc_IsPending"]);
            return msgBlob;
        }

        public bool EditMessage(DataSet editMessageDS, string siteCode)
        {
            return PdO.EditMessage(editMessageDS, siteCode);
        }
    }
}
