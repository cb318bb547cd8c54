Imports UI.belmemex.ui

''' <summary>
''' Component "1" (the MCE technology) as the main program has it behind its licence check: the
''' registry file loaded, every component set up, the licence check's result built in. Its own
''' classes are reached through the loaded component's assembly.
''' </summary>
Friend Class McePart
    Public ReadOnly Form As MainForm
    Public ReadOnly Component As Object

    Public Sub New(Optional app_mode As Global.belmemex.util.AppMode = Global.belmemex.util.AppMode.StandAlone)
        Form = NewMainForm()
        LoadComponents(Form)
        PassCheck(Form, app_mode)
        Component = Form.getComponentRef("1")
    End Sub

    ''' <summary>A class of the component's assembly by its full name (Mce.belmemex.mce....).</summary>
    Public Function TypeOf_(full_name As String) As Type
        Return Component.GetType.Assembly.GetType(full_name, True)
    End Function

    ''' <summary>Calls a Public Shared function of the component's class with its ByRef arguments written back into args.</summary>
    Public Function CallShared(type_name As String, method As String, ParamArray args() As Object) As Object
        Return TypeOf_(type_name).GetMethod(method, BindingFlags.Public Or BindingFlags.Static).Invoke(Nothing, args)
    End Function
End Class
