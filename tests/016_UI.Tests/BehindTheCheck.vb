Imports UI.belmemex.ui

''' <summary>
''' The main window as it stands once its licence check has passed. The program's constructor runs
''' the check (MCEGold.dss, Req\MCEGold.cdf) and ends without them, so the window is built here
''' without it: the form itself and its designer parts, the program folder install/UI/, then what the check
''' would have given (a licence and module activation built in the test). The steps that follow the
''' check are the program's own, called as its constructor calls them.
''' </summary>
Friend Module BehindTheCheck

    Friend ReadOnly ProgramFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "install", "UI"))

    Friend Function NewMainForm() As MainForm
        Dim form = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(MainForm)), MainForm)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(form, Nothing)
        form.activeSelection = New Global.belmemex.util.selection.ActiveSelection
        Invoke(form, "InitializeComponent")
        SetField(form, "_uiAssemblyLocation", ProgramFolder)
        SetField(form, "_timeZone", New Global.belmemex.util.selection.TimeZone)
        SetField(form, "_dateTimeFormat", New Global.belmemex.util.selection.DateTimeFormat)
        SetField(form, "_menuItemRefArrayList", New ArrayList)
        SetField(form, "_componentRefArrayList", New List(Of ComponentRefAttributes))
        SetField(form, "_toolBar1", New ToolBar)
        SetField(form, "_startMode", UIMode.MCEGold)
        Return form
    End Function

    ''' <summary>Registry file and component loading, as the constructor does them before the licence check.</summary>
    Friend Function LoadComponents(form As MainForm) As DataSet
        Invoke(form, "LoadRegistryFile", UIMode.MCEGold)
        Assert.True(form.VerifyPathsExistenceInRegFile())
        Dim registry_stream = CType(Invoke(form, "getRegistryToMemoryStream", ProgramFolder, GetField(form, "_regFileName")), MemoryStream)
        Dim components = Invoke(form, "LoadComponentList", registry_stream)
        SetField(form, "_componentArrayList", components)
        registry_stream.Position = 0
        Dim registry As New DataSet
        registry.ReadXml(registry_stream)
        SetField(form, "_suiteName", New RegFile(registry).SuiteName)
        Dim status As New Label
        Call New ComponentInitialization(form).Initialize(CType(components, List(Of ComponentAttributes)), CType(GetField(form, "_componentRefArrayList"), List(Of ComponentRefAttributes)), status)
        SetField(form, "_pdo", form.getComponentRef("PDL"))
        Return registry
    End Function

    ''' <summary>What the licence check gives: the licence (all modes allowed, nothing locked out) and every module activated.</summary>
    Friend Sub PassCheck(form As MainForm, app_mode As Global.belmemex.util.AppMode)
        Dim dss As New DataSet
        Dim modes = dss.Tables.Add("appmode")
        modes.Columns.Add("mode")
        modes.Rows.Add(CInt(app_mode))
        SetField(form, "_licensing", New Global.belmemex.util.Licensing(dss))
        Dim modules = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(MakComponent)), MakComponent)
        Dim access As New DataSet
        Dim table = access.Tables.Add("component")
        table.Columns.Add("id")
        table.Columns.Add("name")
        table.Columns.Add("enable", GetType(Integer))
        SetField(modules, "_componentAccessDS", access)
        SetField(form, "_makComponent", modules)
        form.activeSelection.appMode = app_mode
        SetField(form, "_appmode", app_mode)
    End Sub

    Friend Function Invoke(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Friend Function GetField(target As Object, name As String) As Object
        Return target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(target)
    End Function

    Friend Sub SetField(target As Object, name As String, value As Object)
        target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(target, value)
    End Sub

End Module
