' Startup routine for an uninstaller. It refuses to run while the main application or another copy
' of itself is running. It then finds the install base folder, either from command-line arguments
' or from registry data read through a late-bound class in updater.dll. Next it checks that the
' setup and updater files exist and asks the user to confirm. Finally it passes a location code,
' the paths and the component flag to MainForm.formInitialize and shows that form modally.
Imports System.IO

Module ModStart

    Sub Main(ByVal args As String())
        Dim cnt As Integer = 0
        Dim uninstallString As String = ""
        Dim foldername As String = ""
        Dim uninstallParams As String = ""
        Dim installName As String = ""
        Dim companyName As String = "BelmeMex Corporation"
        Dim messageText As String = ""
        Dim compString As String = ""
        Dim belmemexPath As String = ""
        Dim argCheck As String = "fulldelete"
        Dim fullGo As Boolean = False
        Dim compGet As Boolean = False

        Dim processes() As Process = Process.GetProcesses

        Dim retString As String = "" 'stores error messages

        For Each p As Process In processes
            ' Each copy of this program (counted by program name, which under Mono is not the process name) adds 1, including the current one, while the main
            ' application adds 2. So cnt > 1 means the main application or a second copy is
            ' running.
            If LCase(belmemex.util.General.GetProgramName(p)) = "mcegold" Then
                retString = retString & "An instance of MCEGold is running, please shutdown MCEGold and run uninstaller again"
                cnt += 2
            End If
            If LCase(belmemex.util.General.GetProgramName(p)) = "uninstaller" Then
                ' This message is added only when exactly one copy was already counted. If the
                ' main application was seen first, cnt is already 2 or more, so the message is
                ' skipped, but cnt still ends above 1.
                If cnt = 1 Then retString = retString & "Only one instance of Uninstaller can be started"
                cnt += 1
            End If
        Next

        If cnt > 1 Then
            ' End stops the whole process at once instead of just leaving Main.
            MessageBox.Show(retString, "Uninstaller", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End If

        Dim setupFile As String = Path.Combine(Application.StartupPath, "setup.isn")
        Dim updaterLocation As String = (Path.Combine(Application.StartupPath, "updater.dll"))
        Try
            ' With arguments, the base path comes only from "pdmapath=" and installName stays
            ' empty. Combining with the empty installName then leaves the base path unchanged in
            ' the utility path below.
            If args.Length > 0 Then
                Dim params As String = ""
                For u As Integer = 0 To args.Length - 1
                    ' A failure on one argument is swallowed, so the remaining arguments are still
                    ' read.
                    Try
                        If args.GetValue(u).ToString.ToLower.StartsWith("component=") Then
                            ' Splitting on "=" keeps only the text between the first and second
                            ' "=". For example, "component=A=B" yields "A".
                            Dim t As String() = args.GetValue(u).ToString.Split(New [Char]() {"="c})
                            compString = t(1)
                            compGet = True
                            params = params & args.GetValue(u) & "; " & compString & Environment.NewLine
                        ElseIf args.GetValue(u).ToString.ToLower.StartsWith("pdmapath=") Then
                            Dim t As String() = args.GetValue(u).ToString.Split(New [Char]() {"="c})
                            belmemexPath = t(1)
                            params = params & args.GetValue(u) & "; " & belmemexPath & Environment.NewLine
                        Else
                            ' Only an exact, case-sensitive "fulldelete" sets fullGo, unlike the
                            ' lowercased prefix checks above.
                            If args.GetValue(u).ToString = argCheck Then fullGo = True
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Else
                ' Without arguments, updater.dll is loaded from the startup folder and its
                ' installations class is called late-bound. installName comes from the local
                ' setup.isn.
                Dim asbL As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(updaterLocation)
                Dim classnew As Object = Activator.CreateInstance(asbL.GetType("updater.installations"))
                installName = classnew.getInstallName(setupFile)
                classnew.getUninstallReg(installName, foldername, uninstallString, messageText, uninstallParams)

                If Not foldername = "" Then
                    Dim ind As Integer = foldername.ToLower.LastIndexOf(companyName.ToLower)
                    foldername = foldername.Remove(ind, foldername.Length - ind)
                Else
                    foldername = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                End If
                belmemexPath = Path.Combine(foldername, companyName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        ' Builds <base>\<installName>\Utility\setup.isn. The loop then collapses any doubled
        ' backslashes left by the combination.
        Dim utilityLoc As String = Path.Combine(Path.Combine(belmemexPath, installName), "Utility" & Path.DirectorySeparatorChar & "setup.isn")
        Do While utilityLoc.Contains("\\")
            utilityLoc = utilityLoc.Replace("\\", "\")
        Loop
        ' A missing base folder ends the program without any message.
        If Not Directory.Exists(belmemexPath) Then Exit Sub

        Dim fileCount As Integer
        ' In component mode a local setup.isn takes precedence and gives 0. Otherwise the count is
        ' 1 only if the utility setup file exists.
        If compGet And File.Exists(setupFile) Then
            fileCount = 0
        ElseIf File.Exists(utilityLoc) Then
            fileCount = 1
        Else
            fileCount = 0
        End If

        Dim fileLoc As Integer
        ' The test is case-insensitive, so any startup path containing "utility" gives 1.
        If Application.StartupPath.ToLower.Contains("utility") Then
            fileLoc = 1
        Else
            fileLoc = 0
        End If

        ' Proceeds if either setup file exists or fulldelete was given, and updater.dll must also
        ' exist in every case.
        If (File.Exists(utilityLoc) Or File.Exists(setupFile) Or fullGo) And File.Exists(updaterLocation) Then
            Dim mString As String
            Dim mCaption As String
            If compGet = True Then
                mString = "Running this utility will remove " & compString & " from your system." & Environment.NewLine & "Do you wish to continue?"
                mCaption = "Uninstall " & compString & "?"
            Else
                mString = "Running this utility will remove " & installName & " from your system." & Environment.NewLine & "Do you wish to continue?"
                mCaption = "Uninstall " & installName & "?"
            End If
            If MessageBox.Show(mString, mCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Try
                    Dim viewer As New MainForm
                    Dim loc As Integer
                    If fullGo = True Then
                        loc = -1
                    Else
                        ' The code is -1 for a full delete, otherwise 0, 1 or 2. For example,
                        ' running from a Utility folder while the utility setup exists gives 1 + 1
                        ' = 2.
                        loc = fileLoc + fileCount
                    End If
                    viewer.formInitialize(loc, updaterLocation, belmemexPath, installName, compGet)
                    viewer.ShowDialog()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Uninstaller", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If
        Else
            ' Names the component in component mode, otherwise the install name.
            Dim mString As String = "The necessary files needed to run this program are missing." & Environment.NewLine & "Please use the """ & If(compGet, compString, installName) & " Installation Disk"" to uninstall."
            Dim mCaption As String = "Missing files"
            MessageBox.Show(mString, mCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

End Module
