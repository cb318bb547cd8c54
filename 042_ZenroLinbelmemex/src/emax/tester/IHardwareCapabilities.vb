' Hardware feature queries, each answered as a Boolean with no arguments.
Namespace emax.tester
Public Interface IHardwareCapabilities
    Function UsesDaqCard() As Boolean
    Function SupportsSixChannelInrush() As Boolean
    Function IsMtapCapable() As Boolean
    Function IsModularSeries() As Boolean
    Function SupportsExtendedEngineeringLog() As Boolean
End Interface
End Namespace
