Imports System.IO.Compression
Imports Microsoft.Win32

''' <summary>
''' The installer (setup/Installations/ObroTo.exe, which 041's InstallerStartUp.exe starts) run from a copy of its media in
''' a folder the test made (ObroToRun): a clean installation stops at its licence key page, which refuses the key (no key
''' decodes here) and installs nothing; behind it, the update of an installed copy in a folder the test made brings the
''' media's newer file and version into it, and one older than the media's minimum is left as it is.
''' </summary>
Public Class InstallerTests

    ''' <summary>The installation media folder, in one place.</summary>
    Private Shared ReadOnly MediaFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(InstallerTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "setup", "Installations"))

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

    ''' <summary>
    ''' An installed copy of the given version in a folder the test made (with its file and folder lists, registered for
    ''' uninstalling in Mono's registry, no licence file) and the media of version 1.0.1 (its file and folder lists, the
    ''' component package that holds the newer file, the registry files to merge: none for these modes). Runs the update
    ''' page's steps and gives what was printed.
    ''' </summary>
    Private Shared Function RunUpdate(ByVal root As String, ByVal name As String, ByVal installed_version As String) As String
        Dim installation = Path.Combine(root, "BelmeMex Corporation", name)
        Dim media = Path.Combine(root, "media", "Installations")
        Directory.CreateDirectory(Path.Combine(installation, "UI"))
        File.WriteAllText(Path.Combine(installation, "UI", "readme.txt"), installed_version)
        WriteEncoded("<setup><AppInfo><name>" & name & "</name><version>" & installed_version & "</version><db_version>1040.0.0</db_version></AppInfo>" &
                     "<files><component>UI</component><path>UI</path><name>readme.txt</name><type>file</type><overwrite>1</overwrite><encoded>false</encoded>" &
                     "<file_version>" & installed_version & "</file_version><assembly_version>" & installed_version & "</assembly_version><modified_date>2026-01-01T00:00:00</modified_date></files>" &
                     "<folders><folderPath>UI</folderPath></folders><folders><folderPath>Utility</folderPath></folders></setup>",
                     Path.Combine(installation, "Utility", "setup.isn"))
        Using key = Registry.LocalMachine.CreateSubKey(UninstallKey & name)
            key.SetValue("DisplayName", name & " Version " & installed_version)
            key.SetValue("DisplayVersion", installed_version)
            key.SetValue("InstallLocation", installation)
            key.SetValue("Uninstallstring", Path.Combine(installation, "Utility", "uninstaller.exe"))
        End Using

        CopyMedia(media)
        WriteEncoded("<setup><AppInfo><name>" & name & "</name><version>1.0.1</version><db_version>1040.0.0</db_version><component_install>false</component_install>" &
                     "<minimum_supported_db_version>1040.0.0</minimum_supported_db_version><minimum_supported_mcegold_version>1.0.0</minimum_supported_mcegold_version></AppInfo>" &
                     "<files><component>UI</component><path>UI</path><name>readme.txt</name><type>file</type><overwrite>1</overwrite><encoded>false</encoded>" &
                     "<file_version>1.0.1</file_version><assembly_version>1.0.1</assembly_version><modified_date>2026-06-01T00:00:00</modified_date></files>" &
                     "<folders><folderPath>UI</folderPath></folders><non_reg_comps><component_name>UI</component_name></non_reg_comps></setup>",
                     Path.Combine(media, "setup.isn"))
        WriteEncoded("<index><component><name>UI</name><reference>UI.zip</reference></component></index>", Path.Combine(media, name, "index.isn"))
        Using package = ZipFile.Open(Path.Combine(media, name, "UI.zip"), ZipArchiveMode.Create)
            Using writer As New StreamWriter(package.CreateEntry("UI/readme.txt").Open())
                writer.Write("1.0.1")
            End Using
        End Using
        WriteEncoded("<dep><reg_file_selection><install_mode>99</install_mode><file>none.reg</file></reg_file_selection></dep>", Path.Combine(media, "dep.rif"))
        Return Run(media, "update")
    End Function

    Private Shared Function InstalledVersion(ByVal installation As String) As String
        Dim installed_isn As New DataSet
        Assert.True(updater.encoder.getEncodedXMLFile(Path.Combine(installation, "Utility", "setup.isn"), installed_isn))
        Return installed_isn.Tables("AppInfo").Rows(0)("version").ToString
    End Function

    <Fact>
    Public Sub AnUpdateBringsTheMediasNewerFileAndVersionIntoTheInstalledCopy()
        Dim name = "MCEGoldUpdate" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim root = Path.Combine(Path.GetTempPath(), "obroto-" & Guid.NewGuid.ToString("N"))
        Dim installation = Path.Combine(root, "BelmeMex Corporation", name)
        Try
            Dim output = RunUpdate(root, name, "1.0.0")

            Assert.Contains("page: FormUpdate", output)
            Assert.Contains("progress says: File update complete.", output)
            Assert.Contains("installer closed: True", output)
            Assert.True("1.0.1" = File.ReadAllText(Path.Combine(installation, "UI", "readme.txt")), output)
            Assert.Equal("1.0.1", InstalledVersion(installation))
            Using key = Registry.LocalMachine.OpenSubKey(UninstallKey & name)
                Assert.Equal("1.0.1", key.GetValue("DisplayVersion").ToString)
            End Using
        Finally
            If IsRegistered(name) Then Registry.LocalMachine.DeleteSubKeyTree(UninstallKey & name)
            If Directory.Exists(root) Then Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub AnInstalledCopyOlderThanTheMediasMinimumIsNotUpdated()
        Dim name = "MCEGoldUpdate" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim root = Path.Combine(Path.GetTempPath(), "obroto-" & Guid.NewGuid.ToString("N"))
        Dim installation = Path.Combine(root, "BelmeMex Corporation", name)
        Try
            ' The media updates 1.0.0 and later: the installer says so and ends before any page.
            Dim output = RunUpdate(root, name, "0.9.0")

            Assert.Contains("box: |The version of MCEGold you are attempting to update is too old for this installation.", output)
            Assert.DoesNotContain("page:", output)
            Assert.Equal("0.9.0", File.ReadAllText(Path.Combine(installation, "UI", "readme.txt")))
            Assert.Equal("0.9.0", InstalledVersion(installation))
        Finally
            If IsRegistered(name) Then Registry.LocalMachine.DeleteSubKeyTree(UninstallKey & name)
            If Directory.Exists(root) Then Directory.Delete(root, True)
        End Try
    End Sub

End Class
