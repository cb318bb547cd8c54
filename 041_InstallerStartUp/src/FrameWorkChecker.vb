' Reads the .NET Framework setup keys under HKLM to report or test installed versions.
' getLatestDotNetVersion parses the name of the last NDP subkey as a number and reads its SP
' value. isFrameWorkInstalled compares the v4\Full Release value with a threshold chosen by the
' enum member, and shows an information box when the check fails. The two methods share no state
' and can be called in any order.
Imports Microsoft.Win32
Public Class FrameWorkChecker
    Public Enum FrameWorkDword
        Framwork_4_5 = 378389
        'http://stackoverflow.com/questions/9915698/c-sharp-how-to-find-out-what-net-framework-version-is-installed
        ' 4.5.1 installed with Windows 8.1 or Windows Server 2012 R2
        FrameWork4_5_1_Win8_1Server2012 = 378675
        ' 4.5.1 installed on Windows 8, Windows 7 SP1, or Windows Vista SP2
        FrameWork4_5_1_Win8_Win7Sp1_WinVistaSP2 = 378758
        ' .NET 4.5.2
        FrameWork4_5_2 = 379893
        ' .NET 4.6 Preview
        FrameWork4_6_Preview = 381029
        'https://www.microsoft.com/en-us/download/details.aspx?id=53321
        ' .NET 4.6.2
        Freamwork4_6_2 = 394802

    End Enum

    ''' <summary>
    ''' Result of getLatestDotNetVersion; both fields stay 0 unless the registry reads succeed.
    ''' </summary>
    Public Structure dotNetVersionInfo
        Dim frameWorkVersion As Double
        Dim ServicePack As Integer
    End Structure


    Public Function getLatestDotNetVersion() As dotNetVersionInfo
        Dim dotNetInfo As dotNetVersionInfo

        dotNetInfo.frameWorkVersion = 0.0
        dotNetInfo.ServicePack = 0
        Try
            Dim clrVersion As Double
            ' The key is opened read-only; if it is absent, registryKey is Nothing and the next
            ' call throws into the outer Catch.
            Dim registryKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP", False)
            Dim version As Integer
            Dim subKeyNames As String() = registryKey.GetSubKeyNames()
            ' Takes the last name GetSubKeyNames returns and drops its first character, so "v4.0"
            ' becomes 4.0. The invariant culture makes "." the decimal point whatever the user's
            ' locale, and a name that does not parse throws into the outer Catch.
            clrVersion = Convert.ToDouble(subKeyNames(subKeyNames.Length - 1).Remove(0, 1), System.Globalization.CultureInfo.InvariantCulture)
            dotNetInfo.frameWorkVersion = clrVersion
            version = 0
            Try
                ' A missing SP value defaults to 0, and any failure opening the subkey falls back
                ' to version, which is 0.
                dotNetInfo.ServicePack = Convert.ToInt32(registryKey.OpenSubKey(subKeyNames(subKeyNames.Length - 1)).GetValue("SP", 0))
            Catch exception As Exception
                dotNetInfo.ServicePack = version
            End Try

            getLatestDotNetVersion = dotNetInfo
        Catch ex As Exception
            Dim message As String = "Error Ocurred:" + ex.Message
            ' End stops the whole process after the message, so a caller never receives a result
            ' when the registry read fails.
            MessageBox.Show(message)
            End
        End Try
    End Function


    Public Function isFrameWorkInstalled(dwordVersion As FrameWorkDword) As Boolean

        'http://stackoverflow.com/questions/9915698/c-sharp-how-to-find-out-what-net-framework-version-is-installed
        Dim success As Boolean = False
        Dim framework452Version As String
        Dim framework451Version As String
        Dim framework462 As String
        Try


            ' If v4\Full is missing, ndpKey is Nothing and GetValue throws, so the Catch below
            ' shows the 4.5.1 message and returns False.
            Using ndpKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full")
                Select Case dwordVersion
                    Case FrameWorkDword.Framwork_4_5
                    Case FrameWorkDword.FrameWork4_5_1_Win8_Win7Sp1_WinVistaSP2
                        ' GetValue returns an Object that is stored as a String, and comparing it
                        ' with the number converts it back to a numeric value. Any Release above
                        ' 378389, the 4.5 value, counts as 4.5.1 or later.
                        framework451Version = ndpKey.GetValue("Release")
                        If framework451Version > 378389 Then
                            success = True
                        Else
                            MessageBox.Show("Install requires .net framework 4.5.1", "Framework", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Case FrameWorkDword.FrameWork4_5_1_Win8_1Server2012
                        framework451Version = ndpKey.GetValue("Release")
                        If framework451Version > 378389 Then
                            success = True
                        Else
                            MessageBox.Show("Install requires .net framework 4.5.1", "Framework", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Case FrameWorkDword.FrameWork4_5_2
                    Case FrameWorkDword.FrameWork4_6_Preview
                    Case FrameWorkDword.Freamwork4_6_2
                        framework462 = ndpKey.GetValue("Release")
                        ' The comparison is inclusive, so exactly 394802 passes, 394806 passes
                        ' too, and 393295 fails.
                        If framework462 >= 394802 Then
                            success = True
                        Else
                            MessageBox.Show("Install requires .net framework 4.6.2", "Framework", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                End Select
            End Using

            isFrameWorkInstalled = success
        Catch ex As Exception
            MessageBox.Show("Install requires .net framework 4.5.1", "Framework", MessageBoxButtons.OK, MessageBoxIcon.Information)
            isFrameWorkInstalled = success

        End Try



    End Function


End Class
