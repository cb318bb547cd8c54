' Routes main-toolbar clicks to the main form. Each button's Tag supplies a component name and a
' method name. For feature components, the method runs only after the access check passes; for
' others, it runs directly.
Imports ZenroLin.DataSetFilesDS

Namespace belmemex.ui
Public Class ToolbarButtonEventHandler
    Private _mainForm As belmemex.ui.MainForm
    Private _makComponent As MakComponent

    Sub New(ByRef uiRef As belmemex.ui.MainForm, ByRef makComponent As MakComponent)
        _mainForm = uiRef
        _makComponent = makComponent
    End Sub

    Sub MainToolBarButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        ' Tag is late-bound, so every button's Tag must expose ComponentName and Method, or the
        ' click throws.
        If _makComponent.isFeatureComponent(e.Button.Tag.ComponentName) Then
            If _makComponent.checkComponentAccessByName(e.Button.Tag.ComponentName, True) Then _mainForm.executeMethod(e.Button.Tag.Method,
                                                     e.Button.Tag.ComponentName, Nothing)
        Else
            _mainForm.executeMethod(e.Button.Tag.Method,
                                                     e.Button.Tag.ComponentName, Nothing)
        End If

    End Sub



End Class
End Namespace
