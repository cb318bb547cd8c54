#pragma warning disable IDE0060

using System;
using ProcessLayerDef.Security;
using belmemex.util;

namespace belmemex.processlayer.site
{
    /// <summary>
    /// Holds untyped references to the data-processing layer, UI, report and install folder, and
    /// gets a login token from the security endpoint when connected through web services.
    /// </summary>
    public class Login_interface
    {
        object _pdl;
        object ui;
        object report;
        string assemblyLocation;
        #region == [ Setters ] ==
        /// <summary>
        ///  Instantiates a refrence to the running ResultsTransformer.  Make sure it is the
        ///     REPORTTransform object.
        /// </summary>
        public dynamic setReportRef
        {
            set
            {
                report = value;
            }
        }

        ///<summary>
        /// Instantiates a refrenece to the assemble location so we can loacte all resources.
        ///</summary>
        public string setLocation
        {
            set
            {
                assemblyLocation = value;
            }
        }

        public void setUIRef(ref object ui)
        {
            this.ui = ui;
        }

        public void setPDoRef(ref object pdl)
        {
            this._pdl = pdl;
        }
        #endregion

        public LoginInfo Login(string incoming_creds)
        {
            LoginInfo returnVal;
            try
            {
                returnVal = new LoginInfo();

                System.Security.Cryptography.AesManaged rng = new System.Security.Cryptography.AesManaged();

                // Late-bound through dynamic, so a _pdl set to null or lacking
                // connectToken.isWebServices fails at run time, not at compile time.
                if (((dynamic)_pdl).connectToken.isWebServices)
                {  // Web Client

                    int integratorId = 1;

                    string Json = incoming_creds;

                    string actionUrl = "api/security/tokenrequest/" + Json;

                    webAPIInterfaces api = new webAPIInterfaces();
                    // _pdl goes by ref, so runAPICall can replace the layer reference this object
                    // holds.
                    string api_return = api.runAPICall(ref this._pdl, integratorId, actionUrl);

                    // Replaces the empty LoginInfo made above with the one parsed from the reply.
                    returnVal = (Newtonsoft.Json.JsonConvert.DeserializeObject<LoginInfo>(api_return));
                }
                else
                {
                    //   Have this so we can just return it to XLinkPDLibrary.   Call direct through as no need to go through web
                    //      services.    If this is models it will never be used.
                    returnVal = getTokenLocal(incoming_creds);
                }


            }
            catch (Exception)
            {   // Just bubble up.   Let Library handle it
                throw;
            }
            return returnVal;
        }

        //   To Remain Local No Matter What.
        private LoginInfo getTokenLocal(string incoming_str)
        {
            LoginInfo returnVal = new LoginInfo();

            using (var sha256Hash = System.Security.Cryptography.SHA256.Create())
            {
                // ASCII turns each non-ASCII character into '?', so such inputs can hash the same.
                var byteString = System.Text.Encoding.ASCII.GetBytes(incoming_str);

                // Token is the Base64 of the 32-byte SHA-256 digest, always 44 characters.
                returnVal.Token = Convert.ToBase64String(sha256Hash.ComputeHash(byteString));

                return returnVal;
            }
        }
    }

}
