' Assigns a severity rank and a display colour to measurement rows by testing their values against
' alert and alarm threshold rules held in settings DataSets. The batch entry points hand each
' AABatchData row to batchCalculation. That method either resolves an exception or overrange code
' through cached lookup lists, or runs three checks in turn: an absolute threshold check on the
' data value, the same check on the baseline value, and a percent-from-baseline check that may
' raise the data's rank. Rules come either from the asset settings alone, or from global settings
' that give kind, rank and colour while the asset settings give the threshold value. In every
' check the highest-ranked tripped rule wins, and rank 10 ends the scan early. The lookup lists
' load on first use through the pdo reference, so setpdoRef or the dataset setters must be called
' before any code lookup.
Imports belmemex.util

Namespace belmemex.alertalarm
''' <summary>
''' State is kept between calls: the three lookup DataSets are cached in public fields after their
''' first load and reused by every later lookup on the same instance. Settings columns are read by
''' name both in Item calls and inside the string filters, so renaming a settings column breaks the
''' filter text as well as the reads.
''' </summary>
Public Class AlertAlarm
    ''' <summary>
    ''' Rule kinds stored in the calc_type column and compared as Int32. Kinds 1, 2, 5 and 6 compare
    ''' the raw value with the threshold, while kinds 3, 4, 7 and 8 compare the percent change from
    ''' a baseline. The odd values are the "above" tests, and each check treats every other kind its
    ''' filter admits as a "below" test.
    ''' </summary>
    Enum calkType
        ALERT_ABOVE_THRESHOLD = 1
        ALERT_BELOW_THRESHOLD = 2
        ALERT_ABOVE_THRESHOLD_PERCENT = 3
        ALERT_BELOW_THRESHOLD_PERCENT = 4
        ALARM_ABOVE_THRESHOLD = 5
        ALARM_BELOW_THRESHOLD = 6
        ALARM_ABOVE_THRESHOLD_PERCENT = 7
        ALARM_BELOW_THRESHOLD_PERCENT = 8
    End Enum
    ''' <summary>
    ''' pdo, ui and report are untyped, so any call made on them is late bound and resolved only at
    ''' run time; pdo supplies the three lookup lists in VerifyDatasetsExist.
    ''' </summary>
    Private pdo
    Private ui
    Private report

    ''' <summary>
    ''' Asset-only form: every AABatchData row is evaluated in place against the asset settings
    ''' alone, because Nothing is passed for the global settings. Rows are changed directly, so the
    ''' caller reads the results from the same DataSet it passed in.
    ''' </summary>
    Public Sub calcAABatch(ByRef aa_batch_data_dataset As DataSet, ByRef asset_aa_settings_dataset As DataSet)
        Dim aa_batch_data_datarow As DataRow
        For Each aa_batch_data_datarow In aa_batch_data_dataset.Tables("AABatchData").Rows
            Me.batchCalculation(aa_batch_data_datarow, asset_aa_settings_dataset, Nothing)
        Next
    End Sub

    ''' <summary>
    ''' With no section id, every AABatchData row is evaluated against the full global settings.
    ''' With a section id, both the global settings and the batch rows are narrowed to that section
    ''' first, so rows of other sections are left untouched. The id is written into the filter text
    ''' between quotes.
    ''' </summary>
    Public Sub calcAABatch(ByRef calc_aa_dataset As DataSet, ByRef asset_aa_settings_dataset As DataSet, ByRef global_aa_settings_dataset As DataSet, Optional ByVal belmemex_as_sect_id As String = "", Optional ByVal use_for_xml_export As Boolean = False)
        If belmemex_as_sect_id = "" Then
            Dim aa_batch_data_datarow As DataRow
            For Each aa_batch_data_datarow In calc_aa_dataset.Tables("AABatchData").Rows
                Me.batchCalculation(aa_batch_data_datarow, asset_aa_settings_dataset, global_aa_settings_dataset, use_for_xml_export)
            Next
        Else
            Dim current_sect_global_aa_settings_dataset As DataSet
            ' The filtered copy of the global settings' first table becomes the settings for this
            ' section, so global rules that belong to other sections cannot trip these rows.
            current_sect_global_aa_settings_dataset = General.copySelectionToNewDataset(global_aa_settings_dataset.Tables(0), "belmemex_as_sect_id = '" & belmemex_as_sect_id & "'", global_aa_settings_dataset.DataSetName)

            ' DataTable.Select returns the table's own rows, so the changes batchCalculation makes
            ' to them land in calc_aa_dataset.
            Dim sub_aa_batch_data_rows() As DataRow = calc_aa_dataset.Tables("AABatchData").Select("belmemex_as_sect_id = '" & belmemex_as_sect_id & "'")
            Dim aa_batch_data_datarow As DataRow
            For Each aa_batch_data_datarow In sub_aa_batch_data_rows
                Me.batchCalculation(aa_batch_data_datarow, asset_aa_settings_dataset, current_sect_global_aa_settings_dataset)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Evaluates one batch row and writes every result back into it. A data_status of 1 or 2
    ''' short-cuts to a lookup and leaves severity_rank null. Any other status runs the absolute
    ''' check on data_value, then the absolute check on baseline_value into the baseline_ columns,
    ''' then the percent check, which can only raise the data's rank. When global settings are
    ''' given, the global overload of every check is used.
    ''' </summary>
    Private Sub batchCalculation(ByRef aa_batch_data_datarow As DataRow, ByRef asset_aa_settings_dataset As DataSet, Optional ByRef global_aa_settings_dataset As DataSet = Nothing, Optional ByVal use_for_xml_export As Boolean = False)
        Dim lc_color As String = ""
        Dim severity As Integer

        ' Status 1 rows are resolved through the exception list and status 2 rows through the
        ' overrange list, with data_value used as the id. Neither gets a rank, because the value
        ' is never tested against thresholds.
        Select Case CInt(aa_batch_data_datarow.Item("data_status"))
            Case 1
                ' display_color is passed ByRef through the row's Item property, so Visual Basic
                ' copies the value back into the row after the call; lookupException changes it to
                ' white only when the id is found.
                Dim lookupReturn As String = Me.lookupException(CStr(aa_batch_data_datarow.Item("data_value")), aa_batch_data_datarow.Item("display_color"))
                aa_batch_data_datarow.Item("display_label") = lookupReturn
                aa_batch_data_datarow.Item("severity_rank") = DBNull.Value
            Case 2
                ' The returned array holds label, colour and a numeric value in that order; only
                ' the first two are stored in the row.
                Dim lookupReturn() As String = Me.lookupOverange(CStr(aa_batch_data_datarow.Item("data_value")), aa_batch_data_datarow.Item("data_status"), use_for_xml_export)
                aa_batch_data_datarow.Item("display_label") = lookupReturn(0)
                aa_batch_data_datarow.Item("display_color") = lookupReturn(1)
                aa_batch_data_datarow.Item("severity_rank") = DBNull.Value
            Case Else
                If global_aa_settings_dataset Is Nothing Then
                    ' The absolute check writes severity_rank and display_color only when a rule
                    ' trips, so when nothing trips the row keeps whatever it came in with.
                    Me.CalaTestHistoryAAByMlocBatch(False, aa_batch_data_datarow, asset_aa_settings_dataset, CLng(aa_batch_data_datarow.Item("belmemex_mloc_id")))
                Else
                    Me.CalaTestHistoryAAByMlocBatch(False, aa_batch_data_datarow, asset_aa_settings_dataset, CLng(aa_batch_data_datarow.Item("belmemex_mloc_id")), global_aa_settings_dataset)
                End If

                ' A null rank here means no rule tripped and none was supplied; it is set to "0"
                ' so the comparison with the percent result further down has a value to work with.
                If aa_batch_data_datarow.Item("severity_rank") Is DBNull.Value Then
                    aa_batch_data_datarow.Item("severity_rank") = "0"
                End If

                ' Without a baseline there is nothing more to evaluate, and the row keeps the rank
                ' from the absolute check.
                If aa_batch_data_datarow.Item("baseline_value") Is DBNull.Value Then
                    Return
                End If

                ' The baseline carries its own status. Statuses 1 and 2 are looked up the same way
                ' as the data value and end the evaluation, so no percent check is ever made
                ' against a baseline that is an exception or overrange id.
                Select Case CInt(aa_batch_data_datarow.Item("baseline_status"))
                    Case 1
                        Dim lookupReturn As String = Me.lookupException(CStr(aa_batch_data_datarow.Item("baseline_value")), aa_batch_data_datarow.Item("baseline_display_color"))
                        aa_batch_data_datarow.Item("baseline_display_label") = lookupReturn
                        aa_batch_data_datarow.Item("baseline_severity_rank") = DBNull.Value
                        Return
                    Case 2
                        Dim lookupReturn() As String = Me.lookupOverange(CStr(aa_batch_data_datarow.Item("baseline_value")), aa_batch_data_datarow.Item("baseline_status"), use_for_xml_export)
                        aa_batch_data_datarow.Item("baseline_display_label") = lookupReturn(0)
                        aa_batch_data_datarow.Item("baseline_display_color") = lookupReturn(1)
                        aa_batch_data_datarow.Item("baseline_severity_rank") = DBNull.Value
                        Return
                End Select

                ' Second pass over the absolute rules, this time testing baseline_value and
                ' writing into baseline_severity_rank and baseline_display_color rather than the
                ' data columns.
                If global_aa_settings_dataset Is Nothing Then
                    Me.CalaTestHistoryAAByMlocBatch(True, aa_batch_data_datarow, asset_aa_settings_dataset, CLng(aa_batch_data_datarow.Item("belmemex_mloc_id")))
                Else
                    Me.CalaTestHistoryAAByMlocBatch(True, aa_batch_data_datarow, asset_aa_settings_dataset, CLng(aa_batch_data_datarow.Item("belmemex_mloc_id")), global_aa_settings_dataset)
                End If

                If aa_batch_data_datarow.Item("baseline_severity_rank") Is DBNull.Value Then
                    aa_batch_data_datarow.Item("baseline_severity_rank") = "0"
                End If

                ' A baseline of 0 counts as no baseline and avoids the division in the percent check.
                If CSng(aa_batch_data_datarow.Item("baseline_value")) = 0 Then Return

                ' Percent check of data_value against baseline_value. lc_color starts empty and is
                ' filled only when a rule trips, which is also the only case in which severity can
                ' exceed the row's current rank.
                If global_aa_settings_dataset Is Nothing Then
                    severity = Me.CalcBaselineValueAA(CInt(aa_batch_data_datarow.Item("belmemex_mloc_id")), asset_aa_settings_dataset, lc_color, CSng(aa_batch_data_datarow.Item("data_value")), CSng(aa_batch_data_datarow.Item("baseline_value")))
                Else
                    severity = Me.CalcBaselineValueAA(CInt(aa_batch_data_datarow.Item("belmemex_mloc_id")), asset_aa_settings_dataset, lc_color, CSng(aa_batch_data_datarow.Item("data_value")), CSng(aa_batch_data_datarow.Item("baseline_value")), global_aa_settings_dataset)
                End If

                ' The row's rank may be the string "0" set above, so this comparison is late
                ' bound. Example: an absolute rank 3 and a percent rank 7 give 7 with the percent
                ' rule's colour, while a percent rank of 3 against an absolute 3 keeps the
                ' absolute colour.
                If severity > aa_batch_data_datarow.Item("severity_rank") Then
                    aa_batch_data_datarow.Item("severity_rank") = severity
                    aa_batch_data_datarow.Item("display_color") = lc_color
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Returns the DataSet built by BelmemexDataset.GetAlarmDataset. Any failure is replaced by a
    ''' new Exception with a fixed message, and the original exception is not attached as its inner
    ''' exception.
    ''' </summary>
    Public Function getCalcAATemplate() As DataSet
        Dim aa_data As New DataSet
        Try
            'DatasetAlertAlarm.xsd is an empty xml schema definition. Use for adapter usage with expression column values.
            aa_data = Global.belmemex.util.BelmemexDataset.GetAlarmDataset()
        Catch ex As Exception
            Throw New Exception("An exception has occurred...Unable to load DatasetAlertAlarm.xsd")
        End Try
        Return aa_data
    End Function

    ''' <summary>
    ''' Asset-only absolute check: threshold, rank and colour all come from this location's asset
    ''' rows, and rows with a null value are dropped by the filter. is_baseline decides whether
    ''' baseline_value or data_value is tested, and which pair of row columns receives the result.
    ''' Nothing is written when no rule trips.
    ''' </summary>
    Public Sub CalaTestHistoryAAByMlocBatch(ByVal is_baseline As Boolean, ByRef aa_batch_data_datarow As DataRow, ByVal asset_aa_settings_dataset As DataSet, ByVal belmemex_mloc_id As Long)
        Dim aa_settings_rows() As DataRow = asset_aa_settings_dataset.Tables(0).Select(" (belmemex_mloc_id = " & CStr(belmemex_mloc_id) &
                                                                                       ") AND (calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_BELOW_THRESHOLD)) &
                                                                                       " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_BELOW_THRESHOLD)) &
                                                                                       " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD)) &
                                                                                       " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD)) & ") AND (value Is Not Null)")
        Dim severity As Byte
        Dim lc_color As String = ""
        Dim i As Integer

        ' A location with no absolute rules leaves the row exactly as it was.
        If aa_settings_rows.Length = 0 Then Return

        Dim value_to_test As Double
        If is_baseline Then
            value_to_test = CDbl(aa_batch_data_datarow.Item("baseline_value"))
        Else
            value_to_test = CDbl(aa_batch_data_datarow.Item("data_value"))
        End If

        ' A rule is tested only if it outranks the best tripped rank so far, so the result is the
        ' highest tripped rank whatever the row order. Example with value 90 and rules "rank 3
        ' above 50" and "rank 7 above 80": in that order 3 trips, then 7 trips and wins. In
        ' reverse order 7 trips and 3 is skipped. With value 60, only rank 3 trips.
        For i = 0 To aa_settings_rows.Length - 1
            If aa_settings_rows(i).Item("severity_rank") > severity Then
                Dim value_saved_in_settings As Double = CDbl(Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(aa_settings_rows(i).Item("value")))
                Dim b_trip_test As Boolean = False
                ' Above kinds trip on a strictly greater value and every other kind in the filter
                ' on a strictly smaller one, so a value equal to its threshold never trips.
                If aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD) Or aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD) Then
                    If value_to_test > value_saved_in_settings Then b_trip_test = True
                Else
                    If value_to_test < value_saved_in_settings Then b_trip_test = True
                End If
                If b_trip_test Then
                    severity = aa_settings_rows(i).Item("severity_rank")
                    lc_color = aa_settings_rows(i).Item("lc_color_code")
                    ' Rank 10 is taken as the top rank: once it trips no later rule can replace
                    ' it, so the scan stops.
                    If severity = 10 Then Exit For
                End If
            End If
        Next

        ' severity is a Byte that starts at 0, so 0 means nothing tripped, and the row's existing
        ' rank and colour stay as they were.
        If severity > 0 Then
            If is_baseline Then
                aa_batch_data_datarow.Item("baseline_severity_rank") = severity
                aa_batch_data_datarow.Item("baseline_display_color") = lc_color
            Else
                aa_batch_data_datarow.Item("severity_rank") = severity
                aa_batch_data_datarow.Item("display_color") = lc_color
            End If
        End If
    End Sub

    ''' <summary>
    ''' Which rules apply, and each rule's rank and colour, come from the global settings rows. The
    ''' threshold value comes from the asset settings row with the same calc_type_id and
    ''' belmemex_mloc_id. A global rule with no matching asset row is skipped.
    ''' </summary>
    Public Sub CalaTestHistoryAAByMlocBatch(ByVal is_baseline As Boolean, ByRef aa_batch_data_datarow As DataRow, ByVal asset_aa_settings_dataset As DataSet, ByVal belmemex_mloc_id As Long, ByRef global_aa_settings_dataset As DataSet)
        ' The filter has no "value Is Not Null" test because the threshold is read from the
        ' matching asset row, not from the global row.
        Dim aa_settings_rows() As DataRow = global_aa_settings_dataset.Tables(0).Select(" (belmemex_mloc_id = " & CStr(belmemex_mloc_id) &
                                                                                        ") AND (calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_BELOW_THRESHOLD)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_BELOW_THRESHOLD)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD)) & ")")
        Dim severity As Byte
        Dim lc_color As String = ""
        Dim i As Integer

        If aa_settings_rows.Length = 0 Then Return

        Dim value_to_test As Double
        If is_baseline Then
            value_to_test = CDbl(aa_batch_data_datarow.Item("baseline_value"))
        Else
            value_to_test = CDbl(aa_batch_data_datarow.Item("data_value"))
        End If


        For i = 0 To aa_settings_rows.Length - 1
            Dim asset_aa_settings_rows() As DataRow
            ' With an asset DataSet that has no tables no threshold can be found, so the loop ends
            ' and nothing is written.
            If asset_aa_settings_dataset.Tables.Count > 0 Then
                ' Only the first matching asset row's value is used, even when several rows share
                ' the same calc_type_id and location.
                asset_aa_settings_rows = asset_aa_settings_dataset.Tables(0).Select("calc_type_id ='" & aa_settings_rows(i).Item("calc_type") & "' and belmemex_mloc_id ='" & aa_settings_rows(i).Item("belmemex_mloc_id") & "'")
            Else
                Exit For
            End If

            If aa_settings_rows(i).Item("severity_rank") > severity And asset_aa_settings_rows.Length > 0 Then
                Dim b_trip_test As Boolean = False
                Dim value_saved_in_settings As Double
                ' Any exception while reading, parsing or comparing, such as a threshold that does
                ' not convert to a number, is swallowed; that rule is skipped and the scan goes on
                ' with the next one.
                Try
                    value_saved_in_settings = CDbl(Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(asset_aa_settings_rows(0).Item("value")))
                    If aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD) Or aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD) Then
                        If value_to_test > value_saved_in_settings Then b_trip_test = True
                    Else
                        If value_to_test < value_saved_in_settings Then b_trip_test = True
                    End If

                    If b_trip_test Then
                        severity = aa_settings_rows(i).Item("severity_rank")
                        lc_color = aa_settings_rows(i).Item("lc_color_code")
                        If severity = 10 Then Exit For
                    End If
                Catch ex As Exception

                End Try
            End If
        Next

        ' Same write-back rule as the asset-only overload: results are stored only when some rule
        ' tripped.
        If severity > 0 Then
            If is_baseline Then
                aa_batch_data_datarow.Item("baseline_severity_rank") = severity
                aa_batch_data_datarow.Item("baseline_display_color") = lc_color
            Else
                aa_batch_data_datarow.Item("severity_rank") = severity
                aa_batch_data_datarow.Item("display_color") = lc_color
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lookup lists for overrange, exception and text ids. Each is Nothing until it is loaded by
    ''' VerifyDatasetsExist or set through its setter; every lookup reads its first table.
    ''' </summary>
    Public mOverRangeDataSet As DataSet = Nothing
    Public mExceptionDataSet As DataSet = Nothing
    Public mTextDataSet As DataSet = Nothing
    ''' <summary>
    ''' Loads each missing list through pdo on first use. pdo must have been set with setpdoRef
    ''' beforehand, unless all three lists were supplied through the setters. Because the calls are
    ''' late bound, a missing member surfaces only at run time.
    ''' </summary>
    Private Sub VerifyDatasetsExist()
        If mOverRangeDataSet Is Nothing Then
            mOverRangeDataSet = pdo.getMlocOverRangeList()
        End If
        If mExceptionDataSet Is Nothing Then
            mExceptionDataSet = pdo.getMlocExceptionList()
        End If
        If mTextDataSet Is Nothing Then
            mTextDataSet = pdo.getMlocTextList()
        End If
    End Sub

    ''' <summary>
    ''' Looks up an overrange id and returns three elements: display label, display colour, and
    ''' either plot_value (when use_plot_value is True) or ovr_value. An unknown id gives Nothing in
    ''' all three.
    ''' </summary>
    Public Function lookupOverange(ByVal data_val As String, ByVal status As Integer, Optional ByVal use_plot_value As Boolean = False) As String()
        ' The declared upper bound is 2, so the array has three elements.
        Dim testvalue(2) As String

        VerifyDatasetsExist()

        ' Only the first matching row is read if the list holds the id more than once.
        Dim Overrange_LookupString As String = String.Format("belmemex_mloc_ovr_id='{0}'", data_val)
        Dim Overrange_Lookup_datarows() As DataRow = mOverRangeDataSet.Tables(0).Select(Overrange_LookupString)
        If Overrange_Lookup_datarows.Length > 0 Then
            testvalue(0) = Overrange_Lookup_datarows(0).Item("display")
            testvalue(1) = Overrange_Lookup_datarows(0).Item("display_color")
            If use_plot_value Then
                testvalue(2) = Overrange_Lookup_datarows(0).Item("plot_value")
            Else
                testvalue(2) = Overrange_Lookup_datarows(0).Item("ovr_value")
            End If
        Else
            testvalue(0) = Nothing
            testvalue(1) = Nothing
            testvalue(2) = Nothing
        End If

        Return testvalue

    End Function

    ''' <summary>
    ''' Returns the display text of an exception id and, only when the id is found, sets the
    ''' caller's colour to white. An unknown id returns the word "Exception" and leaves the colour
    ''' as it was.
    ''' </summary>
    Public Function lookupException(ByVal data_val As String, ByRef display_color As String) As String
        Dim testvalue As String = "Exception"
        VerifyDatasetsExist()
        Dim Exception_data_rows() As DataRow = mExceptionDataSet.Tables(0).Select("belmemex_exc_id='" & data_val & "'")
        If Exception_data_rows.Length > 0 Then
            display_color = "255,255,255" ' white background 
            testvalue = Exception_data_rows(0).Item("display")
        End If
        Return testvalue
    End Function

    ''' <summary>
    ''' Returns the display text for a text id, or an empty string when it is not found. The colour
    ''' is set to white first and replaced by the row's display_color only when the list has that
    ''' column and the value is not empty, so callers get white unless the row supplies a colour.
    ''' </summary>
    Public Function lookupText(ByVal data_val As String, ByRef display_color As String) As String
        VerifyDatasetsExist()
        Dim testvalue As String = ""
        display_color = "255,255,255" ' white background 

        Dim findString As String = "belmemex_test_text_id='" & data_val & "'"
        Dim text_data_rows() As DataRow = mTextDataSet.Tables(0).Select(findString)
        If text_data_rows.Length > 0 Then
            If mTextDataSet.Tables(0).Columns.Contains("display_color") Then

                If (text_data_rows(0).Item("display_color") Is Nothing) Then
                    display_color = "255,255,255"
                ElseIf (text_data_rows(0).Item("display_color") = "") Then
                    display_color = "255,255,255"
                Else
                    display_color = text_data_rows(0).Item("display_color")
                End If

            End If
            testvalue = text_data_rows(0).Item("display")
        End If
        Return testvalue
    End Function

    ''' <summary>
    ''' These setters take Object and store it directly. Setting a list replaces any cached one, so
    ''' later lookups use the supplied DataSet instead of loading through pdo.
    ''' </summary>
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            report = value
        End Set
    End Property

    Public WriteOnly Property setOverRangeDataSet() As Object
        Set(ByVal value As Object)
            mOverRangeDataSet = value
        End Set
    End Property

    Public WriteOnly Property setExceptionDataSet() As Object
        Set(ByVal value As Object)
            mExceptionDataSet = value
        End Set
    End Property

    Public WriteOnly Property setTextDataSet() As Object
        Set(ByVal value As Object)
            mTextDataSet = value
        End Set
    End Property

    ''' <summary>
    ''' assemblyLocation is Shared, so setting it through any instance changes it for every
    ''' instance.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Shared assemblyLocation As String
    ''' <summary>
    ''' Must be called before any lookup that has to load a list, since VerifyDatasetsExist calls
    ''' through this reference.
    ''' </summary>
    Sub setpdoRef(ByRef pdo)
        Me.pdo = pdo
    End Sub
    Sub setUiRef(ByRef UI_obj)
        Me.ui = UI_obj
    End Sub


    ''' <summary>
    ''' Single-value form that returns a rank instead of writing a row. The absolute check runs
    ''' first, and its result stands unless the percent check finds a higher rank. A baseline of 0
    ''' (the default) or an absolute rank of 10 skips the percent check, which also keeps it from
    ''' dividing by zero. color comes back white when nothing trips, because CalcActualValueAA sets
    ''' white before testing.
    ''' </summary>
    Public Function CalcAAByMloc(ByVal belmemex_mloc_id As Integer, ByVal asset_aa_settings_dataset As DataSet, ByRef color As String, ByVal actual_value As Single, Optional ByVal baseline_value As Single = 0) As Byte
        CalcAAByMloc = 0

        Dim lc_color As String = ""
        Dim severity As Byte = Me.CalcActualValueAA(belmemex_mloc_id, asset_aa_settings_dataset, lc_color, actual_value)

        CalcAAByMloc = severity
        color = lc_color

        If baseline_value = 0 Or severity = 10 Then Exit Function


        ' lc_color is reused, and CalcBaselineValueAA writes it only when a rule trips. A higher
        ' baseline rank means one did, so the colour copied below belongs to that rule.
        Dim severity_baseline As Byte = Me.CalcBaselineValueAA(belmemex_mloc_id, asset_aa_settings_dataset, lc_color, actual_value, baseline_value)

        If severity_baseline > severity Then
            CalcAAByMloc = severity_baseline
            color = lc_color
        End If
    End Function

    ''' <summary>
    ''' Percent check against this location's asset rules. Example: with baseline 50 and actual 60,
    ''' percent_change is 20 and percent_change_neg is -20, so an "above" rule at 15 trips and a
    ''' "below" rule at 15 does not. With actual 40 the signs swap and only the "below" rule trips.
    ''' color is written only when a rule trips, and callers keep baseline_value nonzero because
    ''' both changes divide by it.
    ''' </summary>
    Private Function CalcBaselineValueAA(ByVal belmemex_mloc_id As Integer, ByVal asset_aa_settings_dataset As DataSet, ByRef color As String, ByVal actual_value As Single, ByVal baseline_value As Single) As Byte
        Dim aa_settings_rows() As DataRow = asset_aa_settings_dataset.Tables(0).Select(" (belmemex_mloc_id = " & CStr(belmemex_mloc_id) &
                                                                                        ") AND (calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD_PERCENT)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_BELOW_THRESHOLD_PERCENT)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD_PERCENT)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_BELOW_THRESHOLD_PERCENT)) &
                                                                                        ") AND (value Is Not Null)")
        If aa_settings_rows.Length = 0 Then Return 0

        ' Both directions are computed once before the scan. A "below" rule compares the drop as a
        ' positive percent, so its threshold is stored as a positive number too.
        Dim percent_change As Double = ((actual_value - baseline_value) / baseline_value) * 100
        Dim percent_change_neg As Double = ((baseline_value - actual_value) / baseline_value) * 100
        Dim severity As Byte
        Dim i As Integer
        For i = 0 To aa_settings_rows.Length - 1

            ' Same rank-ordered scan as the absolute checks: a rule is tested only if it outranks
            ' the best tripped rule, and rank 10 ends the scan.
            If aa_settings_rows(i).Item("severity_rank") > severity Then

                If aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD_PERCENT) Or aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD_PERCENT) Then
                    Dim value_saved_in_settings As Double = CDbl(Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(aa_settings_rows(i).Item("value")))
                    If percent_change > value_saved_in_settings Then
                        severity = aa_settings_rows(i).Item("severity_rank")
                        color = aa_settings_rows(i).Item("lc_color_code")
                        If severity = 10 Then Exit For
                    End If
                Else
                    Dim value_saved_in_settings As Double = CDbl(Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(aa_settings_rows(i).Item("value")))
                    If percent_change_neg > value_saved_in_settings Then
                        severity = aa_settings_rows(i).Item("severity_rank")
                        color = aa_settings_rows(i).Item("lc_color_code")
                        If severity = 10 Then Exit For
                    End If
                End If
            End If
        Next
        Return severity
    End Function
    ''' <summary>
    ''' Global percent check: kind, rank and colour come from the global rules, and the percent
    ''' threshold comes from the asset row with the same calc_type_id and location. An asset DataSet
    ''' with no tables returns 0 without testing anything, and a rule whose threshold fails to parse
    ''' is skipped by the empty Catch.
    ''' </summary>
    Private Function CalcBaselineValueAA(ByVal belmemex_mloc_id As Integer, ByVal asset_aa_settings_dataset As DataSet, ByRef color As String, ByVal actual_value As Single, ByVal baseline_value As Single, ByRef global_aa_settings_dataset As DataSet) As Byte
        Dim aa_settings_rows() As DataRow = global_aa_settings_dataset.Tables(0).Select(" (belmemex_mloc_id = " & CStr(belmemex_mloc_id) &
                                                                                        ") AND (calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD_PERCENT)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_BELOW_THRESHOLD_PERCENT)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD_PERCENT)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_BELOW_THRESHOLD_PERCENT)) & ")")

        If aa_settings_rows.Length = 0 Then Return 0

        Dim percent_change As Double = ((actual_value - baseline_value) / baseline_value) * 100
        Dim percent_change_neg As Double = ((baseline_value - actual_value) / baseline_value) * 100
        Dim severity As Byte
        Dim i As Integer
        For i = 0 To aa_settings_rows.Length - 1
            Dim asset_aa_settings_rows() As DataRow
            If asset_aa_settings_dataset.Tables.Count > 0 Then
                asset_aa_settings_rows = asset_aa_settings_dataset.Tables(0).Select("calc_type_id ='" & aa_settings_rows(i).Item("calc_type") & "' and belmemex_mloc_id ='" & aa_settings_rows(i).Item("belmemex_mloc_id") & "'")
            Else
                Exit For
            End If
            If aa_settings_rows(i).Item("severity_rank") > severity And asset_aa_settings_rows.Length > 0 Then
                Try

                    Dim value_saved_in_settings As Double
                    Dim b_trip_test As Boolean = False
                    value_saved_in_settings = CDbl(Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(asset_aa_settings_rows(0).Item("value")))
                    If aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD_PERCENT) Or aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD_PERCENT) Then
                        If percent_change > value_saved_in_settings Then b_trip_test = True
                    Else
                        If percent_change_neg > value_saved_in_settings Then b_trip_test = True
                    End If
                    If b_trip_test Then
                        severity = aa_settings_rows(i).Item("severity_rank")
                        color = aa_settings_rows(i).Item("lc_color_code")
                        If severity = 10 Then Exit For
                    End If
                Catch ex As Exception

                End Try

            End If
        Next
        Return severity
    End Function

    ''' <summary>
    ''' Absolute check for a single value. color is reset to white before any test, so the caller
    ''' gets white when no rule trips or the location has no rules. The threshold is converted to
    ''' Single here, matching the Single value under test.
    ''' </summary>
    Private Function CalcActualValueAA(ByVal belmemex_mloc_id As Integer, ByVal asset_aa_settings_dataset As DataSet, ByRef color As String, ByVal actual_value As Single) As Byte
        Dim aa_settings_rows() As DataRow = asset_aa_settings_dataset.Tables(0).Select(" (belmemex_mloc_id = " & CStr(belmemex_mloc_id) &
                                                                                        ") AND (calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_BELOW_THRESHOLD)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_BELOW_THRESHOLD)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD)) & ") AND (value Is Not Null)")
        color = "255,255,255"
        If aa_settings_rows.Length = 0 Then Return 0

        Dim severity As Byte

        Dim i As Integer
        For i = 0 To aa_settings_rows.Length - 1
            If aa_settings_rows(i).Item("severity_rank") > severity Then
                Dim value_saved_in_settings As Single = CSng(Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(aa_settings_rows(i).Item("value")))
                Dim b_trip_test As Boolean = False
                If aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD) Or aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD) Then
                    If actual_value > value_saved_in_settings Then b_trip_test = True
                Else
                    If actual_value < value_saved_in_settings Then b_trip_test = True
                End If
                If b_trip_test Then
                    severity = aa_settings_rows(i).Item("severity_rank")
                    color = aa_settings_rows(i).Item("lc_color_code")
                    If severity = 10 Then Exit For
                End If
            End If
        Next
        Return severity
    End Function

    ''' <summary>
    ''' display_color is defaulted to white because it is passed ByRef and CalcBaselineValueAA
    ''' writes it only when a rule trips. Unless the baseline is 0, severity_rank is overwritten, with 0 when nothing
    ''' trips.
    ''' </summary>
    Sub CalculateBaseline(ByVal asset_aa_settings_dataset As DataSet, ByVal belmemex_mloc_id As Long, ByVal base_value As String, ByRef incoming_row As DataRow, Optional ByRef global_aa_settings_dataset As DataSet = Nothing)
        If incoming_row("display_color") Is DBNull.Value Then incoming_row("display_color") = "255,255,255"
        ' A baseline of 0 counts as no baseline: the percent check, which divides by it, is skipped.
        If CSng(base_value) = 0 Then Return

        ' base_value and the row's Data_Value are converted to Single by Visual Basic's implicit
        ' conversion, which follows the current culture. The row's display_color is passed ByRef
        ' and copied back after the call.
        If global_aa_settings_dataset Is Nothing Then
            incoming_row("severity_rank") = Me.CalcBaselineValueAA(CInt(belmemex_mloc_id), asset_aa_settings_dataset, incoming_row("display_color"), incoming_row("Data_Value"), base_value)
        Else
            incoming_row("severity_rank") = Me.CalcBaselineValueAA(CInt(belmemex_mloc_id), asset_aa_settings_dataset, incoming_row("display_color"), incoming_row("Data_Value"), base_value, global_aa_settings_dataset)
        End If
    End Sub

    ''' <summary>
    ''' Asset-only absolute check of one row's Data_Value. It uses the same rank-ordered scan as the
    ''' batch overloads and writes severity_rank and display_color only when a rule trips.
    ''' </summary>
    Sub CalaTestHistoryAAByMloc(ByRef incoming_row As DataRow, ByVal asset_aa_settings_dataset As DataSet, ByVal belmemex_mloc_id As Long)
        Dim aa_settings_rows() As DataRow = asset_aa_settings_dataset.Tables(0).Select(" (belmemex_mloc_id = " & CStr(belmemex_mloc_id) &
                                                                                       ") AND (calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_BELOW_THRESHOLD)) &
                                                                                       " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_BELOW_THRESHOLD)) &
                                                                                       " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD)) &
                                                                                       " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD)) & ") AND (value Is Not Null)")
        Dim severity As Byte
        Dim lc_color As String = ""
        Dim i As Integer

        If aa_settings_rows.Length = 0 Then Return

        Dim value_to_test As Double = CDbl(incoming_row("Data_Value"))

        For i = 0 To aa_settings_rows.Length - 1
            If aa_settings_rows(i).Item("severity_rank") > severity Then
                Dim value_saved_in_settings As Double = CDbl(Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(aa_settings_rows(i).Item("value")))
                Dim b_trip_test As Boolean = False
                If aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD) Or aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD) Then
                    If value_to_test > value_saved_in_settings Then b_trip_test = True
                Else
                    If value_to_test < value_saved_in_settings Then b_trip_test = True
                End If
                If b_trip_test Then
                    severity = aa_settings_rows(i).Item("severity_rank")
                    lc_color = aa_settings_rows(i).Item("lc_color_code")
                    If severity = 10 Then Exit For
                End If
            End If
        Next

        If severity > 0 Then
            incoming_row("severity_rank") = severity
            incoming_row("display_color") = lc_color
        End If
    End Sub

    ''' <summary>
    ''' Global form of the absolute check. When no rule names this location directly, it falls back
    ''' to rules whose comma-separated additional_belmemex_mloc_id lists the id. If there is still none, the row
    ''' is left unchanged.
    ''' </summary>
    Sub CalaTestHistoryAAByMloc(ByRef incoming_row As DataRow, ByVal asset_aa_settings_dataset As DataSet, ByVal belmemex_mloc_id As Long, ByRef global_aa_settings_dataset As DataSet)
        Dim aa_settings_rows() As DataRow = global_aa_settings_dataset.Tables(0).Select(" (belmemex_mloc_id = " & CStr(belmemex_mloc_id) &
                                                                                        ") AND (calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_BELOW_THRESHOLD)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_BELOW_THRESHOLD)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD)) &
                                                                                        " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD)) & ")")


        ' The fallback wraps the list in commas so that only a whole id matches. Example:
        ' "4,17,23" becomes ",4,17,23,", which matches id 17 through "%,17,%" but not id 7,
        ' because ",7," does not occur in it.
        If aa_settings_rows.Length = 0 Then
            aa_settings_rows = global_aa_settings_dataset.Tables(0).Select("((',' + additional_belmemex_mloc_id + ',') LIKE  '%," & CStr(belmemex_mloc_id) & ",%') AND (calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_BELOW_THRESHOLD)) &
                                                                                            " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_BELOW_THRESHOLD)) &
                                                                                            " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD)) &
                                                                                            " OR calc_type = " & CStr(System.Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD)) & ")")
            If aa_settings_rows.Length = 0 Then
                Return
            End If
        End If

        Dim severity As Byte
        Dim lc_color As String = ""
        Dim i As Integer
        Dim asset_aa_settings_rows() As DataRow

        ' Data_Value is converted once, before the loop and outside the Try, so a value that
        ' cannot convert to Double throws here before any rule is tried.
        Dim value_to_test As Double = CDbl(incoming_row("Data_Value"))

        For i = 0 To aa_settings_rows.Length - 1
            ' With an asset DataSet that has no tables no threshold can be read, so the scan ends
            ' and the row is left unchanged.
            If asset_aa_settings_dataset.Tables.Count > 0 Then
                ' The asset row is matched on the global rule's own belmemex_mloc_id, which for a
                ' fallback rule is that rule's location.
                asset_aa_settings_rows = asset_aa_settings_dataset.Tables(0).Select("calc_type_id ='" & aa_settings_rows(i).Item("calc_type") & "' and belmemex_mloc_id ='" & aa_settings_rows(i).Item("belmemex_mloc_id") & "'")
            Else
                Exit For
            End If
            If aa_settings_rows(i).Item("severity_rank") > severity And asset_aa_settings_rows.Length > 0 Then
                Try


                    ' An empty threshold string means the rule has no value for this location, so
                    ' the rule is skipped instead of being parsed.
                    If Not (asset_aa_settings_rows(0).Item("value") = "") Then
                        Dim value_saved_in_settings As Double = CDbl(Global.belmemex.util.MultiLang.ParseNumberToInvariantCulture(asset_aa_settings_rows(0).Item("value")))
                        Dim b_trip_test As Boolean = False
                        If aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALERT_ABOVE_THRESHOLD) Or aa_settings_rows(i).Item("calc_type") = Convert.ToInt32(calkType.ALARM_ABOVE_THRESHOLD) Then
                            If value_to_test > value_saved_in_settings Then b_trip_test = True
                        Else
                            If value_to_test < value_saved_in_settings Then b_trip_test = True
                        End If

                        If b_trip_test Then
                            severity = aa_settings_rows(i).Item("severity_rank")
                            lc_color = aa_settings_rows(i).Item("lc_color_code")
                            If severity = 10 Then Exit For
                        End If
                    End If
                Catch ex As Exception

                End Try

            End If
        Next

        ' Results are written only when some rule tripped, so the row's incoming rank and colour
        ' survive when nothing trips.
        If severity > 0 Then
            incoming_row("severity_rank") = severity
            incoming_row("display_color") = lc_color
        End If
    End Sub
End Class
End Namespace
