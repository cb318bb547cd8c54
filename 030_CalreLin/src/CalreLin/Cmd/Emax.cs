using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace CalreLin.Cmd
{
    /// <summary>
    /// Commands for the Emax module: same shared helpers, addressed to the Emax module.
    /// </summary>
    public class Emax : IDisposable
    {

        #region IDisposable Members

        // Summary:
        //     Initializes a new instance of the CalreLin.Cmd.Emax class.
        public Emax()
        {
        }
        private void InitializeComponent()
        {
        }

        // Summary:
        //     Releases the unmanaged resources used by CalreLin.Cmd.Emax and optionally
        //     releases the managed resources.
        //
        // Parameters:
        //   disposing:
        //     true to release both managed and unmanaged resources; false to release only
        //     unmanaged resources.
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) // Emax
        {
        }

        // Summary:
        //     Releases all resources used by the CalreLin.Cmd.Emax.
        public void Dispose()  // Emax
        {
            // Finalization is suppressed after the explicit dispose so a derived finalizer does
            // not run twice.
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion

        #region Commands

        #region Firmware_Data

        // Summary:
        //     Executes the firmware data command.
        //
        // Parameters:
        //   firmwareData:
        //     A T_MCI_NET_FIRMWARE_DATA instance of data.
        //
        // Returns:
        //     true if the executed command was a success; otherwise false.
        [return: MarshalAs(UnmanagedType.U1)]
        unsafe public static bool FirmwareData(T_MCI_NET_FIRMWARE_DATA firmwareData)
        {
            // Only the module address differs from the battery version of this command.
            return (CalreLin.Cmd.Module.FirmwareData(eCmdModuleAddress.CMD_EMAX_MODULE_ADDR, firmwareData));
        }
        #endregion

        #region Hardware_Data

        // Summary:
        //     Executes the hardware data command.
        //
        // Parameters:
        //   hardwareData:
        //     A T_MCI_NET_HARDWARE_DATA instance of data.
        //
        // Returns:
        //     true if the executed command was a success; otherwise false.
        [return: MarshalAs(UnmanagedType.U1)]
        unsafe public static bool HardwareData(T_MCI_NET_HARDWARE_DATA hardwareData)
        {
            // Only the module address differs from the battery version of this command.
            return (CalreLin.Cmd.Module.HardwareData(eCmdModuleAddress.CMD_EMAX_MODULE_ADDR, hardwareData));
        }
        #endregion

        #endregion
    }

}
