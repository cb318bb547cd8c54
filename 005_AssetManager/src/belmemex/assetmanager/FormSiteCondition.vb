' Shows a site's asset health summary. FormInitialize asks the process layer, reached through the
' UI reference, for the site's condition. It tallies motor and generator counts and per-level
' health counts into a HealthLevelCount, then fills the count labels and pie chart. It then embeds
' a drill-down form for the worst populated level in the workspace panel. Callers must set
' site_code, the site name and the UI and pdo references before FormInitialize runs, because it
' and the chart colour lookup read _siteVal, _ui and _pdo directly. The navigation buttons, the
' Load handler and the radio button all end in AddFormToWorkspace or FormInitialize, and each
' replaces the panel's contents.
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing.Drawing2D
Imports C1.Win.C1Chart
Imports belmemex
Imports belmemex.util
Imports belmemex.util.General

Namespace belmemex.assetmanager
Partial Public Class FormSiteCondition
    Dim assetInterfaceInstance As AssetInterface = AssetInterface.GetInstance()
    Dim belmemex_as_sect_id As String = ""
    Dim test_type_id As String = ""

    Private testHistoryRefVal As Object
    Private parentObjectVal As Object
    Private AssetManagerChildRef As Object

    Dim utilInstance As Util
    Private belmemex_as_sect_id_LocalCopy As String
    Private belmemex_as_sect_name_LocalCopy As String
    Private belmemex_class_name_LocalCopy As String
    Private test_name_LocalCopy As String
    Private test_type_id_LocalCopy As String
    Private site_LocalCopy As String
    Private tech_type_id_LocalCopy As String
    Private asset_name_LocalCopy As String
    Private lc_color_code_LocalCopy As String

    ''' <summary>
    ''' SetPercentage calls RemoveAll on whichever tooltip it receives before setting new text, so
    ''' keeping one tooltip per colour stops old texts from piling up on it.
    ''' </summary>
    Private ToolTipRed As New ToolTip()
    Private ToolTipYellow As New ToolTip()
    Private ToolTipGreen As New ToolTip()
    Private ToolTipBlue As New ToolTip()
    Public AssetDataSet As New DataSet()

    Private _ui As Object
    Private _pdo As Object
    Private _siteVal As String = ""
    Private _strSiteName As String = ""
    Private _startingFormWidth As Integer = 0

    Private _totalAssetCount As Integer = 0
    ''' <summary>
    ''' Starts with all six counts at zero. The Load handler reads it, so if Load runs before
    ''' FormInitialize, the drill-down opens for the normal level.
    ''' </summary>
    Private _healthLevelCounts As HealthLevelCount = New HealthLevelCount()
    Private _siteConditionPLObj As Object

    ''' <summary>
    ''' While this stays True, toggling the radio button does not rerun FormInitialize. Nothing in
    ''' this class sets it False, so the owner must do that after setup.
    ''' </summary>
    Public IsLoading As Boolean = True
    ''' <summary>
    ''' Stays False until the first FormInitialize finishes without error. The first pass therefore
    ''' skips opening the lowest-level drill-down, and every later pass opens it.
    ''' </summary>
    Public isPassed As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Read after InitializeComponent so it holds the designer-set width rather than the
        ' default form width.
        _startingFormWidth = Me.Width

        ' Add any initialization after the InitializeComponent() call
        utilInstance = New Util()

    End Sub

    ''
    '' Public method sets assetlevel datasets
    ''
    Public WriteOnly Property testHistoryRef()
        Set(value)
            testHistoryRefVal = value
        End Set
    End Property

    ''' <summary>
    ''' Site key passed to every process-layer and pdo query here, and compared against the asset's
    ''' site in UpdateAssetHealth.
    ''' </summary>
    Public Property site_code As String
        Get
            Return _siteVal
        End Get
        Set(value As String)
            _siteVal = value
        End Set
    End Property

    ''' <summary>
    ''' Only feeds the window title built in FormInitialize.
    ''' </summary>
    Public Property setSiteName As String
        Get
            Return _strSiteName
        End Get
        Set(value As String)
            _strSiteName = value
        End Set
    End Property

    ''' <summary>
    ''' _ui is late bound as Object, so getComponentRef, activeselection and the rest are resolved
    ''' at run time. It must be set before FormInitialize, OnClosing, the historian and fault zone
    ''' buttons, or the nameplate loader run.
    ''' </summary>
    Public Sub setUiRef(ByRef UI As Object)
        _ui = UI
    End Sub

    ''' <summary>
    ''' Used by GetHealthLevelAssetCounts and UpdateAssetHealth, and passed to
    ''' getHealthLevelColorAsColor for the pie slice colours.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo As Object)
        _pdo = pdo
    End Sub

    Public WriteOnly Property setAssetManagerChildRef()
        Set(value)
            AssetManagerChildRef = value
        End Set
    End Property

    ' Make sure that form does not get resized.
    Public Overrides Property MaximumSize() As System.Drawing.Size
        Get
            ' The setter below drops every value it receives, so assigning MaximumSize never
            ' changes what the base form holds.
            Return MyBase.MaximumSize
        End Get
        Set(ByVal Value As System.Drawing.Size)
            ' Prevent from getting resized.
        End Set
    End Property

    Public Sub FormInitialize()
        Dim total_severe_motors As Long = 0
        Dim total_severe_gens As Long = 0

        ' Reset to the default cursor after the outer Try, so the wait cursor is cleared even when
        ' the error message box has been shown.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim pl As Object
        Try
            Me.Text = "Site Condition  - " & _strSiteName
            Debug.WriteLine("getting process layer in sitecondition")
            ' This call sits outside the inner Try, so a missing _ui or component lands in the
            ' outer Catch and shows the initialization failure message.
            Dim pl_cb As Object = _ui.getComponentRef("ProcessLayer")
            Try
                Debug.WriteLine("retrieved PL in sitecondition")
                ' pl first receives the component's SiteCondition property. That object is what
                ' survives into _siteConditionPLObj when getSiteCondition fails below.
                pl = pl_cb.SiteCondition
                Dim oPL As Object = pl_cb.SiteCondition_interface
                Debug.WriteLine("mfinished referencing PL obj")
                ' The radio choice is passed through, so the counts cover either the belmemexEye
                ' subset or all assets. If this call fails, pl keeps whatever it last held, and
                ' any failure that follows is reported by the outer Catch.
                pl = oPL.getSiteCondition(_siteVal, belmemexEyeRB.Checked)
                Debug.WriteLine("returned from sucessful PL call")
            Catch ex As Exception
                Debug.WriteLine("failed to retrieve PL" & ex.ToString())
            End Try

            _siteConditionPLObj = pl

            ' Each class entry is read late bound for its ClassID and Count.
            Dim asset_classes As IEnumerable(Of Object) = _siteConditionPLObj.AssetClasses
            ' When no entry has ClassID "1", FirstOrDefault gives Nothing, and the Count read
            ' below raises an error that ends in the outer Catch. The same holds for ClassID "3".
            Dim motor_class = (From c In asset_classes Where c.ClassID = "1").FirstOrDefault
            Dim generator_class = (From c In asset_classes Where c.ClassID = "3").FirstOrDefault

            total_severe_motors = Convert.ToInt32(motor_class.Count)
            lblNumberofMotorsValue.Text = motor_class.Count
            total_severe_gens = Convert.ToInt32(generator_class.Count)
            lblNumberofGeneratorsValue.Text = generator_class.Count

            ' Example: a motor class Count of 12 and a generator class Count of 3 give 15 in
            ' lblTotalAssets.
            _totalAssetCount = total_severe_motors + total_severe_gens
            lblTotalAssets.Text = _totalAssetCount

            ' Replaced on every pass so counts from an earlier site or radio choice do not carry
            ' over.
            _healthLevelCounts = New HealthLevelCount

            Dim asset_conditions As IEnumerable(Of Object) = _siteConditionPLObj.AssetConditions
            ' Each health scale is matched to one AssetConditions entry, and that entry's Count is
            ' the number of assets at that level. The blanked scale supplies the NotTested figure.
            Dim severe_assets = (From c In asset_conditions Where c.HealthScale = Convert.ToInt32(enumHealthLevel.severe)).FirstOrDefault
            Dim caution_assets = (From c In asset_conditions Where c.HealthScale = Convert.ToInt32(enumHealthLevel.Caution)).FirstOrDefault
            Dim observe_assets = (From c In asset_conditions Where c.HealthScale = Convert.ToInt32(enumHealthLevel.observe)).FirstOrDefault
            Dim normal_assets = (From c In asset_conditions Where c.HealthScale = Convert.ToInt32(enumHealthLevel.normal)).FirstOrDefault
            Dim unassigned_assets = (From c In asset_conditions Where c.HealthScale = Convert.ToInt32(enumHealthLevel.unassigned)).FirstOrDefault
            Dim tested_assets = (From c In asset_conditions Where c.HealthScale = Convert.ToInt32(enumHealthLevel.blanked)).FirstOrDefault

            _healthLevelCounts.Severe = severe_assets.Count
            _healthLevelCounts.Caution = caution_assets.Count
            _healthLevelCounts.Observe = observe_assets.Count
            _healthLevelCounts.Good = normal_assets.Count
            _healthLevelCounts.Unassigned = unassigned_assets.Count
            _healthLevelCounts.NotTested = tested_assets.Count

            ' PopulatePieChart rewrites these same count labels through CreateSeriesForPieChart,
            ' so the text left on screen is its formatted version.
            SetupCountDisplaysDisplays(_healthLevelCounts)

            ' The pie divides by all six levels, while DetermineSiteCondition below gets only the
            ' four ranked levels. Example: Severe 2, Caution 3, Observe 5, Good 10, Unassigned 4,
            ' NotTested 6 give a pie total of 30 and a ranked total of 20.
            PopulatePieChart(_healthLevelCounts, _healthLevelCounts.TotalAssetCount)
            Dim total_asset_count = _healthLevelCounts.TotalRankedAssetCount
            DetermineSiteCondition(_healthLevelCounts, total_asset_count)
            If isPassed Then
                DisplayFormWithLowesthealthLevelAssets(_healthLevelCounts)
            End If

            isPassed = True
        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("Form SiteCondition failed to initialize - {0}", ex.Message), MultiLang.Translate("Form Status"))
        End Try
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub SetupCountDisplaysDisplays(ByVal rank_counts As HealthLevelCount)
        lblSevereCount.Text = rank_counts.Severe
        lblCautionCount.Text = rank_counts.Caution
        lblObserveCount.Text = rank_counts.Observe
        lblGoodCount.Text = rank_counts.Good
        lblNotTestedCount.Text = rank_counts.NotTested
        lblUnassignedCount.Text = rank_counts.Unassigned
    End Sub

    ''' <summary>
    ''' Builds the counts from two pdo datasets instead of the process layer. Each ranked level is
    ''' summed by GetCountForHealthLevel, and NotTested is the sum of every COUNT in the not-tested
    ''' table. Unassigned is the level-0 sum minus NotTested, floored at zero. Example: level-0
    ''' counts totalling 9 with 4 not tested give 5 unassigned; with 12 not tested the result -3
    ''' becomes 0.
    ''' </summary>
    Private Function GetHealthLevelAssetCounts(ByVal total_asset_count As Integer) As HealthLevelCount
        Dim rank_counts = New HealthLevelCount
        Dim ds = CType(_pdo.getAssetCountByHealthLevel(_siteVal), DataSet)
        rank_counts.Severe = GetCountForHealthLevel(ds, enumHealthLevel.severe)
        rank_counts.Caution = GetCountForHealthLevel(ds, enumHealthLevel.Caution)
        rank_counts.Observe = GetCountForHealthLevel(ds, enumHealthLevel.observe)
        rank_counts.Good = GetCountForHealthLevel(ds, enumHealthLevel.normal)
        rank_counts.NotTested = 0

        Dim rank_not_tested_ds = CType(_pdo.getAssetNotTestedCount(_siteVal), DataSet)

        ' An empty filter string makes Select return every row of the table.
        Dim not_tested_rows() As DataRow = rank_not_tested_ds.Tables("q_belmemex_asset_not_tested_count").Select("")
        For Each not_tested_row In not_tested_rows
            rank_counts.NotTested += not_tested_row.Item("COUNT")
        Next

        rank_counts.Unassigned = 0
        Dim rank_unassigned_rows() As DataRow = ds.Tables("q_belmemex_asset_count_by_asset_health").Select("lc_health_level_id = 0")

        For Each unassigned_row In rank_unassigned_rows
            rank_counts.Unassigned += unassigned_row.Item("COUNT")
        Next
        ' Not-tested assets are treated as part of the level-0 total, so subtracting keeps them
        ' from being counted in both buckets.
        rank_counts.Unassigned -= rank_counts.NotTested

        'just incase since this might add some sort of exception
        rank_counts.Unassigned = Math.Max(0, rank_counts.Unassigned)

        Return rank_counts

    End Function

    ''' <summary>
    ''' Keeps the severity as a string and converts it back with CInt on read. Example: New
    ''' ListItem(3) stores "3", and Severity returns 3.
    ''' </summary>
    Private Class ListItem
        Private m_Severity_Rank As String

        Public Sub New(ByVal Severity_Rank As Integer)
            m_Severity_Rank = Severity_Rank
        End Sub

        Public ReadOnly Property Severity() As Integer
            Get
                Return CInt(m_Severity_Rank)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Counts the rows of the given class per type name, one per row, whatever any count column in
    ''' that row says. Example: class rows with types A, A and B give list entries A 2 and B 1. An
    ''' error before the Clear leaves the old items in place; an error after it leaves a partial
    ''' list.
    ''' </summary>
    Private Sub FillListViewWithAssetTypes(ByRef return_list_view As ListView, ByVal asset_class_count_dataset As DataSet, ByVal class_id As Integer)
        ' fill listview with asset types in belmemex
        ' then go through the problem asset listing and count each type
        ' finally display percentages of each type
        Try
            Dim assets As New Dictionary(Of String, Integer)
            ' class_id is formatted straight into the DataTable filter expression, so it must be
            ' an integer id.
            Dim asset_rows() As DataRow = asset_class_count_dataset.Tables("q_BelmeMex_Asset_Count_By_Class").Select(String.Format("belmemex_as_class_id ={0}", class_id))
            For asset_index As Integer = 0 To asset_rows.Length - 1
                Dim type_name As String = asset_rows(asset_index).Item("belmemex_as_type_name")
                If assets.ContainsKey(type_name) Then
                    assets.Item(type_name) += 1
                Else
                    assets.Add(type_name, 1)
                End If
            Next

            'asset.Key name of type asset.value count for that type
            'by class
            return_list_view.Items.Clear()
            For Each asset As String In assets.Keys
                Dim list_item = New ListViewItem(asset)
                list_item.SubItems.Add(assets(asset))
                return_list_view.Items.Add(list_item)
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The checks run from least to most serious, so each later match overwrites the earlier one
    ''' and Severe wins over all. Example: Good 10, Observe 0, Caution 2, Severe 0 gives Caution.
    ''' When all four counts are zero, the default normal level is used. Unassigned and NotTested
    ''' never decide the result.
    ''' </summary>
    Private Sub DisplayFormWithLowesthealthLevelAssets(ByVal rank_counts As HealthLevelCount)
        'display the smallest counted rank for the site, if root is null or count <0 then 0 or brand new site
        ' then since testdata was changed to rule data then severity 5 would be the same as severity 0
        ' then no longer need to check for 0 because it is clean data 
        Try
            Dim smallest_level = enumHealthLevel.normal
            If rank_counts.Good > 0 Then smallest_level = enumHealthLevel.normal
            If rank_counts.Observe > 0 Then smallest_level = enumHealthLevel.observe
            If rank_counts.Caution > 0 Then smallest_level = enumHealthLevel.Caution
            If rank_counts.Severe > 0 Then smallest_level = enumHealthLevel.severe
            ' Lets pending window messages such as repaints run before the drill-down form is
            ' built.
            Application.DoEvents()
            ' Mode 1 is the same mode the four ranked-level buttons pass.
            AddFormToWorkspace(1, _siteVal, smallest_level, "", belmemexEyeRB.Checked)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Picks a colour from two ratios against the ranked total passed in. A not-tested share above
    ''' 10% gives red and otherwise green; an unassigned share that rounds above zero percent gives
    ''' dark red and otherwise green. Example: NotTested 3 of 20 is 0.15, which gives red. The
    ''' NotTested value can exceed the ranked total, so that ratio can pass 1.
    ''' </summary>
    Private Sub DetermineSiteCondition(ByVal rank_counts As HealthLevelCount, ByVal total_asset_count As Integer)
        ' determine Site Condition based on ranks
        ' Severity 2 - requires immediate response to prevent failure
        ' Severity 3 - requires response within 1 month of test date
        ' Severity 4 - conditions noted for diagnostics later
        ' Severity 5 - (normal) asset is in good condition, no immediate actions required
        ' there may be several or none of the tests per analysis with a possiblity of no tests
        ' assets with ranks of less than 5 (no valid tests or unassigned tests) may be under reported
        Dim number_format As Globalization.NumberFormatInfo

        Try
            ' Returning here avoids dividing by zero when the site has no ranked assets.
            If total_asset_count = 0 Then
                Return
            End If

            Dim percent_not_tested As Single = (rank_counts.NotTested / total_asset_count)
            Dim lbl_test_count_color As Color = Color.Black
            If percent_not_tested > 0.1F Then
                ' if more than 10% of the assets are not tested then site may be out of compliance
                lbl_test_count_color = Color.Red
            Else
                lbl_test_count_color = Color.Green
            End If

            'show percentage not having tests for at least 1 measurement tracked by BELMEMEX
            number_format = MultiLang.CultureSelections.SelectedCulture().NumberFormat
            number_format.PercentDecimalDigits = 0

            'display percentage of assets compliant
            Dim percent_compliant As Integer = CInt(100 * percent_not_tested)
            ' CInt rounds to the nearest integer, with halves going to even. Example: 1 unassigned
            ' of 250 is 0.4 percent, which rounds to 0 and gives green.
            percent_compliant = CInt(100 * (rank_counts.Unassigned / total_asset_count))
            Select Case percent_compliant
                Case Is > 0
                    lbl_test_count_color = Color.DarkRed
                Case Else
                    lbl_test_count_color = Color.Green
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sums the COUNT column of the matching health-level rows. Example: two rows for the requested
    ''' level with counts 4 and 1 return 5. For blanked the filter stays empty, so every row in the
    ''' table is summed.
    ''' </summary>
    Private Function GetCountForHealthLevel(ByVal asset_count_dataset As DataSet, ByVal health_rank As enumHealthLevel) As Integer
        Dim total_rank_num_of_assets As Integer = 0
        Dim where_clause As String = ""
        If health_rank <> enumHealthLevel.blanked Then
            where_clause = String.Format("lc_health_level_id ={0}", Int32.Parse(health_rank))
        End If
        Dim asset_rows() As DataRow = asset_count_dataset.Tables("q_belmemex_asset_count_by_asset_health").Select(where_clause)
        For asset_index As Integer = 0 To asset_rows.Length - 1
            total_rank_num_of_assets += asset_rows(asset_index).Item("COUNT")
        Next
        Return total_rank_num_of_assets
    End Function

    Private Sub PopulatePieChart(ByVal health_level_counts As HealthLevelCount, ByVal asset_total As Integer)
        Try

            ' Clears the first chart group's series, then adds one single-point series per level
            ' in a fixed order. That order sets the slice order and legend order.
            Dim chart_series_list As ChartDataSeriesCollection = pieChart.ChartGroups(0).ChartData.SeriesList
            chart_series_list.Clear()
            ' Severity 2 - requires immediate response to prevent failure
            CreateSeriesForPieChart(chart_series_list, health_level_counts.Severe, asset_total, MultiLang.Translate("Severe"), enumHealthLevel.severe)
            ' Severity 3 - requires response within 1 month of test date
            CreateSeriesForPieChart(chart_series_list, health_level_counts.Caution, asset_total, MultiLang.Translate("Caution"), enumHealthLevel.Caution)
            ' Severity 4 - conditions noted for diagnostics later
            CreateSeriesForPieChart(chart_series_list, health_level_counts.Observe, asset_total, MultiLang.Translate("Observe"), enumHealthLevel.observe)
            ' Severity 5 - (normal) asset is in good condition, no immediate actions required
            CreateSeriesForPieChart(chart_series_list, health_level_counts.Good, asset_total, MultiLang.Translate("Normal"), enumHealthLevel.normal)
            'unassigned asset is tested but not ranked
            CreateSeriesForPieChart(chart_series_list, health_level_counts.Unassigned, asset_total, MultiLang.Translate("Un-Assigned"), enumHealthLevel.unassigned)
            'not tested asset has some measured data but is not tested for rotating equipment
            CreateSeriesForPieChart(chart_series_list, health_level_counts.NotTested, asset_total, MultiLang.Translate("Not Tested"), enumHealthLevel.blanked)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds one pie slice as a fraction from 0 to 1, using 0 when the total is zero so nothing
    ''' divides by zero. The same call writes the count and percent labels for that level. Example:
    ''' 3 of 40 gives 0.075, shown with one decimal as roughly "Caution 3 (7.5 %)", the exact form
    ''' depending on the selected culture's percent pattern.
    ''' </summary>
    Private Sub CreateSeriesForPieChart(ByRef chart_series_list As ChartDataSeriesCollection,
                                        ByVal sev_rank_number_of_assets As Integer, ByVal total_asset_count As Integer,
                                        ByVal label_text As String,
                                        ByVal health_level As enumHealthLevel)

        Dim percent As Single
        If total_asset_count > 0 Then
            percent = (sev_rank_number_of_assets / total_asset_count)
        Else
            percent = 0
        End If

        Dim severe_series As ChartDataSeries = chart_series_list.AddNewSeries()
        severe_series.Y.CopyDataIn(New Single() {percent})
        ' The X array holds a single element, 0, giving the Y value its matching point.
        severe_series.X.CopyDataIn(New Integer(0) {})

        Dim number_format As Globalization.NumberFormatInfo = MultiLang.CultureSelections.SelectedCulture.NumberFormat
        number_format.PercentDecimalDigits = 1

        severe_series.Label = MultiLang.TranslateFormat("{0} {2} ({1})", label_text, percent.ToString("P", number_format), sev_rank_number_of_assets)
        ' This fixed dark grey is used only for the blanked (not tested) level; every other level
        ' takes its colour from the pdo lookup.
        Dim severe_health_level_color = System.Drawing.Color.FromArgb(39, 39, 39)
        If health_level <> enumHealthLevel.blanked Then
            severe_health_level_color = getHealthLevelColorAsColor(_pdo, health_level)
        End If
        severe_series.LineStyle.Color = severe_health_level_color
        Dim count_str = MultiLang.TranslateFormat("{0}", sev_rank_number_of_assets)
        Dim pct_str = MultiLang.TranslateFormat("({0})", percent.ToString("P", number_format))
        Select Case health_level
            Case enumHealthLevel.blanked
                Me.lblNotTestedCount.Text = count_str
                Me.lblNotTestedPct.Text = pct_str
            Case enumHealthLevel.unassigned
                Me.lblUnassignedCount.Text = count_str
                Me.lblUnassignedPct.Text = pct_str
            Case enumHealthLevel.normal
                Me.lblGoodCount.Text = count_str
                Me.lblGoodPct.Text = pct_str
            Case enumHealthLevel.observe
                Me.lblObserveCount.Text = count_str
                Me.lblObservePct.Text = pct_str
            ' VB identifiers ignore case, so caution here is the same member as Caution elsewhere.
            Case enumHealthLevel.caution
                Me.lblCautionCount.Text = count_str
                Me.lblCautionPct.Text = pct_str
            Case enumHealthLevel.severe
                Me.lblSevereCount.Text = count_str
                Me.lblSeverePct.Text = pct_str
        End Select
    End Sub

    ''' <summary>
    ''' Sets the bar label's height to the value's share of the value label's height, with at least
    ''' one pixel whenever the count is above zero. Example: 2 of 200 with a 30-pixel label gives
    ''' 0.3, which CInt makes 0 and the rule raises to 1. With a zero total, the bar is hidden and
    ''' the value label reads "0 %". Otherwise that label's text is left as it was.
    ''' </summary>
    Private Sub SetPercentage(ByVal asset_count As Integer, ByVal value_count As Integer, ByRef line_percentage_label As System.Windows.Forms.Label, ByRef value_label As System.Windows.Forms.Label, ByRef tool_tip As ToolTip, ByVal label_back_color As Color)
        tool_tip.RemoveAll()
        tool_tip.AutoPopDelay = 3276

        ' Example text: "5 out of 200", using the translated middle phrase.
        Dim tool_tip_text As String = value_count & MultiLang.Translate(" out of ") & asset_count
        tool_tip.SetToolTip(value_label, tool_tip_text)
        tool_tip.SetToolTip(line_percentage_label, tool_tip_text)

        If asset_count = 0 Then
            line_percentage_label.Height = 0
            value_label.Text = 0 & " %"
        Else
            Dim percent As Single = value_count / asset_count

            Dim adj_value As Integer = CInt(percent * value_label.Height)
            If adj_value = 0 And value_count > 0 Then
                adj_value = 1
            End If
            line_percentage_label.BackColor = label_back_color
            line_percentage_label.Height = adj_value
        End If
    End Sub

    ''' <summary>
    ''' Draws two horizontal strokes as thick as the control, through its vertical middle. The
    ''' coloured part runs from 0 to width times percent, and light steel blue fills the rest.
    ''' Example: width 100 and percent 0.25 give colour over 0 to 25 and blue over 25 to 100. A full
    ''' share skips the blue stroke and a zero share skips the coloured one.
    ''' </summary>
    Private Sub drawLabelPercentLine(ByVal incoming_graphic As Graphics, ByRef ctrl_obj As Object, ByVal line_color As System.Drawing.Color, ByVal percent_val As Single)
        'draw line on label with % representing portion of asset count related to this label
        Dim base_line_height As Single = ctrl_obj.Height
        Dim base_line_width As Single = 0
        Dim base_label_width As Single = ctrl_obj.Width

        Dim value_pen As Pen = New Pen(line_color, base_line_height)
        Dim remaining_pen As Pen = New Pen(Color.LightSteelBlue, base_line_height)

        Dim value_line_points(1) As PointF
        Dim remaining_line_points(1) As PointF

        Dim percent_width_val As Single = base_label_width * percent_val

        value_line_points(0).X = base_line_width
        value_line_points(1).X = base_line_width + percent_width_val
        value_line_points(0).Y = base_line_height / 2
        value_line_points(1).Y = base_line_height / 2

        remaining_line_points(0).X = base_line_width + percent_width_val
        remaining_line_points(1).X = base_label_width
        remaining_line_points(0).Y = base_line_height / 2
        remaining_line_points(1).Y = base_line_height / 2

        ' Flat caps stop the strokes from reaching past their end points, so the two parts meet
        ' exactly at the split.
        value_pen.StartCap = Drawing2D.LineCap.Flat
        value_pen.EndCap = Drawing2D.LineCap.Flat
        remaining_pen.StartCap = Drawing2D.LineCap.Flat
        remaining_pen.EndCap = Drawing2D.LineCap.Flat

        If percent_val < 1 Then incoming_graphic.DrawLines(remaining_pen, remaining_line_points)
        If percent_val > 0 Then incoming_graphic.DrawLines(value_pen, value_line_points)
        value_pen.Dispose()
        remaining_pen.Dispose()

    End Sub

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        'need to clear this form reference in clsFromRef to make it work properly
        'if not ref then the following line of code will put it back
        'otherwise it remains null
        clsFormRef.SiteCondition = Nothing
        ' Runs after the shared form reference is cleared and needs _ui set. It is late bound
        ' through activeselection.site.
        _ui.activeselection.site.formSiteNav = Nothing
    End Sub

    ''' <summary>
    ''' Looks up the changed asset's site from the first row of the "segment" table, which must hold
    ''' at least one row. The whole summary is rebuilt only when that site is the one this form
    ''' shows.
    ''' </summary>
    Public Sub UpdateAssetHealth(ByVal asset_UUID As String,
                                 ByVal asset_org_site As String,
                                 ByVal health_name As String,
                                 ByVal Health_rgb_color As String,
                                 ByVal Health_level_id As String)

        Dim ds = CType(_pdo.getBelmeMexAssetParentsList(asset_org_site, asset_UUID), DataSet)
        Dim asset_site As String = ds.Tables("segment").Rows(0)("segment_site")

        If asset_site = _siteVal Then
            Me.FormInitialize()
        End If


    End Sub

#Region "'control object code here"

    ''
    '' label paint event
    ''
    Private Sub labelsPercent_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Tag must hold a colour at index 0 and a fraction at index 1. After the first draw, the
        ' handler detaches itself, so later repaints of the label do not draw the line again.
        If sender.tag IsNot Nothing Then
            drawLabelPercentLine(e.Graphics, sender, sender.tag(0), sender.tag(1))
            Dim current_label As System.Windows.Forms.Label = CType(sender, System.Windows.Forms.Label)
            RemoveHandler current_label.Paint, AddressOf labelsPercent_Paint
        End If
    End Sub

#End Region

    ' Temporary code in use to open the form
    '
    Private Sub btnSevere_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSevere.Click, btnCaution.Click, btnObserve.Click, btnNormal.Click
        'called from all nav buttons, unassigned, obs, caution, normal
        AddFormToWorkspace(1, _siteVal, sender.tag, sender.text, belmemexEyeRB.Checked)
    End Sub

    ' Temporary code in use to open the form for testing purposes for now
    '
    Private Sub btnNotTested_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNotTested.Click
        ' Uses mode 3, passing the button's Tag and Text on to the drill-down.
        AddFormToWorkspace(3, _siteVal, sender.Tag, sender.text, belmemexEyeRB.Checked)
    End Sub

    Private Sub btnNoCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoCondition.Click
        ' Uses mode 2 with health level 0, ignoring the button's Tag.
        AddFormToWorkspace(2, _siteVal, 0, sender.text, belmemexEyeRB.Checked)
    End Sub

    ''' <summary>
    ''' Hosts the requested drill-down form inside pnlWorkspace as a docked child. The form must
    ''' have TopLevel False before Controls.Add, because Windows Forms refuses to add a top-level
    ''' form as a child control.
    ''' </summary>
    Private Sub AddFormToWorkspace(ByVal display_mode As Integer, ByVal site_val As String, ByVal health_level_id As Integer, Optional ByVal health_name_text As String = "", Optional ByVal get_eam_linked_assets_only As Boolean = False)
        Try
            'Call ui to open desired form based on dataset
            Dim newForm As Form = AssetInterface.GetInstance().getAssetHealthLevelForm(display_mode, site_val, health_level_id, health_name_text, get_eam_linked_assets_only)

            Application.DoEvents()

            'Add form to workspace and set the docked mode
            newForm.TopLevel = False
            ' Copies the controls to a list first, so disposing them below does not change the
            ' collection being iterated.
            Dim old_forms As List(Of Control) = pnlWorkspace.Controls.Cast(Of Control)().ToList()
            pnlWorkspace.Controls.Clear()
            For Each old_form As Control In old_forms
                ' Skipping newForm keeps it alive when getAssetHealthLevelForm hands back a form
                ' that is already in the panel.
                If old_form IsNot newForm Then old_form.Dispose()
            Next
            pnlWorkspace.Controls.Add(newForm)

            With newForm
                .WindowState = Windows.Forms.FormWindowState.Maximized
                .FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
                .ControlBox = False
                .Dock = DockStyle.Fill
                .Anchor = AnchorStyles.None
                .Show()
            End With
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ' Besides the debug output, the user sees a translated message.
            InformUser.Exception(MultiLang.Translate("An error occurred while retrieving the specified list"), Nothing, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Opens the drill-down using whatever _healthLevelCounts holds when the form loads.
    ''' </summary>
    Private Sub FormSiteCondition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Forms are only closed not destroyed to keep from initializing again.
        Try
            DisplayFormWithLowesthealthLevelAssets(_healthLevelCounts)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub btnFaultZone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFaultZone.Click
        Try
            Cursor = Cursors.WaitCursor
            Dim ctrlDC As Object = _ui.getComponentRef("Diagnostic")

            ctrlDC.methodinterface("ShowFaultZonesByActiveSelection", Nothing)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            ' Finally restores the cursor even when the Diagnostic component call fails.
            Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub btnUnsavedTests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnsavedTests.Click
        ' Uses mode 4 and is Public, so it can also be called from outside the form.
        AddFormToWorkspace(4, _siteVal, sender.Tag, sender.text, belmemexEyeRB.Checked)
    End Sub

    Private Sub belmemexEyeRB_CheckedChanged(sender As Object, e As EventArgs) Handles belmemexEyeRB.CheckedChanged
        If IsLoading = False Then
            ' Rebuilds every count and the chart for the new radio choice, since the choice is
            ' passed to getSiteCondition.
            Call Me.FormInitialize()
        End If
    End Sub

    ''' <summary>
    ''' Fills the nameplate labels from the active asset's summary. A blank UserTag or blank
    ''' attribute value shows "-". Each attribute is matched by its lower-cased tag. Errors on one
    ''' attribute are caught silently so the rest still load.
    ''' </summary>
    Public Sub buildNamePlateInfoFromActiveAsset()

        Try
            Debug.WriteLine("getting process layer in spreads.vb for NP")
            Dim pl As Object
            Dim pl_cb As Object = _ui.getComponentRef("ProcessLayer")
            Debug.WriteLine("retrieved PL in spreads.vb")
            pl = pl_cb.AssetNameplateSummary
            Dim oPL As Object = pl_cb.AssetNP
            Debug.WriteLine("mfinished referencing PL obj")

            Dim ls_val As String
            Dim attribute_list As IEnumerable(Of Object)
            pl = oPL.getAssetNPSummary(_ui.activeselection.Asset.asset_org_site, _ui.activeselection.Asset.asset_UUID)
            Debug.WriteLine("returned from sucessful PL call")

            ls_val = "-"
            If Not (pl.oAsset.UserTag = "") Then
                ls_val = pl.oAsset.UserTag
            End If
            ' set name plate data fields.

            abUserAssetIDLabel.Text = ls_val
            attribute_list = pl.oAsset.oAttribute
            For Each attv In attribute_list
                Try
                    ls_val = attv.oValueContent.Value
                    If ls_val = "" Then
                        ls_val = "-"
                    End If
                    Select Case attv.Tag.ToString.ToLower
                        Case "voltage"
                            abVoltLabel.Text = ls_val
                        Case "full load amps"
                            abFLALabel.Text = ls_val
                        Case "kilowatts"
                            abKWLabel.Text = ls_val
                        Case "horsepower"
                            abHPLabel.Text = ls_val
                        Case "nameplate speed", "base speed"
                            ' "Base Speed" is shown only when the type id is "4" or "8" and this
                            ' attribute is the base speed. When both speed attributes are present,
                            ' the later one in the list sets the labels.
                            If (_ui.activeselection.Asset.belmemex_as_type_id = "4" Or
                            _ui.activeselection.Asset.belmemex_as_type_id = "8") And attv.Tag.ToString.ToLower = "base speed" Then
                                speedLabel.Text = "Base Speed"
                                abNPSpeedLabel.Text = ls_val
                            Else
                                speedLabel.Text = "NP Speed"
                                abNPSpeedLabel.Text = ls_val
                            End If
                            Application.DoEvents()
                    End Select
                Catch ex As Exception
                End Try

            Next
        Catch ex As Exception

            Debug.DisplayError(ex, "")
            InformUser.Exception(MultiLang.Translate("An error occurred while retrieving the Nameplate Info"), Nothing, "Error")
        End Try

    End Sub

    ''
    '' Control Historian form display with change in all asset list focus
    ''
    Private Sub historianBtn_Click(sender As Object, e As EventArgs) Handles historianBtn.Click
        Try
            Cursor = Cursors.WaitCursor
            ' The flag is raised only for this call: Finally sets it back to False even when
            ' showHistorian fails.
            _ui.activeSelection.historian.FromSiteCondition = True
            Dim ctrlAM As Object = _ui.getComponentRef("AssetManager")
            ctrlAM.methodinterface("showHistorian", Nothing)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            Cursor = Cursors.Default
            _ui.activeSelection.historian.FromSiteCondition = False
        End Try
    End Sub

    ''' <summary>
    ''' Value type, so ByVal parameters get their own copy and changes inside a callee do not reach
    ''' the caller. Example: Good 10, Observe 5, Caution 3, Severe 2 give a ranked total of 20.
    ''' Adding NotTested 6 and Unassigned 4 gives a full total of 30.
    ''' </summary>
    Public Structure HealthLevelCount
        'rank 2 is highest rank 5 is lowest
        Public Good As Integer
        Public Observe As Integer
        Public Caution As Integer
        Public Severe As Integer
        Public Unassigned As Integer
        Public NotTested As Integer
        Public Function TotalRankedAssetCount() As Integer
            Return Good + Observe + Caution + Severe
        End Function
        Public Function TotalAssetCount() As Integer
            Return TotalRankedAssetCount() + NotTested + Unassigned
        End Function
    End Structure

End Class
End Namespace
