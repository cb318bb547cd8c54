Imports belmemex.util

Namespace belmemex.costanalysis
Partial Public Class FormCostAnalysis

    ''' <summary>
    ''' Nameplate value ids (belmemex_as_nc_type_id of as_num_data) and the AssetValues property each
    ''' fills, as the nameplate fields of the form list them (CreateListsForTheForm).
    ''' </summary>
    Private Shared ReadOnly NameplateValueIds As New Dictionary(Of String, String) From {
        {"9", "Voltage"}, {"8", "OutputShaftHP"}, {"12", "ServiceFactor"}, {"10", "CurrentFLA"},
        {"13", "Speed"}, {"11", "Efficiency"}, {"7", "TotalInputKW"}, {"6", "PowerFactor"}}
    ''' <summary>an_type_code of the nameplate frequency (as CostAnalysis.CalculateEfficiency reads it).</summary>
    Private Const FREQUENCY_AN_TYPE_CODE As String = "4"

    ''' <summary>The motor search template the replacement search fills (data layer getAdvancedAssetSearchTemplate).</summary>
    Private Sub SetupNecessaryDataset()
        _dsSearchTemplate = pdo.getAdvancedAssetSearchTemplate()
    End Sub

    ''' <summary>
    ''' Loads a motor's nameplate values (data layer getAssetNumData, table as_num_data) into the
    ''' asset, with its name and place, and takes its voltage, output and frequency as the starting
    ''' measured values. The existing motor's values are kept for the search criteria.
    ''' </summary>
    Friend Sub TransferDataFromDataset(ByRef asset As AssetInfo, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal as_db_site As String, ByVal as_type_code As String)
        Dim num_data As DataSet = pdo.getAssetNumData(asset_org_site, asset_uuid)
        If asset Is CAO.ExistingAsset.Asset Then _assetDS = num_data

        asset.NameplateIdentification.AssetUUID = asset_uuid
        Try
            Dim assets As DataSet = pdo.getAssetsList(asset_org_site, asset_uuid)
            If General.isValidDataset(assets) Then asset.NameplateIdentification.MotorName = assets.Tables(0).Rows(0)("user_tag_ident").ToString
        Catch ex As Exception
            Debug.DisplayError(ex, "TransferDataFromDataset")
        End Try

        If General.isValidDatatable(num_data, "as_num_data") Then
            Dim rows As DataTable = num_data.Tables("as_num_data")
            For Each pair In NameplateValueIds
                Dim found = rows.Select("belmemex_as_nc_type_id = '" & pair.Key & "'")
                If found.Length = 0 OrElse IsDBNull(found(0)("data_value")) Then Continue For
                Try
                    Dim value As Double = MultiLang.ParseNumberToInvariantCulture(found(0)("data_value"))
                    ' The form keeps efficiency as a fraction; a nameplate in percent is divided as the form divides an entry.
                    If pair.Value = "Efficiency" AndAlso value > 1 Then value /= 100
                    CallByName(asset.NameplateValues, pair.Value, CallType.Set, value)
                Catch ex As Exception
                    Debug.DisplayError(ex, "TransferDataFromDataset " & pair.Value)
                End Try
            Next
            Dim frequency = rows.Select("an_type_code = '" & FREQUENCY_AN_TYPE_CODE & "'")
            If frequency.Length > 0 Then
                Try
                    asset.NameplateValues.Frequency = MultiLang.ParseNumberToInvariantCulture(frequency(0)("data_value"))
                Catch ex As OutOfRangeException
                    Debug.DisplayError(ex, "TransferDataFromDataset Frequency")
                End Try
            End If
        End If

        Try
            asset.MeasuredValues.Voltage = asset.NameplateValues.Voltage
            asset.MeasuredValues.OutputShaftHP = asset.NameplateValues.OutputShaftHP
            If asset.NameplateValues.Frequency > 0 Then asset.MeasuredValues.Frequency = asset.NameplateValues.Frequency
        Catch ex As Exception
            Debug.DisplayError(ex, "TransferDataFromDataset measured values")
        End Try
        asset.RunNameplateCalculations()
        asset.RunMeasuredCalculations()
    End Sub

    ''' <summary>
    ''' Asks for the nameplate power factor, service factor and efficiency when any is missing
    ''' (FormInsufficientData) and puts what is given into the asset. False when the user cancels.
    ''' </summary>
    Private Function HandleMissingData(ByRef asset As AssetInfo, ByVal asset_uuid As String) As Boolean
        With asset.NameplateValues
            If .PowerFactor > 0 AndAlso .ServiceFactor > 0 AndAlso .Efficiency > 0 Then Return True
        End With
        Dim ask As New FormInsufficientData
        Dim given As New InsufficientData
        ask.setAssetDSRef(pdo.getAssetNumData(_fAssetOrgSite, asset_uuid))
        ask.setInsData(given)
        ask.init()
        If ask.DialogResult <> DialogResult.OK Then Return False
        given = ask.insData
        Try
            If given.powerFactor > 0 Then asset.NameplateValues.PowerFactor = given.powerFactor
            If given.serviceFactor > 0 Then asset.NameplateValues.ServiceFactor = given.serviceFactor
            If given.efficiency > 0 Then asset.NameplateValues.Efficiency = given.efficiency
        Catch ex As OutOfRangeException
            MessageBox.Show(ex.Message, MultiLang.Translate("Missing Data!"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Searches the motors whose nameplate values lie within each given value plus or minus its
    ''' range (entries {id, value box, range box}), only motors with a power test when asked, and
    ''' shows them in FormSearchResults to pick the replacement from.
    ''' </summary>
    Private Sub PerformSearch(ByVal values As List(Of Object), ByVal power_test_only As Boolean)
        Try
            Dim template As DataSet = If(_dsSearchTemplate, pdo.getAdvancedAssetSearchTemplate()).Clone
            For Each entry In values
                Dim value_box As TextBox = entry(1)
                If value_box.Text.Trim = "" Then Continue For
                Dim value As Double = MultiLang.ParseNumberToInvariantCulture(value_box.Text)
                Dim range As Double = 0
                If CType(entry(2), TextBox).Text.Trim <> "" Then range = MultiLang.ParseNumberToInvariantCulture(CType(entry(2), TextBox).Text)
                template.Tables("dsNPNum").Rows.Add(entry(0), (value - range).ToString(Globalization.CultureInfo.InvariantCulture), ">=")
                template.Tables("dsNPNum").Rows.Add(entry(0), (value + range).ToString(Globalization.CultureInfo.InvariantCulture), "<=")
            Next
            Dim test_type_id As String = If(power_test_only, "13", "")
            Dim section_id As String = If(power_test_only, _belmemexAsSectId, "")
            _searchResultsDS = pdo.getAssetListByAdvancedSearch(section_id, test_type_id, "", 0, True, True, template, _siteCode)
            If _searchResultsDS Is Nothing Then
                MessageBox.Show(MultiLang.Translate("The motor search failed."), MultiLang.Translate("Motor Search"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            DeReferenceSearchForm()
            Dim results As New FormSearchResults
            results.setFormAdvancedSearchRef = Me
            results.setUiRef(ui)
            results.setpdoRef(pdo)
            results.setlocation = assemblyLocation
            results.dsSearchResult = _searchResultsDS
            results.forminitialize()
            _refSearchResult = results
            results.Show()
        Catch ex As Exception
            Debug.DisplayError(ex, "PerformSearch")
            MessageBox.Show(MultiLang.Translate("The motor search failed."), MultiLang.Translate("Motor Search"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
