' Displays one time-domain power test as a chart of two current series on a primary axis and one
' voltage series on a secondary axis, with a separate legend chart, an asset nameplate panel and a
' grid of RMS values. A caller must set the test data, assembly location and report object, and
' then call FormInitialize. That call builds the menus and the chart, caches the chart series,
' fills the grids and seeds the report DataSet. After that, the checkbox, toggle-button, scale and
' scroll handlers act on the cached series, and DisplayChanged rebuilds everything after a data
' correction. The atd object is the shared state that almost every member reads, and printing and
' exporting draw on the DataSet that initialization fills.
Imports System.Windows.Forms
Imports C1.Win.C1Chart
Imports belmemex.util
Imports ZenroLin.belmemex.emax

''' <summary>
''' Implements ISaveTestData so that a generic Ctrl+S path can save this form's data through
''' SaveTestData without knowing the form's type.
''' </summary>
Public Class FormDCPowerTimeDomain
    Implements ISaveTestData

    ''' <summary>
    ''' Set to True near the end of FormInitialize. The scale-combo and scroll-bar handlers do
    ''' nothing until then, so setting cboScale.SelectedIndex during initialization does not zoom a
    ''' chart that is only partly built.
    ''' </summary>
    Public isFormInitialize As Boolean

    ''' <summary>
    ''' The shared references passed to the constructor. They are also handed to the base form,
    ''' DCGraphs, the corrections dialog and the condition-code control.
    ''' </summary>
    Private _refs As ReferenceObjects
    Private _dcGraphs As DCGraphs
    Private Pdo As Object
    ''' <summary>
    ''' Late-bound report component, set through setReportRef. AddReportInfo and AddGraphInfo call
    ''' its getReportLabelDef, and print calls showPowerTimeDomainReport on it. If it is not set
    ''' before FormInitialize, those two methods catch the failure and add no rows.
    ''' </summary>
    Private Report As Object
    ''' <summary>
    ''' Late-bound "Charting" component, so its calls are resolved only at run time. Zoom, slider,
    ''' pattern, marker, axis-centering and chart-info work all go through it.
    ''' </summary>
    Private _chartingRef As Object

    ''' <summary>
    ''' Used for report titles and passed on to the corrections dialog. It must be set, through
    ''' setLocation, before FormInitialize.
    ''' </summary>
    Friend assemblyLocation As String
    ''' <summary>
    ''' Assigned in InitializeNamePlateData from the generated nameplate panel. Printing and
    ''' translation then read it.
    ''' </summary>
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' Cached references to the plotted series. FormInitialize and DisplayChanged refresh them
    ''' after every PowerTimeDomain call, because a rebuild can replace the series objects that
    ''' ChgSeriesStatus toggles.
    ''' </summary>
    Private cLine_I1 As ChartDataSeries
    Private cLine_I2 As ChartDataSeries
    Private cLine_V1 As ChartDataSeries
    ''' <summary>
    ''' The legend chart's matching series. Only their LegendEntry flag is switched when a checkbox
    ''' changes.
    ''' </summary>
    Private cLineLegend_I1 As ChartDataSeries
    Private cLineLegend_I2 As ChartDataSeries
    Private cLineLegend_V1 As ChartDataSeries

    ''' <summary>
    ''' Re-entrancy guard. CheckPanelRightSize sets PanelRight.Width, which raises PanelRight.Resize
    ''' again, and this flag makes that nested call return at once.
    ''' </summary>
    Private ChangingPanelRightSize As Boolean = False
    ''' <summary>
    ''' 0 means no scrollbar allowance and 1 means the panel was widened for one. While the value is
    ''' 2, neither branch in CheckPanelRightSize matches, so resizes during designer setup change
    ''' nothing until FormInitialize sets 0.
    ''' </summary>
    Private PanelRightVScrollOn As Byte = 2 'initialize with a value that is not used by code
    Private ChangingPanelBottomSize As Boolean = False
    ''' <summary>
    ''' Same 0/1/2 scheme as PanelRightVScrollOn, applied to PanelBottom's height in
    ''' CheckpanelbottomSize.
    ''' </summary>
    Private PanelBottomVScrollOn As Byte = 2 'initialize with a value that is not used by code

    Public SaveTestDataMenu As System.Windows.Forms.ToolStripMenuItem
    Public SaveChangedDataMenu As System.Windows.Forms.ToolStripMenuItem
    Private ShowPatternsMenu As System.Windows.Forms.ToolStripMenuItem
    Private ShowMarkersMenu As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Built in initMenu and added to Controls, so it is the strip the user sees.
    ''' </summary>
    Private menuBar As New MenuStrip()
    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ConditionCodeMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Starts as Minimized, so the first Resize only records the real state. It neither saves nor
    ''' restores axis units, because neither the Normal-to-Maximized nor the Maximized-to-Normal
    ''' case matches.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized
    ''' <summary>
    ''' Axis unit spacings saved when the window is maximized from Normal and written back when it
    ''' returns to Normal.
    ''' </summary>
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double

    ''' <summary>
    ''' The refs are given to the base constructor before InitializeComponent, and DCGraphs and the
    ''' Charting reference are created afterwards. None of the chart is built here; that waits for
    ''' FormInitialize, once atd has been set.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs

        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        _dcGraphs = New DCGraphs(_refs)

        _chartingRef = _refs.GetComponentRef("Charting")

    End Sub

#Region "Print and Save Menu"
    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus. The View entries and Windows items
    ''' come from shared helpers keyed by this form's FormID for the current test type. Because it
    ''' reads atd, it can only run after ActiveTestData is set.
    ''' </summary>
    Private Sub initMenu()
        Dim menu As ToolStripMenuItem = menuBar.Items.Add("& " & MultiLang.Translate("File"))
        Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf Me.showInClipBoardMenu_Click))
        Dim saveAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf Me.saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf Me.SaveTestDataMenu_Click), Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf Me.SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)
        Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf Me.saveBitmapMenu_Click))
        Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf Me.printPreviewMenu_Click))
        Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf Me.printMenu_Click))
        Dim saveAsExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New EventHandler(AddressOf Me.saveAsExcelMenu_Click))
        Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf Me.closeMenu_Click), Keys.Control Or Keys.X)
        Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf Me.closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)
        Dim editMenu As ToolStripMenuItem
        Dim RequestAddCommentMenu As ToolStripMenuItem
        Dim optionsMenuItem As ToolStripMenuItem
        Dim correctDataMenu As ToolStripMenuItem
        Dim mnuGraphStyles As ToolStripMenuItem

        With menu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveAsMenu)
            .Add(saveBitmapMenu)
            .Add(New ToolStripSeparator)
            .Add(printPreviewMenu)
            .Add(printMenu)
            .Add(New ToolStripSeparator)
            .Add(closeMenu)
            .Add(closeAllMenu)
        End With

        ' Runs after both public save items have been assigned, so the helper receives a form
        ' whose save menus exist.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)

        editMenu = menuBar.Items.Add(MultiLang.Translate("Edit"))
        RequestAddCommentMenu = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf Me.NotesMenu_Click), Keys.Control Or Keys.M)
        With editMenu.DropDownItems
            .Add(RequestAddCommentMenu)
        End With

        ' ViewMenu must be assigned before buildFormViewMenuButtons gets Me, and the count check
        ' further down depends on what that helper added.
        ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.power.TD.FormID(atd.com.m_TestTypeId))

        optionsMenuItem = menuBar.Items.Add(MultiLang.Translate("Options"))
        correctDataMenu = New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf CorrectDisplayedDataMenu_click))
        With optionsMenuItem.DropDownItems
            .Add(correctDataMenu)
            correctDataMenu.Enabled = True
        End With
        optionsMenuItem.DropDownItems.Add(New ToolStripSeparator)
        ' ConditionCodeMenu and BaselineMenu are assigned before CreateSetBaseLineMenu receives
        ' the form.
        ConditionCodeMenu = optionsMenuItem.DropDownItems.Add(MultiLang.Translate("Set Condition Code"))
        BaselineMenu = optionsMenuItem.DropDownItems.Add(MultiLang.Translate("Base Line"))
        CreateSetBaseLineMenu(Me, atd)

        mnuGraphStyles = optionsMenuItem.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))

        Me.ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf Me.ShowPatternsMenu_Click))
        Me.ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf Me.ShowMarkersMenu_Click))
        With mnuGraphStyles
            .DropDownItems.Add(Me.ShowPatternsMenu)
            .DropDownItems.Add(Me.ShowMarkersMenu)
        End With

        menuBar.Items.Add(WindowsMenu)
        AddWindowItemToAll(Me, atd, atd.power.TD.FormID(atd.com.m_TestTypeId))

        ' If the helper produced no view buttons, both the View and Windows menus are hidden
        ' rather than shown empty.
        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If
        Me.Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar

        Me.MainMenuStrip = New MenuStrip()
    End Sub

    Private Sub showInClipBoardMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub closeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the shared CloseAll flag before closing, so that Form_Closed also releases the child
    ''' forms.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub

    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.SaveTestData()
    End Sub

    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Bound to the "Save Data As" item (Ctrl+Shift+S). saveRawDataAsXLS reports its own errors in
    ''' a message box.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Call saveRawDataAsXLS()
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub saveRawDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Creates a spread control that is never shown, asks the user for a file name, fills the
    ''' spread from the chart series and writes it as an Excel file. Nothing is written if the
    ''' dialog is cancelled.
    ''' </summary>
    Private Sub saveRawDataAsXLS()
        Try

            'Create a new spread control to print to
            Dim newGrid As New FarPoint.Win.Spread.FpSpread

            'Save the spread to Excel
            Dim dlg As New SaveFileDialog
            dlg.DefaultExt = "xml"
            dlg.CheckFileExists = False
            dlg.InitialDirectory = UI.GetFileSaveLocation
            dlg.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            dlg.Title = MultiLang.Translate("Save Data")
            ' The default file name is "data_" followed by a 14-digit timestamp down to the
            ' second, so saves made in different seconds get different names.
            dlg.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
            If dlg.ShowDialog() = DialogResult.OK Then
                ' Remembers the chosen folder as the default for the next save dialog.
                UI.UpdateDefaultSaveLocation(dlg.FileName)
                ' Points the shared active selection at this form's asset before the export runs.
                UI.activeSelection.testHistory.asset_org_site = atd.com.m_AssetOrgSite
                UI.activeSelection.testHistory.asset_UUID = atd.com.m_AssetUUID
                ' Fills newGrid from the primary series 0 to 2 and the secondary series 0 to 1.
                ' Any failure in this call or in the save is shown to the user by the Catch below.
                ExportToExcel.SaveChartDataToExcel(Me.atd,
                                   Me.Text,
                                   newGrid,
                                   Me.chart.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList,
                                   0,
                                   2,
                                   chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList,
                                   0,
                                   1)
                ' SaveExcel signals failure by returning False rather than throwing, so that case
                ' shows its own message box.
                If newGrid.SaveExcel(dlg.FileName) = False Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel?"))
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel?") & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the chart image through the Charting component, offering a name taken from the window
    ''' title.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim fileName As String = Me.Text

            Dim namebreak As String() = fileName.Split(New [Char]() {"|"c})

            ' Only a title with exactly one "|" is shortened. For example, "Pump 4 | Time Domain"
            ' gives "Time Domain", while a title with no bar or with two bars is used whole.
            If namebreak.Length = 2 Then
                fileName = namebreak(1).Trim
            End If

            _chartingRef.saveChartToFileDialog(chart, fileName)
        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Save Graph Image As..."), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(True)
    End Sub

    ''' <summary>
    ''' Shared by Print and Print Preview. UpdateGraphInfo runs first so that the GraphInfo Scale
    ''' value matches the zoom now selected in cboScale.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)

        UpdateGraphInfo()

        ' PrepareChart and PrepareGrid return the controls that are passed to the report. The RMS
        ' grid goes in as the fourth argument, alongside the chart, legend, nameplate and
        ' dsChartXML.
        Dim tempChart As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(chart)
        Dim tempLegend As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(ChartLegend)
        Dim tempNamePlate As FarPoint.Win.Spread.FpSpread
        tempNamePlate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        Dim tempLimitAlarm As FarPoint.Win.Spread.FpSpread
        tempLimitAlarm = PrintingPreparation.PrepareGrid(gridRMSData, True, False)

        Report.showPowerTimeDomainReport(tempChart, tempLegend, tempNamePlate, tempLimitAlarm, atd.power.TD.dsChartXML, IsPreview)
    End Sub


    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Fills a composeDiagnosticMsg with this asset's identity and test type and hands it, by
    ''' method name, to the "Messaging" component. Any failure is caught silently, so the menu item
    ''' then does nothing visible.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _cDiag As Object

        Dim msgInit As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg

        Try
            _cDiag = UI.getComponentRef("Messaging")
            msgInit.AssetOrgSite = atd.com.m_AssetOrgSite
            msgInit.MsgTypeId = 1
            msgInit.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            msgInit.TestTypeID = atd.com.m_TestTypeId
            msgInit.AssetName = atd.com.m_AssetName
            msgInit.AssetUUID = atd.com.m_AssetUUID
            _cDiag.methodInterface("composeDiagnosticMsg", msgInit)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Refused with a message when the active selection's tech_type_id is 9. Otherwise it opens the
    ''' corrections dialog modally with this form, atd, the UI reference and the assembly location.
    ''' </summary>
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim formCorrection As New FormCorrectionsDialog(_refs, Me)
        formCorrection.SetActiveTestData = atd
        formCorrection.SetParentForm = Me
        formCorrection.setUiRef(UI)
        formCorrection.SetAssemblyLocation = assemblyLocation
        formCorrection.FormInitialize()
        formCorrection.StartPosition = FormStartPosition.CenterParent
        formCorrection.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly here.
        formCorrection.Dispose()
    End Sub

    ''' <summary>
    ''' Redraws the power display from atd through DisplayUpdater and marks the test data as not
    ''' saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(atd, 2)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' changeMenuButtonCheck must run first, because the calls below read the new Checked state.
    ''' That state is applied to both chart groups of the main chart and to the legend's primary
    ''' group, and both charts are then refreshed so the change shows at once.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        _chartingRef.SetPatternUse(chart, atd.power.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(chart, atd.power.TD.chGroup_Sec, 0, 6, ShowPatternsMenu.Checked, 3)
        _chartingRef.SetPatternUse(ChartLegend, atd.power.TD.chGroup_Prm, 0, 9, ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    ''' <summary>
    ''' Same flow as ShowPatternsMenu_Click, but for point markers.
    ''' </summary>
    Private Sub ShowMarkersMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.power.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(chart, atd.power.TD.chGroup_Sec, 0, 6, ShowMarkersMenu.Checked, 3)
        _chartingRef.SetMarkerUse(ChartLegend, atd.power.TD.chGroup_Prm, 0, 9, ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    ''' <summary>
    ''' Inverts the item's check mark. The menu click handlers rely on this to keep the check mark
    ''' in step with the setting they apply.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked = True Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Write-only setter for assemblyLocation. It must be called before FormInitialize, because
    ''' SetReportTitle and AddReportInfo use the value.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        Me.Pdo = pdo
    End Sub

    ''' <summary>
    ''' Write-only setter for the report component used for label definitions and printing.
    ''' </summary>
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)
            Report = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Wraps atd. It must be set before FormInitialize, since almost every initialization step
    ''' reads it.
    ''' </summary>
    Public Property ActiveTestData() As ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ActiveTestData)
            atd = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True in every case.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Records this instance, by its hash code, as the selected form and marks the Emax group as
    ''' the active selection group.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        'setative form again in case the form was selected using the menu item
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    ''' <summary>
    ''' The sender's text is read late-bound and used to bring the matching form of this test to the
    ''' front.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call SendFormToFront(atd, sender.text)
    End Sub

    ''' <summary>
    ''' A checked view button means that form is open, so the button closes it. An unchecked button
    ''' looks up the form's file name from the button text and opens a new instance. The new form is
    ''' shown and the UI refreshed only if InitForm returns an object.
    ''' </summary>
    Public Sub formControlMenuButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If sender.checked Then
            Dim form As Object = FormControlSharedMethods.GetFormObjectFromFormList(sender.Text, atd)
            If Not form Is Nothing Then
                form.Close()
            End If
        Else
            Dim file_name As String = FormControlSharedMethods.GetNameFromXML(sender.text, atd)
            Dim newInstance As Object = FormInitializer.InitForm(atd, file_name)

            If newInstance IsNot Nothing Then
                newInstance.show()
                UI.refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Child forms are released only when CloseAll has been set, as Close All does, so closing this
    ''' one form alone leaves the others open.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        If atd.com.CloseAll Then
            Call FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    ''' <summary>
    ''' Applies a health change only when the level differs from the stored one and the UUID and org
    ''' site both match this asset. The stored colour is the integer form of the RGB string, while
    ''' UpdatehealthLevel receives the string. Any error is caught silently.
    ''' </summary>
    Public Sub UpdateAssetHealth(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal HealthName As String, ByVal HealthRGBColor As String, ByVal HealthLevelID As String)
        Try

            If atd.com.m_HealthLevelID = HealthLevelID Then
                Exit Sub
            End If

            If atd.com.m_AssetUUID = asset_UUID And atd.com.m_AssetOrgSite = asset_org_site Then
                atd.com.m_HealthLevelID = HealthLevelID
                atd.com.m_HealthName = HealthName
                atd.com.m_HealthColor = Global.belmemex.util.General.convertRGBStringToInteger(HealthRGBColor)
                UpdatehealthLevel(atd, False, HealthName, HealthRGBColor)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub showForm()
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' The order matters. The chart must be built before series are cached, and the series must be
    ''' cached before the checkboxes are set. isFormInitialize is set only after the first scale and
    ''' slider setup. Exceptions are passed back to the caller, which then gets no True result.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            Call Spreads.defaultGridSetup(gridRMSData, FarPoint.Win.Spread.OperationMode.ReadOnly)
            initMenu()

            AddContextMenus()
            _dcGraphs.PowerTimeDomain(chart, ChartLegend, atd)
            ' Assumes PowerTimeDomain created at least two series in the primary group and one in
            ' the secondary group of both charts. Fewer series would make these indexes throw.
            Dim pSeries As ChartDataSeriesCollection = chart.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList
            cLine_I1 = pSeries(0)
            cLine_I2 = pSeries(1)

            Dim sSeries As ChartDataSeriesCollection = chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList
            cLine_V1 = sSeries(0)

            Dim pLegendSeries As ChartDataSeriesCollection = ChartLegend.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList
            cLineLegend_I1 = pLegendSeries(0)
            cLineLegend_I2 = pLegendSeries(1)

            Dim sLegendSeries As ChartDataSeriesCollection = ChartLegend.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList
            cLineLegend_V1 = sLegendSeries(0)

            Call InitializeNamePlateData()

            'set gui control
            chkI1.Checked = True
            chkI2.Checked = True
            chkV1.Checked = True

            cboScale.Items.Add(MultiLang.Translate("Full"))
            ' Index 0 is the full view, and index k is a zoom of 2^k. Str puts a leading space
            ' before positive numbers, so i = 3 gives "X " + " 8". The seven entries run from 2 to
            ' 128.
            For i As Integer = 1 To 7
                cboScale.Items.Add(MultiLang.Translate("X ") + Str((2 ^ i)))
            Next
            ' Because isFormInitialize is still False here, the SelectedIndexChanged handler skips
            ' ChartZoom, and SetSlider on the next line does the initial slider setup instead.
            cboScale.SelectedIndex = 0

            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            Call InitgridRMSData()


            ' Moves both panels out of the neutral value 2 so that later resizes can add or remove
            ' their scrollbar allowance.
            PanelRightVScrollOn = 0
            PanelBottomVScrollOn = 0

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
            SetReportTitle(assemblyLocation, atd.power.TD, atd)

            ' CreateChartDataSet has to supply the ReportInfo and GraphInfo tables. If either
            ' table is missing, AddReportInfo or AddGraphInfo hits a null table, catches the error
            ' and adds nothing.
            atd.power.TD.dsChartXML = New DataSet("powerSpectrum")
            _chartingRef.CreateChartDataSet(atd.power.TD.dsChartXML)
            AddChartInfo()
            AddReportInfo()
            AddGraphInfo()
            isFormInitialize = True
            MultiLang.TranslateSpreadSheet(gridNamePlate)
            MultiLang.TranslateSpreadSheet(gridRMSData)
            ' FormID is looked up for the current test type, the same key used for the view
            ' buttons, window items and drag-and-drop.
            FormId = atd.power.TD.FormID(atd.com.m_TestTypeId)

            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the chart from the current atd, re-caches the series and reapplies the checkbox
    ''' states. It then resets the zoom to Full, refills the RMS grid and updates the probe-setting
    ''' row in the chart DataSet. Any error is caught silently.
    ''' </summary>
    Public Sub DisplayChanged()
        Try

            _dcGraphs.PowerTimeDomain(chart, ChartLegend, atd)
            Dim pSeries As ChartDataSeriesCollection = chart.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList
            cLine_I1 = pSeries(0)
            cLine_I2 = pSeries(1)

            Dim sSeries As ChartDataSeriesCollection = chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList
            cLine_V1 = sSeries(0)

            Dim pLegendSeries As ChartDataSeriesCollection = ChartLegend.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList
            cLineLegend_I1 = pLegendSeries(0)
            cLineLegend_I2 = pLegendSeries(1)

            Dim sLegendSeries As ChartDataSeriesCollection = ChartLegend.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList
            cLineLegend_V1 = sLegendSeries(0)

            setLinesToShow()

            ' isFormInitialize is True by now, so a change of index runs
            ' cboScale_SelectedIndexChanged, which zooms and stores ScaleIndex. SetSlider then
            ' resets the scroll bar in either case.
            cboScale.SelectedIndex = 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            Call InitgridRMSData()

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
            _chartingRef.EditChartInfo(atd.power.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies each checkbox's current state to the newly cached series, because a rebuilt chart
    ''' may not match the boxes. ChgSeriesStatus only reads Checked, so repeated calls leave the
    ''' same result.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim chk() As CheckBox = {chkI1, chkI2, chkV1}
        For x As Short = 0 To chk.GetUpperBound(0)
            ChgSeriesStatus(chk(x))
            ChgSeriesStatus(chk(x))
        Next
    End Sub

#Region "Chart Handlers"

    ''' <summary>
    ''' Zooms the X axis by the selected index and saves that index in atd.power.TD.ScaleIndex.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged       'INDEXES BECAUSE THIS IS A PROPERTY OF THE SELECTED CONTROL
        If isFormInitialize Then

            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.power.TD.ScaleIndex = sender.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Pans the zoomed X axis to the scroll bar's position. It is ignored before initialization,
    ''' like the scale handler.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), ScrollHChart)
        End If
    End Sub
#End Region

#Region "Check and Button code"

    ''' <summary>
    ''' Every toggle button goes through PhaseSelection, which decides on or off from the button's
    ''' Name. Renaming a button in the designer therefore changes its behaviour.
    ''' </summary>
    Private Sub cmdToggleIOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleIOff.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleIOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleIOn.Click
        PhaseSelection(sender)

    End Sub

    Private Sub cmdToggleVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleVOff.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleVOn.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase1Off.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase1On.Click
        PhaseSelection(sender)

    End Sub

    Private Sub cmdTogglePhase2Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase2Off.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase2On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTogglePhase2On.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase3Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase3On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub

    Private Sub chkI3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ChgSeriesStatus(sender)
    End Sub


    ''' <summary>
    ''' Every series checkbox goes through ChgSeriesStatus, which matches on the checkbox Name.
    ''' </summary>
    Private Sub chkI1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI1.CheckedChanged
        Call ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI2.CheckedChanged
        Call ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkV1.CheckedChanged
        Call ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV23_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ChgSeriesStatus(sender)
    End Sub

    ''' <summary>
    ''' The lower-cased name is searched for "off". For example, "cmdTogglePhase1Off" unchecks chkI1
    ''' and chkV1, and "cmdToggleIOn" checks both current boxes. Each change of Checked raises that
    ''' box's CheckedChanged handler, which updates the series.
    ''' </summary>
    Private Sub PhaseSelection(ByVal c As Control)
        Dim Display As Boolean = True
        If c.Name.ToLower.Contains("off") Then Display = False

        Select Case c.Name
            Case "cmdToggleIOff", "cmdToggleIOn"
                chkI1.Checked = Display
                chkI2.Checked = Display
            Case "cmdToggleVOff", "cmdToggleVOn"
                chkV1.Checked = Display
            Case "cmdToggleVVOff", "cmdToggleVVOn"

            Case "cmdTogglePhase1Off", "cmdTogglePhase1On"
                chkI1.Checked = Display
                chkV1.Checked = Display
            Case "cmdTogglePhase2Off", "cmdTogglePhase2On"
                chkI2.Checked = Display


            Case "cmdTogglePhase3Off", "cmdTogglePhase3On"
        End Select
    End Sub

    ''' <summary>
    ''' Maps a checkbox to its plot series and legend series. It shows or hides the line and adds or
    ''' removes the legend entry. Names it does not know return before any button states are
    ''' touched.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Dim index As Integer = -1
        Dim ck As Boolean = c.Checked
        Dim display As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide
        If ck Then display = C1.Win.C1Chart.SeriesDisplayEnum.Show
        Select Case c.Name
            Case "chkI1"
                cLine_I1.Display = display
                cLineLegend_I1.LegendEntry = ck
            Case "chkI2"
                cLine_I2.Display = display
                cLineLegend_I2.LegendEntry = ck
            Case "chkV1"
                cLine_V1.Display = display
                cLineLegend_V1.LegendEntry = ck
            Case Else
                Exit Sub
        End Select
        cmdButtonDisplay(c.Name)
    End Sub

    ''' <summary>
    ''' Val of a Boolean gives -1 for True and 0 for False. A sum of -2 over two boxes means both
    ''' are checked, so only Off is enabled. A sum of 0 enables only On, and -1 (one box checked)
    ''' enables both buttons.
    ''' </summary>
    Private Sub cmdButtonDisplay(ByVal name As String)
        Dim i As Integer
        Dim Current As String = "On"
        Dim Ymin As Single
        Dim YMax As Single
        Select Case name
            Case "chkI1", "chkI2"
                i = Val(chkI1.Checked) + Val(chkI2.Checked)
                If i = -2 Then
                    cmdToggleIOff.Enabled = True : cmdToggleIOn.Enabled = False
                ElseIf i = 0 Then
                    cmdToggleIOff.Enabled = False : cmdToggleIOn.Enabled = True
                Else
                    cmdToggleIOff.Enabled = True : cmdToggleIOn.Enabled = True
                End If
            Case "chkV1"
                i = Val(chkV1.Checked)
                If i = -1 Then
                    cmdToggleVOff.Enabled = True : cmdToggleVOn.Enabled = False
                ElseIf i = 0 Then
                    cmdToggleVOff.Enabled = False : cmdToggleVOn.Enabled = True
                Else
                    cmdToggleVOff.Enabled = True : cmdToggleVOn.Enabled = True
                End If
            Case Else
        End Select
        ' Phase 1 buttons follow chkI1 and chkV1 together, and the Phase 2 buttons follow chkI2
        ' alone. The same -1-per-checked-box arithmetic applies.
        Dim Rotor As String = "On"
        Select Case name
            Case "chkI1", "chkV1"
                i = Val(chkI1.Checked) + Val(chkV1.Checked)
                If i = -2 Then
                    cmdTogglePhase1Off.Enabled = True : cmdTogglePhase1On.Enabled = False
                ElseIf i = 0 Then
                    cmdTogglePhase1Off.Enabled = False : cmdTogglePhase1On.Enabled = True
                Else
                    cmdTogglePhase1Off.Enabled = True : cmdTogglePhase1On.Enabled = True
                End If
            Case "chkI2"
                i = Val(chkI2.Checked)
                If i = -1 Then
                    cmdTogglePhase2Off.Enabled = True : cmdTogglePhase2On.Enabled = False
                ElseIf i = 0 Then
                    cmdTogglePhase2Off.Enabled = False : cmdTogglePhase2On.Enabled = True
                Else
                    cmdTogglePhase2Off.Enabled = True : cmdTogglePhase2On.Enabled = True
                End If

        End Select
        ' After the visibility change, finds the Y range of the visible secondary series and
        ' re-centres AxisY2 on zero. This is skipped when both bounds are 0, which is the result
        ' when no secondary series is visible.
        Select Case name
            Case "chkI2", "chkV2", "chkV23", "chkI3", "chkV3", "chkV13"
                GetMinMaxY(chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData, YMax, Ymin)

                If Not (Ymin = 0 And YMax = 0) Then
                    _chartingRef.CenterAxisOnZero(chart.ChartArea.AxisY2, YMax, Ymin)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Only series whose Display is Show are counted. A bound of exactly 0 is treated as not yet
    ''' set, so visible series with MaxY values of 0 and -3 give a max of -3.
    ''' </summary>
    Private Sub GetMinMaxY(ByRef cd As ChartData, ByRef max As Single, ByRef min As Single)
        min = 0
        max = 0
        For x As Short = 0 To cd.SeriesList.Count - 1
            If cd.SeriesList(x).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show Then
                If max = 0 Then
                    max = cd.SeriesList(x).MaxY
                ElseIf max < cd.SeriesList(x).MaxY Then
                    max = cd.SeriesList(x).MaxY
                End If
                If min = 0 Then
                    min = cd.SeriesList(x).MinY
                ElseIf min > cd.SeriesList(x).MinY Then
                    min = cd.SeriesList(x).MinY
                End If
            End If
        Next
    End Sub
#End Region


    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

#Region "Initialize"
    ''' <summary>
    ''' Builds the nameplate panel from the asset summary and takes its first child control as
    ''' gridNamePlate. That child must be an FpSpread, or the assignment throws and the error goes
    ''' back to FormInitialize.
    ''' </summary>
    Private Sub InitializeNamePlateData()
        Try
            Dim pnl_namePlate As Panel
            pnl_namePlate = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, Nothing)
            gridNamePlate = pnl_namePlate.Controls(0)

            PanelNamePlate.Controls.Add(pnl_namePlate)
            pnl_namePlate.Dock = DockStyle.Fill

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Column 1 holds RMS values for the current vType and column 2 holds channel averages, with
    ''' current rows 1 and 2, row 3 for voltage and row 4 for differential current. The "#.00"
    ''' format gives two decimals with no forced leading zero, so 0.5 shows as ".50".
    ''' </summary>
    Private Sub InitgridRMSData()
        Const _i As String = "#.00"
        With gridRMSData.ActiveSheet

            .Cells(1, 1).Text = Format(atd.power.TD.m_CurrentTotRMS1(atd.com.vType), _i)
            .Cells(2, 1).Text = Format(atd.power.TD.m_CurrentTotRMS2(atd.com.vType), _i)
            .Cells(3, 1).Text = Format(atd.power.TD.m_VoltLtNTotRMS1(atd.com.vType), _i)

            .Cells(3, 0).Text = ""
            .Cells(3, 1).Text = ""
            .Cells(3, 2).Text = ""

            .Cells(4, 1).Text = Format(atd.power.DifferentialCurrent, _i)

            .Cells(1, 2).Text = Format(atd.power.ChannelAverages(1), _i)
            .Cells(2, 2).Text = Format(atd.power.ChannelAverages(3), _i)

            ' Row 4 has no average, so it shows a placeholder dash instead.
            .Cells(4, 2).Text = "--"

        End With
    End Sub

    ''' <summary>
    ''' Returns at once while CheckPanelRightSize is setting the width itself.
    ''' </summary>
    Private Sub PanelRight_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelRight.Resize
        If ChangingPanelRightSize Then Exit Sub
        CheckPanelRightSize()
    End Sub

    ''' <summary>
    ''' Adds up the heights of the child controls and compares the total with the panel's inner
    ''' height minus 1. For example, with height 300 and top and bottom padding of 5, the inner
    ''' value is 289. A total of 295 then widens the panel by 18 for a scrollbar, and a later total
    ''' of 280 narrows it by 18 again.
    ''' </summary>
    Private Sub CheckPanelRightSize()
        Dim IdealPanelControlsHeight As Integer = 0
        Dim ActualPanelControlsHeight As Integer = 0
        Dim PanelControlsCount As Integer
        Dim NewPanelWidth As Integer
        Dim i As Integer

        Try
            IdealPanelControlsHeight = 0
            ActualPanelControlsHeight = 0
            PanelControlsCount = PanelRight.Controls.Count

            For i = 0 To (PanelControlsCount - 1)
                ActualPanelControlsHeight = ActualPanelControlsHeight + PanelRight.Controls(i).Height
            Next i

            IdealPanelControlsHeight = PanelRight.Height - PanelRight.DockPadding.Top - PanelRight.DockPadding.Bottom - 1

            'determines if a vertical scrollbar is necessary on panel where ActualPanelControlsHeight is the actual controls height and (IdealPanelControlsHeight - 1) is the tested value for the bottom of the panel controls.
            'VScrollBarEnlarged() and VScrollBarDecreased() properly adjust the panel's width to the addition or subtraction of a vertical scrollbar on the panel.  Thus the second If-statement or ElseIf-statement
            'setting PanelVScrollOn toggles panels on and off.
            If ((IdealPanelControlsHeight - 1) < ActualPanelControlsHeight) And (PanelRightVScrollOn = 0) Then
                PanelRightVScrollOn = 1
                NewPanelWidth = (PanelRight.Width + 18)
                PanelRight.AutoScroll = True
                ChangingPanelRightSize = True
            ElseIf (IdealPanelControlsHeight > ActualPanelControlsHeight) And (PanelRightVScrollOn = 1) Then
                PanelRightVScrollOn = 0
                NewPanelWidth = (PanelRight.Width - 18)
                PanelRight.AutoScroll = False
                ChangingPanelRightSize = True
            End If

            ' The flag is still True while Width is set, so the Resize raised by that change
            ' returns without recursing, and the flag is cleared afterwards.
            If ChangingPanelRightSize Then
                PanelRight.Width = NewPanelWidth
                ChangingPanelRightSize = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub PanelBottom_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelBottom.Resize
        If ChangingPanelBottomSize Then Exit Sub
        CheckpanelbottomSize()
    End Sub

    ''' <summary>
    ''' Mirror of CheckPanelRightSize. It adds up child widths against the inner width and adds or
    ''' removes 18 pixels of height to make room for a horizontal scrollbar.
    ''' </summary>
    Private Sub CheckpanelbottomSize()
        Dim IdealPanelControlsWidth As Integer = 0
        Dim ActualPanelControlsWidth As Integer = 0
        Dim PanelControlsCount As Integer
        Dim NewPanelHeight As Integer
        Dim i As Integer

        Try
            IdealPanelControlsWidth = 0
            ActualPanelControlsWidth = 0
            PanelControlsCount = PanelBottom.Controls.Count

            For i = 0 To (PanelControlsCount - 1)
                ActualPanelControlsWidth = ActualPanelControlsWidth + PanelBottom.Controls(i).Width
            Next i

            IdealPanelControlsWidth = PanelBottom.Width - PanelBottom.DockPadding.Left - PanelBottom.DockPadding.Right - 1

            'determines if a scrollbar is necessary on panel where ActualPanelControlsWidth is the actual controls width and (IdealPanelControlsWidth - 1) is the tested value for the right side of the panel controls.
            'setting PanelBottomVScrollOn toggles panels on and off.
            If ((IdealPanelControlsWidth - 1) < ActualPanelControlsWidth) And (PanelBottomVScrollOn = 0) Then
                PanelBottomVScrollOn = 1
                NewPanelHeight = (PanelBottom.Height + 18)
                PanelBottom.AutoScroll = True
                ChangingPanelBottomSize = True
            ElseIf (IdealPanelControlsWidth > ActualPanelControlsWidth) And (PanelBottomVScrollOn = 1) Then
                PanelBottomVScrollOn = 0
                NewPanelHeight = (PanelBottom.Height - 18)
                PanelBottom.AutoScroll = False
                ChangingPanelBottomSize = True
            End If

            If ChangingPanelBottomSize Then
                PanelBottom.Height = NewPanelHeight
                ChangingPanelBottomSize = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Adds seven Name/Display_Name/Value rows, taking display labels from the first row of
    ''' DataAnalysis_Header. Title combines the short title, asset name and test date, and
    ''' CreatedDate is today's date as MM/dd/yyyy. If any step fails, the rows already added stay
    ''' and the rest are skipped.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim xml As DataTable
            Dim xmlRow As DataRow
            Dim dsLabels As DataSet

            xml = atd.power.TD.dsChartXML.Tables("ReportInfo")
            dsLabels = Report.getReportLabelDef

            xmlRow = xml.NewRow
            xmlRow("Name") = "Title"
            xmlRow("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            Dim title As String = ReportTitle.Generate(assemblyLocation, atd.power.TD.FormID(atd.com.m_TestTypeId), "ShortTitle")
            xmlRow("Value") = title & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            xml.Rows.Add(xmlRow)

            xmlRow = xml.NewRow
            xmlRow("Name") = "TestName"
            xmlRow("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            xmlRow("Value") = ReportTitle.Generate(assemblyLocation, atd.power.TD.FormID(atd.com.m_TestTypeId), "FullTitle")
            xml.Rows.Add(xmlRow)

            xmlRow = xml.NewRow
            xmlRow("Name") = "Reporter"
            xmlRow("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            xmlRow("Value") = atd.com.m_AgentName
            xml.Rows.Add(xmlRow)

            xmlRow = xml.NewRow
            xmlRow("Name") = "CreatedDate"
            xmlRow("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            xmlRow("Value") = Format(Now, "MM/dd/yyyy")
            xml.Rows.Add(xmlRow)

            xmlRow = xml.NewRow
            xmlRow("Name") = "TestDate"
            xmlRow("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            xmlRow("Value") = atd.com.m_GMTDisplayTestDateTime
            xml.Rows.Add(xmlRow)

            xmlRow = xml.NewRow
            xmlRow("Name") = "AssetName"
            xmlRow("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            xmlRow("Value") = atd.com.m_AssetName
            xml.Rows.Add(xmlRow)

            xmlRow = xml.NewRow
            xmlRow("Name") = "AssetLocation"
            xmlRow("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            xmlRow("Value") = atd.com.m_AssetLocation
            xml.Rows.Add(xmlRow)

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds the probe-setting row. DisplayChanged later edits it through EditChartInfo with the
    ''' same label and value controls.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.power.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds the single GraphInfo row, with Scale empty for the full view. UpdateGraphInfo relies on
    ''' it being row 0.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim xml As DataTable
            Dim xmlRow As DataRow
            Dim dsLabels As DataSet

            xml = atd.power.TD.dsChartXML.Tables("GraphInfo")
            dsLabels = Report.getReportLabelDef

            xmlRow = xml.NewRow
            xmlRow("ShowGraph") = "True"
            xmlRow("Name") = "Voltage and Current FFT"
            xmlRow("Type") = "XYPlot"
            xmlRow("Displayed_Data") = ""
            xmlRow("Scale_Display_Name") = dsLabels.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            xmlRow("Scale") = ""
            xml.Rows.Add(xmlRow)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 (Full) stores an empty Scale, and any other index stores the selected item text.
    ''' Errors are caught silently, so printing goes ahead with the old value.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Try
            Dim xml As DataTable
            xml = atd.power.TD.dsChartXML.Tables("GraphInfo")

            If cboScale.SelectedIndex = 0 Then
                xml.Rows(0).Item("Scale") = ""
            Else
                xml.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
#End Region

#Region "ContextMenu"


    ''' <summary>
    ''' Attaches a two-item context menu to the form, starting with Show All checked to match the
    ''' visible panels.
    ''' </summary>
    Public Sub AddContextMenus()
        Try

            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False

            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True

            showGraphMenu = New ContextMenu()
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns when Show All is already checked, so the panel sizes are never added twice. It makes
    ''' the panels visible and then grows the form by their sizes, so the chart area keeps its size.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked Then Exit Sub

        PanelTop.Visible = True
        PanelBottom.Visible = True
        PanelRight.Visible = True

        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True

        Me.Width = Me.Width + PanelRight.Width
        Me.Height = Me.Height + (PanelTop.Height + PanelBottom.Height)
    End Sub

    ''' <summary>
    ''' The reverse of MenuShowAll. The Width and Height of the hidden panels still give their
    ''' sizes, so the form shrinks by exactly what it later grows back.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then Exit Sub

        PanelTop.Visible = False

        PanelBottom.Visible = False

        PanelRight.Visible = False

        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False

        Me.Width = Me.Width - PanelRight.Width
        Me.Height = Me.Height - (PanelTop.Height + PanelBottom.Height)

    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub


#End Region

#Region "Chart Drw Handlers"
    Private Sub chart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' A left-button drag starts a chart drag-and-drop when Ctrl is held or the pointer is over the
    ''' plot area. The current scale index is passed along with the FormID.
    ''' </summary>
    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
        If e.Button = MouseButtons.Left Then
            If Control.ModifierKeys = Keys.Control Or chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.PlotArea Then
                FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.power.TD.FormID(atd.com.m_TestTypeId), atd.power.TD.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
            End If
        End If
    End Sub
#End Region

#Region "ctrlS Handler"
    ''' <summary>
    ''' Wraps atd in a SavePowerData and hands it to SaveTest. It returns True in every case.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Saves axis unit spacings on a change from Normal to Maximized and writes them back on a
    ''' change from Maximized to Normal. A change through Minimized, such as Maximized to Minimized
    ''' to Normal, matches neither case, so the restore is skipped.
    ''' </summary>
    Private Sub FormDCPowerTimeDomain_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        'Check to see if the windowState has changed
        If Me.WindowState <> LastWindowState Then

            'Going from normal to full screen, store the in-use scale units
            If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
                If Not Me.chart Is Nothing Then
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
                End If
            End If

            'restore from full screen
            If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                If Not Me.chart Is Nothing Then
                    chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    chart.ChartArea.AxisY2.UnitMinor = prevY2Minor

                    ' After the saved units are written back, automatic major, minor and origin
                    ' are switched back on for all three axes.
                    chart.ChartArea.AxisX.AutoMajor = True
                    chart.ChartArea.AxisX.AutoMinor = True
                    chart.ChartArea.AxisX.AutoOrigin = True
                    chart.ChartArea.AxisY.AutoMajor = True
                    chart.ChartArea.AxisY.AutoMinor = True
                    chart.ChartArea.AxisY.AutoOrigin = True
                    chart.ChartArea.AxisY2.AutoMajor = True
                    chart.ChartArea.AxisY2.AutoMinor = True
                    chart.ChartArea.AxisY2.AutoOrigin = True

                    ' Update handles pending paints, and Refresh then forces the form and chart to
                    ' redraw with the restored axes.
                    Me.Update()

                    Me.Refresh()

                End If
            End If

            'store current state
            LastWindowState = Me.WindowState
        End If
    End Sub
End Class
