''' <summary>
''' A holder of public fields that describes one message: its asset, identifiers, type, attachment
''' data and menu name. It has no methods.
''' </summary>
Public Class MsgTagData
    Public gmt_created As String
    Public asset_org_site As String
    Public name As String
    Public asset_UUID As String
    Public msg_UUID As String
    Public msg_type_id As String
    Public attachment_name As String
    Public msg_blob_data_id As String
    Public msg_class_id As String
    Public menu_name As String
    Public mcegold_msg_type As messageTypes
End Class
