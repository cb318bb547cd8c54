/*
 * Declares plain classes with public fields that mirror the device JSON sent to the provider
 * interface. eacStructureJson nests one eacObjectJson with a list of eamObjectJson entries.
 * taskStatusObjectJson reports a task's network and local progress.
 */
using System.Collections.Generic;

namespace eacDefinitions
{/***
     * These data structures are used to definie the eac.device json interface to the eac provider interface ( PEMA )
     * 
     * 
     *      *********   EAMs ATTACHED TO THIS DEVICE ( i.e. ESP ) *******************
    
            
            
     * ***/
    public class eacStructureJson
    {
        public eacObjectJson eac;
        public List<eamObjectJson> eam_list;
    }
    public class eacObjectJson
    {
        public string eac_UUID;
        public string serial;
        public string user_tag_ident;
        public string conn_info;
        public string site_code;
    }
    public class eamObjectJson
    {
        public string eam_UUID;
        public string serial;
        public string user_tag_ident;
        public string conn_info;
        public string asset_org_site;
        public string asset_UUID;
    }
    public class taskStatusObjectJson
    {
        public string task_uuid;
        public string eac_uuid;
        public string task_interface;
        /// <summary>
        /// Every status field is a string, including the completion flags, the queue position and
        /// the percent complete, so any numeric use needs parsing first.
        /// </summary>
        public string network_exists;
        public string network_completed;
        public string completed_date;
        public string local_exists;
        public string local_completed;
        public string local_eam_assigned;
        public string local_number_in_queue;
        public string local_percent_complete;
    }
    
}
