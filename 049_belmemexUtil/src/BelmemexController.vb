Namespace belmemex.util

    ''' <summary>
    ''' Base of the program's controllers (the form-less counterpart of BelmemexForm): it knows the
    ''' references the main program handed in, and through them the main window (UI), the data
    ''' layer (PdO), the active selection and its asset.
    ''' </summary>
    Public Class BelmemexController

        Private _ui As Object
        Private _pdo As Object

        Public Property References As ReferenceObjects
        ''' <summary>The Report component the main program hands in (setReportRef).</summary>
        Public Property Report As Object
        ''' <summary>The component's folder (setLocation).</summary>
        Public Property AssemblyLocation As String = ""

        Public Sub New(ByVal references As ReferenceObjects)
            Me.References = references
        End Sub

        ''' <summary>The main window; from the references when not set directly.</summary>
        Public Property UI As Object
            Get
                If _ui Is Nothing AndAlso References IsNot Nothing Then Return References.UI
                Return _ui
            End Get
            Set(value As Object)
                _ui = value
            End Set
        End Property

        ''' <summary>The data layer; from the references when not set directly.</summary>
        Public Property PdO As Object
            Get
                If _pdo Is Nothing AndAlso References IsNot Nothing Then Return References.Pdo
                Return _pdo
            End Get
            Set(value As Object)
                _pdo = value
            End Set
        End Property

        ''' <summary>Sets the main window, for a controller built before the window was known.</summary>
        Public Sub setBelmemexControllerUI(ByVal ui_ref As Object)
            UI = ui_ref
            If References IsNot Nothing AndAlso References.UI Is Nothing Then References.UI = ui_ref
        End Sub

        Public ReadOnly Property ActiveSelection As selection.ActiveSelection
            Get
                If UI Is Nothing Then Return Nothing
                Return UI.activeSelection
            End Get
        End Property

        Public ReadOnly Property ActiveAsset As selection.Asset
            Get
                Dim current = ActiveSelection
                If current Is Nothing Then Return Nothing
                Return current.asset
            End Get
        End Property

    End Class

End Namespace
