' Builds detailed reports from the loaded report templates and sends them to a printer through
' PrintExtension.Print. It takes one of four routes: a temporary-template route, a print-only
' route, a batch route for one or many selected assets, and a single-report route. Most routes run
' every designer in DesignerCollection and gather the first page of each into a BaseReport
' document. The temporary-template route instead runs one freshly loaded designer. Progress goes
' either straight to _uiRef or, when the selection form needs a cross-thread call, through its
' updateUIProgressBar delegate with a shared argument array. The selection form's PrintIsCancelled
' flag is checked between steps, and a cancel jumps to label b1, which restores the form's
' buttons, progress bar and flags, as the Finally block also does.
Imports Report.belmemex.data
Imports System.Drawing.Printing
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports belmemex.util

Namespace belmemex.report
    Partial Public Class DesignerForm
        Inherits System.Windows.Forms.Form

#Region "Print Controls"

        ''' <summary>
        ''' Takes no arguments. Everything it reads comes from _reportDetails, _currentSelection,
        ''' _formReportSelection, _templateLoadPath and the loaded designers. If PrintIsCancelled is
        ''' already True on entry, nothing is printed and only the b1 reset runs, which clears the
        ''' flag again.
        ''' </summary>
        Private Sub Print_SendToPrinter()

            ' Set by the template-matching loop in the multiple-select batch route. Because it is
            ' declared at method level, it keeps its value from one asset row to the next, which
            ' is why the later test also requires ptrow to be non-Nothing.
            Dim proceed As Boolean
            ' Non-Nothing only when the selection form reports InvokeRequired. Every progress
            ' update below branches on it: when it is Nothing, _uiRef is called directly;
            ' otherwise the update is marshalled through _formReportSelection.Invoke.
            Dim updateProgressBar As updateUIProgressBar = Nothing
            ' Starts as Nothing and is passed to LoadTemplate only in the single-select batch
            ' route. Both the Finally block and the b1 block close it if it is no longer Nothing
            ' by then.
            Dim status As Global.Report.formPrintstatus = Nothing

            ' This check sits outside the Try, so a cancel already pending on entry skips the
            ' Finally block and goes straight to the b1 reset.
            If _formReportSelection.PrintIsCancelled Then GoTo b1
            Try
                If Not CurrentDesigner Is Nothing Then CurrentDesigner.ClearSelectedControl()

                ' Shared argument array for the progress delegate. Index 0 carries the status
                ' text, index 1 a number, and index 2 is set only in the batch routes, where it
                ' carries totalstodo. The array is reused across calls, so an entry keeps its last
                ' value until it is overwritten.
                Dim args(2) As Object
                If _formReportSelection.InvokeRequired Then
                    updateProgressBar = New updateUIProgressBar(AddressOf _formReportSelection.updateUIProgressBar)
                Else
                    updateProgressBar = Nothing
                End If

                ' Collects the pages to print. Every Pages.Insert below targets this document,
                ' except in the multiple-select route, which replaces it with a new one per asset
                ' and copies its pages into tmpReport2.
                Dim tmpReport As New BaseReport
                Dim tmpStream As System.IO.MemoryStream
                ' tmpDocument is set to Nothing right after construction, so the first "Is
                ' Nothing" test in a route takes the first-print branch. Afterwards it holds the
                ' Printer whose settings later print calls or later rows copy.
                Dim tmpDocument As New GrapeCity.ActiveReports.Extensibility.Printing.Printer
                tmpDocument = Nothing
                ' The designer form is hidden for the whole print run; this method does not show
                ' it again.
                Me.Hide()


                Dim PDesigner As belmemexDesigner
                ' Or evaluates both comparisons, and in Visual Basic a Nothing string compares
                ' equal to "". An unset file name therefore also takes this temporary-template
                ' route, and the name is normalised to temporarytemplate.xml.
                If _reportDetails.rptFileName = "" Or _reportDetails.rptFileName = "temporarytemplate.xml" Then
                    _reportDetails.rptFileName = "temporarytemplate.xml"
                    tmpStream = New System.IO.MemoryStream

                    ' A new designer is built here rather than reusing DesignerCollection. Its
                    ' layout is read from temporarytemplate.xml under _templateLoadPath and then
                    ' run, and only after that run is its document's first page taken.
                    PDesigner = New belmemexDesigner
                    PDesigner.Report.LoadLayout(_templateLoadPath & "temporarytemplate.xml")
                    PDesigner.Report.Run()

                    PDesigner.Report.SaveLayout(tmpStream)
                    tmpStream.Position = 0
                    ' Only page 0 of the run report is inserted, so a template whose output spans
                    ' several pages prints just its first page.
                    tmpReport.Document.Pages.Insert(0, PDesigner.Report.Document.Pages(0))
                    tmpStream.Position = 0
                    tmpStream.Close()
                    ' Cancellation is checked only between steps. A cancel requested while the
                    ' layout loads or runs takes effect here, before anything is printed.
                    If _formReportSelection.PrintIsCancelled Then GoTo b1
                    If updateProgressBar Is Nothing Then
                        ' isSingleMotor takes the asset name from _reportDetails; otherwise the
                        ' name comes from the current selection. The same choice repeats in the
                        ' status messages that follow.
                        If _reportDetails.isSingleMotor Then
                            _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _reportDetails.asset_name))
                        Else
                            _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName))
                        End If
                        _uiRef.incrementprogressbar()
                    Else
                        If _reportDetails.isSingleMotor Then
                            args(0) = MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _reportDetails.asset_name)
                        Else
                            args(0) = MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName)
                        End If
                        ' In this route index 1 is sent as 1 and index 2 is left unset. The batch
                        ' routes instead send a running count in index 1 and the total in index 2.
                        args(1) = 1
                        _formReportSelection.Invoke(updateProgressBar, args)
                    End If
                    ' tmpDocument is still Nothing here, so the first call runs with True as its
                    ' second argument and the document's Printer is then kept. The Else branch
                    ' would copy those kept settings onto this document's printer and print with
                    ' False instead.
                    If tmpDocument Is Nothing Then
                        PrintExtension.Print(tmpReport.Document, True, False, True)
                        tmpDocument = tmpReport.Document.Printer
                    Else
                        CType(tmpReport.Document.Printer, PrintDocument).PrinterSettings = CType(tmpDocument, PrintDocument).PrinterSettings
                        PrintExtension.Print(tmpReport.Document, False, False, True)
                    End If

                    If updateProgressBar Is Nothing Then
                        If _reportDetails.isSingleMotor Then
                            _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer.", _reportDetails.rptName, _reportDetails.asset_name))
                        Else
                            _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer.", _reportDetails.rptName, _currentSelection.s_assetName))
                        End If
                        _uiRef.incrementprogressbar()
                    Else
                        If _reportDetails.isSingleMotor Then
                            args(0) = MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer.", _reportDetails.rptName, _reportDetails.asset_name)
                        Else
                            args(0) = MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer.", _reportDetails.rptName, _currentSelection.s_assetName)
                        End If
                        args(1) = 1
                        _formReportSelection.Invoke(updateProgressBar, args)
                    End If
                Else

                    ' Print-only route. It uses the designers as they are already loaded, with no
                    ' LoadTemplate call, and asks for the printer through a standard PrintDialog
                    ' before printing.
                    If _reportDetails.isPrintOnly Then
                        If updateProgressBar Is Nothing Then
                            ' The direct route prepares three progress steps; the Invoke route
                            ' sends -3 in index 1 instead.
                            _uiRef.setupprogressbar(3)
                            _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Loading Detailed Report {0} for Multi-Asset Report", _reportDetails.rptName))
                            _uiRef.incrementprogressbar()
                        Else
                            args(0) = MultiLang.TranslateFormat("Loading Detailed Report {0} for Multi-Asset Report", _reportDetails.rptName)
                            args(1) = -3
                            _formReportSelection.Invoke(updateProgressBar, args)
                        End If
                        tmpStream = New System.IO.MemoryStream
                        CurrentDesigner.Report.SaveLayout(tmpStream)
                        ' Int16 counter running from 0 to DesignerCollection's upper bound. An
                        ' empty array has upper bound -1, so the loop makes no passes and no pages
                        ' are inserted. A Nothing collection throws, which ends the run in the
                        ' Catch.
                        Dim k As Int16

                        For k = 0 To DesignerCollection.GetUpperBound(0)
                            DesignerCollection(k).Report.SaveLayout(tmpStream)
                            tmpStream.Position = 0
                            DesignerCollection(k).Report.Run()
                            ' Page 0 of designer k goes in at index k, so the pages follow
                            ' designer order. With three designers, the document holds their first
                            ' pages at positions 0, 1 and 2.
                            tmpReport.Document.Pages.Insert(k, DesignerCollection(k).Report.Document.Pages(0))
                        Next

                        tmpStream.Position = 0
                        tmpStream.Close()

                        If updateProgressBar Is Nothing Then
                            _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Printing Detailed Report {0} for Multi-Asset Report", _reportDetails.rptName))
                            _uiRef.incrementprogressbar()
                        Else
                            args(0) = MultiLang.TranslateFormat("Printing Detailed Report {0} for Multi-Asset Report", _reportDetails.rptName)
                            args(1) = 1
                            _formReportSelection.Invoke(updateProgressBar, args)
                        End If
                        If _formReportSelection.PrintIsCancelled Then GoTo b1
                        ' Only OK and Cancel are handled. OK copies the dialog's settings and
                        ' printer name onto the document's printer and keeps it in tmpDocument.
                        ' Cancel sets the shared flag so the next check jumps to b1. Any other
                        ' result prints with the document's existing printer settings.
                        Dim tmpprintdialog As PrintDialog = New PrintDialog()
                        Dim tmpdialogresult As DialogResult = New DialogResult()
                        tmpdialogresult = tmpprintdialog.ShowDialog()

                        If tmpdialogresult = Windows.Forms.DialogResult.OK Then
                            CType(tmpReport.Document.Printer, PrintDocument).PrinterSettings = tmpprintdialog.PrinterSettings
                            tmpReport.Document.Printer.PrinterName = tmpprintdialog.PrinterSettings.PrinterName
                            tmpDocument = tmpReport.Document.Printer
                        ElseIf tmpdialogresult = Windows.Forms.DialogResult.Cancel Then
                            _formReportSelection.PrintIsCancelled = True
                        End If
                        If _formReportSelection.PrintIsCancelled Then GoTo b1
                        ' The printer has already been chosen through the dialog, and this call
                        ' passes False for all three flags. The temporary-template and
                        ' single-report routes pass True for the first print instead.
                        PrintExtension.Print(tmpReport.Document, False, False, False)
                        If updateProgressBar Is Nothing Then
                            _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, _currentSelection.s_assetName))
                            _uiRef.incrementprogressbar()

                        Else
                            args(0) = MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, _currentSelection.s_assetName)
                            args(1) = 1
                            _formReportSelection.Invoke(updateProgressBar, args)
                        End If
                    Else
                        ' Batch route. The selection type decides between one asset, a loop over
                        ' every selected asset row, or a message when nothing is selected.
                        If _reportDetails.isBatch Then
                            Select Case _currentSelection.CurrentSelection
                                Case clsCurrentSelection.currentSelectionType.SingleSelect
                                    Dim countsofar As Integer
                                    Dim countsofarsingle As Short

                                    Dim totalstodo As Integer

                                    countsofar = 0
                                    countsofarsingle = 0
                                    ' Three steps in the Invoke route: countsofar becomes 1 after
                                    ' LoadTemplate, 2 after the pages are gathered and 3 after
                                    ' printing, ending equal to totalstodo.
                                    totalstodo = 3
                                    Me.Hide()
                                    If updateProgressBar Is Nothing Then
                                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _reportDetails.asset_name))
                                        _uiRef.incrementprogressbar()
                                    Else
                                        args(0) = MultiLang.TranslateFormat("Building Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName)
                                        args(1) = countsofar
                                        args(2) = totalstodo
                                        _formReportSelection.Invoke(updateProgressBar, args)
                                    End If

                                    ' This call comes before DesignerCollection is run below. It
                                    ' is the only LoadTemplate call that also passes False and the
                                    ' status object; the others pass just the path, org site and
                                    ' UUID.
                                    LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _
                                                 _currentSelection.s_assetOrgSite, _
                                                 _currentSelection.s_assetUUID, False, status)

                                    If updateProgressBar Is Nothing Then
                                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} built for asset {1}", _reportDetails.rptName, _reportDetails.asset_name))
                                        _uiRef.incrementprogressbar()
                                    Else
                                        countsofar += 1

                                        args(0) = MultiLang.TranslateFormat("Detailed Report {0} built for asset {1}", _reportDetails.rptName, _reportDetails.asset_name)
                                        args(1) = countsofar
                                        _formReportSelection.Invoke(updateProgressBar, args)
                                    End If


                                    tmpStream = New System.IO.MemoryStream()
                                    CurrentDesigner.Report.SaveLayout(tmpStream)
                                    ' Checked after the layout is saved but before any designer
                                    ' runs, so a cancel here produces no pages and no print.
                                    If _formReportSelection.PrintIsCancelled Then GoTo b1
                                    Dim k2 As Int16
                                    For k2 = 0 To DesignerCollection.GetUpperBound(0)
                                        DesignerCollection(k2).Report.SaveLayout(tmpStream)
                                        tmpStream.Position = 0
                                        DesignerCollection(k2).Report.Run()
                                        ' Same page gathering as the print-only route: the first
                                        ' page of each designer, in designer order.
                                        tmpReport.Document.Pages.Insert(k2, DesignerCollection(k2).Report.Document.Pages(0))
                                    Next
                                    tmpStream.Position = 0
                                    tmpStream.Close()

                                    If updateProgressBar Is Nothing Then
                                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName))
                                        _uiRef.incrementprogressbar()
                                    Else
                                        countsofar += 1

                                        args(0) = MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName)
                                        args(1) = countsofar
                                        _formReportSelection.Invoke(updateProgressBar, args)
                                    End If
                                    ' A cancel during the run stops before the print dialog opens,
                                    ' so the user is not asked for a printer.
                                    If _formReportSelection.PrintIsCancelled Then GoTo b1
                                    Dim tmpprintdialog As PrintDialog = New PrintDialog()
                                    Dim tmpdialogresult As DialogResult = New DialogResult()
                                    ' Handled as in the print-only route: OK applies the chosen
                                    ' printer, Cancel sets the flag that the next line acts on,
                                    ' and other results print with the existing settings.
                                    tmpdialogresult = tmpprintdialog.ShowDialog()

                                    If tmpdialogresult = Windows.Forms.DialogResult.OK Then
                                        CType(tmpReport.Document.Printer, PrintDocument).PrinterSettings = tmpprintdialog.PrinterSettings
                                        tmpReport.Document.Printer.PrinterName = tmpprintdialog.PrinterSettings.PrinterName
                                        tmpDocument = tmpReport.Document.Printer
                                    ElseIf tmpdialogresult = Windows.Forms.DialogResult.Cancel Then
                                        _formReportSelection.PrintIsCancelled = True
                                    End If
                                    If _formReportSelection.PrintIsCancelled Then GoTo b1
                                    ' The whole gathered document is sent as one job for this
                                    ' single asset.
                                    PrintExtension.Print(tmpReport.Document, False, False, False)

                                    If updateProgressBar Is Nothing Then
                                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, _currentSelection.s_assetName))
                                        _uiRef.incrementprogressbar()
                                    Else
                                        countsofar += 1

                                        args(0) = MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, _currentSelection.s_assetName)
                                        args(1) = countsofar
                                        _formReportSelection.Invoke(updateProgressBar, args)
                                    End If

                                ' Multiple-select route. Each row of the selection's "item" table
                                ' is an asset. Each asset is matched to a template by its type
                                ' code, built and printed as its own job.
                                Case clsCurrentSelection.currentSelectionType.MultipleSelect

                                    Me.Hide()

                                    Dim countsofar As Integer
                                    Dim countsofarsingle As Short

                                    Dim totalstodo As Integer

                                    countsofar = 0
                                    countsofarsingle = 0
                                    ' Six progress steps are budgeted per asset row, matching the
                                    ' six increments a matched row makes. With 4 rows the total is
                                    ' 24, and a row with no matching template advances the count
                                    ' by only 1. If the "item" table is missing, the lookup throws
                                    ' and the Catch ends the run.
                                    totalstodo = _currentSelection.m_dsSelection.Tables("item").Rows.Count * 6

                                    If updateProgressBar Is Nothing Then
                                        ' The direct route sizes the bar to the same total and
                                        ' makes one increment here, before the loop.
                                        _uiRef.setupprogressbar(totalstodo)
                                        _uiRef.UpdatelblStatus(MultiLang.Translate("Gathering Printer Information"))
                                        _uiRef.incrementprogressbar()
                                    Else
                                        args(0) = MultiLang.Translate("Gathering Printer Information")
                                        args(1) = countsofar
                                        args(2) = totalstodo
                                        _formReportSelection.Invoke(updateProgressBar, args)
                                    End If

                                    ' One dialog object is created before the loop and shown only
                                    ' for the first row. Its result reaches later rows through
                                    ' tmpDocument.
                                    Dim tmpprintdialog As PrintDialog = New PrintDialog()
                                    Dim tmpdialogresult As DialogResult = New DialogResult()
                                    For Each tmprow As DataRow In _currentSelection.m_dsSelection.Tables("item").Rows
                                        If _formReportSelection.PrintIsCancelled Then GoTo b1
                                        ' tmpReport2 collects the pages for this asset alone and
                                        ' is disposed at the end of the row, so each matched asset
                                        ' is printed separately.
                                        Dim tmpReport2 As New BaseReport
                                        Dim ptrow As DataRow = Nothing
                                        ' The declared size has no effect on the lookup, because
                                        ' Split below replaces the array with one sized to the
                                        ' column's fields.
                                        Dim noarray(6) As String
                                        ' countsofar is 1 or more after the first row, so the
                                        ' print dialog appears once.
                                        If countsofar = 0 Then

                                            tmpdialogresult = tmpprintdialog.ShowDialog()

                                            If tmpdialogresult = Windows.Forms.DialogResult.OK Then
                                                CType(tmpReport2.Document.Printer, PrintDocument).PrinterSettings = tmpprintdialog.PrinterSettings
                                                tmpReport2.Document.Printer.PrinterName = tmpprintdialog.PrinterSettings.PrinterName
                                                tmpDocument = tmpReport2.Document.Printer
                                            ElseIf tmpdialogresult = Windows.Forms.DialogResult.Cancel Then
                                                _formReportSelection.PrintIsCancelled = True
                                            End If
                                        Else
                                            ' Later rows copy both the settings and the printer
                                            ' name kept from the first row's dialog onto this
                                            ' row's document.
                                            CType(tmpReport2.Document.Printer, PrintDocument).PrinterSettings = CType(tmpDocument, PrintDocument).PrinterSettings
                                            tmpReport2.Document.Printer.PrinterName = tmpDocument.PrinterName
                                        End If
                                        If _formReportSelection.PrintIsCancelled Then GoTo b1

                                        If updateProgressBar Is Nothing Then
                                            _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, tmprow.Item("name")))
                                            _uiRef.incrementprogressbar()
                                            ' The direct route also counts the row. The
                                            ' dialog-once test above depends on countsofar, even
                                            ' though no count is sent to the form in this route.
                                            countsofar += 1
                                        Else
                                            countsofar += 1

                                            args(0) = MultiLang.Translate("Building Detailed Reports For Printing")
                                            args(1) = countsofar
                                            _formReportSelection.Invoke(updateProgressBar, args)
                                        End If

                                        ' Each template grid row's Tag is read as a DataRow. Rows
                                        ' whose column 2 equals the translated "No Items Found"
                                        ' text are skipped, so the comparison only works if the
                                        ' placeholder was written with the same translation.
                                        ' Column 12 is split on "|", and field 5 must exist. With
                                        ' fewer than six fields the index throws, and the Catch
                                        ' ends the whole run.
                                        For Each row As FarPoint.Win.Spread.Row In _formReportSelection.fps2TemplateSelection.ActiveSheet.Rows
                                            If Not (row.Tag.itemarray(2) = MultiLang.Translate("No Items Found")) Then
                                                ptrow = row.Tag
                                                noarray = ptrow.Item(12).split("|")
                                                ' A template matches when field 5 of its column 12
                                                ' equals the asset's as_type_code. The first match
                                                ' ends the scan; each non-match resets proceed to
                                                ' False, so a scan with no match leaves it False.
                                                If noarray(5) = tmprow.Item("as_type_code") Then
                                                    proceed = True
                                                    Exit For
                                                End If
                                                proceed = False
                                            Else
                                                proceed = False
                                            End If
                                        Next

                                        ' ptrow is reset to Nothing for each asset row. With an
                                        ' empty template grid, a True proceed left over from an
                                        ' earlier row therefore cannot select a template.
                                        If proceed And (Not tmprow Is Nothing) And (Not ptrow Is Nothing) Then
                                            ' _reportDetails is overwritten with this template's
                                            ' name, file and asset type and with the asset's
                                            ' identifiers. The status messages read these values,
                                            ' and after the loop they still hold the last matched
                                            ' asset's. A missing column name in either row throws
                                            ' and ends the run in the Catch.
                                            _reportDetails.rptName = CStr(ptrow.Item("name"))
                                            _reportDetails.rptFileName = CStr(ptrow.Item("filename"))
                                            _reportDetails.as_type_code = CStr(ptrow.Item("asset_type"))
                                            _reportDetails.asset_name = tmprow.Item("name").ToString
                                            _reportDetails.asset_UUID = tmprow.Item("asset_uuid").ToString
                                            _reportDetails.asset_org_site = tmprow.Item("asset_org_site").ToString
                                            _reportDetails.as_db_id = tmprow.Item("as_db_id").ToString
                                            _reportDetails.as_db_site = tmprow.Item("as_db_site").ToString
                                            If tmprow Is Nothing Then
                                                proceed = False
                                            End If
                                            If proceed Then
                                                If updateProgressBar Is Nothing Then
                                                    _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, tmprow.Item("name")))
                                                    _uiRef.incrementprogressbar()
                                                Else
                                                    countsofar += 1

                                                    args(0) = MultiLang.TranslateFormat("Building Detailed Report {0} for asset {1}", _reportDetails.rptName, tmprow.Item("name"))
                                                    args(1) = countsofar
                                                    _formReportSelection.Invoke(updateProgressBar, args)
                                                    ' In the Invoke route, pending messages are
                                                    ' processed after the update before the long
                                                    ' template load starts.
                                                    Application.DoEvents()
                                                End If
                                                If _formReportSelection.PrintIsCancelled Then GoTo b1
                                                ' The template path and the asset's org site and
                                                ' UUID are taken from the just-updated
                                                ' _reportDetails and passed to LoadTemplate, which
                                                ' runs before the designers are.
                                                Dim as_org_site As String = _reportDetails.asset_org_site
                                                Dim as_uuid As String = _reportDetails.asset_UUID
                                                Dim as_type_code As String = _reportDetails.as_type_code
                                                Dim ReportToRun As String = _templateLoadPath & _reportDetails.rptFileName
                                                LoadTemplate(ReportToRun, _
                                                             as_org_site, _
                                                             as_uuid)

                                                If updateProgressBar Is Nothing Then
                                                    _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, tmprow.Item("name")))
                                                    _uiRef.incrementprogressbar()
                                                Else
                                                    countsofar += 1

                                                    args(0) = MultiLang.TranslateFormat("Detailed Report {0} built for asset {1}", _reportDetails.rptName, tmprow.Item("name"))
                                                    args(1) = countsofar
                                                    _formReportSelection.Invoke(updateProgressBar, args)
                                                End If
                                                tmpStream = New System.IO.MemoryStream()
                                                CurrentDesigner.Report.SaveLayout(tmpStream)
                                                ' A new BaseReport per asset keeps pages from the
                                                ' previous asset out of this one. Its pages are then
                                                ' appended to tmpReport2.
                                                tmpReport = New BaseReport
                                                Dim k2 As Int16
                                                For k2 = 0 To DesignerCollection.GetUpperBound(0)
                                                    ' Checked inside the designer loop, so a cancel can
                                                    ' stop partway through an asset, before it is
                                                    ' printed.
                                                    If _formReportSelection.PrintIsCancelled Then GoTo b1
                                                    DesignerCollection(k2).Report.SaveLayout(tmpStream)
                                                    tmpStream.Position = 0
                                                    DesignerCollection(k2).Report.Run()
                                                    tmpReport.Document.Pages.Insert(k2, DesignerCollection(k2).Report.Document.Pages(0))
                                                Next
                                                tmpStream.Position = 0
                                                tmpStream.Close()
                                                ' Inserting at the current page count appends, so
                                                ' pages keep designer order after anything already
                                                ' in tmpReport2.
                                                tmpReport2.Document.Pages.InsertRange(tmpReport2.Document.Pages.Count, tmpReport.Document.Pages)

                                                If updateProgressBar Is Nothing Then
                                                    _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, tmprow.Item("name")))
                                                    _uiRef.incrementprogressbar()
                                                Else
                                                    countsofar += 1

                                                    args(0) = MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, tmprow.Item("name"))
                                                    args(1) = countsofar
                                                    _formReportSelection.Invoke(updateProgressBar, args)
                                                End If
                                                If _formReportSelection.PrintIsCancelled Then GoTo b1

                                                If updateProgressBar Is Nothing Then
                                                    _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, tmprow.Item("name")))
                                                    _uiRef.incrementprogressbar()
                                                Else
                                                    countsofar += 1

                                                    args(0) = MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, tmprow.Item("name"))
                                                    args(1) = countsofar
                                                    _formReportSelection.Invoke(updateProgressBar, args)
                                                End If

                                                ' Printed with False for all three flags, using the
                                                ' printer settings applied at the top of this row.
                                                PrintExtension.Print(tmpReport2.Document, False, False, False)


                                            End If

                                            If updateProgressBar Is Nothing Then
                                                _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, tmprow.Item("name")))
                                                _uiRef.incrementprogressbar()
                                            Else
                                                countsofar += 1

                                                args(0) = MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, tmprow.Item("name"))
                                                args(1) = countsofar
                                                _formReportSelection.Invoke(updateProgressBar, args)
                                            End If

                                        End If
                                        ' Both report documents are disposed at the end of each
                                        ' asset row, after printing.
                                        tmpReport2.Dispose()
                                        tmpReport.Dispose()
                                    Next

                                ' Nothing selected: a message is shown and Exit Sub leaves. The
                                ' Finally block still runs, but the b1 reset after End Try does
                                ' not.
                                Case Else
                                    MessageBox.Show(MultiLang.Translate("Please select an asset before previewing report."), MultiLang.Translate("No Asset Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                            End Select
                        Else
                            ' Single-report route. It loads the chosen template for one asset,
                            ' then gathers and prints the pages as the temporary-template route
                            ' does. setupprogressbar is called on _uiRef before the progress-route
                            ' check, so it runs in both progress modes.
                            _uiRef.setupprogressbar(4)
                            If updateProgressBar Is Nothing Then
                                ' The asset comes from _reportDetails when isSingleMotor is set,
                                ' and otherwise from the current selection's org site and UUID.
                                If _reportDetails.isSingleMotor Then
                                    _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Building Detailed Report {0} for asset {1}", _reportDetails.rptName, _reportDetails.asset_name))
                                    _uiRef.incrementprogressbar()
                                    LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _
                                                 _reportDetails.asset_org_site, _
                                                 _reportDetails.asset_UUID)
                                Else
                                    _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Building Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName))
                                    _uiRef.incrementprogressbar()
                                    LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _
                                                 _currentSelection.s_assetOrgSite, _
                                                 _currentSelection.s_assetUUID)
                                End If
                            Else
                                ' The first Invoke sends blank text with 1 in index 1; the second
                                ' resends the same index 1 with the build message.
                                args(0) = ""
                                args(1) = 1
                                _formReportSelection.Invoke(updateProgressBar, args)

                                If _reportDetails.isSingleMotor Then
                                    args(0) = MultiLang.TranslateFormat("Building Detailed Report {0} for asset {1}", _reportDetails.rptName, _reportDetails.asset_name)
                                    _formReportSelection.Invoke(updateProgressBar, args)
                                    LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _
                                                 _reportDetails.asset_org_site, _
                                                 _reportDetails.asset_UUID)
                                Else
                                    args(0) = MultiLang.TranslateFormat("Building Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName)
                                    _formReportSelection.Invoke(updateProgressBar, args)
                                    LoadTemplate(_templateLoadPath & _reportDetails.rptFileName, _
                                                 _currentSelection.s_assetOrgSite, _
                                                 _currentSelection.s_assetUUID)
                                End If


                            End If
                            ' Same gathering as the other routes: the first page of each designer,
                            ' inserted at its designer index.
                            tmpStream = New System.IO.MemoryStream()
                            CurrentDesigner.Report.SaveLayout(tmpStream)

                            Dim k3 As Int16

                            For k3 = 0 To DesignerCollection.GetUpperBound(0)
                                DesignerCollection(k3).Report.SaveLayout(tmpStream)
                                tmpStream.Position = 0
                                DesignerCollection(k3).Report.Run()
                                tmpReport.Document.Pages.Insert(k3, DesignerCollection(k3).Report.Document.Pages(0))
                            Next
                            tmpStream.Position = 0
                            tmpStream.Close()
                            ' Checked after all designers have run, so a cancel here skips
                            ' printing the assembled document.
                            If _formReportSelection.PrintIsCancelled Then GoTo b1
                            If updateProgressBar Is Nothing Then
                                If _reportDetails.isSingleMotor Then
                                    _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _reportDetails.asset_name))
                                Else
                                    _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName))
                                End If
                                _uiRef.incrementprogressbar()
                            Else
                                args(0) = ""
                                args(1) = 1
                                If _reportDetails.isSingleMotor Then
                                    args(0) = MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _reportDetails.asset_name)
                                Else
                                    args(0) = MultiLang.TranslateFormat("Printing Detailed Report {0} for asset {1}", _reportDetails.rptName, _currentSelection.s_assetName)
                                End If
                                _formReportSelection.Invoke(updateProgressBar, args)
                            End If

                            ' As in the temporary-template route, tmpDocument is Nothing at this
                            ' point. The first-print branch runs with True as its second argument
                            ' and keeps the document's Printer.
                            If tmpDocument Is Nothing Then
                                PrintExtension.Print(tmpReport.Document, True, False, True)
                                tmpDocument = tmpReport.Document.Printer
                            Else
                                CType(tmpReport.Document.Printer, PrintDocument).PrinterSettings = CType(tmpDocument, PrintDocument).PrinterSettings
                                PrintExtension.Print(tmpReport.Document, False, False, True)
                            End If

                            If updateProgressBar Is Nothing Then
                                If updateProgressBar Is Nothing Then
                                    If _reportDetails.isSingleMotor Then
                                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, _reportDetails.asset_name))
                                    Else
                                        _uiRef.UpdatelblStatus(MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, _currentSelection.s_assetName))
                                    End If

                                    _uiRef.incrementprogressbar()
                                    ' Only the direct route clears the progress bar here; the
                                    ' Finally block clears it again.
                                    _uiRef.cleanupprogressbar()
                                Else
                                    args(0) = ""
                                    args(1) = 1
                                    If _reportDetails.isSingleMotor Then
                                        args(0) = MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, _reportDetails.asset_name)
                                    Else
                                        args(0) = MultiLang.TranslateFormat("Detailed Report {0} for asset {1} sent to printer", _reportDetails.rptName, _reportDetails.asset_name)
                                    End If
                                    _formReportSelection.Invoke(updateProgressBar, args)
                                End If
                            End If
                        End If
                    End If
                End If


            Catch ex As Exception
                ' Any exception from loading, running, splitting template data or printing lands
                ' here. After the message box, the Finally cleanup still runs and control
                ' continues to b1.
                MessageBox.Show(ex.Message, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' In the Invoke route, the Finally reset is one progress call with empty text and
                ' -1. In the direct route, the status text, progress bar, flags and buttons are
                ' reset here on the current thread.
                If Not updateProgressBar Is Nothing Then
                    Dim d As New setButtonsCallback(AddressOf _formReportSelection.resetButtons)
                    Dim args2(2) As Object
                    args2(0) = ""
                    args2(1) = -1
                    _formReportSelection.Invoke(updateProgressBar, args2)
                Else
                    _uiRef.UpdatelblStatus(" ")
                    _uiRef.cleanupprogressbar()
                    ' Clearing PrintIsCancelled lets the next print start instead of being skipped
                    ' by the entry check.
                    _formReportSelection.PrintIsCancelled = False
                    _formReportSelection.ButtonCancel.Visible = False
                    _formReportSelection.ButtonClose.Visible = True
                    _formReportSelection.ButtonPrintOnly.Visible = True
                    _formReportSelection.ButtonPreview.Visible = True
                    _formReportSelection.ButtonRefresh.Visible = True
                    ' PrintInProgress is cleared last, after the buttons are restored.
                    _formReportSelection.PrintInProgress = False

                End If
                ' The status object is closed and released if LoadTemplate left it set.
                If Not status Is Nothing Then
                    status.Close()
                    status = Nothing
                End If
            End Try
' Reached after the Finally block on normal completion and on every GoTo b1, including the one
' before the Try. This reset can therefore follow the Finally's reset; it only sets flags, text
' and visibility, so repeating it leaves the same state.
b1:         If _formReportSelection.InvokeRequired Then
                ' Off the UI thread, the selection form's resetButtons runs through a
                ' setButtonsCallback delegate rather than the buttons being changed from this
                ' thread.
                Dim d As New setButtonsCallback(AddressOf _formReportSelection.resetButtons)
                _formReportSelection.Invoke(d)
                Dim args2(1) As Object
                args2(0) = ""
                args2(1) = 0
            Else
                ' On the UI thread, the same reset is done inline: the status text is blanked, the
                ' status object is closed if still set, the progress bar is cleaned up, both flags
                ' are cleared and the buttons are restored.
                _uiRef.UpdatelblStatus(" ")
                If Not status Is Nothing Then
                    status.Close()
                    status = Nothing
                End If
                _uiRef.UpdatelblStatus(" ")
                _uiRef.cleanupprogressbar()
                _formReportSelection.PrintInProgress = False
                _formReportSelection.PrintIsCancelled = False
                _formReportSelection.ButtonCancel.Visible = False
                _formReportSelection.ButtonClose.Visible = True
                _formReportSelection.ButtonPrintOnly.Visible = True
                _formReportSelection.ButtonPreview.Visible = True
                _formReportSelection.ButtonRefresh.Visible = True
                _formReportSelection.PrintInProgress = False
            End If

        End Sub

#End Region
    End Class
End Namespace
