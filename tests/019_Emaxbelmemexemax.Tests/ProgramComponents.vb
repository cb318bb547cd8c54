''' <summary>
''' Loads components from the program folder (install/UI/) the way the main program's ComponentInitialization
''' does: Assembly.LoadFrom + CreateInstance per registry row, then setUiRef, setpdoRef, setReportRef and
''' setLocation. This class plays the main window handed to them (getComponentRef, activeSelection).
''' The component's own classes are reached through its assembly, late-bound.
''' </summary>
Public Class ProgramComponents
    Public Shared ReadOnly ProgramBin As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(ProgramComponents).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "UI"))

    ''' <summary>The EMAX component's row in Req\mcegold.reg.</summary>
    Public Shared ReadOnly EmaxRow As String() = {"2", "Emax.belmemex.emax.EmaxInterface", "Emax.belmemex.emax.dll"}

    ''' <summary>The P-series board's row (component "EmaxRun", its stand-in).</summary>
    Public Shared ReadOnly EmaxRunRow As String() = {"EmaxRun", "EmaxHW.ClsEmaxRun", "EmaxHW.dll"}

    Private ReadOnly _components As New Dictionary(Of String, Object)

    ''' <summary>The main window's selection (belmemex.util.selection.ActiveSelection from install/UI/).</summary>
    Public Property activeSelection As Object

    ''' <summary>rows: ComponentName, ClassName, ServiceLocation (file in install/UI/), as in Req\mcegold.reg.</summary>
    Public Sub New(ParamArray rows As String()())
        activeSelection = Activator.CreateInstance(LibraryType("belmemex.util", "belmemex.util.selection.ActiveSelection"))
        For Each row In rows
            Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(ProgramBin, row(2)))
            _components.Add(row(0), Activator.CreateInstance(asm.GetType(row(1), True)))
        Next
        For Each name In _components.Keys
            Dim component As Object = _components(name)
            component.setUiRef(Me)
            component.setpdoRef(getComponentRef("PDL"))
            component.setReportRef = getComponentRef("Report")
            component.setLocation = ProgramBin
        Next
    End Sub

    ''' <summary>
    ''' The main window with component "2" and the P-series board (EmaxRun), and what the licence check would
    ''' have given: a P-series EMAX (emax.Modular 0) of board type 214.
    ''' </summary>
    Public Shared Function WithPSeriesBoard() As ProgramComponents
        Dim program As New ProgramComponents(EmaxRow, EmaxRunRow)
        program.activeSelection.TechComponent = OneRow("emax", "Modular", 0)
        program.activeSelection.AppSecurity = OneRow("emax", "BoardType", 214)
        program.activeSelection.isPractice = CByte(0)
        Return program
    End Function

    ''' <summary>The references a component builds from this main window (ReferenceObjects.CreateReferenceObject).</summary>
    Public Function References() As Object
        Return LibraryType("belmemex.util", "ReferenceObjects").GetMethod("CreateReferenceObject").Invoke(Nothing, {Me})
    End Function

    ''' <summary>One table of one row: the columns and their values.</summary>
    Public Shared Function OneRow(table As String, ParamArray columns_and_values As Object()) As DataSet
        Dim ds As New DataSet
        Dim t = ds.Tables.Add(table)
        For i = 0 To columns_and_values.Length - 1 Step 2
            t.Columns.Add(CStr(columns_and_values(i)), columns_and_values(i + 1).GetType)
        Next
        t.Rows.Add(Enumerable.Range(0, columns_and_values.Length \ 2).Select(Function(i) columns_and_values(2 * i + 1)).ToArray)
        Return ds
    End Function

    ''' <summary>A type of one of the program's libraries in install/UI/ (file name without .dll).</summary>
    Public Shared Function LibraryType(library As String, type_name As String) As Type
        Return Reflection.Assembly.LoadFrom(Path.Combine(ProgramBin, library & ".dll")).GetType(type_name, True)
    End Function

    ''' <summary>Calls a Shared method of one of the component's classes; ByRef arguments come back in args.</summary>
    Public Shared Function CallShared(type As Type, method As String, ParamArray args As Object()) As Object
        Return type.GetMethod(method).Invoke(Nothing, args)
    End Function

    Public Function getComponentRef(name As String) As Object
        Dim component As Object = Nothing
        _components.TryGetValue(name, component)
        Return component
    End Function

    ''' <summary>The classic main window, not the simplified one.</summary>
    Public Function RunningInSimplified() As Boolean
        Return False
    End Function

    Public Function getComponentAssemblyLocation(name As String) As String
        Return ProgramBin
    End Function
End Class
