Namespace belmemex.util

    Partial Public Class General

        ''' <summary>
        ''' The motor's number of poles from its nameplate: synchronous speed is 120 f / p, so p is
        ''' 120 f / rpm rounded down to an even number (the running speed lies below the synchronous
        ''' one); at least 2. 60 Hz at 1750 rpm gives 4, 50 Hz at 2950 rpm gives 2.
        ''' </summary>
        Public Shared Function CalculatePoleNumber(ByVal frequency As Double, ByVal rpm As Double) As Integer
            If rpm <= 0 OrElse frequency <= 0 Then Return 0
            Dim poles As Integer = CInt(Math.Floor(120 * frequency / rpm))
            If poles Mod 2 = 1 Then poles -= 1
            Return Math.Max(poles, 2)
        End Function

        ''' <summary>The XML data set file_name in folder; Nothing when there is no such file.</summary>
        Public Shared Function getDatasetFromXMLFile(ByVal folder As String, ByVal file_name As String) As DataSet
            Dim path As String = IO.Path.Combine(folder, file_name)
            If Not IO.File.Exists(path) Then Return Nothing
            Dim ds As New DataSet
            ds.ReadXml(path)
            Return ds
        End Function

        ''' <summary>A date (or its text) in the program's standard form yyyy-MM-dd HH:mm:ss, for queries.</summary>
        Public Shared Function ConvertDateToStandardFormat(ByVal date_value As Object) As String
            Return convertTestDateTimeStandardFormat(date_value)
        End Function

        ''' <summary>
        ''' A new asset's alert/alarm settings from a technology's rules file (an XML data set whose
        ''' first table has the columns belmemex_mloc_base_type_id, belmemex_as_sect_id, calc_type and
        ''' value): each rule sets the value of the matching row of the global settings
        ''' (q_belmemex_aa_mlocs_by_belmemex_global). Returns the global settings; unchanged without a
        ''' rules file.
        ''' </summary>
        Public Shared Function setNewAssetAlarm(ByVal asset_dataset As DataSet, ByVal alarm_row As DataRow, ByVal global_aa_dataset As DataSet, ByVal rules_file As String) As DataSet
            Return ApplyAlarmRules(global_aa_dataset, rules_file)
        End Function

        ''' <summary>As setNewAssetAlarm, for a new model's settings.</summary>
        Public Shared Function setNewModelAlarm(ByVal asset_dataset As DataSet, ByVal alarm_dataset As DataSet, ByVal global_aa_dataset As DataSet, ByVal rules_file As String) As DataSet
            Return ApplyAlarmRules(global_aa_dataset, rules_file)
        End Function

        Private Shared Function ApplyAlarmRules(ByVal global_aa_dataset As DataSet, ByVal rules_file As String) As DataSet
            If global_aa_dataset Is Nothing OrElse Not IO.File.Exists(rules_file) Then Return global_aa_dataset
            Dim target As DataTable = global_aa_dataset.Tables("q_belmemex_aa_mlocs_by_belmemex_global")
            If target Is Nothing Then Return global_aa_dataset
            Dim rules As New DataSet
            rules.ReadXml(rules_file)
            If rules.Tables.Count = 0 Then Return global_aa_dataset
            For Each rule As DataRow In rules.Tables(0).Rows
                Dim filter As String = String.Format("belmemex_mloc_base_type_id = '{0}' AND belmemex_as_sect_id = '{1}' AND calc_type = '{2}'",
                                                     rule("belmemex_mloc_base_type_id"), rule("belmemex_as_sect_id"), rule("calc_type"))
                For Each row As DataRow In target.Select(filter)
                    row("value") = rule("value")
                Next
            Next
            Return global_aa_dataset
        End Function

    End Class

    ''' <summary>The temperature display modes of the system preferences (SpecialTempDisplay).</summary>
    Public Class FN
        Public Enum SpecialTempModeEnum
            SpecialTempDefault = 0
            SpecialTempF = 1
        End Enum
    End Class

    ''' <summary>Checks of values the user types.</summary>
    Public Class UserInputGeneral

        Public Const MinimumTemperature As Single = -40
        Public Const MaximumTemperature As Single = 200

        ''' <summary>
        ''' The temperature typed (°C, -40 to 200), rounded to decimals places. Text that is no
        ''' number, or a value out of range, sets error_message and gives 0. The test setup and the
        ''' setting id the callers pass name where the value belongs; the callers keep it.
        ''' </summary>
        Public Shared Function CheckTemperatureFromUserInput(ByVal text As String, ByRef error_message As String, Optional ByVal test_setup As DataSet = Nothing,
                                                             Optional ByVal decimals As Integer = 1, Optional ByVal setting_id As Integer = 17) As Single
            Dim value As Double
            If Not Double.TryParse(If(text, "").Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, value) AndAlso
               Not Double.TryParse(If(text, "").Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, value) Then
                error_message = MultiLang.Translate("Please enter a valid temperature.")
                Return 0
            End If
            If value < MinimumTemperature OrElse value > MaximumTemperature Then
                error_message = MultiLang.TranslateFormat("The temperature must be between {0} and {1}.", MinimumTemperature, MaximumTemperature)
                Return 0
            End If
            Return CSng(Math.Round(value, Math.Max(decimals, 0)))
        End Function

    End Class

End Namespace
