''' <summary>
''' Holds no behaviour, only properties that nest into one message tree rooted at TrendPlotObj.
''' ShowMeventNumData carries release and version IDs, an ApplicationArea (sender, receiver,
''' compressed data, creation time, BOD ID) and a DataArea. In the DataArea, MeventNumData gives
''' asset and test identifiers, a minimum and maximum event time and a Message with a success
''' integer and code and text. It also holds an array of Package records, and each of those has its
''' own Datum array of event time, status and value entries. Show declares no members, and data
''' values are kept as strings.
''' </summary>
Public Class Sender
    Public Property logicalID As String
    Public Property taskID As String
End Class

Public Class Receiver
    Public Property logicalID As String
End Class

Public Class ApplicationArea
    Public Property sender As Sender
    Public Property receiver As Receiver
    Public Property compressedData As String
    Public Property creationDateTime As String
    Public Property bODID As String
End Class
Public Class Show

End Class
Public Class Datum
    Public Property gmt_event As DateTime
    Public Property lc_status As String
    Public Property data_value As String
End Class

Public Class Package
    Public Property belmemex_mloc_type_id As String
    Public Property belmemex_ml_name As String
    Public Property eu_db_site As String
    Public Property eu_db_id As String
    Public Property eu_type_code As String
    Public Property data As Datum()
End Class

Public Class Message
    Public Property success As Integer
    Public Property message_code As String
    Public Property message_text As String
End Class

Public Class MeventNumData
    Public Property asset_uuid As String
    Public Property belmemex_as_sect_id As String
    Public Property test_type_id As String
    Public Property min_gmt_event As DateTime
    Public Property max_gmt_event As DateTime
    Public Property package As Package()
    Public Property message As Message
End Class
Public Class DataArea
    Public Property show As Show
    Public Property meventNumData As MeventNumData
End Class

Public Class ShowMeventNumData
    Public Property releaseID As String
    Public Property versionID As String
    Public Property applicationArea As ApplicationArea
    Public Property dataArea As DataArea
End Class

Public Class TrendPlotObj
    Public Property showMeventNumData As ShowMeventNumData
End Class
