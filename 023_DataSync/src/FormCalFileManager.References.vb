Imports belmemex.util

Partial Public Class FormCalFileManager

    ''' <summary>The main window, data layer and report the form works with (its References).</summary>
    Public Sub setReferences(ByRef reference_object As ReferenceObjects)
        References = reference_object
    End Sub

End Class
