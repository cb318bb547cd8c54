' Picks an integer test type id for phase-to-ground and current tester tests, based on the
' `isMSeries` flag of a shared UI object. `UiRef` must be set before either function is called.
Option Explicit On

Friend Class GetBelmemexTechTypeId
    Private Shared _uiRef
    Public Sub New()

    End Sub
    Public Shared Function ForPhaseToGround() As Integer

        ' `_uiRef` has no declared type, so `isMSeries` is looked up at run time, and the call
        ' throws while `_uiRef` is still `Nothing`.
        If _uiRef.isMSeries Then
            Return 7
        Else
            Return 4
        End If

    End Function
    Public Shared Function CurrentTester() As Integer

        If _uiRef.isMseries Then
            Return 7
        Else
            Return 1
        End If

    End Function
    Public Shared Property UiRef As Object
        Get
            Return _uiRef
        End Get
        Set(value As Object)
            _uiRef = value
        End Set
    End Property
End Class
