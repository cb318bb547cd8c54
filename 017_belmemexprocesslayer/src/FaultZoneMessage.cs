/*
 * Builds the fault zone diagnostic message for one asset, either by calling a web API and
 * deserializing its JSON or by assembling it locally from DataSets fetched through the dynamically
 * typed object held in _pdl. The references must be set first, through setRefObjects or the single
 * setters, because isWebServices and both fetch paths use _pdl at runtime. getFaultZoneMessage
 * chooses the path and returns null if anything throws. The local path instead returns a message
 * marked as having no response.
 */
using System;
using Newtonsoft.Json;
using belmemex.util;
using System.Data;

namespace belmemex.processlayer
{
    /// <summary>
    /// Fault zone message class for getting data
    /// </summary>
    public class FaultZoneMessage
    {
        /// <summary>
        /// Held as object and called through dynamic, so member names resolve only at runtime, and
        /// a missing member throws RuntimeBinderException.
        /// </summary>
        private object _pdl;
        private object _ui;
        private object _report;
        private string _assemblyLocation;


        /// <summary>
        /// Copies all four references at once; the single setters below can replace any one of them
        /// afterwards.
        /// </summary>
        public void setRefObjects(ReferenceObjects ref_objects)
        {
            _pdl = ref_objects.Pdo;
            _ui = ref_objects.UI;
            _report = ref_objects.Report;
            _assemblyLocation = ref_objects.Location;
        }

        public object setReportRef
        {
            set
            {
                _report = value;
            }
        }

        public string setLocation
        {
            set
            {
                _assemblyLocation = value;
            }
        }

        public void setUIRef(ref object ui)
        {
            _ui = ui;
        }

        public void setPDoRef(ref object pdl)
        {
            _pdl = pdl;
        }


        public object UI()
        {
            return _ui;
        }


        /// <summary>
        /// Reads connectToken.isWebServices from _pdl at runtime, and throws if _pdl is null or
        /// lacks that member.
        /// </summary>
        public bool isWebServices()
        {
            return ((dynamic)_pdl).connectToken.isWebServices;
        }


        public ProcessLayerDef.Diagnostic.FaultZoneMessage getFaultZoneMessage(string asset_org_site, string asset_uuid
            , string asset_type_id)
        {
            try
            {
                // Because this check sits inside the try, an unset _pdl makes the method return
                // null instead of throwing.
                if (isWebServices())
                {
                    int api_id = 1;
                    // Example: site "S1", uuid "U9" and type "7" give
                    // "api/Diagnostic/Asset/S1/U9/7/FaultZoneMessage".
                    string api = "api/Diagnostic/Asset/" + asset_org_site + "/" + asset_uuid + "/" + asset_type_id
                        + "/FaultZoneMessage";
                    webAPIInterfaces WAI = new webAPIInterfaces();
                    // _pdl is passed by ref, so the call can replace the reference stored in the
                    // field.
                    string jsonstr = WAI.runAPICall(ref _pdl, api_id, api);
                    // Malformed JSON throws and is caught below, returning null; the JSON text
                    // "null" deserializes to null.
                    var fz_message = JsonConvert.DeserializeObject<ProcessLayerDef.Diagnostic.FaultZoneMessage>(jsonstr);
                    return fz_message;
                }
                else
                {
                    return getFaultZoneMessage_local(asset_org_site, asset_uuid, asset_type_id);
                }
            }
            catch (Exception)
            {
                return null;
            }
        }

        public ProcessLayerDef.Diagnostic.FaultZoneMessage getFaultZoneMessage_local(string asset_org_site, string asset_uuid
            , string asset_type_id)
        {

            try
            {
                string jsonstr = "";
                DataSet mds_master_fz_list        = ((dynamic)_pdl).getBelmeMexFaultZoneList(asset_type_id);
                DataSet mds_master_mloc_base_type = ((dynamic)_pdl).getBelmemexMlocBaseTypeList(asset_type_id);

                DataSet asset_data                = ((dynamic)_pdl).getAssetsList(asset_org_site, asset_uuid, false, ref jsonstr);

                // Only the first row of the asset table is read, so an empty table throws and the
                // catch returns a no-response message.
                string lc_aa_custer_id            = System.Convert.ToString(asset_data.Tables["asset"].Rows[0]["lc_aa_tmp_id"]);

                string lc_aa_custom_as            = System.Convert.ToString(asset_data.Tables["asset"].Rows[0]["lc_aa_local_as"]);

                DataSet mds_user_custom_fz_list;
                DataSet mds_user_custom_mloc_base_type;

                string __fz__list_primary_key__ = "";
                string __fz__list_foreign_key__ = "";
                string __mloc__base___primary_key__ = "";

                // "0" selects user-customised text keyed by the asset's lc_aa_tmp_id. Any other
                // value uses the belmemex lists, including the empty string that Convert.ToString
                // gives for DBNull. The key strings set in each branch name the tables that the
                // message constructor reads from each set.
                if (lc_aa_custom_as == "0")
                {
                    mds_user_custom_fz_list           = ((dynamic)_pdl).getUserFaultzoneText(lc_aa_custer_id);
                    mds_user_custom_mloc_base_type    = ((dynamic)_pdl).getUserMlocBaseTypeDescList(lc_aa_custer_id);

                    __fz__list_primary_key__ = "q_user_faultzone_desc";
                    __fz__list_foreign_key__ = "q_user_faultzone_rec";
                    __mloc__base___primary_key__ = "q_user_mloc_base_type_desc_list";
                      
                }
                else
                {
                    string lc_belmemex_cluster_id = "";
                    mds_user_custom_fz_list = ((dynamic)_pdl).getBelmeMexFaultZoneDescList(lc_belmemex_cluster_id, asset_type_id);
                    // Merge adds the rec list's tables to the desc set, so that one DataSet
                    // carries the tables for both the primary and the foreign key.
                    mds_user_custom_fz_list.Merge(((dynamic)_pdl).getBelmeMexFaultZoneRecList(lc_belmemex_cluster_id, asset_type_id));
                    mds_user_custom_mloc_base_type = ((dynamic)_pdl).getBelmeMexMlocBaseTypeDescList(asset_type_id);

                    __fz__list_primary_key__ = "q_belmemex_faultzone_desc_list";
                    __fz__list_foreign_key__ = "q_belmemex_faultzone_rec_list";
                    __mloc__base___primary_key__ = "q_belmemex_mloc_base_type_desc_list";
                }

                ProcessLayerDef.Diagnostic.FaultZoneMessage faultzone_message = new ProcessLayerDef.Diagnostic.FaultZoneMessage(
                    mds_user_custom_fz_list
                    , mds_user_custom_mloc_base_type
                    , mds_master_mloc_base_type
                    , mds_master_fz_list
                    , __fz__list_primary_key__
                    , __fz__list_foreign_key__
                    , __mloc__base___primary_key__            
                    );
  

                // Marks the message complete only after construction succeeds; on failure the
                // catch marks a default instance as no response instead.
                faultzone_message.setMessageComplete();

                return faultzone_message;
            }
            catch
            {
                ProcessLayerDef.Diagnostic.FaultZoneMessage faultzone_message = new ProcessLayerDef.Diagnostic.FaultZoneMessage();
                faultzone_message.setMessageNoResponse();
                return faultzone_message;
            }
        }

    }
}
