''' <summary>
''' Loads components from the program folder (install/UI/) the way the main program does: the registry file
''' Req\mcegold.reg read with the shared library's reader, each named row's interface file checked, its
''' ServiceLocation loaded with Assembly.LoadFrom and its ClassName created, then setUiRef, setpdoRef,
''' setReportRef and setLocation. This class plays the main window handed to them: getComponentRef and the
''' save-folder members the charts call (GetFileSaveLocation, UpdateDefaultSaveLocation).
''' </summary>
Public Class ProgramComponents
    Public Shared ReadOnly ProgramBin As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(ProgramComponents).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "UI"))

    Private ReadOnly _components As New Dictionary(Of String, Object)

    ''' <summary>The folder the save dialogs start in.</summary>
    Public SaveLocation As String = Path.GetTempPath
    ''' <summary>The paths handed to UpdateDefaultSaveLocation.</summary>
    Public ReadOnly SavedPaths As New List(Of String)

    Public Sub New(ParamArray names As String())
        Dim stream As New MemoryStream
        Assert.True(Global.belmemex.util.General.getEncodedXMLFile(File.ReadAllBytes(Path.Combine(ProgramBin, "Req", "mcegold.reg")), stream))
        stream.Position = 0
        Dim registry As New DataSet
        registry.ReadXml(stream)
        Dim base_folder As String = registry.Tables("globals").Rows(0)("basedir").ToString
        For Each row As DataRow In registry.Tables("assembly").Rows
            Dim name As String = row("ComponentName").ToString
            If Not names.Contains(name) Then Continue For
            ' The locations start with "\": the program puts the registry's basedir (its folder's parent) in front.
            Dim interface_file As String = base_folder & row("InterfaceLocation").ToString.Trim.Replace("\"c, Path.DirectorySeparatorChar)
            Assert.True(File.Exists(interface_file), "interface file of " & name & ": " & interface_file)
            Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(base_folder & row("ServiceLocation").ToString.Replace("\"c, Path.DirectorySeparatorChar))
            _components.Add(name, Activator.CreateInstance(asm.GetType(row("ClassName").ToString, True)))
        Next
        For Each name In _components.Keys
            Dim component As Object = _components(name)
            component.setUiRef(Me)
            component.setpdoRef(getComponentRef("PDL"))
            component.setReportRef = getComponentRef("Report")
            component.setLocation = ProgramBin
        Next
    End Sub

    Public Function getComponentRef(name As String) As Object
        Dim component As Object = Nothing
        _components.TryGetValue(name, component)
        Return component
    End Function

    Public Function GetFileSaveLocation() As String
        Return SaveLocation
    End Function

    Public Sub UpdateDefaultSaveLocation(save_path As String)
        SavedPaths.Add(save_path)
    End Sub
End Class
