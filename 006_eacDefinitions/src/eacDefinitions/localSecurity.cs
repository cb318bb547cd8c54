/*
 * Holds local security settings as public strings: a web URL, an AES key size, certificate store
 * details and a certificate's subject, location and password. Values come either from constructor
 * arguments or from row 0 of a local_security DataTable, which dbcClass fills from the settings
 * file and reads back in saveFile.
 */
using System;
using System.Linq;

namespace eacDefinitions
{
    /*<web_url></web_url>
        <aes_key_size>128</aes_key_size>
        <location_type></location_type>
        <store_name></store_name>
        <store_location></store_location>
        <certificate_subject></certificate_subject>
        <certificate_location></certificate_location>
        <certificate_password></certificate_password>
         * 
  
            create table local_security(web_url text,aes_key_size text,location_type text,store_name text,store_location text,certificate_subject text,certificate_location text,certificate_password text);

         * */
    public class localSecurity
    {
        public string WEB_URL = "";
        public string AES_KEY_SIZE = "";
        public string LOCATION_TYPE = "";
        public string STORE_NAME = "";
        /// <summary>
        /// Unlike the other fields, STORE_LOCATION starts as null rather than empty, and stays null
        /// when the DataTable constructor finds no store_location column.
        /// </summary>
        public string STORE_LOCATION;
        public string CERTIFICATE_SUBJECT = "";
        public string CERTIFICATE_LOCATION = "";
        public string CERTIFICATE_PASSWORD = "";

        public localSecurity() { }
        public localSecurity(string web_url, string aes_key_size, string location_type, string store_name, string store_location, string certificate_subject, string certificate_location, string certificate_password)
        {
            this.WEB_URL = web_url;
            this.AES_KEY_SIZE = aes_key_size;
            this.LOCATION_TYPE = location_type;
            this.STORE_NAME = store_name;
            this.STORE_LOCATION = store_location;
            this.CERTIFICATE_SUBJECT = certificate_subject;
            this.CERTIFICATE_LOCATION = certificate_location;
            this.CERTIFICATE_PASSWORD = certificate_password;
        }

        public localSecurity(System.Data.DataTable local_security_datatable)
        {
            try
            {
                // Only row 0 is read; an empty table keeps every field at its initial value.
                if (local_security_datatable.Rows.Count > 0)
                {
                    // Every column except store_location is required. A missing one throws and the
                    // empty catch swallows it, so fields after it keep their initial values while
                    // earlier ones keep what was loaded.
                    this.WEB_URL = local_security_datatable.Rows[0]["web_url"].ToString();
                    this.AES_KEY_SIZE = local_security_datatable.Rows[0]["aes_key_size"].ToString();
                    this.LOCATION_TYPE = local_security_datatable.Rows[0]["location_type"].ToString();
                    this.STORE_NAME = local_security_datatable.Rows[0]["store_name"].ToString();
                    if (local_security_datatable.Columns.Contains("store_location"))
                    {
                        this.STORE_LOCATION = local_security_datatable.Rows[0]["store_location"].ToString();
                    }
                    this.CERTIFICATE_SUBJECT = local_security_datatable.Rows[0]["certificate_subject"].ToString();
                    this.CERTIFICATE_LOCATION = local_security_datatable.Rows[0]["certificate_location"].ToString();
                    this.CERTIFICATE_PASSWORD = local_security_datatable.Rows[0]["certificate_password"].ToString();
                }
            }
            catch (System.Exception ex) { }
        }
    }
}
