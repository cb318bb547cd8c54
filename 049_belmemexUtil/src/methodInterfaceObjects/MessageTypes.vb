Namespace belmemex.util

    ''' <summary>Message types (msg_type_id) of the messages about files put on the server by the sensor server.</summary>
    Public Enum SensorServerMsgEnum
        fileOnServer = 4
    End Enum

    ''' <summary>Message types (msg_type_id) of the messages about data uploads.</summary>
    Public Enum BELMEMEXMessage
        DataUploadMessage = 5
    End Enum

    ''' <summary>The display texts the result windows put in their title bars.</summary>
    Public Class DisplayFormatter
        ''' <summary>The asset's name followed by its id in brackets ("Pump 3 (1234-...)"); the name alone when there is no id.</summary>
        Public Shared Function AssetNameWithId(ByVal asset_name As String, ByVal asset_uuid As String) As String
            If String.IsNullOrEmpty(asset_uuid) Then Return asset_name
            Return String.Format("{0} ({1})", asset_name, asset_uuid)
        End Function
    End Class

End Namespace
