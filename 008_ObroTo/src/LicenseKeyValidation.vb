' Checks a license key before installation and reports the outcome through Boolean results, ByRef
' message strings and the _ReturnMessage field. keyValidation drives the checks in order: it
' decodes the key from _licensee and _licenseKey, compares its version with the setup.isn minimum
' beside the running program, and, for an update, requires its major and minor numbers to match
' the installed setup.isn. Passing checks reveal MainForm.nextPB. Separate helpers check the key
' type against the model, the operating system against the permitted list, and look up the lockout
' component for a model. MainForm and the key fields must be set before any call.
Imports KeyDecoding
Imports KeyCommon
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports updater
Imports belmemex.util

Public Class LicenseKeyValidation
    Public MainForm As ObroTo
    Public _ReturnMessage As String
    Public _licenseKeyInfo As MCEGoldKeyInfo
    Public _appInfo As applicationInfo
    Public _licensee As String
    Public _licenseKey As String

    ''' <summary>
    ''' Returns True only when the key decodes, meets the minimum version and, on an update, matches
    ''' both major and minor numbers. A decode failure returns False without running any version
    ''' check.
    ''' </summary>
    Public Function keyValidation(ByRef licenseKeyType As KeyType, ByRef KeyInfo As MCEGoldKeyInfo, ByRef returnMessage As String) As Boolean

        Dim _isValidInstallationMode As Boolean = True


        Dim isValidKeyType As Boolean = validateUserKey(KeyInfo, licenseKeyType, returnMessage)

        If isValidKeyType Then
            If Not meetsMinVersionRequirement(KeyInfo, returnMessage) Then
                Return False
            Else
                ' A new install stops after the minimum version check. An update must also match
                ' the installed version's major and then minor number.
                If MainForm._appInfoFromReg.isUpdate Then
                    'update installation version numbers must match license key
                    isValidKeyType = isMajorVersionMatch(KeyInfo, returnMessage)
                    If isValidKeyType Then
                        isValidKeyType = isMinorVersionMatch(KeyInfo, returnMessage)
                        If isValidKeyType Then

                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                End If
            End If
        Else
            _isValidInstallationMode = False ' invalid license type
        End If
        Return _isValidInstallationMode
    End Function

    Private Function isMajorVersionMatch(ByVal keyInfo As MCEGoldKeyInfo, ByRef returnMessage As String) As Boolean
        ' The string holds "False" and later "True", and the Return converts it back to Boolean.
        ' If setup.isn cannot be read, the result is False and returnMessage is left unchanged.
        Dim retMessage As String = CBool(False)
        Dim setupInfo As DataSet = New DataSet
        Dim setupISNPath As String
        Dim isValid As Boolean = False

        ' This reads the setup.isn at the intended installation utility path, which holds the
        ' installed version, not the copy beside this program.
        setupISNPath = Path.Combine(MainForm.getIntendedInstallationUtilityPath, "setup.isn")
        If updater.encoder.getEncodedXMLFile(setupISNPath, setupInfo) Then

            Dim current_version As String = setupInfo.Tables("AppInfo").Rows(0).Item("version")
            ' The version is expected to have at least two dot-separated parts. For example,
            ' "4.2.0" gives major "4", and only that part is compared here.
            Dim str() As String = current_version.Split(".")
            Dim installed_Major_version As String = str(0)
            Dim installed_Minor_version As String = str(1)

            If installed_Major_version = keyInfo.MajorVersion Then
                MainForm.nextPB.Visible = True
                retMessage = True
            Else
                returnMessage = "License Key is not valid for update: Requires Major version update" & Environment.NewLine & "Please click on the ""Next"" button to continue."
            End If
        End If


        Return retMessage
    End Function

    Private Function isMinorVersionMatch(ByVal keyInfo As MCEGoldKeyInfo, ByRef returnMessage As String) As Boolean
        Dim retMessage As String = CBool(False)
        Dim setupInfo As DataSet = New DataSet
        Dim setupISNPath As String
        Dim isValid As Boolean = False

        setupISNPath = Path.Combine(MainForm.getIntendedInstallationUtilityPath, "setup.isn")
        If updater.encoder.getEncodedXMLFile(setupISNPath, setupInfo) Then

            Dim current_version As String = setupInfo.Tables("AppInfo").Rows(0).Item("version")
            Dim str() As String = current_version.Split(".")
            Dim installed_Major_version As String = str(0)
            Dim installed_Minor_version As String = str(1)

            ' This matches isMajorVersionMatch but compares the second part, so "4.2.0" needs a
            ' key minor version of 2.
            If installed_Minor_version = keyInfo.MinorVersion Then
                MainForm.nextPB.Visible = True
                retMessage = True
            Else
                returnMessage = "License Key is not valid for update: Requires Minor version update" & Environment.NewLine & "Please click on the ""Next"" button to continue."
            End If
        End If


        Return retMessage
    End Function

    Private Function meetsMinVersionRequirement(ByVal CDKEYInfo As MCEGoldKeyInfo, ByRef returnMessage As String) As Boolean
        Dim retMessage As String = CBool(False)
        Dim setupInfo As DataSet = New DataSet
        Dim setupISNPath As String
        Dim isValid As Boolean = False

        ' The minimum comes from the setup.isn beside the running program, which belongs to the
        ' package being installed.
        setupISNPath = Path.Combine(Application.StartupPath, "setup.isn")
        If updater.encoder.getEncodedXMLFile(setupISNPath, setupInfo) Then
            Dim string_cdkey_version = String.Concat(Convert.ToString(CDKEYInfo.MajorVersion), ".", Convert.ToString(CDKEYInfo.MinorVersion))
            Dim verCdKey As Version = New Version(string_cdkey_version)
            'Check the key's version is same as or greater than setup.isn's minimum supported version.
            Dim setup_minimum_supportedversion As String() = setupInfo.Tables("AppInfo").Rows(0).Item("minimum_supported_mcegold_version").Split(".")
            ' Only the first two parts of the minimum are used, so "3.2.1" becomes 3.2.
            ' System.Version compares the numbers as numbers: a 3.10 key passes a 3.9 minimum, and
            ' a 3.1 key fails a 3.2 minimum.
            Dim string_setup_version = String.Concat(setup_minimum_supportedversion(0), ".", setup_minimum_supportedversion(1))
            Dim verminimumSupportedVersion As Version = New Version(string_setup_version)

            If verminimumSupportedVersion <= verCdKey Then
                MainForm.nextPB.Visible = True
                retMessage = True
            Else
                returnMessage = "Invalid Key: Does not meet minimum version"
            End If
        End If


        Return retMessage
    End Function

    Public Function validateUserKey(ByRef licenseKeyInfo As MCEGoldKeyInfo, ByRef appKeyType As KeyCommon.KeyType, ByRef returnMessage As String) As Boolean

        ' licenseKeyInfo must not be Nothing here, because this line reads from it outside the Try
        ' block.
        Dim application_Mode As Integer = CInt(licenseKeyInfo.AppMode)
        Dim KeyDecodeClass As KeyDecoding.ClassStart
        Dim KeyDecoderClass As KeyDecoding.ClassStart
        Dim isValidInstallationMode As Boolean = True
        KeyDecoderClass = New KeyDecoding.ClassStart
        KeyDecodeClass = New KeyDecoding.ClassStart


        Try

            ' The key type is found from the _licenseKey and _licensee fields, not the arguments.
            ' For the MCEGoldKeyType result, the key is not decoded and only AppMode is set to
            ' evaluation. Any other type is fully decoded, and the ByRef argument is replaced with
            ' the decoded object.
            appKeyType = KeyDecoding.LicenseKeyInfo.DetermineKeyType(_licenseKey, _licensee)
            If appKeyType = KeyType.MCEGoldKeyType Then
                licenseKeyInfo.AppMode = AppMode.EvaluationMode
            Else
                licenseKeyInfo = KeyDecoding.MCEGoldKeyDecoder.DecodeKey(_licenseKey, _licensee)
            End If

        Catch ex As Exception
            ' On any decoding error, AppMode is set to -1 and the message is both returned and
            ' appended to _ReturnMessage.
            returnMessage = "Please check your License information: "
            licenseKeyInfo.AppMode = -1
            isValidInstallationMode = False
        End Try

        If Not isValidInstallationMode Then
            _ReturnMessage = _ReturnMessage & "Please check your License information:"
        End If

        Return isValidInstallationMode

    End Function

    ''' <summary>
    ''' Returns nothing. On failure it shows a message and ends the whole process with End, so a
    ''' normal return means the check passed or was skipped.
    ''' </summary>
    Sub isValidOperatingSystem(ByVal appInfo As applicationInfo)
        Dim msg As String = ""
        Dim osList As ArrayList = New ArrayList()
        Dim appName As String = ""
        Dim setupISNPath As String = ""
        Dim isValid As Boolean = False
        Dim setupIsnDS As New System.Data.DataSet
        Dim setupIsnFilePath As String = System.IO.Path.Combine(Application.StartupPath, "setup.isn")
        Dim objInstallation As New updater.installations
        Dim permitted_major_version As String
        Dim permitted_minor_version As String
        Dim installed_major_version As Integer
        Dim installed_minor_version As Integer

        Try

            ' Trial and evaluation modes skip the check entirely.
            If appInfo.appmode = AppMode.TrialMode Or appInfo.appmode = AppMode.EvaluationMode Then
                'skips validation for trial/eval mode
                isValid = True
            Else

                'get operating system information
                msg = objInstallation.getOSInformation(True, True, Nothing, Nothing, Nothing)


                'Load Setup.isn file
                If System.IO.File.Exists(setupIsnFilePath) Then
                    If updater.encoder.getEncodedXMLFile(setupIsnFilePath, setupIsnDS) Then

                        'Get list of allowed Operating Systems
                        If setupIsnDS.Tables.Contains("permitted_operating_systems") Then

                            installed_major_version = 0
                            installed_minor_version = 0
                            ' The OS string is split on dots and its first two parts are compared
                            ' as text with every permitted row. For example, "6.1.7601" matches a
                            ' row with major 6 and minor 1. Every row's name is collected for the
                            ' error message, whether or not it matches.
                            Dim str() As String = msg.Split(".")
                            Dim this_major_version As String = str(0)
                            Dim this_minor_version As String = str(1)
                            For Each row As DataRow In setupIsnDS.Tables("permitted_operating_systems").Rows
                                permitted_major_version = row.Item("major_version")
                                permitted_minor_version = row.Item("minor_version")
                                If this_major_version = permitted_major_version And this_minor_version = permitted_minor_version Then
                                    isValid = True
                                End If
                                osList.Add(row.Item("name"))
                            Next
                        End If
                    End If
                End If

                Dim i As Integer = 0
                Dim countOfos As Integer = osList.Count
                Dim Message As String = "This version of MCEGold requires one of the following Operating Systems: "
                ' If setup.isn or its permitted_operating_systems table is missing, isValid stays
                ' False, so the process ends with an empty OS list in the message.
                If Not isValid Then
                    For i = 0 To countOfos - 1
                        Message = Message + osList.Item(i) + "..."
                    Next
                    MessageBox.Show(Message, "Invalid Operating System for this installation mode", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End
                End If
            End If

        Catch
            MessageBox.Show("failed validating operating system")
            End
        End Try

    End Sub

    ''' <summary>
    ''' Model and mode permission is decided by the installations class from the isn file path. An
    ''' exception counts as not allowed. On failure, _ReturnMessage is overwritten, not appended.
    ''' </summary>
    Public Function isLicenseKeyTypeAllowed(ByVal appInfo As applicationInfo, ByVal keyInfo As MCEGoldKeyInfo, ByRef returnMessage As String) As Boolean
        Dim objInstallation As New updater.installations
        Dim result As Boolean = CBool(False)

        Try
            result = objInstallation.isLicenseKeyTypeAllowed(appInfo.isnPath, CInt(keyInfo.AppMode), keyInfo.ModelId)

        Catch ex As Exception
            result = False
        End Try

        If Not result Then
            _ReturnMessage = "Key is not allowed for this installation(Model Series or Mode not allowed)." & System.Environment.NewLine & _
                                    "Please check your License information and click the ""Submit"" button again."
        End If
        Return result
    End Function

    ''' <summary>
    ''' Looks up the lockout component for a model in model.def beside the program and stores it as
    ''' text on the main form. Returns True only when the value is 2. If the lookup throws, it
    ''' returns False and leaves _lockoutCompName unchanged.
    ''' </summary>
    Public Function isMCEOnly(ByVal modelID As Integer) As Boolean
        Dim objInstallation As New updater.installations
        Dim retVal As Integer
        Dim appDef As String = System.IO.Path.Combine(Application.StartupPath, "model.def")
        Dim isMCE As Boolean = CBool(False)

        Try
            retVal = objInstallation.getLockoutComponentName(modelID, appDef)
            MainForm._lockoutCompName = CStr(retVal)
            If (retVal = 2) Then
                isMCE = True
            End If
        Catch ex As Exception

        End Try

        Return isMCE

    End Function

End Class
