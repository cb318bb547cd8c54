' Builds a landscape watch-list report whose Detail section is filled at runtime by cloning hidden
' template labels and lines once per asset. forminitialize fills the page-header fields, then
' calls addAsset, which looks up each asset's health-change and latest-test rows and passes the
' formatted texts to the clone helpers. All helpers share the vertical cursor lastrowpos and the
' counters labelIndex and linecount. Each clone is placed at the cursor, and each added line
' raises linecount; when it reaches 22, createHeader repeats the column headers. Detail is
' stretched whenever the cursor passes its height.
Imports belmemex.util

Namespace belmemex.report
Public Class WatchListReport
    Inherits BaseReport

    ''' <summary>
    ''' Vertical cursor inside Detail, in report units, where the next cloned row is placed. It
    ''' starts at 0, so the designed headers occupy 0 to 0.75 and addAsset's first row lands at 0.5
    ''' + 0.25 = 0.75.
    ''' </summary>
    Protected lastrowpos As Double = 0.0
    ''' <summary>
    ''' Suffix appended to each cloned label or line name, so every control added to Detail gets a
    ''' distinct name.
    ''' </summary>
    Protected labelIndex As Integer = 0
    Protected defaultdetailheight As Double
    Public pdo As Object
    Public ui As Object
    Public ShowColor As Boolean

    ''' <summary>
    ''' Becomes False only when addAsset gets through its loop without an exception reaching the
    ''' outer Catch.
    ''' </summary>
    Public is_empty As Boolean = True
    Public heightdiff As Double = 0.0
    ''' <summary>
    ''' Rows since the last header block. addHorizLineClone compares it with 22 to decide when to
    ''' repeat the column headers.
    ''' </summary>
    Public linecount As Integer = 0

    ''' <summary>
    ''' Set by addAsset to the number of ordered rows plus 2.
    ''' </summary>
    Public endPageCount As Integer = 0
    ''' <summary>
    ''' Counts loop passes that reach the end of the body, including passes where cloning failed
    ''' silently, but not assets skipped for lacking a health-change row.
    ''' </summary>
    Public assetCount As Integer = 0
    Protected first_record_empty As Boolean = True

    Public Const RTG_MLOC As Integer = 15
    Public Const CTG_MLOC As Integer = 88
    Public Const RES_MLOC As Integer = 29
    Public Const RES_IMB_MLOC As Integer = 4
    Public Const IND_MLOC As Integer = 38
    Public Const IND_IMB_MLOC As Integer = 3
    Public Const TEST_VOLT_MLOC As Integer = 71
    Public Const AC_STANDARD_ID As Integer = 5
    Public Const DC_STANDARD_ID As Integer = 7
    Public Const Sync_ID As Integer = 6
    Public Const ResistorBank_ID As Integer = 8

    ''' <summary>
    ''' Template controls. The H-suffixed labels and Line3 are the column headers, while the row
    ''' labels and testLine are hidden in the designer and only their visible clones appear.
    ''' </summary>
    Private summaryL As GrapeCity.ActiveReports.SectionReportModel.Label
    Private watchListNameH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private watchListName As GrapeCity.ActiveReports.SectionReportModel.Label
    Private Label As GrapeCity.ActiveReports.SectionReportModel.Label
    Private siteNameH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private siteName As GrapeCity.ActiveReports.SectionReportModel.Label
    Private assetNameH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private criticalityH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private orderH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private typeH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private lastEmaxTestDateH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private lastMceTestDateH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private assetName As GrapeCity.ActiveReports.SectionReportModel.Label
    Private criticality As GrapeCity.ActiveReports.SectionReportModel.Label
    Private lastMceTestDate As GrapeCity.ActiveReports.SectionReportModel.Label
    Private type As GrapeCity.ActiveReports.SectionReportModel.Label
    Private lastEmaxTestDate As GrapeCity.ActiveReports.SectionReportModel.Label
    Private order As GrapeCity.ActiveReports.SectionReportModel.Label
    Private testLine As GrapeCity.ActiveReports.SectionReportModel.Line
    Private Line3 As GrapeCity.ActiveReports.SectionReportModel.Line
    Private conditionCodeChangeH As GrapeCity.ActiveReports.SectionReportModel.Label
    Private conditionCodeChange As GrapeCity.ActiveReports.SectionReportModel.Label
    Private remarksTextBox As GrapeCity.ActiveReports.SectionReportModel.RichTextBox
    Private WithEvents dateTime As GrapeCity.ActiveReports.SectionReportModel.Label

    ''' <summary>
    ''' Translation runs after InitializeComponent, so the designer-created controls in all three
    ''' sections already exist when their texts are translated.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Dim tmpPageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = PageHeader
        Dim tmpDetail As GrapeCity.ActiveReports.SectionReportModel.Detail = Detail
        Dim tmpPageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = PageFooter
        ReportTranslator.TranslateReportControls(tmpPageHeader, tmpDetail, tmpPageFooter)
        PageFooter = tmpPageFooter
        Detail = tmpDetail
        PageHeader = tmpPageHeader
    End Sub

    ''' <summary>
    ''' Requires at least one asset row, plus matching health-change and site rows. The first asset
    ''' by ordering_seq supplies segment_site, and its site's user_tag_ident becomes the
    ''' organisation part of the "org/agent" header. pdo and ui are Object, so their members are
    ''' resolved at run time.
    ''' </summary>
    Public Sub forminitialize(ByRef asset_dataset As DataSet, ByVal this_rpt_date As String, ByVal watchlist_name As String, ByRef sites_dataset As DataSet)
        Dim latest_test_dataset As New DataSet
        Dim severity_rank_dataset As New DataSet
        latest_test_dataset = pdo.getAssetLastTestDateByHealthLevel(True, , asset_dataset)
        severity_rank_dataset = pdo.getAssetLastHealthLevelChange(True, , asset_dataset)
        ' The sorted rows drive both the site lookup here and the row order that addAsset renders.
        Dim asSeverityRank() As DataRow = asset_dataset.Tables("item").Select("", "ordering_seq ASC")
        Dim lastSevRankUpdate() As DataRow = severity_rank_dataset.Tables("q_belmemex_last_health_level_change").Select("asset_UUID = '" & asSeverityRank(0).Item("asset_UUID").ToString & "'")

        Dim agentName As String = CStr(ui.activeselection.agent.agent_name)
        Dim orgShortName As String = sites_dataset.Tables("site").Select("site_code='" & lastSevRankUpdate(0).Item("segment_site") & "'")(0).Item("user_tag_ident")
        dateTime.Text = this_rpt_date
        watchListName.Text = watchlist_name
        siteName.Text = orgShortName & "/" & agentName

        addAsset(asset_dataset, latest_test_dataset, asSeverityRank, severity_rank_dataset)

    End Sub

    ''' <summary>
    ''' The outer Try ends the whole pass silently on any exception, leaving is_empty True. Each
    ''' asset adds one 0.25-high row of seven cells plus a separator line.
    ''' </summary>
    Public Sub addAsset(ByRef asset_dataset As DataSet, ByRef latest_test_dataset As DataSet, ByRef row_list_items_datarows() As DataRow, ByRef severity_rank_dataset As DataSet)
        Dim rowValue As DataRow
        Dim tmpObject As Object
        Dim assetIBASO As String = ""
        Dim assetIBASU As String = ""
        Dim pdmantosoverflag As Integer = 0
        Dim pdmantsuoverflag As Integer = 0

        ' Together with the 0.25 below, this moves the cursor 0.75 past the header area before the
        ' first row.
        lastrowpos += 0.5

        ' Starting at 2 means 20 rows fill the first block before linecount reaches 22 in
        ' addHorizLineClone.
        linecount += 2
        Try
            lastrowpos += 0.25
            endPageCount = row_list_items_datarows.Length + 2

            For Each rowValue In row_list_items_datarows

                Dim assetInfoRow As DataRow() = severity_rank_dataset.Tables("q_belmemex_last_health_level_change").Select("asset_UUID = '" & rowValue.Item("asset_UUID").ToString & "'")
                ' Class id 2 is the test shown in the Emax column; id 1 below feeds the MCE
                ' column. A missing row shows a translated placeholder instead of a date.
                Dim assetLastEmaxTestDateInfoRow As DataRow() = latest_test_dataset.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & rowValue.Item("asset_UUID").ToString & "' AND belmemex_tech_class_id = '2'")
                Dim assetLastEmaxTestDate As String
                If assetLastEmaxTestDateInfoRow.Length = 0 Then
                    assetLastEmaxTestDate = MultiLang.Translate("No Emax")
                Else
                    ' Only the first 19 characters are passed to CDate, then converted for display
                    ' by the time-zone helper.
                    assetLastEmaxTestDate = assetLastEmaxTestDateInfoRow(0).Item("Latest_Test_Date").Substring(0, 19)
                    assetLastEmaxTestDate = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(assetLastEmaxTestDate))
                End If

                Dim assetLastMceTestDateInfoRow As DataRow() = latest_test_dataset.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & rowValue.Item("asset_UUID").ToString & "' AND belmemex_tech_class_id = '1'")
                Dim assetLastMceTestDate As String
                If assetLastMceTestDateInfoRow.Length = 0 Then
                    assetLastMceTestDate = MultiLang.Translate("No MCE")
                Else
                    assetLastMceTestDate = assetLastMceTestDateInfoRow(0).Item("Latest_Test_Date").Substring(0, 19)
                    assetLastMceTestDate = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(assetLastMceTestDate))
                End If

                Dim assetCriticality As String
                Try
                    ' An empty assetInfoRow throws here, and the Catch turns that into
                    ' "Un-Assigned" before the skip check below.
                    If (assetInfoRow(0).Item("criticality") Is System.DBNull.Value) Then
                        assetCriticality = (MultiLang.Translate("Un-Assigned"))
                    Else
                        assetCriticality = assetInfoRow(0).Item("criticality")
                    End If
                Catch ex As Exception
                    assetCriticality = (MultiLang.Translate("Un-Assigned"))
                End Try

                Dim assetHealthchangeUpdate As String
                ' This reads assetInfoRow(0) outside any inner Try. An asset with no health-change
                ' row has nothing to show here, so it is skipped and the loop goes on to the next.
                If assetInfoRow.Length = 0 Then
                    Continue For
                End If
                If Not (assetInfoRow(0).Item("lc_gmt_last_health_level_chg") Is System.DBNull.Value) Then
                    assetHealthchangeUpdate = assetInfoRow(0).Item("lc_gmt_last_health_level_chg").Substring(0, 19)
                    assetHealthchangeUpdate = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(assetHealthchangeUpdate))
                Else
                    assetHealthchangeUpdate = MultiLang.Translate("Un-Assigned")
                End If

                Dim assetCondition As String = assetInfoRow(0).Item("belmemex_health_name")
                Dim assetName As String = assetInfoRow(0).Item("user_tag_ident")
                ' Names longer than 25 characters are cut to 20. A 30-character name keeps its
                ' first 20, while a 25-character name is kept whole.
                If assetName.Length > 25 Then
                    assetName = assetName.Substring(0, 20)
                End If

                Try
                    Dim assetOrder As Integer = rowValue.Item("ordering_seq")
                    addLabelClone(Me.Sections(1), Me.order, assetOrder)
                    ' Only the name cell receives lc_color_code, so only it is tinted, and only
                    ' when ShowColor is True.
                    addLabelCloneCondition(Me.Sections(1), Me.assetName, assetName, assetInfoRow(0).Item("lc_color_code"))
                    addLabelClone(Me.Sections(1), Me.criticality, assetCriticality)
                    addLabelClone(Me.Sections(1), Me.type, assetInfoRow(0).Item("belmemex_as_type_name"))
                    addLabelClone(Me.Sections(1), Me.lastEmaxTestDate, assetLastEmaxTestDate)
                    addLabelClone(Me.Sections(1), Me.lastMceTestDate, assetLastMceTestDate)
                    addLabelClone(Me.Sections(1), Me.conditionCodeChange, assetHealthchangeUpdate)
                    ' The separator sits 0.25 below the row's top, which also becomes the next
                    ' row's top. Rows at 0.75 and 1.0 get lines at 1.0 and 1.25.
                    lastrowpos += 0.25
                    addHorizLineClone(Me.Sections(1), Me.testLine, lastrowpos)

                Catch ex2 As Exception
                End Try

                assetCount += 1
            Next

            'Resize Detail height
            linecount += 1
            ' Grows Detail exactly to the cursor. With Detail at 5.665972 and lastrowpos 6.0,
            ' heightdiff is about 0.334 and the new height is 6.0.
            If lastrowpos > Detail.Height Then
                heightdiff = lastrowpos - Detail.Height
                Detail.Height = CType(Detail.Height + heightdiff, Single)
            End If

            ' Runs only after the loop finishes. Any earlier exception skips it and the flag
            ' below.
            asset_dataset.AcceptChanges()
            is_empty = False
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies the template, shows it at the current cursor keeping the template's X, and gives it a
    ''' unique name. new_text replaces the copied text only when supplied. Any failure is caught and
    ''' reported only through the False return.
    ''' </summary>
    Public Function addLabelClone(ByRef incoming_section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef some_label As GrapeCity.ActiveReports.SectionReportModel.Label, Optional ByVal new_text As String = Nothing, Optional ByVal lc_color_code As String = Nothing) As Boolean

        Dim successful As Boolean = True
        Dim err_msg As String = ""

        Try
            Dim newlabel As GrapeCity.ActiveReports.SectionReportModel.Label
            Dim colorValue As Integer
            newlabel = ReportsUtility.copyLabel(some_label)
            newlabel.Visible = True
            newlabel.Location = New PointF(newlabel.Location.X, CSng(lastrowpos))
            newlabel.Name = newlabel.Name & "BelmeMex" & labelIndex
            labelIndex += 1

            If Not new_text Is Nothing Then
                newlabel.Text = new_text
            End If

            ' Both operands of And are evaluated. The colour string is converted to a Win32
            ' integer, and the text is forced to black on the tinted background.
            If Not lc_color_code Is Nothing And ShowColor = True Then
                colorValue = General.convertRGBStringToInteger(lc_color_code)
                newlabel.BackColor = System.Drawing.ColorTranslator.FromWin32(colorValue)
                newlabel.ForeColor = Color.Black
            End If

            incoming_section.Controls.Add(newlabel)

        Catch ex As Exception
            successful = False
        End Try

        Return successful

    End Function

    ''' <summary>
    ''' A negative y_position, the default, means the current cursor. Only Y1 and Y2 are set, so the
    ''' copy keeps the template's X span.
    ''' </summary>
    Public Sub addHorizLineClone(ByRef incoming_section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef report_line As GrapeCity.ActiveReports.SectionReportModel.Line, Optional ByVal y_position As Double = -1)

        Dim newline As GrapeCity.ActiveReports.SectionReportModel.Line
        newline = ReportsUtility.copyLine(report_line)
        If y_position < 0 Then
            y_position = lastrowpos
        End If
        newline.Y1 = CType(y_position, Single)
        newline.Y2 = CType(y_position, Single)
        newline.Visible = True
        newline.Name = newline.Name & "BelmeMex" & labelIndex
        labelIndex += 1
        incoming_section.Controls.Add(newline)

        linecount += 1
        ' Trace: after 20 rows linecount hits 22. Detail grows by defaultdetailheight, the cursor
        ' moves 0.1, and linecount resets to 0. createHeader's own line makes it 1, and its += 1
        ' makes it 2, so each later block also holds 20 rows.
        If linecount >= 22 Then
            Try
                Detail.Height = CType(Detail.Height + defaultdetailheight, Single)
                lastrowpos += 0.1
                linecount = 0
                createHeader()
            Catch ex As Exception
            End Try
        End If

        'Resize onscreen Detail height
        If lastrowpos > Detail.Height Then
            heightdiff = lastrowpos - Detail.Height
            Detail.Height = CType(Detail.Height + heightdiff, Single)
        End If

    End Sub

    ''' <summary>
    ''' Same as addLabelClone, except the label sits 0.03 lower than the row's other cells. It is
    ''' used only for the asset-name cell, whose template is 0.1875 high against 0.25 for the
    ''' others.
    ''' </summary>
    Public Function addLabelCloneCondition(ByRef incoming_section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef some_label As GrapeCity.ActiveReports.SectionReportModel.Label, Optional ByVal new_text As String = Nothing, Optional ByVal lc_color_code As String = Nothing) As Boolean

        Dim successful As Boolean = True
        Dim err_msg As String = ""

        Try
            Dim newlabel As GrapeCity.ActiveReports.SectionReportModel.Label
            Dim colorValue As Integer
            newlabel = ReportsUtility.copyLabel(some_label)
            newlabel.Visible = True
            newlabel.Location = New PointF(newlabel.Location.X, CSng(lastrowpos + 0.03))
            newlabel.Name = newlabel.Name & "BelmeMex" & labelIndex
            labelIndex += 1

            If Not new_text Is Nothing Then
                newlabel.Text = new_text
            End If

            If Not lc_color_code Is Nothing And ShowColor = True Then
                colorValue = General.convertRGBStringToInteger(lc_color_code)
                newlabel.BackColor = System.Drawing.ColorTranslator.FromWin32(colorValue)
                newlabel.ForeColor = Color.Black
            End If

            incoming_section.Controls.Add(newlabel)

        Catch ex As Exception
            successful = False
        End Try

        Return successful

    End Function

    ''' <summary>
    ''' Clones the seven header labels at the cursor and draws the heavy Line3 0.56 below their top.
    ''' It then leaves the cursor 0.75 lower in total (0.435 + 0.315), matching the designed header
    ''' block.
    ''' </summary>
    Public Sub createHeader()

        addJustLabelClone(Me.Sections(1), Me.orderH)
        addJustLabelClone(Me.Sections(1), Me.assetNameH)
        addJustLabelClone(Me.Sections(1), Me.criticalityH)
        addJustLabelClone(Me.Sections(1), Me.typeH)
        addJustLabelClone(Me.Sections(1), Me.lastEmaxTestDateH)
        addJustLabelClone(Me.Sections(1), Me.lastMceTestDateH)
        addJustLabelClone(Me.Sections(1), Me.conditionCodeChangeH)
        lastrowpos += 0.435
        addHorizLineClone(Me.Sections(1), Me.Line3, lastrowpos + 0.125)
        linecount += 1
        lastrowpos += 0.315

    End Sub

    ''' <summary>
    ''' Unlike the row helpers, this neither renames the copy nor advances labelIndex.
    ''' </summary>
    Public Function addJustLabelClone(ByRef incoming_section As GrapeCity.ActiveReports.SectionReportModel.Section, ByRef some_label As GrapeCity.ActiveReports.SectionReportModel.Label) As Boolean

        Dim successful As Boolean = True

        Try
            Dim newlabel As GrapeCity.ActiveReports.SectionReportModel.Label
            newlabel = ReportsUtility.copyLabel(some_label)
            newlabel.Visible = True
            newlabel.Location = New PointF(newlabel.Location.X, CSng(lastrowpos))
            incoming_section.Controls.Add(newlabel)

        Catch ex As Exception
            successful = False
        End Try

        Return successful

    End Function

    ''' <summary>
    ''' Sets the footer's rich text, which appears on every page.
    ''' </summary>
    Public Function remarksLabel(ByVal remark_string As String) As Boolean

        remarksTextBox.Text = remark_string

    End Function

#Region "ActiveReports Designer generated code"
    Private WithEvents PageHeader As GrapeCity.ActiveReports.SectionReportModel.PageHeader = Nothing
    ''' <summary>
    ''' Sections are added as header, detail, footer, which is why Sections(1) in the cloning code
    ''' is Detail.
    ''' </summary>
    Private WithEvents Detail As GrapeCity.ActiveReports.SectionReportModel.Detail = Nothing
    Private WithEvents PageFooter As GrapeCity.ActiveReports.SectionReportModel.PageFooter = Nothing
    'BEGIN NOTE: THE NEXT PROCEDURE IS REQUIRED BY THE ACTIVEREPORTS DESIGNER
    'IT CAN BE MODIFIED USING THE ACTIVEREPORTS DESIGNER
    'NOTE: DO NOT MODIFY THE CODE IN THIS PROCEDURE IN THE CODE EDITOR
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WatchListReport))
        Me.Detail = New GrapeCity.ActiveReports.SectionReportModel.Detail()
        Me.assetNameH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.criticalityH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.orderH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.typeH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lastEmaxTestDateH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lastMceTestDateH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.assetName = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.criticality = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lastMceTestDate = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.type = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.lastEmaxTestDate = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.order = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.testLine = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.Line3 = New GrapeCity.ActiveReports.SectionReportModel.Line()
        Me.conditionCodeChangeH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.conditionCodeChange = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.PageHeader = New GrapeCity.ActiveReports.SectionReportModel.PageHeader()
        Me.summaryL = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.watchListNameH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.watchListName = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.Label = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.siteNameH = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.siteName = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.dateTime = New GrapeCity.ActiveReports.SectionReportModel.Label()
        Me.PageFooter = New GrapeCity.ActiveReports.SectionReportModel.PageFooter()
        Me.remarksTextBox = New GrapeCity.ActiveReports.SectionReportModel.RichTextBox()
        CType(Me.assetNameH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.criticalityH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.orderH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.typeH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lastEmaxTestDateH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lastMceTestDateH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.assetName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.criticality, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lastMceTestDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.type, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lastEmaxTestDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.order, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.conditionCodeChangeH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.conditionCodeChange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.summaryL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.watchListNameH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.watchListName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.siteNameH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.siteName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dateTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'Detail
        '
        Me.Detail.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.assetNameH, Me.criticalityH, Me.orderH, Me.typeH, Me.lastEmaxTestDateH, Me.lastMceTestDateH, Me.assetName, Me.criticality, Me.lastMceTestDate, Me.type, Me.lastEmaxTestDate, Me.order, Me.testLine, Me.Line3, Me.conditionCodeChangeH, Me.conditionCodeChange})
        Me.Detail.Height = 5.665972!
        Me.Detail.Name = "Detail"
        '
        'assetNameH
        '
        Me.assetNameH.Height = 0.5!
        Me.assetNameH.HyperLink = Nothing
        Me.assetNameH.Left = 0.5!
        Me.assetNameH.Name = "assetNameH"
        Me.assetNameH.Style = "font-size: 11pt; font-weight: bold; text-align: left; vertical-align: bottom"
        Me.assetNameH.Text = "  Asset  Name"
        Me.assetNameH.Top = 0.0!
        Me.assetNameH.Width = 1.875!
        '
        'criticalityH
        '
        Me.criticalityH.Height = 0.5!
        Me.criticalityH.HyperLink = Nothing
        Me.criticalityH.Left = 2.375!
        Me.criticalityH.Name = "criticalityH"
        Me.criticalityH.Style = "font-size: 11pt; font-weight: bold; text-align: left; vertical-align: bottom"
        Me.criticalityH.Text = "Criticality"
        Me.criticalityH.Top = 0.0!
        Me.criticalityH.Width = 1.014583!
        '
        'orderH
        '
        Me.orderH.Height = 0.5!
        Me.orderH.HyperLink = Nothing
        Me.orderH.Left = 0.0!
        Me.orderH.Name = "orderH"
        Me.orderH.Style = "font-size: 11pt; font-weight: bold; text-align: center; vertical-align: bottom"
        Me.orderH.Text = "Order"
        Me.orderH.Top = 0.0!
        Me.orderH.Width = 0.5!
        '
        'typeH
        '
        Me.typeH.Height = 0.5!
        Me.typeH.HyperLink = Nothing
        Me.typeH.Left = 3.375!
        Me.typeH.Name = "typeH"
        Me.typeH.Style = "font-size: 11pt; font-weight: bold; text-align: left; vertical-align: bottom"
        Me.typeH.Text = "Type"
        Me.typeH.Top = 0.0!
        Me.typeH.Width = 1.625!
        '
        'lastEmaxTestDateH
        '
        Me.lastEmaxTestDateH.Height = 0.5!
        Me.lastEmaxTestDateH.HyperLink = Nothing
        Me.lastEmaxTestDateH.Left = 5.0!
        Me.lastEmaxTestDateH.Name = "lastEmaxTestDateH"
        Me.lastEmaxTestDateH.Style = "font-size: 11pt; font-weight: bold; text-align: left; vertical-align: bottom"
        Me.lastEmaxTestDateH.Text = "Last Emax Test "
        Me.lastEmaxTestDateH.Top = 0.0!
        Me.lastEmaxTestDateH.Width = 1.5625!
        '
        'lastMceTestDateH
        '
        Me.lastMceTestDateH.Height = 0.5!
        Me.lastMceTestDateH.HyperLink = Nothing
        Me.lastMceTestDateH.Left = 6.5625!
        Me.lastMceTestDateH.Name = "lastMceTestDateH"
        Me.lastMceTestDateH.Style = "font-size: 11pt; font-weight: bold; text-align: left; vertical-align: bottom"
        Me.lastMceTestDateH.Text = "Last MCE Test"
        Me.lastMceTestDateH.Top = 0.0!
        Me.lastMceTestDateH.Width = 1.625!
        '
        'assetName
        '
        Me.assetName.Height = 0.1875!
        Me.assetName.HyperLink = Nothing
        Me.assetName.Left = 0.5!
        Me.assetName.MultiLine = False
        Me.assetName.Name = "assetName"
        Me.assetName.Style = "font-size: 10pt; font-weight: normal; text-align: left; vertical-align: middle; w" &
    "hite-space: nowrap"
        Me.assetName.Text = ""
        Me.assetName.Top = 0.5!
        Me.assetName.Visible = False
        Me.assetName.Width = 1.8125!
        '
        'criticality
        '
        Me.criticality.Height = 0.25!
        Me.criticality.HyperLink = Nothing
        Me.criticality.Left = 2.375!
        Me.criticality.Name = "criticality"
        Me.criticality.Style = "font-size: 9pt; font-weight: normal; text-align: left; vertical-align: middle; w" &
    "hite-space: nowrap"
        Me.criticality.Text = ""
        Me.criticality.Top = 0.5!
        Me.criticality.Visible = False
        Me.criticality.Width = 1.0!
        '
        'lastMceTestDate
        '
        Me.lastMceTestDate.Height = 0.25!
        Me.lastMceTestDate.HyperLink = Nothing
        Me.lastMceTestDate.Left = 6.5625!
        Me.lastMceTestDate.Name = "lastMceTestDate"
        Me.lastMceTestDate.Style = "font-size: 10pt; font-weight: normal; text-align: left; vertical-align: middle; w" &
    "hite-space: nowrap"
        Me.lastMceTestDate.Text = ""
        Me.lastMceTestDate.Top = 0.5!
        Me.lastMceTestDate.Visible = False
        Me.lastMceTestDate.Width = 1.625!
        '
        'type
        '
        Me.type.Height = 0.25!
        Me.type.HyperLink = Nothing
        Me.type.Left = 3.375!
        Me.type.Name = "type"
        Me.type.Style = "font-size: 10pt; font-weight: normal; text-align: left; vertical-align: middle; w" &
    "hite-space: nowrap"
        Me.type.Text = ""
        Me.type.Top = 0.5!
        Me.type.Visible = False
        Me.type.Width = 1.625!
        '
        'lastEmaxTestDate
        '
        Me.lastEmaxTestDate.Height = 0.25!
        Me.lastEmaxTestDate.HyperLink = Nothing
        Me.lastEmaxTestDate.Left = 5.0!
        Me.lastEmaxTestDate.Name = "lastEmaxTestDate"
        Me.lastEmaxTestDate.Style = "font-size: 10pt; font-weight: normal; text-align: left; vertical-align: middle; w" &
    "hite-space: nowrap"
        Me.lastEmaxTestDate.Text = ""
        Me.lastEmaxTestDate.Top = 0.5!
        Me.lastEmaxTestDate.Visible = False
        Me.lastEmaxTestDate.Width = 1.5625!
        '
        'order
        '
        Me.order.Height = 0.25!
        Me.order.HyperLink = Nothing
        Me.order.Left = 0.0!
        Me.order.Name = "order"
        Me.order.Style = "font-size: 10pt; font-weight: normal; text-align: center; vertical-align: middle; " &
    "white-space: nowrap"
        Me.order.Text = ""
        Me.order.Top = 0.5!
        Me.order.Visible = False
        Me.order.Width = 0.5!
        '
        'testLine
        '
        Me.testLine.Height = 0.0!
        Me.testLine.Left = 0.0!
        Me.testLine.LineWeight = 1.0!
        Me.testLine.Name = "testLine"
        Me.testLine.Top = 0.6875!
        Me.testLine.Visible = False
        Me.testLine.Width = 9.75!
        Me.testLine.X1 = 0.0!
        Me.testLine.X2 = 9.75!
        Me.testLine.Y1 = 0.6875!
        Me.testLine.Y2 = 0.6875!
        '
        'Line3
        '
        Me.Line3.Height = 0.0!
        Me.Line3.Left = 0.0!
        Me.Line3.LineWeight = 4.0!
        Me.Line3.Name = "Line3"
        Me.Line3.Top = 0.5625!
        Me.Line3.Width = 9.8125!
        Me.Line3.X1 = 0.0!
        Me.Line3.X2 = 9.8125!
        Me.Line3.Y1 = 0.5625!
        Me.Line3.Y2 = 0.5625!
        '
        'conditionCodeChangeH
        '
        Me.conditionCodeChangeH.Height = 0.5!
        Me.conditionCodeChangeH.HyperLink = Nothing
        Me.conditionCodeChangeH.Left = 8.1875!
        Me.conditionCodeChangeH.Name = "conditionCodeChangeH"
        Me.conditionCodeChangeH.Style = "font-size: 11pt; font-weight: bold; text-align: left; vertical-align: bottom"
        Me.conditionCodeChangeH.Text = "Condition Change"
        Me.conditionCodeChangeH.Top = 0.0!
        Me.conditionCodeChangeH.Width = 1.5625!
        '
        'conditionCodeChange
        '
        Me.conditionCodeChange.Height = 0.25!
        Me.conditionCodeChange.HyperLink = Nothing
        Me.conditionCodeChange.Left = 8.1875!
        Me.conditionCodeChange.Name = "conditionCodeChange"
        Me.conditionCodeChange.Style = "font-size: 10pt; font-weight: normal; text-align: left; vertical-align: middle; " &
    "white-space: nowrap"
        Me.conditionCodeChange.Text = ""
        Me.conditionCodeChange.Top = 0.5!
        Me.conditionCodeChange.Visible = False
        Me.conditionCodeChange.Width = 1.5625!
        '
        'PageHeader
        '
        Me.PageHeader.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.summaryL, Me.watchListNameH, Me.watchListName, Me.Label, Me.siteNameH, Me.siteName, Me.dateTime})
        Me.PageHeader.Height = 1.072222!
        Me.PageHeader.Name = "PageHeader"
        '
        'summaryL
        '
        Me.summaryL.Height = 0.375!
        Me.summaryL.HyperLink = Nothing
        Me.summaryL.Left = 0.0!
        Me.summaryL.Name = "summaryL"
        Me.summaryL.Style = "font-size: 16.2pt; font-weight: bold"
        Me.summaryL.Text = "Watch List Report"
        Me.summaryL.Top = 0.0!
        Me.summaryL.Width = 7.9375!
        '
        'watchListNameH
        '
        Me.watchListNameH.Height = 0.3125!
        Me.watchListNameH.HyperLink = Nothing
        Me.watchListNameH.Left = 0.0!
        Me.watchListNameH.Name = "watchListNameH"
        Me.watchListNameH.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
        Me.watchListNameH.Text = "Watch List :  "
        Me.watchListNameH.Top = 0.375!
        Me.watchListNameH.Width = 3.9375!
        '
        'watchListName
        '
        Me.watchListName.Height = 0.375!
        Me.watchListName.HyperLink = Nothing
        Me.watchListName.Left = 0.0!
        Me.watchListName.Name = "watchListName"
        Me.watchListName.Style = "font-size: 10.2pt; font-weight: normal; text-align: left; vertical-align: middle"
        Me.watchListName.Text = ""
        Me.watchListName.Top = 0.6875!
        Me.watchListName.Width = 3.9375!
        '
        'Label
        '
        Me.Label.Height = 0.3125!
        Me.Label.HyperLink = Nothing
        Me.Label.Left = 7.937!
        Me.Label.Name = "Label"
        Me.Label.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
        Me.Label.Text = "Date:"
        Me.Label.Top = 0.375!
        Me.Label.Width = 1.8125!
        '
        'siteNameH
        '
        Me.siteNameH.Height = 0.3125!
        Me.siteNameH.HyperLink = Nothing
        Me.siteNameH.Left = 3.9375!
        Me.siteNameH.Name = "siteNameH"
        Me.siteNameH.Style = "font-size: 10.2pt; font-weight: bold; text-align: left; vertical-align: middle"
        Me.siteNameH.Text = "Site/User :"
        Me.siteNameH.Top = 0.375!
        Me.siteNameH.Width = 4.0!
        '
        'siteName
        '
        Me.siteName.Height = 0.375!
        Me.siteName.HyperLink = Nothing
        Me.siteName.Left = 3.9375!
        Me.siteName.Name = "siteName"
        Me.siteName.Style = "font-size: 10.2pt; font-weight: normal; text-align: left; vertical-align: middle"
        Me.siteName.Text = ""
        Me.siteName.Top = 0.6875!
        Me.siteName.Width = 4.0!
        '
        'dateTime
        '
        Me.dateTime.Height = 0.375!
        Me.dateTime.HyperLink = Nothing
        Me.dateTime.Left = 7.937!
        Me.dateTime.Name = "dateTime"
        Me.dateTime.Style = "font-size: 10.2pt; font-weight: normal; text-align: left; vertical-align: middle"
        Me.dateTime.Text = ""
        Me.dateTime.Top = 0.687!
        Me.dateTime.Width = 1.812!
        '
        'PageFooter
        '
        Me.PageFooter.Controls.AddRange(New GrapeCity.ActiveReports.SectionReportModel.ARControl() {Me.remarksTextBox})
        Me.PageFooter.Height = 0.5!
        Me.PageFooter.Name = "PageFooter"
        '
        'remarksTextBox
        '
        Me.remarksTextBox.AutoReplaceFields = True
        Me.remarksTextBox.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.remarksTextBox.Height = 0.45!
        Me.remarksTextBox.Left = 0.0!
        Me.remarksTextBox.Name = "remarksTextBox"
        Me.remarksTextBox.RTF = resources.GetString("remarksTextBox.RTF")
        Me.remarksTextBox.Top = 0.0!
        Me.remarksTextBox.Width = 9.6875!
        '
        'WatchListReport
        '
        Me.MasterReport = False
        Me.PageSettings.Margins.Bottom = 0.5!
        Me.PageSettings.Margins.Left = 0.5!
        Me.PageSettings.Margins.Right = 0.5!
        Me.PageSettings.Margins.Top = 0.5!
        Me.PageSettings.Orientation = GrapeCity.ActiveReports.Document.Section.PageOrientation.Landscape
        Me.PageSettings.PaperHeight = 11.0!
        Me.PageSettings.PaperWidth = 8.5!
        Me.PrintWidth = 9.75!
        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule(resources.GetString("$this.StyleSheet"), "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-s" &
            "ize: 16pt; font-size-adjust: inherit; font-stretch: inherit", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-style: italic; font-variant: inherit; font-weight: bold; fo" &
            "nt-size: 14pt; font-size-adjust: inherit; font-stretch: inherit", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: inherit; font-style: inherit; font-variant: inherit; font-weight: bold; font-s" &
            "ize: 13pt; font-size-adjust: inherit; font-stretch: inherit", "Heading3", "Normal"))
        CType(Me.assetNameH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.criticalityH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.orderH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.typeH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lastEmaxTestDateH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lastMceTestDateH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.assetName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.criticality, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lastMceTestDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.type, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lastEmaxTestDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.order, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.conditionCodeChangeH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.conditionCodeChange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.summaryL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.watchListNameH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.watchListName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.siteNameH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.siteName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dateTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
#End Region

End Class
End Namespace
