using System;

namespace ProcessLayerDef.Connection
{
    /// <summary>
    /// Stores Parameters to Connect To Third Party API's
    /// </summary>
    public class APIConnectionParams
    {
        /// <summary>
        /// The defaults mean "not yet connected": code "0" and text "Failed" stay in place until a
        /// call succeeds and overwrites them.
        /// </summary>
        public string username = String.Empty;
        public string password = "0";
        public string MessageCode = "0";
        public string MessageText = "Failed";
    }
}
