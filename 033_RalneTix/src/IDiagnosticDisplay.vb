' Lets diagnostic code report progress to a display through a numeric range, a start message,
' per-step messages and a completion message.
Option Explicit On
Option Strict On

Public Interface IDiagnosticDisplay

    Sub SetProgressDisplayMinMax(ByVal minValue As Integer, ByVal maxValue As Integer, ByVal steps As Integer)
    Sub IncrementProgressDisplay(ByVal message As String)
    Sub Complete(ByVal message As String)
    Sub Start(ByVal message As String)

End Interface
