/*
 * Two static queries fill a given data object with one module's identity. FirmwareData supplies
 * the software version, module name and build date and time; HardwareData supplies the product
 * string, serial number and BCD version. Each first opens the shared USB handle Test.g_UsbHandle,
 * then sends the command to the given module address. The object's fields are written only when
 * both steps succeed; otherwise false is returned and the fields are left untouched.
 */
using System.Runtime.InteropServices;

namespace CalreLin.Cmd
{
    /// <summary>The identity commands every tester module answers, by module address.</summary>
    public partial class Module
    {
        /// <summary>
        /// U1 marshals the result as a one-byte bool for native callers.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public static bool FirmwareData(eCmdModuleAddress address, T_MCI_NET_FIRMWARE_DATA firmwareData)
        {
            string message = "", name = "", date = "", time = "";
            ushort version = 0;
            if (!CMciUsb.Open(ref Test.g_UsbHandle, ref message) ||
                !c_MciCmd_Module.FirmwareData(Test.g_UsbHandle, address, ref version, ref name, ref date, ref time))
                return false;
            firmwareData.usSoftwareVersion = version;
            firmwareData.szModuleName = name;
            firmwareData.szDate = date;
            firmwareData.szTime = time;
            return true;
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public static bool HardwareData(eCmdModuleAddress address, T_MCI_NET_HARDWARE_DATA hardwareData)
        {
            string message = "", product = "", serial = "";
            ushort bcd = 0;
            if (!CMciUsb.Open(ref Test.g_UsbHandle, ref message) ||
                !c_MciCmd_Module.HardwareData(Test.g_UsbHandle, address, ref product, ref serial, ref bcd))
                return false;
            hardwareData.szProductStr = product;
            hardwareData.szSerialNumberStr = serial;
            hardwareData.usBCDVersion = bcd;
            return true;
        }
    }
}
