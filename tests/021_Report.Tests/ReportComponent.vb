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
    Public ReadOnly MainWindow As New Form()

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
End Class
