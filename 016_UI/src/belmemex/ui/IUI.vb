' Declares what code may ask of the hosting UI. It covers looking up components, their assembly
' locations and startup methods, and reporting the active app mode, tester status and technology
' flags. It also exposes the form's controls, the DSS serial and Z numbers, and a status-text
' sink.
Namespace belmemex.ui
    Public Interface IUI

        Function GetComponentRef(componentName As String) As Object

        Function IsMSeries() As Boolean

        Function IsPractice() As Boolean

        Function IsInternal() As Boolean

        Function IsAppModeTester() As Boolean

        Function IsStationTester() As Boolean

        Function ContainsMCETech() As Boolean

        Function ContainsEMaxTech() As Boolean

        Function GetAppMode() As Integer

        Function GetUIControls() As Control.ControlCollection

        Function GetDssSerialNumber() As Integer

        Function GetDssZNumber() As String

        Function GetTechComponentDS() As DataSet

        Function GetStartupMethodName(interfaceFile As String) As String

        Function GetComponentAssemblyLocation(name As String) As String

        Sub UpdateTextStatus(statusText As String)

        ''' <summary>
        ''' These tester and identity properties are read-write, so the implementer and its callers
        ''' can both set them as shared state.
        ''' </summary>
        Property TesterMatch() As Boolean

        Property TesterFound() As Boolean

        Property SerialId() As String

        Property ZNumber() As String

    End Interface
End Namespace
