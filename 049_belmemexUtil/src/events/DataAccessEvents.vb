' Carries start and finish notices of long data reads through module-level events. A caller raises
' the start notice before a read and the finish notice after it, and every attached handler
' receives the DataAccessEventArgs with its optional message.
Namespace belmemex.util.events

    ''' <summary>Tells listeners (the wait form, the main window) that a long data read starts or ends.</summary>
    Public Module DataAccessEvents

        Public Class DataAccessEventArgs
            Inherits EventArgs

            Public Sub New(Optional ByVal message As String = "")
                Me.Message = message
            End Sub

            Public Property Message As String
        End Class

        ''' <summary>
        ''' The parameter called sender carries the event args, not the raising object.
        ''' </summary>
        Public Event DataRetrievalStarted(ByVal sender As DataAccessEventArgs)
        Public Event DataRetrievalFinished(ByVal sender As DataAccessEventArgs)

        Public Sub RaiseDataRetrievalStarted(ByVal args As DataAccessEventArgs)
            RaiseEvent DataRetrievalStarted(args)
        End Sub

        Public Sub RaiseDataRetrievalFinished(ByVal args As DataAccessEventArgs)
            RaiseEvent DataRetrievalFinished(args)
        End Sub

    End Module

End Namespace
