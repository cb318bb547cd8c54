Option Explicit On
Imports System.IO
Imports System.Security.Principal
Imports System.Management
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.DirectoryServices
Imports System.Math

''' <summary>
''' Installer helpers used through an instance. Most checks read the registry, files or WMI and turn
''' errors into False, "", -1 or Nothing, so a failed check and an absent item look the same. The
''' path fields at the end of the class are set when an instance is created.
''' </summary>
Public Class installations
    'used to add uninstall key to registry
    Private uninstallRegPath As String = "SOFTWARE" & Path.DirectorySeparatorChar & "Microsoft" _
        & Path.DirectorySeparatorChar & "Windows" & Path.DirectorySeparatorChar & "CurrentVersion" _
        & Path.DirectorySeparatorChar & "Uninstall"
    Private ExpressInstanceName As String = "MCEGold_EE"
    ''' <summary>
    ''' Index passed to GetSystemMetrics in getOSInformation to tell Server 2003 R2 from plain 2003.
    ''' </summary>
    Private Const SM_SERVERR2 As Int32 = 89
    Private Const SM_MEDIACENTER As Int32 = 87
    Private Const SM_TABLETPC As Int32 = 86

    ''' <summary>
    ''' Enum of major OS versions
    ''' </summary>
    ''' <remarks>based on the values returned by the GetVersion API</remarks>
    Enum OSMajorVersion As Byte
        ''' <summary>NT4.0, 2000, XP, 2003</summary>
        VER_OS_NT4 = 4
        ''' <summary>2000, XP, 2003</summary>
        VER_OS_2K_XP_2K3 = 5
        ''' <summary>Vista, Longhorn</summary>
        VER_OS_VISTA_LONGHORN = 6
    End Enum

    ''' <summary>
    ''' Enum of Windows platform
    ''' </summary>
    ''' <remarks>based on the wProductType field of the OSVERSIONINFOEX structure</remarks>
    Enum WinPlatform As Byte
        ''' <summary>A workstation system such as Windows XP Home Edition, Windows XP Professional, or Windows Vista</summary>
        VER_NT_WORKSTATION = 1
        ''' <summary>A domain controller</summary>
        VER_NT_DOMAIN_CONTROLLER = 2
        ''' <summary>A server (Windows Server 2008, Windows Server 2003, Windows 2000 Server, 
        ''' Windows NT 4.0 Server)</summary>
        VER_NT_SERVER = 3
    End Enum

    ''' <summary>
    ''' Enum for Windows suite
    ''' </summary>
    ''' <remarks>based on the wSuiteMask field of the OSVERSION.EX structure</remarks>
    Enum WinSuiteMask
        ''' <summary>VER_SUITE_SMALLBUSINESS
        '''</summary>
        VER_SUITE_SMALLBUSINESS = 1
        ''' <summary>VER_SUITE_ENTERPRISE
        '''</summary>
        VER_SUITE_ENTERPRISE = 2
        ''' <summary>VER_SUITE_BACKOFFICE
        '''</summary>
        VER_SUITE_BACKOFFICE = 4
        ''' <summary>VER_SUITE_COMMUNICATIONS
        '''</summary>
        VER_SUITE_COMMUNICATIONS = 8
        ''' <summary>VER_SUITE_TERMINAL
        '''</summary>
        VER_SUITE_TERMINAL = 16
        ''' <summary>VER_SUITE_SMALLBUSINESS_RESTRICTED
        '''</summary>
        VER_SUITE_SMALLBUSINESS_RESTRICTED = 32
        ''' <summary>VER_SUITE_EMBEDDEDNT
        '''</summary>
        VER_SUITE_EMBEDDEDNT = 64
        ''' <summary>VER_SUITE_DATACENTER
        '''</summary>
        VER_SUITE_DATACENTER = 128
        ''' <summary>VER_SUITE_SINGLEUSERTS
        '''</summary>
        VER_SUITE_SINGLEUSERTS = 256
        ''' <summary>VER_SUITE_PERSONAL
        '''</summary>
        VER_SUITE_PERSONAL = 512
        ''' <summary>VER_SUITE_BLADE
        '''</summary>
        VER_SUITE_BLADE = 1024
        ''' <summary>VER_SUITE_STORAGE_SERVER
        '''</summary>
        VER_SUITE_STORAGE_SERVER = 8192
        ''' <summary>VER_SUITE_COMPUTE_SERVER
        '''</summary>
        VER_SUITE_COMPUTE_SERVER = 16384
    End Enum

    ''' <summary>
    ''' A VB dotnet structure that corresponds to the wintypes OSVERSIONINFO struct.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Structure OSVERSIONINFO
        ''' <summary>
        ''' Must be set to Marshal.SizeOf of the structure before the call; the API uses this size
        ''' to pick which layout it fills.
        ''' </summary>
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformID As Integer
        ''' <summary>
        ''' Declare defaults to ANSI, so this maps the fixed 128-character buffer of the ANSI
        ''' structure. The fields after it in OSVERSIONINFOEX depend on this exact size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> _
        Dim szCSDVersion As String
    End Structure

    ''' <summary>
    ''' A VB dotnet structure that corresponds to the wintypes OSVERSIONINFOEX struct.
    ''' Only needs to be used in VB.Net anyway. C# supports having overloaded functions.
    ''' see GetVersionEx
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Structure OSVERSIONINFOEX
        ''' <summary>
        ''' The size written here is what makes GetVersionEx fill the service pack, suite and
        ''' product type fields.
        ''' </summary>
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformID As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> _
        Dim szCSDVersion As String
        ''' <summary>
        ''' Field widths follow the native WORD and BYTE members. Widening any of them shifts every
        ''' later field and changes the structure size.
        ''' </summary>
        Dim wServicePackMajor As Short
        Dim wServicePackMinor As Short
        Dim wSuiteMask As Short
        Dim wProductType As Byte
        Dim wReserved As Byte
    End Structure

    ''' <summary>
    ''' A VB dotnet structure that corresponds to the wintypes SYSTEM_INFO struct.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Structure SYSTEM_INFO
        Dim dwOemID As Integer
        Dim dwPageSize As Integer
        Dim wProcessorArchitecture As Integer
        Dim lpMinimumApplicationAddress As Integer
        Dim lpMaximumApplicationAddress As Integer
        Dim dwActiveProcessorMask As Integer
        Dim dwNumberOrfProcessors As Integer
        Dim dwProcessorType As Integer
        Dim dwAllocationGranularity As Integer
        Dim dwReserved As Integer
    End Structure

    ''' <summary>
    ''' Holds the .NET framework version and service pack
    ''' </summary>
    Structure dotNetVersionInfo
        Dim frameWorkVersion As Double
        Dim ServicePack As Integer
    End Structure

    Private Class IISComps
        Const common As String = "iis_common"
        Const asp As String = "iis_asp"
        Const ftp As String = "iis_ftp"
        Const ManagementConsole As String = "iis_inetmgr"
        Const InternetDataConnector As String = "iis_internetdataconnector"
        Const NNTPService As String = "iis_nntp"
        Const ServerSideIncludes As String = "iis_serversideincludes"
        Const SMTPService As String = "iis_smtp"
        Const WebDAVPublishing As String = "iis_webdav"
        Const wwwService As String = "iis_www"
        Const RemoteAdministration As String = "sakit_web"
        Const ISAPI As String = "BitsServerExtensionsISAPI"
        Const BITSServerExtensionsSnapIn As String = "BitsServerExtensionsManager"
        Const FrontPagerServerExtensions As String = "fp_extensions"
        Const internetPrinting As String = "inetprint"
        Const ActiveXTerminalServicesConnections As String = "TSWebClient"
    End Class

    ''' <summary>
    ''' Compared by exact string equality against the WMI VERSION value, so "10.0.2531" does not
    ''' match "10.0.2531.0".
    ''' </summary>
    Private _sql2005ExpresssNum As String = "9.3.4035.00"
    Private _sql2008ExpresssNum As String = "10.0.2531"

    ''' <summary>
    ''' Passed to IISAndCompDetection.isIISInstalled; isIISInstalled below always asks for IIS7.
    ''' </summary>
    Private Enum IISVersion
        IIS4 = 4
        IIS5 = 5
        IIS6 = 6
        IIS7 = 7
    End Enum

    ''' <summary>
    ''' Gets current OS version Information
    ''' </summary>
    Private Declare Function GetVersionAdv Lib "kernel32" Alias _
                "GetVersion" (ByRef lpVersionInformation As OSVERSIONINFO) As Int32

    Private Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionEx" _
                    (ByRef lpVersionInformation As OSVERSIONINFOEX) As Int32

    ''' <summary>
    ''' Retrieves the last error code set by the most recent API call.
    ''' </summary>
    Private Declare Function GetLastError Lib "kernel32" Alias _
                "GetLastError" () As Int32

    ''' <summary>
    ''' Retrieves platform specific metrics
    ''' Such as Windows 7 Vista XP Server2003 etc..
    ''' </summary>
    ''' <remarks>
    ''' see GetSystemMetrics in the Platform SDK
    ''' </remarks>
    Private Declare Function GetSystemMetrics Lib "user32" Alias _
                "GetSystemMetrics" (ByVal nIndex As Int32) As Int32

    ''' <summary>
    ''' Enum for app mode
    ''' </summary>
    ''' <remarks></remarks>
    Enum appMode
        ''' <summary>
        ''' These numbers are matched as text against "mode" values in the encoded files. They also
        ''' form the "mode_&lt;n&gt;" column names read by areUninstallRequirementsMet, so
        ''' renumbering breaks existing files.
        ''' </summary>
        standAlone = 1
        fieldTester = 2
        desktop = 4
        stationaryTester = 6
    End Enum

    ''' <summary>
    ''' Retrieves information about the current system.
    ''' </summary>
    ''' <param name="lpSystemInfo">
    ''' C++ : [out] SystemInfo* pointer.
    ''' </param>
    ''' <remarks></remarks>
    Private Declare Function GetSystemInfo Lib "kernel32" Alias "GetSystemInfo" _
            (ByRef lpSystemInfo As SYSTEM_INFO) As Int32

    ''' <summary>
    ''' Execute executable process
    ''' </summary>
    ''' <param name="path">Executable filename</param>
    ''' <param name="cmd">Command-line option to executable file e.g. /S</param>
    ''' <returns>Integer value depending on programming error</returns>
    ''' <remarks></remarks>
    Public Function runExe(ByVal path As String, ByVal cmd As String) As Integer

        ' Any exception, including a failed start, sets this to -1.
        Dim exitCode As Integer

        Try

            'launch new process to run HASP and other devices
            Dim exeProcess As Process = Process.Start(path, cmd)
            ' Polls with DoEvents so the form stays responsive while the child runs. UI events can
            ' run re-entrantly during the wait.
            While Not exeProcess.HasExited
                'loops until process finishes
                Application.DoEvents()
            End While

            exitCode = exeProcess.ExitCode

            ' Only paths containing "USB" (case-sensitive) map exit code 256 to 0; every other
            ' program keeps its raw code.
            If path.Contains("USB") Then
                If exitCode = 256 Then
                    exitCode = 0
                End If
            End If

        Catch ex As Exception
            exitCode = -1
        End Try

        Return exitCode

    End Function

    ''' <summary>
    ''' Transfers files to other location if latter does not exist
    ''' </summary>
    ''' <param name="appPath">Path of file to transfer</param>
    ''' <param name="destFullPath">Path of destination file</param>
    ''' <returns>Boolean value to determine success of transfer</returns>
    ''' <remarks></remarks>
    Public Function installation_transfer_file(ByVal appPath As String, ByVal destFullPath As String) As Boolean

        'initialize boolean if file successfully created
        Dim success As Boolean = False

        ' A missing source gives False without touching the destination.
        If IO.File.Exists(appPath) Then

            Try
                'create file if none found
                If (IO.File.Exists(destFullPath) = False) Then
                    'Create necessary directories if any
                    Dim newDirectoryName As String = Directory.GetParent(destFullPath).ToString
                    If Not Directory.Exists(newDirectoryName) Then

                        Directory.CreateDirectory(newDirectoryName)

                    End If
                    'Copy file to the app data folder
                    IO.File.Copy(appPath, destFullPath, True)
                End If

                ' Also reached when the destination already existed and nothing was copied, so
                ' True means the file is present, not that it was copied.
                success = True

            Catch ex As Exception
                success = False

            End Try

        Else
            success = False
        End If

        'returns success
        Return success

    End Function

    ''' <summary>
    ''' Check if devcon is installed
    ''' </summary>
    ''' <returns>Boolean value to determine if devcon is installed</returns>
    ''' <remarks></remarks>
    Public Function isDevconInstalled(ByVal installDirectory As String) As Boolean

        Dim isInstalled As Boolean = False

        ' The subpath is relative. An empty installDirectory leaves it resolved against the
        ' process's current folder.
        Dim devconFilePath As String = Path.Combine(installDirectory, "MCEGold\MCIRunM\devcon.exe")
        If File.Exists(devconFilePath) Then
            isInstalled = True
        Else
            isInstalled = False
        End If

        Return isInstalled

    End Function

    ''' <summary>
    ''' Check if MCI is installed
    ''' </summary>
    ''' <param name="installDirectory"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isMciInstalled(ByVal installDirectory As String) As Boolean

        Dim isInstalled As Boolean = False

        Dim mciFilePath As String = Path.Combine(installDirectory, "MCEGold\MCIRunM\Req\MCI.dll")
        If File.Exists(mciFilePath) Then
            isInstalled = True
        End If

        Return isInstalled

    End Function

    ''' <summary>
    ''' Checks if USB file is installed.
    ''' </summary>
    ''' <param name="installDirectory">directory where MCE Gold is installed</param>
    ''' <returns>true is installed and false othewise</returns>
    ''' <remarks></remarks>
    Public Function isSiUSBXpInstalled(ByVal installDirectory As String) As Boolean

        Dim isInstalled As Boolean = False

        Dim siUsbPath As String = Path.Combine(installDirectory, "MCEGold\MCE\SiUSBXp.dll")
        If File.Exists(siUsbPath) Then
            isInstalled = True
        End If

        Return isInstalled

    End Function

    ''' <summary>
    ''' Checks if USB file is installed.
    ''' </summary>
    ''' <param name="installDirectory">directory where MCE Gold is installed</param>
    ''' <returns>true is installed and false othewise</returns>
    ''' <remarks></remarks>
    Public Function isSiUtilInstalled(ByVal installDirectory As String) As Boolean

        Dim isInstalled As Boolean = False

        Dim siUsbPath As String = Path.Combine(installDirectory, "MCEGold\MCE\SiUtil.dll")
        If File.Exists(siUsbPath) Then
            isInstalled = True
        End If

        Return isInstalled

    End Function

    ''' <summary>
    ''' Checks if USB file is installed.
    ''' </summary>
    ''' <param name="installDirectory">directory where MCE Gold is installed</param>
    ''' <returns>true is installed and false othewise</returns>
    ''' <remarks></remarks>
    Public Function isUSBHIDInstalled(ByVal installDirectory As String) As Boolean

        Dim isInstalled As Boolean = False

        Dim siUsbPath As String = Path.Combine(installDirectory, "MCEGold\MCE\USBHID.dll")
        If File.Exists(siUsbPath) Then
            isInstalled = True
        End If

        Return isInstalled

    End Function

    Public Function isMSDEInstalled() As Boolean

        Dim isInstalled As Boolean = False
        ' Registry.LocalMachine follows the process bitness. In a 32-bit process on 64-bit Windows
        ' this path resolves under Wow6432Node.
        Dim mceGoldUninstallString As String = "SOFTWARE" & Path.DirectorySeparatorChar & "Microsoft" _
            & Path.DirectorySeparatorChar & "Microsoft SQL Server" & Path.DirectorySeparatorChar & "MCEGold" _
            & Path.DirectorySeparatorChar & "Setup"
        Dim regValue As String = ""

        Try

            ' GetValue's result is not inspected. A key that opens counts as installed even
            ' without ProductCode; only a missing key fails, because GetValue on Nothing throws.
            regValue = Registry.LocalMachine.OpenSubKey(mceGoldUninstallString).GetValue("ProductCode")

            isInstalled = True

        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function isUSBExpressInstalled() As Boolean

        Dim isInstalled As Boolean = False
        Dim regValue As String = ""

        Dim usbExpressRegPath As String = "SOFTWARE"

        Try

            ' Naming Wow6432Node explicitly reaches the 32-bit view from either a 32-bit or a
            ' 64-bit process. The plain path, read from a 64-bit process, would not.
            If getSysBitSize() = 64 Then
                usbExpressRegPath &= Path.DirectorySeparatorChar & "Wow6432Node"
            End If
            usbExpressRegPath &= Path.DirectorySeparatorChar & "Silicon Laboratories, Inc." & Path.DirectorySeparatorChar _
                & "Silicon Laboratories Driver Installations" & Path.DirectorySeparatorChar & "USBXpress" _
                & Path.DirectorySeparatorChar & "PDMAUSB&1BB6&EA61"

            ' As in isMSDEInstalled, only the key's existence decides; ProductName itself may be
            ' absent.
            regValue = Registry.LocalMachine.OpenSubKey(usbExpressRegPath).GetValue("ProductName")

            isInstalled = True

        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function isCertifiedUSBExpressInstalled() As Boolean

        Dim isInstalled As Boolean = False
        Dim regValue As String = ""

        Dim usbExpressRegPath As String = "SOFTWARE"

        Try

            usbExpressRegPath &= Path.DirectorySeparatorChar & "Microsoft" & Path.DirectorySeparatorChar & "Windows" & Path.DirectorySeparatorChar & "CurrentVersion" & Path.DirectorySeparatorChar & "Uninstall" & Path.DirectorySeparatorChar & "734E8911AFAB2CE9B99D65B4E8EF34D3EE1351D4"

            Dim regPath As String = Path.Combine("SOFTWARE", "Microsoft", "Windows", "CurrentVersion")
            Dim localKey64, localKey32 As Microsoft.Win32.RegistryKey
            localKey64 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            localKey32 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)

            ' The 64-bit view is tried first, and the 32-bit view is read only when that lookup
            ' throws, such as when the key is missing there. Either success returns True
            ' regardless of what DisplayName holds.
            Try
                regValue = localKey64.OpenSubKey(usbExpressRegPath).GetValue("DisplayName")
                Return True
            Catch ex As Exception
                regValue = localKey32.OpenSubKey(usbExpressRegPath).GetValue("DisplayName")
                isInstalled = True
            End Try


        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function isUSBComboBoxInstalled() As Boolean

        Dim isInstalled As Boolean = False
        Dim regValue As String = ""

        Dim usbComboBoxRegPath As String = "SOFTWARE"

        Try

            ' Same lookup as isUSBExpressInstalled, under a different device subkey.
            If getSysBitSize() = 64 Then
                usbComboBoxRegPath &= Path.DirectorySeparatorChar & "Wow6432Node"
            End If
            usbComboBoxRegPath &= Path.DirectorySeparatorChar & "Silicon Laboratories, Inc." & Path.DirectorySeparatorChar _
                & "Silicon Laboratories Driver Installations" & Path.DirectorySeparatorChar & "USBXpress" _
                & Path.DirectorySeparatorChar & "SIUSBXP&1BB6&EA64"

            regValue = Registry.LocalMachine.OpenSubKey(usbComboBoxRegPath).GetValue("ProductName")

            isInstalled = True

        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function isCommCheckInstalled(ByVal installDirectory As String) As Boolean

        'path to MCE Gold comm check
        Dim commCheckPath As String = Path.Combine(installDirectory, "MCEGold\Utility\mcegold comm check.exe")

        'check if file exists
        If File.Exists(commCheckPath) Then

            'return true if comm check exists
            Return True
        Else

            'else return false 
            Return False
        End If

    End Function

    Public Function isCommCheckMSeriesInstalled(ByVal installDirectory As String) As Boolean

        'path to MCE Gold comm check
        Dim commCheckPath As String = Path.Combine(installDirectory, "MCEGold\mcirunm\mcegold comm check.exe")

        'check if file exists
        If File.Exists(commCheckPath) Then

            'return true if comm check exists
            Return True
        Else

            'else return false 
            Return False
        End If

    End Function

    ''' <summary>
    ''' Get String value for any currently running SQL Instances
    ''' </summary>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Function getSQLInstalledList() As String

        Dim returnString As String = ""


        ' Path.Combine builds "root\Microsoft\SqlServer\ComputerManagement"; only services
        ' registered under this exact namespace are listed.
        Dim InstanceIPPath As String = Path.Combine("root", "Microsoft", "SqlServer", _
          "ComputerManagement")
        Try
            Dim objISearcher As New ManagementObjectSearcher(InstanceIPPath, "select * from SqlServiceAdvancedProperty where SQLServiceType = 1  AND PropertyName = 'VERSION'")
            If objISearcher.Get().Count <> 0 Then
                For Each obj As ManagementObject In objISearcher.Get()

                    ' Each line has the form "<service>  VERSION : <version>". " SP <n>" and an
                    ' extra blank line are added when a numeric value is present.
                    returnString &= obj("ServiceName").ToString & "  " & obj("PropertyName").ToString & " : " & obj("PropertyStrValue").ToString
                    If Not obj("PropertyNumValue") Is Nothing Then
                        returnString &= " SP " & obj("PropertyNumValue").ToString & Environment.NewLine
                    End If
                    returnString &= Environment.NewLine
                Next
            End If
        Catch ex As ManagementException
            ' Only ManagementException becomes the returned text, such as when this WMI namespace
            ' is absent. Any other exception reaches the caller.
            returnString = ex.Message
        End Try

        Return returnString

    End Function


    Public Function isSQLExpressInstalled(ByVal sqlYear As Integer) As Boolean

        Dim isInstalled As Boolean = False

        Dim InstanceIPPath As String = ""
        Dim sqlVersionNum As String = ""
        Try
            ' Any year other than 2005 or 2008 leaves the target version empty, so nothing matches
            ' and the result is False.
            Select Case sqlYear
                Case 2005
                    sqlVersionNum = _sql2005ExpresssNum
                Case 2008
                    sqlVersionNum = _sql2008ExpresssNum
            End Select

            InstanceIPPath = Path.Combine("root", "Microsoft", "SqlServer", _
          "ComputerManagement")
            Dim objISearcher As New ManagementObjectSearcher(InstanceIPPath, "select * from SqlServiceAdvancedProperty where SQLServiceType = 1  AND PropertyName = 'VERSION'")
            If objISearcher.Get().Count = 0 Then
                isInstalled = False
            Else
                For Each obj As ManagementObject In objISearcher.Get()
                    If sqlVersionNum = obj("PropertyStrValue").ToString Then
                        isInstalled = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As ManagementException
            isInstalled = False
        End Try

        Return isInstalled

    End Function

    Private Function isProcessAlreadyRunning(ByVal processName As String) As Boolean

        Dim counter As Integer

        Dim oProcess As Process
        Dim ary As Process()

        Dim processAlreadyRunning As Boolean = False
        counter = 0

        ary = Process.GetProcesses()

        For Each oProcess In Process.GetProcesses

            ' ProcessName carries no ".exe" extension, so callers pass the bare name. The result
            ' is True only when two or more processes share that name; a single instance returns
            ' False.
            If LCase(oProcess.ProcessName.ToString) = processName.ToLower Then
                counter += 1
                If counter > 1 Then

                    processAlreadyRunning = True

                End If

            End If
        Next

        Return processAlreadyRunning

    End Function

    Public Function isMCEGoldWordAddinInstalled(ByVal installationPath As String) As Boolean

        Dim isAddInInstalled As Boolean = False

        Try

            ' Blocks the calling thread for 10 seconds on every call, before any check is made.
            System.Threading.Thread.Sleep(10000)

            ' Spins without sleeping until fewer than two VSTOInstaller processes exist. Because
            ' isProcessAlreadyRunning returns False for a single instance, one running installer
            ' does not hold this loop.
            While (isProcessAlreadyRunning("VSTOInstaller"))
                Dim val As Integer = 3
            End While

            Dim word_addIn_path As String = "Software\Microsoft\Office\Word\Addins\MCEGoldAddIn"
            ' Read from HKEY_CURRENT_USER, so the answer belongs to the user running this check.
            ' Only the key's existence matters, not its values.
            Dim word_addIn_key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(word_addIn_path, False)

            Dim val2 As Integer = 0

            If word_addIn_key Is Nothing Then
                'key not found

            Else
                'key found

                isAddInInstalled = True

            End If


        Catch ex As Exception

            'means error reading registry
            Debug.Write("error reading word add in registry")

            isAddInInstalled = False

        End Try

        Return isAddInInstalled

    End Function

    Public Function isSQLMCEGold_EEInstalled() As Boolean

        Dim isInstalled As Boolean = False
        Dim regValue As String = ""

        Dim mceGoldUninstallString As String = "SOFTWARE" & Path.DirectorySeparatorChar & "Microsoft" _
            & Path.DirectorySeparatorChar & "Microsoft SQL Server" & Path.DirectorySeparatorChar & ExpressInstanceName _
            & Path.DirectorySeparatorChar & "MSSQLServer" & Path.DirectorySeparatorChar & "CurrentVersion"

        Try
            ' On a 64-bit OS the 64-bit view is read first, so a 32-bit process still sees the
            ' native instance key. The default view below is tried only when this lookup failed or
            ' was skipped.
            If Environment.Is64BitOperatingSystem Then

                Dim regPath As String = Path.Combine("SOFTWARE", "Microsoft", "Windows", "CurrentVersion")
                Dim localKey64 As Microsoft.Win32.RegistryKey
                localKey64 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)

                regValue = localKey64.OpenSubKey(mceGoldUninstallString).GetValue("CurrentVersion")

                isInstalled = True

            End If


        Catch ex As Exception

            isInstalled = False

        End Try

        Try

            If (isInstalled = False) Then

                regValue = Registry.LocalMachine.OpenSubKey(mceGoldUninstallString).GetValue("CurrentVersion")

                isInstalled = True
            End If


        Catch ex As Exception
            isInstalled = False

        End Try


        ' regValue is empty when neither registry view had the key; Version.Parse then throws and
        ' isInstalled stays False with no message. A key without CurrentVersion counts as
        ' installed and skips this gate the same way.
        Try
            Dim newVersion = Version.Parse("14.0")
            Dim currentVersion = Version.Parse(regValue)
            Dim win As Integer
            win = newVersion.CompareTo(currentVersion)

            ' Worked example: "13.0.1601.5" is older than 14.0, so CompareTo gives 1 and the
            ' process ends here. "14.0.1000.169" gives -1, because the undefined build of 14.0
            ' ranks below 1000.
            If win > 0 Then

                MessageBox.Show("Older versions of SQL must be uninstalled before updating MCEGold. Please refer to the TechNote for assistance. MCEGold installation will now end.", "Warning - Older versions of SQL exist", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Application.Exit()
                ' An instance older than 14.0 ends the whole process with exit code 0 right after
                ' the warning, so callers get no return value in that case.
                Environment.Exit(0)
                isInstalled = False

            ElseIf win < 0 Then

                'this  means newVersion is smaller then first, not errror as initialy was
                isInstalled = True
            Else

                'this means it is equal for some reason
                isInstalled = True
            End If
        Catch ex As Exception

        End Try


        Return isInstalled

    End Function

    Public Function isEMaxHWInstalled() As Boolean

        Dim isInstalled As Boolean = False
        Dim regValue As String = ""

        Try

            Dim emaxHW_key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("EmaxHW.ClsEmaxRun", False)

            If emaxHW_key Is Nothing Then

                isInstalled = False
            Else 'key was found

                ' GetValue("") reads the key's default value; a ProgID key without one counts as
                ' not installed.
                If emaxHW_key.GetValue("") Is Nothing Then

                    isInstalled = False

                Else

                    isInstalled = True
                End If

            End If

        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function isSentinelInstalled() As Boolean

        Dim isInstalled As Boolean = False

        Dim sInstalled704 As Boolean = Me.isSentinel704Installed()
        Dim sInstalled705 As Boolean = Me.isSentinel705Installed()
        Dim sInstalled761 As Boolean = Me.isSentinel761Installed()
        ' Outside 64-bit Windows 7 only the 761 uninstall entry decides. The 704 and 705 checks
        ' still run on every call.
        isInstalled = sInstalled761

        '*****************************************************************
        'this is special case to allow 6.1 drivers in 7 environment
        '*************************************************************
        Dim majorVersion, minorVersion, buildNum As Integer
        majorVersion = -1
        minorVersion = -1
        buildNum = -1

        ' The -1 arguments mark the version outputs as unwanted. The match is on the lowercased
        ' name text, returned with details, containing "windows 7".
        If Me.getOSInformation(True, False, majorVersion, minorVersion, buildNum, "-1", -1, -1).ToLower.Contains("windows 7") And _
            Me.is64Bit Then


            ' On 64-bit Windows 7 the 705 check overrides. 704 present without 705 gives False,
            ' 705 present gives True, and with neither the 761 result stands.
            If sInstalled704 And sInstalled705 = False Then 'only allow 6.1 driver to go in
                isInstalled = False
            ElseIf sInstalled705 = True Then
                isInstalled = True
            End If

        End If

        Return isInstalled

    End Function

    ''' <summary>
    ''' Check if sentinel 7.05 is intalled
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isSentinel705Installed() As Boolean

        Dim isInstalled As Boolean = False

        Dim regValue As String = ""

        Dim sentinelPath As String = ""
        Dim regKeyString As String = ""
        Try

            regKeyString = "SOFTWARE" & Path.DirectorySeparatorChar & "Classes" _
            & Path.DirectorySeparatorChar & "Installer" & Path.DirectorySeparatorChar & "Products" _
            & Path.DirectorySeparatorChar & "1D7C182B880C0E0468AE2B9D7D0E18A0"

            regValue = Registry.LocalMachine.OpenSubKey(regKeyString).GetValue("Version")
            regValue = Hex(regValue)
            ' Hex turns the DWORD Version value into hex-digit text, which CInt then reads as
            ' decimal: &H07050007 becomes "7050007". A value containing A–F makes CInt throw, and
            ' the result is False.
            If CInt(regValue) >= 7050007 Then
                isInstalled = True
            End If

        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function isSentinel761Installed() As Boolean

        Dim isInstalled As Boolean = False

        Dim regValue As String = ""


        'SOFTWARE/Classes/Installer/Products/75247B26B1E2BF8448C3F0AB34EF3172
        Dim regKeyString As String = "SOFTWARE"

        Try
            regKeyString &= Path.DirectorySeparatorChar & "Microsoft" & Path.DirectorySeparatorChar & "Windows" & Path.DirectorySeparatorChar & "CurrentVersion" & Path.DirectorySeparatorChar & "Uninstall"

            ' Walks every Uninstall subkey of the default registry view and matches DisplayName by
            ' substring.
            Using key = Registry.LocalMachine.OpenSubKey(regKeyString)

                If key Is Nothing Then
                    Return False
                End If

                Dim subKeyNames As String() = key.GetSubKeyNames()

                For Each subkeyName As String In key.GetSubKeyNames()
                    Try

                        Using subkey As RegistryKey = Registry.LocalMachine.OpenSubKey(regKeyString + "\" + subkeyName)
                            ' Subkeys without DisplayName throw on ToString and are skipped by the
                            ' inner Catch.
                            Dim diplayedName As String = TryCast(subkey.GetValue("DisplayName").ToString(), String)
                            If Not String.IsNullOrEmpty(diplayedName) Then
                                If diplayedName.Contains("Sentinel System Driver Installer 7.6.1") Then

                                    Return True

                                End If
                            End If
                        End Using
                    Catch

                    End Try

                Next
            End Using
        Catch
            Return False
        End Try

        Return isInstalled

    End Function

    ''' <summary>
    ''' Check if sentinel 7.04 is intalled
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isSentinel704Installed() As Boolean

        Dim isInstalled As Boolean = False

        Dim regValue As String = ""

        Dim sentinelPath As String = ""
        Dim regKeyString As String = ""
        Try

            regKeyString = "SOFTWARE" & Path.DirectorySeparatorChar & "Classes" _
                & Path.DirectorySeparatorChar & "Installer" & Path.DirectorySeparatorChar & "Products" _
                & Path.DirectorySeparatorChar & "75247B26B1E2BF8448C3F0AB34EF3172"

            regValue = Registry.LocalMachine.OpenSubKey(regKeyString).GetValue("Version")
            regValue = Hex(regValue)

            ' Same hex-text-read-as-decimal conversion as isSentinel705Installed. Here any value
            ' whose hex digits read at least 7040000 counts.
            If CInt(regValue) >= 7040000 Then
                isInstalled = True
            End If

        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function isDaqInstalled() As Boolean

        Dim isInstalled As Boolean = False

        Dim regValue As String = ""

        Dim daqPath As String = ""
        Dim regKeyString As String = ""
        Try

            ' ControlSet001 is read by number rather than through CurrentControlSet, so this sees
            ' that set whichever set is active.
            regKeyString = "System" & Path.DirectorySeparatorChar & "ControlSet001" _
                & Path.DirectorySeparatorChar & "Services" & Path.DirectorySeparatorChar & "Daqx" _
                & Path.DirectorySeparatorChar & "DaqPCC0"

            regValue = Registry.LocalMachine.OpenSubKey(regKeyString).GetValue("AliasName")

            ' A missing AliasName makes ToLower throw, and the result is False. The comparison
            ' ignores case.
            If regValue.ToLower = "online" Then

                isInstalled = True

            End If


        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function setReadOnly(ByVal filePath As String, ByVal setFileReadOnly As Boolean) As Boolean
        Try

            Dim nFileInfo As IO.FileInfo = New IO.FileInfo(filePath)

            ' A missing file is not an error: nothing changes and True is returned.
            If (nFileInfo.Exists = True) Then

                If (setFileReadOnly = True) Then
                    nFileInfo.Attributes = nFileInfo.Attributes Or IO.FileAttributes.ReadOnly
                Else
                    ' And Not clears only the read-only bit and keeps every other attribute.
                    nFileInfo.Attributes = nFileInfo.Attributes And Not IO.FileAttributes.ReadOnly
                End If
            End If

            Return True

        Catch ex As Exception

            Return False

        End Try
    End Function

    ''' <summary>
    '''  Rename folder
    ''' </summary>
    ''' <param name="originalName">Original Folder Name</param>
    ''' <param name="newName">New Folder Name</param>
    ''' <returns>Boolean value to determine success of rename</returns>
    ''' <remarks></remarks>
    Public Function renameFolder(ByVal originalName As String, ByVal newName As String) As Boolean

        'initialize boolean if function succeeds
        Dim success As Boolean = False

        'rename folder
        Try
            'Rename folder
            Directory.Move(originalName, newName)
            ' Directory.Move cannot cross volumes; that and any other failure give False.
            success = True
        Catch ex As Exception
            success = False
        End Try

        Return success

    End Function

    Public Function isSmoInstalled() As Boolean

        Dim isInstalled As Boolean = False
        Dim SmoPath As String = ""
        Dim requiredVersion As String = "13.0.14500.10"

        Try

            ' GetFolderPath(ProgramFiles) returns the x86 folder in a 32-bit process on 64-bit
            ' Windows, so the native path is read from the 64-bit registry view instead.
            If Environment.Is64BitOperatingSystem Then

                Dim regPath As String = Path.Combine("SOFTWARE", "Microsoft", "Windows", "CurrentVersion")
                Dim localKey64 As Microsoft.Win32.RegistryKey
                localKey64 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)

                SmoPath = localKey64.OpenSubKey(regPath).GetValue("ProgramFilesDir")

            Else
                SmoPath = progPath
            End If

            SmoPath = Path.Combine(SmoPath, "Microsoft SQL Server" & Path.DirectorySeparatorChar & "130" & Path.DirectorySeparatorChar _
                               & "SDK" & Path.DirectorySeparatorChar & "Assemblies" & Path.DirectorySeparatorChar & "Microsoft.SqlServer.Smo.dll")
            'check if file exists
            If File.Exists(SmoPath) Then

                'check file version
                Dim fileInfo As New System.IO.FileInfo(SmoPath)
                'create file version info object for the file to get its info
                Dim fileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(SmoPath)

                ' 1 means the found ProductVersion is older than requiredVersion; equal or newer
                ' passes. Example: found "13.0.1601.5" against "13.0.14500.10" gives 1, so the
                ' result is False.
                If compareVersions(requiredVersion, fileVersionInfo.ProductVersion) = 1 Then

                    isInstalled = False

                Else

                    'smo exists and has correct version
                    isInstalled = True
                End If
            Else
                isInstalled = False


            End If


        Catch ex As Exception
            isInstalled = False
        End Try


        Return isInstalled

    End Function

    Public Function isSmo2008Installed() As Boolean

        Dim isInstalled As Boolean = False
        Dim SmoPath As String = ""
        Dim requiredVersion As String = "10.0.1600.22"

        Try

            If Environment.Is64BitOperatingSystem Then

                Dim regPath As String = Path.Combine("SOFTWARE", "Microsoft", "Windows", "CurrentVersion")
                Dim localKey64 As Microsoft.Win32.RegistryKey
                localKey64 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)

                SmoPath = localKey64.OpenSubKey(regPath).GetValue("ProgramFilesDir")

            Else
                SmoPath = progPath
            End If

            SmoPath = Path.Combine(SmoPath, "Microsoft SQL Server" & Path.DirectorySeparatorChar & "100" & Path.DirectorySeparatorChar _
                               & "SDK" & Path.DirectorySeparatorChar & "Assemblies" & Path.DirectorySeparatorChar & "Microsoft.SqlServer.Smo.dll")
            'check if file exists
            If File.Exists(SmoPath) Then

                'check file version
                Dim fileInfo As New System.IO.FileInfo(SmoPath)
                'create file version info object for the file to get its info
                Dim fileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(SmoPath)

                ' Same rule as isSmoInstalled: only a found version older than 10.0.1600.22 fails.
                If compareVersions(requiredVersion, fileVersionInfo.ProductVersion) = 1 Then

                    isInstalled = False

                Else

                    'smo exists and has correct version
                    isInstalled = True
                End If
            Else
                isInstalled = False


            End If


        Catch ex As Exception
            isInstalled = False
        End Try


        Return isInstalled

    End Function

    Public Function isSqlncliInstalled() As Boolean

        Dim isInstalled As Boolean = False

        ' sysPath is System32. A 32-bit process on 64-bit Windows is redirected to SysWOW64 on
        ' file access, so this checks the copy that matches the process bitness.
        Dim sqlncliPath As String = Path.Combine(sysPath, "sqlncli11.dll")

        If File.Exists(sqlncliPath) Then

            Return True

        Else

            Return False

        End If


    End Function

    Public Function isSqlncli2008Installed() As Boolean

        Dim isInstalled As Boolean = False

        Dim sqlncliPath As String = Path.Combine(sysPath, "sqlncli10.dll")

        If File.Exists(sqlncliPath) Then

            Return True

        Else

            Return False

        End If


    End Function

    Public Function GetOSArchitecture() As Int32

        Dim oMC As ManagementClass = Nothing
        Dim oMO As ManagementObject
        Dim oPD As PropertyData
        Dim strOSArch As String = "32-bit"

        Try
            Try

                oMC = New ManagementClass("Win32_OperatingSystem")

                For Each oMO In oMC.GetInstances()
                    ' Exit For leaves only the property loop; every instance is still visited.
                    For Each oPD In oMO.Properties
                        If oPD.Name = "OSArchitecture" Then
                            strOSArch = oPD.Value.ToString()
                            Exit For
                        End If
                    Next
                Next

            Catch ex As Exception
                strOSArch = String.Empty
            End Try
        Finally
            If oMC IsNot Nothing Then
                oMC.Dispose()
            End If
        End Try

        ' Anything other than exactly "32-bit" counts as 64, including a failed query, which
        ' leaves the text empty.
        If strOSArch = "32-bit" Then
            Return 32
        Else
            Return 64
        End If

    End Function

    ''' <summary>
    ''' Check if MSxml dll file is present in the directory
    ''' </summary>
    ''' <returns>Boolean value to determine success of transfer</returns>
    ''' <remarks></remarks>
    Public Function isMsxmlInstalled() As Boolean

        Dim msxmlPath As String = Path.Combine(sysPath, "msxml6.dll")


        If File.Exists(msxmlPath) Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function isVSTOInstalled() As Boolean

        Dim isInstalled As Boolean = False

        Dim regValue As String = ""

        Dim vstoPath As String = ""
        Dim regKeyString As String = ""
        Dim versionNum As String


        Try

            'SOFTWARE/Microsoft/VSTO Runtime Setup/v4R
            regKeyString = "SOFTWARE" & Path.DirectorySeparatorChar & "Microsoft" _
                & Path.DirectorySeparatorChar & Path.DirectorySeparatorChar & "VSTO Runtime Setup" _
                & Path.DirectorySeparatorChar & "v4R"

            ' Only the exact Version text "10.0.50903" counts; any other release, newer ones
            ' included, gives False.
            versionNum = Registry.LocalMachine.OpenSubKey(regKeyString).GetValue("Version")

            'check if version number exists
            If versionNum = "10.0.50903" Then

                isInstalled = True
            Else

                isInstalled = False
            End If

        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function isCLRTypesInstalled() As Boolean

        Dim isInstalled As Boolean = False
        Dim clrPath As String = ""
        Dim requiredVersion As String = "13.0.1601.5"

        Try

            ' On 64-bit Windows the Program Files (x86) tree is searched, so this checks the
            ' 32-bit SDK assemblies folder.
            If getSysBitSize() = 32 Then
                clrPath = Me.progPath
            Else
                clrPath = Me.x86ProgPath
            End If

            clrPath = System.IO.Path.Combine(clrPath, "Microsoft SQL Server" & System.IO.Path.DirectorySeparatorChar & "130" & System.IO.Path.DirectorySeparatorChar _
                               & "SDK" & System.IO.Path.DirectorySeparatorChar & "Assemblies" & System.IO.Path.DirectorySeparatorChar & "Microsoft.SqlServer.Types.dll")

            'get file info for the file
            Dim fileInfo As New System.IO.FileInfo(clrPath)

            'check if file exists
            If fileInfo.Exists Then

                'create file version info object for the file to get its info
                Dim fileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(clrPath)

                If compareVersions(requiredVersion, fileVersionInfo.ProductVersion) = 1 Then

                    isInstalled = False

                Else

                    'means file exists and has correct version
                    isInstalled = True

                End If
            Else

                isInstalled = False
                'means file does not exist
            End If

        Catch ex As Exception
            isInstalled = False
        End Try

        Return isInstalled

    End Function


    ''' <summary>
    ''' Check if MCEComService files are present in the system directory.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isMceComInstalled() As Boolean
        ' This local shadows the field of the same name; Me.sysPath below reads the field.
        Dim sysPath As String = ""

        If getSysBitSize() = 32 Then
            sysPath = Me.sysPath
        Else
            ' On 64-bit Windows the files are expected in SysWOW64, the 32-bit system folder.
            sysPath = sysWOW64Path
        End If

        Dim mceComServicePath As String = Path.Combine(sysPath, "MCEComService.exe")
        Dim mceComCtlPath As String = Path.Combine(sysPath, "MCEComCtl.ocx")
        Dim mceComIniPath As String = Path.Combine(sysPath, "MCEcom.ini")
        Dim mscomm32Path As String = Path.Combine(sysPath, "mscomm32.ocx")

        ' And does not short-circuit: all four files must exist, and all four are checked every
        ' time.
        If File.Exists(mceComServicePath) And File.Exists(mceComCtlPath) And File.Exists(mceComIniPath) And File.Exists(mscomm32Path) Then

            Return True

        Else

            Return False

        End If


    End Function

    ''' <summary>
    ''' Determines if the msm update wants to be dealt with through a server custome action.
    ''' </summary>
    ''' <param name="msmPath">path to the msm to be updated</param>
    ''' <returns>true if msm wants to be updated with server action false otherwise</returns>
    ''' <remarks></remarks>
    Public Function isAttachFlagSet(ByVal msmPath As String) As Boolean

        Dim rvBoolean As Boolean = False

        Dim ds As New DataSet

        If System.IO.File.Exists(msmPath) Then

            If encoder.getEncodedXMLFile(msmPath, ds) Then

                If ds.Tables.Contains("attachFlag") Then

                    If ds.Tables("attachFlag").Rows.Count > 0 Then

                        ' Only the first row matters. A missing or empty table gives False.
                        If ds.Tables("attachFlag").Rows(0)("attach") = "1" Then

                            rvBoolean = True

                        Else

                            rvBoolean = False

                        End If

                    End If

                End If

            End If

        End If

        Return rvBoolean

    End Function

    ''' <summary>
    ''' Determines if the msm update can install H Series.
    ''' </summary>
    ''' <param name="modelName">model name of the datamacomex</param>
    ''' <returns>true if msm is an H Series update and false otherwise</returns>
    ''' <remarks></remarks>
    Public Function isHSeriesUpdateAllowed(ByVal modelName As String) As Boolean

        Dim rvBoolean As Boolean = False

        ' Case-insensitive substring test: an "h" anywhere in the name qualifies. A name with both
        ' "h" and "m" passes both this check and the M check.
        If modelName.ToLower.Contains("h") Then

            rvBoolean = True
        Else

            rvBoolean = False
        End If

        Return rvBoolean

    End Function

    ''' <summary>
    ''' Determines if the msm update can install M Series.
    ''' </summary>
    ''' <param name="modelName">model name of the datamacomex</param>
    ''' <returns>true if msm is an M Series update and false otherwise</returns>
    ''' <remarks></remarks>
    Public Function isMSeriesUpdateAllowed(ByVal modelName As String) As Boolean

        Dim rvBoolean As Boolean = False

        If modelName.ToLower.Contains("m") Then

            rvBoolean = True
        Else

            rvBoolean = False
        End If

        Return rvBoolean

    End Function

    ''' <summary>
    ''' Determines if the msm update can install P Series.
    ''' </summary>
    ''' <param name="modelName">model name of the datamacomex</param>
    ''' <returns>true if msm is an P Series update and false otherwise</returns>
    ''' <remarks></remarks>
    Public Function isPSeriesUpdateAllowed(ByVal modelName As String) As Boolean

        Dim rvBoolean As Boolean = False

        ' The P check is the complement of the other two: only names with neither "h" nor "m"
        ' pass.
        If modelName.ToLower.Contains("h") Or modelName.ToLower.Contains("m") Then

            rvBoolean = False
        Else

            rvBoolean = True
        End If

        Return rvBoolean

    End Function

    ''' <summary>
    ''' Sets attach flag in msm so as to prevent user entity and type entity to update.
    ''' </summary>
    ''' <param name="msmPath">path to the msm file to change</param>
    ''' <returns>true on success false otherwise</returns>
    ''' <remarks></remarks>
    Public Function setAttachFlag(ByVal msmPath As String) As Boolean

        Dim rvBoolean As Boolean = False

        Dim ds As New DataSet

        If System.IO.File.Exists(msmPath) Then

            If encoder.getEncodedXMLFile(msmPath, ds) Then

                If ds.Tables.Contains("attachFlag") Then

                    ' An existing attachFlag table with no rows makes Rows(0) throw. This method
                    ' has no Try, so the exception reaches the caller.
                    Dim drAttachSystem As DataRow = ds.Tables("attachFlag").Rows(0)
                    drAttachSystem("attach") = "1"

                    ' GetXml carries data without schema, so the file is rewritten with every
                    ' table as plain elements.
                    Dim updateXmlString As String = ds.GetXml()

                    encoder.WriteEncodedXMLFile(updateXmlString, msmPath)
                    rvBoolean = True

                Else

                    Dim attachmentTable As New DataTable("attachFlag")

                    Dim col As New DataColumn("attach")
                    col.DataType = System.Type.GetType("System.String")
                    attachmentTable.Columns.Add(col)

                    Dim attachmentRow As DataRow = attachmentTable.NewRow()
                    attachmentRow("attach") = "1"
                    attachmentTable.Rows.Add(attachmentRow)

                    ds.Tables.Add(attachmentTable)

                    Dim updateXmlString As String = ds.GetXml()
                    encoder.WriteEncodedXMLFile(updateXmlString, msmPath)

                    rvBoolean = True

                End If

            End If

        End If

        Return rvBoolean

    End Function

    ''' <summary>
    ''' Removes attach flag in msm so as to allow user entity and type entity to update.
    ''' </summary>
    ''' <param name="msmPath">path to the msm file to change</param>
    ''' <returns>true on success false otherwise</returns>
    ''' <remarks></remarks>
    Public Function removeAttachFlag(ByVal msmPath As String) As Boolean

        Dim rvBoolean As Boolean = False

        Dim ds As New DataSet

        If System.IO.File.Exists(msmPath) Then

            If encoder.getEncodedXMLFile(msmPath, ds) Then

                If ds.Tables.Contains("attachFlag") Then

                    ' Returns False when no flag table exists; the file is then left unwritten.
                    ds.Tables.Remove("attachFlag")

                    Dim updateXmlString As String = ds.GetXml()
                    encoder.WriteEncodedXMLFile(updateXmlString, msmPath)
                    rvBoolean = True

                End If

            End If

        End If

        Return rvBoolean

    End Function

    Public Sub setBootOnStart(ByVal method As String, ByVal name As String, ByVal path As String)

        ' Method names other than these two, in any case, are ignored without error.
        Select Case method.ToLower()

            Case "startonce"

                startOnce(name, path)

            Case "startalways"

                startOnBoot(name, path)
        End Select
    End Sub

    ''' <summary>
    ''' Adds program path to registry to RunOnce list
    ''' </summary>
    ''' <param name="name">Name of registry key of program path</param>
    ''' <param name="path">GDP application path</param>
    ''' <remarks></remarks>
    Public Sub startOnce(ByVal name As String, ByVal path As String)

        Try
            'path to reg key to put program so it tries to run again
            Dim regPath As String = "SOFTWARE" & IO.Path.DirectorySeparatorChar & "Microsoft" _
                & IO.Path.DirectorySeparatorChar & "Windows" & IO.Path.DirectorySeparatorChar & "CurrentVersion" _
                & IO.Path.DirectorySeparatorChar & "RunOnce"
            ' RunOnce values run once at this user's next logon and are then removed by Windows. A
            ' missing key or failed write is swallowed.
            Dim regKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey(regPath, True)

            'set program exe path string to tell windows to run it when starts back up in RunOnce
            regKey.SetValue(name, path)

        Catch ex As Exception

        End Try

    End Sub

    Public Sub startOnBoot(ByVal name As String, ByVal path As String)

        Try
            'path to reg key to put program so it tries to run again
            Dim regPath As String = "SOFTWARE" & IO.Path.DirectorySeparatorChar & "Microsoft" _
                & IO.Path.DirectorySeparatorChar & "Windows" & IO.Path.DirectorySeparatorChar & "CurrentVersion" _
                & IO.Path.DirectorySeparatorChar & "Run"
            ' Run values run at every logon of this user until they are removed.
            Dim regKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey(regPath, True)

            'set program exe path string to tell windows to run it when starts back up in Run
            regKey.SetValue(name, path)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Forces computer restart with option to display pre-start message
    ''' </summary>
    ''' <param name="showMessage">Boolean value if warning message for restart should pop</param>
    ''' <remarks></remarks>
    Public Sub restartComp(Optional ByVal showMessage As Boolean = False)

        Dim winTitle As String = "Restarting Computer"
        Dim winBody As String = "The computer is about to restart. Please close any open windows" _
            & Environment.NewLine & "or programs to prevent any loss of data. "

        If showMessage = True Then

            MessageBox.Show(winBody, winTitle)

        End If

        ' /f closes running programs without asking, and /t 00 gives no delay. The message box
        ' above is modal, so the restart waits until it is dismissed.
        Process.Start("ShutDown", "/r /f /t 00")

    End Sub

    ''' <summary>
    ''' Check if installation is on Windows XP SP2 or higher
    ''' </summary>
    ''' <returns>Boolean value depending if min. OS meets requirement</returns>
    ''' <remarks></remarks>
    Public Function isMinimumOSReqMet() As Boolean

        Dim udtOSInfo As OSVERSIONINFO
        udtOSInfo = New OSVERSIONINFO
        Dim udtOSInfoEx As OSVERSIONINFOEX
        udtOSInfoEx = New OSVERSIONINFOEX
        Dim lngRet As Int32 = 0
        Dim strTemp As String = String.Empty

        udtOSInfo.dwOSVersionInfoSize = Marshal.SizeOf(GetType(OSVERSIONINFO))
        udtOSInfoEx.dwOSVersionInfoSize = Marshal.SizeOf(GetType(OSVERSIONINFOEX))

        Dim success As Boolean = False

        Try

            lngRet = Environment.OSVersion.Platform

            ' Windows 95/98/ME platforms leave success False.
            If Not lngRet = PlatformID.Win32Windows Then
                lngRet = GetVersionEx(udtOSInfoEx)

                ' Major version 4, or any value other than 5 and 6, gives False.
                Select Case udtOSInfoEx.dwMajorVersion

                    ' Windows 2000, XP, 2003
                    Case OSMajorVersion.VER_OS_2K_XP_2K3

                        Select Case udtOSInfoEx.dwMinorVersion
                            Case 0
                                'windows 2000
                                success = True

                            Case 1
                                ' check for Service Pack for XP
                                If udtOSInfoEx.wServicePackMajor > 1 Then
                                    success = True
                                End If

                            Case 2
                                'Server 2003
                                success = True

                        End Select

                        'Vista and newer
                    Case OSMajorVersion.VER_OS_VISTA_LONGHORN
                        success = True

                End Select

            End If

            'CATCH ERRORS
        Catch ex As Exception
            success = False
        End Try

        Return success

    End Function

    ''' <summary>
    ''' Retrieve OS type and version information
    ''' </summary>
    ''' <param name="showDetails">Boolean value if details is just a short string</param>
    ''' <param name="showOSNumOnly">Boolean value for returning numeric values</param>
    ''' <param name="major">Output integer for Major Version</param>
    ''' <param name="minor">Output integer for Minor Version</param>
    ''' <param name="buildNum">Output integer for Build Number</param>
    ''' <param name="spVersion">Unused parameter</param>
    ''' <param name="spMajor">Service Pack Major Version</param>
    ''' <param name="spMinor">Service Pack Minor Version</param>
    ''' <returns>String value of OS type</returns>
    ''' <remarks></remarks>
    Public Shared Function getOSInformation(Optional ByVal showDetails As Boolean = True, _
                                      Optional ByVal showOSNumOnly As Boolean = False, _
                                      Optional ByRef major As Integer = -1, _
                                      Optional ByRef minor As Integer = -1, _
                                      Optional ByRef buildNum As Integer = -1, _
                                      Optional ByVal spVersion As String = "-1", _
                                      Optional ByVal spMajor As Integer = -1, _
                                      Optional ByVal spMinor As Integer = -1) As String
        'Updated using this page as reference
        'http://msdn.microsoft.com/en-us/library/windows/desktop/ms724832(v=vs.85).aspx


        Dim udtOSInfo As OSVERSIONINFO
        udtOSInfo = New OSVERSIONINFO
        Dim udtOSInfoEx As OSVERSIONINFOEX
        udtOSInfoEx = New OSVERSIONINFOEX
        Dim lngRet As Int32 = 0
        Dim strTemp As String = String.Empty

        udtOSInfo.dwOSVersionInfoSize = Marshal.SizeOf(GetType(OSVERSIONINFO))
        udtOSInfoEx.dwOSVersionInfoSize = Marshal.SizeOf(GetType(OSVERSIONINFOEX))

        Dim returnString As String = "-1"

        Try

            ' isOSWindows10 writes major and minor through ByRef even when it returns False,
            ' storing 0 when the registry values are absent. The -1 guards below then see 0 and
            ' fill in the GetVersionEx numbers.
            If (isOSWindows10(strTemp, major, minor)) Then
                If showOSNumOnly Then
                    Return major & "." & minor
                End If
                Return strTemp
            End If
            ' Clears text left by isOSWindows10, which stores an exception message in osDetails
            ' when it fails. Without this line, that message would be appended to the returned OS
            ' name.
            strTemp = ""
            lngRet = System.Environment.OSVersion.Platform

            If lngRet = PlatformID.Win32Windows Then

                ' 95, 98, ME

                lngRet = GetVersionAdv(udtOSInfo)

                If Not major = -1 Then
                    major = udtOSInfo.dwMajorVersion
                End If

                If Not minor = -1 Then
                    minor = udtOSInfo.dwMinorVersion
                End If

                If Not buildNum = -1 Then
                    buildNum = udtOSInfo.dwBuildNumber
                End If

                If Not spVersion = "-1" Then
                    spVersion = 0
                End If

                If Not spMajor = -1 Then
                    spMajor = 0
                End If

                If Not spMinor = -1 Then
                    spMinor = 0
                End If

                If showOSNumOnly Then
                    Return udtOSInfo.dwMajorVersion & "." & udtOSInfo.dwMinorVersion & "." & udtOSInfo.dwBuildNumber
                End If

                strTemp += Environment.NewLine & "Version: " & udtOSInfo.dwMajorVersion & "." & _
                    udtOSInfo.dwMinorVersion & "." & udtOSInfo.dwBuildNumber & Environment.NewLine & udtOSInfo.szCSDVersion

                Select Case Len(udtOSInfo)
                    Case 0
                        returnString = "Windows 95"
                    Case 10
                        returnString = "Windows 98"
                    Case 9
                        returnString = "Windows ME"
                End Select

            Else

                ' NT 4 , 5 ( 2000, XP, 2003), 6 (Vista, Longhorn) and newer

                lngRet = GetVersionEx(udtOSInfoEx)

                ' The caller's -1 means "not wanted". major, minor and buildNum are written only
                ' when the caller passed in some other value, so a caller must pre-seed a variable
                ' (for example with 0) to receive a result.
                If Not major = -1 Then
                    major = udtOSInfoEx.dwMajorVersion
                End If

                If Not minor = -1 Then
                    minor = udtOSInfoEx.dwMinorVersion
                End If

                If Not buildNum = -1 Then
                    buildNum = udtOSInfoEx.dwBuildNumber
                End If

                If Not spVersion = "-1" Then
                    spVersion = udtOSInfoEx.szCSDVersion
                End If

                If Not spMajor = -1 Then
                    spMajor = udtOSInfoEx.wServicePackMajor
                End If

                If Not spMinor = -1 Then
                    spMinor = udtOSInfoEx.wServicePackMinor
                End If

                If showOSNumOnly Then
                    ' Example of the number-only form: "5.1.2600 Service Pack 3 (3.0)".
                    Return udtOSInfoEx.dwMajorVersion _
                        & "." & udtOSInfoEx.dwMinorVersion _
                        & "." & udtOSInfoEx.dwBuildNumber & " " & udtOSInfoEx.szCSDVersion _
                        & " (" & CType(udtOSInfoEx.wServicePackMajor, Integer) _
                        & "." & CType(udtOSInfoEx.wServicePackMinor, Integer) & ")"
                End If

                strTemp += Environment.NewLine & "Version: " & udtOSInfoEx.dwMajorVersion & "." & _
                    udtOSInfoEx.dwMinorVersion & "." & udtOSInfoEx.dwBuildNumber & Environment.NewLine & udtOSInfoEx.szCSDVersion _
                    & " (" & CType(udtOSInfoEx.wServicePackMajor, Integer) & "." & _
                           CType(udtOSInfoEx.wServicePackMinor, Integer) & ")"

                Select Case udtOSInfoEx.dwMajorVersion

                    ' NT4
                    Case 4
                        returnString = "Windows NT 4"

                        ' Windows 2000, XP, 2003
                    Case OSMajorVersion.VER_OS_2K_XP_2K3

                        Select Case udtOSInfoEx.dwMinorVersion
                            Case 0
                                Select Case udtOSInfoEx.wProductType
                                    Case WinPlatform.VER_NT_WORKSTATION
                                        'windows 2000
                                        returnString = "Windows 2000 Pro"
                                    Case WinPlatform.VER_NT_SERVER
                                        If (udtOSInfoEx.wSuiteMask And WinSuiteMask.VER_SUITE_DATACENTER) _
                                            = WinSuiteMask.VER_SUITE_DATACENTER Then
                                            returnString = "Windows 2000 Datacenter Server"
                                        ElseIf (udtOSInfoEx.wSuiteMask And WinSuiteMask.VER_SUITE_ENTERPRISE) _
                                            = WinSuiteMask.VER_SUITE_ENTERPRISE Then
                                            returnString = "Windows 2000 Advanced Server"
                                        ElseIf (udtOSInfoEx.wSuiteMask And WinSuiteMask.VER_SUITE_SMALLBUSINESS) _
                                            = WinSuiteMask.VER_SUITE_SMALLBUSINESS Then
                                            returnString = "Windows 2000 Small Business Server"
                                        Else
                                            returnString = "Windows 2000 Server"
                                        End If
                                    Case WinPlatform.VER_NT_DOMAIN_CONTROLLER
                                        If (udtOSInfoEx.wSuiteMask And WinSuiteMask.VER_SUITE_DATACENTER) _
                                            = WinSuiteMask.VER_SUITE_DATACENTER Then
                                            returnString = "Windows 2000 Datacenter Server Domain Controller"
                                        ElseIf (udtOSInfoEx.wSuiteMask And WinSuiteMask.VER_SUITE_ENTERPRISE) _
                                            = WinSuiteMask.VER_SUITE_ENTERPRISE Then
                                            returnString = "Windows 2000 Advanced Server Domain Controller"
                                        ElseIf (udtOSInfoEx.wSuiteMask And WinSuiteMask.VER_SUITE_SMALLBUSINESS) _
                                            = WinSuiteMask.VER_SUITE_SMALLBUSINESS Then
                                            returnString = "Windows 2000 Small Business Server Domain Controller"
                                        Else
                                            returnString = "Windows 2000 Server Domain Controller"
                                        End If
                                End Select

                            Case 1
                                If (udtOSInfoEx.wSuiteMask And WinSuiteMask.VER_SUITE_PERSONAL) _
                                                    = WinSuiteMask.VER_SUITE_PERSONAL Then
                                    returnString = "Windows XP Home Edition " & strTemp
                                Else
                                    returnString = "Windows XP Professional Edition"
                                End If

                                'Check for the product type.
                            Case 2
                                Select Case udtOSInfoEx.wProductType
                                    ' These literals are the WinPlatform values: 1 workstation, 3
                                    ' server, 2 domain controller.
                                    Case 1
                                        returnString = "Windows XP Professional x64 Edition"
                                    Case 3
                                        If GetSystemMetrics(SM_SERVERR2) = 1 Then
                                            returnString = "Windows Server 2003 R2"
                                        Else
                                            returnString = "Windows Server 2003"
                                        End If
                                    Case 2
                                        If GetSystemMetrics(SM_SERVERR2) = 1 Then
                                            returnString = "Windows Server 2003 R2 Domain Controller"
                                        Else
                                            returnString = "Windows Server 2003 Domain Controller"
                                        End If
                                End Select

                        End Select


                        ' Vista, Longhorn and then some
                    Case OSMajorVersion.VER_OS_VISTA_LONGHORN

                        ' Minor versions above 1 match no case, so the name stays "-1".
                        Select Case udtOSInfoEx.dwMinorVersion
                            Case 0
                                If udtOSInfoEx.wProductType = WinPlatform.VER_NT_WORKSTATION Then
                                    If (udtOSInfoEx.wSuiteMask And WinSuiteMask.VER_SUITE_PERSONAL) _
                                            = WinSuiteMask.VER_SUITE_PERSONAL Then
                                        returnString = "Windows Vista (Home Premium, Home Basic, or Home Ultimate) Edition"
                                    Else
                                        returnString = "Windows Vista (Enterprise or Business)"
                                    End If
                                Else
                                    returnString = "Windows Server (Longhorn)"
                                End If

                            Case 1
                                returnString = "Windows 7"


                        End Select

                    Case Else
                        returnString = "Unknown Windows Operating System"

                End Select

            End If


            If showDetails = True Then
                ' Details are appended only on this path. The registry path above returns its own
                ' text and ignores showDetails.
                returnString = returnString & " " & strTemp
            End If

        Catch
            ' Any exception replaces everything, details included, with "-1".
            returnString = "-1"
        End Try

        Return returnString

    End Function

    ''' <summary>
    ''' Retrieve info about Windows 10 OS
    ''' </summary>
    ''' <param name="osDetails"></param>
    ''' <param name="majorVersion"></param>
    ''' <param name="minorVersion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function isOSWindows10(ByRef osDetails As String, ByRef majorVersion As Integer, ByRef minorVersion As Integer) As Boolean

        Dim success As Boolean = False
        Dim regValue As String = ""
        Dim regKeyString As String = ""

        Try
            regKeyString = "Software" & Path.DirectorySeparatorChar & "Microsoft" _
                               & Path.DirectorySeparatorChar & "Windows NT" & Path.DirectorySeparatorChar & "CurrentVersion"
            ' CurrentMajorVersionNumber exists only on systems that write it. When it is absent,
            ' GetValue returns Nothing, which becomes 0 and gives False below. Any nonzero value
            ' counts, not only 10.
            majorVersion = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyString).GetValue("CurrentMajorVersionNumber")
            minorVersion = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyString).GetValue("CurrentMinorVersionNumber")
            osDetails = "Version: " & Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regKeyString).GetValue("ProductName") _
                        & " " & majorVersion & "." & minorVersion
            If majorVersion = 0 Then
                success = False
            Else
                success = True
            End If
        Catch ex As Exception
            ' On failure osDetails holds the exception message rather than OS text.
            osDetails = ex.Message
            success = False
        End Try

        Return success

    End Function

    ''' <summary>
    ''' copy directory with the option to set the progress bar and status 
    ''' label to reflect the files that are being moved
    ''' </summary>
    ''' <param name="sourcePath">path to copy everything in</param>
    ''' <param name="destPath">path to copy everything to</param>
    ''' <param name="progressBar">progressbar to set the max of and the increment</param>
    ''' <param name="statusLabel">status label to fill with the current file</param>
    ''' <remarks></remarks>
    Sub copyDirectory(ByVal sourcePath As String, _
                      ByVal destPath As String, _
                      Optional ByRef progressBar As Object = Nothing, _
                      Optional ByRef statusLabel As Object = Nothing, _
                      Optional ByVal exceptionFile As String = Nothing)

        Dim files() As String
        Dim dirs() As String
        Dim currentFile, folder, partialNewPath As String
        Dim sendToUpdater As Boolean = True

        ' These two calls sit outside the Try, so a missing sourcePath throws to the caller.
        ' Failures after this point end this folder level silently.
        files = Directory.GetFiles(sourcePath)
        dirs = Directory.GetDirectories(sourcePath)

        Try

            'Create folder if directory not yet created
            If Not Directory.Exists(destPath) Then
                Directory.CreateDirectory(destPath)
            End If

            If files.Length > 0 Then

                If progressBar IsNot Nothing Then
                    ' The bar is late-bound and is reset for every folder level. During recursion
                    ' it tracks only the files of the folder currently being copied.
                    progressBar.maximum = files.Length
                    progressBar.value = 0
                End If

                For Each currentFile In files

                    If exceptionFile Is Nothing Then
                        sendToUpdater = True
                    Else
                        ' Case-insensitive substring test on the full source path, so a match in a
                        ' folder name along the path also skips the file.
                        If Not currentFile.ToLower.Contains(exceptionFile.ToLower) Then
                            sendToUpdater = True
                        Else
                            sendToUpdater = False
                        End If
                    End If

                    If sendToUpdater Then
                        ' The relative part keeps its leading separator only when sourcePath has
                        ' no trailing one. Source "C:\a" and file "C:\a\x.dll" give "\x.dll" and
                        ' dest "D:\b\x.dll"; a source of "C:\a\" would give "D:\bx.dll". Pass both
                        ' paths without a trailing separator.
                        partialNewPath = currentFile.Remove(0, sourcePath.Length)
                        If statusLabel IsNot Nothing Then
                            statusLabel.text = "Moving Necessary file: " & partialNewPath
                        End If
                        Application.DoEvents()
                        File.Copy(currentFile, destPath & partialNewPath, True)
                        ' File.Copy with overwrite refuses a read-only destination, so the copy's
                        ' read-only bit is cleared and the next update can overwrite it.
                        Me.setReadOnly(destPath & partialNewPath, False)
                        If progressBar IsNot Nothing Then
                            progressBar.value += 1
                        End If
                    End If
                Next
            End If

            If dirs.Length > 0 Then
                'recursion - iterates subdirectories
                For Each folder In dirs
                    partialNewPath = folder.Remove(0, sourcePath.Length)
                    copyDirectory(folder, destPath & partialNewPath, progressBar, statusLabel, exceptionFile)
                    Application.DoEvents()
                Next
            End If

        Catch fileErr As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Delete directories with the option to set the progress bar and status 
    ''' label to reflect the files that are being moved
    ''' </summary>
    ''' <param name="dirPath">path to delete everything from</param>
    ''' <param name="progressBar">progressbar to set the max of and the increment</param>
    ''' <param name="statusLabel">status label to fill with the current file</param>
    ''' <remarks></remarks>
    Sub deleteDirectory(ByVal dirPath As String, _
                        Optional ByRef progressBar As Object = Nothing, _
                        Optional ByRef statusLabel As Object = Nothing)

        Dim files() As String
        Dim dirs() As String
        Dim currentFile, folder As String

        ' Outside the Try, so a missing dirPath throws to the caller.
        files = Directory.GetFiles(dirPath)
        dirs = Directory.GetDirectories(dirPath)

        Try

            If files.Length > 0 Then

                If progressBar IsNot Nothing Then
                    progressBar.maximum = files.Length
                    progressBar.value = 0
                End If
                For Each currentFile In files
                    Try
                        If statusLabel IsNot Nothing Then
                            statusLabel.text = "Removing file: " & currentFile
                        End If
                        Application.DoEvents()
                        ' File.Delete refuses read-only files. That failure is swallowed and the
                        ' file stays, which also keeps its folder from being removed below.
                        File.Delete(currentFile)
                        If progressBar IsNot Nothing Then
                            progressBar.value += 1
                        End If
                    Catch fileExp As Exception
                    End Try
                Next
            End If

            If dirs.Length > 0 Then
                'recursion - iterates subdirectories
                For Each folder In dirs
                    deleteDirectory(folder, progressBar, statusLabel)
                    Application.DoEvents()
                Next
            End If

            'delete folder if empty
            If Directory.GetFiles(dirPath).Length = 0 And Directory.GetDirectories(dirPath).Length = 0 Then
                Try
                    Dim myFolder As DirectoryInfo = New DirectoryInfo(dirPath)
                    ' The read-only attribute is cleared first so Directory.Delete is not refused
                    ' on that account.
                    myFolder.Attributes = myFolder.Attributes And Not FileAttributes.ReadOnly
                    Directory.Delete(dirPath)
                Catch dirExp As Exception
                End Try
            End If

        Catch fileErr As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Counts the number of files in the directory as well as all subdirectories
    ''' </summary>
    ''' <param name="directoryPath">path of directory to count in</param>
    ''' <returns>Number of files</returns>
    ''' <remarks></remarks>
    Function directoryFileCount(ByVal directoryPath As String) As Integer

        Dim files() As String
        Dim dirs() As String
        Dim folder As String
        Dim fileCount As Integer = 0

        files = Directory.GetFiles(directoryPath)
        dirs = Directory.GetDirectories(directoryPath)

        Try

            'make sure the directory exists and 
            'skip directory if it doesn't
            If Not Directory.Exists(directoryPath) Then
                Return 0
            End If

            'add files to overall file count
            fileCount += files.Length

            If dirs.Length > 0 Then

                'recursion - iterates subdirectories
                For Each folder In dirs
                    fileCount += directoryFileCount(folder)
                Next
            End If

        Catch fileErr As Exception

        End Try

        Return fileCount

    End Function

    ''' <summary>
    ''' Creates batch file and uses it to delete this program, then itself
    ''' </summary>
    ''' <param name="programPath">Path of the program to delete (usually the one calling it)</param>
    ''' <param name="tempPath">temporary path to create and put the batch file</param>
    ''' <remarks></remarks>
    Sub selfDestruct(ByVal programPath As String, ByVal tempPath As String)

        Dim batchPath As String
        Dim batchPathString As String = "_uninmce.bat"
        Dim destructText As String
        batchPath = tempPath & Path.DirectorySeparatorChar & batchPathString
        Dim fileStreamWriter As StreamWriter

        Dim parentDirectory As String = Directory.GetParent(programPath).ToString
        ' A running program's file cannot be deleted, so this loop retries del until the caller
        ' has exited and released the file.
        Dim text1 As String = ":Repeat" & Environment.NewLine _
            & "del " & Chr(34) & programPath & Chr(34) & Environment.NewLine _
            & "if exist " & Chr(34) & programPath & Chr(34) & " goto Repeat" & Environment.NewLine


        ' rmdir without /s removes a folder only once it is empty, so the loop retries until then.
        ' The last line deletes the batch file itself.
        Dim text2 As String = "cd .." & Environment.NewLine _
            & ":Repeat2" & Environment.NewLine _
            & "rmdir " & Chr(34) & parentDirectory & Chr(34) & Environment.NewLine _
            & "if exist " & Chr(34) & parentDirectory & Chr(34) & " goto Repeat2" & Environment.NewLine _
            & "del " & Chr(34) & batchPath & Chr(34)

        destructText = text1 & text2

        'create temp folder if does not exist already
        If Directory.Exists(tempPath) = False Then
            Directory.CreateDirectory(tempPath)
        End If

        Try

            'write batch file
            fileStreamWriter = File.CreateText(batchPath)
            fileStreamWriter.Write(destructText)
            fileStreamWriter.Close()

        Catch ex As Exception

        End Try

        'run batch file to delete this program and itself
        Shell(batchPath, AppWinStyle.Hide)

    End Sub

    ''' <summary>
    ''' Adds program to Windows Add/Remove Programs list
    ''' </summary>
    ''' <param name="registryKeyName">registry key of program added to Add/Remove Programs</param>
    ''' <param name="displayName">display Name of program</param>
    ''' <param name="version">program version</param>
    ''' <param name="uninstallExePath">path of uninstaller</param>
    ''' <remarks></remarks>
    Sub addToUninstallRegistry(ByVal installationDirectory As String, ByVal registryKeyName As String, ByVal displayName As String, ByVal version As String, ByVal uninstallExePath As String)

        'convert date to what windows accepts
        Dim regDay, regMonth, regYear As String
        regDay = Today.Day.ToString("00")
        regMonth = Today.Month.ToString("00")
        regYear = Today.Year.ToString()

        Dim regKey As Microsoft.Win32.RegistryKey
        Dim uninstKey As Microsoft.Win32.RegistryKey

        regKey = Registry.LocalMachine.OpenSubKey(Me.uninstallRegPath, True)

        ' An existing key is reopened and every value below is overwritten. There is no Try here,
        ' so a missing Uninstall key or lack of write access throws to the caller.
        uninstKey = regKey.OpenSubKey(registryKeyName, True)

        If uninstKey Is Nothing Then
            uninstKey = regKey.CreateSubKey(registryKeyName)
        End If

        ' Doubled separators collapse over repeated passes: "a\\\b" becomes "a\\b" after one pass
        ' and "a\b" after the second. A UNC path loses its leading "\\" as well.
        While installationDirectory.Contains("\\")
            installationDirectory = installationDirectory.Replace("\\", "\")
        End While

        While uninstallExePath.Contains("\\")
            uninstallExePath = uninstallExePath.Replace("\\", "\")
        End While

        'fill registry key values
        uninstKey.SetValue("DisplayName", displayName)
        uninstKey.SetValue("DisplayVersion", version)
        ' Eight digits: the four-digit year, then the two-digit month and day. This is the form
        ' Add/Remove Programs reads for InstallDate.
        uninstKey.SetValue("InstallDate", regYear & regMonth & regDay)
        uninstKey.SetValue("InstallLocation", installationDirectory)
        uninstKey.SetValue("Publisher", "BelmeMex Corporation")
        ' Registry value names are case-insensitive, so this is the same value Windows reads as
        ' UninstallString.
        uninstKey.SetValue("Uninstallstring", uninstallExePath)


    End Sub

    ''' <summary>
    ''' returns an uninstall registry value depending on what parameter is passed
    ''' along with setting the btring. Any parameter passed as -1 is treated as 
    ''' unwanted
    ''' </summary>
    ''' <param name="registryKeyName"></param>
    ''' <param name="installationDirectory"></param>
    ''' <param name="displayName"></param>
    ''' <param name="version"></param>
    ''' <param name="uninstallExePath"></param>
    ''' <remarks></remarks>
    Sub getUninstallReg(ByVal registryKeyName As String, _
                        Optional ByRef installationDirectory As String = "-1", _
                        Optional ByRef displayName As String = "-1", _
                        Optional ByRef version As String = "-1", _
                        Optional ByRef uninstallExePath As String = "-1")

        Try
            Dim key64 As Microsoft.Win32.RegistryKey

            ' The 64-bit view is checked first; the default view is used only when the key is
            ' absent there. On 32-bit Windows the 64-bit request returns the 32-bit view.
            key64 = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)

            Dim regKey64 As Microsoft.Win32.RegistryKey = key64.OpenSubKey(uninstallRegPath, True)
            Dim uninstKey64 As Microsoft.Win32.RegistryKey = regKey64.OpenSubKey(registryKeyName)

            Dim regKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey(uninstallRegPath, True)
            Dim uninstKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey(registryKeyName)

            ' Outputs are filled only for parameters the caller passed with a value other than
            ' "-1". Parameters left at "-1" are not touched.
            If uninstKey64 Is Nothing Then
                If uninstKey Is Nothing Then
                    If Not displayName = "-1" Then
                        displayName = ""
                    End If
                    If Not version = "-1" Then
                        version = ""
                    End If
                    If Not installationDirectory = "-1" Then
                        installationDirectory = ""
                    End If
                    If Not uninstallExePath = "-1" Then
                        uninstallExePath = ""
                    End If
                Else
                    If Not displayName = "-1" Then
                        displayName = uninstKey.GetValue("DisplayName").ToString
                    End If
                    If Not version = "-1" Then
                        version = uninstKey.GetValue("DisplayVersion").ToString
                    End If
                    If Not installationDirectory = "-1" Then
                        installationDirectory = uninstKey.GetValue("InstallLocation").ToString
                    End If
                    If Not uninstallExePath = "-1" Then
                        uninstallExePath = uninstKey.GetValue("Uninstallstring").ToString
                    End If
                End If


            Else
                If Not displayName = "-1" Then
                    displayName = uninstKey64.GetValue("DisplayName").ToString
                End If
                If Not version = "-1" Then
                    version = uninstKey64.GetValue("DisplayVersion").ToString
                End If
                If Not installationDirectory = "-1" Then
                    installationDirectory = uninstKey64.GetValue("InstallLocation").ToString
                End If
                If Not uninstallExePath = "-1" Then
                    uninstallExePath = uninstKey64.GetValue("Uninstallstring").ToString
                End If
            End If
        Catch ex As Exception
            ' Any missing value makes ToString throw, so every requested output is reset to empty,
            ' including ones already read.
            If Not displayName = "-1" Then
                displayName = ""
            End If
            If Not version = "-1" Then
                version = ""
            End If
            If Not installationDirectory = "-1" Then
                installationDirectory = ""
            End If
            If Not uninstallExePath = "-1" Then
                uninstallExePath = ""
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Removes program from Add/Remove Programs
    ''' </summary>
    ''' <param name="registryKeyName">registry key of program in uninstall path (should match the name in add to uninstall registry above</param>
    ''' <remarks></remarks>
    Sub removeFromUninstallRegistry(ByVal registryKeyName As String)

        Dim regKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey(uninstallRegPath, True)
        Dim uninstKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey(registryKeyName)

        If Not uninstKey Is Nothing Then
            ' DeleteSubKey throws if the key has subkeys of its own. A missing key is skipped by
            ' the check above.
            regKey.DeleteSubKey(registryKeyName)
        End If

    End Sub

    Function getMceGoldVersionFromReg() As String

        Dim regKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey(uninstallRegPath, True)
        Dim uninstKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey("MCEGold")

        If uninstKey Is Nothing Then
            ' "0.0.0" here also serves as determineInstallVersion's error value, so it means no
            ' version could be found.
            Return "0.0.0"
        Else
            Return uninstKey.GetValue("DisplayVersion").ToString
        End If

    End Function

    ''' <summary>
    ''' gets the current version in the isn file specified. If no directory path is given, it gets the information
    ''' from the reg
    ''' </summary>
    ''' <param name="isnFilePath">isn to check if provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function determineInstallVersion(ByVal isnFilePath As String) As String

        Dim ds As New DataSet
        Dim versionString As String = ""

        Try

            ' Three outcomes: a missing file falls back to the registry, a file that fails to
            ' decode gives "", and any exception gives "0.0.0".
            If File.Exists(isnFilePath) Then
                If encoder.getEncodedXMLFile(isnFilePath, ds) Then
                    versionString = ds.Tables("AppInfo").Rows(0)("version")
                End If
            Else
                versionString = getMceGoldVersionFromReg()
            End If

        Catch ex As Exception
            versionString = "0.0.0"
        End Try

        Return versionString

    End Function

    ''' <summary>
    ''' Compares current OS version with desired version and returns the boolean result
    ''' </summary>
    ''' <param name="version1">1st comparative value</param>
    ''' <param name="version2">2nd comparative value</param>
    ''' <returns>Integer value for gt, lt, or e</returns>
    ''' <remarks></remarks>
    Function compareVersions(ByVal version1 As String, ByVal version2 As String) As Integer

        ' Returns 1 when version1 is greater, -1 when it is smaller and 0 when they are equal.
        ' Callers pass the required version first, so 1 means the found version is too old.
        Dim rvVal As Integer

        Try
            Dim v1Arr() As String = version1.Split(".")

            Dim v2Arr() As String = version2.Split(".")

            Dim lToCheck As Integer

            ' Only the parts both strings share are compared. Example:
            ' compareVersions("13.0.14500.10", "13.0.1601.5") differs at the third part, where
            ' 14500 > 1601, so it returns 1.
            If v1Arr.Length > v2Arr.Length Then
                lToCheck = v2Arr.Length
            Else
                lToCheck = v1Arr.Length
            End If

            Dim v1SingVal, v2SinVal As Integer

            For i As Integer = 0 To lToCheck - 1

                v1SingVal = CType(v1Arr(i), Integer)
                v2SinVal = CType(v2Arr(i), Integer)

                Select Case v1SingVal - v2SinVal

                    Case 0
                        rvVal = 0
                    Case Is < 0
                        rvVal = -1
                        Exit For
                    Case Is > 0
                        rvVal = 1
                        Exit For
                End Select

            Next

            'if they are still equal then check to see which has more significant figures
            If rvVal = 0 Then

                If version1.Length > version2.Length Then
                    rvVal = 1
                ElseIf version1.Length < version2.Length Then
                    rvVal = -1
                End If

            End If

        Catch ex As Exception

            ' A part that is not a whole number, or a Nothing argument, ends up here and reads as
            ' equal (0). The SMO and CLR checks then treat the file as new enough.
            rvVal = 0

        End Try

        Return rvVal

    End Function

    ''' <summary>
    ''' gets the current version in the isn file specified. If no directory path is given, it gets the information
    ''' from the reg
    ''' </summary>
    ''' <param name="isnFilePath">isn to check if provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function getInstallName(ByVal isnFilePath As String) As String

        Dim ds As New DataSet
        ' Keeps this default when the file, table or column is missing; errors are rethrown rather
        ' than turned into the default.
        Dim rvName As String = "MCEGold"

        Try

            If File.Exists(isnFilePath) Then
                If encoder.getEncodedXMLFile(isnFilePath, ds) Then
                    If ds.Tables.Contains("AppInfo") Then
                        If ds.Tables("AppInfo").Columns.Contains("name") Then
                            rvName = ds.Tables("AppInfo").Rows(0)("name")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return rvName

    End Function

    ''' <summary>
    ''' Retrieves list of all added component names and relative paths to it.
    ''' </summary>
    ''' <param name="dssFile">Full path of DSS file</param>
    ''' <param name="rv">Return value for collection of component names and relative paths</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function getAddedComponentNames(ByVal dssFile As String, ByRef rv() As String) As Boolean

        Dim ds As New DataSet
        rv = New String() {""}

        Try

            If File.Exists(dssFile) Then
                If encoder.getEncodedXMLFile(dssFile, ds) Then
                    If ds.Tables.Contains("added_component") Then
                        ' Zero rows make this ReDim rv(-1), an empty array. Without the table, rv
                        ' stays the single empty string set above.
                        ReDim rv(ds.Tables("added_component").Rows.Count - 1)
                        For i As Integer = 0 To ds.Tables("added_component").Rows.Count - 1
                            rv(i) = ds.Tables("added_component").Rows(i)("component_name")
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Removes the component with the given name and version from the added component list.
    ''' </summary>
    ''' <param name="dssFile">dss file to update</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function removeComponentName(ByVal dssFile As String, ByVal componentName As String, ByVal componentVersion As String) As Boolean

        Dim ds As New DataSet
        Dim rv As Boolean = False

        Try

            If File.Exists(dssFile) Then
                If encoder.getEncodedXMLFile(dssFile, ds) Then
                    If ds.Tables.Contains("added_component") Then

                        Dim i As Integer
                        Dim foundName As Boolean = False

                        For i = 0 To ds.Tables("added_component").Rows.Count - 1

                            Dim dr As DataRow = ds.Tables("added_component").Rows(i)

                            ' Name and version must both match, trimmed and case-insensitive; only
                            ' the first matching row is removed.
                            If componentName.Trim.ToLower = dr("component_name").ToString.Trim.ToLower And _
                                componentVersion.Trim.ToLower = dr("version").ToString.Trim.ToLower Then

                                foundName = True

                                Exit For
                            End If
                        Next

                        If foundName Then

                            ' i still holds the matched row's index because the loop left with
                            ' Exit For.
                            If Not i > ds.Tables("added_component").Rows.Count Then

                                ds.Tables("added_component").Rows.RemoveAt(i)
                                ds.Tables("added_component").AcceptChanges()
                                rv = encoder.WriteEncodedXMLFile(ds.GetXml, dssFile)

                            End If

                        End If
                        
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return rv

    End Function

    ''' <summary>
    ''' Checks if MCEGold is installed in this system. Checks for both registry and components.
    ''' </summary>
    ''' <returns>True of installd false otherwise</returns>
    ''' <remarks></remarks>
    Function isMCEGoldInstalled() As Boolean

        Dim regKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey(uninstallRegPath, True)
        Dim uninstKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey("MCEGold")

        If uninstKey Is Nothing Then
            Return False
        Else

            Dim installationGeneralUserInterfacePath As String = IO.Path.Combine(uninstKey.GetValue("InstallLocation").ToString, "UI")
            Dim ui_exe As String = IO.Path.Combine(installationGeneralUserInterfacePath, "ui.exe")
            Dim sysDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.System)

            If File.Exists(ui_exe) Then

                ' Installed means three things: the uninstall key exists, ui.exe is under
                ' InstallLocation\UI, and either the dss file is there or the sys file is in
                ' System32. A key without InstallLocation throws to the caller.
                If (File.Exists(IO.Path.Combine(installationGeneralUserInterfacePath, "mcegold.dss")) = True) Or _
                    (File.Exists(IO.Path.Combine(sysDirectory, "msmg0011.sys")) = True) Then

                    Return True
                Else
                    Return False
                End If
            Else

                Return False

            End If

        End If

    End Function

    ''' <summary>
    ''' Determines from the isn file whether this is a component install.
    ''' </summary>
    ''' <param name="isnFilePath">isn to check if provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function isComponentInstall(ByVal isnFilePath As String) As Boolean

        Dim ds As New DataSet
        Dim componentInstall As Boolean = False

        Try

            If File.Exists(isnFilePath) Then
                If encoder.getEncodedXMLFile(isnFilePath, ds) Then
                    If ds.Tables.Contains("AppInfo") Then
                        If ds.Tables("AppInfo").Columns.Contains("component_install") Then
                            ' DBNull keeps False. Other values go through implicit Boolean
                            ' conversion, which accepts "true", "false" or a number; anything else
                            ' is rethrown.
                            If Not ds.Tables("AppInfo").Rows(0)("component_install") Is DBNull.Value Then
                                componentInstall = ds.Tables("AppInfo").Rows(0)("component_install")
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return componentInstall
    End Function

    ''' <summary>
    ''' Gets the component installation modes table from the isn file.
    ''' </summary>
    ''' <param name="isnFilePath">isn to check if provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function getComponentInstallMode(ByVal isnFilePath As String) As DataTable

        Dim ds As New DataSet
        Dim dt As New DataTable

        Try
            dt = Nothing


            If File.Exists(isnFilePath) Then
                If encoder.getEncodedXMLFile(isnFilePath, ds) Then
                    If ds.Tables.Contains("component_installation_modes") Then
                        ' Copy detaches the table from the local DataSet. Nothing is returned when
                        ' the file or the table is missing.
                        dt = ds.Tables("component_installation_modes").Copy
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Determines if the appmode given in the dss file is part of the modes given in the component install mode table.
    ''' </summary>
    ''' <param name="dssFile"></param>
    ''' <param name="compIsnFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function isCompInstallModeMatchingMCEGoldMode(ByVal dssFile As String, ByVal compIsnFile As String) As Boolean

        Dim rvBoolean As Boolean = False

        Dim mceGoldDss As New DataSet
        Dim compIsn As New DataSet

        Dim drAppMode As DataRow
        Dim drComponentInstallMode() As DataRow

        Try

            If File.Exists(dssFile) And File.Exists(compIsnFile) Then

                'get dss
                encoder.getEncodedXMLFile(dssFile, mceGoldDss)

                'get isn
                encoder.getEncodedXMLFile(compIsnFile, compIsn)

                'enumurate over all the table rows in the component isn
                If compIsn.Tables.Contains("component_installation_modes") Then

                    ' True as soon as any appmode of the dss appears in the component's mode list.
                    ' The mode is placed in the filter unquoted, so it must be a plain number.
                    For Each drAppMode In mceGoldDss.Tables("appmode").Rows

                        'select each the rows matching the appmode in the component isn datatable
                        drComponentInstallMode = compIsn.Tables("component_installation_modes").Select("mode=" & drAppMode.Item("mode"))

                        'if something has been selected then the proper component install mode exists
                        If drComponentInstallMode.Length > 0 Then

                            'set boolean to true and exit
                            rvBoolean = True
                            Exit For

                        End If

                    Next

                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

        'return boolean
        Return rvBoolean

    End Function

    Public Function getSuiteName(ByVal regFilePath As String) As String

        Dim xmlds As New DataSet
        Dim suiteNameString As String = ""

        Try

            If File.Exists(regFilePath) Then

                'get the mce gold registry file
                If encoder.getEncodedXMLFile(regFilePath, xmlds) Then

                    ' A missing table, row or column all end in "" through the Catch.
                    suiteNameString = xmlds.Tables("suite").Rows(0).Item("name")

                End If

            Else

                suiteNameString = ""
            End If

        Catch ex As Exception

            suiteNameString = ""

        End Try

        Return suiteNameString

    End Function

    Public Function getAppMode(ByVal sysFile As String) As Integer

        Dim dsSysFile As New DataSet
        Dim returnValue As Integer = -1

        Try

            'get the entity in the .sys file
            dsSysFile = encoder.getEncodedXMLFileWithUnknownEncoding(sysFile)

            'get the appmode out of the sys update
            If Not dsSysFile Is Nothing Then

                ' With several modes, stationaryTester (6) is looked for before fieldTester (2).
                ' If neither is present, the result stays -1.
                If dsSysFile.Tables("appmode").Rows.Count > 1 Then

                    'means multiple appmodes in file
                    'give priority to field tester
                    Dim appModePriorityArray() As String = {CType(appMode.stationaryTester, String), _
                                                            CType(appMode.fieldTester, String)}
                    Dim datarowArray() As DataRow
                    For i As Integer = 0 To appModePriorityArray.Length - 1
                        datarowArray = dsSysFile.Tables("appmode").Select("mode='" & appModePriorityArray(i) & "'")
                        If datarowArray.Length > 0 Then
                            returnValue = CType(appModePriorityArray(i), Integer)
                            Exit For
                        End If
                    Next

                Else

                    ' A single row is used as is; an empty table makes Rows(0) throw, which also
                    ' yields -1.
                    returnValue = CType(dsSysFile.Tables("appmode").Rows(0)("mode").ToString, Integer)

                End If

            End If

        Catch ex As Exception
            returnValue = -1

        End Try

        Return returnValue

    End Function

    Function getSPVersion(ByVal isnFilePath As String) As String

        Dim ds As New DataSet
        Dim spVersion As String = ""

        Try

            If File.Exists(isnFilePath) Then
                If encoder.getEncodedXMLFile(isnFilePath, ds) Then
                    If ds.Tables.Contains("AppInfo") Then
                        If ds.Tables("AppInfo").Columns.Contains("sp_version") Then
                            spVersion = ds.Tables("AppInfo").Rows(0)("sp_version")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            spVersion = ""
        End Try


        Return spVersion
    End Function

    Function isSPIncluded(ByVal isnFilePath As String) As Integer

        Dim ds As New DataSet
        Dim includeSp As Integer = -1

        Try
            If File.Exists(isnFilePath) Then
                If encoder.getEncodedXMLFile(isnFilePath, ds) Then
                    If ds.Tables.Contains("AppInfo") Then
                        If ds.Tables("AppInfo").Columns.Contains("sp_only") Then
                            ' Converted implicitly to Integer. A missing column or file keeps -1,
                            ' and non-numeric text also gives -1 through the Catch.
                            includeSp = ds.Tables("AppInfo").Rows(0)("sp_only")
                        End If
                    End If
                End If
            End If

        Catch
            includeSp = -1
        End Try


        Return includeSp

    End Function

    Function getSRVersion(ByVal isn_file_path As String) As String

        Dim ds As New DataSet
        Dim SRVersion As String = ""

        Try

            If File.Exists(isn_file_path) Then
                If encoder.getEncodedXMLFile(isn_file_path, ds) Then
                    If ds.Tables.Contains("AppInfo") Then
                        If ds.Tables("AppInfo").Columns.Contains("sr_version") Then
                            SRVersion = ds.Tables("AppInfo").Rows(0)("sr_version")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            SRVersion = ""
        End Try


        Return SRVersion
    End Function

    Function isSRIncluded(ByVal isn_file_path As String) As Integer

        Dim ds As New DataSet
        Dim includeSR As Integer = -1

        Try

            If File.Exists(isn_file_path) Then
                If encoder.getEncodedXMLFile(isn_file_path, ds) Then
                    If ds.Tables.Contains("AppInfo") Then
                        If ds.Tables("AppInfo").Columns.Contains("sr_only") Then
                            includeSR = ds.Tables("AppInfo").Rows(0)("sr_only")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            includeSR = -1
        End Try

        Return includeSR
    End Function

    Public Function getModelName(ByVal sysFile As String) As String

        Dim dsSysFile As New DataSet
        Dim modelName As String = ""

        'get the entity in the .sys file
        If encoder.getEncodedXMLFile(sysFile, dsSysFile) Then

            Try

                ' A decode failure and a missing model both give "".
                modelName = dsSysFile.Tables("model").Rows(0).Item("name")

            Catch ex As Exception
                modelName = ""
            End Try

        End If

        Return modelName

    End Function

    Public Function getModelNameFromModelRefID(ByVal modelDefFilePath As String, ByVal modelRefID As String) As String

        Dim dsModelDefFile As New DataSet

        Dim modelName As String = "-1"

        'get the entity in the model definition file
        If encoder.getEncodedXMLFile(modelDefFilePath, dsModelDefFile) Then

            Try

                ' No matching id makes (0) throw, giving "-1". The number column is returned, not
                ' a name column.
                modelName = dsModelDefFile.Tables("ref_model").Select("id='" & modelRefID & "'")(0).Item("number")

            Catch ex As Exception
                modelName = "-1"
            End Try

        End If

        'return model name
        Return modelName

    End Function

    Public Function getComponents(ByVal regFilePath As String) As DataTable

        Dim xmlds As New DataSet
        Dim componentDataTable As New DataTable("components")
        Dim col As New DataColumn("component_name")
        componentDataTable.Columns.Add(col)
        col = New DataColumn("component_folder")
        componentDataTable.Columns.Add(col)

        Dim componentDataRow As DataRow
        Dim tableRow As DataRow
        Dim partialPathArray() As String

        Try

            If File.Exists(regFilePath) Then

                'get the mce gold registry file
                If encoder.getEncodedXMLFile(regFilePath, xmlds) Then

                    'go through each component in the reg file
                    For Each tableRow In xmlds.Tables("assembly").Rows

                        'get interface location in the reg file and update it
                        componentDataRow = componentDataTable.NewRow

                        componentDataRow("component_name") = tableRow("ComponentName")

                        ' The first non-empty of the first two segments becomes the folder:
                        ' "\Reports\x.dll" and "Reports\x.dll" both give "Reports", and "\" gives
                        ' "".
                        partialPathArray = tableRow("InterfaceLocation").ToString.Split("\")

                        If partialPathArray(0) = "" Then
                            If partialPathArray.Length >= 2 AndAlso partialPathArray(1) <> "" Then
                                componentDataRow("component_folder") = partialPathArray(1)
                            Else
                                componentDataRow("component_folder") = ""
                            End If
                        Else
                            componentDataRow("component_folder") = partialPathArray(0)
                        End If

                        componentDataTable.Rows.Add(componentDataRow)

                    Next

                End If


            Else

                ' A missing file gives Nothing, while a file that fails to decode returns the
                ' empty table, so callers see two different results.
                componentDataTable = Nothing


            End If

        Catch ex As Exception

            componentDataTable = Nothing

        End Try

        Return componentDataTable

    End Function

    Public Function getComponentFiles(ByVal componentTable As DataTable, ByVal isnFilePath As String) As DataTable

        Dim ds As New DataSet
        Dim componentDataTable As New DataTable("components")
        Dim col As New DataColumn("component_files")
        componentDataTable.Columns.Add(col)

        Dim componentDataRow As DataRow
        Dim fileRows() As DataRow
        Dim tableRow, fileRow As DataRow

        Try

            If File.Exists(isnFilePath) Then

                If encoder.getEncodedXMLFile(isnFilePath, ds) Then

                    'go through each component's files
                    For Each tableRow In componentTable.Rows

                        ' The component name is quoted into the filter. A name with an apostrophe
                        ' breaks it, and the whole result becomes Nothing.
                        fileRows = ds.Tables("files").Select("component='" & tableRow("component_name") & "'")

                        For Each fileRow In fileRows

                            componentDataRow = componentDataTable.NewRow
                            componentDataRow("component_files") = Path.Combine(fileRow("path"), fileRow("name"))
                            componentDataTable.Rows.Add(componentDataRow)

                        Next

                    Next

                End If


            Else

                componentDataTable = Nothing


            End If

        Catch ex As Exception

            componentDataTable = Nothing

        End Try

        Return componentDataTable

    End Function

    Function addToMCEReg(ByVal mceRegFullPath As String, ByVal serviceLocation As String, ByVal className As String, ByVal interfaceLocation As String, ByVal componentName As String) As Boolean

        Try
            Dim ds As New DataSet
            Dim drNewComp As DataRow
            Dim componentFound As Boolean = False
            Dim maxOrderNum As Integer = 0

            If File.Exists(mceRegFullPath) Then

                'gets xml from reg file
                encoder.getEncodedXMLFile(mceRegFullPath, ds)

                ' find component in reg file 
                For Each drNewComp In ds.Tables("assembly").Rows

                    ' Every matching row is updated. The scan does not stop at a match because it
                    ' also collects the highest Order.
                    If drNewComp("ComponentName").ToString.ToLower.Trim = componentName.ToLower.Trim Then
                        drNewComp("ServiceLocation") = serviceLocation
                        drNewComp("ClassName") = className
                        drNewComp("InterfaceLocation") = interfaceLocation
                        componentFound = True
                    End If

                    ' Order compares loosely as a number, and a new component gets one above the
                    ' highest: orders 1, 2 and 5 give 6.
                    If drNewComp("Order") > maxOrderNum Then
                        maxOrderNum = CInt(drNewComp("Order"))
                    End If

                Next

                'if component does not exist then creates a new datarow and adds it into the reg file
                If Not componentFound Then

                    drNewComp = ds.Tables("assembly").NewRow

                    drNewComp("ServiceLocation") = serviceLocation
                    drNewComp("ClassName") = className
                    drNewComp("InterfaceLocation") = interfaceLocation
                    drNewComp("ComponentName") = componentName
                    drNewComp("Order") = maxOrderNum + 1

                    ds.Tables("assembly").Rows.Add(drNewComp)

                End If


                'change the xml into update string and write it to reg file
                Dim updateString As String = ds.GetXml()
                If encoder.WriteEncodedXMLFile(updateString, mceRegFullPath) Then

                    Return True

                Else

                    Return False

                End If

            Else

                ' This method shows a message box itself when the file is missing, before
                ' returning False.
                MessageBox.Show("The Registry File Could Not Be Found", "Missing File", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Sub removeFromMCEReg(ByVal mceRegFullPath As String, ByVal componentName As String)

        Try
            Dim ds As New DataSet
            Dim drComp() As DataRow
            Dim regMessage As String
            Dim regTitle As String

            'sets registry path in case it is modular install
            Dim regMain As String = mceRegFullPath

            If File.Exists(regMain) Then
                'gets xml from reg file
                encoder.getEncodedXMLFile(regMain, ds)
                'find if component exists in reg file
                drComp = ds.Tables("assembly").Select("ComponentName='" & componentName.Trim & "'")

                If drComp.Length > 0 Then

                    ds.Tables("assembly").Rows.Remove(drComp(0))
                    ds.AcceptChanges()
                    'component found so remove it from reg file
                    Dim updateString As String = ds.GetXml()
                    If encoder.WriteEncodedXMLFile(updateString, regMain) Then
                        regMessage = "The Registry File Has Been Updated"
                        regTitle = "File Updated"
                    Else
                        regMessage = "The Registry File Could Not Be Updated"
                        regTitle = "Update Failed"
                    End If
                Else
                    regMessage = "Component does not exist"
                    regTitle = "Missing Component"
                End If

            Else

                regMessage = "The Registry File Could Not Be Found"
                regTitle = "Missing File"
            End If

            MessageBox.Show(regMessage, regTitle)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Sub updateIsnFile(ByVal isn_file_path As String, ByVal installation_isn_file_path As String)


        ' When the installed isn file does not exist yet, the installation copy is copied over
        ' whole instead of merged.
        If File.Exists(isn_file_path) Then

            If File.Exists(installation_isn_file_path) Then

                Dim ds_current_isn As New DataSet
                Dim ds_installation_isn As New DataSet

                encoder.getEncodedXMLFile(isn_file_path, ds_current_isn)
                encoder.getEncodedXMLFile(installation_isn_file_path, ds_installation_isn)

                Try

                    'appinfo table
                    'copies appinfo from installation isn to mce (this way it will not need to be updated when a new installation is made)
                    ds_current_isn.Tables("AppInfo").Rows(0)("version") = ds_installation_isn.Tables("AppInfo").Rows(0)("version")

                    ' sp_info follows the installation file: it is added and copied when present
                    ' there, and dropped here when absent there.
                    If ds_installation_isn.Tables("AppInfo").Columns.Contains("sp_info") Then

                        Try
                            If Not ds_current_isn.Tables("AppInfo").Columns.Contains("sp_info") Then
                                Dim col As New DataColumn("sp_info")
                                ds_current_isn.Tables("AppInfo").Columns.Add(col)
                            End If

                            ds_current_isn.Tables("AppInfo").Rows(0)("sp_info") = ds_installation_isn.Tables("AppInfo").Rows(0)("sp_info")


                        Catch ex As Exception
                        End Try

                    ElseIf ds_current_isn.Tables("AppInfo").Columns.Contains("sp_info") Then

                        Try

                            ds_current_isn.Tables("AppInfo").Columns.Remove("sp_info")


                        Catch ex As Exception


                        End Try

                    End If

                    If ds_installation_isn.Tables("AppInfo").Columns.Contains("sr_info") Then

                        Try
                            If Not ds_current_isn.Tables("AppInfo").Columns.Contains("sr_info") Then
                                Dim col As New DataColumn("sr_info")
                                ds_current_isn.Tables("AppInfo").Columns.Add(col)
                            End If

                            ds_current_isn.Tables("AppInfo").Rows(0)("sr_info") = ds_installation_isn.Tables("AppInfo").Rows(0)("sr_info")


                        Catch ex As Exception


                        End Try

                    ElseIf ds_current_isn.Tables("AppInfo").Columns.Contains("sr_info") Then

                        Try


                        Catch ex As Exception


                        End Try

                    End If

                    'files
                    Dim drInstallationISNRow As DataRow
                    Dim drCurrentISNRows() As DataRow
                    Dim drCurrentRow As DataRow
                    For Each drInstallationISNRow In ds_installation_isn.Tables("files").Rows

                        ' Rows match on name plus path. Matches are overwritten, new rows are
                        ' appended, and rows only in the current file are kept. An apostrophe in
                        ' either value breaks the filter and abandons the whole merge.
                        drCurrentISNRows = ds_current_isn.Tables("files").Select("name='" & drInstallationISNRow("name") & "' and path='" & drInstallationISNRow("path") & "'")

                        If drCurrentISNRows.Length > 0 Then 'means exists well update

                            drCurrentRow = drCurrentISNRows(0)

                            drCurrentRow("name") = drInstallationISNRow("name")
                            drCurrentRow("component") = drInstallationISNRow("component")
                            drCurrentRow("path") = drInstallationISNRow("path")
                            drCurrentRow("modified_date") = drInstallationISNRow("modified_date")
                            drCurrentRow("file_version") = drInstallationISNRow("file_version")
                            drCurrentRow("assembly_version") = drInstallationISNRow("assembly_version")
                            drCurrentRow("overwrite") = drInstallationISNRow("overwrite")

                        Else 'does not exist so add it

                            drCurrentRow = ds_current_isn.Tables("files").NewRow

                            drCurrentRow("name") = drInstallationISNRow("name")
                            drCurrentRow("component") = drInstallationISNRow("component")
                            drCurrentRow("path") = drInstallationISNRow("path")
                            drCurrentRow("modified_date") = drInstallationISNRow("modified_date")
                            drCurrentRow("file_version") = drInstallationISNRow("file_version")
                            drCurrentRow("assembly_version") = drInstallationISNRow("assembly_version")
                            drCurrentRow("overwrite") = drInstallationISNRow("overwrite")

                            ds_current_isn.Tables("files").Rows.Add(drCurrentRow)


                        End If

                        ds_current_isn.Tables("files").AcceptChanges()

                    Next

                    'folders
                    For Each drInstallationISNRow In ds_installation_isn.Tables("folders").Rows

                        ' Folders merge the same way, keyed on folderPath only.
                        drCurrentISNRows = ds_current_isn.Tables("folders").Select("folderPath='" & drInstallationISNRow("folderPath") & "'")

                        If drCurrentISNRows.Length > 0 Then 'means exists well update

                            drCurrentRow = drCurrentISNRows(0)

                            drCurrentRow("folderPath") = drInstallationISNRow("folderPath")

                        Else 'does not exist so add it

                            drCurrentRow = ds_current_isn.Tables("folders").NewRow

                            drCurrentRow("folderPath") = drInstallationISNRow("folderPath")

                            ds_current_isn.Tables("folders").Rows.Add(drCurrentRow)

                        End If

                        ds_current_isn.Tables("folders").AcceptChanges()

                    Next

                    'write the update string
                    Dim updateString As String = ds_current_isn.GetXml()
                    ' Written only after both merges succeed, so any error leaves the file as it
                    ' was.
                    encoder.WriteEncodedXMLFile(updateString, isn_file_path)


                Catch ex As Exception

                End Try

            End If

        Else
            If File.Exists(installation_isn_file_path) Then
                File.Copy(installation_isn_file_path, isn_file_path, True)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Adds newly installed component to added component list in MCEGold.dss file.
    ''' </summary>
    ''' <param name="dssFilePath"></param>
    ''' <param name="newComponentName"></param>
    ''' <param name="newComponentVersion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function addComponentToDSS(ByVal dssFilePath As String, ByVal newComponentName As String, ByVal newComponentVersion As String) As Boolean

        Dim ds As New DataSet
        Dim dt As DataTable
        Dim col As DataColumn
        Dim dr As DataRow

        Dim result As Boolean = False

        Try

            'retrieve xml file for dss
            If File.Exists(dssFilePath) Then
                ' No duplicate check: each call appends a row, even for a name and version already
                ' listed.
                If encoder.getEncodedXMLFile(dssFilePath, ds) Then

                    'check if added component table exists and add if not
                    If Not ds.Tables.Contains("added_component") Then

                        'create table
                        dt = New DataTable("added_component")
                        'create table columns
                        col = New DataColumn("component_name")
                        dt.Columns.Add(col)
                        col = New DataColumn("version")
                        dt.Columns.Add(col)

                        'add table to set
                        ds.Tables.Add(dt)
                        ds.AcceptChanges()

                    End If

                    'create datarow
                    dr = ds.Tables("added_component").NewRow

                    dr("component_name") = newComponentName
                    dr("version") = newComponentVersion

                    ds.Tables("added_component").Rows.Add(dr)
                    ds.AcceptChanges()

                    Dim updateString As String = ds.GetXml()
                    encoder.WriteEncodedXMLFile(updateString, dssFilePath)
                    result = True

                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return result

    End Function

    Function getLockoutComponentName(ByVal modelID As Integer, ByVal modelDefFile As String) As Integer

        Dim lockoutComponentName As Integer = 0

        Try

            Dim ms As New System.IO.MemoryStream
            Dim xdModel As New System.Xml.XmlDocument
            Dim modelName As String = ""
            Dim sCertMA As String = ""
            Dim mdDataArray() As Byte
            Dim xnModelList, xnModelData As System.Xml.XmlNodeList
            Dim xnModel As System.Xml.XmlNode

            'getbinary data from mce gold_ee
            encoder.getEncodedXMLFile(modelDefFile, ms)

            'get model definition from mce gold_ee
            ReDim mdDataArray(ms.Length - 1)
            ms.Read(mdDataArray, 0, ms.Length)
            ms.Close()

            ' ASCII decoding turns any non-ASCII byte into "?", so the model file must be plain
            ' ASCII XML.
            sCertMA = New String(System.Text.Encoding.ASCII.GetChars(mdDataArray))
            xdModel.LoadXml(sCertMA)
            xnModelList = xdModel.SelectNodes("key_def/ref_model")
            For Each xnModel In xnModelList
                xnModelData = xnModel.ChildNodes
                ' Each ref_model's first child is taken as the id, and the second as the name of
                ' the element holding lockout_ComponentName. 0 is returned when either lookup
                ' finds nothing.
                If xnModelData(0).InnerText = modelID Then
                    modelName = xnModelData(1).InnerText
                    'gets the ref model and is looking for number field
                    xnModelData = xdModel.SelectNodes("key_def/" & modelName & "/lockout_ComponentName")
                    'makes sure ref model value was found, set value if found
                    If xnModelData.Count > 0 Then
                        lockoutComponentName = CType(xnModelData(0).InnerText, Integer)
                    End If
                    Exit For
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try

        Return lockoutComponentName

    End Function


    'Check if UAC is turned on. To write to Program Files directory without admin privileges must be turned off.
    Function isUACTurnedOn() As Boolean

        Dim isTurnedOn As Boolean = True
        Dim regValue As String = ""

        Dim usbExpressRegPath As String = "SOFTWARE" & Path.DirectorySeparatorChar & "Microsoft" _
            & Path.DirectorySeparatorChar & "Windows" & Path.DirectorySeparatorChar & "CurrentVersion" _
            & Path.DirectorySeparatorChar & "Policies" & Path.DirectorySeparatorChar & "System"

        Try

            ' EnableLUA is a DWORD read as text. "0" means off, a missing value keeps True, and a
            ' missing policy key throws and gives False.
            regValue = Registry.LocalMachine.OpenSubKey(usbExpressRegPath).GetValue("EnableLUA")

            'value should be 0 if UAC is off
            If regValue = "0" Then
                isTurnedOn = False
            End If

        Catch ex As Exception
            isTurnedOn = False

        End Try

        Return isTurnedOn

    End Function

    Public Function doesVDExist(ByVal rootIISPath As String, ByVal VirtDirName As String) As Boolean
        Dim blExists As Boolean = False
        Try
            Dim objVD As DirectoryEntry
            objVD = New DirectoryEntry(rootIISPath)


            ' Search for the name of the virtual directory in children
            ' collection of the current web
            For Each oSub As DirectoryEntry In objVD.Children
                ' Child names are compared case-insensitively; any failure opening the path is
                ' rethrown.
                If oSub.Name.ToLower = VirtDirName.ToLower Then
                    blExists = True
                    Exit For
                End If
            Next

        Catch ex As Exception
            Throw ex
        End Try
        Return blExists
    End Function

    'Creates a virtual directory in the given Web site/IIS Server
    Public Function createVirtualDirectory( _
    ByVal rootIISPath As String, ByVal VirtDirName As String, ByVal VirtDirPath As String, ByVal ReadAccess As Boolean, ByVal ScriptAccess As Boolean, ByVal VirtDirAlias As String) As Boolean
        'Returns True if creation was successful, False otherwise.

        createVirtualDirectory = False
        Try

            Dim objRoot = GetObject(rootIISPath)

            ' Creates virtual directory IISWebVirtualDir class and pass 
            ' the virtual directory (alias) name
            Dim objVD = objRoot.Create("IIsWebVirtualDir", VirtDirName)

            ' Set the physical path
            objVD.Put("Path", VirtDirPath)

            ' The Put calls only stage values. SetInfo below commits the new directory and all its
            ' properties in one step.
            objVD.Put("AccessRead", ReadAccess)

            objVD.Put("AccessScript", ScriptAccess)

            ' Creates an IIS application and run the application in a separate
            ' memory space.
            ' Note: The constant for this is 1.
            objVD.AppCreate2(1)

            ' Set the application name 
            objVD.Put("AppFriendlyName", VirtDirAlias)

            ' Save the changes
            objVD.SetInfo()

            createVirtualDirectory = True

        Catch ex As Exception
            Throw ex
        End Try
        Return createVirtualDirectory
    End Function

    'Deletes an existing virtual directory from a given Web site/IIS server
    Public Function deleteVirtualDirectory(ByVal rootIISPath As String, ByVal VirtDirName As String) As Boolean
        'Returns True if deletion was successful, False otherwise.
        deleteVirtualDirectory = False

        Dim objIIS, objVD As Object

        Try
            ' Deletes virtual directory app
            objVD = GetObject(rootIISPath & "/" & VirtDirName)
            ' The application definition is removed and saved before the directory node is deleted
            ' from its parent.
            objVD.AppDeleteRecursive()
            objVD.SetInfo()
            objVD = Nothing

            ' Deletes virtual directory
            objIIS = GetObject(rootIISPath)
            objIIS.Delete("IIsWebVirtualDir", VirtDirName)

            objIIS = Nothing

            deleteVirtualDirectory = True
        Catch c As System.Runtime.InteropServices.COMException

            Throw c

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    'returns whether iis is installed on the pc
    Public Function isIISInstalled() As Boolean

        Dim myIISAndCompClass As New IISAndCompDetection
        Dim success As Boolean = False

        success = myIISAndCompClass.isIISInstalled(IISVersion.IIS7)

        Return success

    End Function

    Public Function getIISVersion() As String

        Try

            'iis7 reg location
            Dim regPath As String = "Software" & Path.DirectorySeparatorChar & "Microsoft" _
                & Path.DirectorySeparatorChar & "InetStp"
            ' VersionString is returned as stored. A missing InetStp key makes OpenSubKey return
            ' Nothing, and the -1 below comes back as the text "-1".
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regPath).GetValue("VersionString")


        Catch ex As Exception

            Return -1
        End Try

    End Function

    Sub installIIS(ByVal installationPath As String, Optional ByVal iisPath As String = "", Optional ByVal dirName As String = "")

        ' The defaults target the first web site's root on this machine; empty arguments keep
        ' them.
        Dim iisFolderPath As String = "IIS://localhost/W3SVC/1/Root"
        Dim folderName As String = "PdWSLite"


        If Not iisPath = "" Then
            iisFolderPath = iisPath
        End If
        If Not dirName = "" Then
            folderName = dirName
        End If

        Dim vDirPath As String = installationPath
        Dim canDelete As Boolean = True


        'first, uninstall previous web server
        'test to see if directory path exists (IIS is installed)
        If Directory.Exists(vDirPath) Then

            'test if virtual directory exists
            If Me.doesVDExist(iisFolderPath, folderName) Then

                'if exists then delete
                canDelete = Me.deleteVirtualDirectory(iisFolderPath, folderName)

            End If

            'create new virtual directory if previous could be deleted
            If canDelete Then

                Me.createVirtualDirectory(iisFolderPath, folderName, vDirPath, True, True, folderName)

            End If

        End If


    End Sub

    ''' <summary>
    ''' Moves MCIRunM components to MCE folder and deletes MCIRunM and then removes from reg
    ''' </summary>
    ''' <param name="installationPath"></param>
    ''' <remarks></remarks>
    Sub installMCIRunMComponents(ByVal installationPath As String)

        Dim mciIterator As Integer = 0
        Dim mciRunMPath As String = Path.Combine(installationPath, "MCIRunM")
        Dim mcePath As String = Path.Combine(installationPath, "MCE")
        Dim regPath As String = installationPath & Path.DirectorySeparatorChar & "UI" & Path.DirectorySeparatorChar & "mcegold.reg"
        Dim compName As String = "MCIRunM"
        Dim mciComponents() As String = {"USBHID.dll", "SiUtil.dll", "SiUSBXp.dll"}

        Dim myInstallClass As New installations

        'delete MCIRunM folder and get components installed
        For mciIterator = 0 To mciComponents.Length - 1

            Dim mciCompPath As String = mciRunMPath & Path.DirectorySeparatorChar & mciComponents(mciIterator)
            Dim mceCompPath As String = mcePath & Path.DirectorySeparatorChar & mciComponents(mciIterator)


            'move component to MCE folder if it exists
            If File.Exists(mciCompPath) Then

                If File.Exists(mceCompPath) Then
                    File.Delete(mceCompPath)
                End If

                ' Files are copied before the MCIRunM folder is deleted, and the registry entry is
                ' removed last. With no Try here, a failure stops the sequence at that step and
                ' the entry is kept.
                File.Copy(mciCompPath, mceCompPath, True)
                myInstallClass.setReadOnly(mceCompPath, False)

            End If

        Next

        'delete mcirunm folder
        Directory.Delete(mciRunMPath, True)

        'remove mcirunm from registry
        Me.removeFromMCEReg(regPath, compName)

    End Sub

    ''' <summary>
    ''' Installs the MCEGold addin for MS word using VSTO.
    ''' </summary>
    ''' <param name="installationPath">Application path for the MCEGold_EE</param>
    ''' <remarks></remarks>
    Sub installMCEGoldWordAddIn(ByVal installationPath As String)

        Try

            Dim word_addin_location As String = IO.Path.Combine(Directory.GetParent(Application.StartupPath).ToString, "MCEGoldWordAddIn")
            Dim word_addin_app_location As String = IO.Path.Combine(Directory.GetParent(installationPath).ToString, "MCEGoldWordAddIn")

            'copy the word add in to the MCEGold_EE
            If Directory.Exists(word_addin_location) Then
                ' The add-in folder beside the startup folder is copied, overwriting, to the same
                ' name beside installationPath. setup.exe then runs from the destination even when
                ' no copy took place.
                My.Computer.FileSystem.CopyDirectory(word_addin_location, word_addin_app_location, True)
            End If

            'create new process to launch addin installer
            Dim word_addin_process As New Process

            'gets the installer and launches it
            word_addin_process.StartInfo.FileName = IO.Path.Combine(word_addin_app_location, "setup.exe")
            word_addin_process.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            word_addin_process.Start()
            ' Waits for setup.exe to exit; its exit code is not read.
            word_addin_process.WaitForExit()
            word_addin_process.Close()

        Catch ex As Exception
            MessageBox.Show("Error installing Word Add In", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Public Function isVC2Installed() As Boolean

        Dim isInstalled As Boolean = False
        Dim regValue As String = ""

        Dim versionNum As String = ""
        Dim regKeyString As String = "SOFTWARE"

        Try

            If getSysBitSize() = 64 Then

                regKeyString &= Path.DirectorySeparatorChar & "Wow6432Node"
            End If

            'key for 64-bit system
            regKeyString &= Path.DirectorySeparatorChar & "Microsoft" & Path.DirectorySeparatorChar _
                & "Windows" & Path.DirectorySeparatorChar & "CurrentVersion" & Path.DirectorySeparatorChar _
                & "Uninstall" & Path.DirectorySeparatorChar & "{837b34e3-7c30-493c-8f6a-2b0f04e2912c}"

            ' Only the exact DisplayVersion "8.0.59193" counts. Wow6432Node is added on 64-bit
            ' Windows, as in isUSBExpressInstalled.
            versionNum = Registry.LocalMachine.OpenSubKey(regKeyString).GetValue("DisplayVersion")

            'check to see if version number is correct
            If versionNum = "8.0.59193" Then

                isInstalled = True

            End If

        Catch ex As Exception
            isInstalled = False

        End Try

        Return isInstalled

    End Function

    Public Function isVCSP1Installed() As Boolean

        Dim isInstalled As Boolean = False
        Dim regValue As String = ""

        Dim versionNum As String
        Dim regKeyString As String = "SOFTWARE"

        Try

            regKeyString &= Path.DirectorySeparatorChar & "Microsoft" & Path.DirectorySeparatorChar _
                & "Windows" & Path.DirectorySeparatorChar & "CurrentVersion" & Path.DirectorySeparatorChar _
                & "Uninstall"

            Using key = Registry.LocalMachine.OpenSubKey(regKeyString)

                If key Is Nothing Then

                    Return False

                End If

                Dim subKeyNames As String() = key.GetSubKeyNames()

                For Each subkeyName As String In key.GetSubKeyNames()

                    Try

                        Using subkey As RegistryKey = Registry.LocalMachine.OpenSubKey(regKeyString + "\" + subkeyName)

                            Dim diplayedName As String = TryCast(subkey.GetValue("DisplayName").ToString(), String)
                            If Not String.IsNullOrEmpty(diplayedName) Then
                                ' "C++ 2015-20" already covers the first pattern and matches any
                                ' "2015-20xx" redistributable name. Only the default registry view
                                ' is scanned.
                                If diplayedName.Contains("C++ 2015-2019 Redistributable") Or diplayedName.Contains("C++ 2015-20") Then

                                    Return True

                                End If
                            End If
                        End Using

                    Catch

                    End Try

                Next

                Return False

            End Using

        Catch

            Return False

        End Try

        Return isInstalled

    End Function

    Public Function getAppInfoVersionFromISN(ByVal isnFilePath As String) As String

        Dim ds As New DataSet

        Dim returnVersion As String = ""

        Try

            If File.Exists(isnFilePath) Then

                If encoder.getEncodedXMLFile(isnFilePath, ds) Then

                    If ds.Tables("AppInfo").Columns.Contains("version") Then

                        returnVersion = CType(ds.Tables("AppInfo").Rows(0)("version"), String)

                    End If

                End If

            End If

        Catch ex As Exception

            returnVersion = ""

        End Try

        Return returnVersion

    End Function

    Public Function getInstallDBVersion(ByVal isnFilePath As String) As String

        Dim ds As New DataSet

        'default Value '1004.002.001' so that createEntityTable function
        'initializes correct db
        Dim returnVersion As String = "1004.002.001"

        Try

            If File.Exists(isnFilePath) Then

                If encoder.getEncodedXMLFile(isnFilePath, ds) Then

                    If ds.Tables("AppInfo").Columns.Contains("db_version") Then

                        returnVersion = CType(ds.Tables("AppInfo").Rows(0)("db_version"), String)

                    End If

                End If

            End If

        Catch ex As Exception
            returnVersion = "1004.002.001"

        End Try

        Return returnVersion

    End Function

    Public Function getFilePathFromISN(ByVal isnPath As String, ByVal fileName As String, Optional ByVal component As String = "-1") As String

        Dim fullFilePath As String = ""
        Dim ds As New DataSet

        Dim dataRowArray() As DataRow
        Dim selectClause As String = "name='" & fileName & "'"

        Try

            If File.Exists(isnPath) Then


                If encoder.getEncodedXMLFile(isnPath, ds) Then

                    If Not component = "-1" Then
                        selectClause &= " and component='" & component & "'"
                    End If

                    dataRowArray = ds.Tables("files").Select(selectClause)
                    ' Exactly one match is required; none or several give "".
                    If dataRowArray.Length = 1 Then

                        fullFilePath = Path.Combine(dataRowArray(0)("path"), fileName)

                    End If

                End If

            End If

        Catch ex As Exception
            fullFilePath = ""

        End Try


        Return fullFilePath

    End Function

    Public Function isLicenseKeyTypeAllowed(ByVal isnPath As String, ByVal mode As Integer, ByVal model As Integer) As Boolean

        Dim licenseKeyTypeAllowed As Boolean = False

        Dim ds As New DataSet

        Dim dataRowArray() As DataRow
        Dim i, earliestModel, latestModel As Integer

        Try

            If encoder.getEncodedXMLFile(isnPath, ds) Then

                ' Desktop mode (4) and mode 0 pass without reading the tables, but only after the
                ' file has decoded.
                If mode = installations.appMode.desktop Or mode = 0 Then
                    licenseKeyTypeAllowed = True
                Else
                    If ds.Tables.Contains("permitted_model_types") Then

                        Dim modelframeValueFound As Boolean = False

                        For Each modelRange As DataRow In ds.Tables("permitted_model_types").Rows

                            earliestModel = CType(modelRange("earliest_model_index"), Integer)
                            latestModel = CType(modelRange("latest_model_index"), Integer)

                            ' Same as testing earliest <= model <= latest; the ranges are
                            ' inclusive at both ends.
                            For i = earliestModel To latestModel

                                If i = model Then

                                    licenseKeyTypeAllowed = True
                                    modelframeValueFound = True
                                    Exit For

                                End If


                            Next

                            If modelframeValueFound Then
                                Exit For
                            End If

                        Next

                    Else

                        licenseKeyTypeAllowed = False

                    End If

                    If licenseKeyTypeAllowed Then
                        If ds.Tables.Contains("permitted_license_keys") Then

                            dataRowArray = ds.Tables("permitted_license_keys").Select("mode='" & mode & "'")
                            ' The mode must appear exactly once in permitted_license_keys; two
                            ' rows for it give False.
                            If dataRowArray.Length = 1 Then

                                licenseKeyTypeAllowed = True

                            Else
                                licenseKeyTypeAllowed = False
                            End If

                        Else

                            licenseKeyTypeAllowed = False
                        End If
                    End If
                End If

            End If

        Catch ex As Exception

            licenseKeyTypeAllowed = False

        End Try

        Return licenseKeyTypeAllowed

    End Function

    Public Function areUninstallRequirementsMet(ByVal preReqPath As String, ByVal appMode As Integer, ByRef messageHeader As String, _
                                                ByRef messageBody As String, Optional ByVal installationPath As String = "", Optional ByVal modelName As String = "", Optional ByVal isRepair As Boolean = False, Optional ByVal isUpdate As Boolean = False) As Boolean

        Dim success As Boolean = True
        Dim x As Integer = 0
        Dim ds As New DataSet
        Dim drPrereq, drRow() As DataRow
        Dim isInstalledReturnValue As Object
        Dim isInstalledMethod As Reflection.MethodInfo
        Dim methodInputStringArray As String()

        'check if pre-requirement file exists
        If File.Exists(preReqPath) Then
            'get pre-requirement script components
            Try
                'retrieves a data set of components and their methods
                encoder.getEncodedXMLFile(preReqPath, ds)

                'adds column to components table for eventual determination if whether it is installed
                Dim col As New DataColumn("isInstalled")
                ds.Tables("pre_uninstall_components").Columns.Add(col)
                ds.Tables("pre_uninstall_components").AcceptChanges()

                'cycles through components table, processes infomation from methods table, and checks if it is installed
                For Each drPrereq In ds.Tables("pre_uninstall_components").Rows

                    Dim check_installed As Boolean = False
                    Dim current_replace_col As String
                    Dim do_component_search As Boolean = True
                    ' Each row needs a column named "mode_" plus the app mode, such as "mode_6". A
                    ' missing column throws and ends in the Pre-Requirements Error message.
                    current_replace_col = "mode" & "_" & appMode.ToString()

                    If isUpdate Then
                        ' check_on_repair is consulted only when both isUpdate and isRepair are
                        ' set.
                        If isRepair And drPrereq("check_on_repair") = False Then
                            do_component_search = False
                        End If
                    End If

                    If (drPrereq(current_replace_col) <> 0) And do_component_search Then
                        check_installed = True
                    End If

                    'if it must be installed then continue
                    If drPrereq("check_if_installed") And check_installed Then

                        'set method to retrieve data from
                        isInstalledMethod = Me.GetType.GetMethod(drPrereq("is_installed_call"))

                        ' GetMethod looks up public members by the name from the file. An unknown
                        ' name counts as not installed, and an overloaded name throws
                        ' AmbiguousMatchException.
                        If isInstalledMethod Is Nothing = True Then
                            isInstalledReturnValue = False
                        Else
                            'splits items in the column is_installed_call_parameters into an array
                            methodInputStringArray = drPrereq("is_installed_call_parameters").ToString.Split(";")

                            'checks if any fields need to be replaced to actual values, i.e - modelname
                            For replaceCount As Integer = 0 To methodInputStringArray.Length - 1

                                'if contains replace string then replaces it with the value given in the parameter
                                If methodInputStringArray(replaceCount).ToLower.Contains("*getmodelname*") Then

                                    ' The whole parameter is lowercased when the placeholder is
                                    ' replaced, so any other text in it changes case too.
                                    methodInputStringArray(replaceCount) = _
                                    methodInputStringArray(replaceCount).ToLower.Replace("*getmodelname*", modelName)

                                End If

                            Next

                            ' An empty parameter column splits into one empty string, which is
                            ' treated as no parameters. Every other argument is passed as a
                            ' string.
                            If methodInputStringArray.Length = 1 And methodInputStringArray(0) = "" Then
                                'if method has no parameters then call in this way (if only just one parameter was entered
                                'then the code will crash the program (due to reflection overloading problems)
                                isInstalledReturnValue = isInstalledMethod.Invoke(Me, Reflection.BindingFlags.InvokeMethod _
                                                                             Or Reflection.BindingFlags.SuppressChangeType, _
                                                                             Nothing, Nothing, Nothing)

                            Else
                                'if method has more than one paramter then call method
                                'with data given
                                isInstalledReturnValue = isInstalledMethod.Invoke(Me, Reflection.BindingFlags.InvokeMethod _
                                                 Or Reflection.BindingFlags.SuppressChangeType, _
                                                 Nothing, methodInputStringArray, Nothing)

                            End If

                        End If

                        'only if a method is found then displays that information
                        'if something is installed then gives the boolean combo value
                        If isInstalledReturnValue Then
                            success = False
                        End If

                        'show if installed
                        drPrereq("isInstalled") = isInstalledReturnValue
                    End If
                Next

                ' The flag is stored as "True". Select compares case-insensitively by default, so
                ' the filter on 'true' still matches.
                If success = False Then

                    'displays information of all components which need to be uninstalled
                    drRow = ds.Tables("pre_uninstall_components").Select("isInstalled" & "='true'")

                    ' Several installed components get one combined list. A single one uses its
                    ' own message_header and message_body from the file.
                    If drRow.Length > 1 Then

                        If (drRow.Length > 0) Then

                            Dim i As Integer = 0

                            messageHeader = "Uninstall components listed"
                            messageBody = "The following components were found : " & Environment.NewLine

                            For i = 0 To drRow.Length - 1

                                messageBody &= vbTab & "- " & drRow(i)("name") & Environment.NewLine
                            Next

                            messageBody &= "Please uninstall them and try again." & Environment.NewLine

                        End If

                    Else

                        If (drRow.Length > 0) Then

                            messageHeader = drRow(0)("message_header")

                            messageBody = drRow(0)("message_body") & Environment.NewLine

                        End If
                    End If

                End If


            Catch ex As Exception

                messageHeader = "Pre-Requirements Error"
                messageBody = "An error occurred while trying to retrieve prequisite date" & " : " & Environment.NewLine & ex.Message & "This program will now close"
                success = False

            End Try

        End If

        Return success

    End Function

    Public Function getStartUpParamsFromISN(ByVal isnPath As String, ByRef startUpPath As String, ByRef startUpMethod As String) As Boolean

        Dim success As Boolean = True
        Dim ds As New DataSet

        Try

            startUpPath = ""
            startUpMethod = ""

            If File.Exists(isnPath) Then
                If encoder.getEncodedXMLFile(isnPath, ds) Then

                    If ds.Tables.Contains("start_up_program") Then

                        'should only have 1 row in start_up_program table
                        'if not return error

                        If ds.Tables("start_up_program").Rows.Count > 0 Then

                            Dim dr As DataRow = ds.Tables("start_up_program").Rows(0)

                            ' Only the first row is read, and only when start_type_method is set.
                            ' True is returned even when nothing was found.
                            If Not dr("start_type_method") Is DBNull.Value Then
                                startUpPath = dr("path")
                                startUpMethod = dr("start_type_method")
                            End If

                            dr = Nothing

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            success = False
            startUpPath = ""
            startUpMethod = ""
        End Try

        Return success

    End Function

    Public Sub editSPVersionInDSS(ByVal dssFullPath As String, ByVal spVersion As String)

        Dim dataset As New DataSet
        Dim dr As DataRow

        If File.Exists(dssFullPath) Then

            Try

                If Not encoder.getEncodedXMLFile(dssFullPath, dataset) Then
                    Exit Sub
                End If

                ' An empty spVersion removes the sp_info table; otherwise only the first row's
                ' version is set.
                If spVersion = "" Then 'if no sp remove information from dataset

                    If dataset.Tables.Contains("sp_info") Then
                        dataset.Tables.Remove("sp_info")
                        dataset.AcceptChanges()
                    End If

                Else

                    If Not dataset.Tables.Contains("sp_info") Then

                        'create table if no sp information is entered
                        Dim dt As New DataTable("sp_info")
                        'create table columns
                        Dim col As New DataColumn("version")
                        dt.Columns.Add(col)

                        'add table to set
                        dataset.Tables.Add(dt)
                        dataset.AcceptChanges()
                    End If

                    If dataset.Tables("sp_info").Rows.Count = 0 Then
                        'if row does not exist it adds it
                        dr = dataset.Tables("sp_info").NewRow()
                        dataset.Tables("sp_info").Rows.Add(dr)
                    Else
                        'if a row already exist it modifies the first row
                        dr = dataset.Tables("sp_info").Rows(0)
                    End If

                    'add value to row and add rown to dataset
                    dr("version") = spVersion
                    dataset.AcceptChanges()

                End If

                'write the update string
                Dim updateString As String = dataset.GetXml()
                encoder.WriteEncodedXMLFile(updateString, dssFullPath)

            Catch ex As Exception
            End Try

        End If

    End Sub

    Public Sub editSRVersionInDSS(ByVal dss_full_path As String, ByVal sr_version As String)

        Dim dataset As New DataSet
        Dim dr As DataRow

        If File.Exists(dss_full_path) Then

            Try

                If Not encoder.getEncodedXMLFile(dss_full_path, dataset) Then
                    Exit Sub
                End If

                ' Same rule as editSPVersionInDSS, applied to the sr_info table.
                If sr_version = "" Then 'if no sr remove information from dataset

                    If dataset.Tables.Contains("sr_info") Then
                        dataset.Tables.Remove("sr_info")
                        dataset.AcceptChanges()
                    End If

                Else

                    If Not dataset.Tables.Contains("sr_info") Then

                        'create table if no sr information is entered
                        Dim dt As New DataTable("sr_info")
                        'create table columns
                        Dim col As New DataColumn("version")
                        dt.Columns.Add(col)

                        'add table to set
                        dataset.Tables.Add(dt)
                        dataset.AcceptChanges()
                    End If

                    If dataset.Tables("sr_info").Rows.Count = 0 Then
                        'if row does not exist it adds it
                        dr = dataset.Tables("sr_info").NewRow()
                        dataset.Tables("sr_info").Rows.Add(dr)
                    Else
                        'if a row already exist it modifies the first row
                        dr = dataset.Tables("sr_info").Rows(0)
                    End If

                    'add value to row and add rown to dataset
                    dr("version") = sr_version
                    dataset.AcceptChanges()

                End If

                'write the update string
                Dim updateString As String = dataset.GetXml()
                encoder.WriteEncodedXMLFile(updateString, dss_full_path)

            Catch ex As Exception
            End Try

        End If

    End Sub

    'Determine if an M-Series or H-Series instrument is being installed on a Vista computer
    Public Function isSpecialPSeriesVistaInstall(ByVal isnPath As String) As Boolean

        Dim success As Boolean = False

        Dim ds As New DataSet

        'get xml from command line file
        Try

            If File.Exists(isnPath) Then
                If encoder.getEncodedXMLFile(isnPath, ds) Then
                    If ds.Tables.Contains("special_pseries_vista_install") Then
                        If ds.Tables("special_pseries_vista_install").Rows.Count > 0 Then
                            ' allow is compared loosely as a number, so the text "1" qualifies.
                            If ds.Tables("special_pseries_vista_install").Rows(0)("allow") = 1 Then
                                success = True
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            success = False
        End Try
        Return success

    End Function

    ''' <summary>
    ''' Reports the OS, not the process: a 32-bit process on 64-bit Windows still gets 64.
    ''' </summary>
    Function getSysBitSize() As Integer

        Try
            'return 64 for 64 bit machine and 32 otherwise
            If System.Environment.Is64BitOperatingSystem = True Then

                Return 64

            Else

                Return 32

            End If

        Catch ex As Exception

            Return -1

        End Try


    End Function

    Public Sub getLatestDotNetVersion(ByRef frameWorkVersion As String, ByRef spVersion As String)

        Dim dotNetInfo As New dotNetVersionInfo
        dotNetInfo.frameWorkVersion = 0
        dotNetInfo.ServicePack = 0

        Try

            Dim rotNetSoftwareInstall As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP", False)

            Dim frameWorkArray() As String = rotNetSoftwareInstall.GetSubKeyNames()
            'find last v verison, 
            Dim newFrameWorkVersion As Double
            ' Takes the last subkey name under NDP, drops its leading "v" and parses the rest with
            ' invariant culture. "v4" gives 4, while a name such as "v2.0.50727" has two dots,
            ' fails to parse and ends in the message box.
            newFrameWorkVersion = Convert.ToDouble(frameWorkArray(frameWorkArray.Length - 1).Remove(0, 1), System.Globalization.CultureInfo.InvariantCulture)
            frameWorkVersion = newFrameWorkVersion

            'get service pack data
            Dim newSpVersion As Integer = 0
            Try
                ' A missing SP value reads as 0, and any failure opening the subkey also leaves 0.
                newSpVersion = Convert.ToInt32(rotNetSoftwareInstall.OpenSubKey(frameWorkArray(frameWorkArray.Length - 1)).GetValue("SP", 0))
            Catch ex As Exception

            End Try
            spVersion = newSpVersion


        Catch ex As Exception
            Dim result As String = "Error Ocurred:" & ex.Message
            MessageBox.Show(result)
        End Try


    End Sub

    Public Sub installServerServiceBatch(ByVal installationDirectory As String)

        Dim batQuote As String = Chr(34)
        'name of batch file which will be used to install the DVD service
        Dim batFileName As String = "installServerService.bat"
        'Full path of batch file
        Dim batFilePath As String = Application.StartupPath & Path.DirectorySeparatorChar & batFileName

        'code and path needed for running the install utility for the dvd service in windows 7 
        Dim installUtilPath As String = "C:\WINDOWS\Microsoft.NET\Framework\v4.0.30319\InstallUtil.exe"

        Dim serviceUtilPath As String = installationDirectory & Path.DirectorySeparatorChar & "ServiceLibrary.exe"

        ' start opens a new window and returns at once, so the batch ends before InstallUtil
        ' finishes. The fixed sleep below is the only wait.
        Dim installStringText As String = "start " & Chr(34) & "Service Installer" & Chr(34) & " " & batQuote & installUtilPath _
            & batQuote & " " & batQuote & serviceUtilPath & batQuote

        Dim batStreamWriter As StreamWriter

        'check to see if start up directory exists
        If Directory.Exists(Application.StartupPath) = False Then
            Directory.CreateDirectory(Application.StartupPath)
        End If

        'write batch files(s)
        Try
            batStreamWriter = File.CreateText(batFilePath)

            batStreamWriter.Write(installStringText)
            batStreamWriter.Close()

        Catch ex As Exception

        End Try

        'creates window for batch file to write too.
        Dim myProcess As Process
        Dim myProcessStartInfo As ProcessStartInfo

        ' Start the process with the info we specified.
        myProcessStartInfo = New ProcessStartInfo(batFilePath)
        myProcessStartInfo.RedirectStandardError = True
        myProcessStartInfo.RedirectStandardError = True
        myProcessStartInfo.CreateNoWindow = False
        myProcessStartInfo.WindowStyle = ProcessWindowStyle.Hidden
        ' UseShellExecute must be False when streams are redirected. A .bat file still runs
        ' through cmd this way.
        myProcessStartInfo.UseShellExecute = False

        myProcess = Process.Start(myProcessStartInfo)

        ' A fixed two-second pause; nothing checks that the service install has finished.
        System.Threading.Thread.Sleep(2000)


    End Sub

    Public Sub unInstallServiceBatch(ByVal installationDirectory As String, ByVal installationName As String)

        Dim batQuote As String = Chr(34)
        'name of batch file which will be used to uninstall the DVD service
        Dim batFileName As String = "installServerService.bat"
        'Full path of batch file
        Dim batFilePath As String = Application.StartupPath & Path.DirectorySeparatorChar & batFileName

        'code and path needed for running the install utility for the dvd service in windows XP
        Dim installUtilPath As String = "C:\WINDOWS\Microsoft.NET\Framework\v4.0.30319\InstallUtil.exe"

        ' The uninstall looks for the executable under installationName\ServiceLibrary, a
        ' different folder from the one the install batch uses.
        Dim serviceUtilPath As String = installationDirectory & Path.DirectorySeparatorChar & installationName _
            & Path.DirectorySeparatorChar & "ServiceLibrary" & Path.DirectorySeparatorChar & "ServiceLibrary.exe"
        'The /u string at the end indicates that the service is to be uninstalled
        Dim installStringText As String = "start " & Chr(34) & "Service Installer" & Chr(34) & " " & batQuote & installUtilPath _
            & batQuote & " /u " & batQuote & serviceUtilPath & batQuote

        Dim batStreamWriter As StreamWriter

        'check to see if start up directory exists
        If Directory.Exists(Application.StartupPath) = False Then
            Directory.CreateDirectory(Application.StartupPath)
        End If

        'write batch files(s)
        Try
            ' Writes over the file the install batch uses, since both share the name
            ' installServerService.bat.
            batStreamWriter = File.CreateText(batFilePath)

            batStreamWriter.Write(installStringText)
            batStreamWriter.Close()

        Catch ex As Exception

        End Try

        'creates window for batch file to write too.
        Dim myProcess As Process
        Dim myProcessStartInfo As ProcessStartInfo

        ' Start the process with the info we specified.
        myProcessStartInfo = New ProcessStartInfo(batFilePath)
        myProcessStartInfo.RedirectStandardError = True
        myProcessStartInfo.RedirectStandardError = True
        myProcessStartInfo.CreateNoWindow = False
        myProcessStartInfo.WindowStyle = ProcessWindowStyle.Hidden
        myProcessStartInfo.UseShellExecute = False

        myProcess = Process.Start(myProcessStartInfo)

        ' Waits ten seconds without checking the outcome.
        System.Threading.Thread.Sleep(10000)

    End Sub

    Public Function is64Bit() As Boolean

        Dim success As Boolean = False

        Try

            'get sys bit size
            'return equality to check if it is 64
            If Me.getSysBitSize = 64 Then

                success = True

            End If


        Catch ex As Exception
            success = False
        End Try

        Return success

    End Function

    ''' <summary>
    ''' Gets local password entry from DBC file.
    ''' </summary>
    ''' <param name="dbcFilePath">Path of DBC file</param>
    ''' <returns>Local database password</returns>
    ''' <remarks></remarks>
    Public Function getLocalPasswordFromDBCFile(ByVal dbcFilePath As String) As String

        Dim ds As New DataSet
        Dim returnString As String = ""

        'get xml from command line file
        Try

            'check if command line exists
            If File.Exists(dbcFilePath) Then

                ds = encoder.getEncodedXMLFileWithUnknownEncoding(dbcFilePath)


                If Not ds Is Nothing Then

                    ' A missing localserver table throws and gives the same "" as a missing
                    ' password column.
                    If ds.Tables("localserver").Columns.Contains("password") Then
                        returnString = CType(ds.Tables("localserver").Rows(0)("password"), String)
                    End If

                End If

            End If

        Catch ex As Exception
            returnString = ""
        End Try

        Return returnString

    End Function

    ''' <summary>
    ''' Gets language setting from DBC file if any.
    ''' </summary>
    ''' <param name="dbcFilePath">Path of DBC file</param>
    ''' <returns>String value of language setting</returns>
    ''' <remarks></remarks>
    Public Function getInstallationLanguageFromDBCFile(ByVal dbcFilePath As String) As Integer

        Dim ds As New DataSet
        Dim returnValue As Integer = -1

        'get xml from command line file
        Try

            'check if command line exists
            If File.Exists(dbcFilePath) Then

                ds = encoder.getEncodedXMLFileWithUnknownEncoding(dbcFilePath)

                If Not ds Is Nothing Then

                    If ds.Tables.Contains("installation") Then

                        If ds.Tables("installation").Columns.Contains("language") Then

                            ' Converted implicitly to Integer; non-numeric text throws and gives
                            ' -1.
                            returnValue = CType(ds.Tables("installation").Rows(0)("language"), Integer)

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            returnValue = -1
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Gets sql version setting from DBC file if any.
    ''' </summary>
    ''' <param name="dbcFilePath">Path of DBC file</param>
    ''' <returns>String value of language setting</returns>
    ''' <remarks></remarks>
    Public Function getInstallationSQLVersionFromDBCFile(ByVal dbcFilePath As String) As Integer

        Dim ds As New DataSet
        Dim returnValue As Integer = -1

        'get xml from command line file
        Try

            'check if command line exists
            If File.Exists(dbcFilePath) Then

                ds = encoder.getEncodedXMLFileWithUnknownEncoding(dbcFilePath)

                If Not ds Is Nothing Then

                    If ds.Tables.Contains("installation") Then

                        If ds.Tables("installation").Columns.Contains("sql_version") Then

                            returnValue = CType(ds.Tables("installation").Rows(0)("sql_version"), Integer)

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            returnValue = -1
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Adds sql language, year, userid, and password XML to DBC file.
    ''' </summary>
    ''' <param name="dbcFilePath">String value of DBC file path to save into</param>
    ''' <param name="SQLLanguageIndex">Integer value of Language Index</param>
    ''' <param name="sqlVersion">Integer value of SQL version (year)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function addSQLInstallInfoToDBC( _
      ByVal dbcFilePath As String, _
      ByVal SQLLanguageIndex As Integer, _
      ByVal sqlVersion As String, _
      Optional ByVal password As String = "", _
      Optional ByVal showErrorMessage As Boolean = False) As Boolean

        Dim ds As New DataSet
        Dim returnValue As Boolean = False

        'write language to command line
        Try

            If File.Exists(dbcFilePath) Then

                'retrieves xml from dbc file
                ds = encoder.getEncodedXMLFileWithUnknownEncoding(dbcFilePath)

                If Not ds Is Nothing Then

                    Dim dr As DataRow
                    Dim myInstallClass As installations

                    'if no installation language settings exist then create a table for writing them
                    If Not ds.Tables.Contains("installation") Then

                        'create table
                        Dim dt As New DataTable("installation")
                        dt.Columns.Add("language")
                        dt.Columns.Add("sql_version")

                        'add table to set
                        ds.Tables.Add(dt)

                    End If

                    'Create data rows if it does not exist, or update them if they exist
                    If ds.Tables("installation").Rows.Count = 0 Then

                        'add table data
                        dr = ds.Tables("installation").NewRow
                        ds.Tables("installation").Rows.Add(dr)

                    Else

                        dr = ds.Tables("installation").Rows(0)

                    End If

                    'add sql version and language
                    dr("language") = SQLLanguageIndex
                    dr("sql_version") = sqlVersion

                    'if password is provided then add password
                    If password <> "" Then

                        'if no user id or password is provided then create a table structure for writing them
                        If Not ds.Tables("localserver").Columns.Contains("userid") Then

                            Dim col As DataColumn
                            col = New DataColumn("userid")
                            ds.Tables("localserver").Columns.Add(col)

                        End If

                        If Not ds.Tables("localserver").Columns.Contains("password") Then

                            Dim col As DataColumn
                            col = New DataColumn("password")
                            ds.Tables("localserver").Columns.Add(col)

                        End If

                        'Create data rows if it does not exist, or update them if they exist
                        If ds.Tables("localserver").Rows.Count = 0 Then

                            'add table data
                            dr = ds.Tables("localserver").NewRow
                            ds.Tables("localserver").Rows.Add(dr)

                        Else

                            dr = ds.Tables("localserver").Rows(0)

                        End If

                        'add password
                        dr("userid") = "sa"
                        dr("password") = password

                    End If

                    ds.AcceptChanges()

                    'make sure dbcFile is not an read-only in meantime
                    myInstallClass = New installations
                    ' Read-only is cleared first so the write is not refused.
                    myInstallClass.setReadOnly(dbcFilePath, False)

                    'write the update string
                    Dim updateString As String = ds.GetXml()
                    encoder.WriteUnicodeEncodedXmlFile(updateString, dbcFilePath)

                    returnValue = True

                End If

            End If

        Catch ex As Exception

            Debug.DisplayError(ex, "Error Adding to DBC")

            If showErrorMessage Then
                MessageBox.Show("Could not update DBC File: " & ex.Message, "DBC Update Error", MessageBoxButtons.OK)
            End If

            returnValue = False

        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Takes the older dataset and copies all its value pairs into the matching rows of the newer dataset. If a table does not exist in the newer
    ''' one, it will get added. 
    ''' </summary>
    ''' <param name="newDSPath">Path of newer DS in string format</param>
    ''' <param name="oldDSPath">Path of older DS in string format</param>
    ''' <remarks></remarks>
    Public Function updateOldDSWithNewerDS(ByVal newDSPath As String, ByVal oldDSPath As String, _
         Optional ByVal isNewDSEncoded As Boolean = False, Optional ByVal isOldDSEncoded As Boolean = False) As DataSet

        Dim newDS As New DataSet
        Dim oldDS As New DataSet


        'get xml file and set in dataset, fills with an updated XML version of the sys file to directory with the 
        'XML version first
        Try

            'reads datasets
            If isNewDSEncoded Then
                encoder.getEncodedXMLFile(newDSPath, newDS)
            Else
                newDS.ReadXml(newDSPath)
            End If

            If isOldDSEncoded Then
                encoder.getEncodedXMLFile(oldDSPath, oldDS)
            Else
                oldDS.ReadXml(oldDSPath)
            End If

            Dim oldDT, newDT As DataTable
            Dim oldDR, newDR As DataRow
            Dim newDC As DataColumn
            Dim matchingRows() As DataRow

            For Each oldDT In oldDS.Tables

                If newDS.Tables.Contains(oldDT.TableName) Then

                    newDT = newDS.Tables(oldDT.TableName)

                    For Each oldDR In oldDT.Rows

                        ' Rows are matched on the first column of the newer table against the
                        ' first value of the older row. An apostrophe in that value breaks the
                        ' filter, and the result is Nothing.
                        matchingRows = newDT.Select(newDT.Columns(0).ColumnName & "='" & oldDR(0).ToString & "'")

                        If matchingRows.Length > 0 Then
                            newDR = matchingRows(0)
                        Else
                            newDR = newDT.NewRow
                        End If

                        For Each newDC In newDT.Columns

                            ' Only columns present in both tables are copied; columns that exist
                            ' only in the newer table keep their values.
                            If oldDT.Columns.Contains(newDC.ColumnName) Then

                                newDR(newDC.ColumnName) = oldDR(newDC.ColumnName)

                            End If

                        Next

                    Next

                    'accept changes to newDS table
                    newDS.AcceptChanges()
                    newDT = Nothing

                Else

                    ' Tables missing from the newer set are copied in whole.
                    newDS.Tables.Add(oldDT.Copy)

                    'accept changes to newDS table
                    newDS.AcceptChanges()

                End If

            Next

        Catch ex As Exception

            newDS = Nothing
        End Try

        Return newDS

    End Function

    ''' <summary>
    ''' returns a string of Windows Installer version of current system
    ''' </summary>
    ''' <returns>String value of windows installer version</returns>
    ''' <remarks></remarks>
    Public Function getWindowsInstallerVersion() As String
        Dim returnString As String = ""
        Try
            'gets the path to the Windows Installer system file
            Dim msiVersionFullPath = System.IO.Path.Combine(sysPath, "msi.dll")
            'retrieves version info
            Dim msiVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(msiVersionFullPath)
            ' msi.dll is read from System32 under the same redirection as the other system-folder
            ' checks; any failure gives "-1".
            Return msiVersionInfo.FileVersion
        Catch ex As Exception
            returnString = "-1"
        End Try
        Return returnString
    End Function

    ''' <summary>
    ''' Returns the expected default password for connecting SQL to MCEGoldEE assuming this computer has it.
    ''' </summary>
    ''' <param name="server">Server name of MCEGoldEE</param>
    ''' <returns>String value of password</returns>
    ''' <remarks></remarks>
    Public Function getMCEGoldEEDefaultPassword(ByVal server As String) As String

        Return SQLSMO_Interface.getMCEGoldEEDefaultPassword(server)

    End Function

    ''' <summary>
    ''' Gets error message based from component ID.
    ''' </summary>
    ''' <param name="compErrorFilePath">Full path to component error file</param>
    ''' <param name="componentID">ID of component to lookup</param>
    ''' <param name="errorMessage">Output string for error message</param>
    ''' <param name="errorComponentName">Output string for error component name</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getErrorMessageFromComponentID(ByVal compErrorFilePath As String, ByVal componentID As String, ByRef errorMessage As String, ByRef errorComponentName As String) As Boolean

        Dim success As Boolean = False
        Try

            If File.Exists(compErrorFilePath) Then

                Dim ds As New DataSet
                If encoder.getEncodedXMLFile(compErrorFilePath, ds) Then

                    Dim drCol As DataRow() = ds.Tables("components").Select("id" & "='" & componentID & "'")

                    If drCol.Length > 0 Then

                        errorMessage = CType(drCol(0)("error_message"), String)
                        errorComponentName = CType(drCol(0)("name"), String)

                    End If

                    ' True means the file decoded, even when no component matched; the outputs
                    ' then keep whatever the caller passed in.
                    success = True

                End If

            End If

        Catch ex As Exception
            errorMessage = ""
            errorComponentName = ""
        End Try

        Return success

    End Function

    ''' <summary>
    ''' Determines if SQL 2005 express is installed.
    ''' </summary>
    ''' <returns>True is installed false otherwise</returns>
    ''' <remarks></remarks>
    Public Function isSQLExpress2005Installed() As Boolean

        Dim isInstalled As Boolean = False
        Dim instanceIPPath As String = ""

        Try
            instanceIPPath = Path.Combine("root", "Microsoft", "SqlServer", _
          "ComputerManagement")
            Dim objISearcher As New ManagementObjectSearcher(instanceIPPath, "select * from SqlServiceAdvancedProperty where SQLServiceType = 1  AND PropertyName = 'VERSION'")
            If objISearcher.Get().Count = 0 Then
                isInstalled = False
            Else
                For Each obj As ManagementObject In objISearcher.Get()
                    ' Only the first dotted part is checked, so any 9.x version matches:
                    ' "9.00.5000.00" does, "10.0.2531" does not.
                    If "9" = obj("PropertyStrValue").ToString.Split(".")(0) Then ' just check for year
                        isInstalled = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As ManagementException
            isInstalled = False
        End Try

        Return isInstalled

    End Function

    ''' <summary>
    ''' Replaces registry uninstall key to registry
    ''' </summary>
    ''' <param name="installationDirectory"></param>
    ''' <param name="registryKeyName"></param>
    ''' <param name="displayName"></param>
    ''' <param name="version"></param>
    ''' <param name="uninstallExePath"></param>
    ''' <remarks></remarks>
    Sub updateUninstallReg(ByVal installationDirectory As String, ByVal registryKeyName As String, ByVal displayName As String, ByVal version As String, ByVal uninstallExePath As String)

        Try

            'convert date to what windows accepts
            Dim regDay, regMonth, regYear As String
            regDay = Today.Day.ToString("00")
            regMonth = Today.Month.ToString("00")
            regYear = Today.Year.ToString()

            Dim regKey As Microsoft.Win32.RegistryKey
            Dim uninstKey As Microsoft.Win32.RegistryKey

            regKey = Registry.LocalMachine.OpenSubKey(Me.uninstallRegPath, True)

            ' Paths are collapsed here before delegating, and addToUninstallRegistry collapses
            ' them again, which changes nothing. Unlike addToUninstallRegistry, every failure here
            ' is swallowed.
            uninstKey = regKey.OpenSubKey(registryKeyName, True)

            While installationDirectory.Contains("\\")
                installationDirectory = installationDirectory.Replace("\\", "\")
            End While

            While uninstallExePath.Contains("\\")
                uninstallExePath = uninstallExePath.Replace("\\", "\")
            End While

            If uninstKey Is Nothing Then
                Me.addToUninstallRegistry(installationDirectory, registryKeyName, displayName, version, uninstallExePath)

            Else

                'fill registry key values
                uninstKey.SetValue("DisplayName", displayName)
                uninstKey.SetValue("DisplayVersion", version)
                uninstKey.SetValue("InstallDate", regYear & regMonth & regDay)
                uninstKey.SetValue("InstallLocation", installationDirectory)
                uninstKey.SetValue("Publisher", "BelmeMex Corporation")
                uninstKey.SetValue("Uninstallstring", uninstallExePath)

            End If


        Catch ex As Exception

        End Try

    End Sub

    Public Function installation_iniFromXML(ByVal exeFullPath As String, ByVal installationDirectory As String, ByVal cmd() As String, ByVal destFullPath As String) As Boolean

        'initialize boolean if file successfully created
        Dim success As Boolean = False

        Dim iniFileStream As System.IO.FileStream = Nothing

        'create file if none found
        Try

            Dim ds As New DataSet

            Dim mainProgramFileInfo As New System.IO.FileInfo(exeFullPath)

            ' cmd(1) to cmd(4) are read, all as names relative to the executable's folder. Fewer
            ' than five entries throws, and the exception is swallowed.
            Dim launcherParamPath As String = mainProgramFileInfo.DirectoryName & Path.DirectorySeparatorChar & cmd(1)

            ' FileMode.Create truncates the INI before the XML is read, so a failed read leaves an
            ' empty file.
            iniFileStream = New System.IO.FileStream(mainProgramFileInfo.DirectoryName & Path.DirectorySeparatorChar & cmd(2), FileMode.Create, FileAccess.Write)
            Dim tableToModify As String = cmd(3)
            Dim stringModificationString As String = cmd(4)
            ' The whole string is lowercased when the placeholder is present, so any other text in
            ' it changes case too.
            If stringModificationString.ToLower.Contains("*installdirectory*") Then
                stringModificationString = stringModificationString.ToLower.Replace("*installdirectory*", installationDirectory)
            End If

            ds.ReadXml(launcherParamPath)

            Dim iniStreamWriter As New StreamWriter(iniFileStream)

            ' Each table becomes a section and each row's first column a line. A table "paths"
            ' with rows "a=1" and "b=2" writes "[paths]", "a=1", "b=2" and a blank line.
            For Each dt As DataTable In ds.Tables
                iniStreamWriter.WriteLine("[" & dt.TableName & "]")
                For Each dr As DataRow In dt.Rows
                    ' Every row of the named table gets the same replacement text.
                    If dt.TableName.ToLower = tableToModify.ToLower Then
                        dr(0) = stringModificationString
                    End If
                    iniStreamWriter.WriteLine(dr(0).ToString)
                Next
                iniStreamWriter.WriteLine("")
            Next

            iniStreamWriter.Close()
            success = True


        Catch ex As Exception
            If iniFileStream IsNot Nothing Then
                iniFileStream.Close()
            End If
        End Try

        Return success

    End Function

#Region "IIS and Component Detection"
    'path to system32 folder
    Private sysPath As String = System.Environment.SystemDirectory

    'program files path
    Private progPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)

    'Program files (x86) path
    Private x86ProgPath As String = System.Environment.GetEnvironmentVariable("ProgramFiles(x86)")

    'sysWOW64 path
    Private sysWOW64Path As String = Path.Combine(System.Environment.GetEnvironmentVariable("windir") & "", _
                                                  "SysWOW64")

#End Region

    ''' <summary>
    ''' How many copies of the program run (by its name without ".exe", any case; under Mono the .exe its command
    ''' line names), this one included.
    ''' </summary>
    Public Function numberOfProcessRunning(ByVal program_name As String) As Integer
        Dim count As Integer = 0
        For Each running In Process.GetProcesses()
            If String.Equals(belmemex.util.General.GetProgramName(running), program_name, StringComparison.OrdinalIgnoreCase) Then count += 1
        Next
        Return count
    End Function

    ''' <summary>Whether the licence mode keeps a local database on this machine's SQL instance (attach, detach, backup).</summary>
    Public Shared Function doesAppModeReqSMO(ByVal app_mode As Integer) As Boolean
        Select Case app_mode
            Case belmemex.util.AppMode.StandAlone, belmemex.util.AppMode.FieldTesterNetwork, belmemex.util.AppMode.FieldTesterLocal, belmemex.util.AppMode.doubleLocalDBEE
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>The free space (bytes) of the drive with the root folder; -1 when it cannot be read.</summary>
    Public Shared Function getAvailableSpaceInDrives(ByVal drive_root As String) As Long
        Try
            Return New DriveInfo(drive_root).AvailableFreeSpace
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>Whether the licence file gives more than one mode (a hybrid installation); False when it cannot be read.</summary>
    Public Function isHybrid(ByVal dss_path As String) As Boolean
        Try
            Dim licence = encoder.getEncodedXMLFileWithUnknownEncoding(dss_path)
            Return licence IsNot Nothing AndAlso licence.Tables.Contains("appmode") AndAlso licence.Tables("appmode").Rows.Count > 1
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
