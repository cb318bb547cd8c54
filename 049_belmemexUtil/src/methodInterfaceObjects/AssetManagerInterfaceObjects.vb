Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>A user warning template that messages are written for (component "Messaging").</summary>
    Public Class userAAMessageInterfaceObject
        Public user_g_aa_id As String = ""
        Public belmemex_as_type_id As String = ""
    End Class

End Namespace
