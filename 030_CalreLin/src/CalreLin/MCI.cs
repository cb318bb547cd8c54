using System;
using System.Runtime.InteropServices;
using CalreLin;
using Util;
using System.ComponentModel;

namespace CalreLin
{
    /// <summary>
    /// MCI Class. Parent class for all applications that use the
    /// libMcDriverStandardDotNet_2_4.DLL library.
    /// Class includes user properties and library interface
    /// common to all derived classes.
    /// </summary>
    public class Mci
    {
        /// <summary>
        /// userID must not be null, because Length is read on it. Longer IDs keep their first five
        /// characters, so "ABCDEFG" is stored as "ABCDE". The caller's variable is never written
        /// back.
        /// </summary>
        public Mci(string testerSerialNumber, ref string userID)
        {
            _TesterSerialNumber = testerSerialNumber;
            this._UserID = userID;

            if (_UserID.Length > 5)
                _UserID = _UserID.Substring(0, 5);
        }
        /// <summary>
        /// Starts with an empty user ID instead of null, so code reading UserID does not have to
        /// check for null.
        /// </summary>
        public Mci(string testerSerialNumber)
        {
            _TesterSerialNumber = testerSerialNumber;
            _UserID = "";
        }
        public Mci()
        {
            _TesterSerialNumber = "";
            _UserID = "";
        }
        /// <summary>
        /// Stored as short. NoResponse is explicitly 0, so a zeroed status reads as NoResponse.
        /// </summary>
        public enum eStatus : short {
        NoResponse = 0,
        Complete,           // test has completed
        TerminatedByUser,   // test has stopped at user request.
        TerminatedByApplication,          // test has stopped because of application command.
        InProgress,         // test is in progress
        None,
            } //Define all the legal states
        #region String conversion.
        /// <summary>
        /// Converts a standard string to a Unicode string.
        /// This function is picky about the types of the variables. Hence, they are each overloaded for
        /// each combination.
        /// These arguments are pointers.
        /// </summary>
        /// <param name="os"></param>
        /// <returns></returns>
        unsafe public static string StandardStringToString(std.ar* os /* string type used be libMcDriver */)
        {
            char* szUniString = ((char*)os);
            // If the int at byte offset 20 is above 7, the first four bytes hold a pointer to the
            // text; otherwise the text starts at the object itself. Reading that pointer as an int
            // assumes a 32-bit process.
            if (7 < (*(int*)((byte*)os + 20)))
            {
                szUniString = (char*)(*(int*)os);
            }
            // Reads UTF-16 up to the first null character, so any text after an embedded null is
            // dropped.
            return Marshal.PtrToStringUni((System.IntPtr)szUniString);
        }
        /// <summary>
        /// Converts a standard string to a Unicode string.
        /// This function is picky about the types of the variables. Hence, they are each overloaded for
        /// each combination.
        /// </summary>
        /// <param name="os"></param>
        /// <returns></returns>
        unsafe public static string StandardStringToString(std.at* os /* string type used be libMcDriver */)
        {
            sbyte* szUniString = ((sbyte*)os);
            // Same layout as the wide overload, but the limit is 15 because each character here is
            // one byte.
            if (15 < (*(int*)((byte*)os + 20)))
            {
                szUniString = (sbyte*)(*(int*)os);
            }
            // Decoded with the system ANSI code page, not UTF-16.
            return Marshal.PtrToStringAnsi((System.IntPtr)szUniString);
        }
        #endregion

        #region Public Mci APIs
        /// <summary>
        /// Only records the handle and sets the flag in DLLItf for the driver to pick up. It opens
        /// no connection and always returns 1.
        /// </summary>
        public virtual short ShareUsbConnection(uint usbHandle)
        {
            DLLItf.gsFakeUsbBool = true;
            DLLItf.gsFakeUsbHandle = usbHandle;
            return 1;
        }
        public enum eAssemblyActivityResult : short
        {
            Fail = 0,
            Pass = 1,
            Cancel = 2,
        }
        public bool GetModuleSerialNumbers(ref string[,] ModuleSerialNumbers)
        {
            return false;
        }
        /// <summary>
        /// The module addresses are constants: EMax 32, Power 34, MCE 36, RTG 38, Switch 40.
        /// </summary>
        public short GetEMaxAddress()
        {
            return 32;
        }
        public short GetPowerAddress()
        {
            return 34;
        }
        unsafe public short GetMCEAddress(short* Address)
        {
            return 36;
        }
        unsafe public short GetSwitchAddress(short* Address)
        {
            return 40;
        }
        unsafe public short GetRTGAddress(short* Address)
        {
            return 38;
        }
        virtual public short GetModuleInfo(
            short ModuleAddress,
            ref string SerialNumber,
            ref string FirmwareVersion,
            ref string FirwareDate,
            ref string HardwareVersion,
            ref string HardwareDate,
            ref string CalibrationUser,
            ref string CalibrationDate,
            ref string Message)
        {
            return 0;
        }
        #endregion
        #region Properties
        /// <summary>
        /// Read-only and hidden in a property grid, so it can only be changed in code. The setter
        /// does not apply the five-character limit that the constructor enforces.
        /// </summary>
        [CategoryAttribute("MCI"),
        ReadOnlyAttribute(true),
        Browsable(false)]
        public string UserID
        {
            get
            {
                return this._UserID;
            }
            set
            {
                _UserID = value;
            }
        }
        [CategoryAttribute("MCI"),
        ReadOnlyAttribute(true),
        BrowsableAttribute(false)]
        public string TesterSerialNumber
        {
            get
            {
                return _TesterSerialNumber;
            }
            set
            {
                _TesterSerialNumber = value;
            }
        }
        [CategoryAttribute("_Properties")]
        public string PropertiesName
        {
            get
            {
                return _PropertiesName;
            }
            set
            {
                _PropertiesName = value;
            }
        }
        #endregion
        #region Private Variables
        private string _PropertiesName;
        private string _TesterSerialNumber;
        private string _UserID;
        #endregion

    }
}
