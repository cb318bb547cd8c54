namespace eacDefinitions
{
    /// <summary>
    /// Fields mirror the module's JSON, so renaming one breaks deserialization.
    /// </summary>
    public class InstalledSCM
    {   // the EAM does not send more than this.
        public string scm_serial_number;
        public int scm_physical_type;
        public int scm_application_type;
        public int installed_location;
        public int last_install_status;
    }

    public class LastInstallationInfo
    {   // the EAM does not send more than this.
        public string image_version;
        public string gmt_upload_datetime;
        public string gmt_last_install;
        public int last_install_status;
    }

    public class ImageInfo
    {   // the EAM does not send more than this.
        public string image_version;
        public string gmt_install_datetime;
    }
    public class PreSampleBlock
    {   // the EAM does not send more than this.
        public string channel;
        public int num_cycles;
        public string pre_sample_rate;
    }
    public class ScmInfo
    {   // the EAM does not send more than this.
        /// <summary>
        /// Properties rather than fields; JSON names still match the member names.
        /// </summary>
        public string scm_serial_number { get; set; }
        public string scm_model_name { get; set; }
        public string scm_model_number { get; set; }
        public int scm_physical_type { get; set; }
        public int scm_application_type { get; set; }
        public int scm_installed_location { get; set; }


    }
    public class AvailableImage
    {   // the EAM does not send more than this.
        public string image_version;
        public string upload_date;
    }
}
