/*
 * Holds descriptive data for one EAM device in public string fields. The manufacturing time and
 * gmt_last_updated are also kept as text, not as parsed dates.
 */
namespace eacDefinitions
{
    public class EAMInfoBlock
    {
        public string device_type;
        public string eam_serial_number;
        public string eam_manufacturer;
        public string eam_manufacturerURL;
        public string eam_model_name;
        public string eam_model_number;
        public string eam_po_number;
        public string eam_manufacturing_datetime;
        public string eam_pcb_revision_number;
        public string eam_pcb_board_number;
        public string eam_assembly_number;
        public string eam_assembly_revision;
        public string eam_assembly_variant;
        public string gmt_last_updated;
    }
}
