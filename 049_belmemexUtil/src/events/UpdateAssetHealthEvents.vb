' Broadcasts an asset's new health level through one Shared event, so handlers attach to the class
' rather than to an instance; the args carry the asset's ids and the level's name, colour string
' and rank.
Namespace belmemex.util.events

    ''' <summary>Tells the open screens that an asset's health level changed.</summary>
    Public Class UpdateAssetHealthEvents

        Public Class UpdateAssetHealthArgs
            Inherits EventArgs
            Public Property AssetUUID As String
            Public Property AssetOrgSite As String
            Public Property HealthName As String
            Public Property HealthRGBColor As String
            Public Property HealthLevelRank As Integer
        End Class

        Public Shared Event AssetHealthChanged(ByVal args As UpdateAssetHealthArgs)

        Public Shared Sub RaiseAssetHealthChanged(ByVal args As UpdateAssetHealthArgs)
            RaiseEvent AssetHealthChanged(args)
        End Sub

    End Class

End Namespace
