' Builds a notes history report whose body is laid out at run time. forminitialize reads the
' selection dialog's choices (note type, split size, date range), turns a selected date range into
' GMT strings, fills the header labels and then hands off to addNotes or addLastMessage. The
' layout helpers copy hidden template labels and lines into Sections(1), stacking them downward by
' the shared lastrowpos, which every helper reads and only some advance. clone_label_index gives
' each copy a distinct name, getMessageHeight sizes a note before addNotesClone places it, and
' splitDS cuts a dataset into chunks of _pdoSplitSize rows.
Option Strict Off
Option Explicit On
Imports belmemex
Imports AR = GrapeCity.ActiveReports
Namespace belmemex.report
Partial Public Class NotesHistoryReport
    Inherits Global.Report.belmemex.report.BaseReport
    Protected lastrowpos As Double = 0.0 'tracks what the next top position for the new label should be
    Protected selection As DataSet ' this is the filtered version of the main data set
    ''' <summary>
    ''' Suffix appended to a template's name so every copied label or line gets a distinct control
    ''' name; labels and lines share this one counter.
    ''' </summary>
    Protected clone_label_index As Integer = 0
    ''' <summary>
    ''' Filled from Detail.Height in forminitialize before any clones are added.
    ''' </summary>
    Protected defaultdetailheight As Double = 0.0
    ''' <summary>
    ''' pdo, ui and ReportSelection are typed Object, so with Option Strict Off every member used on
    ''' them is resolved at run time, and a missing member throws then.
    ''' </summary>
    Public pdo As Object
    Public ui As Object
    Public ReportSelection As Object
    Public ShowColor As Boolean
    Public alldatesRB, seldatesRB As Boolean
    ''' <summary>
    ''' The caller sets these before forminitialize, which overwrites them with whole-day GMT values
    ''' when specific dates are chosen.
    ''' </summary>
    Public fromDTP, toDTP As DateTime
    Public is_empty As Boolean = True
    Private _msgDS As DataSet
    Private _assetsListDS As DataSet = Nothing
    Private _splitSelectionDS As DataSet()
    ''' <summary>
    ''' "1" when diagnoteCB is checked, otherwise empty.
    ''' </summary>
    Private _msgTypeID As String = ""
    ''' <summary>
    ''' Both GMT strings are built only when seldatesRB is checked; otherwise they stay empty.
    ''' </summary>
    Private _gmtFormatFromDTP As String = ""
    Private _gmtFormatToDTP As String = ""
    ''' <summary>
    ''' Taken from ui.activeselection.pdoDSCallSize and used as the divisor in splitDS.
    ''' </summary>
    Private _pdoSplitSize As Integer
    ''' <summary>
    ''' Incremented in addHorizLineClone and again in FireDetail, so one FireDetail call adds two.
    ''' </summary>
    Private _lineCount As Integer = 0

    Property asset_list As DataSet
        Get
            Return _assetsListDS
        End Get
        Set(ByVal value As DataSet)
            _assetsListDS = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the status dialog while it works; on any exception it hides the dialog and shows a
    ''' translated error, and the dialog is hidden on both paths.
    ''' </summary>
    Public Sub forminitialize(ByVal username As String, ByVal desc As String, ByVal thisrptdate As String, ByVal last_message_only As Boolean)
        Dim enddate As String = ""
        Dim startdate As String = ""


        If ReportSelection.diagnoteCB.checked = True Then
            _msgTypeID = "1"
        Else
            _msgTypeID = ""
        End If

        _pdoSplitSize = ui.activeselection.pdoDSCallSize

        If ReportSelection.seldatesRB.checked = True Then
            ' Each end is widened to the whole local day before the range is converted to GMT.
            fromDTP = fromDTP.Date
            ' Any time on the end day becomes 23:59:59 of that day, so notes from the whole last
            ' day fall in range.
            toDTP = toDTP.Date.AddDays(1).AddSeconds(-1)
            ' UseLocal False converts from the zone named in ui.TimeZone.tzName; otherwise from
            ' the machine's current zone.
            If ui.TimeZone.UseLocal = False Then
                ' The chosen zone is converted to GMT after the days are widened above, so the
                ' GMT range keeps the selected local days.
                fromDTP = util.BelmemexTimeZoneInformation.convertDateTime(fromDTP, util.BelmemexTimeZoneInformation.GetTimeZoneByName(ui.TimeZone.tzName), util.BelmemexTimeZoneInformation.GetTimeZoneByName("GMT Standard Time"))
                toDTP = util.BelmemexTimeZoneInformation.convertDateTime(toDTP, util.BelmemexTimeZoneInformation.GetTimeZoneByName(ui.TimeZone.tzName), util.BelmemexTimeZoneInformation.GetTimeZoneByName("GMT Standard Time"))
            Else
                fromDTP = util.BelmemexTimeZoneInformation.convertDateTime(fromDTP, util.BelmemexTimeZoneInformation.CurrentTimeZone, util.BelmemexTimeZoneInformation.GetTimeZoneByName("GMT Standard Time"))
                toDTP = util.BelmemexTimeZoneInformation.convertDateTime(toDTP, util.BelmemexTimeZoneInformation.CurrentTimeZone, util.BelmemexTimeZoneInformation.GetTimeZoneByName("GMT Standard Time"))
            End If

            ' Both the date and the GMT time of each end are kept.
            _gmtFormatFromDTP = String.Concat(Me.formatdate(fromDTP), "T", fromDTP.ToString("HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), "-000000000")
            _gmtFormatToDTP = String.Concat(Me.formatdate(toDTP), "T", toDTP.ToString("HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture), "-000000000")
        End If

        'set the dialog back
        ReportSelection.ShowStatus = True
        Try
            ReportSelection.SetStatusText = util.MultiLang.Translate("Gathering Report Data...")
            ' Records the detail height before notes add controls to the section.
            defaultdetailheight = Detail.Height

            submitter.Text = username
            Me.desc.Text = desc
            rptdate.Text = thisrptdate
            ' last_message_only picks between the two builders; both run inside the Try so their
            ' failures reach the error message.
            If Not last_message_only Then
                addNotes()
            Else
                addLastMessage()
            End If
        Catch ex As Exception
            ReportSelection.ShowStatus = False
            InformUser.Exception(util.MultiLang.Translate("Error loading notes!"), Nothing, "Error")
        End Try
        ReportSelection.ShowStatus = False
    End Sub

    ''' <summary>
    ''' Pads month and day to two digits by hand, so month 3 and day 7 give "-03-07"; the year is
    ''' written as is.
    ''' </summary>
    Public Function formatdate(ByVal dt As DateTime) As String
        Dim formatted_date As String
        Dim strYear As String = dt.Year.ToString()
        Dim strMonth As String = dt.Month.ToString()
        Dim strDay As String = dt.Day.ToString()

        If strMonth.Length = 1 Then
            strMonth = "0" & strMonth
        End If

        If strDay.Length = 1 Then
            strDay = "0" & strDay
        End If

        formatted_date = strYear & "-" & strMonth & "-" & strDay
        Return formatted_date
    End Function
    ''' <summary>
    ''' Clone copies only the schema, so each chunk starts empty and gets its rows through
    ''' ImportRow. An empty table gives dsBound -1 and an empty array; any exception inside the Try
    ''' returns Nothing.
    ''' </summary>
    Private Function splitDS(ByRef preSplitDS As DataSet) As DataSet()
        Dim newDS As DataSet()
        ' _pdoSplitSize must be above zero, since this line sits outside the Try. With 250 rows
        ' and a size of 100, dsBound is 2, so the array gets slots 0 to 2.
        Dim dsBound As Integer = CInt(Math.Ceiling(preSplitDS.Tables(0).Rows.Count / _pdoSplitSize)) - 1
        ReDim newDS(dsBound)
        Dim dsInt As Integer = 0


        Try
            For counter As Integer = 0 To preSplitDS.Tables(0).Rows.Count - 1 Step 1
                ' VB "/" divides as floating point, so Floor gives the chunk index; with size 100,
                ' row 249 goes to chunk 2.
                dsInt = CInt(Math.Floor(CDbl(counter / _pdoSplitSize)))

                ' A new chunk is created on the first row of each run of _pdoSplitSize rows,
                ' before that row is imported.
                If (counter Mod _pdoSplitSize) = 0 Then
                    newDS(dsInt) = CType(preSplitDS.Clone, DataSet)
                End If
                newDS(dsInt).Tables(0).ImportRow(preSplitDS.Tables(0).Rows(counter))

            Next

            ' Marks the imported rows unchanged in each chunk.
            For counter As Integer = 0 To dsBound Step 1
                newDS(counter).AcceptChanges()
            Next

        Catch ex As Exception
            Return Nothing
        End Try

        Return newDS
    End Function


    ''' <summary>
    ''' With an assetRow, the shown name comes from the column named by the selected item's tag
    ''' (DBNull gives ""); without one, it comes from the active asset's circuit or lc_user_as_tag.
    ''' Names and condition go on one row and the location on the next, advancing lastrowpos 0.25
    ''' twice.
    ''' </summary>
    Sub addMessageAssetHeader(ByVal location As String, ByVal asset_name As String, ByVal asset_cond_text As String, ByVal asset_cond_color As String, Optional ByVal assetRow As DataRow = Nothing)
        If assetRow IsNot Nothing Then
            Me.AssetName.Text = CStr(assetRow("name"))

            ' Index 0 of nameCB leaves asset_name as passed in and the name caption as the
            ' template's.
            If Me.ReportSelection.nameCB.enabled = True And Me.ReportSelection.nameCB.selectedIndex <> 0 Then

                If Not assetRow.Item(Me.ReportSelection.nameCB.selectedItem.tag) Is DBNull.Value Then
                    asset_name = CStr(assetRow.Item(Me.ReportSelection.nameCB.selectedItem.tag))
                Else
                    asset_name = ""
                End If

                Me.AssetNamelbl.Text = Me.ReportSelection.nameCB.selectedItem.text + ": "
            End If
        Else

            If Me.ReportSelection.nameCB.enabled = True And Me.ReportSelection.nameCB.selectedIndex <> 0 Then

                ' "circuit" is matched case-insensitively, "lc_user_as_tag" only exactly; any
                ' other item leaves asset_name unchanged.
                If Me.ReportSelection.nameCB.selectedItem.text.tolower = "circuit" Then
                    asset_name = ui.activeselection.asset.circuit
                ElseIf Me.ReportSelection.nameCB.selectedItem.text = "lc_user_as_tag" Then
                    asset_name = ui.activeselection.asset.lc_user_as_tag
                End If

                Me.AssetNamelbl.Text = Me.ReportSelection.nameCB.selectedItem.text + ": "
            End If

        End If


        addLabelClone(Me.Sections(1), Me.AssetNamelbl)
        addLabelClone(Me.Sections(1), Me.AssetName, asset_name)

        addLabelClone(Me.Sections(1), Me.AssetConditionlbl)
        ' The condition value uses addLabelCloneCondition for its slight downward offset and its
        ' color.
        addLabelCloneCondition(Me.Sections(1), Me.AssetCondition, asset_cond_text, asset_cond_color)

        lastrowpos += 0.25
        addLabelClone(Me.Sections(1), Me.LocationNamelbl)
        addLabelClone(Me.Sections(1), Me.LocationName, location)
        lastrowpos += 0.25
    End Sub


    ''' <summary>
    ''' Places a copy of the template at the template's X and at lastrowpos, without advancing
    ''' lastrowpos. Text is replaced only when newtext is given, and color only when a code is given
    ''' and ShowColor is on. Returns False on any exception, in which case the copy may not have
    ''' been added.
    ''' </summary>
    Function addLabelClone(ByRef section As AR.SectionReportModel.Section, ByRef clone_label As AR.SectionReportModel.Label, Optional ByVal newtext As String = Nothing, Optional ByVal lc_color_code As String = Nothing) As Boolean
        Dim rvalue As Boolean = True
        Dim convertedcolor As Integer
        Try
            Dim alabel As AR.SectionReportModel.Label = ReportsUtility.copyLabel(clone_label)
            alabel.Visible = True
            alabel.Location = New System.Drawing.PointF(alabel.Location.X, CSng(lastrowpos))
            alabel.Name = clone_label.Name & CStr(clone_label_index)
            clone_label_index += 1
            If Not newtext Is Nothing Then
                alabel.Text = newtext
            End If

            If Not lc_color_code Is Nothing And Me.ShowColor Then
                'set the color
                convertedcolor = util.General.convertRGBStringToInteger(lc_color_code)
                ' FromWin32 reads the integer as a Win32 color value, with red in the low byte.
                alabel.BackColor = System.Drawing.ColorTranslator.FromWin32(convertedcolor)
                alabel.ForeColor = System.Drawing.Color.Black
            End If
            section.Controls.Add(alabel)
        Catch ex As Exception
            rvalue = False
        End Try
        Return rvalue
    End Function

    ''' <summary>
    ''' Any negative yposition, including the default, places the line at lastrowpos. Y1 equals Y2,
    ''' so the line is horizontal, and lastrowpos is left unchanged. There is no Try here, so errors
    ''' reach the caller.
    ''' </summary>
    Sub addHorizLineClone(ByRef section As AR.SectionReportModel.Section, ByRef clone_line As AR.SectionReportModel.Line, Optional ByVal yposition As Double = -1)
        Dim aline As AR.SectionReportModel.Line = ReportsUtility.copyLine(clone_line)

        If yposition < 0 Then
            yposition = lastrowpos

        End If

        aline.Y1 = CSng(yposition)
        aline.Y2 = CSng(yposition)
        aline.Visible = True
        aline.Name = clone_line.Name & CStr(clone_label_index)
        clone_label_index += 1
        section.Controls.Add(aline)
        _lineCount += 1
    End Sub
    ''' <summary>
    ''' Parses the text as Single and formats it with the given number of decimals, so "3.14159"
    ''' with 2 gives "3.14"; text that does not parse comes back unchanged.
    ''' </summary>
    Private Function setToDecimalFormat(ByVal data_value As String, ByVal decimal_point As Integer) As String

        Try
            Dim float_val As Single = Single.Parse(data_value)
            Return FormatNumber(float_val, decimal_point)
        Catch ex As Exception
            Return data_value
        End Try

    End Function

    ''' <summary>
    ''' Separates entries: with lastrowpos at 1.0, the line is drawn at 1.25 and the next content
    ''' starts at 1.5.
    ''' </summary>
    Public Sub FireDetail()
        lastrowpos += 0.25

        addHorizLineClone(Me.Sections(1), Line3, lastrowpos)
        _lineCount += 1

        lastrowpos += 0.25

    End Sub
    ''' <summary>
    ''' Unlike addLabelClone it keeps the template's name and text, applies no color and does not
    ''' use clone_label_index.
    ''' </summary>
    Function addJustLabelClone(ByRef section As AR.SectionReportModel.Section, ByRef somelabel As AR.SectionReportModel.Label) As Boolean
        Dim rvalue As Boolean = True
        Try
            Dim alabel As AR.SectionReportModel.Label = ReportsUtility.copyLabel(somelabel)
            alabel.Visible = True
            alabel.Location = New System.Drawing.PointF(alabel.Location.X, CSng(lastrowpos))
            section.Controls.Add(alabel)
        Catch ex As Exception
            rvalue = False
        End Try
        Return rvalue
    End Function

    'copy the clone label and add the color to this one if the color is true
    Function addLabelCloneCondition(ByRef section As AR.SectionReportModel.Section, ByRef condition_label As AR.SectionReportModel.Label, Optional ByVal newtext As String = Nothing, Optional ByVal lc_color_code As String = Nothing) As Boolean
        Dim rvalue As Boolean = True
        Dim convertedcolor As Integer
        Try
            Dim alabel As AR.SectionReportModel.Label = ReportsUtility.copyLabel(condition_label)
            alabel.Visible = True
            ' At the top of the section the label sits exactly at 0; elsewhere it is nudged down
            ' 0.0215, so at 0.5 it is placed at 0.5215.
            If Me.lastrowpos = 0 Then
                alabel.Location = New System.Drawing.PointF(alabel.Location.X, CSng(lastrowpos))
            Else
                alabel.Location = New System.Drawing.PointF(alabel.Location.X, CSng(lastrowpos + 0.0215))
            End If

            alabel.Name = condition_label.Name & CStr(clone_label_index)
            clone_label_index += 1
            If Not newtext Is Nothing Then
                alabel.Text = newtext
            End If
            If Not lc_color_code Is Nothing And Me.ShowColor Then
                'set the color
                convertedcolor = util.General.convertRGBStringToInteger(lc_color_code)
                alabel.BackColor = System.Drawing.ColorTranslator.FromWin32(convertedcolor)
                alabel.ForeColor = System.Drawing.Color.Black
            End If
            section.Controls.Add(alabel)
        Catch ex As Exception
            rvalue = False
        End Try
        Return rvalue
    End Function
    ''' <summary>
    ''' A single 250-character line gives Ceiling(250/108) = 3 lines, plus 2 makes 5, and 5 × 0.16 =
    ''' 0.8. Any exception, such as a Nothing message, returns 0.2.
    ''' </summary>
    Function getMessageHeight(ByVal message As String) As Double
        Dim msglines As Integer = 0
        Dim chckls() As Char
        Dim spltmesgs() As String


        Dim messageheight As Double

        Try

            'strip out any new line at the top or bottom
            chckls = {Chr(10), Chr(13)}
            message = message.Trim(chckls)
            'split the result by the linefeed character
            spltmesgs = message.Split(Chr(10))

            msglines = 0
            For Each m As String In spltmesgs
                'chck to make sure that the current mesg is not blank after adding hidden characters
                If Not m = "" Then
                    'calculate the lines and add them to the total of lines for this message
                    msglines += CInt(Math.Ceiling(m.Length / 108))

                End If

            Next

            'added 2 to the size to make sure that it has enough room
            msglines += 2
            'calculate the height by multiplying the lines by .16 each
            messageheight = 0.16 * msglines

            If messageheight < 0.2 Then
                messageheight = 0.2
            End If

            Return messageheight
        Catch

        End Try
        Return 0.2
    End Function
    ''' <summary>
    ''' Builds a new Label by copying the template's properties one by one, then top-aligns it at
    ''' lastrowpos with leading and trailing LF/CR trimmed. Unlike addLabelClone it advances
    ''' lastrowpos itself, by messageheight, which normally comes from getMessageHeight.
    ''' </summary>
    Function addNotesClone(ByRef section As AR.SectionReportModel.Section, ByRef notes As AR.SectionReportModel.Label, ByVal newtext As String, ByVal messageheight As Double) As Boolean
        Dim rvalue As Boolean = True
        Try
            Dim alabel As New AR.SectionReportModel.Label()


            alabel.Alignment = notes.Alignment
            alabel.BackColor = notes.BackColor
            alabel.Font = notes.Font
            alabel.ForeColor = notes.ForeColor
            alabel.HyperLink = notes.HyperLink
            alabel.Location = notes.Location
            alabel.MultiLine = notes.MultiLine
            alabel.Name = ""
            alabel.Width = notes.Width
            alabel.Style = notes.Style
            alabel.Tag = notes.Tag
            alabel.Text = notes.Text
            alabel.Visible = notes.Visible
            ' The WrapMode value is cast directly from an integer, not chosen by name from the
            ' enum.
            alabel.WrapMode = CType(-1, GrapeCity.ActiveReports.Document.Section.WrapMode)

            alabel.Visible = True
            alabel.VerticalAlignment = GrapeCity.ActiveReports.Document.Section.VerticalTextAlignment.Top
            alabel.Location = New System.Drawing.PointF(notes.Location.X, CSng(lastrowpos))
            alabel.Name = notes.Name & CStr(clone_label_index)
            clone_label_index += 1

            'strip out any new line at the top or bottom
            Dim chckls() As Char = {Chr(10), Chr(13)}
            newtext = newtext.Trim(chckls)
            alabel.Text = newtext


            section.Controls.Add(alabel)

            ' lastrowpos is advanced only after the label was added; a Nothing newtext throws at
            ' the Trim above, so the method returns False and nothing moves.
            alabel.Height = messageheight
            lastrowpos += messageheight

        Catch ex As Exception
            rvalue = False
        End Try
        Return rvalue
    End Function
End Class
End Namespace
