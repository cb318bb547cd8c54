Namespace belmemex.assetmanager
Public Class EamStatusObj

    Public name As String 'unique instanceName for this BENCH controller process
    Public serial As String
    Public testStatus As String 'current state of the BENCH program in terms of its scheduler
    ''' <summary>
    ''' Defaults to 0, the same as the first table row.
    ''' </summary>
    Public index As Integer 'index into the table of BENCH controllers
    ''' <summary>
    ''' Until assigned this is Date.MinValue, so a never-reporting entry looks long silent.
    ''' </summary>
    Public lastResponse As Date ' 20200323 -- to simplify for now, assume a dead process if does not send an update in N minutes, since I think Status NOT_RUNNING may not come?
    Public testMode As String 'testMode 20250724

End Class
End Namespace
