Imports System.Globalization

Namespace belmemex.util

    ''' <summary>
    ''' The time zone the program shows times in, and the conversions between it and the GMT
    ''' times the database keeps. SelectedTimeZone is the agent's zone (TimeZoneHelper sets it at
    ''' log-in); DisplayFormat is the agent's date and time patterns.
    ''' </summary>
    Public Class BelmemexTimeZoneInformation

        Private Shared _selected As TimeZoneInfo
        Private Shared _displayFormat As selection.DateTimeFormat

        ''' <summary>The zone times are shown in; the computer's own until one is chosen.</summary>
        Public Shared Property SelectedTimeZone As TimeZoneInfo
            Get
                Return If(_selected, TimeZoneInfo.Local)
            End Get
            Set(ByVal value As TimeZoneInfo)
                _selected = value
            End Set
        End Property

        ''' <summary>The computer's own zone.</summary>
        Public Shared ReadOnly Property CurrentTimeZone As TimeZoneInfo
            Get
                Return TimeZoneInfo.Local
            End Get
        End Property

        ''' <summary>The agent's date and time patterns; Nothing uses the computer's.</summary>
        Public Shared Property DisplayFormat As selection.DateTimeFormat
            Get
                Return _displayFormat
            End Get
            Set(ByVal value As selection.DateTimeFormat)
                _displayFormat = value
            End Set
        End Property

        ''' <summary>Takes the zone and patterns of a session (an object with TimeZone and DateTimeFormat).</summary>
        Public Shared Sub Init(ByVal session As Object)
            Try
                SelectedTimeZone = TimeZoneHelper.GetSelectedTimeZone(session)
                DisplayFormat = session.DateTimeFormat
            Catch ex As Exception
                Debug.WriteLine("BelmemexTimeZoneInformation.Init: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The zone with the id (Windows ids such as "GMT Standard Time" are also matched by their
        ''' names); UTC for the GMT/UTC names; the computer's zone when none fits.
        ''' </summary>
        Public Shared Function FindSystemTimeZoneById(ByVal id As String) As TimeZoneInfo
            If String.IsNullOrEmpty(id) Then Return TimeZoneInfo.Local
            Try
                Return TimeZoneInfo.FindSystemTimeZoneById(id)
            Catch ex As Exception
            End Try
            For Each zone In TimeZoneInfo.GetSystemTimeZones
                If String.Equals(zone.StandardName, id, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(zone.DisplayName, id, StringComparison.OrdinalIgnoreCase) Then Return zone
            Next
            Select Case id.Trim.ToUpperInvariant
                Case "GMT STANDARD TIME", "GREENWICH STANDARD TIME", "UTC", "GMT", "COORDINATED UNIVERSAL TIME"
                    Return TimeZoneInfo.Utc
            End Select
            Return TimeZoneInfo.Local
        End Function

        Public Shared Function GetTimeZoneByName(ByVal name As String) As TimeZoneInfo
            Return FindSystemTimeZoneById(name)
        End Function

        Private Shared Function AsDate(ByVal value As Object) As DateTime
            If TypeOf value Is DateTime Then Return DirectCast(value, DateTime)
            Dim text = Convert.ToString(value).Trim
            Dim result As DateTime
            If DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return result
            Return DateTime.Parse(text, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>The time converted from one zone to another.</summary>
        Public Shared Function convertDateTime(ByVal value As DateTime, ByVal from_zone As TimeZoneInfo, ByVal to_zone As TimeZoneInfo) As DateTime
            Return TimeZoneInfo.ConvertTime(DateTime.SpecifyKind(value, DateTimeKind.Unspecified), from_zone, to_zone)
        End Function

        ''' <summary>A GMT time in the computer's zone (use_local) or in the zone named.</summary>
        Public Shared Function convertDateTime(ByVal use_local As Boolean, ByVal zone As Object, ByVal gmt_value As Object) As DateTime
            Dim target As TimeZoneInfo
            If use_local Then
                target = TimeZoneInfo.Local
            ElseIf TypeOf zone Is TimeZoneInfo Then
                target = DirectCast(zone, TimeZoneInfo)
            Else
                target = FindSystemTimeZoneById(Convert.ToString(zone))
            End If
            Return convertDateTime(AsDate(gmt_value), TimeZoneInfo.Utc, target)
        End Function

        ''' <summary>A time of the computer's zone (or of the zone given) in GMT.</summary>
        Public Shared Function ConvertDateTimeToUtc(ByVal value As DateTime, Optional ByVal zone As TimeZoneInfo = Nothing) As DateTime
            Return convertDateTime(value, If(zone, TimeZoneInfo.Local), TimeZoneInfo.Utc)
        End Function

        Private Shared Function DatePart(ByVal format As selection.DateTimeFormat) As String
            If format Is Nothing OrElse format.UseLocal OrElse format.DatePattern Is Nothing OrElse format.DatePattern.Length = 0 Then
                Return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
            End If
            Return format.DatePattern(0)
        End Function

        Private Shared Function TimePart(ByVal format As selection.DateTimeFormat) As String
            If format Is Nothing OrElse format.UseLocal OrElse format.TimePattern Is Nothing OrElse format.TimePattern.Length = 0 Then
                Return CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
            End If
            Return format.TimePattern(0)
        End Function

        ''' <summary>The date and time pattern of the patterns given (the display patterns when none are given).</summary>
        Public Shared Function DisplayDateTimePattern(Optional ByVal format As selection.DateTimeFormat = Nothing) As String
            Dim patterns = If(format, _displayFormat)
            Return DatePart(patterns) & " " & TimePart(patterns)
        End Function

        ''' <summary>The time as date and time text in the patterns (the display patterns when none are given).</summary>
        Public Shared Function FormatDisplayDateTime(ByVal value As DateTime, Optional ByVal format As selection.DateTimeFormat = Nothing) As String
            Return value.ToString(DisplayDateTimePattern(format), CultureInfo.CurrentCulture)
        End Function

        ''' <summary>The date text and the time text, apart.</summary>
        Public Shared Function FormatDisplayDateTimeSplit(ByVal value As DateTime, Optional ByVal format As selection.DateTimeFormat = Nothing) As String()
            Dim patterns = If(format, _displayFormat)
            Return New String() {value.ToString(DatePart(patterns), CultureInfo.CurrentCulture), value.ToString(TimePart(patterns), CultureInfo.CurrentCulture)}
        End Function

        ''' <summary>A GMT time (text or date) in the selected zone, as display text; "" for an empty value.</summary>
        Public Shared Function ConvertAndFormatDisplayDateTime(ByVal gmt_value As Object) As String
            If gmt_value Is Nothing OrElse gmt_value Is DBNull.Value OrElse Convert.ToString(gmt_value).Trim = "" Then Return ""
            Return FormatDisplayDateTime(convertDateTime(AsDate(gmt_value), TimeZoneInfo.Utc, SelectedTimeZone))
        End Function

        ''' <summary>A GMT event time in the zone the main window's agent uses (its TimeZone: UseLocal or tzName).</summary>
        Public Shared Function DisplayDTForGMT_Event_UseLocal(ByVal ui As Object, ByVal gmt_event As String) As DateTime
            Dim use_local As Boolean = True
            Dim zone_name As String = ""
            Try
                use_local = ui.TimeZone.UseLocal
                zone_name = ui.TimeZone.tzName
            Catch ex As Exception
                Debug.WriteLine("DisplayDTForGMT_Event_UseLocal: " & ex.Message)
            End Try
            Return convertDateTime(use_local, zone_name, gmt_event)
        End Function

        Public Shared Function get_DisplayDTForGMT_Event_UseLocal(ByVal ui As Object, ByVal gmt_event As String) As DateTime
            Return DisplayDTForGMT_Event_UseLocal(ui, gmt_event)
        End Function

        ''' <summary>
        ''' Writes the selected zone into the agent preferences of the main window (table
        ''' TimezoneSelection: id, daylight_name, display_name, base_utc_offset, standard_name,
        ''' supports_daylight_saving_time); the caller saves the preferences.
        ''' </summary>
        Public Shared Sub SaveTimeZoneInformation(ByVal ui As Object)
            Dim prefs As DataSet = TryCast(ui.AgentPreferences, DataSet)
            If prefs Is Nothing OrElse Not prefs.Tables.Contains("TimezoneSelection") Then Exit Sub
            Dim table = prefs.Tables("TimezoneSelection")
            Dim row As DataRow
            If table.Rows.Count = 0 Then
                row = table.NewRow
                table.Rows.Add(row)
            Else
                row = table.Rows(0)
            End If
            Dim zone = SelectedTimeZone
            SetColumn(row, "id", zone.Id)
            SetColumn(row, "daylight_name", zone.DaylightName)
            SetColumn(row, "display_name", zone.DisplayName)
            SetColumn(row, "base_utc_offset", zone.BaseUtcOffset.ToString)
            SetColumn(row, "standard_name", zone.StandardName)
            SetColumn(row, "supports_daylight_saving_time", zone.SupportsDaylightSavingTime)
        End Sub

        Private Shared Sub SetColumn(ByVal row As DataRow, ByVal column As String, ByVal value As Object)
            If row.Table.Columns.Contains(column) Then row(column) = value
        End Sub

    End Class

End Namespace
