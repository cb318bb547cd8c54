Imports Microsoft.Office.Tools.Ribbon
Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' The add-in as Word starts it: MCEGoldAddIn.dll from its installed folder (install/WordAddIn/, its setup files in
''' Resources/ there), ThisAddIn given Word's application, its ribbon shown (Load). Picks and clicks are the example's
''' (Word's part), from the same folder.
''' </summary>
Public Class WordAddIn
    Public Shared ReadOnly RepoRoot As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(WordAddIn).Assembly.CodeBase).LocalPath), "..", "..", ".."))
    Public Shared ReadOnly AddInFolder As String = Path.Combine(RepoRoot, "install", "WordAddIn")
    Public Shared ReadOnly ProgramBin As String = Path.Combine(RepoRoot, "install", "UI")

    Public ReadOnly Word As New Word.Application()
    Public ReadOnly Ribbon As RibbonBase
    Private ReadOnly _host As Type

    Public Sub New()
        Dim addInAssembly = Reflection.Assembly.LoadFrom(Path.Combine(AddInFolder, "MCEGoldAddIn.dll"))
        Dim addIn As Object = Activator.CreateInstance(addInAssembly.GetType("MCEGoldAddIn.ThisAddIn", True), Word)
        Ribbon = CType(addIn.CreateRibbonObjects()(0), RibbonBase)
        Ribbon.RaiseLoad()
        _host = Reflection.Assembly.LoadFrom(Path.Combine(AddInFolder, "MCEGoldAddInExample.exe")).GetType("MCEGoldAddInExample.Program", True)
    End Sub

    Public Sub Pick(dropDown As String, label As String)
        _host.GetMethod("Pick").Invoke(Nothing, New Object() {Ribbon, dropDown, label})
    End Sub

    Public Sub Click(button As String)
        _host.GetMethod("Click").Invoke(Nothing, New Object() {Ribbon, button})
    End Sub

    Public Sub SaveAsDocx(path As String)
        _host.GetMethod("SaveAsDocx").Invoke(Nothing, New Object() {Word.ActiveDocument, path})
    End Sub

    Public ReadOnly Property Controls As List(Of Word.ContentControl)
        Get
            Return Word.ActiveDocument.ContentControls.Cast(Of Word.ContentControl)().ToList()
        End Get
    End Property

    ''' <summary>021's Word template parser (Report.dll as the main program installs it).</summary>
    Public Shared Function ReportTemplateParser() As Object
        Return Activator.CreateInstance(Reflection.Assembly.LoadFrom(Path.Combine(ProgramBin, "Report.dll")).GetType("Report.MicrosoftWordTemplate", True))
    End Function
End Class
