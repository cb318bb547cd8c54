/*
 * Reports the current EAM state together with a status Message. It gives the state code, active
 * task, percent complete, total samples, device time, temperature and task details.
 */
using EAMSimObjects;
using Newtonsoft.Json;
using System;
using eacDefinitions;

namespace EAMSimObjects.state.api
{
    public class GetEAMStateResponse
    {
        public int eam_state_code { get; set; }        
        public string task_id { get; set; }
        public int pct_completed { get; set; }
        public int total_num_sample { get; set; }
        /// <summary>
        /// Nothing here sets or checks the DateTime Kind, so whether the value is UTC is up to
        /// whoever fills and reads it.
        /// </summary>
        public DateTime gmt_eam_datetime { get; set; }
        /// <summary>
        /// Temperature is a string, so this type fixes no unit or format.
        /// </summary>
        public string eam_temperature { get; set; }
        public TaskInfoBlock taskInfoBlock { get; set; }

        public eacDefinitions.Message message { get; set; }
    }

    public class GetEAMStateResponseBlock 
    {
         public GetEAMStateResponse getEAMStateResponse { get; set; }

    }
}
