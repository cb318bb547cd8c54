using ProcessLayerDef;
using ProcessLayerDef.AssetSpace.Segment;
using ProcessLayerDef.DTOs;
using belmemex.util;
using System;

namespace belmemex.processlayer.CCOM
{
    /// <summary>
    /// Reaches the service either through the web API or through the local postApiConnect call.
    /// Both references must be set before APIConnect is called.
    /// </summary>
    public class APIConnection
    {
        private object _pdl;
        private object ui;

        /// <summary>
        /// The ref only avoids copying at the call; the field keeps the same object the caller
        /// passed.
        /// </summary>
        public void setUIRef(ref object ui)
        {
            this.ui = ui;
        }

        public void setPDoRef(ref object pdl)
        {
            _pdl = pdl;
        }

        public string APIConnect(string incoming_token)
        {
            dynamic rc;

            try
            {
                rc = new AssetsOnSegment();

                // _pdl is read dynamically, so a missing connectToken or isWebServices member
                // fails only at run time.
                if (((dynamic)_pdl).connectToken.isWebServices)
                {

                    int moduleID = 1;
                    string URLaddon = "ccom/4.0/connect";

                    var wai = new webAPIInterfaces();
                    // Module 1 with the "ccom/4.0/connect" route selects the connect endpoint.
                    var result = wai.runAPICall(ref _pdl, moduleID, URLaddon);
                    rc = Newtonsoft.Json.JsonConvert.SerializeObject(Newtonsoft.Json.JsonConvert.DeserializeObject<AssetsOnSegment>(result));
                }
                else
                {
                    // When web services are off, the token goes to the local path.
                    rc = postApiConnect(incoming_token);
                }
            }
            catch (Exception ex)
            {
                // A bare throw keeps the original stack trace.
                throw;
            }

            return rc;
        }

        public string postApiConnect(string incoming_token)
        {
            ProcessLayerDef.DTOs.CCOMAPIMessage returnMessage = new ProcessLayerDef.DTOs.CCOMAPIMessage();
            try
            {
            }
            catch (Exception ex)
            {
                returnMessage = new ProcessLayerDef.DTOs.CCOMAPIMessage();
                returnMessage.messageCode = "0";
                returnMessage.success = "0";
                returnMessage.messageText = "Fail";
            }

            return "Success";
        }

        /// <summary>
        /// Psst... Used to fix the format from sqlserver to temporal format.
        /// </summary>
        /// <param name="incoming_date"></param>
        /// <returns></returns>
        public string fixBadFormattingInDatabase(string incoming_date)
        {
            // 2017-12-22T23:28:56.4030000Z in the database
            // replace 4 letter with -
            incoming_date = incoming_date.Remove(4, 1).Insert(4, "-");
            // replace 7 letter with -
            incoming_date = incoming_date.Remove(7, 1).Insert(7, "-");
            // replace 13 letter with :
            incoming_date = incoming_date.Remove(13, 1).Insert(13, ":");
            // replace 16 letter with :
            incoming_date = incoming_date.Remove(16, 1).Insert(16, ":");
            // replace 19 letter with .
            incoming_date = incoming_date.Remove(19, 1).Insert(19, ".");

            return incoming_date;
        }

        /// <summary>
        /// Takes a time from the webAPI reference that is missing the number of milliseconds. Or from the database.
        /// It will pad it out with 0's out to a total of 29 characters.
        /// </summary>
        /// <param name="incoming_date"></param>
        /// <returns></returns>
        public string fixDateTimeToDatabase(string incoming_date)
        {
            //29 charaters expected
            int length = 29;
            // Remove the Z if it is there
            if (incoming_date.Contains("Z"))
            {
                // Padding happens only when a Z was present. Input without Z comes back unchanged.
                incoming_date = incoming_date.Replace("Z", "");
                if (incoming_date.Length < length)
                { //fill with missing 0's
                    // Example: "2017-12-22T23:28:56.403Z" becomes 23 characters without the Z, so
                    // 6 zeros are appended to give "2017-12-22T23:28:56.403000000".
                    for (int missing = length - incoming_date.Length, i = 0; i < missing; i++)
                    {
                        incoming_date = incoming_date + "0";
                    }
                }
            }

            return incoming_date;
        }

        /// <summary>
        /// CCOM is pretty odd in that it wants the Z, but the milliseconds to never contain any trailing 0's
        /// the database is stupid in that it will round it up to the nearest ten-thousandth no matter what. Then
        /// any 0 at the end just appears to be a trailing 0. Will work on timezone offsets as well but thats currently
        /// not being used.
        /// </summary>
        /// <param name="incoming_date"></param>
        public string fixTrailingZeroesAndAddZ(string incoming_date)
        {
            // If there are trailing 0's then it will remove them.
            if (incoming_date.EndsWith("0"))
            {
                // Example: "2017-12-22T23:28:56.4030000" becomes "2017-12-22T23:28:56.403".
                char[] trimChars = { '0' };
                incoming_date = incoming_date.TrimEnd(trimChars);
            }

            // If it ends in a period, it will remove it entirely.
            if (incoming_date.EndsWith("."))
            {
                // This assumes the period sits at index 19, so only the 19-character date-time
                // remains.
                incoming_date = incoming_date.Remove(19);
            }

            // The Z is always appended, even if the input already ends in one.
            incoming_date = incoming_date + "Z";

            return incoming_date;
        }

    }

}
