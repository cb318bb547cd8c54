' Base class for the finishing step of an installation. It derives the shared paths from the main
' form, and finishInstallationProcess hands control to the clean, component or update subclass.
' The helpers here are reused by those subclasses: runPostInstalls calls installer methods by
' name, createProgramShortCuts builds links from dep.rif, and addBaseDir rewrites the reg files.
' All of these read encoded XML files into DataSets through encoder.getEncodedXMLFile.
Imports updater
Imports System.IO
Public Class FinalizeInstallation
    Public MainForm As ObroTo
    Public InstallationsClass As New installations
    Public FormComplete As New FormInstallationComplete
    Public UpdateClass As New update

    Public InstallationPath As String
    Public UninstallExePath As String
    Public SysFile As String
    Public DssFolder As String
    Public DepFilePath As String

    ''' <summary>
    ''' SysFile is the installation path combined with the registered relative DSS path, and
    ''' DssFolder is its parent. For example, "C:\App" and "Data\sys.dss" give SysFile
    ''' "C:\App\Data\sys.dss" and DssFolder "C:\App\Data".
    ''' </summary>
    Public Sub New(ByRef mainForm As ObroTo, ByRef formComplete As FormInstallationComplete)
        Me.MainForm = mainForm
        Me.FormComplete = formComplete
        Me.InstallationPath = mainForm.getIntendedInstallationPath
        Me.UninstallExePath = Path.Combine(InstallationPath, "Utility", "uninstaller.exe")
        Me.SysFile = Path.Combine(InstallationPath, mainForm._appInfoFromReg.dssFilePath)
        Me.DssFolder = Directory.GetParent(SysFile).ToString
        Me.DepFilePath = Path.Combine(Application.StartupPath, "dep.rif")
    End Sub

    ''' <summary>
    ''' isUpdate takes precedence: with both flags True, the update branch runs, and that branch
    ''' only constructs FinalizeUpdateInstallation. The component path runs only for a component
    ''' install that is not an update, and every other case is a clean install.
    ''' </summary>
    Public Sub finishInstallationProcess(ByVal isUpdate As Boolean, ByVal isCompInstall As Boolean)
        If isCompInstall And Not isUpdate Then
            Dim finalizeComponent As New FinalizeComponentInstallation(MainForm, FormComplete)
            finalizeComponent.finalizeInstallation()
        ElseIf isUpdate Then
            Dim finalizeUpdate As New FinalizeUpdateInstallation

        Else
            Dim finalizeClean As New FinalizeCleanInstallation(MainForm, FormComplete)
            finalizeClean.finalizeInstallation()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the desktop "MCEGold.lnk" and the UI.exe in appPath when present; any IO error is
    ''' swallowed, so the caller's later steps still run.
    ''' </summary>
    Public Sub removeUiexeAndIcon(ByVal appPath As String)
        Try
            Dim desktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            Dim lnkPath As String = Path.Combine(desktopPath, "MCEGold.lnk")
            If File.Exists(lnkPath) Then
                File.Delete(lnkPath)
            End If
            Dim UIpath As String = Path.Combine(appPath, "UI.exe")
            If File.Exists(UIpath) Then
                File.Delete(UIpath)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each row of "post_transfer_components" names a public method on installations
    ''' ("installation_call") and a ";"-separated argument list ("command"). The method is found by
    ''' reflection and invoked with the pieces as positional string arguments. A missing table means
    ''' nothing runs. The first exception stops all remaining rows and only shows a generic message.
    ''' </summary>
    Public Sub runPostInstalls(ByVal compIsnFilePath As String, ByVal installationPath As String, ByRef formCompletion As FormInstallationComplete)

        Dim installData As New DataSet
        Dim methodParams As String = ""
        Dim postInstallClass As New installations()
        Try
            encoder.getEncodedXMLFile(compIsnFilePath, installData)
            If installData.Tables.Contains("post_transfer_components") Then
                Dim methodRunCount As Integer = 0
                For Each row As DataRow In installData.Tables("post_transfer_components").Rows
                    Application.DoEvents()
                    methodParams = row.Item("command")
                    ' Placeholders are substituted before splitting, so a substituted path that
                    ' contains ";" would be split into extra arguments.
                    methodParams = methodParams.Replace("*virtualDirectoryName*", MainForm._virtualDirectoryName)
                    methodParams = methodParams.ToString.Replace("*mcegoldPath*", installationPath)
                    Dim paramSplit() As String = methodParams.Split(";")

                    Dim classToCall As Type = postInstallClass.GetType()
                    Dim methodToCall As Reflection.MethodInfo = classToCall.GetMethod(row.Item("installation_call"))
                    Application.DoEvents()
                    ' A row whose method name is not found is skipped, but it still counts toward
                    ' methodRunCount, so later progress numbers stay aligned with row positions.
                    If methodToCall Is Nothing Then
                        Dim result As Object = False
                    Else
                        ' The progress text is 1-based, e.g. the second of five rows shows "( 2 of
                        ' 5 )".
                        formCompletion.messageLabel.Text = "Installing Component Components ( " & CStr(methodRunCount + 1) & " of " & _
                        installData.Tables("post_transfer_components").Rows.Count & " )" & " : " & row.Item("name")


                        Dim parameters As Reflection.ParameterInfo() = methodToCall.GetParameters
                        ' The array has one slot per declared parameter; a method with no
                        ' parameters gets parameters.Length - 1 = -1, which gives an empty array.
                        Dim methodParamsArray(parameters.Length - 1) As String
                        Application.DoEvents()
                        ' Arguments are matched by position. With command "a;b" and three string
                        ' parameters, the array is {"a", "b", ""}. Parameters that are not strings
                        ' are left as Nothing.
                        For i As Integer = 0 To parameters.Length - 1
                            Application.DoEvents()
                            Dim paramType As String = parameters(i).ParameterType.ToString.ToLower
                            If paramType = "system.string" Then
                                If i > paramSplit.Length - 1 Then
                                    methodParams = ""
                                    methodParamsArray(i) = ""
                                Else
                                    methodParamsArray(i) = paramSplit(i)
                                End If
                            End If
                        Next
                        ' The binder and culture are Nothing, so default binding applies; the
                        ' return value is not used.
                        Dim result As Object = methodToCall.Invoke(postInstallClass, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.SuppressChangeType, Nothing, methodParamsArray, Nothing)
                        Application.DoEvents()
                    End If
                    methodRunCount = methodRunCount + 1
                    Application.DoEvents()
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("runPostInstall Failed")
        End Try
    End Sub


    ''' <summary>
    ''' Looks up the license's ModelId in the "installMode" table of comp.rif and reports True when
    ''' that row's "model" contains "h" in any case, e.g. "Hybrid". No matching row, a missing file
    ''' or table, or any exception gives False.
    ''' </summary>
    Public Function isHybridInstall() As Boolean
        Dim modelID As Integer = MainForm._licenseKeyInfo.ModelId
        Dim ipRif As String = Path.Combine(Application.StartupPath, "comp.rif")
        Dim ipInfo As New DataSet
        Try
            encoder.getEncodedXMLFile(ipRif, ipInfo)
            Dim foundRows() As DataRow = ipInfo.Tables("installMode").Select("model_id='" & modelID & "'")
            If foundRows.Length > 0 Then
                If foundRows(0).Item("model").ToString.ToLower.Trim.Contains("h") Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' For each "reg_file_selection" row of dep.rif matching the current appmode, it finds the reg
    ''' file's path through setup.isn and sets globals.basedir to the installation folder, updating
    ''' the first row or adding one. It applies editRegDS and writes the file back encoded. Files
    ''' without a "globals" table are left untouched, and all errors are swallowed.
    ''' </summary>
    Public Sub addBaseDir()
        Dim baseDirPath As String
        Dim isnFilepath As String = Path.Combine(Application.StartupPath, "setup.isn")
        Dim isnInfo As New DataSet

        Try
            ' When the program runs from a folder ending in "bin", only a fixed local path is
            ' computed and no reg file is written.
            If Application.StartupPath.ToString.ToLower.EndsWith("bin") Then

                Dim encFilePath As String = "C:" & Path.DirectorySeparatorChar & "Development" & Path.DirectorySeparatorChar & "RECON"
                Dim encRegPath As String = Path.Combine(encFilePath, "UI" & Path.DirectorySeparatorChar & "bin" & Path.DirectorySeparatorChar & "mcegold.reg")
                baseDirPath = encFilePath
            Else
                Dim intendedInstallationPath As String = MainForm.getIntendedInstallationPath
                Dim depFilePath As String = Path.Combine(Application.StartupPath, "dep.rif")
                Dim depInfo As New DataSet
                encoder.getEncodedXMLFile(depFilePath, depInfo)
                Dim foundRows() As DataRow = depInfo.Tables("reg_file_selection").Select("install_mode='" & MainForm._appInfo.appmode & "'")

                If foundRows.Length > 0 Then
                    Dim nirClass As New installations
                    For Each rw As DataRow In foundRows
                        Dim formdataset As New DataSet
                        Dim newRegFilePath As String = nirClass.getFilePathFromISN(isnFilepath, rw("file"), "-1")
                        Dim fullregfilepath As String = Path.Combine(intendedInstallationPath, newRegFilePath)
                        baseDirPath = intendedInstallationPath
                        encoder.getEncodedXMLFile(fullregfilepath, formdataset)
                        If formdataset.Tables.Contains("globals") Then
                            If formdataset.Tables("globals").Rows.Count > 0 Then
                                formdataset.Tables("globals").Rows(0).Item("basedir") = baseDirPath
                                formdataset.AcceptChanges()
                            Else
                                ' NewRow does not add the row to the table. Rows.Add adds it.
                                Dim myRow As DataRow = formdataset.Tables("globals").NewRow
                                myRow.Item("basedir") = baseDirPath
                                formdataset.Tables("globals").Rows.Add(myRow)
                                formdataset.AcceptChanges()
                            End If
                            Dim updt As New update
                            Dim modelName As String = "-1"
                            ' Modes 4 and 0 keep the model name "-1"; other modes look it up from
                            ' model.def using the license ModelId.
                            If (MainForm._appInfo.appmode <> 4) And (MainForm._appInfo.appmode <> 0) Then
                                modelName = nirClass.getModelNameFromModelRefID(Path.Combine(Application.StartupPath, "model.def"), MainForm._licenseKeyInfo.ModelId)
                            End If
                            updt.editRegDS(formdataset, MainForm._appInfo.appmode, "", modelName)
                            Dim xml As String = formdataset.GetXml
                            encoder.WriteEncodedXMLFile(xml, fullregfilepath)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Selects the dep.rif "shortcuts" rows for this install mode whose model_install_type is "p"
    ''' or "b". A row with install_mode 8 starts the target program instead of creating a link.
    ''' Other rows get a link whose target is under system32 or under
    ''' installationDirectory\installationName. A failure on one row is swallowed, and the next row
    ''' is still processed.
    ''' </summary>
    Public Sub createProgramShortCuts(ByVal depFilePath As String _
                                      , ByVal licenseType As String, ByVal installationDirectory As String, ByVal installationName As String)
        Dim m As Integer
        installations.getOSInformation(True, False, m, -1, -1, "-1", -1, -1)
        Dim shortCutData As New DataSet
        Dim iconArgument As String = ""
        encoder.getEncodedXMLFile(depFilePath, shortCutData)
        ' For licenseType "3" the filter is "install_mode='3' and (model_install_type='p' or
        ' model_install_type='b')".
        Dim query As String = "install_mode='" & licenseType & "' and (model_install_type='p'" & " or model_install_type='b')"
        Dim foundRows() As DataRow = shortCutData.Tables("shortcuts").Select(query)
        For Each row As DataRow In foundRows
            Try
                Select Case CStr(row.Item("install_mode"))
                    Case 8
                        Dim fullPath As String = Path.Combine(installationDirectory, CStr(installationName & Path.DirectorySeparatorChar & row.Item("app_location")))
                        Process.Start(fullPath)
                    Case Else
                        Dim iconArray() As String = row.Item("icon_destination").ToString.Split(";")
                        Dim fromFilePath As String
                        If row.Item("root_folder").ToString.ToLower = "system32" Then
                            fromFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), CStr(row.Item("app_location")))
                        Else
                            fromFilePath = Path.Combine(installationDirectory, CStr(installationName & Path.DirectorySeparatorChar & row.Item("app_location")))
                        End If
                        Dim shortCutPath As String
                        ' The first token of icon_destination picks the folder. "desktop" and
                        ' "startup" map to special folders, and "programfiles" maps to the start
                        ' menu plus an optional subfolder from a second token, e.g.
                        ' "programfiles;Tools". Any other value is used literally as a folder
                        ' path.
                        Select Case iconArray(0).ToLower
                            Case "desktop"
                                shortCutPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                            Case "startup"
                                shortCutPath = getStartMenuPath()
                                shortCutPath = Path.Combine(shortCutPath, "Startup")
                            Case "programfiles"
                                shortCutPath = getStartMenuPath()
                                If iconArray.Length = 2 Then
                                    shortCutPath = Path.Combine(shortCutPath, iconArray(1))
                                End If
                            Case Else
                                shortCutPath = iconArray(0)
                        End Select
                        ' Only start-menu and literal folders are created when missing; the
                        ' desktop and the startup folder are not created here.
                        If Not Directory.Exists(shortCutPath) And (iconArray(0).ToLower <> "desktop") And (iconArray(0).ToLower <> "startup") Then
                            Directory.CreateDirectory(shortCutPath)
                        End If
                        Dim startInPath As String
                        Dim windowStype As Integer = row.Item("window_style")
                        If Not IsDBNull(row.Item("icon_argument")) Then
                            iconArgument = row.Item("icon_argument")
                        Else
                            iconArgument = ""
                        End If
                        ' A start_in value containing ":" is taken as an absolute path, an empty
                        ' one leaves the working directory blank, and any other value is resolved
                        ' under installationDirectory.
                        If row.Item("start_in").ToString.Contains(":") Then
                            startInPath = row.Item("start_in")
                        Else
                            If row.Item("start_in") = "" Then
                                startInPath = ""
                            Else
                                startInPath = Path.Combine(installationDirectory, row.Item("start_in"))
                            End If
                        End If
                        createShortCut(fromFilePath, shortCutPath, row.Item("icon_desc"), startInPath, windowStype, row.Item("lnk_name"), False, iconArgument)
                End Select


            Catch ex As Exception

            End Try

        Next
    End Sub

    ''' <summary>
    ''' Creates a .lnk through the WScript.Shell COM object, and only when the source file exists.
    ''' The default link name replaces the extension in the file name, e.g. "app.exe" becomes
    ''' "app.lnk". The icon is the target's first icon (index 0). Errors are shown only when
    ''' showError is True.
    ''' </summary>
    Public Sub createShortCut(ByVal sourceFilePath As String, ByVal destFolder As String, ByVal iconDescription As String _
                               , ByVal startInPath As String, ByVal windowStyle As Integer, Optional ByVal newLnkName As String = Nothing, Optional ByVal showError As Boolean = False, Optional ByVal shortcutArgument As String = "")
        Try
            Dim fileDetail As New FileInfo(sourceFilePath)
            Dim lnkName As String
            If fileDetail.Exists Then
                If newLnkName Is Nothing Then
                    lnkName = fileDetail.Name.Replace(fileDetail.Extension, ".lnk")
                Else
                    lnkName = newLnkName
                End If
                Dim proxyObject As Object = CreateObject("WScript.Shell")
                Dim shortcutObject As Object = proxyObject.CreateShortcut(Path.Combine(destFolder, lnkName))
                With shortcutObject
                    .TargetPath = sourceFilePath
                    .Arguments = shortcutArgument
                    .WindowStyle = windowStyle
                    .Description = iconDescription
                    .WorkingDirectory = startInPath
                    .IconLocation = sourceFilePath & ", 0"
                    .Save()
                End With
            End If
        Catch ex As Exception
            If showError Then
                MessageBox.Show(ex.Message, "Error creating shortcut")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The value of x set by getOSInformation picks the layout. At 6 or above the path is under
    ''' CommonApplicationData, e.g. "C:\ProgramData\Microsoft\Windows\Start Menu\Programs". Below 6,
    ''' "Start Menu\Programs" is placed under the parent of CommonApplicationData. Any exception
    ''' returns "".
    ''' </summary>
    Public Function getStartMenuPath() As String
        Dim x As Integer
        Dim menuPath As String = ""
        Try
            installations.getOSInformation(True, False, x, -1, -1, "-1", -1, -1)

            menuPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            If x >= 6 Then
                menuPath = Path.Combine(menuPath, "Microsoft" & Path.DirectorySeparatorChar & "Windows" & Path.DirectorySeparatorChar & "Start Menu" & Path.DirectorySeparatorChar & "Programs")
            Else

                menuPath = Directory.GetParent(menuPath).ToString
                menuPath = Path.Combine(menuPath, "Start Menu" & Path.DirectorySeparatorChar & "Programs")
            End If
        Catch ex As Exception
            menuPath = ""
        End Try
        Return menuPath
    End Function

End Class
