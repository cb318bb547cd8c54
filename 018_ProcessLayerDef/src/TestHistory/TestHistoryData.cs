/*
 * Shapes a test-history reply: TestHistoryEventPackage extends APIMessage with numeric and scalar
 * template field lists and a list of entries, each pairing one testEvent with its numeric, scalar
 * and demod readings. Every list and the nested testEvent start constructed, so entries can be
 * added at once.
 */
using System;
using System.Collections.Generic;

namespace ProcessLayerDef.TestHistory
{
    public class TestHistoryEventPackage : APIMessage
    {
        public List<testEventTemplateFields> testEventNumTemplate = new List<testEventTemplateFields>();
        public List<testEventTemplateFields> testEventScalarTemplate = new List<testEventTemplateFields>();
        /// <summary>
        /// One item per test event, holding that event and its readings.
        /// </summary>
        public List<testHistoryEventItem> testEventEntries = new List<testHistoryEventItem>();
    }
    
    public class testHistoryEventItem
    {
        public testEvent testEventDataVal = new testEvent();
        public List<testEventNumData> testEventNumDataVal = new List<testEventNumData>();
        public List<testScalarData> testEventScalarDataVal = new List<testScalarData>();
        public List<DemodData> testDemodData = new List<DemodData>();
    }

    public class testEvent
    {
        public bool baseline;
        public string mtap_id;
        public string serial_number;
        public string logon;
        public string test_loc_name;
        public string display_gmt_event;
        public string gmt_event;
        public string asset_org_site;
        public string asset_UUID;
        /// <summary>
        /// Int32 fields default to 0 when unset, so 0 cannot be told apart from an unfilled value.
        /// </summary>
        public Int32 test_type_id;
        public Int32 belmemex_as_sect_id;
        public string org_agent_site;
        public string agent_uuid;
        public Int32 belmemex_tech_class_id;
        public Int32 test_loc_item_id;
        public string tester_id;
        public Int32 rstat_type_code;
        public string belmemex_class_name;
        public Int32 test_loc_type_id;
        public string test_loc_type_name;
        public string test_event_uuid;
        public string test_name;
        public string eac_agent_uuid;
        public string eam_config_uuid;
        public string eam_test_queue_type;
    }
    
    public class testEventTemplateFields
    {
        /// <summary>
        /// The template keeps ids as text while testEventNumData and testScalarData hold
        /// belmemex_mloc_id as Int32, so matching them needs a conversion.
        /// </summary>
        public string belmemex_mloc_id;
        public string ordering_seq;
        public string belmemex_ml_name;
        public string belmemex_mloc_type_id;
    }

    public class testEventNumData
    {
        public Int32 belmemex_mloc_id;
        public string eu_db_site;
        public string belmemex_ml_name;
        public Int32 belmemex_mloc_type_id;
        /// <summary>
        /// Readings stay text here and in testScalarData, whatever their numeric type.
        /// </summary>
        public string data_value;
        public string ts_caption;
    }
    
    public class testScalarData
    {
        public Int32 belmemex_mloc_id;
        public string belmemex_ml_name;
        public Int32 belmemex_mloc_type_id;
        public string severity_rank;
        public string display_color;
        public Int32 lc_status;
        public string displayText;
        /// <summary>
        /// An int count of decimal places kept beside the text data_value.
        /// </summary>
        public Int32 spreadSheetNumericDecimalPlaces;
        public string data_value;
    }

    /// <summary>
    /// Every demod field, levels and frequencies included, is text.
    /// </summary>
    public class DemodData
    {
        public string alarm_color;
        public string name;
        public string max_amplitude_alarm_level;
        public string lc_alert_max_amplitude;
        public string peak_freq;
        public string peak_level;
        public string alert_color;
    }

}
