' Fills a Word report's placeholders from application data and adjusts the C1 charts drawn for it.
' Image tags are routed by object name to chart or spread loaders, and text boxes are routed by
' type to field getters that write their result through a ByRef string. The chart helpers work on
' series labels: they style voltage lines, show or hide series and legend entries for a tag's
' legend option, and show or rename alarm lines by asset type. setRefObject must run first,
' because the agent field and alarm-line lookups read _refObjects and otherwise fail into their
' catch blocks.
Imports System.Drawing
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Partial Public Class ReportImageLoader
    Public _reloadfromdata As Boolean = True
    ''' <summary>
    ''' Supplies the current UI selection and the Pdo data access used by getAgentFieldValue and
    ''' hideChartAlarmLines.
    ''' </summary>
    Public _refObjects As ReferenceObjects

    Public Sub setRefObject(ByRef ref_objects As ReferenceObjects)
        _refObjects = ref_objects
    End Sub

    ''' <summary>
    ''' Matches object_name case-insensitively; names other than "chart" and "spread" leave the
    ''' result False, and template_image is passed on ByRef so a loader can replace the caller's
    ''' image.
    ''' </summary>
    Public Function LoadDataImageFromBelmeMexWordImageTag(ByRef template_image As System.Drawing.Image, ByVal word_image_tag As BelmeMexWordImageTag) As Boolean
        Dim return_value As Boolean
        ' Any exception from a loader is swallowed, so the caller only sees False.
        Try
            Select Case word_image_tag.object_name.ToLower
                Case "chart"
                    return_value = loadChartFromBelmeMexWordImageTag(template_image, word_image_tag, "", "")

                Case "spread"
                    return_value = LoadSpreadFromBelmeMexWordImageTag(template_image, word_image_tag, "", "")
                Case Else
            End Select
        Catch ex As Exception

        End Try

        Return return_value
    End Function

    ''' <summary>
    ''' The result goes back through word_text; test_date and unrecognised types leave word_text as
    ''' it came in.
    ''' </summary>
    Public Sub LoadTextBoxData(ByRef word_text As String, ByVal word_text_object As MicrosoftWordTextBoxObject)
        Select Case word_text_object.text_box_type
            Case textFieldType.nameplate
                getNameplateFieldValue(word_text, word_text_object)
            Case textFieldType.test
                getTestFieldValue(word_text, word_text_object)
            Case textFieldType.agent
                getAgentFieldValue(word_text, word_text_object)
            Case textFieldType.test_date
            Case textFieldType.message
                getMessageFieldValue(word_text, word_text_object)

            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Reads the column named by the box's tag from the first row of the agent list for the
    ''' currently selected agent; an unset _refObjects, an empty table or an unknown column all end
    ''' in the catch, which shows the error and writes fixed failure text.
    ''' </summary>
    Private Sub getAgentFieldValue(ByRef word_text As String, ByVal word_text_object As MicrosoftWordTextBoxObject)
        Dim ds_agent_list As New DataSet
        Dim agent_uuid As String
        Dim field_id As String = word_text_object.tag
        Try
            agent_uuid = _refObjects.UI.ActiveSelection.Agent.agent_uuid
            ds_agent_list = _refObjects.Pdo.getAgentList(, , agent_uuid)
            With ds_agent_list.Tables("q_belmemex_agent_list")
                word_text = .Rows(0).Item(field_id)
            End With
        Catch ex As Exception
            Debug.DisplayError(ex, "getAgentFieldValue in Report Image Loader Failed")
            word_text = "Failed To get agent info"
        End Try

    End Sub

    ''' <summary>
    ''' Unpacks the shapes a report object can take: a C1Chart alone, a 2-element array of chart and
    ''' dataset, or a 3-element array of flag, message and payload, where the payload is a chart or
    ''' a pair of spread or chart with a dataset.
    ''' </summary>
    Private Sub breakDownReportChartObject(ByRef incoming_report_object As Object, ByRef return_chart_object As C1.Win.C1Chart.C1Chart,
                                           ByRef return_object_dataset As DataSet, ByRef return_spread_object As Object,
                                           ByRef return_object_contains_message As Boolean, ByRef return_object_message_boolean As Boolean,
                                           ByRef return_object_message As String)
        ' Every output is reset first, so a shape that matches nothing returns Nothing, False and
        ' "".
        return_chart_object = Nothing
        return_spread_object = Nothing
        return_object_dataset = Nothing
        return_object_contains_message = False
        return_object_message_boolean = False
        return_object_message = ""
        If incoming_report_object.GetType.ToString.ToLower = "c1.win.c1chart.c1chart" Then
            return_chart_object = incoming_report_object
        Else
            ' Late-bound on Object, so this works for arrays, and an object without a length
            ' member throws to the caller.
            If incoming_report_object.length = 2 Then
                return_chart_object = incoming_report_object(0)
                return_object_dataset = incoming_report_object(1)
            Else
                If incoming_report_object.length = 3 Then
                    return_object_contains_message = True
                    return_object_message_boolean = incoming_report_object(0)
                    return_object_message = incoming_report_object(1)
                    ' A Nothing payload still reports the message and flag, with no chart or
                    ' spread.
                    If incoming_report_object(2) IsNot Nothing Then
                        If incoming_report_object(2).GetType.ToString.ToLower = "c1.win.c1chart.c1chart" Then
                            return_chart_object = incoming_report_object(2)
                        Else
                            ' The spread is recognised by its exact type name, and any other pair
                            ' is taken as a chart and a dataset.
                            If incoming_report_object(2)(0).GetType.ToString = "FarPoint.Win.Spread.FpSpread" Then
                                return_spread_object = incoming_report_object(2)(0)
                                return_object_dataset = incoming_report_object(2)(1)
                            Else
                                return_chart_object = incoming_report_object(2)(0)
                                return_object_dataset = incoming_report_object(2)(1)
                            End If
                        End If
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Styles series whose lowercased label starts with "v". For example, "V2-3" contains a dash,
    ''' so it gets pattern 3 and blue. "v 1" has no dash, so it gets pattern 1 and black. Other "v"
    ''' labels get a pattern but no colour.
    ''' </summary>
    Public Sub setChartLineType(ByRef incoming_chart As C1.Win.C1Chart.C1Chart)
        Try
            Dim current_series_collection As C1.Win.C1Chart.ChartDataSeriesCollection
            For group_cntr As Integer = 0 To incoming_chart.ChartGroups.Count - 1
                current_series_collection = incoming_chart.ChartGroups(group_cntr).ChartData.SeriesList
                For Each cserie As C1.Win.C1Chart.ChartDataSeries In current_series_collection
                    If cserie.Label.ToLower.StartsWith("v") Then
                        Dim cserieStyle As New C1.Win.C1Chart.ChartLineStyle
                        If cserie.Label.ToLower.Contains("-") Then
                            cserieStyle.Pattern = CType(3, LinePatternEnum)
                        Else
                            cserieStyle.Pattern = CType(1, LinePatternEnum)
                        End If
                        Select Case cserie.Label.ToLower
                            Case "v1", "v 1", "v1-2"
                                cserieStyle.Color = System.Drawing.Color.Black
                            Case "v2", "v 2", "v2-3"
                                cserieStyle.Color = System.Drawing.Color.Blue
                            Case "v3", "v 3", "v3-1"
                                cserieStyle.Color = System.Drawing.Color.Red
                        End Select
                        ' A fresh ChartLineStyle replaces the series' whole line style, not only
                        ' the pattern and colour.
                        cserie.LineStyle = cserieStyle
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' "-1" and "0" also leave the chart unchanged. For "1" to "12", only the matching series stay
    ''' visible with legend entries; for example, "7" keeps "v1" or "v 1". Any other value hides
    ''' every series.
    ''' </summary>
    Public Sub setChartVisibleLegendBasedOnImageTag(ByRef incoming_chart As C1.Win.C1Chart.C1Chart, Optional ByVal visible_legend_selection_option As String = "-1")
        Try
            ' "-2" is what BelmeMexWordImageTag stores for 8-part tags, so those charts are left
            ' untouched.
            If visible_legend_selection_option = "-2" Then Exit Sub
            If (Not visible_legend_selection_option = "-1") _
                And (Not visible_legend_selection_option = "0") Then

                Dim current_series_collection As C1.Win.C1Chart.ChartDataSeriesCollection
                For group_cntr As Integer = 0 To incoming_chart.ChartGroups.Count - 1
                    current_series_collection = incoming_chart.ChartGroups(group_cntr).ChartData.SeriesList
                    For Each cserie As C1.Win.C1Chart.ChartDataSeries In current_series_collection
                        ' Starts False, so every series the selected option does not match is
                        ' hidden.
                        Dim has_legend As Boolean = False
                        Select Case visible_legend_selection_option
                            Case "1"
                                ' Option "1" uses Contains rather than StartsWith, so any
                                ' dash-free label containing "v" counts.
                                If cserie.Label.ToLower.Contains("v") And Not cserie.Label.ToLower.Contains("-") Then
                                    has_legend = True
                                End If
                            Case "2"
                                If cserie.Label.ToLower.StartsWith("v") And cserie.Label.ToLower.Contains("-") Then
                                    has_legend = True
                                End If
                            Case "3"
                                If cserie.Label.ToLower.StartsWith("i") Then
                                    has_legend = True
                                End If
                            Case "4"
                                If cserie.Label.ToLower = "i 1" Or cserie.Label.ToLower = "i1" Then
                                    has_legend = True
                                End If
                            Case "5"
                                If cserie.Label.ToLower = "i 2" Or cserie.Label.ToLower = "i2" Then
                                    has_legend = True
                                End If
                            Case "6"
                                If cserie.Label.ToLower = "i 3" Or cserie.Label.ToLower = "i3" Then
                                    has_legend = True
                                End If
                            Case "7"
                                If cserie.Label.ToLower = "v 1" Or cserie.Label.ToLower = "v1" Then
                                    has_legend = True
                                End If
                            Case "8"
                                If cserie.Label.ToLower = "v 2" Or cserie.Label.ToLower = "v2" Then
                                    has_legend = True
                                End If
                            Case "9"
                                If cserie.Label.ToLower = "v 3" Or cserie.Label.ToLower = "v3" Then
                                    has_legend = True
                                End If
                            Case "10"
                                If cserie.Label.ToLower = "v1-2" Then
                                    has_legend = True
                                End If
                            Case "11"
                                If cserie.Label.ToLower = "v2-3" Then
                                    has_legend = True
                                End If
                            Case "12"
                                If cserie.Label.ToLower = "v3-1" Then
                                    has_legend = True
                                End If
                            Case Else

                        End Select
                        ' Series are only ever hidden here, never set to Show, so a matching
                        ' series keeps whatever display it already had.
                        If has_legend = False Then
                            cserie.Display = SeriesDisplayEnum.Hide
                        End If
                        cserie.LegendEntry = has_legend
                    Next
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Alarm, alert and blue lines are shown only when the asset's belmemex_as_type_id is "1". No
    ''' asset row means they stay hidden.
    ''' </summary>
    Public Sub hideChartAlarmLines(ByRef incoming_chart As C1.Win.C1Chart.C1Chart, ByVal asset_uuid As String, ByVal test_type_id As String)
        Dim current_series_collection As C1.Win.C1Chart.ChartDataSeriesCollection
        Dim ds_test_types As New DataSet
        Dim monitoring_location_is_tmon As Boolean = False
        Try
            ds_test_types = _refObjects.Pdo.getAssetsList("", asset_uuid)
            ' An empty asset table leaves monitoring_location_is_tmon False, so the lines are
            ' hidden.
            If ds_test_types.Tables(0).Rows.Count > 0 Then
                If ds_test_types.Tables(0).Rows(0).Item("belmemex_as_type_id").ToString = "1" Then
                    monitoring_location_is_tmon = True
                End If
            End If
            For group_cntr As Integer = 0 To incoming_chart.ChartGroups.Count - 1
                current_series_collection = incoming_chart.ChartGroups(group_cntr).ChartData.SeriesList
                For Each cserie As C1.Win.C1Chart.ChartDataSeries In current_series_collection
                    If cserie.Label.ToLower = "alarmline" Or cserie.Label.ToLower = "alertline" Or cserie.Label.ToLower = "blueline" Then
                        Dim series_name As String = cserie.Label
                        Select Case cserie.Label.ToLower
                            Case "alarmline"
                                series_name = "Severe (Horizontal)"
                            Case "alertline"
                                series_name = "Caution (Horizontal)"
                            Case "blueline"
                                series_name = "Observe (Horizontal)"
                        End Select
                        ' A failed rename keeps the old label, but series_name already holds the
                        ' new name, so the test type "11" check below still matches.
                        Try
                            cserie.Label = series_name
                        Catch ex As Exception

                        End Try
                        If monitoring_location_is_tmon = True Then
                            cserie.Display = SeriesDisplayEnum.Show
                        Else
                            cserie.Display = SeriesDisplayEnum.Hide
                        End If
                        cserie.LegendEntry = monitoring_location_is_tmon
                        ' For example, a "blueline" series with test_type_id "11" ends hidden with
                        ' no legend entry, even for a type "1" asset.
                        If test_type_id = "11" And series_name = "Observe (Horizontal)" Then
                            cserie.Display = SeriesDisplayEnum.Hide
                            cserie.LegendEntry = False
                        End If
                    End If
                    ' Checked after the rename, so renamed alarm series can never match here.
                    If cserie.Label.ToLower = "xlinemarker" Then
                        cserie.Display = SeriesDisplayEnum.Hide
                        cserie.LegendEntry = False
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Assigns through the function name, which acts as the return value, and passes width and
    ''' height through unchanged.
    ''' </summary>
    Public Function pixelSize(ByVal width As Integer, ByVal height As Integer) As Size
        pixelSize = New Size
        pixelSize.Width = width
        pixelSize.Height = height
    End Function


End Class
