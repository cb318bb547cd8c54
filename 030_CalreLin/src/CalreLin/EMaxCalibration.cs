/*
 * Wraps the inherited Load, Calibrate and Validate methods with one public entry point per target:
 * board, tester or MTap. Each wrapper fixes the arguments that tell the base method which target
 * it is driving. Load and Validate receive a CMciData.eEnvironment value, while Calibrate receives
 * an integer selector and a panel-test flag. The tester and MTap calibrate wrappers first write
 * the DC offset option into the static Module1.DC_OFFSET_FIX_Active. That setting is therefore
 * shared across the process and stays in effect for later calls, including CalibrateBoard, which
 * never resets it. CancelActivity signals a running operation through the shared
 * Module1._pDataOnLine structure.
 */
using System.ComponentModel;
using MCI;
using System.Windows.Forms;
using belmemex.util;

namespace CalreLin
{
    public partial class EMaxCalibration : Calibration
    {
        #region Declaration Section

        public string _UserID;
        IWin32Window _OwnerWindow;
        #endregion

        #region Initialization Section
        #endregion

        #region Event Handling Section
        #endregion

        #region Private Method Section
        #endregion

        #region Public Method Section
        [Category("Window Control")]
        public IWin32Window OwnerWindow
        {
            get
            {
                return _OwnerWindow;
            }
            set
            {
                _OwnerWindow = value;
            }
        }

        unsafe public Mci.eStatus LoadBoard(int DeviceNumber, string BoardSerialNumber, uint BelmemexPoNumber, string LogPath, string FirmwarePath, ref string FirmwareVersion, ref string Message)
        {
            // The board load passes its device number and the literal "Prod" in the tester-serial
            // position, while LoadTester passes device 0 and the real tester serial.
            return Load(DeviceNumber, "Prod", BoardSerialNumber, BelmemexPoNumber, LogPath, FirmwarePath, ref FirmwareVersion, ref Message, CMciData.eEnvironment.PRODUCTION);
        }
        unsafe public Mci.eStatus LoadTester(string TesterSerialNumber, string BoardSerialNumber, uint BelmemexPoNumber, string LogPath, string FirmwarePath, ref string FirmwareVersion, ref string Message)
        {
            return Load(0, TesterSerialNumber, BoardSerialNumber, BelmemexPoNumber, LogPath, FirmwarePath, ref FirmwareVersion, ref Message, CMciData.eEnvironment.TESTER);
        }
        unsafe public Mci.eStatus CalibrateBoard(string FilePath, int SignalSettlingTime, ref string Message)
        {
            // Board calibration passes an empty tester serial, selector 0 and no panel test; the
            // tester wrapper uses selector 1 and the MTap wrapper selector 2.
            return Calibrate("", FilePath, SignalSettlingTime, ref Message, 0, false);
        }
        unsafe public Mci.eStatus CalibrateTester(string TesterSerialNumber, string FilePath, int SignalSettlingTime, bool _DC_OFFSET_FIX_Active, ref string Message)
        {            
            // Assigned before Calibrate runs so the base code sees the new value; the value
            // persists after the call returns.
            Module1.DC_OFFSET_FIX_Active = _DC_OFFSET_FIX_Active;
            return Calibrate(TesterSerialNumber, FilePath, SignalSettlingTime, ref Message, 1, false);            
        }
        
        unsafe public Mci.eStatus CalibrateMTap(string TesterSerialNumber, string FilePath, int SignalSettlingTime, bool _DC_OFFSET_FIX_Active, bool PanelTest, ref string Message)
        {
            Module1.DC_OFFSET_FIX_Active = _DC_OFFSET_FIX_Active;
            return Calibrate(TesterSerialNumber, FilePath, SignalSettlingTime, ref Message, 2, PanelTest);
        }

        unsafe public Mci.eStatus ValidateMTap(string TesterSerialNumber, string FilePath, int SignalSettlingTime, bool PanelTest, ref string Message)
        {
            return Validate(TesterSerialNumber, FilePath, SignalSettlingTime, ref Message, CMciData.eEnvironment.MTAP, PanelTest);
        }

        unsafe public Mci.eStatus ValidateBoard(string TesterSerialNumber, string FilePath, int SignalSettlingTime, ref string Message)
        {
            return Validate(TesterSerialNumber, FilePath, SignalSettlingTime, ref Message, CMciData.eEnvironment.PRODUCTION, false);
        }

        public Mci.eStatus ValidateTester(string TesterSerialNumber, string FilePath, int SignalSettlingTime, ref string Message)
        {
            return Validate(TesterSerialNumber, FilePath, SignalSettlingTime, ref Message, CMciData.eEnvironment.TESTER, false);
        }

        unsafe public Mci.eStatus CancelActivity()
        {
            // Writes two cancel flags through an unmanaged pointer, so the pointer must already be
            // valid. The method reports Complete at once and does not wait for the running
            // activity to stop.
            Module1._pDataOnLine->Cancelled = 1;            
            Module1._pDataOnLine->MCIThreadCancelled = 1;

            return Mci.eStatus.Complete;
        }
        #endregion
    }
}
