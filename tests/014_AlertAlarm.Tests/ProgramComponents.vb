''' <summary>
''' Loads components from the program folder (install/UI/) the way the main program's ComponentInitialization
''' does: Assembly.LoadFrom + CreateInstance per registry row, "PDL" set up first, then every other
''' component gets setUiRef, setpdoRef, setReportRef and setLocation. This class plays the main window
''' that is handed to them (getComponentRef).
''' </summary>
Public Class ProgramComponents
    Public Shared ReadOnly ProgramBin As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(ProgramComponents).Assembly.CodeBase).LocalPath), "..", "..", "..", "install", "UI"))

    Private ReadOnly _components As New Dictionary(Of String, Object)

    ''' <summary>rows: ComponentName, ClassName, ServiceLocation (file in install/UI/), as in Req\mcegold.reg.</summary>
    Public Sub New(ParamArray rows As String()())
        For Each row In rows
            Dim asm As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(ProgramBin, row(2)))
            _components.Add(row(0), Activator.CreateInstance(asm.GetType(row(1), True)))
        Next
        If _components.ContainsKey("PDL") Then
            Dim pdl As Object = _components("PDL")
            pdl.setLocation = ProgramBin
            pdl.inititializePDO(pdl_location:=ProgramBin)
            pdl.setMCEGoldRef(Me)
        End If
        For Each name In _components.Keys
            If name = "PDL" Then Continue For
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
End Class
