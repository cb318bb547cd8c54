' Builds a print preview for the report form. It runs each designer in DesignerCollection, takes
' the first rendered page of each, and inserts those pages in designer order into one BaseReport
' that ShowPrintPreview displays. Which asset the template is loaded for depends on the report
' details and the selection: print-only reuses the designers already loaded, batch mode reads
' _currentSelection, and otherwise the active UI selection decides. Progress goes either through
' _uiRef directly or through a delegate invoked on _formReportSelection. Its arguments are status
' text, a step value and a count, and a step of -1 with empty text clears it.
Option Strict Off
Option Explicit On
Imports belmemex.util
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports GrapeCity.ActiveReports.Extensibility.Rendering
Imports GrapeCity.ActiveReports.Document

Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits Form

    Public Sub Print_Preview()
        Try
            ' CurrentDesigner may be Nothing at this point. The single-select path further down
            ' loads a template when it is.
            If Not CurrentDesigner Is Nothing Then CurrentDesigner.ClearSelectedControl()

            '--- initiate the progress bar
            Dim updatingUIProgressBar As updateUIProgressBar = Nothing
            ' Upper bound 2 gives three slots: status text, step value and count. On the
            ' print-only path slot 2 is never filled, so it is still Nothing when the final
            ' clearing call runs.
            Dim args(2) As Object

            'Create and initialize the delegate object. 
            updatingUIProgressBar = New updateUIProgressBar(AddressOf _formReportSelection.updateUIProgressBar)


            '--- create the base report
            Dim report As New BaseReport
            Dim ms As MemoryStream = Nothing
            ' Short is used as the designer index. With three designers, GetUpperBound(0) is 2 and
            ' the loop runs for 0, 1 and 2.
            Dim arv As Short

            ' Print-only mode loads no template. It renders whatever designers are already in
            ' DesignerCollection.
            If _reportDetails.isPrintOnly Then
                ' Two progress steps: one after the status "Loading" message and one before the
                ' preview.
                _uiRef.setupprogressbar(2)
                _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Loading Detailed Report {0} for Multi Asset Report", _reportDetails.rptName))
                _uiRef.incrementprogressbar()

                ms = New MemoryStream
                CurrentDesigner.Report.SaveLayout(ms)
                For arv = 0 To DesignerCollection.GetUpperBound(0)
                    DesignerCollection(arv).Report.SaveLayout(ms)
                    ms.Position = 0
                    ' Run renders this designer's report so that its Document has pages to copy.
                    DesignerCollection(arv).Report.Run()

                    ' Only the first page of each designer's output is taken. Inserting at index
                    ' arv keeps the pages in designer order, so designer 0 becomes page 0 and
                    ' designer 1 becomes page 1.
                    report.Document.Pages.Insert(arv, DesignerCollection(arv).Report.Document.Pages(0))
                Next arv
                ms.Position = 0
                ms.Close()
                _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Generating Preview Of Report {0} for Multi Asset Report", _reportDetails.rptName))
                _uiRef.incrementprogressbar()

                ShowPrintPreview(report, False)
                ' This path clears the progress bar itself before the shared clearing call at the
                ' end of the Try.
                _uiRef.cleanupprogressbar()
            ElseIf _reportDetails.isBatch And Not _reportDetails.isSingleMotor Then

                Dim whichDesigner As Short

                ' Batch previews are driven by the selection type stored in _currentSelection, not
                ' by the active UI selection.
                Select Case _currentSelection.CurrentSelection
                    Case clsCurrentSelection.currentSelectionType.SingleSelect
                        _uiRef.setupprogressbar(2)
                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Loading Detailed Report {0} for Asset {1}", _reportDetails.rptName, _reportDetails.asset_name))
                        _uiRef.incrementprogressbar()

                        '--- load template for single print preview
                        If _reportDetails.isSingleMotor Then
                            LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _reportDetails.asset_org_site, _reportDetails.asset_UUID, False, Nothing)
                        Else
                            ' The asset identity comes from the single selected asset held in
                            ' _currentSelection.
                            LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _currentSelection.s_assetOrgSite, _currentSelection.s_assetUUID, False, Nothing)
                        End If

                        ms = New MemoryStream
                        CurrentDesigner.Report.SaveLayout(ms)
                        For whichDesigner = 0 To DesignerCollection.GetUpperBound(0)
                            DesignerCollection(whichDesigner).Report.SaveLayout(ms)
                            ms.Position = 0
                            DesignerCollection(whichDesigner).Report.Run()

                            report.Document.Pages.Insert(whichDesigner, DesignerCollection(whichDesigner).Report.Document.Pages(0))
                        Next whichDesigner


                        ms.Position = 0
                        ms.Close()
                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Generating Preview Of Report {0} for asset {1}", _reportDetails.rptName, _reportDetails.asset_name))

                        ShowPrintPreview(report, False)
                    Case clsCurrentSelection.currentSelectionType.MultipleSelect
                        Dim assetDataSet() As DataRow
                        Dim asset_class As String = ""
                        ' With _fireMultiAsset set, every selected row is used. Otherwise only
                        ' rows whose as_type_code matches the report's are used; a type code of
                        ' MTR gives the filter as_type_code='MTR'.
                        If _fireMultiAsset Then
                            '--- if all selected assets contains template for className. then this println report will be batch printed irregardless of whether an asset class was selected or not.
                            assetDataSet = _currentSelection.m_dsSelection.Tables("item").Select("")
                        Else
                            assetDataSet = _currentSelection.m_dsSelection.Tables("item").Select("as_type_code='" & _reportDetails.as_type_code & "'")
                        End If
                        _uiRef.setupprogressbar(2)
                        ' If no selected row matches, assetDataSet(0) throws, and the Catch ends
                        ' the method with no preview and shows the error message.
                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Loading Detailed Report {0} for asset {1}", _reportDetails.rptName, assetDataSet(0).Item("Name")))
                        _uiRef.incrementprogressbar()

                        Dim fss As Short
                        Dim intPassCount As Short = 4
                        ' The count is one less than the number of matched rows, so three rows
                        ' give 2.
                        intPassCount = assetDataSet.Length - 1
                        Dim frmRptPreview(1) As FormReportPreview

                        fss = 0
                        ' fss is 0, so only the first matched row drives the template load and the
                        ' status text.
                        asset_class = assetDataSet(fss).Item("as_type_code")


                        '--- load template for multiple asset print preview
                        LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, CStr(assetDataSet(fss).Item("asset_org_site")), assetDataSet(fss).Item("asset_UUID").ToString, False, Nothing)

                        ms = New MemoryStream
                        CurrentDesigner.Report.SaveLayout(ms)
                        For whichDesigner = 0 To DesignerCollection.GetUpperBound(0)
                            DesignerCollection(whichDesigner).Report.SaveLayout(ms)
                            ms.Position = 0
                            DesignerCollection(whichDesigner).Report.Run()
                            report.Document.Pages.Insert(whichDesigner, DesignerCollection(whichDesigner).Report.Document.Pages(0))
                        Next whichDesigner
                        ms.Position = 0
                        ms.Close()
                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Generating Preview Of Report {0} for Asset {1}", _reportDetails.rptName, assetDataSet(fss).Item("Name")))
                        _uiRef.incrementprogressbar()
                        ShowPrintPreview(report, False)
                        ' Like the print-only path, this clears the progress bar before the shared
                        ' clearing call.
                        _uiRef.cleanupprogressbar()
                    Case Else
                        ' Exit Sub returns before the final progress-clearing call. No progress
                        ' bar has been set up yet on this path.
                        MessageBox.Show(MultiLang.Translate("Please select an asset before previewing report."), MultiLang.Translate("No Asset Selected"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Exit Sub
                End Select
            Else
                ' If the active selection is neither single nor multi select, no preview is built,
                ' but the final clearing call still runs.
                If _uiRef.activeselection.isSingleSelectMode Then
                    Dim itm As Integer = 0
                    Dim rec As Short = 0
                    Dim frmcnt As Integer = 1

                    If updatingUIProgressBar Is Nothing Then
                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _reportDetails.asset_name))
                        _uiRef.incrementprogressbar()
                    Else
                        ' The first update sends step 0 with a count of 1. After the build, step 1
                        ' is sent.
                        args(0) = MultiLang.TranslateFormat("Building Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName)
                        args(1) = itm
                        args(2) = frmcnt
                        _formReportSelection.Invoke(updatingUIProgressBar, args)
                    End If

                    ' A template is loaded only when no designer is open. Otherwise the designers
                    ' already in DesignerCollection are rendered as they stand.
                    If CurrentDesigner Is Nothing Then
                        ' An empty file name falls back to temporarytemplate.xml, which is then
                        ' combined with _templateLoadPath.
                        If _reportDetails.rptFileName = "" Then _reportDetails.rptFileName = "temporarytemplate.xml"
                        If _reportDetails.isSingleMotor Then
                            LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _uiRef.activeselection.asset.asset_org_site, _uiRef.activeselection.asset.asset_UUID, False, Nothing)
                        Else
                            ' For reports that are not single-motor, the template loads with empty
                            ' org site and UUID values.
                            LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, "", "", False, Nothing)
                        End If
                    End If

                    ms = New MemoryStream
                    CurrentDesigner.Report.SaveLayout(ms)
                    For arv = 0 To DesignerCollection.GetUpperBound(0)
                        DesignerCollection(arv).Report.SaveLayout(ms)
                        ms.Position = 0
                        DesignerCollection(arv).Report.Run()

                        report.Document.Pages.Insert(arv, DesignerCollection(arv).Report.Document.Pages(0))
                    Next arv
                    ms.Position = 0
                    ms.Close()

                    ' itm goes from 0 to 1, marking the one build step as done before the preview
                    ' opens.
                    itm = itm + 1
                    args(0) = MultiLang.TranslateFormat("Generating Preview Of Report {0} for asset {1}", _reportDetails.rptName, _uiRef.activeselection.asset.name)
                    args(1) = itm
                    _formReportSelection.Invoke(updatingUIProgressBar, args)

                    ShowPrintPreview(report, False)

                    ' Step -1 with empty text clears the progress display. The shared call after
                    ' the If sends the same values again.
                    args(0) = ""
                    args(1) = -1
                    _formReportSelection.Invoke(updatingUIProgressBar, args)

                ElseIf _uiRef.activeselection.isMultiSelectMode Then
                    Dim itm As Integer = 0
                    Dim frmcnt As Integer = 1
                    Dim du As DataSet = _uiRef.activeselection.uimultiselectiondataset
                    Dim firstassetname As String = ""
                    Dim lastassetname As String = ""
                    Dim rec As Short = 0
                    Dim assetDataSet() As DataRow
                    If _fireMultiAsset Then
                        '--- if all selected assets contains template for className. then this println report will be batch printed irregardless of whether an asset class was selected or not.
                        assetDataSet = _currentSelection.m_dsSelection.Tables("item").Select("", "name asc")
                    Else
                        assetDataSet = _currentSelection.m_dsSelection.Tables("item").Select("as_type_code='" & _reportDetails.as_type_code & "'")
                    End If
                    If updatingUIProgressBar Is Nothing Then
                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Loading Detailed Report {0} for asset {1}", _reportDetails.rptName, assetDataSet(0).Item("Name")))
                        _uiRef.incrementprogressbar()
                    Else
                        args(0) = MultiLang.TranslateFormat("Loading Detailed Report {0} for asset {1}", _reportDetails.rptName, assetDataSet(0).Item("Name"))
                        args(1) = itm
                        args(2) = frmcnt
                        _formReportSelection.Invoke(updatingUIProgressBar, args)
                    End If

                    Dim fss As Short
                    Dim intPassCount As Short = 4
                    ' The count is capped at 4 and otherwise is the row count of the UI selection
                    ' dataset minus one: 3 rows give 2, 10 rows give 4.
                    If intPassCount > du.Tables("item").Rows.Count - 1 Then intPassCount = du.Tables("item").Rows.Count - 1
                    Dim frmRptPreview(1) As FormReportPreview


                    '--- make sure we've got a template to load, we need to grab info from the active selection first
                    If _reportDetails.rptActionTaken <> clsReportDetails.rptActionType.PrintPreview_wNewData Then
                        _reportDetails.rptActionTaken = clsReportDetails.rptActionType.PrintPreview_wNewData
                    End If
                    ' The first row's org site, UUID, type code and name are copied into
                    ' _reportDetails. The template load and the status text at the end of this
                    ' branch then both describe that first asset.
                    _reportDetails.asset_org_site = CStr(assetDataSet(0).Item("asset_org_site"))
                    _reportDetails.asset_UUID = CStr(assetDataSet(0).Item("asset_UUID").ToString)
                    _reportDetails.as_type_code = CStr(assetDataSet(0).Item("as_type_code"))
                    _reportDetails.asset_name = CStr(assetDataSet(0).Item("Name"))

                    If _reportDetails.isSingleMotor And Not _uiRef.activeselection.isMultiSelectMode Then
                        LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _reportDetails.asset_org_site, _reportDetails.asset_UUID, False, Nothing)
                    Else
                        LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _reportDetails.asset_org_site, _reportDetails.asset_UUID, False, Nothing)
                    End If


                    ms = New MemoryStream
                    CurrentDesigner.Report.SaveLayout(ms)
                    ' Designers are rendered in index order, and their first pages are inserted at
                    ' matching positions, as in the other branches.
                    For arv = 0 To DesignerCollection.GetUpperBound(0)
                        DesignerCollection(arv).Report.SaveLayout(ms)
                        ms.Position = 0
                        DesignerCollection(arv).Report.Run()

                        report.Document.Pages.Insert(arv, DesignerCollection(arv).Report.Document.Pages(0))
                    Next arv
                    ms.Position = 0
                    ms.Close()

                    itm = itm + 1
                    args(0) = MultiLang.TranslateFormat("Detailed Report {0} built for asset {1}", _reportDetails.rptName, _reportDetails.asset_name)
                    args(1) = itm
                    _formReportSelection.Invoke(updatingUIProgressBar, args)

                    ShowPrintPreview(report, False)
                End If

            End If

            '---- clear progress bar when done
            args(0) = ""
            args(1) = -1
            _formReportSelection.Invoke(updatingUIProgressBar, args)

        Catch ex As Exception

            '--- report the error and clear the progress bar
            _uiRef.cleanupprogressbar()
            ' A new delegate is built here because updatingUIProgressBar is declared inside the
            ' Try and is not in scope in the Catch. The count 1 fills the third slot.
            _formReportSelection.Invoke(New updateUIProgressBar(AddressOf _formReportSelection.updateUIProgressBar), New Object() {"", -1, 1})
            ' Only the exception message is shown. Any pages already added to the report are not
            ' previewed.
            MessageBox.Show(ex.Message, MultiLang.Translate("Print Preview"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
