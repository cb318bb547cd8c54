' An in-memory asset table answers the link queries and updates that MtapLinkDbInterface makes
' through refs.Pdo, so the test can check linking an MTAP to assets without a database. The test
' reads an MTAP id from a tester's serial number, links and unlinks from both the MTAP side (Mtap)
' and the asset side (AssetMtap), and watches each side see the other's change. Both sides share
' the rows of Assets, so every assertion reflects the state left by the previous call.
Imports belmemex.util
Imports ZenroLin.belmemex.Hardware.Mtap

''' <summary>
''' The data layer calls MtapLinkDbInterface makes on refs.Pdo, over one asset table.
''' </summary>
Public Class AssetLinkTable
    ''' <summary>
    ''' The one table all methods read and write; rows added by a test are what the link calls see.
    ''' </summary>
    Public ReadOnly Assets As New DataTable("asset")

    Public Sub New()
        Assets.Columns.Add("asset_UUID", GetType(String))
        Assets.Columns.Add("asset_org_site", GetType(String))
        Assets.Columns.Add("user_tag_ident", GetType(String))
        Assets.Columns.Add("lc_mtap_id", GetType(Object))
        Assets.Columns.Add("lc_gmt_mtap_id_last_updated", GetType(Object))
    End Sub

    ''' <summary>
    ''' Copies matching rows into a clone so callers get a detached result, and renames it, unlike
    ''' getAssetsList whose clone keeps the name "asset".
    ''' </summary>
    Public Function getAssetListByMTapID(mtapId As Object) As DataSet
        Dim ds As New DataSet()
        Dim t = Assets.Clone()
        t.TableName = "q_belmemex_asset_list_by_mtap_id"
        ' The id is compared as text: an id of 1234 builds the filter "lc_mtap_id = '1234'",
        ' matching a row holding "1234".
        For Each r As DataRow In Assets.Select("lc_mtap_id = '" & CStr(mtapId) & "'")
            t.ImportRow(r)
        Next
        ds.Tables.Add(t)
        Return ds
    End Function

    Public Function getAssetsList(orgSite As String, uuid As String) As DataSet
        Dim ds As New DataSet()
        Dim t = Assets.Clone()
        For Each r As DataRow In Assets.Select("asset_org_site = '" & orgSite & "' AND asset_UUID = '" & uuid & "'")
            t.ImportRow(r)
        Next
        ds.Tables.Add(t)
        Return ds
    End Function

    Public Function setAssetMTapID(orgSite As String, uuid As String, mtapId As String, Optional gmt As Object = Nothing, Optional pending As Boolean = False) As Boolean
        Dim rows = Assets.Select("asset_org_site = '" & orgSite & "' AND asset_UUID = '" & uuid & "'")
        ' No asset with that site and UUID reports failure; otherwise only the first match is
        ' updated.
        If rows.Length = 0 Then Return False
        rows(0)("lc_mtap_id") = mtapId
        ' The timestamp column gets a fixed date, so a linked row always has a non-null update
        ' time.
        rows(0)("lc_gmt_mtap_id_last_updated") = New Date(2020, 5, 1)
        Return True
    End Function

    ''' <summary>
    ''' Clears the id on every row carrying it, and reports success even when none matched.
    ''' </summary>
    Public Function ReSetAssetMTapIDByMTapID(mtapId As Object, pending As Boolean) As Boolean
        For Each r As DataRow In Assets.Select("lc_mtap_id = '" & CStr(mtapId) & "'")
            r("lc_mtap_id") = DBNull.Value
        Next
        Return True
    End Function

    ''' <summary>
    ''' Clears the link of one asset, found by site and UUID; success is reported whether or not a
    ''' row matched.
    ''' </summary>
    Public Function ReSetAssetMTapIDByAsset(orgSite As String, uuid As String, pending As Boolean) As Boolean
        For Each r As DataRow In Assets.Select("asset_org_site = '" & orgSite & "' AND asset_UUID = '" & uuid & "'")
            r("lc_mtap_id") = DBNull.Value
        Next
        Return True
    End Function
End Class

Public Class TesterWithMtap
    Public Serial As String = "1234"
    Public Function MTapSerialNumber() As String
        Return Serial
    End Function
End Class

Public Class MtapTests

    <Fact>
    Public Sub LinkingFromEitherSideIsSeenFromTheOther()
        Dim table As New AssetLinkTable()
        ' UUID-1 starts unlinked; UUID-2 is already linked to the serial 1234 the tester reports.
        table.Assets.Rows.Add("UUID-1", "SITE1", "Pump 1", DBNull.Value, DBNull.Value)
        table.Assets.Rows.Add("UUID-2", "SITE1", "Pump 2", "1234", DBNull.Value)
        Dim refs As New ReferenceObjects() With {.Pdo = table}
        Dim store As New MtapLinkDbInterface(refs)

        Dim tester As New MtapHardwareInterface(New TesterWithMtap())
        Dim mtapId = tester.ReadHardwareMtapId()
        ' The serial text "1234" comes back as the number 1234.
        Assert.Equal(1234, mtapId)
        Dim mtap As New Mtap(mtapId, store)
        ' Linked because UUID-2's row carries 1234; LinkedName is that row's user_tag_ident.
        Assert.True(mtap.isLinked())
        Assert.Equal("Pump 2", mtap.LinkedName)

        Dim asset As New AssetMtap("UUID-1", "SITE1", store)
        Assert.False(asset.isLinked())
        ' After this, UUID-1 and UUID-2 both carry 1234.
        asset.LinkToMtap(mtapId)
        Assert.True(asset.isLinked())
        Assert.Equal(1234, asset.MtapId)

        ' Unlinking from the MTAP side clears every asset it was linked to.
        mtap.RemoveLink()
        Assert.False(mtap.isLinked())
        Assert.False(asset.isLinked())

        ' No tester, or a serial that is no number, reads as no MTAP.
        Assert.False(New MtapHardwareInterface(Nothing).isMtapConnected())
        Assert.False(New MtapHardwareInterface(New TesterWithMtap() With {.Serial = "A12"}).isMtapConnected())
        ' An MTAP id of 0 asks the store nothing.
        Assert.False(New Mtap(0, store).isLinked())
    End Sub

End Class
