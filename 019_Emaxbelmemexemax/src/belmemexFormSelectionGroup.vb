''' <summary>
''' The form-selection group of this component's windows in the main window (UI.activeFormSelectionGroup,
''' UI.openFormData): the component's name in the registry, "2". The forms read it as Emax.name.
''' </summary>
Friend Module belmemexFormSelectionGroup
    Friend Const name As String = "2"
End Module
