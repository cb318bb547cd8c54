' Builds this form's menu bar and handles its commands: saving, Excel export, chart image,
' printing, message composing, window-function choice and speed change. It also holds write-only
' setters through which other code gives the form its references. initMenu creates the items and
' keeps several of them in fields, so the window-function handlers can pass their own item to
' windowFunctionChange. Printing goes one way: clear atd.RotEval.Spec.dsChartXML, refill it,
' prepare the chart and grid objects, then hand everything to _reportRef. ChangeSpeed writes the
' new speed into atd.RotEval, recomputes SynchSpeed and then FPFreq from it, picks one of three
' speed/slip cases, and then refreshes the grid, persists the change and redraws the overlays.
Imports System.Math
Imports System.IO
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
Imports Emax.belmemex.emax.clsEmaxForms
Imports Emax.belmemex.emax.ActiveTestData
Partial Public Class FormCurrentSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData
#Region "Form Infrastructure"
    ''' <summary>
    ''' Stores the value in assemblyLocation. Being write-only, callers can set the field through
    ''' this property but never read it back.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property
    Public Sub setpdoRef(ByRef pdo As Object)

    End Sub

    ''' <summary>
    ''' _reportRef is typed Object, so print calls showCurrentSpectrumReport on it late-bound. It
    ''' must be set before Print or Print Preview is used.
    ''' </summary>
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)
            _reportRef = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores the given reference in _testSelection. Because it is typed Object, any object is
    ''' accepted here without a type check.
    ''' </summary>
    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal Value As Object)
            _testSelection = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores the cursor name in _cursorName.
    ''' </summary>
    Public WriteOnly Property setCursorName() As String
        Set(ByVal Value As String)
            _cursorName = Value
        End Set
    End Property
#End Region

#Region "Menu, Keyboard, and ToolBar Processing"
    ''' <summary>
    ''' Each time the form gains focus, this records its hash code as the selected form and sets the
    ''' active selection group to Emax.name. It does this before base handling raises the GotFocus
    ''' event.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
        MyBase.OnGotFocus(e)
    End Sub
    ''' <summary>
    ''' Top-level menus are appended in the order File, Edit, View, Options, Windows, and that is
    ''' their left-to-right order on the bar.
    ''' </summary>
    Private Sub initMenu()
        ' The "&" prefix makes the first letter the Alt mnemonic. Items.Add(String) returns a
        ' ToolStripItem, which is narrowed to ToolStripMenuItem implicitly, and this only compiles
        ' with Option Strict off.
        Dim fileMenuItem As System.Windows.Forms.ToolStripMenuItem = _menuBar.Items.Add("&" & MultiLang.Translate("File"))  '<--Setup normal menu


        Dim ShowInClipboardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New System.EventHandler(AddressOf showInClipBoardMenu_Click))
        ' Shortcuts: Ctrl+Shift+S is Save Data As, Ctrl+S is Save Test Data, and Ctrl+Alt+S is
        ' Save Changed Data. The two save-test items are kept in fields rather than locals.
        Dim saveChartDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New System.EventHandler(AddressOf saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)
        _saveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New System.EventHandler(AddressOf SaveTestDataMenu_Click), Keys.Control Or Keys.S)
        _saveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New System.EventHandler(AddressOf SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)
        Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New System.EventHandler(AddressOf saveBitmapMenu_Click))
        Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New System.EventHandler(AddressOf printPreviewMenu_Click))
        Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New System.EventHandler(AddressOf printMenu_Click))
        Dim saveAsExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New System.EventHandler(AddressOf saveAsExcelMenu_Click))

        'Close menu is always enabled to enable user to close child window
        Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New System.EventHandler(AddressOf closeMenu_Click), Keys.Control Or Keys.X)

        'Close all menu is always enabled to enable user to close all windows
        Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New System.EventHandler(AddressOf closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)

        ' File order is the two save-test items, Save Data As, image, a separator, preview, print,
        ' another separator, then Close and Close All.
        fileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_saveTestDataMenu, _saveChangedDataMenu, saveChartDataAsMenu, _
                                           saveBitmapMenu, New ToolStripSeparator(), printPreviewMenu, printMenu, New ToolStripSeparator(), closeMenu, closeAllMenu})
        ' Called only after _saveTestDataMenu and _saveChangedDataMenu have been created, with
        ' this form passed in.
        isSaveDataEnabled(Me, atd)

        'Edit Menu
        Dim editMenuItem As System.Windows.Forms.ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Edit"))

        ' Ctrl+M opens the message composer.
        Dim NotesMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New System.EventHandler(AddressOf NotesMenu_Click), Keys.Control Or Keys.M)

        editMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {NotesMenu})

        'View Menu Definitions
        ViewMenu = _menuBar.Items.Add(MultiLang.Translate("View"))
        'View Menu definitions are in FormControlGuiGeneration
        buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.RotEval.Spec.FormID(atd.com.m_TestTypeId))
        'Options Menu Definitions
        Dim optionsMenuItem As System.Windows.Forms.ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Options"))

        ' Kept in a field so it stays reachable outside initMenu.
        _harmonicsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Harmonics"), Nothing, New System.EventHandler(AddressOf HarmonicsMenu_click))
        optionsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_harmonicsMenu})

        ' Submenu under Options holding the window-function choices; "&" gives it an Alt mnemonic.
        Dim WindowsFunctionsMenu As System.Windows.Forms.ToolStripMenuItem = optionsMenuItem.DropDownItems.Add("&" & MultiLang.Translate("Window Functions"))

        ' Each window-function item is stored in its own field because its click handler passes
        ' that same item to windowFunctionChange along with the matching WindowFunction value.
        _funcRectangleMenu = New ToolStripMenuItem(MultiLang.Translate("Rectangle"), Nothing, New System.EventHandler(AddressOf funcRectangleMenu_click))
        _funcTriangularMenu = New ToolStripMenuItem(MultiLang.Translate("Triangular"), Nothing, New System.EventHandler(AddressOf funcTriangularMenu_click))
        _funcSineMenu = New ToolStripMenuItem(MultiLang.Translate("Sine"), Nothing, New System.EventHandler(AddressOf funcSineMenu_click))
        _funcSineCubedMenu = New ToolStripMenuItem(MultiLang.Translate("Sine Cubed"), Nothing, New System.EventHandler(AddressOf funcSineCubedMenu_click))
        _funcSineFourthMenu = New ToolStripMenuItem(MultiLang.Translate("Sine Fourth"), Nothing, New System.EventHandler(AddressOf funcSineFourthMenu_click))
        _funcHammingMenu = New ToolStripMenuItem(MultiLang.Translate("Hamming"), Nothing, New System.EventHandler(AddressOf funcHammingMenu_click))
        _funcHanningMenu = New ToolStripMenuItem(MultiLang.Translate("Hanning"), Nothing, New System.EventHandler(AddressOf funcHanningMenu_click))
        _funcBlackmanMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman"), Nothing, New System.EventHandler(AddressOf funcBlackmanMenu_click))
        _funcBlackmanHarris3aMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 3a"), Nothing, New System.EventHandler(AddressOf funcBlackmanHarris3aMenu_click))
        _funcBlackmanHarris3bMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 3b"), Nothing, New System.EventHandler(AddressOf funcBlackmanHarris3bMenu_click))
        _funcBlackmanHarris4aMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 4a"), Nothing, New System.EventHandler(AddressOf funcBlackmanHarris4aMenu_click))
        _funcBlackmanHarris4bMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 4b"), Nothing, New System.EventHandler(AddressOf funcBlackmanHarris4bMenu_click))
        _funcGuassianMenu = New ToolStripMenuItem(MultiLang.Translate("Guassian"), Nothing, New System.EventHandler(AddressOf funcGuassianMenu_click))
        ' The thirteen window functions appear in the order listed here, starting with Rectangle
        ' and ending with Guassian.
        WindowsFunctionsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {_funcRectangleMenu, _funcTriangularMenu, _funcSineMenu, _funcSineCubedMenu, _funcSineFourthMenu, _funcHammingMenu, _
                                                      _funcHanningMenu, _funcBlackmanMenu, _funcBlackmanHarris3aMenu, _funcBlackmanHarris3bMenu, _funcBlackmanHarris4aMenu, _funcBlackmanHarris4bMenu, _funcGuassianMenu})


        ' Correct Displayed Data and Change Speed are locals; Select Speed is kept in a field. A
        ' separator follows them, ahead of the Base Line submenu.
        Dim correctData As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New System.EventHandler(AddressOf CorrectDisplayedDataMenu_click))
        Dim ChangeSpeedMenu As New ToolStripMenuItem(MultiLang.Translate("Change Speed"), Nothing, New System.EventHandler(AddressOf ChangeSpeedMenu_click))
        _selectSpeedMenu = New ToolStripMenuItem(MultiLang.Translate("Select Speed"), Nothing, New System.EventHandler(AddressOf SelectSpeedMenu_click))
        optionsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {correctData, ChangeSpeedMenu, _selectSpeedMenu, New ToolStripSeparator})

        ' BaselineMenu is assigned before CreateSetBaseLineMenu runs, and that call receives this
        ' form.
        BaselineMenu = optionsMenuItem.DropDownItems.Add(MultiLang.Translate("Base Line"))
        CreateSetBaseLineMenu(Me, atd)
        'Define the Graph Line Style Menu Item.
        Dim settingsMenuItem As System.Windows.Forms.ToolStripMenuItem = optionsMenuItem.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))

        ' Both line-style items are kept in fields so their state stays reachable after initMenu
        ' returns.
        _showPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New System.EventHandler(AddressOf ShowPatternsMenu_Click))
        _showMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New System.EventHandler(AddressOf ShowMarkersMenu_Click))

        settingsMenuItem.DropDownItems.Add(_showPatternsMenu)
        settingsMenuItem.DropDownItems.Add(_showMarkersMenu)

        ' The Windows menu is appended last, so it sits rightmost. AddWindowItemToAll is called
        ' after it is on the bar.
        _menuBar.Items.Add(Me.WindowsMenu)
        AddWindowItemToAll(Me, atd, atd.RotEval.Spec.FormID(atd.com.m_TestTypeId))

        ' Adding the strip to Controls is what makes it show on the form.
        Me.Controls.Add(_menuBar)
        Me.MainMenuStrip = _menuBar
        Me.MainMenuStrip = New MenuStrip

    End Sub

    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Closes only this window; the closing events run as usual.
    ''' </summary>
    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The CloseAll flag is set before Close, so it is already true when this form's closing
        ' events run.
        atd.com.CloseAll = True
        Me.Close()
    End Sub


    ''' <summary>
    ''' Branches on UI.activeselection.testhistory.eamtest through CBool. When true, it saves
    ''' changed data with True, updates the routine, refreshes history for m_AssetUUID, marks the
    ''' data saved and closes the form, in that order. Otherwise it defers to SaveTestData.
    ''' </summary>
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If CBool(UI.activeselection.testhistory.eamtest) Then
            SaveChangedData(Me, atd, True)
            updateSaveEAMUnsavedTestRoutine(UI, atd)
            RefreshTestHistory(atd.com.m_AssetUUID)
            setDataSaved(atd, True)
            Close()
        Else
            SaveTestData()
        End If
    End Sub

    'Save Test Data
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Passes False where the eamtest path of SaveTestDataMenu_Click passes True, and it
        ' neither closes the form nor marks the data saved.
        SaveChangedData(Me, atd, False)
    End Sub

    'Save Graph Data As eXcel menu
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' This FpSpread is never placed on a form. SaveChartDataToExcel fills it and SaveExcel
            ' writes it to disk.
            Dim excel As New FpSpread
            Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog
            SaveFileDialog1.DefaultExt = "xml"
            SaveFileDialog1.CheckFileExists = False
            SaveFileDialog1.InitialDirectory = UI.GetFileSaveLocation
            SaveFileDialog1.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            SaveFileDialog1.Title = MultiLang.Translate("Save Data")
            ' The timestamp gives fourteen digits, so default names sort by time and differ from
            ' one second to the next.
            SaveFileDialog1.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                ' The chosen folder is recorded before the export, even if the export later fails.
                UI.UpdateDefaultSaveLocation(SaveFileDialog1.FileName)
                ' Only the SeriesList of chart group atd.RotEval.Spec.chGroup_Prm is exported. The
                ' remaining arguments are passed as they stand.
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, excel, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                ' SaveExcel reports failure through its return value and shows a message.
                ' Exceptions go to the Catch, which rethrows them to the caller.
                If Not excel.SaveExcel(SaveFileDialog1.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The window title becomes the file name and chart header. For a title like "A | B"
            ' the split yields two parts and "B" is used; a title with no bar, or with more than
            ' one, is used whole.
            Dim filename As String = Me.Text
            Dim s() As String = filename.Split("|")
            If s.Length = 2 Then
                filename = s(1).Trim
            End If
            ' The header is shown only while the image is saved. It is hidden again on success and
            ' in the Catch, so the on-screen chart never keeps it.
            chart.Header.Text = filename
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, filename)

            chart.Header.Visible = False
        Catch ex As Exception
            chart.Header.Visible = False
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    'Print menu
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print()
    End Sub

    'Print Preview menu
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(True)
    End Sub
    ''' <summary>
    ''' Steps must run in this order: clear the dataset, add chart, report and graph info, update
    ''' it, prepare the controls, then show the report.
    ''' </summary>
    Private Sub print(Optional ByVal IsPreview As Boolean = False)
        ' Clearing first keeps rows from an earlier print from piling up in dsChartXML.
        atd.RotEval.Spec.dsChartXML.Clear()
        'Clear the dataset
        'create infos for dataset and pass it to the report viewer
        AddChartInfo() 'add chart info to local dataset for report
        AddReportInfo() 'add report info to local dataset for report
        AddGraphInfo()
        UpdateGraphInfo()
        ' The report receives the objects returned by PrepareChart and PrepareGrid instead of the
        ' form's live controls. Only gridSpectrum is prepared with True as the first flag.
        Dim NewChart As C1Chart = PrepareChart(chart)
        Dim NewLegendChart As C1Chart = PrepareChart(ChartLegend)
        Dim newGridNamePlate As FpSpread = PrepareGrid(gridNamePlate, False, False)
        Dim newGridSpectrum As FpSpread = PrepareGrid(gridSpectrum, True, False)
        Dim newGridTestData As FpSpread = PrepareGrid(gridTestData, False, False)

        ' IsPreview is False for the Print menu and True for Print Preview; everything else passed
        ' is the same in both cases.
        _reportRef.showCurrentSpectrumReport(NewChart, NewLegendChart, newGridNamePlate, newGridSpectrum, newGridTestData, atd.RotEval.Spec.dsChartXML, IsPreview)
    End Sub
    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    'Compose Current Message
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' ref is Object, so methodInterface is called late-bound, with the operation named by the
        ' string "composeDiagnosticMsg".
        Dim ref As Object
        Dim msgObj As New composeDiagnosticMsg
        Try
            ref = UI.getComponentRef("Messaging")
            msgObj.AssetOrgSite = atd.com.m_AssetOrgSite
            ' The message type is fixed at 1 here, while the other fields are copied from the
            ' current asset and test.
            msgObj.MsgTypeId = 1
            msgObj.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            msgObj.TestTypeID = atd.com.m_TestTypeId
            msgObj.AssetName = atd.com.m_AssetName
            msgObj.AssetUUID = atd.com.m_AssetUUID
            ' Any failure, in the lookup or in the call, is shown through Debug.DisplayError and
            ' not rethrown.
            ref.methodInterface("composeDiagnosticMsg", msgObj)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' All thirteen window-function handlers follow this pattern, passing their own menu item and
    ''' one WindowFunction value to windowFunctionChange.
    ''' </summary>
    Private Sub funcRectangleMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcRectangleMenu, WindowFunction.RECTANGLE)
    End Sub
    Private Sub funcTriangularMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcTriangularMenu, WindowFunction.TRIANGULAR)
    End Sub
    Private Sub funcSineMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcSineMenu, WindowFunction.SINE)
    End Sub
    Private Sub funcSineCubedMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcSineCubedMenu, WindowFunction.SINE_CUBED)
    End Sub
    Private Sub funcSineFourthMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcSineFourthMenu, WindowFunction.SINE_FOURTH)
    End Sub
    Private Sub funcHammingMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcHammingMenu, WindowFunction.HAMMING)
    End Sub
    Private Sub funcHanningMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcHanningMenu, WindowFunction.HANNING)
    End Sub
    Private Sub funcBlackmanMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcBlackmanMenu, WindowFunction.BLACKMAN)
    End Sub
    Private Sub funcBlackmanHarris3aMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcBlackmanHarris3aMenu, WindowFunction.BLACKMAN_HARRIS_3A)
    End Sub
    Private Sub funcBlackmanHarris3bMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcBlackmanHarris3bMenu, WindowFunction.BLACKMAN_HARRIS_3B)
    End Sub
    Private Sub funcBlackmanHarris4aMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcBlackmanHarris4aMenu, WindowFunction.BLACKMAN_HARRIS_4A)
    End Sub
    Private Sub funcBlackmanHarris4bMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcBlackmanHarris4bMenu, WindowFunction.BLACKMAN_HARRIS_4B)
    End Sub
    Private Sub funcGuassianMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        windowFunctionChange(_funcGuassianMenu, WindowFunction.GUASSIAN)
    End Sub
    Private Sub ChangeSpeedMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The input form is held as Object, so its setters and FormInitialize are called
            ' late-bound. Its default entry is the speed cell at row _grSpeed, column 1 of
            ' gridTestData.
            Dim input As Object = New frmInput
            input.setParentFormRef = Me
            input.setDefaultEntry = gridTestData.ActiveSheet.Cells(_grSpeed, 1).Value
            input.FormInitialize("Speed")
            input.StartPosition = FormStartPosition.CenterParent
            ' Shown modally over this form, then disposed once the dialog closes.
            input.ShowDialog(Me)
            input.Dispose()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Any new_speed not above zero, such as 0 or -5, stores Speed 0 with Speed_lc_status 1. A
    ''' positive speed is stored with status 0.
    ''' </summary>
    Public Sub ChangeSpeed(ByVal new_speed As Single, Optional ByVal calculate_speed As Boolean = True)
        Try
            If new_speed > 0 Then
                atd.RotEval.Speed = new_speed
                atd.RotEval.Speed_lc_status = 0
                chkVerticle.Checked = True
            Else
                atd.RotEval.Speed = 0
                atd.RotEval.Speed_lc_status = 1
                chkVerticle.Checked = False
            End If
            chkVerticle.Checked = calculate_speed
            ' SynchSpeed is recomputed on every call, and FPFreq is computed after it because it
            ' takes SynchSpeed and the new Speed as inputs.
            atd.RotEval.Spec.SynchSpeed = EmaxCalculations.SyncSpeed(atd.com.vType.MaxAmpFreq1_111, atd.com.m_NPPoles, atd.com.m_Mode)
            atd.RotEval.FPFreq = EmaxCalculations.SpeedFreq(atd.com.vType.MaxAmpFreq1_111, atd.RotEval.Spec.SynchSpeed, atd.RotEval.Speed, atd.com.m_NPPoles, atd.com.m_Mode)
            ' There are three cases. If speed is below synch speed, it centres on the peak and
            ' recalculates. If the test is automatic and a positive speed was given, it does the
            ' same. Otherwise it centres and then sets the fixed values Speed 4 and Slip 2, with
            ' both status flags at 1. For example, new_speed 0 stores Speed 0, which falls below
            ' any positive SynchSpeed and takes the first case.
            If atd.RotEval.Speed < atd.RotEval.Spec.SynchSpeed Then
                CenterAndMoveToPeak()
                CalculateSpeedInternally(calculate_speed)
            ElseIf atd.com.isAutoTest And atd.RotEval.Speed_lc_status = 0 Then
                CenterAndMoveToPeak()
                CalculateSpeedInternally(calculate_speed)
            Else
                CenterAndMoveToPeak()
                atd.RotEval.Speed_lc_status = 1
                atd.RotEval.Speed = 4
                atd.RotEval.Slip_lc_status = 1
                atd.RotEval.Slip = 2
            End If
            ' Once speed is settled, this refreshes the grid, persists the change through
            ' Update_RotEval_SpeedChanged, marks the data unsaved, and redraws harmonics, the FP
            ' frequency and the swirl effect from the current checkbox.
            DisplayGridTestData(False)
            Dim saveRotEval As New SaveRotorEvaluationData(atd)
            saveRotEval.Update_RotEval_SpeedChanged()
            setDataSaved(atd, False)
            showHarmonics(True)
            ShowFreqFP()
            ShowSwirlEffect(cbSwirlEffect.Checked)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
