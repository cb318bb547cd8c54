Imports System.Xml

''' <summary>
''' The "Report" component loaded as the main program loads it (ComponentInitialization.loadReportRef): its row of the
''' registry's plain source (016_UI/Req/mcegold.xml) gives the class and file in the program folder (install/UI/),
''' Assembly.LoadFrom + CreateInstance, then setLocation (the component's folder) and setUiRef (the main window).
''' </summary>
Public Class ReportComponent
    Public Shared ReadOnly RepoRoot As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(ReportComponent).Assembly.CodeBase).LocalPath), "..", "..", ".."))
    Public Shared ReadOnly ProgramBin As String = Path.Combine(RepoRoot, "install", "UI")

    Public ReadOnly Ref As Object
    Public ReadOnly MainWindow As New MainWindow()

    Public Sub New()
        Dim registry As New XmlDocument()
        registry.Load(Path.Combine(RepoRoot, "016_UI", "Req", "mcegold.xml"))
        Dim row As XmlNode = registry.SelectSingleNode("/registry/assembly[ComponentName='Report']")
        Assert.NotNull(row)
        Dim service As String = Path.Combine(ProgramBin, row("ServiceLocation").InnerText)
        Assert.True(File.Exists(Path.Combine(ProgramBin, row("InterfaceLocation").InnerText.Replace("\", Path.DirectorySeparatorChar))))
        Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(service)
        Ref = Activator.CreateInstance(asm.GetType(row("ClassName").InnerText, True))
        Ref.setLocation = Path.GetDirectoryName(service)
        Ref.setUiRef(MainWindow)
    End Sub

    ''' <summary>The data layer (component "PDL"), set up first as the main program does, handed to the component.</summary>
    Public Function WithDataLayer() As ReportComponent
        Dim pdl As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(ProgramBin, "PDL.dll")).GetType("PDL.belmemex.pdl.PDL", True))
        pdl.setLocation = ProgramBin
        pdl.inititializePDO(pdl_location:=ProgramBin)
        pdl.setMCEGoldRef(MainWindow)
        Ref.setpdoRef(pdl)
        Return Me
    End Function
End Class

''' <summary>The main window as the component sees it: its selection, date format, and the child windows it is given.</summary>
Public Class MainWindow
    Inherits Form
    Public activeSelection As New Global.belmemex.util.selection.ActiveSelection
    Public datetimeformat As New Global.belmemex.util.selection.DateTimeFormat
    Public ReadOnly Children As New List(Of Form)
    ''' <summary>The program's mode (1 stand-alone: templates and reports kept in the program folder).</summary>
    Public AppMode As Integer = 1

    Public Sub addform(child As Form)
        Children.Add(child)
    End Sub

    ''' <summary>The loaded components by name, as the main program hands them out (the data layer, "PDL").</summary>
    Public ReadOnly Components As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Function getComponentRef(component_name As String) As Object
        Return If(Components.ContainsKey(component_name), Components(component_name), Nothing)
    End Function

    Public Function GetAppMode() As Integer
        Return AppMode
    End Function

    ''' <summary>The folder of a loaded component (all of them in the program folder).</summary>
    Public Function getComponentAssemblyLocation(component_name As String) As String
        Return ReportComponent.ProgramBin
    End Function
End Class
