/*
 * Holds the server certificate location, given directly or read from row 0 of a server_security
 * table; it defaults to an empty string.
 */
using System;

namespace eacDefinitions
{
    public class serverSecurity
    {
        /**
         
         * HERE IS THE STRUCTURE FOR THE serverSecurity

            <server_security>
                <certificate_location></certificate_location>
            </server_security>
         
         
            create table server_security(certificate_location text);

         * */
        public string CERTIFICATE_LOCATION = "";
        public serverSecurity() { }
        
        public serverSecurity(string certificate_location)
        {
            this.CERTIFICATE_LOCATION = certificate_location;
        }

        public serverSecurity(System.Data.DataTable securityDT)
        {
            try
            {
                if (securityDT.Rows.Count > 0)
                {
                    // An empty table leaves the empty default. A missing certificate_location
                    // column throws, the exception is swallowed, and the default stays too.
                    this.CERTIFICATE_LOCATION = securityDT.Rows[0]["certificate_location"].ToString();
                }
            }
            catch (System.Exception ex) { }
        }
    }
}
