' Builds printable reports for test results and asset summaries. Each show method checks the
' incoming DataSet and captures the on-screen charts and grids as images sized to the report's
' slots. It then fills the report, runs it, and either opens a modeless preview or prints.
' Instance members rely on references pushed in beforehand: the UI object, the data object, the
' report-selection form and the shared folder. So the setters must run before methodInterface,
' showReport or watchListReport. A component XML read by loadConfigEmaxXml drives the isEnabled
' and dataMethodName lookups, and some summary reports save their selection into asset_list for
' the notes history report.
Imports System.Reflection
Imports GrapeCity.ActiveReports
Imports belmemex.util

Namespace belmemex.report
    Public Class Report
        ''' <summary>
        ''' Style fragment that appendFieldStyle adds to the end of a field's existing Style text,
        ''' so label fields keep their own styling and gain bold on top of it.
        ''' </summary>
        Private Const bold As String = " font-weight: bold;"
        ''' <summary>
        ''' Folder that holds the XML files. It is Shared, so a value set through setLocation on any
        ''' instance is seen by every instance and by the Shared methods. Set it before
        ''' loadConfigEmaxXml or getReportLabelDef; otherwise Path.Combine gets Nothing as its first
        ''' part, throws, and the caller's catch shows its error.
        ''' </summary>
        Public Shared assemblyLocation As String
        ''' <summary>
        ''' Held as Object so members such as activeSelection.nodeType and isMultiSelectMode are
        ''' resolved late at run time; set through setUiRef.
        ''' </summary>
        Private _ui As Object
        ''' <summary>
        ''' Data object, also late bound; methodInterface asks it for asset counts, and it is handed
        ''' to the component interface and to every summary report built here.
        ''' </summary>
        Private _pdo As Object
        Private _reportSelection As Form
        ''' <summary>
        ''' Component interface that shows the report-selection and PI report screens; it receives
        ''' the UI, the data object and the location before each init call made on it.
        ''' </summary>
        Private _componentInterface As ReportInterface
        Private _refObjects As ReferenceObjects
        ''' <summary>
        ''' Parsed component XML that isEnabled and dataMethodName filter by table name and id.
        ''' </summary>
        Private _compXMLDS As DataSet
        ''' <summary>
        ''' Selection carried from one report to the next: showReport fills it after summary reports
        ''' that keep their selection, and the notes history report reads it.
        ''' </summary>
        Private _assetListDS As DataSet
        ''' <summary>
        ''' Used as the prefix of the component XML file name, giving "reportComp.xml", and as the
        ''' caption of error boxes.
        ''' </summary>
        Friend Shared name As String = "report"

        Public Sub New()
            ' The interface is fetched once at construction, and every later call on
            ' _componentInterface reuses that same reference.
            _componentInterface = ReportInterface.GetInstance()
            ' Empty until loadConfigEmaxXml fills it. A lookup before that finds no table, shows a
            ' message and returns False or Nothing instead of failing on a null DataSet.
            _compXMLDS = New DataSet()
        End Sub

        ''' <summary>
        ''' Same DataSet that showReport stores after the PIDA, ACEmax and MCE summaries and passes
        ''' on to the notes history report; the reference is shared, not copied.
        ''' </summary>
        Public Property asset_list() As DataSet
            Get
                Return _assetListDS
            End Get
            Set(value As DataSet)
                _assetListDS = value
            End Set
        End Property

        ''' <summary>
        ''' Write-only setter for the Shared folder, so setting it through one instance changes it
        ''' for every Report.
        ''' </summary>
        Public WriteOnly Property setLocation() As String
            Set(value As String)
                assemblyLocation = value
            End Set
        End Property

        ''' <summary>
        ''' Only the reference is stored, so reassigning the caller's variable later does not reach
        ''' this field even though the parameter is ByRef.
        ''' </summary>
        Public Sub setpdoRef(ByRef pdo As Object)
            _pdo = pdo
        End Sub

        ''' <summary>
        ''' The Form is kept in an Object field so its members are reached through late binding.
        ''' </summary>
        Public Sub setUiRef(ByRef UI As Form)
            _ui = UI
        End Sub

        ''' <summary>
        ''' Form handed to each summary report that showReport builds, as that report's
        ''' ReportSelection.
        ''' </summary>
        Public WriteOnly Property setReportSelectionRef() As Form
            Set(value As Form)
                _reportSelection = value
            End Set
        End Property

        ''' <summary>
        ''' Reads assemblyLocation combined with "reportComp.xml" into the shared DataSet. On any
        ''' failure, such as a missing or malformed file, only a message is shown, so later lookups
        ''' report False or Nothing.
        ''' </summary>
        Public Sub loadConfigEmaxXml()
            Dim comp_xml As String = System.IO.Path.Combine(assemblyLocation, name & "Comp.xml")
            Try
                _compXMLDS.ReadXml(comp_xml)
            Catch ex As Exception
                MessageBox.Show(MultiLang.TranslateFormat("Please check the {0} file, this file cannot be Loaded.{1}The XML may not be properly formed...{1}Trying Location: {0}", comp_xml, Environment.NewLine), name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Looks the id up in the "Test" table of the component XML.
        ''' </summary>
        Public Function isTestEnabled(test_id As String) As Boolean
            Return isEnabled("Test", test_id)
        End Function

        ''' <summary>
        ''' Same lookup against the "Data" table.
        ''' </summary>
        Public Function isDataEnabled(test_id As String) As Boolean
            Return isEnabled("Data", test_id)
        End Function

        ''' <summary>
        ''' Filters the named table with the DataTable.Select expression "id = " plus test_id, so
        ''' test_id is written into the expression as given: "7" becomes "id = 7". Only the first
        ''' matching row counts, and its enabled column must read "true" in any letter case. No
        ''' match gives False. A missing table, an id that leaves a broken expression, or any other
        ''' exception shows a message and also gives False.
        ''' </summary>
        Public Function isEnabled(table_name As String, test_id As String) As Boolean
            Dim rows() As DataRow
            Dim enabled As Boolean
            Try
                rows = _compXMLDS.Tables(table_name).Select("id = " & test_id)
                If rows.Length = 0 Then
                    enabled = False
                Else
                    ' The column value is late bound to String and lower-cased, so "True" and
                    ' "TRUE" both pass; a DBNull value throws and lands in the catch.
                    If rows(0)("enabled").ToLower() = "true" Then
                        enabled = True
                    Else
                        enabled = False
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("An error occurred while trying to gather the test info"), MultiLang.Translate(name), MessageBoxButtons.OK, MessageBoxIcon.Error)
                enabled = False
            End Try
            Return enabled
        End Function

        ''' <summary>
        ''' Same lookup as isEnabled, but returns the first match's method column in lower case. It
        ''' returns Nothing when no row matches or the lookup throws, so callers must check for
        ''' Nothing.
        ''' </summary>
        Public Function dataMethodName(table_name As String, test_id As String) As String
            Dim rows() As DataRow
            Dim method_name As String = ""
            Try
                rows = _compXMLDS.Tables(table_name).Select("id = " & test_id)
                If rows.Length = 0 Then
                    method_name = Nothing
                Else
                    method_name = CStr(rows(0)("method").ToLower())
                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("An error occurred while trying to gather the method info"), MultiLang.Translate(name), MessageBoxButtons.OK, MessageBoxIcon.Error)
                method_name = Nothing
            End Try
            Return method_name
        End Function

        ''' <summary>
        ''' Entry point keyed by a method name, which is trimmed and lower-cased first, so "
        ''' ShowReportSelection " matches. Unless the active node is an asset, only closecomponent
        ''' and the two selection notifications get past the guard. In single-select mode the
        ''' selected asset is checked against the data object, and a count of zero stops with a
        ''' message. Only showreportselection and assetselectionnotification have a branch below.
        ''' </summary>
        Public Sub methodInterface(method_name As String, ByRef menu_item_ref_array_list As Object)
            method_name = method_name.Trim().ToLower()
            ' VB And evaluates every operand, so nodeType is read even for the exempt names, and
            ' an unset active selection throws here, outside any Try.
            If _ui.activeSelection.nodeType <> "asset" And method_name.ToLower() <> "closecomponent" And method_name.ToLower() <> "segmentselectionnotification" And method_name.ToLower() <> "siteselectionnotification" Then
                MessageBox.Show(MultiLang.Translate("Please Select One or More Active Assets"), MultiLang.Translate("Report"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Dim asset_count As Integer
                ' Any exception in the existence check is swallowed and the dispatch below still
                ' runs, so a failing getAssetCount does not block the action.
                Try
                    ' Multi-select mode skips the check; only a single selected asset is looked
                    ' up, by its org site and UUID.
                    If Not CBool(_ui.activeselection.isMultiSelectMode) Then
                        If method_name.ToLower() <> "closecomponent" And method_name.ToLower() <> "siteselectionnotification" And method_name.ToLower() <> "segmentselectionnotification" Then
                            asset_count = _pdo.getAssetCount(_ui.activeselection.asset.asset_org_site, _ui.activeselection.asset.asset_UUID)
                            If asset_count = 0 Then
                                MessageBox.Show(MultiLang.Translate("This Asset has been deleted"), MultiLang.Translate("Deleted Asset"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
                Select Case method_name
                    ' Case labels are lower-cased to match method_name, which was lower-cased
                    ' above; a mixed-case label without ToLower would never match.
                    Case "showreportselection".ToLower()
                        ' Reference objects, UI, data object and location must all be on the
                        ' interface before initReportSelection, which is why that call comes last.
                        _componentInterface.setRefObject(ReferenceObjects.CreateReferenceObject(_ui))
                        _componentInterface.setUiRef(_ui)
                        _componentInterface.setpdoRef(_pdo)
                        _componentInterface.setLocation = assemblyLocation
                        _componentInterface.initReportSelection()
                    Case "AssetSelectionNotification".ToLower()
                        clsFormRef.notifyCurrentObjects()
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Reads Req\ReportLabelDisplay.xml under assemblyLocation into a new DataSet on each call.
        ''' On any failure the exception text is shown and Nothing is returned, so callers must
        ''' handle Nothing.
        ''' </summary>
        Public Function getReportLabelDef() As DataSet
            Try
                Dim label_ds As New DataSet()
                label_ds.ReadXml(System.IO.Path.Combine(assemblyLocation, "Req", "ReportLabelDisplay.xml"))
                Return label_ds
            Catch ex As Exception
                MsgBox(ex.Message)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Instance overload that forwards to the component interface after pushing the UI, data
        ''' object and location, so the PI screen works with the current references.
        ''' </summary>
        Public Sub showPIReport(AssetName As String, AssetSectionName As String, ByRef ReportData As DataSet, ByRef AAScalarDat As DataSet, ByRef AssetSummary As DataSet, Chart As C1.Win.C1Chart.C1Chart, IsPreview As Boolean)
            _componentInterface.setUiRef(_ui)
            _componentInterface.setpdoRef(_pdo)
            _componentInterface.setLocation = assemblyLocation
            _componentInterface.initPIReport(AssetName, AssetSectionName, ReportData, AAScalarDat, Chart, IsPreview)
        End Sub

        ''' <summary>
        ''' Shared rendering path that returns False without output when Data lacks any of the
        ''' ChartInfo, ReportInfo or GraphInfo tables. A missing chart becomes a new empty C1Chart,
        ''' so an image of the slot's size is still produced. The report's size properties are read
        ''' only after reportinitialize has run.
        ''' </summary>
        Public Function showPIReport(ChartPI As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartPI Is Nothing Then ChartPI = New C1.Win.C1Chart.C1Chart()
                Dim pi_report As New PITestReport()
                pi_report.reportinitialize()
                ' The chart image is requested at the slot size the report exposes, not at the
                ' chart's on-screen size.
                pi_report.ImageXY = ChartPI.GetImage(pi_report.SizeXY)
                ' The grid's selection is cleared before the grid is captured; capturing first
                ' would picture whatever cells were selected at that moment.
                Spreads.clearSelection(Spread)
                pi_report.ImageSpread = Spreads.getImage(Spread, pi_report.SizeSpread, True)
                pi_report.insertReportData(Data)
                ' Run lays the pages out into Document, and both preview and Print use that
                ' document, so Run must come first.
                pi_report.Run()
                If IsPreview Then
                    preview(pi_report)
                Else
                    ' Print(True, True) shows the print dialog and the print progress dialog.
                    pi_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Chooses which single chart slot the given chart fills by scanning GraphInfo. A row of
        ''' Type XYPlot or Polar whose ShowGraph is exactly "True" turns that view on. XY wins when
        ''' both are on: rows {XYPlot, True} and {Polar, True} send Chart to the XY slot and leave
        ''' polar empty. When neither is on, nothing is shown and False is returned.
        ''' </summary>
        Public Shared Function showRicReport(Chart As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                Dim show_xy As Boolean = False
                Dim show_polar As Boolean = False
                For Each row As DataRow In Data.Tables("GraphInfo").Rows
                    ' Types other than XYPlot and Polar, including a blank type, are ignored and
                    ' change neither flag.
                    Select Case row("Type").ToString()
                        Case "XYPlot"
                            If row("ShowGraph") = "True" Then show_xy = True
                        Case "Polar"
                            If row("ShowGraph") = "True" Then show_polar = True
                        Case ""
                    End Select
                Next
                ' Not binds tighter than And, so this reads (Not show_xy) And (Not show_polar),
                ' meaning neither view is on.
                If Not show_xy And Not show_polar Then
                    Return False
                ElseIf show_xy Then
                    Return showRicReport(Chart, Nothing, Legend, Spread, Data, IsPreview)
                ElseIf show_polar Then
                    Return showRicReport(Nothing, Chart, Legend, Spread, Data, IsPreview)
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' When ChartXY is Nothing it is replaced by an empty chart, show_xy is cleared and
        ''' ChartRatio is 0.01. Otherwise, when ChartPolar is Nothing, the same happens for polar
        ''' with ChartRatio 100. With both charts given, the ratio comes from General.getRatio of
        ''' their widths.
        ''' </summary>
        Public Shared Function showRicReport(ChartXY As C1.Win.C1Chart.C1Chart, ChartPolar As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                Dim ric_report As RICTestReport
                Dim show_xy As Boolean = True
                Dim show_polar As Boolean = True
                Dim chart_ratio As Single
                If ChartXY Is Nothing Then
                    ChartXY = New C1.Win.C1Chart.C1Chart()
                    show_xy = False
                    chart_ratio = 0.01F
                ElseIf ChartPolar Is Nothing Then
                    ChartPolar = New C1.Win.C1Chart.C1Chart()
                    show_polar = False
                    chart_ratio = 100.0F
                Else
                    chart_ratio = General.getRatio(ChartXY.Width, ChartPolar.Width)
                End If
                ric_report = New RICTestReport()
                ' The flags reach reportinitialize before any Size property is read, and
                ' ChartRatio is set before the images are captured.
                ric_report.reportinitialize(show_xy, show_polar)
                ric_report.ChartRatio = chart_ratio
                ric_report.ImageXY = ChartXY.GetImage(ric_report.SizeXY)
                ric_report.ImagePolar = ChartPolar.GetImage(ric_report.SizePolar)
                ' Legend has no Nothing check, so every caller must pass a legend chart.
                ric_report.ImageLegend = Legend.GetImage(ric_report.SizeLegend)
                Spreads.clearSelection(Spread)
                ric_report.ImageSpread = Spreads.getImage(Spread, ric_report.SizeSpread, True)
                ric_report.populateReport(Data)
                ric_report.Run()
                If IsPreview Then
                    preview(ric_report)
                Else
                    ric_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Scans GraphInfo by Displayed_Data. "Current/Voltage" with ShowGraph "True" enables the
        ''' voltage view, blank values are skipped, and any other value with ShowGraph "True"
        ''' enables the time view. Voltage wins when both are on. Example: rows {"Current/Voltage",
        ''' "False"} and {another label, "True"} route Chart into the time slot.
        ''' </summary>
        Public Shared Function showStepVoltageReport(Chart As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                Dim show_voltage As Boolean = False
                Dim show_time As Boolean = False
                For Each row As DataRow In Data.Tables("GraphInfo").Rows
                    Select Case row("Displayed_Data").ToString()
                        Case "Current/Voltage"
                            If row("ShowGraph") = "True" Then show_voltage = True
                        Case ""
                        Case Else
                            If row("ShowGraph") = "True" Then show_time = True
                    End Select
                Next
                If Not show_voltage And Not show_time Then
                    Return False
                ElseIf show_voltage Then
                    Return showStepVoltageReport(Chart, Nothing, Legend, Spread, Data, IsPreview)
                ElseIf show_time Then
                    Return showStepVoltageReport(Nothing, Chart, Legend, Spread, Data, IsPreview)
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Each missing chart is replaced by a new chart sized 0 by 0 and its flag is cleared, so
        ''' General.getRatio receives a width of 0 for the absent view. Each chart is checked on its
        ''' own, so both may be absent at once.
        ''' </summary>
        Public Shared Function showStepVoltageReport(ChartVoltage As C1.Win.C1Chart.C1Chart, ChartTime As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                Dim sv_report As SVTestReport
                Dim show_voltage As Boolean = True
                Dim show_time As Boolean = True
                If ChartVoltage Is Nothing Then
                    ChartVoltage = New C1.Win.C1Chart.C1Chart()
                    ChartVoltage.Size = New Size(0, 0)
                    show_voltage = False
                End If
                If ChartTime Is Nothing Then
                    ChartTime = New C1.Win.C1Chart.C1Chart()
                    show_time = False
                    ChartTime.Size = New Size(0, 0)
                End If
                sv_report = New SVTestReport()
                sv_report.reportinitialize(show_voltage, show_time)
                sv_report.ChartRatio = General.getRatio(ChartVoltage.Width, ChartTime.Width)
                sv_report.ImageXY2 = ChartTime.GetImage(sv_report.SizeXY2)
                sv_report.ImageXY1 = ChartVoltage.GetImage(sv_report.SizeXY1)
                Spreads.clearSelection(Spread)
                sv_report.ImageSpread = Spreads.getImage(Spread, sv_report.SizeSpread, True)
                sv_report.populateReport(Data)
                sv_report.Run()
                If IsPreview Then
                    preview(sv_report)
                Else
                    sv_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Three grids are cleared and then captured. The main grid uses True as the third getImage
        ''' argument, and the second and alarm grids use False. Only ChartDemod gets a fallback when
        ''' Nothing.
        ''' </summary>
        Public Shared Function showDemodSpectrumReport(ChartDemod As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, spreadAlarms As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                Dim demod_report As DemodTestReport
                If ChartDemod Is Nothing Then
                    ChartDemod = New C1.Win.C1Chart.C1Chart()
                End If
                demod_report = New DemodTestReport()
                demod_report.reportinitialize()
                demod_report.ImageXY = ChartDemod.GetImage(demod_report.SizeXY)
                Spreads.clearSelection(Spread)
                Spreads.clearSelection(Spread2)
                Spreads.clearSelection(spreadAlarms)
                demod_report.ImageSpread1 = Spreads.getImage(Spread, demod_report.SizeSpread1, True)
                demod_report.ImageSpread2 = Spreads.getImage(Spread2, demod_report.SizeSpread2, False)
                demod_report.ImageSpreadAlarm = Spreads.getImage(spreadAlarms, demod_report.SizeSpreadAlarm, False)
                demod_report.populateReport(Data)
                demod_report.Run()
                If IsPreview Then
                    preview(demod_report)
                Else
                    demod_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Current spectrum output without a third grid; it forwards to the seven-argument overload
        ''' with Spread3 as Nothing.
        ''' </summary>
        Public Shared Function showCurrentSpectrumReport(ChartCurrent As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Return showCurrentSpectrumReport(ChartCurrent, Legend, Spread, Spread2, Nothing, Data, IsPreview)
        End Function

        ''' <summary>
        ''' Forwards to showHiResReport, so current spectrum and HiRes output share the
        ''' HiResTestReport layout.
        ''' </summary>
        Public Shared Function showCurrentSpectrumReport(ChartCurrent As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Spread3 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Return showHiResReport(ChartCurrent, Legend, Spread, Spread2, Spread3, Data, IsPreview)
        End Function

        Public Shared Function showHiResReport(ChartHiRes As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Return showHiResReport(ChartHiRes, Legend, Spread, Spread2, Nothing, Data, IsPreview)
        End Function

        ''' <summary>
        ''' Spread3 is the only optional grid, and when it is Nothing, ImageSpread3 is left unset.
        ''' The main grid is captured with True and the other grids with False.
        ''' </summary>
        Public Shared Function showHiResReport(ChartHiRes As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Spread3 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartHiRes Is Nothing Then ChartHiRes = New C1.Win.C1Chart.C1Chart()
                Dim hires_report As New HiResTestReport()
                hires_report.reportinitialize()
                hires_report.ImageXY = ChartHiRes.GetImage(hires_report.SizeXY)
                hires_report.ImageLegend = Legend.GetImage(hires_report.SizeLegend)
                Spreads.clearSelection(Spread)
                Spreads.clearSelection(Spread2)
                hires_report.ImageSpread1 = Spreads.getImage(Spread, hires_report.SizeSpread1, True)
                hires_report.ImageSpread2 = Spreads.getImage(Spread2, hires_report.SizeSpread2, False)
                If Spread3 IsNot Nothing Then
                    hires_report.ImageSpread3 = Spreads.getImage(Spread3, hires_report.SizeSpread3, False)
                End If
                hires_report.populateReport(Data)
                hires_report.Run()
                If IsPreview Then
                    preview(hires_report)
                Else
                    hires_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Forwards unchanged to showCurrentTimeDomainReport, so both names give the same result.
        ''' </summary>
        Public Shared Function showCurrrentTimeDomainReport(ChartCTD As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Return showCurrentTimeDomainReport(ChartCTD, Legend, Spread, Spread2, Data, IsPreview)
        End Function

        ''' <summary>
        ''' Unlike most reports here, both grids are captured with the third getImage argument
        ''' False.
        ''' </summary>
        Public Shared Function showCurrentTimeDomainReport(ChartCTD As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartCTD Is Nothing Then ChartCTD = New C1.Win.C1Chart.C1Chart()
                Dim ctd_report As New CTDReport()
                ctd_report.reportinitialize()
                ctd_report.ImageXY = ChartCTD.GetImage(ctd_report.SizeXY)
                ctd_report.ImageLegend = Legend.GetImage(ctd_report.SizeLegend)
                Spreads.clearSelection(Spread)
                Spreads.clearSelection(Spread2)
                ctd_report.ImageSpread1 = Spreads.getImage(Spread, ctd_report.SizeSpread1, False)
                ctd_report.ImageSpread2 = Spreads.getImage(Spread2, ctd_report.SizeSpread2, False)
                ctd_report.populateReport(Data)
                ctd_report.Run()
                If IsPreview Then
                    preview(ctd_report)
                Else
                    ctd_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Eccentricity spectrum without a third grid, through the seven-argument overload.
        ''' </summary>
        Public Shared Function showEccenSpectrumReport(ChartEccen As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Return showEccenSpectrumReport(ChartEccen, Legend, Spread, Spread2, Nothing, Data, IsPreview)
        End Function

        ''' <summary>
        ''' Eccentricity spectrum also renders through showHiResReport and its HiResTestReport
        ''' layout.
        ''' </summary>
        Public Shared Function showEccenSpectrumReport(ChartEccen As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Spread3 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Return showHiResReport(ChartEccen, Legend, Spread, Spread2, Spread3, Data, IsPreview)
        End Function

        ''' <summary>
        ''' Two-grid inrush report with its own InrushTestReport layout; the main grid is captured
        ''' with True and the second with False.
        ''' </summary>
        Public Shared Function showInRushStartUpReport(ChartInrush As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartInrush Is Nothing Then ChartInrush = New C1.Win.C1Chart.C1Chart()
                Dim inrush_report As New InrushTestReport()
                inrush_report.reportinitialize()
                inrush_report.ImageXY = ChartInrush.GetImage(inrush_report.SizeXY)
                Spreads.clearSelection(Spread)
                Spreads.clearSelection(Spread2)
                inrush_report.ImageSpread1 = Spreads.getImage(Spread, inrush_report.SizeSpread1, True)
                inrush_report.ImageSpread2 = Spreads.getImage(Spread2, inrush_report.SizeSpread2, False)
                inrush_report.populateReport(Data)
                inrush_report.Run()
                If IsPreview Then
                    preview(inrush_report)
                Else
                    inrush_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' The three-grid overload renders with the demod layout, with Spread3 filling the alarm
        ''' grid slot.
        ''' </summary>
        Public Shared Function showInRushStartUpReport(ChartInrush As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Spread3 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Return showDemodSpectrumReport(ChartInrush, Spread, Spread2, Spread3, Data, IsPreview)
        End Function

        ''' <summary>
        ''' Phasor report with chart and legend; the main grid is captured with True and the second
        ''' with False.
        ''' </summary>
        Public Shared Function showPowerPhasorReport(ChartPP As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartPP Is Nothing Then ChartPP = New C1.Win.C1Chart.C1Chart()
                Dim phasor_report As New PowerPhasorTestReport()
                phasor_report.reportinitialize()
                phasor_report.ImageXY = ChartPP.GetImage(phasor_report.SizeXY)
                phasor_report.ImageLegend = Legend.GetImage(phasor_report.SizeLegend)
                Spreads.clearSelection(Spread)
                Spreads.clearSelection(Spread2)
                phasor_report.ImageSpread1 = Spreads.getImage(Spread, phasor_report.SizeSpread1, True)
                phasor_report.ImageSpread2 = Spreads.getImage(Spread2, phasor_report.SizeSpread2, False)
                phasor_report.populateReport(Data)
                phasor_report.Run()
                If IsPreview Then
                    preview(phasor_report)
                Else
                    phasor_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Single-grid layout, also used by the instant power and voltage/current harmonics
        ''' wrappers below.
        ''' </summary>
        Public Shared Function showPowerHarmonicsReport(ChartPH As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartPH Is Nothing Then ChartPH = New C1.Win.C1Chart.C1Chart()
                Dim harmonics_report As New PowerHarmonicsReport()
                harmonics_report.reportinitialize()
                harmonics_report.ImageXY = ChartPH.GetImage(harmonics_report.SizeXY)
                harmonics_report.ImageLegend = Legend.GetImage(harmonics_report.SizeLegend)
                Spreads.clearSelection(Spread)
                harmonics_report.ImageSpread1 = Spreads.getImage(Spread, harmonics_report.SizeSpread1, True)
                harmonics_report.populateReport(Data)
                harmonics_report.Run()
                If IsPreview Then
                    preview(harmonics_report)
                Else
                    harmonics_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Instant power output is produced by the power harmonics report.
        ''' </summary>
        Public Shared Function showInstantPowerReport(ChartIP As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Return showPowerHarmonicsReport(ChartIP, Legend, Spread, Data, IsPreview)
        End Function

        ''' <summary>
        ''' Grid-only report. When the impedance, efficiency and sequence grids are all Nothing, a
        ''' simple report is built from the other four grids. If only some of those three are
        ''' Nothing, the full path still runs and uses them. Each grid's real size is compared with
        ''' its slot through General.getRatio, and the results are folded into one value with
        ''' General.greaterOf. Every grid is then rescaled by that single ratio, so all images share
        ''' one scale.
        ''' </summary>
        Public Shared Function showPowerResultsReport(gridNameplate As FarPoint.Win.Spread.FpSpread, gridVoltage As FarPoint.Win.Spread.FpSpread, gridCurrent As FarPoint.Win.Spread.FpSpread, gridImpedence As FarPoint.Win.Spread.FpSpread, gridPower As FarPoint.Win.Spread.FpSpread, gridEfficiency As FarPoint.Win.Spread.FpSpread, gridSequence As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Dim size_impedence, size_efficiency, size_sequence As Size
            Dim results_report As PowerResultsReport
            Dim ratio As Double
            Dim simple_report As Boolean = False
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If gridEfficiency Is Nothing AndAlso gridSequence Is Nothing AndAlso gridImpedence Is Nothing Then simple_report = True
                results_report = New PowerResultsReport()
                results_report.reportinitialize()
                Spreads.clearSelection(gridVoltage)
                Spreads.clearSelection(gridCurrent)
                Spreads.clearSelection(gridPower)
                Spreads.clearSelection(gridNameplate)
                If Not simple_report Then
                    Spreads.clearSelection(gridEfficiency)
                    Spreads.clearSelection(gridSequence)
                    Spreads.clearSelection(gridImpedence)
                End If
                ' Real sizes are measured after the selections are cleared; the scaling below
                ' starts from these sizes, not from the slot sizes.
                Dim size_voltage As Size = Spreads.realSize(gridVoltage)
                Dim size_current As Size = Spreads.realSize(gridCurrent)
                Dim size_power As Size = Spreads.realSize(gridPower)
                Dim size_nameplate As Size = Spreads.realSize(gridNameplate)
                If Not simple_report Then
                    size_impedence = Spreads.realSize(gridImpedence)
                    size_efficiency = Spreads.realSize(gridEfficiency)
                    size_sequence = Spreads.realSize(gridSequence)
                End If
                ' Seeds the ratio from the voltage grid and then folds in the others. The optional
                ' three are folded in only in full mode, because their sizes stay unset in simple
                ' mode.
                ratio = General.getRatio(size_voltage, results_report.SizeVoltage)
                ratio = General.greaterOf(ratio, General.getRatio(size_current, results_report.SizeCurrent))
                ratio = General.greaterOf(ratio, General.getRatio(size_power, results_report.SizePower))
                ratio = General.greaterOf(ratio, General.getRatio(size_nameplate, results_report.SizeNameplate))
                If Not simple_report Then
                    ratio = General.greaterOf(ratio, General.getRatio(size_impedence, results_report.SizeImpedence))
                    ratio = General.greaterOf(ratio, General.getRatio(size_sequence, results_report.SizeSequence))
                    ratio = General.greaterOf(ratio, General.getRatio(size_efficiency, results_report.SizeEfficiency))
                End If
                ' CSng narrows the Double ratio for setRatio, and the same value is applied to
                ' every grid.
                size_voltage = General.setRatio(CSng(ratio), size_voltage)
                size_current = General.setRatio(CSng(ratio), size_current)
                size_power = General.setRatio(CSng(ratio), size_power)
                size_nameplate = General.setRatio(CSng(ratio), size_nameplate)
                If Not simple_report Then
                    size_impedence = General.setRatio(CSng(ratio), size_impedence)
                    size_efficiency = General.setRatio(CSng(ratio), size_efficiency)
                    size_sequence = General.setRatio(CSng(ratio), size_sequence)
                End If
                results_report.ImageVoltage = Spreads.getImage(gridVoltage, size_voltage, False)
                results_report.ImageCurrent = Spreads.getImage(gridCurrent, size_current, False)
                results_report.ImagePower = Spreads.getImage(gridPower, size_power, False)
                results_report.ImageNameplate = Spreads.getImage(gridNameplate, size_nameplate, False)
                If Not simple_report Then
                    results_report.ImageImpedence = Spreads.getImage(gridImpedence, size_impedence, False)
                    results_report.ImageEfficiency = Spreads.getImage(gridEfficiency, size_efficiency, False)
                    results_report.ImageSequence = Spreads.getImage(gridSequence, size_sequence, False)
                End If
                ' Only the fill step is guarded here; a failure shows the message and returns
                ' False before the report is run or shown.
                Try
                    results_report.populateReport(Data)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Return False
                End Try
                results_report.Run()
                If IsPreview Then
                    preview(results_report)
                Else
                    results_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Time-domain data is rendered with PowerPhasorTestReport, so its layout is the one the
        ''' phasor report uses.
        ''' </summary>
        Public Shared Function showPowerTimeDomainReport(ChartPTD As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartPTD Is Nothing Then ChartPTD = New C1.Win.C1Chart.C1Chart()
                Dim ptd_report As New PowerPhasorTestReport()
                ptd_report.reportinitialize()
                ptd_report.ImageXY = ChartPTD.GetImage(ptd_report.SizeXY)
                ptd_report.ImageLegend = Legend.GetImage(ptd_report.SizeLegend)
                Spreads.clearSelection(Spread)
                Spreads.clearSelection(Spread2)
                ptd_report.ImageSpread1 = Spreads.getImage(Spread, ptd_report.SizeSpread1, True)
                ptd_report.ImageSpread2 = Spreads.getImage(Spread2, ptd_report.SizeSpread2, False)
                ptd_report.populateReport(Data)
                ptd_report.Run()
                If IsPreview Then
                    preview(ptd_report)
                Else
                    ptd_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' FFT report with chart and legend; the main grid is captured with True and the second
        ''' with False.
        ''' </summary>
        Public Shared Function showPowerFFTReport(ChartFFT As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartFFT Is Nothing Then ChartFFT = New C1.Win.C1Chart.C1Chart()
                Dim fft_report As New PowerFFTReport()
                fft_report.reportinitialize()
                fft_report.ImageXY = ChartFFT.GetImage(fft_report.SizeXY)
                fft_report.ImageLegend = Legend.GetImage(fft_report.SizeLegend)
                Spreads.clearSelection(Spread)
                Spreads.clearSelection(Spread2)
                fft_report.ImageSpread1 = Spreads.getImage(Spread, fft_report.SizeSpread1, True)
                fft_report.ImageSpread2 = Spreads.getImage(Spread2, fft_report.SizeSpread2, False)
                fft_report.populateReport(Data)
                fft_report.Run()
                If IsPreview Then
                    preview(fft_report)
                Else
                    fft_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Voltage/current FFT output is laid out with CTDReport, as in the current time-domain
        ''' report, with both grids captured with False.
        ''' </summary>
        Public Shared Function showVCFFTReport(ChartVCFFT As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Spread2 As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartVCFFT Is Nothing Then ChartVCFFT = New C1.Win.C1Chart.C1Chart()
                Dim vcfft_report As New CTDReport()
                vcfft_report.reportinitialize()
                vcfft_report.ImageXY = ChartVCFFT.GetImage(vcfft_report.SizeXY)
                vcfft_report.ImageLegend = Legend.GetImage(vcfft_report.SizeLegend)
                Spreads.clearSelection(Spread)
                Spreads.clearSelection(Spread2)
                vcfft_report.ImageSpread1 = Spreads.getImage(Spread, vcfft_report.SizeSpread1, False)
                vcfft_report.ImageSpread2 = Spreads.getImage(Spread2, vcfft_report.SizeSpread2, False)
                vcfft_report.populateReport(Data)
                vcfft_report.Run()
                If IsPreview Then
                    preview(vcfft_report)
                Else
                    vcfft_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Voltage/current harmonics are produced by the power harmonics report.
        ''' </summary>
        Public Shared Function showVCHarmonicsReport(ChartVCH As C1.Win.C1Chart.C1Chart, Legend As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean) As Boolean
            Return showPowerHarmonicsReport(ChartVCH, Legend, Spread, Data, IsPreview)
        End Function

        ''' <summary>
        ''' Looks up the "reportinfo" table; DataSet table lookup ignores case when only one table
        ''' matches, so it finds ReportInfo. If exactly one Title row contains "Fault Zone Report",
        ''' fault-zone mode is set and Label43 and Spread2 are enlarged before reportinitialize. The
        ''' test count is the graph grid's column count minus one, so 8 columns give "7";
        ''' override_number_of_tests sends "-1" instead. After populating, remarks are cleared and
        ''' changeFaultZoneSize runs before Run.
        ''' </summary>
        Public Shared Function showHistoryChartReport(nameplate_spread As FarPoint.Win.Spread.FpSpread, graph_spread As FarPoint.Win.Spread.FpSpread, report_dataset As DataSet, is_preview As Boolean, Optional override_number_of_tests As Boolean = False) As Boolean
            If Not validateReportDataset(report_dataset) Then
                Return False
            Else
                Dim history_report As New HistoryChartReport()
                Dim title_rows() As DataRow = report_dataset.Tables("reportinfo").Select("name='Title'")
                ' Zero Title rows, or several, leave the standard layout.
                If title_rows.Length = 1 Then
                    If title_rows(0)("value").contains("Fault Zone Report") Then
                        history_report.isFaultZone = True
                        history_report.Label43.Width = 8.75F
                        history_report.Label43.Height = 1.15F
                        history_report.Spread2.Height = 5.265F
                    End If
                End If
                history_report.reportinitialize()
                Spreads.clearSelection(nameplate_spread)
                Spreads.clearSelection(graph_spread)
                ' Spread1 sizing is set before the images are captured so the nameplate image uses
                ' it.
                history_report.setSpread1Height = 4
                history_report.setSpread1Width = 2
                history_report.setSpread1YAxis = 0
                history_report.ImageSpread1 = Spreads.getImage(nameplate_spread, history_report.SizeSpread1, True)
                history_report.ImageSpread2 = Spreads.getImage(graph_spread, history_report.SizeSpread2, False)
                history_report.populateReport(report_dataset)
                If override_number_of_tests Then
                    history_report.setNumberofTest(CStr(-1))
                Else
                    history_report.setNumberofTest(CStr(graph_spread.ActiveSheet.ColumnCount - 1))
                End If
                history_report.addRemarks("", 0)
                history_report.changeFaultZoneSize()
                history_report.Run()
                If is_preview Then
                    preview(history_report)
                Else
                    history_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Fault zone printing reuses the history chart path with the test count forced to "-1".
        ''' </summary>
        Public Shared Function showFaultZoneReport(nameplate_spread As FarPoint.Win.Spread.FpSpread, graph_spread As FarPoint.Win.Spread.FpSpread, report_dataset As DataSet, is_preview As Boolean) As Boolean
            Return showHistoryChartReport(nameplate_spread, graph_spread, report_dataset, is_preview, True)
        End Function

        ''' <summary>
        ''' A throwaway FaultZoneReport is built only to ask it for the printable column limit of
        ''' the grid.
        ''' </summary>
        Public Shared Function getMaxHistoryChartColumns(ByRef hchart As FarPoint.Win.Spread.FpSpread) As Integer
            Dim fault_zone_report As New FaultZoneReport()
            Return fault_zone_report.getMaxPrintableColumns(hchart)
        End Function

        ''' <summary>
        ''' Same approach for the printable row limit.
        ''' </summary>
        Public Shared Function getMaxHistoryChartRows(ByRef hchart As FarPoint.Win.Spread.FpSpread) As Integer
            Dim fault_zone_report As New FaultZoneReport()
            Return fault_zone_report.getMaxPrintableRows(hchart)
        End Function

        ''' <summary>
        ''' Any exception during validation, capture, fill, run or output returns False. Both grids
        ''' have their selection cleared, but only the nameplate grid is imaged.
        ''' </summary>
        Public Shared Function showBartoBarReport(c1_chart As C1.Win.C1Chart.C1Chart, nameplate_fp_spread As FarPoint.Win.Spread.FpSpread, test_fp_spread As FarPoint.Win.Spread.FpSpread, chart_dataset As DataSet, is_preview As Boolean) As Boolean
            Try
                If Not validateReportDataset(chart_dataset) Then
                    Return False
                End If
                If c1_chart Is Nothing Then c1_chart = New C1.Win.C1Chart.C1Chart()
                Dim bar_report As New BarToBarReport()
                bar_report.reportinitialize()
                bar_report.ImageXY = c1_chart.GetImage(bar_report.SizeXY)
                Spreads.clearSelection(nameplate_fp_spread)
                Spreads.clearSelection(test_fp_spread)
                bar_report.ImageSpread = Spreads.getImage(nameplate_fp_spread, bar_report.SizeSpread, True)
                bar_report.populateReport(chart_dataset)
                bar_report.Run()
                If is_preview Then
                    preview(bar_report)
                Else
                    bar_report.Document.Print(True, True)
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' MCE summary uses the 14-column asset row and afterwards stores its selection in
        ''' asset_list.
        ''' </summary>
        Public Function showMCESummaryReport(user_name As String, desc As String, show_color As Boolean, all_dates_rb As Boolean, sel_motors_rb As Boolean, sel_dates_rb As Boolean, from_date As DateTime, to_date As DateTime, action_int As Integer) As Boolean
            Return showReport("MCESummaryReport", user_name, desc, show_color, all_dates_rb, sel_dates_rb, from_date, to_date, action_int, False)
        End Function

        ''' <summary>
        ''' EMAX detail uses the 12-column asset row.
        ''' </summary>
        Public Function showEMAXDetailReport(user_name As String, desc As String, show_color As Boolean, all_dates_rb As Boolean, sel_dates_rb As Boolean, from_date As DateTime, to_date As DateTime, action_int As Integer) As Boolean
            Return showReport("EMAXDetailReport", user_name, desc, show_color, all_dates_rb, sel_dates_rb, from_date, to_date, action_int, False)
        End Function

        ''' <summary>
        ''' ACEmax summary uses the 14-column asset row and keeps its selection in asset_list
        ''' afterwards.
        ''' </summary>
        Public Function showACEMAXSummaryReport(user_name As String, desc As String, show_color As Boolean, all_dates_rb As Boolean, sel_dates_rb As Boolean, from_date As DateTime, to_date As DateTime, action_int As Integer) As Boolean
            Return showReport("ACEMAXSummaryReport", user_name, desc, show_color, all_dates_rb, sel_dates_rb, from_date, to_date, action_int, False)
        End Function

        ''' <summary>
        ''' PIDA summary uses the 14-column asset row and keeps its selection in asset_list as well.
        ''' </summary>
        Public Function showPIDASummaryReport(user_name As String, desc As String, show_color As Boolean, all_dates_rb As Boolean, sel_motors_rb As Boolean, sel_dates_rb As Boolean, from_date As DateTime, to_date As DateTime, action_int As Integer) As Boolean
            Return showReport("PIDASummaryReport", user_name, desc, show_color, all_dates_rb, sel_dates_rb, from_date, to_date, action_int, False)
        End Function

        ''' <summary>
        ''' Only this wrapper passes last_message_only through; the notes history report reads
        ''' asset_list instead of the active selection.
        ''' </summary>
        Public Function showNotesHistoryReport(user_name As String, desc As String, show_color As Boolean, all_dates_rb As Boolean, sel_dates_rb As Boolean, from_date As DateTime, to_date As DateTime, action_int As Integer, last_message_only As Boolean) As Boolean
            Return showReport("NotesHistoryReport", user_name, desc, show_color, all_dates_rb, sel_dates_rb, from_date, to_date, action_int, last_message_only)
        End Function

        ''' <summary>
        ''' Motor inventory uses the full 15-column asset row.
        ''' </summary>
        Public Function showMotorInventoryReport(user_name As String, desc As String, show_color As Boolean, all_dates_rb As Boolean, sel_dates_rb As Boolean, from_date As DateTime, to_date As DateTime, action_int As Integer) As Boolean
            Return showReport("MotorInventoryReport", user_name, desc, show_color, all_dates_rb, sel_dates_rb, from_date, to_date, action_int, False)
        End Function

        ''' <summary>
        ''' Builds a watch list for the given assets and sites, and an empty list shows an error box
        ''' instead of output. A non-empty list is run first. print_action_int 1 opens the watch
        ''' list preview with everything needed to rebuild it, and 2 prints, without the print
        ''' dialog in multi-select mode. Other values run the report but show nothing. True is
        ''' returned on every path, including an empty list.
        ''' </summary>
        Public Function watchListReport(ByRef asset_dataset As DataSet, watchlist_name As String, show_color As Boolean, remarks As String, watchlist_action_int As Integer, print_action_int As Integer, ByRef sites_dataset As DataSet) As Boolean
            Dim message As String = ""
            Dim watchlist As New WatchListReport()
            watchlist.pdo = _pdo
            watchlist.ui = _ui
            watchlist.ShowColor = show_color
            watchlist.remarksLabel(MultiLang.Translate("Remarks: ") & remarks)
            watchlist.forminitialize(asset_dataset, BelmemexTimeZoneInformation.FormatDisplayDateTime(DateTime.Now), watchlist_name, sites_dataset)
            If Not watchlist.is_empty Then
                watchlist.Run()
                Select Case print_action_int
                    Case 1
                        multiWatchListPreview(watchlist, _ui, asset_dataset, BelmemexTimeZoneInformation.FormatDisplayDateTime(DateTime.Now), watchlist_name, watchlist_action_int, print_action_int, sites_dataset)
                    Case 2
                        If _ui.activeselection.isMultiSelectMode Then
                            watchlist.Document.Print(False, True)
                        Else
                            watchlist.Document.Print(True, True)
                        End If
                End Select
            Else
                message = MultiLang.Translate("No data selected for asset")
                MessageBox.Show(message, MultiLang.Translate("Watch List"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Motor health level uses the full 15-column asset row.
        ''' </summary>
        Public Function showMotorHealthLevelReport(user_name As String, desc As String, show_color As Boolean, all_dates_rb As Boolean, sel_dates_rb As Boolean, from_date As DateTime, to_date As DateTime, action_int As Integer) As Boolean
            Return showReport("MotorHealthLevelReport", user_name, desc, show_color, all_dates_rb, sel_dates_rb, from_date, to_date, action_int, False)
        End Function

        Public Function showSinglePageHistoryReport(fp_spread As FarPoint.Win.Spread.FpSpread) As Boolean
            Try
                Dim selections() As FarPoint.Win.Spread.Model.CellRange = fp_spread.ActiveSheet.GetSelections()
                Spreads.clearSelection(fp_spread)
            Catch ex As Exception
            End Try
            Return True
        End Function

        ''' <summary>
        ''' No dataset validation here. The cost object, both selections and the agent go straight
        ''' to populateFormFields, and preview or print follows Run.
        ''' </summary>
        Public Function showCostAnaylsisReport(CAO As Object, IsPreview As Boolean, selectedExisting As Short, selectedReplacement As Short, agent As String) As Boolean
            Dim cost_report As New CostAnalysisReport()
            cost_report.reportinitialize()
            cost_report.populateFormFields(CAO, selectedExisting, selectedReplacement, agent)
            cost_report.Run()
            If IsPreview Then
                preview(cost_report)
            Else
                cost_report.Document.Print(True, True)
            End If
            Return True
        End Function

        ''' <summary>
        ''' The caller supplies the test count as text; it is set after populateReport and before
        ''' Run.
        ''' </summary>
        Public Function showHistoryGraphReport(ChartHistoryGraph As C1.Win.C1Chart.C1Chart, Spread As FarPoint.Win.Spread.FpSpread, Data As DataSet, IsPreview As Boolean, NumTest As String) As Boolean
            If Not validateReportDataset(Data) Then
                Return False
            Else
                If ChartHistoryGraph Is Nothing Then ChartHistoryGraph = New C1.Win.C1Chart.C1Chart()
                Dim graph_report As New HistoryGraphReport()
                graph_report.reportinitialize()
                graph_report.ImageXY = ChartHistoryGraph.GetImage(graph_report.SizeXY)
                Spreads.clearSelection(Spread)
                graph_report.ImageSpread = Spreads.getImage(Spread, graph_report.SizeSpread, True)
                graph_report.populateReport(Data)
                graph_report.setNumberofTest(NumTest)
                graph_report.Run()
                If IsPreview Then
                    preview(graph_report)
                Else
                    graph_report.Document.Print(True, True)
                End If
                Return True
            End If
        End Function

        ''' <summary>
        ''' Shared engine for the summary and list reports. report_type picks the class and the
        ''' asset-row columns: 15 by default, 14 for PIDA, ACEmax and MCE, and 12 for EMAX detail.
        ''' Settings reach the report through late binding, so each class named here needs the
        ''' members used below, such as pdo, ShowColor, forminitialize, is_empty and Document. An
        ''' unknown report_type leaves report_obj Nothing, and the first assignment throws. Any
        ''' exception ends in False without a message.
        ''' </summary>
        Private Function showReport(report_type As String, user_name As String, description As String, Show_color As Boolean, all_dates_rb As Boolean, sel_dates_rb As Boolean, from_date_tp As DateTime, to_date_tp As DateTime, action_int As Integer, Optional last_message_only As Boolean = False) As Boolean
            Dim success As Boolean = True
            Dim report_obj As Object = Nothing
            Dim keep_selection As Boolean = False
            ' The three lists differ only in their trailing entries. Their order must match the
            ' value arrays built below, because LoadDataRow places values by position.
            Dim columns_long() As String = {"asset_org_site", "asset_UUID", "as_db_site", "as_db_id", "as_type_code", "gmt_event", "belmemex_health_name", "lc_color_code", "lc_aa_tmp_id", "lc_aa_local_as", "belmemex_as_type_id", "name", "circuit", "lc_user_as_tag", "asset_segmentsite"}
            Dim columns_medium() As String = {"asset_org_site", "asset_UUID", "as_db_site", "as_db_id", "as_type_code", "gmt_event", "belmemex_health_name", "lc_color_code", "lc_aa_tmp_id", "lc_aa_local_as", "belmemex_as_type_id", "name", "circuit", "lc_user_as_tag"}
            Dim columns_short() As String = {"asset_org_site", "asset_UUID", "as_db_site", "as_db_id", "as_type_code", "gmt_event", "belmemex_health_name", "lc_color_code", "lc_aa_tmp_id", "lc_aa_local_as", "belmemex_as_type_id", "name"}
            Try
                ' Starts from the full list; only the cases below that reassign columns use a
                ' shorter one.
                Dim columns() As String = columns_long
                Select Case report_type
                    Case "MotorHealthLevelReport"
                        report_obj = New MotorHealthLevelReport()
                    Case "MotorInventoryReport"
                        report_obj = New MotorInventoryReport()
                    Case "NotesHistoryReport"
                        report_obj = New NotesHistoryReport()
                    Case "PIDASummaryReport"
                        report_obj = New PIDASummaryReport()
                        keep_selection = True
                        columns = columns_medium
                    Case "ACEMAXSummaryReport"
                        report_obj = New ACEmaxSummaryReport()
                        keep_selection = True
                        columns = columns_medium
                    Case "MCESummaryReport"
                        report_obj = New MCESummaryReport()
                        keep_selection = True
                        columns = columns_medium
                    Case "EMAXDetailReport"
                        report_obj = New EMAXDetailReport()
                        columns = columns_short
                End Select
                ' From here every member is resolved at run time on whichever report class was
                ' created.
                report_obj.pdo = _pdo
                report_obj.ui = _ui
                report_obj.ShowColor = Show_color
                report_obj.alldatesRB = all_dates_rb
                report_obj.seldatesRB = sel_dates_rb
                report_obj.fromDTP = from_date_tp
                report_obj.toDTP = to_date_tp
                report_obj.ReportSelection = _reportSelection
                ' Notes history works from asset_list, filled earlier by a summary report, and
                ' takes the extra last_message_only argument; the other reports use the active
                ' selection.
                If report_type = "NotesHistoryReport" Then
                    report_obj.asset_list = _assetListDS
                    report_obj.forminitialize(user_name, description, BelmemexTimeZoneInformation.FormatDisplayDateTime(DateTime.Now), last_message_only)
                Else
                    ' Single select: a one-row "item" table is built from the selected asset, with
                    ' one column per entry of the chosen list.
                    If _ui.activeselection.isSingleSelectMode Then
                        Dim item_ds As New DataSet()
                        item_ds.Tables.Add("item")
                        Dim selected_asset As selection.Asset
                        Dim col_i As Integer
                        For col_i = 0 To columns.Length - 1
                            item_ds.Tables("item").Columns.Add(columns(col_i))
                        Next
                        selected_asset = _ui.activeselection.asset
                        With selected_asset
                            ' Picks the value array by column count, so a new column list needs
                            ' its own Case here; a length without a Case leaves the table empty.
                            ' gmt_event is written as an empty string, and passing True to
                            ' LoadDataRow accepts the row at once.
                            Select Case columns.Length
                                Case 15
                                    item_ds.Tables("item").LoadDataRow(New String() {.asset_org_site, .asset_UUID, .as_db_site, .as_db_id, .as_type_code, "", .belmemex_health_name, .lc_color_code, .lc_aa_tmp_id, .lc_aa_local_as, .belmemex_as_type_id, .name, .circuit, .lc_user_as_tag, .asset_segmentsite}, True)
                                Case 14
                                    item_ds.Tables("item").LoadDataRow(New String() {.asset_org_site, .asset_UUID, .as_db_site, .as_db_id, .as_type_code, "", .belmemex_health_name, .lc_color_code, .lc_aa_tmp_id, .lc_aa_local_as, .belmemex_as_type_id, .name, .circuit, .lc_user_as_tag}, True)
                                Case 12
                                    item_ds.Tables("item").LoadDataRow(New String() {.asset_org_site, .asset_UUID, .as_db_site, .as_db_id, .as_type_code, "", .belmemex_health_name, .lc_color_code, .lc_aa_tmp_id, .lc_aa_local_as, .belmemex_as_type_id, .name}, True)
                            End Select
                        End With
                        report_obj.SelectedAssets = item_ds
                    ElseIf _ui.activeselection.isMultiSelectMode Then
                        ' Multi select gives the report a Copy of the UI's selection dataset, so
                        ' changes the report makes stay off the UI's own dataset.
                        report_obj.SelectedAssets = _ui.activeselection.uimultiselectiondataset.copy
                    Else
                        ' With neither selection mode active, nothing is built and False is
                        ' returned.
                        Return False
                    End If
                    ' forminitialize runs after SelectedAssets is set, so the report loads with
                    ' the selection in place.
                    report_obj.forminitialize(user_name, description, BelmemexTimeZoneInformation.FormatDisplayDateTime(DateTime.Now))
                End If
                If report_obj.is_empty = False Then
                    report_obj.Run()
                    ' action_int 1 opens the multi-page preview and 2 prints; any other value runs
                    ' the report with no output.
                    Select Case action_int
                        Case 1
                            multipagepreview(report_obj)
                        Case 2
                            ' Multi-select prints at once without the print dialog; a single asset
                            ' is printed through a Viewer holding the report's document.
                            If _ui.activeselection.isMultiSelectMode Then
                                report_obj.Document.Print(False, True)
                            Else
                                Dim viewer As New GrapeCity.ActiveReports.Viewer.Win.Viewer()
                                viewer.Document = report_obj.Document
                                viewer.Print(True, True)
                            End If
                    End Select
                Else
                    MessageBox.Show(MultiLang.Translate("No data for selected asset"))
                End If
                ' This runs whether or not the report was empty, so after an empty PIDA, ACEmax or
                ' MCE report asset_list still takes report_obj.selection.
                If keep_selection Then _assetListDS = report_obj.selection
            Catch ex As Exception
                success = False
            End Try
            Return success
        End Function

        ''' <summary>
        ''' Writes the section document to file_name as PDF; export errors propagate to the caller.
        ''' </summary>
        Public Shared Sub exportPDF(ByRef section_document As GrapeCity.ActiveReports.Document.SectionDocument, file_name As String)
            Dim pdf_export As New GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport()
            Try
                pdf_export.Export(section_document, file_name)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Fills pairs of fields starting at index: the label field gets Display_Name with bold
        ''' appended, and the next gets Value. The Title row supplies the return value and uses no
        ''' fields. index is ByRef and advances by 2 per non-title row, so the next populate call
        ''' continues after it. Example: index 0 with rows Title, Motor and TestDate fills fields 0
        ''' to 3 and leaves index at 4.
        ''' </summary>
        Private Shared Function populateReportInfo(ByRef data_table As DataTable, ByRef field_info() As FieldInfo, ByRef index As Integer, ByRef fi_parent As Object) As String
            Dim title As String = ""
            For Each row As DataRow In data_table.Rows
                If row("Name") = "Title" Then
                    title = CStr(row("Value"))
                Else
                    setFieldText(field_info(index), fi_parent, row("Display_Name"))
                    appendFieldStyle(field_info(index), fi_parent, bold)
                    If row("Name") = "TestDate" Then
                        ' Only the first 19 characters of TestDate are shown; a shorter value
                        ' makes Substring throw.
                        setFieldText(field_info(index + 1), fi_parent, row("Value").substring(0, 19))
                    Else
                        setFieldText(field_info(index + 1), fi_parent, row("Value"))
                    End If
                    index += 2
                End If
            Next
            Return title
        End Function

        ''' <summary>
        ''' Same pair layout as the report info: the label is Name plus a colon in bold, and the
        ''' value is Value and Display_EU_Type joined by a space.
        ''' </summary>
        Private Shared Sub populateChartInfo(ByRef data_table As DataTable, ByRef field_info() As FieldInfo, ByRef index As Integer, ByRef fi_parent As Object)
            For Each row As DataRow In data_table.Rows
                setFieldText(field_info(index), fi_parent, row("Name") & ":")
                appendFieldStyle(field_info(index), fi_parent, bold)
                setFieldText(field_info(index + 1), fi_parent, row("Value") & " " & row("Display_EU_Type"))
                ' Color holds hex digits. "FF" is prefixed and the result parsed as an Int32, and
                ' then FromWin32 reads the low byte as red, the next as green and the next as
                ' blue. Example: "0000FF" becomes FF0000FF, whose low byte FF gives pure red. A
                ' blank Color leaves the back color unchanged.
                If Not row("Color") = "" Then
                    Dim color_value As Integer = Integer.Parse(CStr("FF" & row("Color")), System.Globalization.NumberStyles.HexNumber)
                    Dim back_color As Color = ColorTranslator.FromWin32(color_value)
                    setFieldBackColor(field_info(index + 1), fi_parent, back_color)
                End If
                index += 2
            Next
        End Sub

        ''' <summary>
        ''' The label shows Scale_Display_Name only when Scale has text and is blank otherwise; the
        ''' value field always gets Scale, blank or not.
        ''' </summary>
        Private Shared Sub populateGraphInfo(ByRef data_table As DataTable, ByRef field_info() As FieldInfo, ByRef index As Integer, ByRef fi_parent As Object)
            For Each row As DataRow In data_table.Rows
                If Not row("Scale") = "" Then
                    setFieldText(field_info(index), fi_parent, row("Scale_Display_Name"))
                Else
                    setFieldText(field_info(index), fi_parent, "")
                End If
                appendFieldStyle(field_info(index), fi_parent, bold)
                setFieldText(field_info(index + 1), fi_parent, row("Scale"))
                index += 2
            Next
        End Sub

        ''' <summary>
        ''' Ends the field sequence with a bold "Remarks:" label and an empty value, advancing index
        ''' by 2 for any later caller.
        ''' </summary>
        Private Shared Sub populateRemarks(remarks As String, ByRef field_info() As FieldInfo, ByRef index As Integer, ByRef fi_parent As Object)
            appendFieldStyle(field_info(index), fi_parent, bold)
            setFieldText(field_info(index), fi_parent, "Remarks:")
            setFieldText(field_info(index + 1), fi_parent, "")
            index += 2
        End Sub

        ''' <summary>
        ''' Fills fields in a fixed order: ReportInfo, ChartInfo, GraphInfo, then remarks, all
        ''' sharing one running index. It returns the title found in ReportInfo. On error the
        ''' message is shown and the text "False" is returned where a title would be.
        ''' </summary>
        Private Shared Function populateReport(ByRef chart_dataset As DataSet, ByRef field_info() As FieldInfo, ByRef index As Integer, ByRef fi_parent As Object) As String
            Dim title As String = ""
            Try
                Dim info_table As DataTable = chart_dataset.Tables("ReportInfo")
                title = populateReportInfo(info_table, field_info, index, fi_parent)
                info_table = chart_dataset.Tables("ChartInfo")
                populateChartInfo(info_table, field_info, index, fi_parent)
                info_table = chart_dataset.Tables("GraphInfo")
                populateGraphInfo(info_table, field_info, index, fi_parent)
                populateRemarks("", field_info, index, fi_parent)
            Catch ex As Exception
                MsgBox(ex.Message)
                Return CStr(False)
            End Try
            Return title
        End Function

        ''' <summary>
        ''' Opens a non-modal FormReportPreview with the given title. Show returns at once, so the
        ''' calling show method returns True while the preview is still open.
        ''' </summary>
        Private Shared Sub preview(Of reportType As BaseReport)(ByRef report_type As reportType, title As String)
            Dim preview_form As New FormReportPreview(False)
            preview_form.Text = title
            preview_form.Report = report_type
            preview_form.Show()
        End Sub

        ''' <summary>
        ''' Titles the preview with the report's own Title.
        ''' </summary>
        Private Shared Sub preview(Of reportType As BaseReport)(ByRef report_type As reportType)
            preview(Of reportType)(report_type, report_type.Title)
        End Sub

        ''' <summary>
        ''' Non-modal multi-page preview used for the late-bound summary reports.
        ''' </summary>
        Private Shared Sub multipagepreview(ByRef report_object As Object, title As String)
            Dim preview_form As New FormMultiPageReportPreview(False)
            preview_form.Text = title
            preview_form.Report = report_object
            preview_form.Show()
        End Sub

        ''' <summary>
        ''' Gives the watch list preview the UI, assets, sites, report date, list name and both
        ''' action codes along with the report, so the form has everything it uses.
        ''' </summary>
        Private Shared Sub multiWatchListPreview(ByRef watchlist_report As WatchListReport, title As String, ByRef ui_obj As Object, ByRef asset_dataset As DataSet, this_report_date As String, watchlist_name As String, action_int As Integer, print_action As Integer, ByRef site_dataset As DataSet)
            Dim preview_form As New FormMultiPageReportPreview(False)
            preview_form.setWatchAction = action_int
            preview_form.printAction = print_action
            preview_form.ui = ui_obj
            preview_form.assetds = asset_dataset
            preview_form.thisrptdate = this_report_date
            preview_form.watchListName = watchlist_name
            preview_form.Text = title
            preview_form.ReportWatchList = watchlist_report
            preview_form.siteDS = site_dataset
            preview_form.Show()
        End Sub

        ''' <summary>
        ''' The title is read through late binding from the report object.
        ''' </summary>
        Private Shared Sub multipagepreview(ByRef report_object As Object)
            multipagepreview(report_object, CStr(report_object.Title))
        End Sub

        ''' <summary>
        ''' Uses the watch list report's own Title for the window.
        ''' </summary>
        Private Shared Sub multiWatchListPreview(ByRef watchlist_report As WatchListReport, ByRef ui_obj As Object, ByRef asset_dataset As DataSet, this_report_date As String, watchlist_name As String, action_int As Integer, print_action As Integer, ByRef site_dataset As DataSet)
            multiWatchListPreview(watchlist_report, watchlist_report.Title, ui_obj, asset_dataset, this_report_date, watchlist_name, action_int, print_action, site_dataset)
        End Sub

        ''' <summary>
        ''' True only when all three of ChartInfo, ReportInfo and GraphInfo exist. A Nothing dataset
        ''' throws here instead of returning False.
        ''' </summary>
        Private Shared Function validateReportDataset(ByRef chart_dataset As DataSet) As Boolean
            Return Not (chart_dataset.Tables("ChartInfo") Is Nothing Or chart_dataset.Tables("ReportInfo") Is Nothing Or chart_dataset.Tables("GraphInfo") Is Nothing)
        End Function

        ''' <summary>
        ''' fi_parent is the report that holds the field. The control read through the FieldInfo is
        ''' late bound, and new_style is appended to its Style text.
        ''' </summary>
        Private Shared Sub appendFieldStyle(ByRef field_info As FieldInfo, ByRef fi_parent As Object, new_style As String)
            field_info.GetValue(fi_parent).Style = field_info.GetValue(fi_parent).Style & new_style
        End Sub

        ''' <summary>
        ''' Sets Text on the control held in the reflected field of fi_parent.
        ''' </summary>
        Private Shared Sub setFieldText(ByRef field_info As FieldInfo, ByRef fi_parent As Object, new_text As String)
            field_info.GetValue(fi_parent).Text = new_text
        End Sub

        ''' <summary>
        ''' Overload for callers holding a typed SectionReport, as addRemarks does.
        ''' </summary>
        Private Shared Sub setFieldText(ByRef field_info As FieldInfo, ByRef fi_parent As SectionReport, new_text As String)
            field_info.GetValue(fi_parent).Text = new_text
        End Sub

        ''' <summary>
        ''' Sets BackColor on the reflected control; populateChartInfo uses it for colored values.
        ''' </summary>
        Private Shared Sub setFieldBackColor(ByRef field_info As FieldInfo, ByRef fi_parent As Object, new_color As Color)
            field_info.GetValue(fi_parent).BackColor = new_color
        End Sub

        ''' <summary>
        ''' Finds the public instance field Label43 by reflection, puts remarks in it, and runs the
        ''' report again so the text appears in its document. For a report type without that field,
        ''' GetField returns Nothing and setFieldText then throws.
        ''' </summary>
        Public Shared Sub addRemarks(ByRef section_report As SectionReport, ByRef remarks As String)
            Dim label_field As FieldInfo = section_report.GetType().GetField("Label43", BindingFlags.Instance Or BindingFlags.Public)
            setFieldText(label_field, section_report, remarks)
            section_report.Run()
        End Sub
    End Class
End Namespace
