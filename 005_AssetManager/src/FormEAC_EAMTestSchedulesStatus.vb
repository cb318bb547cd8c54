''' <summary>
''' Declares a form that inherits BelmemexForm and adds no members of its own.
''' </summary>
Friend Class FormEAC_EAMTestSchedulesStatus
    Inherits Global.belmemex.util.BelmemexForm

End Class
