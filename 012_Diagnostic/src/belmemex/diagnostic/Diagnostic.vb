Imports belmemex.util

Namespace belmemex.diagnostic

''' <summary>
''' Component "Diagnostic": the fault zones of the selected asset. The main program creates it from
''' its registry row and hands it the main window, the data layer, the Report component and its
''' folder; other components and screens create it the same way and call methodInterface.
''' </summary>
Public Class Diagnostic
    Friend Shared name As String = "Diagnostic"
    Private _ui As Object
    Private _pdo As Object
    Private _report As Object
    Private Shared _assemblyLocation As String = ""

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            _assemblyLocation = value
        End Set
    End Property

    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            _report = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        _pdo = pdo
    End Sub

    Public Sub setUiRef(ByRef ui As Object)
        _ui = ui
    End Sub

    ''' <summary>
    ''' FaultZonesByActiveSelection (String() {"True"} for the report window), ShowFaultZonesByActiveSelection
    ''' (the report window; Nothing when there is no fault-zone data), FaultZonesByAsset
    ''' (methodInterfaceObjects.FaultZonesByAsset) and get_fault_zone_display_for_selection
    ''' ({SelectionIdentifier, test-history controller}, the window for the simplified container).
    ''' Other names give Nothing.
    ''' </summary>
    Public Function methodInterface(ByVal interface_name As String, Optional ByRef interface_object As Object = Nothing) As Object
        Dim controller As New DiagnosticInterface(ReferenceObjects.CreateReferenceObject(_ui))
        controller.setUiRef(_ui)
        controller.setpdoRef(_pdo)
        controller.setReportRef = _report
        controller.setLocation = _assemblyLocation
        Select Case interface_name.Trim.ToLower
            Case "faultzonesbyactiveselection"
                Return controller.FaultZonesByActiveSelectionInterface(interface_object)
            Case "showfaultzonesbyactiveselection"
                Return controller.FaultZonesByActiveSelectionInterface(New String() {"True"})
            Case "faultzonesbyasset"
                Return controller.FaultZonesByAssetInterface(interface_object)
            Case "get_fault_zone_display_for_selection"
                Return controller.GetFaultZoneDisplayForSelection(interface_object(0), interface_object(1))
        End Select
        Return Nothing
    End Function
End Class

End Namespace
