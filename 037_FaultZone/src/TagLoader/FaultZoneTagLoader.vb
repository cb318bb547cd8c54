' Builds one FaultZoneTag from a source DataRow. The reading value and base type id come from that
' row itself. Asset and test details come from a second DataRow held in the row's Tag column.
Namespace TagLoader
Public Class FaultZoneTagLoader

    Public Sub New()

    End Sub

    Public Function loadFaultzoneTag(dr As DataRow) As FaultZoneTag
        Dim faultzoneTag As FaultZoneTag = New FaultZoneTag
        Dim mLocWrkList As List(Of String) = New List(Of String)
        ' Val reads the leading numeric part of the text and yields 0 when there is none, so
        ' "3.456" becomes "3.46" and "abc" becomes "0.00".
        faultzoneTag.Value = Format(Val(dr.Item("Value")), "0.00")
        faultzoneTag.BelmemexMlocBaseTypeId = CType(dr.Item("belmemex_mloc_base_type_id"), String)
        ' A null Tag leaves every asset and test field as Nothing, TestTypeLabel included.
        If (IsDBNull(dr.Item("Tag")) = False) Then
            Dim containerDataRow As DataRow = CType(dr.Item("Tag"), Data.DataRow)
            faultzoneTag.AssetOrgSite = containerDataRow.Item("Asset_Org_Site")
            faultzoneTag.AssetUUID = containerDataRow.Item("Asset_UUID").ToString

            faultzoneTag.AsDbSite = containerDataRow.Item("as_db_site")
            faultzoneTag.AsDbId = containerDataRow.Item("as_db_id")
            faultzoneTag.AsTypeCode = containerDataRow.Item("as_type_code")
            faultzoneTag.AssetName = containerDataRow.Item("Asset_Name")
            faultzoneTag.BelmemexTechClassId = containerDataRow.Item("belmemex_tech_class_id")
            faultzoneTag.TestTypeId = containerDataRow.Item("test_type_id")
            faultzoneTag.BelmemexAsSectId = containerDataRow.Item("belmemex_as_sect_id")
            faultzoneTag.BelmemexAsSectName = containerDataRow.Item("belmemex_as_sect_name")
            faultzoneTag.BelmemexClassName = containerDataRow.Item("belmemex_class_name")
            faultzoneTag.TestName = containerDataRow.Item("test_name")
            faultzoneTag.MaxOfGmtEvent = containerDataRow.Item("MaxOfgmt_event")
            ' This is read from the outer row, not the container row, yet it is set only when Tag
            ' is present.
            faultzoneTag.TestTypeLabel = CType(dr.Item("TestTypeLabel"), String)
        End If
        Return faultzoneTag
    End Function
End Class
End Namespace
