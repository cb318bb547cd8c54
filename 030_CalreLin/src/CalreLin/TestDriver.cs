/*
 * Manages the tester's USB connection through a static handle shared by all Test objects, and
 * writes an XML manifest of the computer and each module board. It also builds an XML test log in
 * memory. StartLogging creates the buffer and the node stack. StartLogNode, LogData and
 * FinishLogNode then append indented lines, and FinishLogging closes the remaining nodes, writes
 * the file and drops the buffer. When logging is off or was never started the buffer is null, so
 * the log calls return 0 and write nothing.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Security;
using System.Text;

namespace CalreLin
{
    /// <summary>
    /// The tester connection, the manifest and the XML test log that OnLine and OffLine share.
    /// </summary>
    public abstract partial class Test
    {
        // Driver globals: a test object has been built; the open USB handle; every board answered the last manifest.
        internal static bool g_TestConstructed;
        /// <summary>
        /// Static, so every Test instance uses the same connection; closing it sets the handle to
        /// 0.
        /// </summary>
        internal static uint g_UsbHandle;
        /// <summary>
        /// Set by each GetTesterManifest call.
        /// </summary>
        internal static bool g_AllBoardsOn;

        private StringBuilder m_LogBuffer;
        private string m_LogFileName;
        /// <summary>
        /// The nodes still open. The stack depth sets the indentation, two spaces per level.
        /// </summary>
        private Stack<XmlStartFinishNode> m_LogNodes;

        /// <summary>
        /// Opens the USB connection to the tester when it is not open; false with the driver's message when no tester answers.
        /// </summary>
        protected bool ConnectTester(ref string Message)
        {
            string message = "";
            // On success Message is left unchanged; on failure the driver's message is copied into
            // it.
            if (CMciUsb.Open(ref g_UsbHandle, ref message)) return true;
            Message = message;
            return false;
        }

        /// <summary>Enable opens the USB connection (1 = connected); disable closes it. OnLine and OffLine switch the USB with it.</summary>
        protected short SwitchTesterUSB(ref string Message, bool enable)
        {
            if (enable)
                return (short)(ConnectTester(ref Message) ? 1 : 0);
            // Disabling always reports 1 and clears the handle.
            CMciUsb.Close(g_UsbHandle);
            g_UsbHandle = 0;
            return 1;
        }

        /// <summary>
        /// Writes FileLocation + FileName + ".xml": the computer, then each module's hardware and firmware data.
        /// Returns eCaptureStatus Complete when every board answered, NoResponse otherwise.
        /// </summary>
        public virtual short GetTesterManifest(string FileLocation, string FileName, ref string Message)
        {
            StringBuilder manifest = new StringBuilder();
            manifest.Append("<?xml version=\"1.0\" encoding=\"utf-8\"?>\r\n<TesterManifest>\r\n");
            GetComputerData(ref manifest);
            // Because && short-circuits, a failed connection skips the board queries: the file
            // then holds only the Computer node, and the result is NoResponse.
            g_AllBoardsOn = ConnectTester(ref Message) && GetTesterData(ref manifest);
            manifest.Append("</TesterManifest>\r\n");
            // The file is overwritten on every call, and a write failure throws to the caller.
            File.WriteAllText(FileLocation + FileName + ".xml", manifest.ToString());
            return (short)(g_AllBoardsOn ? eCaptureStatus.Complete : eCaptureStatus.NoResponse);
        }

        protected bool GetComputerData(ref StringBuilder data)
        {
            data.Append("  <Computer>\r\n");
            // Escape replaces XML special characters, for example "A&B" becomes "A&amp;B".
            data.Append("    <ComputerName>" + SecurityElement.Escape(GetComputerNameW()) + "</ComputerName>\r\n");
            data.Append("    <UserName>" + SecurityElement.Escape(GetUserNameW()) + "</UserName>\r\n");
            data.Append("    <OSVersion>" + SecurityElement.Escape(Environment.OSVersion.ToString()) + "</OSVersion>\r\n");
            // Uses the version of the assembly that defines the concrete OnLine or OffLine type.
            data.Append("    <Driver>" + SecurityElement.Escape(GetType().Assembly.GetName().Version.ToString()) + "</Driver>\r\n");
            data.Append("  </Computer>\r\n");
            return true;
        }

        /// <summary>Appends one Module node per board (EMax, power, MCE, RTG, switch); false when a board does not answer.</summary>
        protected bool GetTesterData(ref StringBuilder data)
        {
            bool allBoards = true;
            // Queries each eCmdModuleAddress value in turn and keeps going after a board fails, so
            // every module gets a Module node.
            foreach (eCmdModuleAddress address in Enum.GetValues(typeof(eCmdModuleAddress)))
            {
                string product = "", serial = "", moduleName = "", date = "", time = "";
                ushort bcd = 0, version = 0;
                bool hardware = c_MciCmd_Module.HardwareData(g_UsbHandle, address, ref product, ref serial, ref bcd);
                bool firmware = c_MciCmd_Module.FirmwareData(g_UsbHandle, address, ref version, ref moduleName, ref date, ref time);
                // Once any board fails to answer, allBoards stays false.
                allBoards &= hardware && firmware;
                // The On attribute is bool.ToString, so it reads "True" or "False".
                data.Append("  <Module Address=\"" + (short)address + "\" On=\"" + (hardware && firmware) + "\">\r\n");
                data.Append("    <szProductStr>" + SecurityElement.Escape(product) + "</szProductStr>\r\n");
                data.Append("    <szSerialNumberStr>" + SecurityElement.Escape(serial) + "</szSerialNumberStr>\r\n");
                data.Append("    <usBCDVersion>" + bcd + "</usBCDVersion>\r\n");
                data.Append("    <szModuleName>" + SecurityElement.Escape(moduleName) + "</szModuleName>\r\n");
                data.Append("    <usSoftwareVersion>" + version + "</usSoftwareVersion>\r\n");
                data.Append("    <szDate>" + SecurityElement.Escape(date) + "</szDate>\r\n");
                data.Append("  </Module>\r\n");
            }
            return allBoards;
        }

        #region Test log
        /// <summary>
        /// Starts the XML test log FilePath + TestName + ".xml" (written by FinishLogging) when TestLogOn; always true.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public bool StartLogging(string FilePath, string TestName, string AssetName = "", string AssetLocation = "", string AssetUUID = "", string AssetOrgSite = "")
        {
            // TestLogName is set even when logging is off.
            TestLogName = TestName;
            if (!TestLogOn) return true;
            // Joined by concatenation, so FilePath must already end with a separator.
            m_LogFileName = FilePath + GetLogFileName(TestName);
            m_LogBuffer = new StringBuilder();
            m_LogNodes = new Stack<XmlStartFinishNode>();
            m_LogBuffer.Append("<?xml version=\"1.0\" encoding=\"utf-8\"?>\r\n");
            // The root node stays open; FinishLogging closes it.
            StartLogNode("TestLog");
            LogData("TestName", TestName);
            LogData("Date", DateTime.Now.ToString("s"));
            LogData("TesterSerialNumber", TesterSerialNumber);
            LogData("AssetName", AssetName);
            LogData("AssetLocation", AssetLocation);
            LogData("AssetUUID", AssetUUID);
            LogData("AssetOrgSite", AssetOrgSite);
            return true;
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public bool FinishLogging()
        {
            // Returns true when no log is open. Otherwise it closes the open nodes from the
            // innermost outward before writing.
            if (m_LogBuffer == null) return true;
            while (m_LogNodes.Count > 0) FinishLogNode(m_LogNodes.Peek().m_NodeName);
            try
            {
                // A failed write returns false. In both cases the finally block drops the buffer,
                // so a later call returns true and writes nothing.
                File.WriteAllText(m_LogFileName, m_LogBuffer.ToString());
            }
            catch (Exception)
            {
                return false;
            }
            finally
            {
                m_LogBuffer = null;
            }
            return true;
        }

        public short StartLogNode(string NodeName)
        {
            if (m_LogBuffer == null) return 0;
            XmlStartFinishNode node = new XmlStartFinishNode();
            node.m_NodeName = NodeName;
            // The indent is saved with the node so its closing tag lines up with the opening tag.
            // For example, Cycle opened under TestLog sees a count of 1 and gets 2 spaces.
            node.m_Buffer = new StringBuilder(new string(' ', 2 * m_LogNodes.Count));
            m_LogBuffer.Append(node.m_Buffer).Append("<" + NodeName + ">\r\n");
            m_LogNodes.Push(node);
            return 1;
        }

        public short LogData(string Tag, string Data)
        {
            if (m_LogBuffer == null) return 0;
            // Data is indented one level below its node, for example Number inside Cycle sees a
            // count of 2 and gets 4 spaces. Null data is written as an empty element.
            m_LogBuffer.Append(new string(' ', 2 * m_LogNodes.Count))
                       .Append("<" + Tag + ">" + SecurityElement.Escape(Data ?? "") + "</" + Tag + ">\r\n");
            return 1;
        }

        public short FinishLogNode(string NodeName)
        {
            // Pops and closes the innermost open node under its stored name, whatever NodeName is
            // passed.
            if (m_LogBuffer == null || m_LogNodes.Count == 0) return 0;
            using (XmlStartFinishNode node = m_LogNodes.Pop())
            {
                m_LogBuffer.Append(node.m_Buffer).Append("</" + node.m_NodeName + ">\r\n");
            }
            return 1;
        }
        #endregion
    }
}
