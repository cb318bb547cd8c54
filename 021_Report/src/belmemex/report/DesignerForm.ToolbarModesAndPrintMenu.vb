' Drives the report designer's toolbars and print commands. Toolbar buttons carry plain action
' names in their Tag. getActionFromString turns those names into designer actions so the status
' event can refresh each button, and executeLayoutAction runs the matching layout action on
' CurrentDesigner when a layout button is clicked. setModes enables or disables the alignment and
' spacing buttons for each selection mode, and one mode also locks the designer. Print preview
' saves each designer page's layout to a temporary file, runs it as a report, and merges the first
' page of each run into one document, which ShowPrintPreview opens in a detail or plain preview
' window.
Option Explicit On

Imports belmemex.util
Imports belmemex.util.Functions
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports Report.c1.win.c1chart
Imports Util.belmemexStructures
Imports System.IO
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Design
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Extensibility
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Extensibility.Rendering
Imports GrapeCity.ActiveReports.Export.Pdf.Extension
Imports Microsoft.VisualBasic
Imports GrapeCity.ActiveReports.SectionReportModel
Imports GrapeCity.ActiveReports.Toc

Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


#End Region
#Region "Variables"

    ''' <summary>
    ''' Copies the class name typed in cmbClassName onto every selected TextBox, Label or CheckBox
    ''' in CurrentDesigner. The IndexOf test is only a coarse filter on the full type name, and the
    ''' Select Case then needs an exact full-name match. A type whose name merely contains one of
    ''' those words, such as a RichTextBox, passes the filter but is left unchanged, and all other
    ''' selected controls are skipped.
    ''' </summary>
    Private Sub setClassName()

        For i As Integer = 0 To CurrentDesigner.Selection.Count - 1
            Dim strComponentType As String = CurrentDesigner.Selection.Item(i).GetType.ToString
            ' IndexOf > 0 rather than >= 0 is enough here because every matching full name begins
            ' with its namespace, so the word never starts at position 0.
            If strComponentType.IndexOf("TextBox") > 0 OrElse _
               strComponentType.IndexOf("CheckBox") > 0 OrElse _
               strComponentType.IndexOf("Label") > 0 Then
                Select Case strComponentType
                    Case "GrapeCity.ActiveReports.SectionReportModel.TextBox"
                        CType(CurrentDesigner.Selection.Item(i), GrapeCity.ActiveReports.SectionReportModel.TextBox).ClassName = cmbClassName.Text
                    Case "GrapeCity.ActiveReports.SectionReportModel.Label"
                        CType(CurrentDesigner.Selection.Item(i), GrapeCity.ActiveReports.SectionReportModel.Label).ClassName = cmbClassName.Text
                    Case "GrapeCity.ActiveReports.SectionReportModel.CheckBox"
                        CType(CurrentDesigner.Selection.Item(i), GrapeCity.ActiveReports.SectionReportModel.CheckBox).ClassName = cmbClassName.Text
                End Select
            End If
        Next
    End Sub

#End Region
#Region "Statuses"

    'Report modifications
    Private Sub CurrentDesigner_StatusChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs whenever the designer reports a status change. Each button's Tag holds its action
        ' name, and buttons without a Tag are skipped, so they keep whatever state they already
        ' had.
        For Each tbutton As ToolBarButton In tlbReport.Buttons
            If tbutton.Tag IsNot Nothing Then
                setStatus(tbutton.Tag.ToString, tbutton)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors the designer's own view of one action onto a button. Enabled follows
    ''' QueryActionEnabled and Pushed follows QueryActionChecked, so a Bold button shows pressed
    ''' while the designer reports bold as checked.
    ''' </summary>
    Private Sub setStatus(ByVal action_string As String, ByVal tool_button As ToolBarButton)
        Dim action As DesignerAction = getActionFromString(action_string)
        tool_button.Enabled = CurrentDesigner.QueryActionEnabled(action)
        tool_button.Pushed = CurrentDesigner.QueryActionChecked(action)
    End Sub

    ''' <summary>
    ''' Maps the Tag strings used on tlbReport to DesignerAction values, so a button's Tag must
    ''' match one of these labels exactly.
    ''' </summary>
    Private Function getActionFromString(ByVal action_string As String) As DesignerAction
        Select Case action_string
            Case "Bold" : result = DesignerAction.ToggleBold
            Case "Italic" : result = DesignerAction.ToggleItalic
            Case "Underline" : result = DesignerAction.ToggleUnderline
            Case "Bullets" : result = DesignerAction.ToggleBullets
            Case "IncreaseIndent" : result = DesignerAction.IncreaseIndent
            Case "DecreaseIndent" : result = DesignerAction.DecreaseIndent

            Case "EditScript" : result = DesignerAction.EditScript
            Case "ReorderGroups" : result = DesignerAction.ReorderGroups
            Case "ViewGrid" : result = DesignerAction.ViewGrid

            Case "AlignLeft" : result = DesignerAction.AlignLeft
            ' The Tag names "Center" and "Justify" differ from the enum members they select,
            ' AlignCenter and AlignJustify.
            Case "Center" : result = DesignerAction.AlignCenter
            Case "AlignRight" : result = DesignerAction.AlignRight
            Case "Justify" : result = DesignerAction.AlignJustify
            Case Else
        End Select
        Return result
    End Function
#End Region
#Region "Report Modifications"


    Private Sub DesignerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

#End Region
#Region "Tool Bar Modes"
    ''' <summary>
    ''' Sets the enabled state of the layout buttons for a selection mode. The changes sit between
    ''' SuspendLayout and ResumeLayout, so the form lays out once after all of them rather than
    ''' after each one.
    ''' </summary>
    Private Sub setModes(ByVal toolbar_modes As ToolbarMode)
        Me.SuspendLayout()

        Select Case toolbar_modes
            ' DesignerTime and MultiControls share this branch, and it enables every layout
            ' button.
            Case ToolbarMode.DesignerTime, ToolbarMode.MultiControls
                'Multiple Controls 
                tbbAlignBottoms.Enabled = True
                tbbAlignCenters.Enabled = True
                tbbAlignLefts.Enabled = True
                tbbAlignMiddles.Enabled = True
                tbbAlignRights.Enabled = True
                tbbAlignToGrid.Enabled = True
                tbbAlignTops.Enabled = True
                tbbBringToFront.Enabled = True
                tbbCenterHoriz.Enabled = True
                tbbCenterVert.Enabled = True
                tbbDecreaseHorizSpace.Enabled = True
                tbbDecreaseVertSpace.Enabled = True
                tbbIncreaseHorizSpace.Enabled = True
                tbbIncreaseVertSpace.Enabled = True
                tbbMakeHorizSpaceEqual.Enabled = True
                tbbMakeSameHeight.Enabled = True
                tbbMakeSameSize.Enabled = True
                tbbMakeSameWidth.Enabled = True
                tbbMakeVertSpaceEqual.Enabled = True
                tbbRemoveHorizSpace.Enabled = True
                tbbRemoveVertSpace.Enabled = True
                tbbSendToBack.Enabled = True
                tbbSizeToGrid.Enabled = True
            ' With two controls, the increase, decrease and equalize spacing buttons are switched
            ' off. Alignment, same-size, remove-space and grid buttons stay on.
            Case ToolbarMode.TwoControls
                '2 Controls
                tbbAlignBottoms.Enabled = True
                tbbAlignCenters.Enabled = True
                tbbAlignLefts.Enabled = True
                tbbAlignMiddles.Enabled = True
                tbbAlignRights.Enabled = True
                tbbAlignToGrid.Enabled = True
                tbbAlignTops.Enabled = True
                tbbBringToFront.Enabled = True
                tbbCenterHoriz.Enabled = True
                tbbCenterVert.Enabled = True
                tbbDecreaseHorizSpace.Enabled = False
                tbbDecreaseVertSpace.Enabled = False
                tbbIncreaseHorizSpace.Enabled = False
                tbbIncreaseVertSpace.Enabled = False
                tbbMakeHorizSpaceEqual.Enabled = False
                tbbMakeSameHeight.Enabled = True
                tbbMakeSameSize.Enabled = True
                tbbMakeSameWidth.Enabled = True
                tbbMakeVertSpaceEqual.Enabled = False
                tbbRemoveHorizSpace.Enabled = True
                tbbRemoveVertSpace.Enabled = True
                tbbSendToBack.Enabled = True
                tbbSizeToGrid.Enabled = True

            ' In single-control mode, only align to grid, size to grid, bring to front, send to
            ' back and the two centering buttons stay enabled. Every other layout button is off.
            Case ToolbarMode.SingleControl
                'Single Control mode (possibly 0 controls selected)

                tbbAlignBottoms.Enabled = False
                tbbAlignCenters.Enabled = False
                tbbAlignLefts.Enabled = False
                tbbAlignMiddles.Enabled = False
                tbbAlignRights.Enabled = False
                tbbAlignToGrid.Enabled = True
                tbbAlignTops.Enabled = False
                tbbBringToFront.Enabled = True
                tbbCenterHoriz.Enabled = True
                tbbCenterVert.Enabled = True
                tbbDecreaseHorizSpace.Enabled = False
                tbbDecreaseVertSpace.Enabled = False
                tbbIncreaseHorizSpace.Enabled = False
                tbbIncreaseVertSpace.Enabled = False
                tbbMakeHorizSpaceEqual.Enabled = False
                tbbMakeSameHeight.Enabled = False
                tbbMakeSameSize.Enabled = False
                tbbMakeSameWidth.Enabled = False
                tbbMakeVertSpaceEqual.Enabled = False
                tbbRemoveHorizSpace.Enabled = False
                tbbRemoveVertSpace.Enabled = False
                tbbSendToBack.Enabled = True
                tbbSizeToGrid.Enabled = True
            ' Locks the designer's controls and disables every layout button. No other branch sets
            ' LockControls back, so it stays True after a later mode change.
            Case ToolbarMode.NoControls
                'locked mode

                CurrentDesigner.LockControls = True

                tbbAlignBottoms.Enabled = False
                tbbAlignCenters.Enabled = False
                tbbAlignLefts.Enabled = False
                tbbAlignMiddles.Enabled = False
                tbbAlignRights.Enabled = False
                tbbAlignToGrid.Enabled = False
                tbbAlignTops.Enabled = False
                tbbBringToFront.Enabled = False
                tbbCenterHoriz.Enabled = False
                tbbCenterVert.Enabled = False
                tbbDecreaseHorizSpace.Enabled = False
                tbbDecreaseVertSpace.Enabled = False
                tbbIncreaseHorizSpace.Enabled = False
                tbbIncreaseVertSpace.Enabled = False
                tbbMakeHorizSpaceEqual.Enabled = False
                tbbMakeSameHeight.Enabled = False
                tbbMakeSameSize.Enabled = False
                tbbMakeSameWidth.Enabled = False
                tbbMakeVertSpaceEqual.Enabled = False
                tbbRemoveHorizSpace.Enabled = False
                tbbRemoveVertSpace.Enabled = False
                tbbSendToBack.Enabled = False
                tbbSizeToGrid.Enabled = False
            ' Hides the designer panel and the left options panel, and removes the tab keyed
            ' "Design" from the right-hand tab control. The layout buttons keep whatever state
            ' they already had.
            Case ToolbarMode.BasicReportControls
                panelDesigner.Visible = False
                TabControlOptionsRight.TabPages.Remove(TabControlOptionsRight.TabPages("Design"))
                TabControlOptionsLeft.Visible = False
            Case Else

        End Select
        Me.ResumeLayout()
    End Sub
#End Region
#Region "Tool Bar & Menu Layout Button Click"

    ''' <summary>
    ''' Forwards the clicked button's Tag to executeLayoutAction, so a layout button with no Tag
    ''' would make ToString throw here.
    ''' </summary>
    Private Sub tlbLayout_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        executeLayoutAction(e.Button.Tag.ToString)
    End Sub
#End Region
#Region "Page Add and Remove"

    ''' <summary>
    ''' Allows at most two designer pages. With two or more tabs already present, it shows a message
    ''' and returns before touching the selection. Otherwise it clears the selection, takes the
    ''' template id from the clicked control's Tag, and tells loadBlankTemplate whether a designer
    ''' already exists.
    ''' </summary>
    Private Sub ButtonInsertPage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If TabControlDesignerPages.TabPages.Count >= 2 Then
            MessageBox.Show(MultiLang.TranslateFormat("The max number of pages for a report is {0}.", CShort(2)), MultiLang.Translate("Max Page Count Reached"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        CurrentDesigner.ClearSelectedControl()

        ' sender is typed as Object, so Tag is read through late binding, and the clicked control
        ' must carry the template id in its Tag.
        _reportDetails.TemplateID = sender.Tag

        loadBlankTemplate(CurrentDesigner IsNot Nothing)
    End Sub
    ''' <summary>
    ''' The late-bound BringToFront keeps the focused button above any overlapping controls.
    ''' </summary>
    Private Sub Button_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        sender.BringToFront()
    End Sub

    ''' <summary>
    ''' Raises the hovered button and highlights LabelInsertPage for every button except
    ''' ButtonRemovePage.
    ''' </summary>
    Private Sub Button_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        sender.BringToFront()
        If sender IsNot ButtonRemovePage Then LabelInsertPage.BackColor = Color.LightSteelBlue
    End Sub

    ''' <summary>
    ''' Setting Color.Empty clears the highlight, so the label reverts to its default background.
    ''' </summary>
    Private Sub Button_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        LabelInsertPage.BackColor = Color.Empty
    End Sub



#End Region
#Region "Layout Procedures"
    ''' <summary>
    ''' Runs the designer layout action named by a toolbar Tag, and a name not listed here does
    ''' nothing. Several Tag names differ from the enum names: "IncreaseHorizSpace" runs
    ''' IncrHorizSpace, and "CenterHoriz" runs CenterHorizontally.
    ''' </summary>
    Private Sub executeLayoutAction(ByVal actionTool As String)

        Select Case actionTool
            Case "BringToFront" : CurrentDesigner.ExecuteAction(DesignerAction.BringToFront)
            Case "SendToBack" : CurrentDesigner.ExecuteAction(DesignerAction.SendToBack)

            Case "MakeSameHeight" : CurrentDesigner.ExecuteAction(DesignerAction.MakeSameHeight)
            Case "MakeSameWidth" : CurrentDesigner.ExecuteAction(DesignerAction.MakeSameWidth)
            Case "MakeSameSize" : CurrentDesigner.ExecuteAction(DesignerAction.MakeSameSize)

            Case "AlignTops" : CurrentDesigner.ExecuteAction(DesignerAction.AlignTop)
            Case "AlignBottoms" : CurrentDesigner.ExecuteAction(DesignerAction.AlignBottom)
            Case "AlignLefts" : CurrentDesigner.ExecuteAction(DesignerAction.AlignLeft)
            Case "AlignRights" : CurrentDesigner.ExecuteAction(DesignerAction.AlignRight)
            Case "AlignMiddles" : CurrentDesigner.ExecuteAction(DesignerAction.AlignMiddle)
            Case "AlignCenters" : CurrentDesigner.ExecuteAction(DesignerAction.AlignCenter)
            Case "SizeToGrid" : CurrentDesigner.ExecuteAction(DesignerAction.SizeToGrid)

            Case "MakeHorizSpaceEqual" : CurrentDesigner.ExecuteAction(DesignerAction.MakeHorizSpaceEqual)
            Case "IncreaseHorizSpace" : CurrentDesigner.ExecuteAction(DesignerAction.IncrHorizSpace)
            Case "DecreaseHorizSpace" : CurrentDesigner.ExecuteAction(DesignerAction.DecrHorizSpace)
            Case "MakeVertSpaceEqual" : CurrentDesigner.ExecuteAction(DesignerAction.MakeVertSpaceEqual)
            Case "IncreaseVertSpace" : CurrentDesigner.ExecuteAction(DesignerAction.IncrVertSpace)
            Case "DecreaseVertSpace" : CurrentDesigner.ExecuteAction(DesignerAction.DecrVertSpace)
            Case "CenterHoriz" : CurrentDesigner.ExecuteAction(DesignerAction.CenterHorizontally)
            Case "CenterVert" : CurrentDesigner.ExecuteAction(DesignerAction.CenterVertically)
            Case "RemoveHorizSpace" : CurrentDesigner.ExecuteAction(DesignerAction.RemoveHorizSpace)
            Case "RemoveVertSpace" : CurrentDesigner.ExecuteAction(DesignerAction.RemoveVertSpace)
        End Select

    End Sub

#End Region
#Region "Print"
    ''' <summary>
    ''' Takes the printer path of SelectPrintOption by passing False for is_preview.
    ''' </summary>
    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            SelectPrintOption(False)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds one preview document from all the designer pages. It runs only when the report's
    ''' asset is the one currently selected, or when the report is not single-motor; otherwise the
    ''' user is asked to reselect the asset. Any exception raised along the way is shown in a
    ''' message box titled Print Preview.
    ''' </summary>
    Private Sub mnuPrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try


            ' Or, unlike OrElse, evaluates both sides, so the active selection's asset is read
            ' even when isSingleMotor is False.
            If _reportDetails.asset_UUID = _uiRef.activeselection.asset.asset_UUID Or _reportDetails.isSingleMotor = False Then

                ' The current designer's layout passes through a temporary file so that a fresh
                ' BaseReport can load it, and the file is deleted straight afterwards.
                Dim temp_layout_file As String = _templateLoadPath & "temporarytemplate.xml"

                Me.CurrentDesigner.Report.SaveLayout(temp_layout_file)

                Dim oBaseReport As New BaseReport()

                oBaseReport.LoadLayout(temp_layout_file)
                Dim f As New System.IO.FileInfo(temp_layout_file)
                If f.Exists Then
                    f.Delete()
                End If

                Dim msLayout As New System.IO.MemoryStream()
                oBaseReport.SaveLayout(msLayout)
                msLayout.Position = 0
                ' Running this report only supplies a document whose pages are then replaced by
                ' the designer pages.
                oBaseReport.Run()
                ' Page 1 (where the run gave one) is removed before page 0 so that index 0 still points
                ' at the original first page. This empties the run document so the designer pages can
                ' be inserted in its place.
                If oBaseReport.Document.Pages.Count > 1 Then oBaseReport.Document.Pages.Remove(oBaseReport.Document.Pages(1))
                If oBaseReport.Document.Pages.Count > 0 Then oBaseReport.Document.Pages.Remove(oBaseReport.Document.Pages(0))

                ' For each designer, the layout is saved to the same temporary file, loaded into a
                ' new BaseReport and run, and page 0 of that run is inserted at index idx. With
                ' two designers, the preview therefore holds the first page of designer 0 followed
                ' by the first page of designer 1. Any further pages a run produces are not
                ' copied.
                For idx As Int16 = 0 To DesignerCollection.GetUpperBound(0)

                    Dim obaseReportAdd As New BaseReport()
                    DesignerCollection(idx).Report.SaveLayout(temp_layout_file)
                    obaseReportAdd.LoadLayout(temp_layout_file)
                    obaseReportAdd.SaveLayout(msLayout)
                    msLayout.Position = 0

                    obaseReportAdd.Run()
                    oBaseReport.Document.Pages.Insert(idx, obaseReportAdd.Document.Pages(0))

                    ' Deleting the file on each pass leaves nothing behind before the next
                    ' designer writes to the same path.
                    f = New System.IO.FileInfo(temp_layout_file)
                    If f.Exists Then
                        f.Delete()
                    End If

                Next

                msLayout.Position = 0
                msLayout.Close()

                ' Opens the merged document in a detail or plain preview window, depending on the
                ' report settings.
                ShowPrintPreview(oBaseReport)


            Else
                MessageBox.Show(MultiLang.TranslateFormat("Please re-select asset {0} before print previewing.", _reportDetails.asset_name), MultiLang.Translate("Asset Selection Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Print Preview"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Routes a print request either to preview or to the printer. The selection is refreshed first
    ''' so that the asset count checked below is current.
    ''' </summary>
    Private Sub SelectPrintOption(ByVal is_preview As Boolean)
        Try


            ' Find out if we are sending output to printer or printpreview.

            _currentSelection.UpdateCurrentSelectionType(_uiRef, _pdo)


            If is_preview Then  'do a print preview

                ' Batch previews are capped at five assets. Six or more selected assets are
                ' refused with an error. Two to five assets trigger a confirmation, as the message
                ' says a preview opens for each asset, and answering No cancels. Zero or one asset
                ' proceeds without asking.
                If _reportDetails.isBatch Then

                    Dim MaxAssets As Short = 5
                    Dim selectedAssets As Int16 = _currentSelection.CurrentSelectionCount
                    If selectedAssets > MaxAssets Then

                        MessageBox.Show(MultiLang.TranslateFormat("The maximum limit of assets shown in batch preview is {0}.{1}{1}Your current selection contains {2} assets.", MaxAssets, vbNewLine, _currentSelection.CurrentSelectionCount), MultiLang.Translate("Batch Preview Limit Reached"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    ElseIf selectedAssets > 1 Then

                        Dim msg As Windows.Forms.DialogResult = MessageBox.Show(MultiLang.TranslateFormat("You have chosen to open a preview screen for each asset selected.{0}{0}Your current selection contains {1} assets. Do you wish to continue?", vbNewLine, _currentSelection.CurrentSelectionCount), MultiLang.Translate("Batch Preview Confirmation"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                        If msg = Windows.Forms.DialogResult.No Then Exit Sub

                    End If

                End If

                Print_Preview()


            Else
                ' Requests that are not previews go straight to the printer.
                Print_SendToPrinter()
            End If

        Catch objException As Exception

        End Try
    End Sub

    Private Sub BuildMultiAssetReport()

    End Sub

    ''' <summary>
    ''' Detail reports open in FormDetailReportPreview, which also receives the template path and a
    ''' reference back to this form. Passing detail_overide as True forces the plain
    ''' FormReportPreview instead. Both windows are opened with Show rather than ShowDialog, so this
    ''' method returns while the preview stays open.
    ''' </summary>
    Private Sub ShowPrintPreview(ByRef base_report As BaseReport, Optional ByVal detail_overide As Boolean = False)
        If _reportDetails.isDetailReport And detail_overide = False Then
            Dim DetailReportForm As New FormDetailReportPreview
            DetailReportForm.FormReportSelection = _formReportSelection
            DetailReportForm.Report = base_report
            DetailReportForm.TemplateLoadPath = _templateLoadPath
            DetailReportForm.rd = _reportDetails
            DetailReportForm.uiref = _uiRef
            DetailReportForm.DesignerFormRef = Me
            DetailReportForm.Show()

        Else
            Dim ReportForm As New FormReportPreview(False)
            ReportForm.FormReportSelection = _formReportSelection
            ReportForm.Report = base_report
            ReportForm.uiref = _uiRef
            ReportForm.rd = _reportDetails
            ReportForm.Show()
        End If
    End Sub

#End Region
End Class
End Namespace
