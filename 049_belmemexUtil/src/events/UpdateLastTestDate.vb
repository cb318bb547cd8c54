Namespace belmemex.util.events

    ''' <summary>The date of an asset's last MCE test, sent to the preview panes that show it.</summary>
    Public Module UpdateLastMceTestDate

        Public Class lastMceTestDateArgs
            Inherits EventArgs
            Public AssetUUID As String = ""
            Public AssetOrgSite As String = ""
        End Class

        Public Event LastMceTestDatePreviewPane(ByVal last_test As Date)

        Public Sub RaiseLastMCeTestDatePreviewPane(ByVal last_test As Date)
            RaiseEvent LastMceTestDatePreviewPane(last_test)
        End Sub
    End Module

    ''' <summary>The date of an asset's last EMAX test, sent to the preview panes that show it.</summary>
    Public Module UpdateLastEmaxTestDate

        Public Class lastEmaxTestDateArgs
            Inherits EventArgs
            Public AssetUUID As String = ""
            Public AssetOrgSite As String = ""
        End Class

        Public Event LastEmaxTestDatePreviewPane(ByVal last_test As Date)

        Public Sub RaiseLastEmaxTestDatePreviewPane(ByVal last_test As Date)
            RaiseEvent LastEmaxTestDatePreviewPane(last_test)
        End Sub
    End Module

End Namespace
