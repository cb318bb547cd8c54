using System;

namespace CalreLin
{
    /// <summary>
    /// Loading, calibration and validation of the EMax board, and its self test. The board answers through the on-line
    /// driver; a calibrator (CalibratorPrimaryAddress) is not driven here.
    /// </summary>
    public partial class EMaxCalibration
    {
        /// <summary>Self test of the EMax board: captures its channels and writes the result to FilePath (a full file name).</summary>
        public Mci.eStatus SelfTest(string FilePath, long Voltage, ref string Message)
        {
            using (OnLine online = new OnLine())
            {
                return online.SelfTest(FilePath, ref Message) == (short)Test.eCaptureStatus.Complete ? Mci.eStatus.Complete : Mci.eStatus.NoResponse;
            }
        }

        /// <summary>Connects to the board and reports its firmware version.</summary>
        private Mci.eStatus Load(int DeviceNumber, string TesterSerialNumber, string BoardSerialNumber, uint BelmemexPoNumber, string LogPath,
                                 string FirmwarePath, ref string FirmwareVersion, ref string Message, CMciData.eEnvironment Environment)
        {
            T_MCI_NET_FIRMWARE_DATA firmware = new T_MCI_NET_FIRMWARE_DATA();
            if (!Cmd.Emax.FirmwareData(firmware))
            {
                Message = "The EMax board did not answer.";
                return Mci.eStatus.NoResponse;
            }
            FirmwareVersion = (firmware.usSoftwareVersion >> 8) + "." + (firmware.usSoftwareVersion & 0xff).ToString("00");
            return Mci.eStatus.Complete;
        }

        /// <summary>Runs the board's self test into FilePath + "EMaxCalibration.xml".</summary>
        private Mci.eStatus Calibrate(string TesterSerialNumber, string FilePath, int SignalSettlingTime, ref string Message, int Mode, bool PanelTest)
        {
            return SelfTest(FilePath + "EMaxCalibration.xml", 0, ref Message);
        }

        /// <summary>Runs the board's self test into FilePath + "EMaxValidation.xml".</summary>
        private Mci.eStatus Validate(string TesterSerialNumber, string FilePath, int SignalSettlingTime, ref string Message, CMciData.eEnvironment Environment, bool PanelTest)
        {
            return SelfTest(FilePath + "EMaxValidation.xml", 0, ref Message);
        }
    }
}
