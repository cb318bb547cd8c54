' Builds an asset summary report by copying template labels and lines from the report's detail
' section and placing each copy at a running vertical offset. addAsset writes an asset's name and
' condition text, then groups its test events by belmemex_as_sect_id and merges the matching
' scalar, AABatchData and numeric rows into one DataSet per group. addSection splits each group by
' gmt_event and hands each test's rows to addTestWithAA, which chooses a voltage layout or a
' current layout and clones value labels for it. Shared fields tie these calls together:
' lastrowpos shifts every clone down, stupidindex keeps clone names apart, and testDataset, set by
' addSection just before addTestWithAA, is what addLabelClone reads when it appends severity
' stars. FireDetail emits a header row of cloned column labels between two cloned lines.
Imports Report.belmemex.report
Imports belmemex.util


Partial Public Class EmaxSummaryReport
    Inherits BaseReport

#Region "Variables"

    ''' <summary>
    ''' addAsset filters the "item" table of this DataSet, so SelectedAssets must be set before the
    ''' first addAsset call.
    ''' </summary>
    Protected selection As DataSet ' Holds the Selection List for this report
    Protected first_record_empty As Boolean = True
    ''' <summary>
    ''' Vertical offset added to a template's own Y when cloning, so the clones keep the template
    ''' layout and are moved down as a block; FireDetail and AddNote change it.
    ''' </summary>
    Protected lastrowpos As Double = 0
    ''' <summary>
    ''' Counter appended after "BelmeMex" to each clone's name and incremented after each use by
    ''' addLabelClone, addLabelCloneWithBackGroundColor and addHorizLineClone, so copies of one
    ''' template get distinct names.
    ''' </summary>
    Protected stupidindex As Integer = 0
    Protected defaultdetailheight As Double
    ''' <summary>
    ''' These MLOC values are compared with belmemex_mloc_type_id in AABatchData rows; each one
    ''' picks the row of one measurement for a label.
    ''' </summary>
    Public Const RTG_MLOC As Integer = 15
    Public Const CTG_MLOC As Integer = 88
    Public Const RES_MLOC As Integer = 29
    Public Const RES_IMB_MLOC As Integer = 4
    Public Const IND_MLOC As Integer = 38
    Public Const IND_IMB_MLOC As Integer = 3
    Public Const VoltLtLFundRMSavg_12_MLOC As Integer = 9
    Public Const VoltLtLFundRMSImbal_13_MLOC As Integer = 82
    Public Const VoltLtNCrest1_19_MLOC As Integer = 78
    Public Const VoltLtNCrest2_23_MLOC As Integer = 147
    Public Const VoltLtNCrest3_27_MLOC As Integer = 148
    Public Const VoltLtNTHD1_20_MLOC As Integer = 80
    Public Const VoltLtNTHD2_24_MLOC As Integer = 151
    Public Const VoltLtNTHD3_28_MLOC As Integer = 152
    Public Const AvgCurrent_MLOC As Integer = 6
    Public Const PercentFullLoadAmp_MLOC As Integer = 2
    Public Const CurrentFundRMSImbal_47_MLOC As Integer = 19
    Public Const PF_PhaseAverage_72_MLOC As Integer = 70
    Public Const ApproxEfficiency_77_MLOC As Integer = 27
    Public Const ImpSelMag_Pos_93_MLOC As Integer = 59
    Public Const Current_Phase_1_MLOC As Integer = 30
    Public Const Current_Phase_2_MLOC As Integer = 129
    Public Const Current_Phase_3_MLOC As Integer = 130
    Public Const Power_ID As Integer = 13
    Public Const Rotor_ID As Integer = 14
    Public pdo As Object
    Public ui As Object
    ''' <summary>
    ''' ShowColor and ShowAlarmText together decide in addLabelClone whether severity stars are
    ''' appended to a label's text.
    ''' </summary>
    Public ShowColor As Boolean
    Public printtest As Boolean = False
    Public powertestfire As Boolean = False
    Public rotorevaltestfire As Boolean = False

    ''' <summary>
    ''' Rows of the single test event being drawn, replaced by addSection for each gmt_event. It is
    ''' Nothing until addSection first runs, and then the star lookup in addLabelClone throws inside
    ''' its own Try, so the label keeps its plain text.
    ''' </summary>
    Private testDataset As DataSet
    Private assetcount As Integer = 0
    Private selectionDScount As Integer = 0

    Private detailheightcount As Double = 1
    Private pagestatus As Double = 0
    Private willfireDetailHeight As Boolean = True
    Public ShowAlarmText As Boolean
    Public seldatesRB As Boolean
    Public alldatesRB As Boolean
    Public fromDTP As Date
    Public toDTP As Date
#End Region


    Public ds As DataSet
    Private assetcount2 As Integer = 0

    Public Sub New()

        MyBase.New()

        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
        ' Runs after InitializeComponent because the three sections and their template controls
        ' exist only once it has run, so they are in place before any clone is made.
        ReportTranslator.TranslateReportControls(PageHeader, Detail, PageFooter)
    End Sub


    Public Property SelectedAssets() As DataSet
        Get
            Return selection
        End Get
        Set(ByVal Value As DataSet)
            selection = Value
        End Set
    End Property

    ''' <summary>
    ''' Called once per asset. The name label goes out first, then the condition label, then one
    ''' addSection call per distinct section id. For example, events with section ids A, A, B give
    ''' two passes: one DataSet holding both A events with their rows, and one holding B.
    ''' </summary>
    Public Sub addAsset(ByRef assetds As DataSet)
        Dim data As String = ""
        Dim description As String = ""
        Dim selectionrecords() As DataRow
        Dim existing_condition_code As String = ""

        Dim tempds As DataSet
        ' assetds must have at least one row in both q_belmemex_last_test_scalar_data and
        ' AABatchData. There is no catch here.
        addLabelCloneWithBackGroundColor(Me.Sections(1), Me.assetname, assetds.Tables("q_belmemex_last_test_scalar_data").Rows(0).Item("asset_name"))
        ' See if asset needs to be iterated for each AA testdata test
        With assetds.Tables("AABatchData").Rows(0)
            ' Only the first matching selection row is used. With no match, data and
            ' existing_condition_code stay "", so the condition label is cloned with empty text;
            ' "" still counts as a color code in addLabelClone because only Nothing is tested
            ' there.
            selectionrecords = selection.Tables("item").Select("asset_org_site = '" & .Item("asset_org_site") & "' AND asset_UUID = '" & .Item("asset_UUID").ToString() & "'")
        End With
        If selectionrecords.Length > 0 Then
            data = selectionrecords(0).Item("belmemex_health_name")
            existing_condition_code = selectionrecords(0).Item("lc_color_code")
        End If
        addLabelClone(Me.Sections(1), Me.conditioncode, data, existing_condition_code)


        ' General.getSampleRowset is given the column belmemex_as_sect_id, and each returned row's
        ' section id drives one pass of the loop below.
        Dim rowset As DataRowCollection = General.getSampleRowset(assetds.Tables("q_belmemex_last_test_event"), {"belmemex_as_sect_id"})
        For Each row As DataRow In rowset
            ' Each pass gathers the event rows for one belmemex_as_sect_id. It then merges the
            ' scalar, AABatchData and numeric rows that share each event's gmt_event.
            tempds = General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event"), "belmemex_as_sect_id = '" & row.Item("belmemex_as_sect_id") & "'", "NewDataSet")
            For Each tdsrow As DataRow In tempds.Tables("q_belmemex_last_test_event").Rows
                tempds.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_scalar_data"), "gmt_event = '" & tdsrow.Item("gmt_event") & "'", "NewDataSet"))
                tempds.Merge(General.copySelectionToNewDataset(assetds.Tables("AABatchData"), "gmt_event = '" & tdsrow.Item("gmt_event") & "'", "NewDataSet"))
                tempds.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & tdsrow.Item("gmt_event") & "'", "NewDataSet"))
            Next

            ' addSection runs only after all events of this section have had their rows merged in,
            ' so it sees the whole section at once.
            addSection(tempds)
        Next


    End Sub

    ''' <summary>
    ''' Copies the template label to its own X and to its Y plus lastrowpos, renames and retexts the
    ''' copy, optionally appends stars, and adds it to section. Returns False if anything outside
    ''' the star lookup throws. TestMLOC defaults to 0, which selects the severity row whose
    ''' belmemex_mloc_type_id is 0.
    ''' </summary>
    Public Function addLabelClone(ByRef section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label, Optional newtext As String = Nothing, Optional ByVal lc_color_code As String = Nothing, Optional ByVal TestMLOC As Integer = 0) As Boolean
        Dim lc_xpos As Double = 0
        Dim lc_ypos As Double = 0

        Dim retcode As Boolean = True
        Dim alarmString As String = ""

        lc_xpos = somelabel.Location.X
        lc_ypos = somelabel.Location.Y


        ' For example, a template at Y 0.2 with lastrowpos 1.5 is cloned at Y 1.7.
        lc_ypos += lastrowpos

        Try
            Dim templabel As GrapeCity.ActiveReports.SectionReportModel.Label
            templabel = ReportsUtility.copyLabel(somelabel)
            templabel.Visible = True
            templabel.Location = New System.Drawing.PointF(lc_xpos, lc_ypos)
            ' The name is extended rather than replaced, e.g. template "pf" with counter 7 becomes
            ' "pfBelmeMex7".
            templabel.Name &= "BelmeMex" & stupidindex

            stupidindex += 1
            If newtext IsNot Nothing Then
                templabel.Text = newtext
            End If
            'Background color as per color code set
            If lc_color_code IsNot Nothing And ShowColor = True And ShowAlarmText = False Then
                Try
                    If testDataset.Tables.Count > 0 Then
                        ' Rank 0 adds nothing, 5 adds "*" and 10 adds "**", e.g. "460" with rank 5
                        ' becomes "460 *". Other ranks leave alarmString empty, so the text just
                        ' gains a trailing space. A rank of "", "None" or DBNull makes the
                        ' conversion throw, the empty Catch swallows it, and the text stays as set
                        ' above.
                        Select Case CInt(getseverityrankUsingMloc(testDataset.Tables("AABatchData"), TestMLOC))
                            Case 0
                                alarmString = ""
                            Case 5
                                alarmString = "*"
                            Case 10
                                alarmString = "**"
                        End Select
                        templabel.Text = newtext & " " & alarmString
                    End If
                Catch

                End Try
            ElseIf ShowColor = False And ShowAlarmText = True Then
                Try
                    If testDataset.Tables.Count > 0 Then
                        Select Case CInt(getseverityrankUsingMloc(testDataset.Tables("AABatchData"), TestMLOC))
                            Case 0
                                alarmString = ""
                            Case 5
                                alarmString = "*"
                            Case 10
                                alarmString = "**"
                        End Select
                        templabel.Text = newtext & " " & alarmString
                    End If
                Catch

                End Try
            ElseIf ShowAlarmText = True And lc_color_code IsNot Nothing And ShowColor = True Then
                Try
                    If testDataset.Tables.Count > 0 Then
                        Select Case CInt(getseverityrankUsingMloc(testDataset.Tables("AABatchData"), TestMLOC))
                            Case 0
                                alarmString = ""
                            Case 5
                                alarmString = "*"
                            Case 10
                                alarmString = "**"
                        End Select
                        templabel.Text = newtext & " " & alarmString
                    End If
                Catch

                End Try
            ElseIf ShowAlarmText = False And lc_color_code IsNot Nothing And ShowColor = False Then

            End If

            ' Reached only if nothing before it threw; otherwise the copy is never added and the
            ' outer Catch turns the result into False.
            section.Controls.Add(templabel)


        Catch e As System.Exception
            retcode = False
        End Try

        Return retcode

    End Function

    ''' <summary>
    ''' Sets both Y1 and Y2 to the template's Y plus yposition, so the copy stays horizontal, and
    ''' leaves its X ends as copied. With the default of -1 the copy lands one unit above the
    ''' template.
    ''' </summary>
    Public Sub addHorizLineClone(ByRef section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef someline As GrapeCity.ActiveReports.SectionReportModel.Line, Optional ByVal yposition As Double = -1)
        Dim templine As GrapeCity.ActiveReports.SectionReportModel.Line = ReportsUtility.copyLine(someline)
        Dim lc_xpos As Double = 0
        Dim lc_ypos As Double = 0

        lc_xpos = someline.Location.X
        lc_ypos = someline.Location.Y

        templine.Y1 = lc_ypos + yposition
        templine.Y2 = lc_ypos + yposition

        templine.Visible = True
        templine.Name &= "BelmeMex" & stupidindex
        stupidindex += 1

        section.Controls.Add(templine)
    End Sub


    ''' <summary>
    ''' Both tables must hold data; otherwise printtest is cleared and nothing is drawn for this
    ''' section. Each distinct gmt_event then gets its own testDataset of AABatchData and numeric
    ''' rows for that event, passed to addTestWithAA. It is held in the shared field because
    ''' addLabelClone reads it for stars.
    ''' </summary>
    Public Sub addSection(ByRef sectionds As DataSet)

        ' Just need to make sure that there is some data
        ' if not then exit out of this routine.
        If Not General.isValidDatatable(sectionds, "q_belmemex_last_test_event") Or Not General.isValidDatatable(sectionds, "q_belmemex_last_test_scalar_data") Then
            printtest = False
            Return
        End If

        Dim rowset As DataRowCollection = General.getSampleRowset(sectionds.Tables("q_belmemex_last_test_scalar_data"), {"gmt_event"})
        For Each row As DataRow In rowset
            testDataset = General.copySelectionToNewDataset(sectionds.Tables("AABatchData"), "gmt_event = '" & row.Item("gmt_event") & "'", "NewDataSet")
            testDataset.Merge(General.copySelectionToNewDataset(sectionds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & row.Item("gmt_event") & "'", "NewDataSet"))
            addTestWithAA(testDataset)
        Next
    End Sub

    ''' <summary>
    ''' Draws one test's row of values. If an AABatchData row carries the line-to-line voltage
    ''' average type, the voltage, current, power factor, efficiency, impedance and date labels are
    ''' cloned. Otherwise, if a phase-1 current row exists, only the averaged current value and its
    ''' date are cloned. With neither, no label is added.
    ''' </summary>
    Public Sub addTestWithAA(ByRef testds As DataSet)
        If Not General.isValidDatatable(testds, "AABatchData") Then
            Return
        End If

        Dim decVoltLtNCrest1_19_MLOC As Double
        Dim decVoltLtNCrest2_23_MLOC As Double
        Dim decVoltLtNCrest3_27_MLOC As Double
        Dim decVoltLtNCrestAvg_19_MLOC As Double
        Dim decVoltLtNTHD1_20_MLOC As Double
        Dim decVoltLtNTHD2_24_MLOC As Double
        Dim decVoltLtNTHD3_28_MLOC As Double
        Dim decVoltLtNTHDAvg_20_MLOC As Double
        Dim decCurrent_Phase_1_MLOC As Double
        Dim decCurrent_Phase_2_MLOC As Double
        Dim decCurrent_Phase_3_MLOC As Double
        Dim decCurrentDelta As Double

        decVoltLtNCrest1_19_MLOC = 0.0
        decVoltLtNCrest2_23_MLOC = 0.0
        decVoltLtNCrest3_27_MLOC = 0.0
        decVoltLtNCrestAvg_19_MLOC = 0.0
        decVoltLtNTHD1_20_MLOC = 0.0
        decVoltLtNTHD2_24_MLOC = 0.0
        decVoltLtNTHD3_28_MLOC = 0.0
        decVoltLtNTHDAvg_20_MLOC = 0.0
        decCurrent_Phase_1_MLOC = 0.0
        decCurrent_Phase_2_MLOC = 0.0
        decCurrent_Phase_3_MLOC = 0.0
        decCurrentDelta = 0.0

        ' The constant is compared as a quoted string inside the filter, so it matches the
        ' column's text value.
        Dim VADrows() As DataRow = testds.Tables("AABatchData").Select("belmemex_mloc_type_id = '" & VoltLtLFundRMSavg_12_MLOC & "'")   'Volt line to line
        Dim CDrows() As DataRow = testds.Tables("AABatchData").Select("belmemex_mloc_type_id = '" & Current_Phase_1_MLOC & "'")         'Current Phase 1
        Dim voltage As String
        Dim tempdate As DateTime
        Dim screendate As String
        ' Any exception outside the two inner Try blocks, including a date that will not parse
        ' back, lands in the outer Catch with a message box; labels already cloned for this test
        ' stay in the section.
        Try
            ' The date shown comes from the first AABatchData row of the test.
            voltage = testds.Tables("AABatchData").Rows(0).Item("display_gmt_event") 'Date 1
            Dim sectionDate As String = BelmemexTimeZoneInformation.FormatDisplayDateTime(voltage, ui.DateTimeFormat)
            ' The date is reformatted for display and then parsed back with the same patterns.
            ' ToShortDateString drops the time.
            tempdate = DateTime.ParseExact(sectionDate, BelmemexTimeZoneInformation.DisplayDateTimePattern(ui.DateTimeFormat), Globalization.CultureInfo.CurrentCulture)
            screendate = tempdate.ToShortDateString()
            If VADrows.Length <> 0 Then
                addLabelClone(Me.Sections(1), voltageavg, getDisplayValueUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSavg_12_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSavg_12_MLOC), VoltLtLFundRMSavg_12_MLOC)
                addLabelClone(Me.Sections(1), voltageimbal, getDisplayValueUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSImbal_13_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSImbal_13_MLOC), VoltLtLFundRMSImbal_13_MLOC)
                addLabelClone(Me.Sections(1), currentavg, getDisplayValueUsingMloc(testds.Tables("AABatchData"), AvgCurrent_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), AvgCurrent_MLOC), AvgCurrent_MLOC)
                'Voltage CF
                Try
                ' These getters return strings that become Double on assignment. A missing row
                ' gives "", which also throws InvalidCastException, so one absent phase drops the
                ' whole crest factor label.
                decVoltLtNCrest1_19_MLOC = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNCrest1_19_MLOC) 'phase A
                decVoltLtNCrest2_23_MLOC = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNCrest2_23_MLOC) 'phase B
                decVoltLtNCrest3_27_MLOC = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNCrest3_27_MLOC) 'phase C
                ' The crest factor shown is the plain mean of the three phase values, for example
                ' (1.40 + 1.42 + 1.44) / 3 = 1.42. A non-numeric value from a phase throws here,
                ' and the crest factor label is then left out.
                decVoltLtNCrestAvg_19_MLOC = (decVoltLtNCrest1_19_MLOC + decVoltLtNCrest2_23_MLOC + decVoltLtNCrest3_27_MLOC) / 3
                addLabelClone(Me.Sections(1), voltagecf, setToDecimalFormat(decVoltLtNCrestAvg_19_MLOC, 2))
                Catch ex As InvalidCastException
                End Try
                'Voltage THD
                Try
                decVoltLtNTHD1_20_MLOC = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNTHD1_20_MLOC) 'Phase A
                decVoltLtNTHD2_24_MLOC = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNTHD2_24_MLOC) 'Phase B
                decVoltLtNTHD3_28_MLOC = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNTHD3_28_MLOC) 'Phase C
                ' Same plain mean as the crest factor, for example (2.0 + 3.0 + 4.0) / 3 = 3.00;
                ' an absent or non-numeric phase skips only the THD label.
                decVoltLtNTHDAvg_20_MLOC = (decVoltLtNTHD1_20_MLOC + decVoltLtNTHD2_24_MLOC + decVoltLtNTHD3_28_MLOC) / 3
                addLabelClone(Me.Sections(1), voltagethd, setToDecimalFormat(decVoltLtNTHDAvg_20_MLOC, 2))
                Catch ex As InvalidCastException
                End Try
                ' These labels are cloned whether or not the two averaged labels above succeeded.
                addLabelClone(Me.Sections(1), currentFLA, getDisplayValueUsingMloc(testds.Tables("AABatchData"), PercentFullLoadAmp_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), PercentFullLoadAmp_MLOC), PercentFullLoadAmp_MLOC)
                addLabelClone(Me.Sections(1), currentimbal, getDisplayValueUsingMloc(testds.Tables("AABatchData"), CurrentFundRMSImbal_47_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), CurrentFundRMSImbal_47_MLOC), CurrentFundRMSImbal_47_MLOC)
                addLabelClone(Me.Sections(1), pf, getDisplayValueUsingMloc(testds.Tables("AABatchData"), PF_PhaseAverage_72_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), PF_PhaseAverage_72_MLOC), PF_PhaseAverage_72_MLOC)
                addLabelClone(Me.Sections(1), eff, getDisplayValueUsingMloc(testds.Tables("AABatchData"), ApproxEfficiency_77_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), ApproxEfficiency_77_MLOC), ApproxEfficiency_77_MLOC)
                addLabelClone(Me.Sections(1), impedimbal, getDisplayValueUsingMloc(testds.Tables("AABatchData"), ImpSelMag_Pos_93_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), ImpSelMag_Pos_93_MLOC), ImpSelMag_Pos_93_MLOC)
                ' Only the date part is shown; the time was dropped by ToShortDateString.
                addLabelClone(Me.Sections(1), powerdate, screendate)
            ElseIf CDrows.Length <> 0 Then
                ' No inner Try here, so a missing or non-numeric phase goes to the outer Catch and
                ' neither the current label nor its date is added. For example (10 + 12 + 11) / 3
                ' gives "11.00".
                decCurrent_Phase_1_MLOC = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), Current_Phase_1_MLOC)
                decCurrent_Phase_2_MLOC = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), Current_Phase_2_MLOC)
                decCurrent_Phase_3_MLOC = getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), Current_Phase_3_MLOC)
                decCurrentDelta = (decCurrent_Phase_1_MLOC + decCurrent_Phase_2_MLOC + decCurrent_Phase_3_MLOC) / 3
                addLabelClone(Me.Sections(1), currentdeltadb, setToDecimalFormat(decCurrentDelta, 2))
                ' The date goes through the background-color variant, so it gets the system
                ' control color and no stars.
                addLabelCloneWithBackGroundColor(Me.Sections(1), currentdate, screendate)
            End If

        Catch e As Exception
            MsgBox(MultiLang.Translate("Add Test Data Failed"))
        End Try


    End Sub

    ''' <summary>
    ''' Builds one AABatchData row per scalar row of each of the asset's test events, copying value,
    ''' status and precision and leaving severity_rank as DBNull. The baseline columns come from
    ''' dsBaseLineTests' first event with the same section and test type. Any exception makes it
    ''' return Nothing rather than a partial set.
    ''' </summary>
    Private Function BuildAADataset(ByVal ds As DataSet, ByVal dsBaseLineTests As DataSet, ByVal asset_org_site As String, ByVal asset_UUID As String) As DataSet
        Try
            Dim ads As DataSet
            Dim drNew As DataRow
            Dim dataRow As DataRow
            Dim drTestItem As DataRow

            ads = BelmemexDataset.GetAlarmDataset
            For Each drTestItem In ds.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "'")
                Dim parms() As DataRow = dsBaseLineTests.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_as_sect_id = '" & drTestItem.Item("belmemex_as_sect_id") & "' and test_type_id = '" & drTestItem.Item("test_type_id") & "'")
                For Each dataRow In ds.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and gmt_event = '" & drTestItem.Item("gmt_event") & "'")
                    drNew = ads.Tables("AABatchData").NewRow
                    drNew("asset_org_site") = dataRow("asset_org_site")
                    drNew("asset_id") = dataRow("asset_id")
                    drNew("asset_UUID") = dataRow("asset_UUID").ToString()
                    drNew("belmemex_mloc_id") = dataRow("belmemex_mloc_id")
                    drNew("belmemex_mloc_type_id") = dataRow("belmemex_mloc_type_id")
                    drNew("data_value") = dataRow("data_value")
                    drNew("data_status") = dataRow("lc_status")
                    drNew("severity_rank") = DBNull.Value
                    drNew("Display_label") = dataRow("data_value")
                    drNew("belmemex_ml_name") = dataRow("belmemex_ml_name")
                    drNew("belmemex_eu_name") = dataRow("belmemex_eu_name")
                    drNew("Precision") = dataRow("decimal_point")
                    drNew("belmemex_as_sect_id") = drTestItem.Item("belmemex_as_sect_id")
                    'Baseline 
                    If parms.Length > 0 Then
                        ' Baseline values are copied only when the baseline event differs from
                        ' this row's event; when the latest test is itself the baseline, those
                        ' columns stay empty.
                        If parms(0)("gmt_event") <> dataRow("gmt_event") Then
                            Dim dr() As DataRow = dsBaseLineTests.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_mloc_type_id = '" & dataRow("belmemex_mloc_type_id") & "' and gmt_event = '" & parms(0)("gmt_event") & "'")
                            ' With no matching baseline row the baseline columns stay empty.
                            If dr.Length > 0 Then
                            drNew("baseline_value") = dr(0)("data_value")
                            drNew("baseline_status") = dr(0)("lc_status")
                            drNew("baseline_display_label") = dr(0)("data_value")
                            End If
                        End If
                    End If
                    drNew("gmt_event") = dataRow("gmt_event")
                    drNew("display_gmt_event") = drTestItem.Item("display_gmt_event")
                    ads.Tables("AABatchData").Rows.Add(drNew)
                Next
            Next
            Return ads
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Uses the first row with the given type id. A data_status other than "0" returns
    ''' display_label as is; "0" formats it to the row's Precision, e.g. "459.8734" with Precision 1
    ''' becomes "459.9". With no table data or no row it returns "".
    ''' </summary>
    Public Function getDisplayValueUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim retstring As String = ""
        If General.isValidDatatable(dt) Then
            Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If rows.Length <> 0 Then
                If rows(0).Item("data_status") <> "0" Then
                    retstring = rows(0).Item("display_label")
                Else
                    retstring = setToDecimalFormat(rows(0).Item("display_label"), rows(0).Item("Precision"))
                End If
            End If
        End If
        If retstring Is Nothing Then retstring = ""
        Return retstring
    End Function

    ''' <summary>
    ''' Parses with Single, so about seven significant digits survive, then applies FormatNumber
    ''' with decimal_point digits. Text that does not parse comes back unchanged, e.g. "N/A" stays
    ''' "N/A". The Double callers here are converted to text before the parse.
    ''' </summary>
    Private Function setToDecimalFormat(ByVal data_value As String, ByVal decimal_point As Integer) As String
        Try
            Dim floatValue As Single = Single.Parse(data_value)
            Return FormatNumber(floatValue, decimal_point)
        Catch ex As Exception
            Return data_value
        End Try
    End Function

    ''' <summary>
    ''' Returns "" when there is no data or no row, but Nothing when display_color is DBNull.
    ''' addLabelClone treats "" as a color code and Nothing as none, which decides whether stars are
    ''' added.
    ''' </summary>
    Public Function getDisplayColorUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim retstring As String = ""
        If General.isValidDatatable(dt) Then
            Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If rows.Length <> 0 Then
                If rows(0).Item("display_color") Is DBNull.Value Then
                    retstring = Nothing
                Else
                    retstring = rows(0).Item("display_color")
                End If

            End If
        End If
        Return retstring
    End Function
    ''' <summary>
    ''' Same lookup as getDisplayValueUsingMloc but always formats to two decimals, giving the
    ''' per-phase values that addTestWithAA averages.
    ''' </summary>
    Public Function getDisplayValueUsingMlocwithoutlabel(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim retstring As String = ""
        If General.isValidDatatable(dt) Then
            Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If rows.Length <> 0 Then
                If rows(0).Item("data_status") <> "0" Then
                    retstring = rows(0).Item("display_label")
                Else
                    retstring = setToDecimalFormat(rows(0).Item("display_label"), 2)
                End If
            End If
        End If
        If retstring Is Nothing Then retstring = ""
        Return retstring
    End Function
    ''' <summary>
    ''' Returns the first matching row's severity_rank as text, "" when no row matches, and the
    ''' translated "None" when the table has no data. addLabelClone converts the result with CInt,
    ''' so both fallbacks end in its empty Catch.
    ''' </summary>
    Public Function getseverityrankUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
        Dim retstring As String = ""
        If General.isValidDatatable(dt) Then
            Dim rows() As DataRow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
            If rows.Length <> 0 Then
                retstring = rows(0).Item("severity_rank")
            End If
        Else
            retstring = MultiLang.Translate("None")
        End If
        If retstring Is Nothing Then retstring = ""

        Return retstring
    End Function

    ''' <summary>
    ''' Placed and named exactly as in addLabelClone, but it never appends stars and always sets the
    ''' copy's background to the system control color.
    ''' </summary>
    Public Function addLabelCloneWithBackGroundColor(ByRef section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label, Optional newtext As String = Nothing) As Boolean
        Dim lc_xpos As Double = 0
        Dim lc_ypos As Double = 0

        Dim retcode As Boolean = True
        Dim alarmString As String = ""

        lc_xpos = somelabel.Location.X
        lc_ypos = somelabel.Location.Y


        lc_ypos += lastrowpos

        Try
            Dim templabel As GrapeCity.ActiveReports.SectionReportModel.Label
            templabel = ReportsUtility.copyLabel(somelabel)
            templabel.Visible = True
            templabel.Location = New System.Drawing.PointF(lc_xpos, lc_ypos)
            templabel.Name &= "BelmeMex" & stupidindex

            stupidindex += 1
            If newtext IsNot Nothing Then
                templabel.Text = newtext
            End If
            templabel.BackColor = System.Drawing.SystemColors.Control
            section.Controls.Add(templabel)

        Catch e As System.Exception
            retcode = False
        End Try

        Return retcode

    End Function

    ''' <summary>
    ''' Moves lastrowpos down 1.5, shows the existing noteL control there at X 5 without cloning it,
    ''' and grows Detail by 1.6 when the new row is within 0.25 of its bottom. For example, with
    ''' height 3 and lastrowpos 2.0 the row becomes 3.5, which is past 2.75, so the height becomes
    ''' 4.6.
    ''' </summary>
    Private Sub AddNote()
        Dim xpos As Double = 5
        Dim ypos As Double = 0

        lastrowpos += 1.5
        ypos = lastrowpos
        If lastrowpos > (Detail.Height - 0.25) Then
            Detail.Height += 1.6
        End If

        noteL.Location = New System.Drawing.PointF(xpos, ypos)
        noteL.Visible = True
    End Sub

    ''' <summary>
    ''' Draws a header row. With lastrowpos 2.0, Line3 goes to its template Y plus 2.0, the group
    ''' headings sit at 2.0, the sub-headings in between sit at 2.25, and Line5 goes to its template
    ''' Y plus 1.955. The method leaves lastrowpos 0.045 lower than it found it.
    ''' </summary>
    Public Sub FireDetail()
        addHorizLineClone(Me.Sections(1), Line3, lastrowpos)

        addJustLabelClone(Me.Sections(1), assetnameH)
        addJustLabelClone(Me.Sections(1), powerdateH)
        addJustLabelClone(Me.Sections(1), currentdateH)

        addJustLabelClone(Me.Sections(1), voltageH)
        lastrowpos += 0.25D

        addJustLabelClone(Me.Sections(1), voltageavgH)
        addJustLabelClone(Me.Sections(1), voltageimbalH)
        addJustLabelClone(Me.Sections(1), voltagecfH)
        addJustLabelClone(Me.Sections(1), voltagethdH)

        addJustLabelClone(Me.Sections(1), currentavgH)
        addJustLabelClone(Me.Sections(1), currentflaL)
        addJustLabelClone(Me.Sections(1), currentimbalH)
        lastrowpos -= 0.25D

        addJustLabelClone(Me.Sections(1), pfH)
        addJustLabelClone(Me.Sections(1), effH)
        addJustLabelClone(Me.Sections(1), impedimbalH)
        addJustLabelClone(Me.Sections(1), currentdeltadbL)
        addJustLabelClone(Me.Sections(1), conditioncodeL)

        lastrowpos -= (0.045)
        addHorizLineClone(Me.Sections(1), Line5, lastrowpos)

    End Sub

    ''' <summary>
    ''' Unlike the other clone helpers, it uses lastrowpos as the absolute Y and ignores the
    ''' template's own Y. It also keeps the template's name unchanged, with no counter added.
    ''' </summary>
    Public Function addJustLabelClone(ByRef section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef somelabel As GrapeCity.ActiveReports.SectionReportModel.Label) As Boolean
        Dim retcode As Boolean = True
        Try
            Dim templabel As GrapeCity.ActiveReports.SectionReportModel.Label
            templabel = ReportsUtility.copyLabel(somelabel)
            templabel.Visible = True
            templabel.Location = New System.Drawing.PointF(templabel.Location.X, lastrowpos)
            section.Controls.Add(templabel)

        Catch e As System.Exception
            retcode = False
        End Try
        Return retcode
    End Function

    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format
    End Sub

End Class
