Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>
    ''' What a window hands the "Messaging" component's methodInterface("composeDiagnosticMsg"): the
    ''' asset, section and test type the new diagnostic message is about, and its message type.
    ''' </summary>
    Public Class composeDiagnosticMsg
        Public Property AssetOrgSite As String = ""
        Public Property AssetUUID As String = ""
        Public Property AssetName As String = ""
        Public Property BelmemexAssetSectionId As String = ""
        Public Property TestTypeID As String = ""
        Public Property MsgTypeId As Integer
    End Class

End Namespace
