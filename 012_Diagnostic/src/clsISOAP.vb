' Wraps the shared util SOAP client for the fault-zone queries. Callers set the location and a UI
' object first, and that object supplies the web address, log flag and compression setting. Each
' query packs its two parameters into parallel name and value arrays and asks the client for a
' DataSet. It reports success as a Boolean and hands back the data through the ByRef argument.
Imports belmemex.util
Public Class clsISOAP
    Private _utilSOAP As New Global.belmemex.util.clsISOAP("")

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            _utilSOAP.setLocation = value
        End Set
    End Property
    Public WriteOnly Property setUiRef() As Object
        Set(ByVal value As Object)
            ' This is late-bound: value must expose ActiveSelection with WSHTTPAddress and
            ' isCompressed, plus DevelopmentMode, or the setter fails at run time.
            _utilSOAP.setWebAddress = value.ActiveSelection.WSHTTPAddress
            _utilSOAP.createLogFlag = value.DevelopmentMode
            _utilSOAP.setCompression = value.activeselection.isCompressed
        End Set
    End Property

    Public Function FaultzonesByAssetID(ByVal asset_org_site As String, ByVal asset_UUID As String,
                                        ByRef return_dataset As DataSet) As Boolean
        ' Dim with a bound of 1 gives two slots, indexes 0 and 1, one for each parameter.
        Dim param_names(1) As String
        Dim param_values(1) As String
        Try
            param_names(0) = "AssetOrgSite"
            param_values(0) = asset_org_site
            param_names(1) = "AssetUUID"
            param_values(1) = asset_UUID

            ' Each name pairs with the value at the same index, so AssetOrgSite goes with
            ' asset_org_site.
            return_dataset = _utilSOAP.getSoapRequestAsDataset("FaultzonesByAssetID", param_names, param_values)
            If return_dataset Is Nothing Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function intFaultzonesByAssetID(ByVal asset_org_site As String, ByVal asset_UUID As String,
                                        ByRef return_dataset As DataSet) As Boolean
        Dim param_names(1) As String
        Dim param_values(1) As String
        Try
            param_names(0) = "AssetOrgSite"
            param_values(0) = asset_org_site
            param_names(1) = "AssetUUID"
            param_values(1) = asset_UUID

            ' Sends the same parameters as FaultzonesByAssetID, but to the IntFaultzonesByAssetID
            ' operation.
            return_dataset = _utilSOAP.getSoapRequestAsDataset("IntFaultzonesByAssetID", param_names, param_values)
            If return_dataset Is Nothing Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
