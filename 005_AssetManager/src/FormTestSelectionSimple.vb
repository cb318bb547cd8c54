''' <summary>
''' Form that passes its references and True to the base form, then initializes its components.
''' </summary>
Friend Class FormTestSelectionSimple
    Inherits Global.belmemex.util.BelmemexForm

    Sub New(ByRef referenceObject As ReferenceObjects)
        MyBase.New(referenceObject, True)
        InitializeComponent()
    End Sub

End Class
