/*
 * Holds calibrator settings on top of Mci. They are a primary address and an XSL directory, shown
 * as categorized property-grid fields, plus a virtual firmware download meant to be overridden.
 */
using System.Windows.Forms;
using System.ComponentModel;




namespace CalreLin
{
    public class Calibration : Mci
    {
        int _CalibratorPrimaryAddress;
        string _XslDirectory;

		/// <summary>
		/// This base version returns eStatus.None and assigns neither ref argument.
		/// </summary>
		public virtual Mci.eStatus DownloadFirmware(string LogPath, string FirmwarePath, ref string FirmwareVersion, ref string Message)  
		{
			return Mci.eStatus.None;
		}

		#region Properties
            [Category("Calibrator")]
            public int CalibratorPrimaryAddress
            {
                  get { return _CalibratorPrimaryAddress; }
                  set { _CalibratorPrimaryAddress = value; }
            }
            [Category("XML")]
            public string XslDirectory
            {
                  get { return _XslDirectory; }
                  set { _XslDirectory = value; }
            }

		#endregion
	}
}
