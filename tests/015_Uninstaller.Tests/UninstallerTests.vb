' Copies the uninstaller and its libraries into a temporary folder laid out like an installation,
' registers a matching uninstall entry under LocalMachine, and runs it under mono while faking
' Enter presses on the X display to answer its windows. Afterwards each test checks that only the
' intended folder and registry entry are gone and that a sibling folder or the media copy remains.
' The Finally blocks remove any leftover entry and the temporary root, so a failed run leaves
' nothing behind for later runs.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

''' <summary>
''' The uninstaller (Utility\uninstaller.exe) run as a user runs it, from a copy of the installed program in a
''' folder the test made: it asks, the user agrees (Enter on the X display, for its Yes and then its Close
''' button), and its window removes the installation's folder and its uninstall registry entry (Mono's registry).
''' </summary>
Public Class UninstallerTests

    ''' <summary>The installed program folder, in one place.</summary>
    Private Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(UninstallerTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility"))

    ''' <summary>
    ''' The trailing backslash lets a name be appended directly; Register, IsRegistered and the
    ''' clean-up all build the subkey path this way.
    ''' </summary>
    Private Const UninstallKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\"

    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XKeysymToKeycode(ByVal display As IntPtr, ByVal keysym As IntPtr) As Byte
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XFlush(ByVal display As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' A zero delay sends the event at once, though it only reaches the server once XFlush runs.
    ''' </summary>
    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeKeyEvent(ByVal display As IntPtr, ByVal keycode As UInteger, ByVal press As Boolean, ByVal delay As IntPtr) As Integer
    End Function

    ''' <summary>Starts the uninstaller and presses Enter once a second until it ends.</summary>
    Private Shared Sub RunAgreeing(ByVal uninstaller As String, ByVal arguments As String)
        ' IntPtr.Zero opens the display named by the DISPLAY environment variable; a zero result
        ' means no X server, so the test fails before any process starts.
        Dim display = XOpenDisplay(IntPtr.Zero)
        Assert.NotEqual(IntPtr.Zero, display)
        Try
            ' 0xFF0D is the X11 keysym for Return, mapped here to this display's keycode.
            Dim enter = XKeysymToKeycode(display, New IntPtr(&HFF0D))
            Using program = Process.Start(New ProcessStartInfo("mono", """" & uninstaller & """ " & arguments) With {.UseShellExecute = False, .RedirectStandardError = True})
                ' At most 60 one-second waits, so a hung uninstaller fails after about a minute;
                ' Enter goes to whichever window has focus, Yes first and Close later.
                For i As Integer = 1 To 60
                    If program.WaitForExit(1000) Then Exit For
                    XTestFakeKeyEvent(display, enter, True, IntPtr.Zero)
                    XTestFakeKeyEvent(display, enter, False, IntPtr.Zero)
                    XFlush(display)
                Next
                ' Stopping a process that is still running lets the read of its error stream below
                ' finish, and the assertion message then carries what it wrote.
                If Not program.HasExited Then program.Kill()
                Dim errors = program.StandardError.ReadToEnd()
                Assert.True(program.HasExited AndAlso program.ExitCode = 0, "the uninstaller did not end by itself: " & errors)
            End Using
        Finally
            XCloseDisplay(display)
        End Try
    End Sub

    ''' <summary>The uninstaller and updater.dll in the folder, with a setup.isn naming the installation.</summary>
    Private Shared Function CopyUninstaller(ByVal folder As String, ByVal install_name As String) As String
        Directory.CreateDirectory(folder)
        ' The uninstaller's own libraries sit beside it so it can run from the new folder.
        For Each file_name In {"uninstaller.exe", "updater.dll", "belmemex.util.dll", "ICSharpCode.SharpZipLib.dll"}
            File.Copy(Path.Combine(ProgramFolder, file_name), Path.Combine(folder, file_name))
        Next
        ' The uninstaller takes the installation's name from setup.isn, written in the updater
        ' library's encoded form.
        Dim document = "<setup><AppInfo><name>" & install_name & "</name></AppInfo></setup>"
        Dim data As Byte() = Nothing
        Assert.True(updater.encoder.WriteEncodedXMLFile(document, data))
        File.WriteAllBytes(Path.Combine(folder, "setup.isn"), data)
        Return Path.Combine(folder, "uninstaller.exe")
    End Function

    Private Shared Sub Register(ByVal name As String, ByVal install_location As String)
        ' CreateSubKey opens an existing key, so registering a name twice overwrites its values.
        Using key = Registry.LocalMachine.CreateSubKey(UninstallKey & name)
            key.SetValue("DisplayName", name)
            key.SetValue("DisplayVersion", "1.0.0")
            key.SetValue("InstallLocation", install_location)
            key.SetValue("Uninstallstring", Path.Combine(install_location, "Utility", "uninstaller.exe"))
        End Using
    End Sub

    Private Shared Function IsRegistered(ByVal name As String) As Boolean
        Using key = Registry.LocalMachine.OpenSubKey(UninstallKey & name)
            Return key IsNot Nothing
        End Using
    End Function

    <Fact>
    Public Sub WithoutArguments_ItRemovesTheInstallationItBelongsTo()
        ' A random suffix keeps the entry and folders apart from those of other runs.
        Dim name = "MCEGoldTest" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim root = Path.Combine(Path.GetTempPath(), "Uninstaller.Tests." & Guid.NewGuid.ToString("N"))
        Dim company = Path.Combine(root, "BelmeMex Corporation")
        Dim installation = Path.Combine(company, name)
        ' A sibling in the same parent folder shows whether the uninstaller removed more than its
        ' own installation.
        Dim other = Path.Combine(company, "Other")
        Try
            ' The copy goes into the installation's Utility folder, where Register's
            ' Uninstallstring points.
            Dim uninstaller = CopyUninstaller(Path.Combine(installation, "Utility"), name)
            Directory.CreateDirectory(Path.Combine(installation, "UI", "Req"))
            ' A file under UI\Req makes the uninstaller delete content, not just an empty tree.
            File.WriteAllText(Path.Combine(installation, "UI", "Req", "mcegold.reg"), "x")
            Directory.CreateDirectory(other)
            Register(name, installation)

            RunAgreeing(uninstaller, "")

            Assert.False(Directory.Exists(installation), "the installation folder is still there")
            Assert.True(Directory.Exists(other), "another program of the company folder was removed")
            Assert.False(IsRegistered(name), "the uninstall entry is still there")
        Finally
            ' Runs even after a failed assertion, so no entry outlives the test.
            If IsRegistered(name) Then Registry.LocalMachine.DeleteSubKeyTree(UninstallKey & name)
            If Directory.Exists(root) Then Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub WithComponent_ItRemovesTheComponentsFolderAndEntryOnly()
        ' As the installer starts it for a component: from the installation media, with the component's folder as pdmapath.
        Dim name = "ComponentTest" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim root = Path.Combine(Path.GetTempPath(), "Uninstaller.Tests." & Guid.NewGuid.ToString("N"))
        Dim component = Path.Combine(root, "Components", name)
        ' The media folder holds the uninstaller apart from the component's folder, so the test
        ' can check it survives.
        Dim media = Path.Combine(root, "Installations")
        Try
            Dim uninstaller = CopyUninstaller(media, name)
            Directory.CreateDirectory(component)
            File.WriteAllText(Path.Combine(component, name & ".dll"), "x")
            Register(name, component)

            ' The quotes keep each path a single argument even if the temp path has spaces.
            RunAgreeing(uninstaller, "pdmapath=""" & component & """ component=""" & name & """")

            Assert.False(Directory.Exists(component), "the component's folder is still there")
            Assert.False(IsRegistered(name), "the component's uninstall entry is still there")
            Assert.True(File.Exists(uninstaller), "the installation media were touched")
        Finally
            If IsRegistered(name) Then Registry.LocalMachine.DeleteSubKeyTree(UninstallKey & name)
            If Directory.Exists(root) Then Directory.Delete(root, True)
        End Try
    End Sub

End Class
