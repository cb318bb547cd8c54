Imports System.Security.Cryptography.X509Certificates

''' <summary>The web services stand-in with X509 security: it signs its testConnection answer with its certificate.</summary>
Public NotInheritable Class X509WebServicesFixture
    Inherits WebServicesFixture

    Public Sub New()
        MyBase.New("1")
    End Sub
End Class

''' <summary>
''' A web-services server with X509 security: the connection page sends the user to the Security page (FormSecurity),
''' where the server's certificate is saved, the user's own certificate file chosen, and the connection file written
''' with both.
''' </summary>
Public Class X509ConnectionTests
    Implements IClassFixture(Of X509WebServicesFixture)

    ''' <summary>
    ''' The test assembly's CodeBase is turned into a local path, and install\Utility is taken three
    ''' folders up from it, so this depends on the build output layout.
    ''' </summary>
    Private Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(X509ConnectionTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "Utility"))

    Private ReadOnly _server As X509WebServicesFixture

    Public Sub New(ByVal server As X509WebServicesFixture)
        _server = server
    End Sub

    ''' <summary>A self-signed certificate with its private key in a .pfx without password, made with openssl.</summary>
    Private Shared Sub MakeClientCertificate(ByVal folder As String, ByVal pfx As String)
        ' The first openssl run writes a self-signed RSA 2048 certificate, valid for two days,
        ' with an unencrypted key into key.pem and cert.pem. The second packs both into a PKCS#12
        ' file with an empty password, naming its algorithms explicitly rather than taking
        ' openssl's defaults.
        For Each arguments In {"req -x509 -newkey rsa:2048 -nodes -keyout key.pem -out cert.pem -subj /CN=FieldTester -days 2",
                               "pkcs12 -export -in cert.pem -inkey key.pem -out """ & pfx & """ -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1"}
            ' Redirecting stderr requires UseShellExecute to be False, and the working directory
            ' puts key.pem and cert.pem where the second command looks for them.
            Using run = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("openssl", arguments) With {.WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardError = True})
                ' Stderr is read to its end before WaitForExit so the child cannot block on a full
                ' pipe; the text itself is discarded.
                run.StandardError.ReadToEnd()
                run.WaitForExit()
                ' A nonzero exit, including openssl missing from PATH, fails the test here, before
                ' any form is opened.
                Assert.Equal(0, run.ExitCode)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub TheSecurityPageSavesTheServerCertificateAndTheChosenLocalCertificateInTheConnectionFile()
        ' The unique temp folder stands for an installation: ui\req holds the files the page
        ' reads, and the certificates sit in root.
        Dim root = Path.Combine(Path.GetTempPath(), "utility-x509-" & Guid.NewGuid.ToString("N"))
        Dim folder = Path.Combine(root, "ui", "req")
        Directory.CreateDirectory(folder)
        ' The registry file beside the connection file, whose DataSync row gives the page the installation's folder.
        Dim separator = Path.DirectorySeparatorChar
        ' The separator char gives the DataSync row the platform's own separator, and the page
        ' takes the installation folder from this row.
        belmemex.util.General.WriteEncodedXMLFile("<registry><assembly><ComponentName>DataSync</ComponentName><ServiceLocation>" & separator & "DataSync" & separator & "DataSync.dll</ServiceLocation></assembly></registry>", Path.Combine(folder, "mcegold.reg"))
        Dim dbc = Path.Combine(folder, "mcegold.dbc")
        ' The starting row is a SQL connection (isSQL 1) to another server; after the submit,
        ' isSQL 2, the URL and the new alias show that the row was rewritten.
        belmemex.util.General.WriteUnicodeEncodedXmlFile("<connection><connectionstring><alias>MCEGold</alias><databasetype>SQL</databasetype><server>old-server</server><database>old</database><userid>sa</userid><password>x</password><isSQL>1</isSQL><usePort>0</usePort><port>1433</port></connectionstring></connection>", dbc)
        Dim clientPfx = Path.Combine(root, "client.pfx")
        Dim serverCer = Path.Combine(root, "server.cer")
        MakeClientCertificate(root, clientPfx)
        MessageBoxAnswerer.OpenFileDialogsIn(root)
        ' The file dialogs in the order the page opens them: the server certificate's save, the local certificate's open.
        Dim answers As New Queue(Of String)({serverCer, clientPfx})
        Dim shown = MessageBoxAnswerer.Run(
            Sub()
                ' Each dialog form is counted once per 100 ms tick while it is visible. It is
                ' answered only on the tick where it has already been seen ten times, about a
                ' second after it appears, and counts above ten keep it from being answered twice.
                Dim ticks As New Dictionary(Of Form, Integer)
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        ' OpenForms is copied with ToArray because clicking a dialog's button
                        ' closes a form, which would change the collection inside the loop.
                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray
                            If f.GetType.Name <> "DialogForm" OrElse Not f.Visible Then Continue For
                            ' A form counts as a file dialog only when its private owner field
                            ' holds a FileDialog; other DialogForm instances are skipped.
                            Dim dialog = TryCast(f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FileDialog)
                            If dialog Is Nothing Then Continue For
                            Dim seen As Integer = 0
                            ticks.TryGetValue(f, seen)
                            ticks(f) = seen + 1
                            If seen <> 10 Then Continue For
                            ' The paths are taken in queue order, serverCer first and then
                            ' clientPfx, so the dialogs must open in that order.
                            CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), ComboBox).Text = answers.Dequeue()
                            CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button).PerformClick()
                        Next
                    End Sub
                timer.Start()
                Dim program = Assembly.LoadFrom(Path.Combine(ProgramFolder, "Utility.exe"))
                Using main As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormMain")), Form),
                      page As Form = CType(Activator.CreateInstance(program.GetType("Utility.FormFTDatabase")), Form)
                    ' The set-up matches the web-services connection test: the main form's
                    ' connection path, the page's MainForm and MyParent fields, and formInitialize
                    ' without a connection token.
                    CObj(main).dbcFullPath = dbc
                    page.GetType.GetField("MainForm").SetValue(page, main)
                    page.GetType.GetField("MyParent").SetValue(page, main)
                    CObj(page).formInitialize(Nothing, Nothing, dbc, "", CType(4, belmemex.util.AppMode))
                    page.Show()
                    CType(page.Controls.Find("webServicesRB", True)(0), RadioButton).Checked = True
                    page.Controls.Find("serverTB", True)(0).Text = _server.Url
                    ' Test: the server asks for X509; the answer Yes loads the Security page into the main window's panel.
                    page.GetType.GetMethod("testServerPic_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {page, EventArgs.Empty})
                    ' The Security page now sits in the main window's panel, and showing the
                    ' window lays it out so the screen rectangles checked next are real.
                    main.Show()
                    ' The page's buttons lie inside the main window's page area.
                    Dim area As Control = CObj(main).PanelChild
                    For Each name In {"getWSSecurity", "submitBtn"}
                        Dim button = main.Controls.Find(name, True)(0)
                        ' Each button's client area is converted to screen coordinates and back
                        ' into the panel's, then must lie wholly inside the panel's client
                        ' rectangle.
                        Assert.True(area.ClientRectangle.Contains(area.RectangleToClient(button.RectangleToScreen(button.ClientRectangle))), name & " out of sight")
                    Next
                    Dim click = Sub(name As String) CType(main.Controls.Find(name, True)(0), Button).PerformClick()
                    ' getWSSecurity opens the save dialog, which receives serverCer. The
                    ' file-location choice and x509FileSelectorBtn then open the second dialog,
                    ' which receives clientPfx.
                    click("getWSSecurity")
                    CType(main.Controls.Find("FromCertFileLocationRB", True)(0), RadioButton).Checked = True
                    click("x509FileSelectorBtn")
                    main.Controls.Find("connectionNameTB", True)(0).Text = "Plant web services"
                    click("submitBtn")
                    ' currentForm, the loaded Security page, is disposed here because the Using
                    ' block disposes only the main form and the connection page.
                    CType(CObj(main).currentForm, Form).Dispose()
                End Using
                timer.Dispose()
            End Sub,
            Function(caption, text) If(caption = "Security", DialogResult.Yes, DialogResult.OK))
        Assert.True(shown.Contains("MCEGold|Database connection updated"), String.Join(" / ", shown))
        Dim saved = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc)
        Dim connection = saved.Tables("connectionstring").Rows(0)
        Assert.Equal({_server.Url, "2", "Plant web services"}, {CStr(connection("server")), CStr(connection("isSQL")), CStr(connection("alias"))})
        Dim local = saved.Tables("local_security").Rows(0)
        ' Location type 1 comes with the file-location radio button; the certificate location is
        ' the path given to the open dialog, along with an AES key size of 256.
        Assert.Equal({"1", clientPfx, "256"}, {CStr(local("location_type")), CStr(local("certificate_location")), CStr(local("aes_key_size"))})
        Assert.Equal(serverCer, CStr(saved.Tables("server_security").Rows(0)("location")))
        ' The saved server certificate is the stand-in's, without its private key.
        Dim server = New X509Certificate2(serverCer)
        Assert.Equal("CN=MCEGold web services stand-in", server.Subject)
        Assert.False(server.HasPrivateKey)
        Directory.Delete(root, True)
    End Sub

End Class
