Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormWatchList

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        printWatchList(2)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        printWatchList(1)
    End Sub

    ''' <summary>
    ''' Hands the selected list's items on to the report component's watch list report (watch list action 1,
    ''' its "Add Comment"); print action 1 opens its preview, 2 prints.
    ''' </summary>
    Private Sub printWatchList(ByVal print_action As Integer)
        Try
            References.GetComponentRef("Report").watchListReport(_selectedWatchlistItemsDS, _wlName, True, "", 1, print_action, _sitesDS)
        Catch ex As Exception
            Debug.DisplayError(ex, "Print Watch List")
        End Try
    End Sub

End Class
End Namespace
