Imports System.IO.Compression
Imports Microsoft.Win32

''' <summary>
''' The installer (setup/Installations/ObroTo.exe, which 041's InstallerStartUp.exe starts) run from a copy of its media in
''' a folder the test made (ObroToRun): a clean installation stops at its licence key page, which refuses the key (no key
''' decodes here) and installs nothing; behind it, the update of an installed copy in a folder the test made brings the
''' built media's newer file into it, and one older than the media's minimum is left as it is.
''' </summary>
Public Class InstallerTests

    ''' <summary>The installation media folder, in one place.</summary>
    Private Shared ReadOnly MediaFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(InstallerTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "setup", "Installations"))

    ''' <summary>The built program folder, whose files the media's package holds.</summary>
    Private Shared ReadOnly InstallFolder As String = Path.GetFullPath(Path.Combine(MediaFolder, "..", "..", "install", "UI"))

    Private Const UninstallKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\"

    ''' <summary>The media copied into the folder, with this program and its libraries beside the installer.</summary>
    Private Shared Sub CopyMedia(ByVal folder As String)
        Directory.CreateDirectory(Path.Combine(folder, "license"))
        For Each file_path In Directory.GetFiles(MediaFolder)
            File.Copy(file_path, Path.Combine(folder, Path.GetFileName(file_path)))
        Next
        File.Copy(Path.Combine(MediaFolder, "license", "license.rtf"), Path.Combine(folder, "license", "license.rtf"))
        Dim here = Path.GetDirectoryName(New Uri(GetType(InstallerTests).Assembly.CodeBase).LocalPath)
        For Each file_path In Directory.GetFiles(here).Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe"))
            Dim target = Path.Combine(folder, Path.GetFileName(file_path))
            If Not File.Exists(target) Then File.Copy(file_path, target)
        Next
    End Sub

    Private Shared Function Run(ByVal media As String, ByVal steps As String) As String
        Dim arguments = """" & Path.Combine(media, "008_ObroTo.Tests.exe") & """ " & steps
        Using program = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = media})
            Dim output = program.StandardOutput.ReadToEndAsync()
            Dim errors = program.StandardError.ReadToEndAsync()
            Dim ended = program.WaitForExit(120000)
            If Not ended Then program.Kill()
            Assert.True(ended, "the installer did not end: " & output.Result)
            Return output.Result & errors.Result
        End Using
    End Function

    Private Shared Sub WriteEncoded(ByVal document As String, ByVal file_path As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file_path))
        Assert.True(updater.encoder.WriteEncodedXMLFile(document, file_path))
    End Sub

    Private Shared Function IsRegistered(ByVal name As String) As Boolean
        Using key = Registry.LocalMachine.OpenSubKey(UninstallKey & name)
            Return key IsNot Nothing
        End Using
    End Function

    <Fact>
    Public Sub ACleanInstallationStopsAtTheKeyPageThatRefusesTheKey()
        ' A clean installation: MCEGold is neither registered nor in its default folder.
        Dim default_folder = Path.Combine(Path.GetPathRoot(Path.GetTempPath()), "BelmeMex Corporation")
        Assert.False(IsRegistered("MCEGold"))
        Assert.False(Directory.Exists(Path.Combine(default_folder, "MCEGold")))
        Dim media = Path.Combine(Path.GetTempPath(), "obroto-" & Guid.NewGuid.ToString("N"), "Installations")
        Try
            CopyMedia(media)
            Dim output = Run(media, "clean")
            ' The question whether to install anew, then the licence agreement and the key page, which refuses the key.
            Assert.Contains("box: Application Status|The 'MCEGold' Application was not registered on this machine.", output)
            Assert.Contains("page: LicenseAgreement", output)
            Assert.Contains("page: FormLicenseKey", output)
            Assert.Contains("key page says: Please check your License information:", output)
            Assert.Contains("next: False", output)
            Assert.Contains("key kept: " & Environment.NewLine, output)
            ' Nothing was installed or registered.
            Assert.False(IsRegistered("MCEGold"))
            Assert.False(Directory.Exists(default_folder))
        Finally
            Directory.Delete(Path.GetDirectoryName(media), True)
        End Try
    End Sub

    <Fact>
    Public Sub ACleanInstallationStopsWhenAPrerequisiteIsMissing()
        ' The media's preReq.rif asks for MSXML 6, which this machine lacks: the installer says so and ends before any page.
        Dim default_folder = Path.Combine(Path.GetPathRoot(Path.GetTempPath()), "BelmeMex Corporation")
        Dim media = Path.Combine(Path.GetTempPath(), "obroto-" & Guid.NewGuid.ToString("N"), "Installations")
        Try
            CopyMedia(media)
            WriteEncoded("<prerequisites>" &
                         "<pre_uninstall_components><name>None</name><check_if_installed>false</check_if_installed></pre_uninstall_components>" &
                         "<pre_install_components><name>MSXML 6</name><check_if_installed>true</check_if_installed>" &
                         "<is_installed_call>isMsxmlInstalled</is_installed_call><is_installed_call_parameters></is_installed_call_parameters>" &
                         "<message_header>MSXML 6 required</message_header><message_body>Please install MSXML 6 and try again.</message_body>" &
                         "</pre_install_components></prerequisites>", Path.Combine(media, "preReq.rif"))
            Dim output = Run(media, "clean")

            Assert.Contains("box: MSXML 6 required|Please install MSXML 6 and try again.", output)
            Assert.DoesNotContain("page:", output)
            Assert.False(Directory.Exists(default_folder))
        Finally
            Directory.Delete(Path.GetDirectoryName(media), True)
        End Try
    End Sub

    ''' <summary>
    ''' An installed copy in a folder the test made, registered for uninstalling in Mono's registry (no licence file), made
    ''' from the built media's component package as installed by an older build: its Utility\setup.isn (the media's, of the
    ''' given version) dates MCEGold.exe before the media's, whose copy is the older one. The built media (its setup.isn,
    ''' dep.rif, MCEGold\index.isn and UI.zip) copied beside, its setup.isn with the given version and minimum if any; runs
    ''' the update page's steps and gives what was printed. With versioned_files, the files carry their build's version (the
    ''' installed copy's installed_version, the media's media_version) and the same dates, as each build's media writes them.
    ''' </summary>
    Private Shared Function RunUpdate(ByVal root As String, ByVal installed_version As String, Optional ByVal media_version As String = Nothing, Optional ByVal minimum As String = Nothing, Optional ByVal versioned_files As Boolean = False) As String
        Dim installation = Path.Combine(root, "BelmeMex Corporation", "MCEGold")
        Dim media = Path.Combine(root, "media", "Installations")
        ZipFile.ExtractToDirectory(Path.Combine(MediaFolder, "MCEGold", "UI.zip"), installation)
        File.WriteAllText(Path.Combine(installation, "UI", "MCEGold.exe"), installed_version)
        Dim installed_isn As New DataSet
        Assert.True(updater.encoder.getEncodedXMLFile(Path.Combine(MediaFolder, "setup.isn"), installed_isn))
        installed_isn.Tables("AppInfo").Rows(0)("version") = installed_version
        If versioned_files Then
            SetFileVersions(installed_isn, installed_version)
        Else
            installed_isn.Tables("files").Select("name = 'MCEGold.exe'")(0)("modified_date") = "2020-01-01T00:00:00"
        End If
        WriteEncoded(installed_isn.GetXml, Path.Combine(installation, "Utility", "setup.isn"))
        Using key = Registry.LocalMachine.CreateSubKey(UninstallKey & "MCEGold")
            key.SetValue("DisplayName", "MCEGold Version " & installed_version)
            key.SetValue("DisplayVersion", installed_version)
            key.SetValue("InstallLocation", installation)
            key.SetValue("Uninstallstring", Path.Combine(installation, "Utility", "uninstaller.exe"))
        End Using
        CopyMedia(media)
        If media_version IsNot Nothing Then
            Dim media_isn As New DataSet
            Assert.True(updater.encoder.getEncodedXMLFile(Path.Combine(media, "setup.isn"), media_isn))
            media_isn.Tables("AppInfo").Rows(0)("version") = media_version
            media_isn.Tables("AppInfo").Rows(0)("minimum_supported_mcegold_version") = minimum
            If versioned_files Then SetFileVersions(media_isn, media_version)
            WriteEncoded(media_isn.GetXml, Path.Combine(media, "setup.isn"))
        End If
        Directory.CreateDirectory(Path.Combine(media, "MCEGold"))
        For Each name In {"index.isn", "UI.zip"}
            File.Copy(Path.Combine(MediaFolder, "MCEGold", name), Path.Combine(media, "MCEGold", name))
        Next
        Return Run(media, "update")
    End Function

    Private Shared Sub SetFileVersions(ByVal isn As DataSet, ByVal version As String)
        For Each row As DataRow In isn.Tables("files").Rows
            row("file_version") = version
            row("assembly_version") = version
        Next
    End Sub

    <Fact>
    Public Sub AnUpdateBringsTheMediasNewerFileIntoTheInstalledCopy()
        Dim root = Path.Combine(Path.GetTempPath(), "obroto-" & Guid.NewGuid.ToString("N"))
        Dim installation = Path.Combine(root, "BelmeMex Corporation", "MCEGold")
        Try
            Dim output = RunUpdate(root, "1.0.0")

            Assert.Contains("page: FormUpdate", output)
            Assert.Contains("progress says: File update complete.", output)
            Assert.Contains("installer closed: True", output)
            Assert.True(File.ReadAllBytes(Path.Combine(InstallFolder, "MCEGold.exe")).SequenceEqual(File.ReadAllBytes(Path.Combine(installation, "UI", "MCEGold.exe"))), output)
        Finally
            If IsRegistered("MCEGold") Then Registry.LocalMachine.DeleteSubKeyTree(UninstallKey & "MCEGold")
            If Directory.Exists(root) Then Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub AnUpdateFrom1_9To1_10BringsTheMediasNewerFilesByTheirVersion()
        Dim root = Path.Combine(Path.GetTempPath(), "obroto-" & Guid.NewGuid.ToString("N"))
        Dim installation = Path.Combine(root, "BelmeMex Corporation", "MCEGold")
        Try
            ' The files are dated alike, so only their versions tell them apart: 1.10.0 is newer than 1.9.0.
            Dim output = RunUpdate(root, "1.9.0", "1.10.0", "1.0.0", True)

            Assert.Contains("progress says: File update complete.", output)
            Assert.True(File.ReadAllBytes(Path.Combine(InstallFolder, "MCEGold.exe")).SequenceEqual(File.ReadAllBytes(Path.Combine(installation, "UI", "MCEGold.exe"))), output)
        Finally
            If IsRegistered("MCEGold") Then Registry.LocalMachine.DeleteSubKeyTree(UninstallKey & "MCEGold")
            If Directory.Exists(root) Then Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub AnInstalledCopyOlderThanTheMediasMinimumIsNotUpdated()
        Dim root = Path.Combine(Path.GetTempPath(), "obroto-" & Guid.NewGuid.ToString("N"))
        Dim installation = Path.Combine(root, "BelmeMex Corporation", "MCEGold")
        Try
            ' The media updates 1.0.0 and later: the installer says so and ends before any page.
            Dim output = RunUpdate(root, "0.9.0")

            Assert.Contains("box: |The version of MCEGold you are attempting to update is too old for this installation.", output)
            Assert.DoesNotContain("page:", output)
            Assert.Equal("0.9.0", File.ReadAllText(Path.Combine(installation, "UI", "MCEGold.exe")))
        Finally
            If IsRegistered("MCEGold") Then Registry.LocalMachine.DeleteSubKeyTree(UninstallKey & "MCEGold")
            If Directory.Exists(root) Then Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub AnInstalledCopyWithATwoDigitMajorVersionIsNotTakenForOlderThanTheMinimum()
        Dim root = Path.Combine(Path.GetTempPath(), "obroto-" & Guid.NewGuid.ToString("N"))
        Try
            ' Media 10.1.0 updates 9.0.0 and later: the installed 10.0.0 gets the update page.
            Dim output = RunUpdate(root, "10.0.0", "10.1.0", "9.0.0")

            Assert.DoesNotContain("too old", output)
            Assert.Contains("page: FormUpdate", output)
        Finally
            If IsRegistered("MCEGold") Then Registry.LocalMachine.DeleteSubKeyTree(UninstallKey & "MCEGold")
            If Directory.Exists(root) Then Directory.Delete(root, True)
        End Try
    End Sub

End Class
