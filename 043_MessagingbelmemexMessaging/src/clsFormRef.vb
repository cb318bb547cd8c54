''' <summary>The open Message Center, if any: FormNotes sets it when it is activated and clears it when it closes.</summary>
Public Class clsFormRef
    Public Shared MessageForm As FormNotes
End Class
