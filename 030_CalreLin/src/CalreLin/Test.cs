/*
 * Defines the abstract Test base on top of Mci, which a derived class completes by supplying
 * MciData, along with small COM-visible and property-grid data classes. The constructor passes the
 * tester serial number to Mci, fills default log and device-control settings, then raises
 * g_TestConstructed. Settings are edited through MCI.PropertyPage, whose grid reads the Category,
 * Browsable, ReadOnly and Description attributes on each property. USB enable and disable both go
 * through one virtual method, and system data is built by appending computer text, then tester
 * text. The T_MCI_NET_* classes carry the firmware and hardware fields taken by the Cmd command
 * wrappers.
 */
using System;
using System.ComponentModel;
using System.Net.NetworkInformation;
using System.Text;
using System.Windows.Forms;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.Versioning;
using System.Security.AccessControl;
using System.Security.Principal;

namespace CalreLin
{
    public abstract partial class Test : Mci
    {
        /// <summary>
        /// AC and DC start at 1, so a zero-valued ePowerType names neither member.
        /// </summary>
        public enum ePowerType : short { AC = 1, DC = 2 };
        public enum eTriggerCaptureType : short { immCapture, ZEROCAPTURE, TRIGCAPTURE };
        /// <summary>
        /// Numbering starts at 1, so default(eDataQuality) is 0 and matches no member; the
        /// constructor therefore sets Bad explicitly.
        /// </summary>
        public enum eDataQuality : short { Undetermined = 1, Good = 2, UnderReview = 3, Bad = 4 };

        private string _TestName;
        private eDataQuality _DataQuality;
        private eCaptureStatus _CaptureStatus;
        private bool _TestLogOn;
        private string _TestLogName;
        private int _NumberOfTestLogs;
        private bool _DeviceControlOn;
        private string _DevconPath;
        private int _DevconTimeout;

        private int m_StartClock;
        #region Public Methods

        /// <summary>
        /// Mci is constructed first with the serial number; the body then sets defaults, so a test
        /// starts as Bad quality with NoResponse until something sets DataQuality and
        /// CaptureStatus.
        /// </summary>
        public Test(String testerSerialNumber)
            : base(testerSerialNumber)
        {
            _TestName = "not available";
            _DataQuality = Test.eDataQuality.Bad;
            _CaptureStatus = Test.eCaptureStatus.NoResponse;
            _TestLogOn = true;
            _TestLogName = "";
            _NumberOfTestLogs = 5000;
            _DeviceControlOn = false;

            // Default executable path for device control; it can be replaced through DevconPath.
            _DevconPath = @"C:\Program Files\BelmeMex Corporation\MCEGold\MciRun\Devcon.exe";
            // 10000 ms is 10 seconds, matching the (mSec) description on DevconTimeout.
            _DevconTimeout = 10000;

            // Set last, after every field has its default, so the flag is raised only once
            // construction has got this far.
            g_TestConstructed = true;
        }

        /// <summary>
        /// U1 marshals the bool result as a single byte for interop callers.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public bool Properties(IWin32Window Owner) 
        {
            // The using block disposes the page once the modal ShowDialog returns; the method
            // returns true whatever the dialog outcome.
            using (MCI.PropertyPage p = new MCI.PropertyPage(this, "gunk.xml"))
            {
                p.ShowDialog(Owner);
            }
            return true;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Browsable(false) hides this from the property grid and ReadOnly(true) blocks grid edits;
        /// code can still set it through the setter.
        /// </summary>
        [Category("Test")]
        [Browsable(false)]
        [ReadOnly(true)]
        public String TestName
        {
            get { return _TestName; }
            set { _TestName = value; }
        }

        /// <summary>
        /// Same grid treatment as TestName: hidden and read-only in the grid, settable from code.
        /// </summary>
        [Browsable(false)]
        [ReadOnly(true)]
        [Category("Test")]
        public eDataQuality DataQuality
        {
            get { return _DataQuality; }
            set { _DataQuality = value; }
        }

        [ReadOnly(true)]
        [Category("Test")]
        [Browsable(false)]
        public eCaptureStatus CaptureStatus
        {
            get { return _CaptureStatus; }
            set { _CaptureStatus = value; }
        }

        [Category("Test Log")]
        public bool TestLogOn
        {
            get { return _TestLogOn; }
            set { _TestLogOn = value; }
        }

        [Category("Test Log")]
        public string TestLogName
        {
            get { return _TestLogName; }
            set { _TestLogName = value; }
        }
        
        [Category("Test Log")]
        public int NumberOfTestLogs
        {
            get { return _NumberOfTestLogs; }
            set { _NumberOfTestLogs = value; }
        }

        [Category("Device Control")]
        public bool DeviceControlOn
        {
            get { return _DeviceControlOn; }
            set { _DeviceControlOn = value; }
        }

        [Category("Device Control")]
        public string DevconPath
        {
            get { return _DevconPath; }
            set { _DevconPath = value; }
        }

        /// <summary>
        /// Description supplies the unit shown under the property in the grid.
        /// </summary>
        [Description("(mSec)")]
        [Category("Device Control")]
        public int DevconTimeout
        {
            get { return _DevconTimeout; }
            set { _DevconTimeout = value; }
        }
        #endregion

        #region Test
        /// <summary>
        /// Each concrete test returns a pointer to its own CMciData; callers need an unsafe context
        /// to use it.
        /// </summary>
        abstract unsafe public CMciData* MciData();

        /// <summary>
        /// Shared worker for EnableTesterUSB and DisableTesterUSB; this base ignores Message and
        /// enable and returns 1, so any real switching comes from overrides.
        /// </summary>
        virtual protected Int16 EnableDisableTesterUSB(ref String Message, [MarshalAs(UnmanagedType.U1)] Boolean enable)
        {
            return 1;
        }
        public enum eCaptureStatus : short { NoResponse, Complete, TerminatedByUser, TerminatedByApplication };
        #endregion

        #region TestClass
        /// <summary>
        /// Passes true to the shared virtual and hands its return value back unchanged.
        /// </summary>
        public virtual short EnableTesterUSB(ref String Message)
        {
            return (EnableDisableTesterUSB(ref Message, true));
        }

        public virtual short DisableTesterUSB(ref String Message)
        {
            return (EnableDisableTesterUSB(ref Message, false));
        }

        /// <summary>
        /// Copies g_UsbHandle into the ref argument and reports 1 unconditionally.
        /// </summary>
        public virtual unsafe short GetUsbHandle(ref UInt32 usbHandle)
        {
            usbHandle = g_UsbHandle;
            return 1;
        }

        public static String GetAssemblyDescription()
        {
            Assembly assembly;

            assembly = Assembly.GetExecutingAssembly();

            // Reads FileDescription from the Win32 version resource of the file this code's
            // assembly was loaded from, not the host process.
            return FileVersionInfo.GetVersionInfo(assembly.Location).FileDescription;
        }

        public String GetComputerNameW()
        {
            return Environment.MachineName;
        }

        public String GetUserNameW()
        {
            return Environment.UserName;
        }

        /// <summary>
        /// Appends rather than replaces: computer text goes in first, then tester text, each only
        /// if its gatherer succeeded. A failure in one does not stop the other; for example,
        /// computer data succeeding and tester data failing appends only the computer text and
        /// returns false.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public Boolean GetTestSystemData(ref String TestSystemData)
        {
            StringBuilder sbTester = null;
            StringBuilder sbComputer = null;
            // Starts true and is only ever cleared, so any single failure makes the whole call
            // false.
            Boolean success = true;

            sbComputer = new StringBuilder();
            sbTester = new StringBuilder();

            if (GetComputerData(ref sbComputer))
                TestSystemData += sbComputer.ToString();
            else
                success = false;

            if (GetTesterData(ref sbTester))
                TestSystemData += sbTester.ToString();
            else
                success = false;

            return success;
        }
        #endregion

        #region Log

        /// <summary>
        /// Builds a bare file name from the given test name, e.g. Run1 becomes Run1.xml; no
        /// directory is added.
        /// </summary>
        private String GetLogFileName(String TestName)
        {
            return TestName + ".xml";
        }
        #endregion

        /// <summary>
        /// GetTesterManifest runs first and g_AllBoardsOn is copied afterwards, so AllBoardsOn
        /// reflects the flag as it stands once the manifest call returns; the status passes through
        /// unchanged.
        /// </summary>
        public virtual Int16 GetTesterManifestWithStatus(string FileLocation, string FileName, ref String Message, ref bool AllBoardsOn)
        {
            Int16 status = GetTesterManifest(FileLocation, FileName, ref Message);
            AllBoardsOn = g_AllBoardsOn;
            return status;
        }
    }

    /// <summary>
    /// AutoDual makes COM generate a dual interface exposing this class's public members to both
    /// early- and late-bound clients.
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class TestClass
    {
        private int MyInt;
        private String _SimpleProperty;
        public TestClass()
        {
            _SimpleProperty = "Simple Property";
            MyInt = 42;
        }

        public String Simple_Property
        {
            get { return _SimpleProperty; }
            set { _SimpleProperty = value; }
        }

        public int Property_Block
        {
            get { return MyInt; }
            set { MyInt = value; }
        }
    }

    public class EmbedTestClass
    {
        private int MyInt;
        private String _SimpleProperty;
        /// <summary>
        /// Null until assigned; testClass and Property_TestClass both read and write this one
        /// field.
        /// </summary>
        private TestClass _TestClass;

        public EmbedTestClass()
        {
            _SimpleProperty = "Embed Simple Property";
            MyInt = 942;
        }

        public TestClass testClass
        {
            get { return _TestClass; }
            set { _TestClass = value; }
        }

        public String Simple_Property
        {
            get { return _SimpleProperty; }
            set { _SimpleProperty = value; }
        }

        public int int_Simple_Property
        {
            get { return MyInt; }
            set { MyInt = value; }
        }


        /// <summary>
        /// Category groups this accessor in the grid under Embedded Test Class, while testClass has
        /// no category but shares the same field.
        /// </summary>
        [Category("Embedded Test Class")]
        public TestClass Property_TestClass
        {
            get { return _TestClass; }
            set { _TestClass = value; }
        }
    }

    #region Product_Cls

    public class Product
    {
        public Product()
        {

        }
    }
    #endregion

    #region Options_Cls

    public class Options
    {
        private object _Object;

        /// <summary>
        /// Keeps the object whose properties the options page will edit, stored as given, including
        /// null.
        /// </summary>
        public Options(Object @object)
        {
            _Object = @object;
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public Boolean Properties() 
        {
            // Show opens the page modelessly and returns immediately, so true comes back while the
            // page may still be open.
            MCI.PropertyPage p = new MCI.PropertyPage(_Object, "MciOptions.xml");
            p.Show();
            return true;
        }
    }

    #endregion

    #region BatteryStatus_Cls

    public partial class BatteryStatus
    {
        public BatteryStatus()
        {
        }
    }

    #endregion

    #region MCI
    /// <summary>
    /// Wraps a single byte; the public field and TestProperty read and write the same value.
    /// </summary>
    public class T_MCI_NET_TEST_PROPERTY
    {
        public byte byteTestProperty;

        public byte TestProperty
        {
            get { return byteTestProperty; }
            set { byteTestProperty = value; }
        }

        public T_MCI_NET_TEST_PROPERTY()
        {
        }
    }

    /// <summary>
    /// Plain holder for flash header values; every member starts at its default, 0 or null, until
    /// set.
    /// </summary>
    public class T_MCI_NET_FLASH_HEADER
    {
        private byte byteVersion;
        private String szUser;
        private uint ulTime;
        private uint ulCount;

        public byte byteVersionNumber
        {
            get { return byteVersion; }
            set { byteVersion = value; }
        }

        public String szUserID
        {
            get { return szUser; }
            set { szUser = value; }
        }

        public uint ulTimeStamp
        {
            get { return ulTime; }
            set { ulTime = value; }
        }

        public uint ulFlashCount
        {
            get { return ulCount; }
            set { ulCount = value; }
        }
    }

    /// <summary>
    /// Firmware data passed to the Cmd FirmwareData wrappers. The ReadOnly members are locked in
    /// the grid but settable in code, and PasswordPropertyText masks strPassword in the grid.
    /// </summary>
    public class T_MCI_NET_FIRMWARE_DATA
    {
        private byte byteLock;
        private String strPasword;
        private UInt16 usVersion;
        private String szModuleNameD;
        private String szDateD;
        private String szTimeD;
        private UInt16 usCompilerV;
        private byte byteMemoryM;

        public byte byteLockByte
        {
            get { return byteLock; }
            set { byteLock = value; }
        }

        [PasswordPropertyText(true)]
        public String strPassword
        {
            get { return strPasword; }
            set { strPasword = value; }
        }

        [ReadOnly(true)]
        [Category("Read Only Properties")]
        public UInt16 usSoftwareVersion
        {
            get { return usVersion; }
            set { usVersion = value; }
        }

        [ReadOnly(true)]
        [Category("Read Only Properties")]
        public String szModuleName
        {
            get { return szModuleNameD; }
            set { szModuleNameD = value; }
        }

        [ReadOnly(true)]
        [Category("Read Only Properties")]
        public String szDate
        {
            get { return szDateD; }
            set { szDateD = value; }
        }

        [Category("Read Only Properties")]
        [ReadOnly(true)]
        public String szTime
        {
            get { return szTimeD; }
            set { szTimeD = value; }
        }

        [Category("Read Only Properties")]
        [ReadOnly(true)]
        public UInt16 usCompilerVersion
        {
            get { return usCompilerV; }
            set { usCompilerV = value; }
        }

        [ReadOnly(true)]
        [Category("Read Only Properties")]
        public byte byteMemoryModel
        {
            get { return byteMemoryM; }
            set { byteMemoryM = value; }
        }

        public T_MCI_NET_FIRMWARE_DATA()
        {
        }
    }

    /// <summary>
    /// Hardware data passed to the Cmd HardwareData wrappers. The public field tsTestProperty and
    /// the TestProperty property share one object, and it and tsFlashHeader start null, so both
    /// must be assigned before their members are used.
    /// </summary>
    [Category("Hardware Data")]
    [Description("The title of the log data.")]
    public class T_MCI_NET_HARDWARE_DATA
    {
        [Category("Test Property")]
        public T_MCI_NET_TEST_PROPERTY tsTestProperty;

        private T_MCI_NET_FLASH_HEADER tsFlashHead;
        private String szProductS;
        private String szSerialNumberS;
        private UInt16 usBCDV;
        private byte byteBurnInS;
        private uint ulBurnInTime;

        public T_MCI_NET_TEST_PROPERTY TestProperty
        {
            get { return tsTestProperty; }
            set { tsTestProperty = value; }
        }

        public T_MCI_NET_FLASH_HEADER tsFlashHeader
        {
            get { return tsFlashHead; }
            set { tsFlashHead = value; }
        }

        [Description("Product String (MCEMax or EMax or MCE).")]
        public String szProductStr
        {
            get { return szProductS; }
            set { szProductS = value; }
        }

        [Description("Serial Number string (identifier).")]
        public String szSerialNumberStr
        {
            get { return szSerialNumberS; }
            set { szSerialNumberS = value; }
        }

        [Description("")]
        public UInt16 usBCDVersion
        {
            get { return usBCDV; }
            set { usBCDV = value; }
        }
        [Description("")]
        public byte byteBurnInStatus
        {
            get { return byteBurnInS; }
            set { byteBurnInS = value; }
        }
        [Description("")]
        public uint ulBurnInTimeStamp
        {
            get { return ulBurnInTime; }
            set { ulBurnInTime = value; }
        }

    }
    #endregion
}
