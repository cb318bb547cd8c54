' Prepares the cost analysis form for the asset in the active selection. formInitialize runs its
' setup steps in a fixed order under a wait cursor. It first caches the asset's identifiers and a
' rounding table in form fields, then creates a new CostAnalysisObject, and only after that loads
' asset data and configures the controls. Later steps read the fields set by earlier ones, so the
' order of calls matters. If any step throws, the remaining steps are skipped and only the
' exception message is shown.
Imports FarPoint.Win.Spread
Imports CostAnalysis.belmemex.costanalysis.AssetHealth
Imports System.Linq.Expressions
Imports System.Math

Namespace belmemex.costanalysis

Partial Public Class FormCostAnalysis
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The setter ignores every assignment, so reads always return the base form's MaximumSize
    ''' unchanged.
    ''' </summary>
    Public Overrides Property MaximumSize As Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(value As Size)
            'do nothing
        End Set
    End Property

    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId:="System.Collections.ObjectModel.Collection`1.Add(System.String)")> _
    Public Sub formInitialize()
        ' The cursor object is created before the Try so the Finally block can dispose it even
        ' when a setup step throws.
        Dim fiWaitCursor As New WaitCursor 'SET CURSOR TO WAIT
        Try


            SetuBelmeMexReferences()
            SetupNecessaryDataset()
            SetupRoundingHashTable()

            ' This replaces CAO and re-caches _EAsset and _RAsset, so any earlier analysis object
            ' is discarded before data is loaded into the new one.
            initializeObjects()

            CreateListsForTheForm()
            AddHandlersToTextBoxes()

            ' This relies on the identifiers read in SetuBelmeMexReferences, so it must follow that
            ' call and initializeObjects.
            TransferDataFromDataset(CAO.ExistingAsset.Asset, _fAssetOrgSite, _fAssetUUID, _fAsDBSite, _fAsTypeCode)
            SetFrequencyForReplacementMotor()

            SetupRangeButtons()

            pnlDivider.BringToFront()
            CreateValuesTBoxList()

            SetupUIControls()

            getAssetHealthLevel(lblConditionStatus)

            CenterToParent()

        Catch ex As Exception
            ' The form can be left partly initialized here, because every step after the failing
            ' one was skipped.
            MessageBox.Show(ex.Message)
        Finally
            fiWaitCursor.Dispose() 'Restores Cursor
        End Try

    End Sub

    ''' <summary>
    ''' Only voltage and output shaft horsepower are copied to the replacement asset; its other
    ''' measured values are left as they were.
    ''' </summary>
    Private Sub CopyInitialMeasuredValuesToEstimated()

        'Measured Motor Data
        CAO.ReplacementAsset.Asset.MeasuredValues.Voltage = CAO.ExistingAsset.Asset.MeasuredValues.Voltage
        CAO.ReplacementAsset.Asset.MeasuredValues.OutputShaftHP = CAO.ExistingAsset.Asset.MeasuredValues.OutputShaftHP

    End Sub

    Private Sub SetuBelmeMexReferences()

        ' Each selection value goes through CStr and is stored in a form field for later steps,
        ' such as the TransferDataFromDataset call.
        _fAsDBSite = CStr(ui.activeSelection.asset.asset_segmentsite)

        _fAsDBId = CStr(ui.activeselection.asset.as_db_id)
        _fAsTypeCode = CStr(ui.activeselection.asset.as_type_code)
        _fAssetOrgSite = CStr(ui.activeselection.asset.asset_org_site)
        _fAssetUUID = CStr(ui.activeselection.asset.asset_UUID)
        _siteCode = CStr(ui.activeselection.site.site_code)

        Dim BelmeMexTechDS As DataSet
        Dim BelmeMexResults() As DataRow
        BelmeMexTechDS = pdo.getBelmeMexTechSummaryByAssetList(_fAssetUUID)
        ' The filter compares test_type_id with the string '13'. For example, if three tests are
        ' returned and two have type 13, both rows match.
        BelmeMexResults = BelmeMexTechDS.Tables(0).Select("test_type_id='13'")
        ' The first matching row is used. If no row has type 13, indexing element 0 throws, and
        ' formInitialize's Catch reports the error.
        _belmemexAsSectId = CStr(BelmeMexResults(0).Item("belmemex_as_sect_id")) 'this way so if there are more than one test, we always assume type 13

    End Sub

    Public Sub SetupUIControls()
        lbl_invalidEntry.Text = ""
        lbl_RM_invalidEntry.Text = ""

        RadioButton3.Checked = True  'Check the local motor repair cost button
        RadioButton1.Checked = True  'Check the local motor replacement cost button
    End Sub

    ''' <summary>
    ''' Set up the hash table to determine the rounding for display of the various values
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupRoundingHashTable()
        ' Each key maps to a count of decimal places. Hashtable.Add throws on a duplicate key, so
        ' every key added below must stay unique.
        _roundingHash = New Hashtable()

        _roundingHash.Add("voltage", 2)
        _roundingHash.Add("output_shaft_hp", 2)
        _roundingHash.Add("service_factor", 2)

        _roundingHash.Add("full_load_shaft_output_kw", 2)
        _roundingHash.Add("total_input_kw", 2)
        _roundingHash.Add("current_fla", 2)
        _roundingHash.Add("power_factor", 2)
        _roundingHash.Add("speed", 2)
        _roundingHash.Add("synchronous_speed", 2)
        _roundingHash.Add("torque", 2)

        ' Energy price keeps five decimals, so a price of 0.123456 would round to 0.12346.
        _roundingHash.Add("energy_price", 5)

        _roundingHash.Add("monthly_demand", 2)
        _roundingHash.Add("repair_replace", 2)
        _roundingHash.Add("final_cost_motor", 2)
        ' Discount, interest rate, efficiency and percent of full load keep four decimals rather
        ' than two.
        _roundingHash.Add("discount", 4)
        _roundingHash.Add("removal_install", 2)
        _roundingHash.Add("salvage", 2)
        _roundingHash.Add("misc_costs", 2)

        _roundingHash.Add("annual_energy_usage", 2)
        _roundingHash.Add("annual_demand_charges", 2)
        _roundingHash.Add("total_annual_energy_cost", 2)
        _roundingHash.Add("annual_savings", 2)
        _roundingHash.Add("total_cost", 2)
        _roundingHash.Add("capital_recovery", 2)
        _roundingHash.Add("simple_payback", 2)
        _roundingHash.Add("interest_rate", 4)
        _roundingHash.Add("efficiency", 4)
        _roundingHash.Add("perc_full_load", 4)
        _roundingHash.Add("hours_day", 2)
        _roundingHash.Add("days_year", 2)
        _roundingHash.Add("hours_year", 2)
        _roundingHash.Add("peak_demand_months", 2)
    End Sub 'SetupRoundingHashTable

    Private Sub initializeObjects()

        ' Nothing to save, lets initialize the objects
        CAO = New CostAnalysisObject()
        ' These fields are set right after CAO is created, so they refer to the assets of this new
        ' instance.
        _EAsset = CAO.ExistingAsset
        _RAsset = CAO.ReplacementAsset

    End Sub 'initializeObjects
End Class
End Namespace
