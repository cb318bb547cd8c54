using System;
using System.Security.Policy;

namespace eacDefinitions
{
    /// <summary>
    /// eacObject is used for notation for devices
    /// generally meant to hold information for a particular device
    /// </summary>
    public class eacObject
    {
        /// <summary>
        /// alias is an enterprise assigned name for the device
        /// </summary>
        public string ALIAS;
        /// <summary>
        /// Entid is the enteprise id that contains the device
        /// zero is valid if device not asigned to eac enterprise
        /// </summary>
        public string ENTID;
        /// <summary>
        /// uuid is the physical UUID asigned to the device (if any)
        /// usually only applies to things on the ENTERPRIZE_OPERATIONS
        /// level
        /// </summary>
        public string UUID;
        /// <summary>
        /// motherboard serial number of a device (generally register for any devices connected to MQTT
        /// </summary>
        public string MOTHERBOARD_SERIAL;
        /// <summary>
        /// if device uses ONPREM system or the cloud for stuff
        /// </summary>
        public bool ONPREM;
        /// <summary>
        ///  constructor for eacObject.. an object for locating 
        /// </summary>
        /// <param name="alias"></param>
        /// <param name="enterprise_id"></param>
        /// <param name="uuid"></param>
        /// <param name="motherboard_serial"></param>
        /// <param name="onPrem"></param>
        public eacObject(string alias, String enterprise_id, string uuid, string motherboard_serial = "", bool onPrem = false)
        {
            ALIAS = alias;
            ENTID = enterprise_id;
            UUID = uuid;
            MOTHERBOARD_SERIAL = motherboard_serial;
            ONPREM = onPrem;
        }

    }
}
