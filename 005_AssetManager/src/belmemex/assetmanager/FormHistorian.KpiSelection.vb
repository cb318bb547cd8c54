#Region "Imports..."
Option Explicit On
Option Infer Off

Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq
Imports ScottPlot
Imports ScottPlot.Tooltips

#End Region
Namespace belmemex.assetmanager
Partial Public Class FormHistorian
    Inherits Global.belmemex.util.BelmemexForm

    ' Alarm threshold settings; fetched when alarm lines are shown and none are loaded yet.
#Region "KPI Relation Circular Dependencies"

    'KPI Relationship lookup: built from the formHistorian_KPIRelation config.
#End Region

    Private Enum DataMergeMode As Integer
        Replace = 0
        Prepend = 1
        Append = 2
    End Enum

    ''' <summary>
    ''' Handles when the KPI Value is changed, we can assume that the IDs must change.
    ''' </summary>
    Private Sub cboKPI_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboKPI.SelectedIndexChanged
        ' cboKPI.Text must be a key of kpiRelationshipDictionary, or the indexer throws before any
        ' state changes.
        selectedKPI = kpiRelationshipDictionary(cboKPI.Text)

        ' --- JSON-based lookup for Historian KPIs ---
        ' The mapping is read once from the formHistorian_KPIRelationJSON app setting. The row of the
        ' selected KPI gives its TEST_TYPE_ID, CHART_TYPE, MEASUREMENT_LABEL and MLOC_ID(s).
        If _kpiRelationJson Is Nothing Then
            ' Parsed only on the first selection and then cached, so later changes to the setting
            ' are not seen. A parse failure leaves the cache empty and is retried on the next
            ' selection.
            Dim rawJson As String = System.Configuration.ConfigurationManager.AppSettings("formHistorian_KPIRelationJSON")
            Dim configObj As JObject = JObject.Parse(rawJson)
            _kpiRelationJson = configObj("formHistorian_KPIRelation").ToObject(Of JArray)()
        End If
        Dim jsonData As JArray = _kpiRelationJson
        ' These defaults keep the current test type, chart type and label when no row matches.
        ' historianTestTypeID must hold an integer.
        Dim newTestTypeID As Integer = CInt(historianTestTypeID)
        ' -1 is kept when no MLOC is found.
        Dim newMlocID As Integer = -1
        Dim newChartType As String = If(cboChartType IsNot Nothing AndAlso cboChartType.SelectedItem IsNot Nothing, cboChartType.SelectedItem.ToString(), "Line")
        Dim newLabel As String = If(lblValueLabel IsNot Nothing, lblValueLabel.Text, "")

        For Each kpi As JObject In jsonData
            ' Compared as numbers, so "5" and "5.0" both match KPI 5.
            If CDbl(kpi("KPI_ID").ToString()) = selectedKPI Then
                newTestTypeID = Convert.ToInt32(kpi("TEST_TYPE_ID"))
                newChartType = kpi("CHART_TYPE").ToString()
                newLabel = kpi("MEASUREMENT_LABEL").ToString()

                ' Prefer MLOC_IDS_BY_SECTION if present.
                If kpi("MLOC_IDS_BY_SECTION") IsNot Nothing Then
                    ' A malformed section map is only logged, and the MLOC stays -1.
                    Try
                        Dim mlocBySection As JObject = kpi("MLOC_IDS_BY_SECTION").ToObject(Of JObject)()
                        Dim sectionKey As String = selectedSectionID.ToString()
                        If mlocBySection.ContainsKey(sectionKey) Then
                            Dim sectionArray As JArray = mlocBySection(sectionKey).ToObject(Of JArray)()
                            If sectionArray.Count > 0 Then
                                ' Only the first MLOC listed for the section is used.
                                newMlocID = Convert.ToInt32(sectionArray(0))
                            End If
                        End If
                    Catch ex As Exception
                        Debug.WriteLine("[Historian:Alarms] MLOC_IDS_BY_SECTION parse error for KPI=" & selectedKPI & " sect=" & selectedSectionID & ": " & ex.Message)
                    End Try
                ElseIf kpi("MLOC_ID") IsNot Nothing Then
                    newMlocID = Convert.ToInt32(kpi("MLOC_ID"))
                End If
                ' The first matching row wins, and later duplicates are ignored.
                Exit For
            End If
        Next

        historianTestTypeID = CStr(newTestTypeID)
        _ref.UI.activeSelection.historian.HistorianTestTypeID = newTestTypeID
        selectedMlocID = newMlocID
        lblValueLabel.Text = newLabel
        formsPlot1.Plot.Axes.Left.Label.Text = newLabel

        'Setting the chart type here must not trigger its own replot.
        _suppressChartTypeReplot = True
        If cboChartType IsNot Nothing Then
            cboChartType.SelectedItem = newChartType
        End If
        _suppressChartTypeReplot = False
        DropDownWidthCBOKPI()

        ' During first loading, nothing is fetched.
        If firstLoading = False Then
            ' Thresholds load once and are reused across KPI changes.
            If _showAlarmLines AndAlso (_alarmSettingsDS Is Nothing) Then
                FetchAlarmThresholds()
            End If
            FetchTicksRecent()
        End If
    End Sub

End Class
End Namespace
