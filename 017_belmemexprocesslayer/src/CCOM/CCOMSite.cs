/*
 * Builds CCOM-style responses that list sites, or list a site's assets with their health
 * assessments, either by calling a web API or by reading DataSets from the object held in _pdl,
 * which is reached through dynamic dispatch. setPDoRef must run before any getter, because every
 * getter reads _pdl. The local paths pass their query arguments through checkForBadRequest, which
 * records 400 errors in the shared errorCodeAndMessage dictionary. They then map database rows to
 * DTOs, fill a CCOMAPIMessage with a zero-padded code, a success flag and a row count, and
 * serialize the result. Helper methods rewrite database timestamps into a trimmed ISO form ending
 * in Z.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace belmemex.processlayer.CCOM
{
public class CCOMSite
    {
        /// <summary>
        /// Used through dynamic dispatch, so it must expose connectToken.isWebServices,
        /// getSitesListByUUID and getCComAssetHealthBySite; it is also passed by ref to runAPICall.
        /// </summary>
        private object _pdl;
        private object ui;
        /// <summary>
        /// Upper bound on rows in a local response; exceeding it raises "Data Limit Exceeded",
        /// which is reported as message code 0003.
        /// </summary>
        private int maxRowCountAcceptable = 5000;
        /// <summary>
        /// checkForBadRequest writes key 400 here. getCCOMAssetsBySite_local clears the dictionary
        /// at the start of each call and returns it instead of JSON when it is not empty.
        /// </summary>
        private Dictionary<int, string> errorCodeAndMessage = new Dictionary<int, string>();

        /// <summary>   Sets user interface reference. </summary>
        /// <param name="ui">   [in,out] The user interface. </param>
        public void setUIRef(ref object ui)
        {
            this.ui = ui;
        }
/// <summary>   Sets PDO reference. </summary>
/// <param name="pdl">  [in,out] The pdl. </param>

        public void setPDoRef(ref object pdl)
        {
            // Must be set before any getter runs, since the getters cast _pdl to dynamic and read
            // connectToken from it.
            _pdl = pdl;
        }
/// <summary>
/// Gets the ccom assets by site.
/// </summary>
/// <param name="site_uuid">The site uuid.</param>
/// <param name="last_n_data">The l n data.</param>
/// <param name="max_gmt">The maximum GMT.</param>
/// <param name="min_utc">The minimum UTC.</param>
/// <param name="count_only">The count only.</param>
/// <returns>System.Object.</returns>
/// <exception cref="Exception"></exception>
public object getCCOMAssetsBySite(string site_uuid, string last_n_data = null, string max_gmt = null, string min_utc = null, string count_only = null)
        {
            object result;
            try
            {
                // Placeholder so result is definitely assigned; both branches replace it. The
                // runtime type returned depends on the branch: AssetsOnSegment from the API, a
                // JSON string from the local path, or the 400 dictionary.
                result = new ProcessLayerDef.AssetSpace.Segment.AssetsOnSegment();
                // Dynamic member lookup picks the branch; if _pdl lacks connectToken the binder
                // exception propagates to the caller.
                if (((dynamic)_pdl).connectToken.isWebServices)
                {
                    int location_of_api = 1; //generic/main/public/etc
                    // The site uuid is concatenated into the relative API path as given.
                    String full_api_call = "ccom/4./sites/" + site_uuid + "/healthassessments";
                    util.webAPIInterfaces util = new util.webAPIInterfaces();

                    // Location index 1 and the relative path are handed to runAPICall, which
                    // returns the response body as JSON text.
                    string result_json = util.runAPICall(ref _pdl, location_of_api, full_api_call);

                    result = JsonConvert.DeserializeObject<ProcessLayerDef.AssetSpace.Segment.AssetsOnSegment>(result_json);
                }
                else
                {
                    // Returns either the serialized JSON string or the errorCodeAndMessage
                    // dictionary when validation recorded a 400.
                    result = getCCOMAssetsBySite_local(site_uuid, last_n_data, max_gmt, min_utc, count_only);               
                }
            }
            catch (Exception)
            {
                // Exceptions from either branch reach the caller unchanged.
                throw;
            }

            return result;
        }

/// <summary>
/// Gets all sites.
/// </summary>
/// <param name="count_only">The count only.</param>
/// <param name="row_count">The row count.</param>
/// <returns>System.Object.</returns>
/// <exception cref="Exception"></exception>
public object getCCOMAllSites(string count_only = "false", string row_count = "")
        {
            object result;
            try
            {
                result = new ProcessLayerDef.AssetSpace.Segment.AssetsOnSegment();
                // Same branch choice as getCCOMAssetsBySite: remote API when the connect token
                // says web services, local DataSet otherwise.
                if (((dynamic)_pdl).connectToken.isWebServices)
                {
                    //ASSIMPTION: UI is connected to web services.

                    int location_of_api = 1; //generic/main/public/etc
                    String full_api_call = "ccom/4.1/sites";

                    util.webAPIInterfaces util = new util.webAPIInterfaces();

                    string result_json = util.runAPICall(ref _pdl, location_of_api, full_api_call);
                    result = JsonConvert.DeserializeObject<ProcessLayerDef.AssetSpace.Segment.AssetsOnSegment>(result_json);
                }
                else
                {
                    // The local path returns a JObject, not an AssetsOnSegment.
                    result = getCCOMAllSites_local(count_only, row_count);
                }
            }
            catch (Exception)
            {
                throw;
            }
            return result;
        }
/// <summary>
/// Gets all sites local.
/// </summary>
/// <param name="count_only_string">The count only string.</param>
/// <param name="row_count">The row count.</param>
/// <returns>System.Object.</returns>
/// <exception cref="Exception">Data Limit Exceeded</exception>
public object getCCOMAllSites_local(string count_only_string = "false", string row_count = "")
        {
            // Reads the site list from _pdl and, for each row with a non-null lc_virtual_sg,
            // either counts it or builds a SiteDTO. It wraps the result in a SiteRoot and returns
            // it as a JObject. Failures inside the try become an APIMessage with success "0"
            // instead of an exception.
            DataSet dataset_from_database = new DataSet();
            ProcessLayerDef.DTOs.DTOs_Site.SiteRoot root_obj = new ProcessLayerDef.DTOs.DTOs_Site.SiteRoot();
            ProcessLayerDef.DTOs.DTOs_Site.SiteBase site_base = new ProcessLayerDef.DTOs.DTOs_Site.SiteBase();
            ProcessLayerDef.DTOs.DTOs_Site.SiteOnlyCCOMData site_only_ccom_data = new ProcessLayerDef.DTOs.DTOs_Site.SiteOnlyCCOMData();
            ProcessLayerDef.DTOs.DTOs_Site.SiteDTO current_site = new ProcessLayerDef.DTOs.DTOs_Site.SiteDTO();
            ProcessLayerDef.DTOs.CCOMAPIMessage ccom_api_message = new ProcessLayerDef.DTOs.CCOMAPIMessage();
            // Despite its name this counts accepted sites; it becomes rowCount and is checked
            // against maxRowCountAcceptable.
            int current_asset_id = 0;
            String electrical_ss = "";
            Boolean use_letters_as_ss = true;
            Boolean incomplete_data = false;
            Boolean is_count_only_in_query = false;
            site_base.parameters.entities = null; //Don't simply to have site_base.parameters= basic parameters - will overwrite webservice info.

           
            // Only count_only is checked here, since the other arguments are null: "TRUE" becomes
            // "True" and "FALSE" becomes "false". Any other value is left as is and records a 400
            // that this method never reads.
            checkForBadRequest(null, null, null, null, ref count_only_string);  

            try
            {
               
                // Any value other than exactly "false", including "True" or an unrecognized word,
                // switches on count-only mode. A null value fails at Equals, and the catch reports
                // that as Undefined Problems.
                if (!count_only_string.Equals("false"))
                {
                    site_base.parameters.filters.Add("countOnly", count_only_string);
                    is_count_only_in_query = true;
                }
                else
                {
                    // When not counting, the filters object is dropped rather than left empty.
                    site_base.parameters.filters = null;
                }

                site_base.parameters.entities = null;
                // row_count is forwarded by reference exactly as the caller supplied it.
                dataset_from_database = ((dynamic)_pdl).getSitesListByUUID(electrical_ss, use_letters_as_ss, false, ref row_count);

                // Mapped in the catch to code 0002, with this text as the message.
                if (dataset_from_database == null)
                {
                    throw new Exception("Data Source Not Available");
                }

                // Needs a table named "site"; if it is missing, the exception lands in the
                // Undefined Problems branch.
                foreach (DataRow row in dataset_from_database.Tables["site"].Rows)
                {
                    // Rows with DBNull in lc_virtual_sg are neither counted nor listed.
                    if (row["lc_virtual_sg"].GetType().FullName != "System.DBNull")
                    {

                        // Count-only mode increments the counter without building DTOs.
                        if (is_count_only_in_query)
                        {
                            current_asset_id++;
                        }
                        else
                        {
                            try
                            {
                                current_site = new ProcessLayerDef.DTOs.DTOs_Site.SiteDTO();

                                current_site.UUID = row["UUID"].ToString();
                                current_site.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";

                                // A missing user_tag_ident column throws and gets the fallback
                                // text; a DBNull value becomes an empty string instead.
                                try
                                {
                                    current_site.shortName.text = row["user_tag_ident"].ToString();
                                }catch (Exception)
                                {
                                    current_site.shortName.text = "No supplied short name";
                                }
                                

                                site_base.CCOMData.sites.Add(current_site);
                                current_asset_id++;
                            }
                            catch (Exception)
                            {
                                incomplete_data = true;
                                continue;
                            }
                        }
                    }
                }

                // An empty list becomes null; in count-only mode nothing is ever added, so the
                // list is null there too.
                if (site_base.CCOMData.sites.Count == 0 )
                {
                    site_base.CCOMData.sites = null;
                }

                // The limit is checked after the loop: 5001 accepted sites produce no list, only
                // code 0003 with rowCount 5001 taken from the counter in the catch.
                if (current_asset_id > maxRowCountAcceptable)
                {
                    throw new Exception("Data Limit Exceeded");
                }

                /// If we're here...
                ccom_api_message.messageCode = 1.ToString();
                // Pads the code to four digits, so 1 becomes "0001".
                ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                ccom_api_message.success = "1";
                ccom_api_message.messageText = "Success";
                ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";

                // Sites that were built are still returned, but success drops to "0" with code
                // 1016, which is already four digits and stays unchanged.
                if (incomplete_data)
                {
                    ccom_api_message.messageCode = 1016.ToString();
                    ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                    ccom_api_message.success = "0";
                    ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
                    ccom_api_message.messageText = "Incomplete Data";
                }

                ccom_api_message.rowCount = current_asset_id.ToString(); ;
                site_base.APIMessage = ccom_api_message;

                root_obj.getSites = site_base;
            }
            catch (Exception e)
            {
                // The partial root is discarded, but site_base is reused with its sites nulled
                // below, so no partial list escapes.
                root_obj = new ProcessLayerDef.DTOs.DTOs_Site.SiteRoot();
                ccom_api_message = new ProcessLayerDef.DTOs.CCOMAPIMessage();
                ccom_api_message.success = "0";
                ccom_api_message.rowCount = current_asset_id.ToString();
                // The limit message must match exactly, while the data-source message only needs
                // to be contained in the exception text.
                if (e.Message.Equals("Data Limit Exceeded"))
                {
                    ccom_api_message.messageCode = 3.ToString();
                    ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                    ccom_api_message.infoSource.UUID = "cf3f3a8a-1e42-4f15-9288-9cf2241e163d";
                    ccom_api_message.messageText = e.Message;
                }
                else if (e.Message.Contains("Data Source Not Available"))
                {
                    ccom_api_message.messageCode = 2.ToString();
                    ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                    ccom_api_message.infoSource.UUID = "cf3f3a8a-1e42-4f15-9288-9cf2241e163d";
                    ccom_api_message.messageText = e.Message;
                }
                else
                {
                    // Every other exception, such as a missing column or a null argument, is
                    // reported generically with code 0002.
                    ccom_api_message.messageCode = 2.ToString();
                    ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                    ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
                    ccom_api_message.messageText = "Undefined Problems";
                }

                site_base.CCOMData.sites = null;
                root_obj.getSites = site_base;
                root_obj.getSites.APIMessage = ccom_api_message;
            }

            // Serializes the DTO tree into a JObject using Newtonsoft's default settings.
            JObject json_return = JObject.FromObject(root_obj);

            return json_return;
        }
/// <summary>
/// Gets the ccom assets by site local.
/// </summary>
/// <param name="site_uuid">The site uuid.</param>
/// <param name="last_n_data_string">The last n data string.</param>
/// <param name="max_gmt">The maximum GMT.</param>
/// <param name="min_gmt">The minimum GMT.</param>
/// <param name="count_only_string">The count only string.</param>
/// <returns>System.String.</returns>
/// <exception cref="Exception">Data Limit Exceeded</exception>
public object getCCOMAssetsBySite_local(string site_uuid, string last_n_data_string = "", string max_gmt = "", string min_gmt = "", string count_only_string = "")
        {
            // Validates the query, returning the 400 dictionary if any check failed. Otherwise it
            // loads asset health rows for the site, groups consecutive rows sharing asset_UUID
            // into one HealthAssetDTO holding its assessments, and attaches a status message. The
            // result is returned as a JSON string.
            int rowCount = 0;
            String rows;
            ProcessLayerDef.DTOs.AssetHealthAssessmentRootDTO asset_health_assessment_root_obj;
            ProcessLayerDef.DTOs.CCOMAPIMessage ccom_api_message = new ProcessLayerDef.DTOs.CCOMAPIMessage();

            DataSet temp_to_hold_data;
            ProcessLayerDef.DTOs.HealthAssetDTO current_asset = new ProcessLayerDef.DTOs.HealthAssetDTO();
            ProcessLayerDef.DTOs.HealthAssessmentDTO current_health_assessment = new ProcessLayerDef.DTOs.HealthAssessmentDTO();
            ProcessLayerDef.DTOs.HealthLevelType health_level_type = new ProcessLayerDef.DTOs.HealthLevelType();
            ProcessLayerDef.DTOs.Entity ccom_entity;
            DateTime parsed_time;
            String current_asset_id_holder = "";
            // Filled by reference by the data source with its row count; an empty value is
            // reported as "0".
            string incoming_count = "";
            // Millisecond precision; fixTrailingZeroesAndAddZ later trims the fraction and appends
            // Z.
            string full_time_formatter = "yyyy-MM-ddTHH:mm:ss.fff";
            bool incomplete_data = false;
            bool is_there_max_time_or_min_time = false;
            bool not_enough_info_to_get_assets = false;

            int nlast_number_of_data_int = 0;

            // Cleared on every call so a 400 recorded by an earlier request on this instance
            // doesn't block this one.
            errorCodeAndMessage = new Dictionary<int, string>();
            // An empty last_n_data_string fails int.Parse in the check and counts as a bad
            // request; only null skips that check.
            checkForBadRequest(min_gmt, max_gmt, full_time_formatter, last_n_data_string, ref count_only_string);

            // Any 400 recorded for this request makes the method return the dictionary instead
            // of a JSON string.
            if ( errorCodeAndMessage.Count != 0 )
            {
                return errorCodeAndMessage;
            }

            // If we're here, we good.
            asset_health_assessment_root_obj = new ProcessLayerDef.DTOs.AssetHealthAssessmentRootDTO();

            try
            {
                // Holds a reference to the DTO's own list, so the adds below land directly in the
                // response.
                SortedList<string, string> additional_parameters = asset_health_assessment_root_obj.getAssetAssessments.parameter.filters;

                // "0" or null means no limit; any other value has already passed the non-negative
                // integer check.
                if (last_n_data_string != "0" && last_n_data_string != null)
                {
                    additional_parameters.Add("LastNData", last_n_data_string);
                    nlast_number_of_data_int = int.Parse(last_n_data_string);
                }

                // Either time bound also switches on skipping rows whose gmt_assessment is null.
                if (max_gmt != "" && max_gmt != null)
                {
                    additional_parameters.Add("maxutc", max_gmt);
                    is_there_max_time_or_min_time = true;
                }

                if (min_gmt != "" && min_gmt != null)
                {
                    additional_parameters.Add("minutc", min_gmt);
                    is_there_max_time_or_min_time = true;
                }

                // After normalization "True" means only the count is returned, with no asset list.
                if (count_only_string != "false" && count_only_string != null)
                {
                    additional_parameters.Add("countOnly", count_only_string);
                    not_enough_info_to_get_assets = true;
                }

                /// Any additional parameters should be taken out when they are used (LastNData)
                if (additional_parameters.Count == 0)
                {
                    // With no filters, the filters object is dropped instead of being serialized
                    // empty.
                    asset_health_assessment_root_obj.getAssetAssessments.parameter.filters = null;
                }

                ccom_entity = new ProcessLayerDef.DTOs.Entity(false);

                ccom_entity.site.UUID = site_uuid;

                /// Adding entity (if  no entity  added before)
                asset_health_assessment_root_obj.getAssetAssessments.parameter.addEntity(ccom_entity);

                // The time bounds reach the data source exactly as the caller sent them, because
                // checkForBadRequest only reformats its own copies. nlast_number_of_data_int is 0
                // when no limit was given.
                temp_to_hold_data = ((dynamic)_pdl).getCComAssetHealthBySite(site_uuid, min_gmt, max_gmt, nlast_number_of_data_int, not_enough_info_to_get_assets, ref incoming_count);

                if (temp_to_hold_data == null)
                {
                    throw new Exception("Data Source Not Available");
                }

                // Count-only response: success with the source's count and a null asset list.
                if (not_enough_info_to_get_assets)
                {
                    ccom_api_message.messageCode = 1.ToString();
                    ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                    ccom_api_message.success = "1";
                    ccom_api_message.messageText = "Success";
                    ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
                    if (incoming_count=="")
                    {
                        incoming_count = "0";
                    }
                    ccom_api_message.rowCount = incoming_count;
                    asset_health_assessment_root_obj.getAssetAssessments.APIMessage = ccom_api_message;

                    asset_health_assessment_root_obj.getAssetAssessments.CCOMData.assets = null;
                }
                else
                {
                    if (temp_to_hold_data != null)
                    {
                        // The limit is judged from the count reported by the data source before
                        // any row is read, so "5001" is rejected with code 0003.
                        if (int.Parse(incoming_count) > maxRowCountAcceptable)
                        {
                            throw new Exception("Data Limit Exceeded");
                        }

                        temp_to_hold_data.Tables["asset_health"].DefaultView.Sort = "asset_UUID";
                        foreach (DataRow row in temp_to_hold_data.Tables["asset_health"].Rows)
                        {
                            try
                            {
                                /// These are bad
                                if (is_there_max_time_or_min_time)
                                {
                                    // Rows without an assessment time are dropped only when a time
                                    // filter was requested.
                                    if (isSkipping(row))
                                    {
                                        continue;
                                    }
                                }

                                /// These are good
                                if (row["UUID"].GetType().FullName != "System.DBNull")
                                {
                                    current_health_assessment = new ProcessLayerDef.DTOs.HealthAssessmentDTO();
                                    try
                                    {
                                        // If the first parse throws FormatException, the raw text
                                        // is repaired positionally and parsed again. A second
                                        // failure goes to the row's catch and marks the data
                                        // incomplete.
                                        parsed_time = DateTime.Parse(row["gmt_assessment"].ToString());
                                        current_health_assessment.assessed.dateTime = parsed_time.ToString(full_time_formatter);
                                        // For example, a formatted time ending in 10:15:30.500
                                        // becomes 10:15:30.5Z, and one ending in .000 becomes
                                        // 10:15:30Z.
                                        current_health_assessment.assessed.dateTime = fixTrailingZeroesAndAddZ(current_health_assessment.assessed.dateTime);
                                    }
                                    catch (FormatException)//Fix database entries that would otherwise kill this program 
                                    {
                                        String temporary_string_to_repair_from_database = row["gmt_assessment"].ToString();
                                        temporary_string_to_repair_from_database = fixBadFormattingInDatabase(temporary_string_to_repair_from_database);

                                        parsed_time = DateTime.Parse(temporary_string_to_repair_from_database);
                                        current_health_assessment.assessed.dateTime = parsed_time.ToString(full_time_formatter);
                                        current_health_assessment.assessed.dateTime = fixTrailingZeroesAndAddZ(current_health_assessment.assessed.dateTime);
                                    }

                                    try
                                    {
                                        parsed_time = DateTime.Parse(row["gmt_created"].ToString());
                                        current_health_assessment.created.dateTime = parsed_time.ToString(full_time_formatter);
                                        current_health_assessment.created.dateTime = fixTrailingZeroesAndAddZ(current_health_assessment.created.dateTime);
                                    }
                                    catch (FormatException)//Fix database entries that would otherwise kill this program 
                                    {
                                        String temporary_string_to_repair_from_database = row["gmt_created"].ToString();
                                        temporary_string_to_repair_from_database = fixBadFormattingInDatabase(temporary_string_to_repair_from_database);

                                        parsed_time = DateTime.Parse(temporary_string_to_repair_from_database);
                                        current_health_assessment.created.dateTime = parsed_time.ToString(full_time_formatter);
                                        current_health_assessment.created.dateTime = fixTrailingZeroesAndAddZ(current_health_assessment.created.dateTime);
                                    }
                                    // Scale is divided by 100 and printed with up to two decimals:
                                    // 75 gives "0.75", 80 gives "0.8", 100 gives "1".
                                    current_health_assessment.healthLevelPrecise.numeric = (((float.Parse(row["health_scale"].ToString()) / 100))).ToString("0.##");
                                    current_health_assessment.shortName.text = "Asset Condition Assessment";
                                    current_health_assessment.UUID = row["UUID"].ToString();

                                    health_level_type = new ProcessLayerDef.DTOs.HealthLevelType();
                                    // The raw scale string is kept on the level type alongside the
                                    // scaled value above.
                                    health_level_type.healthScale.numeric = row["health_scale"].ToString();
                                    health_level_type.shortName.text = row["health_level_type_short_name"].ToString();
                                    health_level_type.UUID = row["health_level_type_UUID"].ToString();

                                    current_health_assessment.healthLevelType = health_level_type;
                                }
                                else
                                {
                                    current_health_assessment = new ProcessLayerDef.DTOs.HealthAssessmentDTO();
                                    // A fresh GUID on each call, so placeholder UUIDs differ
                                    // between responses.
                                    current_health_assessment.UUID = Guid.NewGuid().ToString();
                                    current_health_assessment.shortName.text = "Asset Condition Assessment";
                                    current_health_assessment.assessed = null;
                                    current_health_assessment.created = null;
                                    current_health_assessment.healthLevelPrecise.numeric = "0";
                                    current_health_assessment.healthLevelType.UUID = "5E7D550A-207C-418E-AA05-29FEDC19564E";
                                    current_health_assessment.healthLevelType.shortName.text = "Undetermined";
                                    current_health_assessment.healthLevelType.healthScale.numeric = "0";
                                }

                                // Rows A, A, B add asset A with two assessments when the first B
                                // arrives; the empty holder keeps the first row from adding the
                                // initial blank asset.
                                if (!current_asset_id_holder.Equals(row["asset_UUID"].ToString()))
                                {
                                    if(! current_asset_id_holder.Equals(""))
                                    {
                                        // Empty lists are turned into null before the asset is
                                        // added.
                                        checkIfPropertiesShouldBeNull(current_asset);
                                        checkIfAssessmentHealthShouldBeNull(current_asset);
                                        asset_health_assessment_root_obj.getAssetAssessments.CCOMData.add(current_asset);
                                    }

                                    current_asset = new ProcessLayerDef.DTOs.HealthAssetDTO();
                                    current_asset.UUID = row["asset_UUID"].ToString();
                                    current_asset.shortName.text = row["asset_user_tag_ident"].ToString();

                                    current_asset_id_holder = current_asset.UUID;

                                    /// Adding user id if one exists
                                    if (row["asset_lc_user_as_tag"].GetType().FullName != "System.DBNull")
                                    {
                                        ProcessLayerDef.DTOs.CCOMProperties prop = new ProcessLayerDef.DTOs.CCOMProperties();
                                        prop.shortName.text = "User Asset ID";
                                        prop.UUID = Guid.NewGuid().ToString();



                                        ProcessLayerDef.DTOs.ValueContent v = new ProcessLayerDef.DTOs.ValueContent(row["asset_lc_user_as_tag"].ToString());

                                        prop.valueContent = v;

                                        current_asset.properties.Add(prop);
                                    }
                                }

                                // Placeholder assessments are appended too, so every accepted row
                                // adds exactly one assessment.
                                current_asset.healthAssessments.Add(current_health_assessment);
                                rowCount++;
                            }
                            catch (Exception)
                            {
                                //Message for later in Message Communictor
                                incomplete_data = true;
                                // Any failure in a row, including the second date parse, skips
                                // that row and marks the response incomplete.
                                continue;
                            }
                        }

                        //This is the one left out of the sub-sub-sub-routine above.
                        checkIfPropertiesShouldBeNull(current_asset);
                        checkIfAssessmentHealthShouldBeNull(current_asset);
                        // When the source reports zero rows, the blank initial asset is kept out
                        // and the list is nulled.
                        if (int.Parse(incoming_count) >0)
                        {
                            asset_health_assessment_root_obj.getAssetAssessments.CCOMData.add(current_asset);
                        }
                        else
                        {
                            asset_health_assessment_root_obj.getAssetAssessments.CCOMData.assets = null;
                        }
                        
                    }

                    /// If we're here...
                    ccom_api_message.messageCode = 1.ToString();
                    ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                    ccom_api_message.success = "1";
                    ccom_api_message.messageText = "Success";
                    ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";

                    if (incomplete_data)
                    {
                        ccom_api_message.messageCode = 1016.ToString();
                        ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                        ccom_api_message.success = "0";
                        ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
                        ccom_api_message.messageText = "Incomplete Data";
                    }
                    if (incoming_count == "")
                    {
                        incoming_count = "0";
                    }

                    // The reported count is the source's count, not the number of rows accepted in
                    // the loop.
                    ccom_api_message.rowCount = incoming_count;
                    asset_health_assessment_root_obj.getAssetAssessments.APIMessage = ccom_api_message;
                }

            }
            catch (Exception except)
            {
                // Uses the same exception-to-code mapping as getCCOMAllSites_local; the asset list
                // is nulled below.
                ccom_api_message = new ProcessLayerDef.DTOs.CCOMAPIMessage();
                ccom_api_message.success = "0";

                if (incoming_count == "")
                {
                    incoming_count = "0";
                }

                ccom_api_message.rowCount = incoming_count;
                if (except.Message.Equals("Data Limit Exceeded"))
                {
                    ccom_api_message.messageCode = 3.ToString();
                    ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                    ccom_api_message.infoSource.UUID = "cf3f3a8a-1e42-4f15-9288-9cf2241e163d";
                    ccom_api_message.messageText = except.Message;
                }
                else if (except.Message.Contains("Data Source Not Available"))
                {
                    ccom_api_message.messageCode = 2.ToString();
                    ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                    ccom_api_message.infoSource.UUID = "cf3f3a8a-1e42-4f15-9288-9cf2241e163d";
                    ccom_api_message.messageText = except.Message;
                }
                else
                {
                    ccom_api_message.messageCode = 2.ToString();
                    ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
                    ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
                    ccom_api_message.messageText = "Undefined Problems";
                }

                asset_health_assessment_root_obj.getAssetAssessments.CCOMData.assets = null;
                asset_health_assessment_root_obj.getAssetAssessments.APIMessage = ccom_api_message;
            }

            rows = JsonConvert.SerializeObject(asset_health_assessment_root_obj);

            // Every occurrence of that text in the JSON is replaced, including inside values, not
            // only property names.
            rows = rows.Replace("DevDeclaredTypeName8", "@@type");

            return rows;
        }
/// <summary>
/// Determines whether the specified incoming datarow is skipping.
/// </summary>
/// <param name="incoming_datarow">The incoming datarow.</param>
/// <returns><c>true</c> if the specified incoming datarow is skipping; otherwise, <c>false</c>.</returns>
private bool isSkipping(DataRow incoming_datarow)
        {
            // Only a DBNull assessment time causes a skip.
            if (incoming_datarow["gmt_assessment"].GetType().FullName == "System.DBNull")
            {
                return true;
            }

            return false;
        }
/// <summary>
/// Gets the new row count.
/// </summary>
/// <param name="ccom_asset_dataset">The ccom asset dataset.</param>
/// <returns>System.Int64.</returns>
private long getNewRowCount(DataSet ccom_asset_dataset)
        {
            // Counts asset_health rows whose gmt_assessment is later than the literal in the
            // DataTable.Select filter; null values fail the comparison and are not counted.
            DataRow[] row;
            //Time formatting as in the DataColumn.DateTimeMode documentation: https://docs.microsoft.com/en-us/dotnet/api/system.data.datacolumn.datetimemode?view=netframework-4.8
            string row_filter = "gmt_assessment > #1/1/00#";

            row = ccom_asset_dataset.Tables["asset_health"].Select(row_filter);

            long rows = row.LongCount();

            return rows;
        }
/// <summary>
/// Checks if properties should be null.
/// </summary>
/// <param name="ccom_asset">The ccom asset.</param>
private static void checkIfPropertiesShouldBeNull(ProcessLayerDef.DTOs.HealthAssetDTO ccom_asset)
        {
            // Leaves properties null instead of an empty list.
            if (ccom_asset.properties.Count == 0)
            {
                ccom_asset.properties = null;
            }
        }
/// <summary>
/// Checks if assessment health should be null.
/// </summary>
/// <param name="ccom_asset">The ccom asset.</param>
private static void checkIfAssessmentHealthShouldBeNull(ProcessLayerDef.DTOs.HealthAssetDTO ccom_asset)
        {
            // Same rule for the assessment list: empty becomes null.
            if (ccom_asset.healthAssessments.Count == 0)
            {
                ccom_asset.healthAssessments = null;
            }
        }
/// <summary>
/// Fixes the bad formatting in database.
/// </summary>
/// <param name="incoming_date">The incoming date.</param>
/// <returns>System.String.</returns>
public String fixBadFormattingInDatabase(String incoming_date)
        {
            // Works by position: characters 4 and 7 become '-'. At 13, 16 and 19 a digit gets a
            // separator inserted before it and a non-digit is replaced, so "yyyy/MM/dd HHmmssfff"
            // becomes "yyyy-MM-dd HH:mm:ss.fff". Strings that are too short throw, and the row
            // loop then marks the data incomplete.
            incoming_date = incoming_date.Remove(4, 1).Insert(4, "-");
            incoming_date = incoming_date.Remove(7, 1).Insert(7, "-");
            incoming_date = Char.IsDigit(incoming_date[13]) ? incoming_date.Insert(13, ":") : incoming_date.Remove(13, 1).Insert(13, ":");
            incoming_date = Char.IsDigit(incoming_date[16]) ? incoming_date.Insert(16, ":") : incoming_date.Remove(16, 1).Insert(16, ":");
            incoming_date = Char.IsDigit(incoming_date[19]) ? incoming_date.Insert(19, ".") : incoming_date.Remove(19, 1).Insert(19, ".");
            return incoming_date;
        }
/// <summary>
/// Fixes the date time to database.
/// </summary>
/// <param name="incoming_date">The incoming date.</param>
/// <returns>System.String.</returns>
public String fixDateTimeToDatabase(String incoming_date)
        {
            // Only acts when a Z is present: every Z is removed and zeros are appended up to 23
            // characters, so "…:ss.5Z" becomes "…:ss.500". Input without Z, or already 23
            // characters or longer, is returned unchanged apart from the Z removal.
            const int full_length_of_datetime_length_needed = 23;

            if (incoming_date.Contains("Z"))
            {
                incoming_date = incoming_date.Replace("Z", "");
                
                if (incoming_date.Length < full_length_of_datetime_length_needed)
                {
                    int difference = full_length_of_datetime_length_needed - incoming_date.Length;
                    for (int i = 0; i < difference; i++)
                    {
                        incoming_date += "0";
                    }
                }
            }

            return incoming_date;
        }
/// <summary>
/// Fixes the trailing zeroes and add z.
/// </summary>
/// <param name="incoming_date">The incoming date.</param>
/// <returns>System.String.</returns>
public string fixTrailingZeroesAndAddZ(string incoming_date)
        {
            // Strips all trailing zeros: ".500" becomes ".5", and ".000" becomes "." before the
            // next step.
            if (incoming_date.EndsWith("0"))
            {
                char[] charsToTrim = { '0' };
                incoming_date = incoming_date.TrimEnd(charsToTrim);
            }

            if (incoming_date.EndsWith(".")) //If there still is a decimal after this
            {
                // Assumes a 19-character "yyyy-MM-ddTHH:mm:ss" prefix, as produced by
                // full_time_formatter, and cuts the bare decimal point.
                incoming_date = incoming_date.Remove(19);
            }

            // Z is appended unconditionally, even when the input had one already.
            incoming_date += "Z";

            return incoming_date;
        }
/// <summary>
/// Checks for bad request.
/// </summary>
/// <param name="min_utc">The minimum UTC.</param>
/// <param name="max_utc">The maximum UTC.</param>
/// <param name="full_time_formatter">The full time formatter.</param>
/// <param name="last_n_data">The last n data.</param>
/// <param name="count_only">The count only.</param>
public void checkForBadRequest(string min_utc, string max_utc, string full_time_formatter, string last_n_data, ref string count_only)
        {
            // Every failed check writes the same key 400 with the value "true.", so the dictionary
            // holds at most that one entry. Nothing is thrown to the caller; the outer catch
            // swallows anything unexpected.
            try
            {
                /// Errors of the 400 type are checked below.
                if (max_utc != "" && max_utc != null && (max_utc.Length < 19 || max_utc.Length > 24))
                {
                    errorCodeAndMessage[400] = "true.";
                }

                if (max_utc != "" && max_utc != null)
                {
                    try
                    {
                        // Assigns to this method's copy of the parameter only; the caller's string
                        // is not changed.
                        max_utc = DateTime.Parse(max_utc).ToString(full_time_formatter);
                    }
                    catch (Exception)
                    {
                        errorCodeAndMessage[400] = "true.";
                    }
                }

                if (min_utc != "" && min_utc != null && (min_utc.Length < 19 || min_utc.Length > 24))
                {
                    errorCodeAndMessage[400] = "true.";
                }

                if (min_utc != "" && min_utc != null)
                {
                    try
                    {
                        min_utc = DateTime.Parse(min_utc).ToString(full_time_formatter);
                    }
                    catch (Exception)
                    {
                        errorCodeAndMessage[400] = "true.";
                    }
                }

                try
                {
                    // Null skips the check; empty, non-numeric or negative text such as "-3"
                    // records a 400.
                    if (last_n_data != null)
                    {
                        int n = int.Parse(last_n_data);

                        if (n < 0)
                        {
                            // Routes a negative value into the same catch as a parse failure.
                            throw new Exception("This is being thrown to reuse the catch code.");
                        }
                    }
                }
                catch (Exception)
                {
                    errorCodeAndMessage[400] = "true.";
                }

                // Case-insensitive match; because count_only is passed by ref, the caller sees
                // "True" or "false". Any other value records a 400 and stays unchanged.
                if (count_only != null)
                {
                    if (count_only.ToLower().Equals("true"))
                    {
                        count_only = "True";
                    }
                    else if (count_only.ToLower().Equals("false"))
                    {
                        count_only = "false";
                    }
                    else
                    {
                        errorCodeAndMessage[400] = "true.";
                    }
                }
            }
            catch (Exception)
            {
            }

        }

/// <summary>
/// Fixes the message code numbers.
/// </summary>
/// <param name="incoming_number">The incoming number.</param>
/// <returns>System.String.</returns>
public String fixMessageCodeNumbers(String incoming_number)
        {
            // Left-pads with zeros to four characters: "3" becomes "0003" and "1016" stays as is.
            // Longer strings are not truncated.
            while (incoming_number.Length < 4)
            {
                incoming_number = incoming_number.Insert(0, "0");
            }
            return incoming_number;
        }
    }
}
