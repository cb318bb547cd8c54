''' <summary>
''' The asset type list by type code (PDL.getRefAssetTypeList, sent as getAdvAssetSearchParams_1: the advanced search's
''' asset class and type query) through the data layer as the main program loads it, over the stand-in.
''' </summary>
<Collection("pdl")>
Public Class AssetTypeListTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub AssetTypeOfATypeCodeIsListedWithItsClassAndName()
        Dim types As DataSet = _f.Pdl.getRefAssetTypeList("1")
        Dim row As DataRow = types.Tables(0).Rows.Cast(Of DataRow)().Single()
        Assert.Equal("Induction Motor", row("name").ToString)
        Assert.Equal(1, CInt(row("belmemex_as_class_id")))
        Assert.Equal(0, CType(_f.Pdl.getRefAssetTypeList("99"), DataSet).Tables(0).Rows.Count)
    End Sub
End Class
