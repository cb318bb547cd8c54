' Detects IIS on the local machine by reading the HKEY_LOCAL_MACHINE registry. isIISInstalled
' delegates every lookup to GetRegValue, which opens the InetStp key, optionally reads
' MajorVersion into a ByRef integer, and reports whether the key exists. Registry handles are
' opened and closed within each call, so calls share no state.
Imports Microsoft.Win32

Public Class IISAndCompDetection
    Private Const IISRegKeyPath As String = "Software\\Microsoft\\InetStp"
    Private Const IISRegKeyMajorValue As String = "MajorVersion"
    Private Const IISRegKeyMinorValue As String = "MinorVersion"
    Private Const IISCompRegKeyName As String = "SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Setup\\Oc Manager\\Subcomponents"

    ''' <summary>
    ''' Member values equal IIS major version numbers, the same form isIISInstalled compares.
    ''' </summary>
    Private Enum IISVersion
        IIS4 = 4
        IIS5 = 5
        IIS6 = 6
        IIS7 = 7
    End Enum

    Private Structure IISComps
        Public Const common As String = "iis_common"
        Public Const asp As String = "iis_asp"
        Public Const ftp As String = "iis_ftp"
        Public Const ManagementConsole As String = "iis_inetmgr"
        Public Const InternetDataConnector As String = "iis_internetdataconnector"
        Public Const NNTPService As String = "iis_nntp"
        Public Const ServerSideIncludes As String = "iis_serversideincludes"
        Public Const SMTPService As String = "iis_smtp"
        Public Const WebDAVPublishing As String = "iis_webdav"
        Public Const wwwService As String = "iis_www"
        Public Const RemoteAdministration As String = "sakit_web"
        Public Const ISAPI As String = "BitsServerExtensionsISAPI"
        Public Const BITSServerExtensionsSnapIn As String = "BitsServerExtensionsManager"
        Public Const FrontPagerServerExtensions As String = "fp_extensions"
        Public Const internetPrinting As String = "inetprint"
        Public Const ActiveXTerminalServicesConnections As String = "TSWebClient"
    End Structure

    ''' <summary>
    ''' Returns True only when the key opens. When getSpecificVersion is set and the value exists,
    ''' it is converted with CInt into regValue; otherwise regValue keeps the caller's value.
    ''' </summary>
    Private Function GetRegValue(RegKeyName As String, RegKeyVal As String, ByRef regValue As Integer, getSpecificVersion As Boolean) As Boolean
        Dim hasValue As Boolean = False
        Dim regCon As RegistryKey = Nothing
        Dim subReg As RegistryKey = Nothing
        Dim regKey As RegistryHive = RegistryHive.LocalMachine

        Try
            ' An empty machine name makes OpenRemoteBaseKey open the local machine's hive.
            regCon = RegistryKey.OpenRemoteBaseKey(regKey, String.Empty)
            subReg = regCon.OpenSubKey(RegKeyName, RegistryKeyPermissionCheck.ReadSubTree)
            If getSpecificVersion Then
                ' If the key is missing, subReg is Nothing here, GetValue throws, and the Catch
                ' returns False.
                Dim tempVal As Object = subReg.GetValue(RegKeyVal, Nothing)
                If (tempVal <> Nothing) Then
                    regValue = CInt(tempVal)
                End If
            End If
            hasValue = subReg IsNot Nothing
        Catch
            Return hasValue
        Finally
            ' Finally closes both handles on every exit path, including the early Return in Catch.
            If subReg IsNot Nothing Then subReg.Close()
            If regCon IsNot Nothing Then regCon.Close()
        End Try
        Return hasValue
    End Function

    Public Function isIISInstalled(Optional iisMajorVersion As Integer = 0) As Boolean
        Dim hasValue As Boolean = False
        Dim installedMajorVersion As Integer
        Dim getSpecificVersion As Object = False
        Try
            ' Zero means any version, so only the key's existence counts. Otherwise the stored
            ' major version must match exactly: a stored 7 gives True for 7 and False for 6. A
            ' missing value leaves installedMajorVersion at 0, so any nonzero request fails.
            If iisMajorVersion <> 0 Then
                getSpecificVersion = True
                Call GetRegValue(IISRegKeyPath, IISRegKeyMajorValue, installedMajorVersion, getSpecificVersion)
                If installedMajorVersion = iisMajorVersion Then
                    hasValue = True
                End If
            Else
                hasValue = GetRegValue(IISRegKeyPath, IISRegKeyMajorValue, installedMajorVersion, getSpecificVersion)
            End If
            Return hasValue
        Catch ex As Exception
            Return hasValue
        End Try

    End Function
End Class
