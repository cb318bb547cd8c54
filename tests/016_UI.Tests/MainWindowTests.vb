Imports UI.belmemex.ui

Public Class MainWindowTests

    <Fact>
    Public Sub RegistryFile_LoadsEveryListedComponent()
        Dim form = NewMainForm()
        Dim registry = LoadComponents(form)

        Dim listed = registry.Tables("assembly").Rows.Cast(Of DataRow)().ToList()
        Assert.NotEmpty(listed)
        For Each row In listed
            Dim component = form.getComponentRef(row("ComponentName").ToString)
            Assert.NotNull(component)
            Assert.Equal(row("ClassName").ToString, component.GetType.FullName)
        Next
        ' The data layer is loaded first and knows where it lives.
        Assert.Equal("PDL", CType(GetField(form, "_componentRefArrayList"), List(Of ComponentRefAttributes))(0).componentName)
    End Sub

    <Fact>
    Public Sub AMovedInstallation_RewritesItsRegistryFile_SoTheComponentsLoadFromTheNewFolder()
        ' The installed registry file, in a copy of the installation in another folder (<base>/UI/Req).
        Dim base = Path.Combine(Path.GetTempPath(), "mcegold-moved-" & Guid.NewGuid.ToString("N"))
        Dim program_folder = Path.Combine(base, "UI")
        Directory.CreateDirectory(Path.Combine(program_folder, "Req"))
        File.Copy(Path.Combine(ProgramFolder, "Req", "mcegold.reg"), Path.Combine(program_folder, "Req", "mcegold.reg"))
        Try
            Dim form = NewMainForm()
            SetField(form, "_uiAssemblyLocation", program_folder)
            Invoke(form, "LoadRegistryFile", UIMode.MCEGold)
            Assert.True(form.VerifyPathsExistenceInRegFile())

            ' The next start reads the components' places from the rewritten file.
            Dim components = CType(Invoke(form, "LoadComponentList", Invoke(form, "getRegistryToMemoryStream", program_folder, "mcegold.reg")), List(Of ComponentAttributes))
            Assert.Equal(base, form.activeSelection.BasePath)
            Assert.All(components, Sub(c) Assert.StartsWith(base, c.ServiceLocation))
        Finally
            Directory.Delete(base, True)
        End Try
    End Sub

    <Fact>
    Public Sub InterfaceFiles_GiveTheMenus_AndAClickRunsItsMethod()
        Dim form = NewMainForm()
        LoadComponents(form)
        PassCheck(form, Global.belmemex.util.AppMode.NetworkDesktop)

        form.ConstructUIMenus()

        Dim captions = form.Menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text).ToList()
        Assert.Equal({"File", "Options", "Reports", "Messages", "Tools", "Diagnostics", "Assets", "Accounts", "DataSync", "Windows", "Help"}, captions)
        Dim exit_item = CType(form.Menu.MenuItems(0).MenuItems(0), BelmemexMenuItem)
        Assert.Equal("uiclose", exit_item.method)
        Assert.Equal("ui", exit_item.componentName)

        ' A click goes through the menu handler to executeMethod: "uiclose" closes the main window.
        form.Show()
        Application.DoEvents()
        exit_item.PerformClick()
        Application.DoEvents()
        Assert.False(form.Visible)
    End Sub

    <Fact>
    Public Sub MenusOfAnotherSuiteOrMode_AreNotBuilt()
        Dim form = NewMainForm()
        LoadComponents(form)
        PassCheck(form, Global.belmemex.util.AppMode.Developer)

        form.ConstructUIMenus()

        ' UIComp.xml has no block for this mode: only the program's static menus remain.
        Dim captions = form.Menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text).ToList()
        Assert.Equal({"Windows", "Help"}, captions)
    End Sub

End Class
