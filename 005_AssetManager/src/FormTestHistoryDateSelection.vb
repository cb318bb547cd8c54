' Lets the user pick a test event for an asset from a calendar. formInitialize must run first,
' since it loads the event list through the shared Pdo object, limits the calendar range and bolds
' each event day. Picking a day fills the check list with that day's events. The Use button then
' copies the chosen item's GMT and display strings into public fields, which the caller reads
' after Close.
Imports System.Reflection

Public Class FormTestHistoryDateSelection
    Private _references As ReferenceObjects
    Public Sub New()
        Me.InitializeComponent()
        Me.CenterToScreen()
    End Sub
    Private ReadOnly Property _pdo() As Object
        Get
            Return Me._references.Pdo
        End Get
    End Property
    Private _belmemexAsSectID As String
    Private _assetUUID As String
    Private _testMeasurementSource As String
    Private _testTypeID As String
    Private _testDatesDS As DataSet
    Public DATE_PICKED As Boolean = False
    Public DISPLAY_END_DATE As String = ""
    Public GMT_END_DATE As String = ""
    Public Sub formInitialize(ByRef reference_objects As ReferenceObjects, asset_uuid As String, belmemex_as_sect_id As String, measurement_source As String, test_type_id As Integer)
        Me._assetUUID = asset_uuid
        Me._belmemexAsSectID = belmemex_as_sect_id
        Me._testMeasurementSource = measurement_source
        Me._testTypeID = test_type_id
        Me._references = reference_objects
        ' The call is late-bound through an Object, and Missing.Value is passed for the two
        ' positional arguments left unspecified.
        _testDatesDS = _pdo.getBelmeMexTestEventDateList(asset_uuid, belmemex_as_sect_id, test_type_id, Missing.Value, Missing.Value, measurement_source)
        If _testDatesDS.Tables(0).Rows.Count > 0 Then
            ' The last row sets MinDate and the first row sets MaxDate, so the rows are read as
            ' newest first.
            mainMonthCalendar.MinDate = DateTime.Parse(_testDatesDS.Tables(0).Rows.Item(_testDatesDS.Tables(0).Rows.Count - 1).Item("display_gmt_event").ToString())
            mainMonthCalendar.MaxDate = DateTime.Parse(_testDatesDS.Tables(0).Rows.Item(0).Item("display_gmt_event").ToString())

            For Each dr As DataRow In _testDatesDS.Tables(0).Rows
                mainMonthCalendar.AddBoldedDate(DateTime.Parse(dr.Item("display_gmt_event").ToString()))
                Application.DoEvents()
            Next
            mainMonthCalendar.UpdateBoldedDates()
        End If


    End Sub
    Private Sub mainMonthCalendar_DateChanged(sender As Object, e As DateRangeEventArgs) Handles mainMonthCalendar.DateChanged
        Dim sel_start As Date = Me.mainMonthCalendar.SelectionStart
        Dim sel_end As Date = sel_start.AddDays(1)
        ' Matches events from the picked day's start up to the next day's start, inclusive at both
        ' ends, with both bounds joined into the filter as text. For example, picking the 5th
        ' keeps events from the 5th at its start time through the 6th at that same time.
        Dim testDateRows() As DataRow = _testDatesDS.Tables(0).Select("display_gmt_event >= '" & sel_start & "' and display_gmt_event <= '" & sel_end & "'")


        Me.eventDateCBL.Items.Clear()

        If testDateRows.Length > 0 Then
            For Each newRow As DataRow In testDateRows
                Dim newObj As dateObject = New dateObject(newRow.Item("gmt_event").ToString(), newRow.Item("display_gmt_event").ToString)
                eventDateCBL.Items.Add(newObj)
            Next
        Else
            ' When no event falls on the picked day, this falls back to the first row in table
            ' order that is on or after that day. The item shows the picked day's own text, while
            ' its GMT value comes from that event.
            testDateRows = _testDatesDS.Tables(0).Select("display_gmt_event >= '" & sel_start & "'")
            If testDateRows.Length > 0 Then
                Dim newObj As dateObject = New dateObject(testDateRows(0).Item("gmt_event").ToString(), sel_start.ToString("MM/dd/yy hh:mm:ss tt"))
                eventDateCBL.Items.Add(newObj)
            End If
        End If

        ' Index 0 is selected only when an item was added.
        If Me.eventDateCBL.Items.Count > 0 Then Me.eventDateCBL.SelectedIndex = 0

    End Sub

    Private Sub useDateBtn_Click(sender As Object, e As EventArgs) Handles useDateBtn.Click
        ' With nothing selected, the form stays open and DATE_PICKED is left unchanged.
        If Me.eventDateCBL.SelectedItem Is Nothing Then Return
        DATE_PICKED = True
        Dim sel_start As dateObject = CType(Me.eventDateCBL.SelectedItem, dateObject)
        GMT_END_DATE = sel_start.GMT_DATE
        DISPLAY_END_DATE = sel_start.DISPLAY_DATE

        Me.Close()
    End Sub
    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click
        DATE_PICKED = False
        GMT_END_DATE = ""
        Me.Close()
    End Sub

    ''' <summary>
    ''' Holds one check-list entry. ToString returns the display text, so the list shows it while
    ''' the matching GMT text travels with the item.
    ''' </summary>
    Class dateObject
        Public Sub New(gmt_date As String, display_date As String)
            Me.GMT_DATE = gmt_date
            Me.DISPLAY_DATE = display_date
        End Sub
        Public Overrides Function ToString() As String
            Return DISPLAY_DATE
        End Function
        Public GMT_DATE As String
        Public DISPLAY_DATE As String
    End Class


End Class
