' Builds the eccentricity spectrum form's menu bar and handles its commands. initMenu creates the
' File, Edit, View, Options and Windows menus and wires each item to a handler in this partial
' class. Several items are kept in fields (save items, harmonics, auto eccentricity, window
' functions, pattern and marker toggles, baseline) so other code can change their state later. The
' handlers work on the shared active test data `atd` and mostly pass it on to shared helpers for
' saving, export, printing and display refresh. Each window function item goes through
' windowFunctionChange with its matching enum value.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml

Imports C1.Win.C1Chart
Imports C1.Win.C1Report

Imports Emax.belmemex.emax.clsEccentricity.clsEccentricitySpectrum
Imports Emax.belmemex.emax.clsHighFrequency

Imports FarPoint.Win.Spread

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.emax.clsRotorBar.clsRotorBarSpectrum

Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects

Imports Util
Partial Public Class FormEccenSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region "Form Menu Bar Declarations and Functions below"
    ''' <summary>
    ''' Creates every menu and adds the strip to the form. Steps that fill a submenu (View buttons,
    ''' baseline, window items) run only after the parent item they fill has been added to the bar
    ''' or the Options list.
    ''' </summary>
    Private Sub initMenu()
        Dim FileMenu As ToolStripMenuItem = menuBar.Items.Add("&File")
        With FileMenu.DropDownItems
            Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)
            ' Save shortcuts differ only by modifier: Ctrl+S saves test data, Ctrl+Alt+S saves
            ' changed data, and Ctrl+Shift+S saves chart data.
            Dim saveChartDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, Keys.Control Or Keys.Shift Or Keys.S)
            ' Stored in a field rather than a local so the enable check below and other form code
            ' can reach the item.
            SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.Control Or Keys.S)
            SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, Keys.Control Or Keys.Alt Or Keys.S)
            Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
            Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
            Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
            Dim saveAsExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf saveAsExcelMenu_Click)
            Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, Keys.Control Or Keys.X)
            Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, Keys.Control Or Keys.Shift Or Keys.X)

            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveChartDataAsMenu)
            .Add(saveBitmapMenu)
            .Add(New ToolStripSeparator())
            .Add(printPreviewMenu)
            .Add(printMenu)
            .Add(New ToolStripSeparator())
            .Add(closeMenu)
            .Add(closeAllMenu)
        End With
        ' Runs right after SaveTestDataMenu and SaveChangedDataMenu are assigned, so both fields
        ' are set when the helper gets the form.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)

        Dim EditMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Edit"))
        With EditMenu.DropDownItems
            Dim NotesMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M)
            .Add(NotesMenu)
        End With

        ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))
        ' View items are generated from the form definition, which is looked up by test name and
        ' by the form ID for the current test type.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.eccen.Spec.FormID(atd.com.m_TestTypeId))

        Dim OptionsMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Options"))

        '-  '-  '-  '-  '-  '-  '-
        'This allows you to have the spectrum only be shown, instead of the harmonics and the noise floor as part of it.
        HarmonicsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Harmonics"), Nothing, AddressOf HarmonicsMenu_click)
        With OptionsMenu.DropDownItems
            .Add(HarmonicsMenu)
        End With
        '-  '-  '-  '-  '-  '-  '-

        '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
        'Eccentricity Mode Menu
        Dim EccentricityModeMenu As ToolStripMenuItem = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Eccentricity"))
        ' Only the Auto item is kept in a field, so its state can be set outside this method.
        ' Manual stays a local and is reachable only through the menu.
        _eccentricityAutoMenuItem = New ToolStripMenuItem(MultiLang.Translate("Auto"), Nothing, AddressOf EccenAuto_click)

        Dim EccenManualMenu As New ToolStripMenuItem(MultiLang.Translate("Manual"), Nothing, AddressOf EccenManualMenu_click)
        With EccentricityModeMenu.DropDownItems
            .Add(_eccentricityAutoMenuItem)
            .Add(EccenManualMenu)
        End With

        'Window Function Menu
        Dim windowFunctionMenu As ToolStripMenuItem = OptionsMenu.DropDownItems.Add("&" & MultiLang.Translate("Window Functions"))
        ' Each window function item goes in a field so its click handler can pass the item itself
        ' to windowFunctionChange along with the matching enum value.
        funcRectangleMenu = New ToolStripMenuItem(MultiLang.Translate("Rectangle"), Nothing, AddressOf funcRectangleMenu_click)

        funcTriangularMenu = New ToolStripMenuItem(MultiLang.Translate("Triangular"), Nothing, AddressOf funcTriangularMenu_click)

        funcSineMenu = New ToolStripMenuItem(MultiLang.Translate("Sine"), Nothing, AddressOf funcSineMenu_click)

        funcSineCubedMenu = New ToolStripMenuItem(MultiLang.Translate("Sine Cubed"), Nothing, AddressOf funcSineCubedMenu_click)

        funcSineFourthMenu = New ToolStripMenuItem(MultiLang.Translate("Sine Fourth"), Nothing, AddressOf funcSineFourthMenu_click)

        funcHammingMenu = New ToolStripMenuItem(MultiLang.Translate("Hamming"), Nothing, AddressOf funcHammingMenu_click)

        funcHanningMenu = New ToolStripMenuItem(MultiLang.Translate("Hanning"), Nothing, AddressOf funcHanningMenu_click)

        funcBlackmanMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman"), Nothing, AddressOf funcBlackmanMenu_click)

        funcBlackmanHarris3aMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 3a"), Nothing, AddressOf funcBlackmanHarris3aMenu_click)

        funcBlackmanHarris3bMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 3b"), Nothing, AddressOf funcBlackmanHarris3bMenu_click)

        funcBlackmanHarris4aMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 4a"), Nothing, AddressOf funcBlackmanHarris4aMenu_click)

        funcBlackmanHarris4bMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 4b"), Nothing, AddressOf funcBlackmanHarris4bMenu_click)

        funcGuassianMenu = New ToolStripMenuItem(MultiLang.Translate("Guassian"), Nothing, AddressOf funcGuassianMenu_click)

        ' The dropdown order is set here, not by the order the items were created above.
        With windowFunctionMenu.DropDownItems
            .Add(funcRectangleMenu)
            .Add(funcTriangularMenu)
            .Add(funcSineMenu)
            .Add(funcSineCubedMenu)
            .Add(funcSineFourthMenu)
            .Add(funcHammingMenu)
            .Add(funcHanningMenu)
            .Add(funcBlackmanMenu)
            .Add(funcBlackmanHarris3aMenu)
            .Add(funcBlackmanHarris3bMenu)
            .Add(funcBlackmanHarris4aMenu)
            .Add(funcBlackmanHarris4bMenu)
            .Add(funcGuassianMenu)
        End With

        Dim correctDisplayMenu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)
        Dim speedMenu As New ToolStripMenuItem(MultiLang.Translate("Change Speed"), Nothing, AddressOf ChangeSpeedMenu_click)
        Dim NumberOfBarsMenu As New ToolStripMenuItem(MultiLang.Translate("Change Bars"), Nothing, AddressOf ChangeBarsMenu_click)
        Dim EstimateBarsMenu As New ToolStripMenuItem(MultiLang.Translate("Estimate Bars"), Nothing, AddressOf EstimateBarsMenu_click)

        With OptionsMenu.DropDownItems
            .Add(correctDisplayMenu)
            .Add(speedMenu)
            .Add(NumberOfBarsMenu)
            .Add(EstimateBarsMenu)
            .Add(New ToolStripSeparator())
        End With

        '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
        'baseLineMenu
        BaselineMenu = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))
        ' Fills BaselineMenu, so it must follow the assignment on the line above.
        CreateSetBaseLineMenu(Me, atd)
        '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

        '---------------------------------------
        'Graph Line Style
        Dim GraphLineStyleMenu As ToolStripMenuItem = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, AddressOf ShowPatternsMenu_Click)
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, AddressOf ShowMarkersMenu_Click)
        With GraphLineStyleMenu.DropDownItems
            .Add(ShowPatternsMenu)
            .Add(ShowMarkersMenu)
        End With
        '---------------------------------------
        'WindowsMenu 
        menuBar.Items.Add(WindowsMenu)
        ' WindowsMenu is added to the bar first; AddWindowItemToAll then registers this form by
        ' its form ID for the current test type.
        AddWindowItemToAll(Me, atd, atd.eccen.Spec.FormID(atd.com.m_TestTypeId))

        '---------------------------------------
        'if not a motor don't show,  load drop down
        If (ActiveTestData.com.m_AssetTypeID = 3 Or ActiveTestData.com.m_AssetTypeID = 2) Then
            ' Disabling the parent already blocks its submenu. The Auto and Manual items are also
            ' disabled directly, so they stay off if reached another way.
            EccentricityModeMenu.Enabled = False
            _eccentricityAutoMenuItem.Enabled = False
            EccenManualMenu.Enabled = False
            NumberOfBarsMenu.Enabled = False
            EstimateBarsMenu.Enabled = False
        End If

        Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar
        MainMenuStrip = New System.Windows.Forms.MenuStrip
    End Sub

    Private Sub showInClipBoardMenu_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' The flag is set on the shared test data before Close, so code that runs during closing can
    ''' read the request through atd.com.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' For an EAM test the shared helper saves and the form then closes. Otherwise the form's own
    ''' SaveTestData runs and the form stays open.
    ''' </summary>
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If UI.activeselection.testhistory.eamtest Then
            FormControlSharedMethods.updateSaveEAMUnsavedTestRoutine(UI, atd)
            Me.Close()
        Else
            SaveTestData()
        End If
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The form and its test data go to the shared save helper, which works out from atd what
        ' has changed.
        SaveChangedData(Me, atd, False)
    End Sub

    Private Sub saveChartDataAsMenu_Click(sender As Object, e As EventArgs)
        Try

            Dim sheet1 As New FpSpread
            Dim thisSaveFileDialog As New SaveFileDialog()
            thisSaveFileDialog.DefaultExt = "xml"
            thisSaveFileDialog.CheckFileExists = False
            thisSaveFileDialog.InitialDirectory = UI.GetFileSaveLocation
            thisSaveFileDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            thisSaveFileDialog.Title = MultiLang.Translate("Save Data")
            ' The default name is "data_" plus a 14-digit timestamp (year, month, day, hour,
            ' minute, second), so saves made at least a second apart get different names.
            thisSaveFileDialog.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

            If (thisSaveFileDialog.ShowDialog() = DialogResult.OK) Then
                ' The chosen folder is stored before the export, so the next dialog opens there
                ' even if writing the file fails.
                UI.UpdateDefaultSaveLocation(thisSaveFileDialog.FileName)
                ' Only the series of the primary chart group, picked by chGroup_Prm, are written
                ' into sheet1. The remaining numeric arguments are passed to the exporter
                ' unchanged.
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, sheet1, chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)

                ' SaveExcel reports failure through its Boolean result, so a failed write shows a
                ' message instead of raising an exception.
                If Not sheet1.SaveExcel(thisSaveFileDialog.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim graphTitle As String = Me.Text
            ' Splits the window title on "|". For "Asset | Spectrum" there are two parts and
            ' "Spectrum" becomes the title. With no bar, or more than one, the whole title is
            ' used.
            Dim parsedGraphTitleArray() As String = graphTitle.Split("|")
            If parsedGraphTitleArray.Length = 2 Then
                graphTitle = parsedGraphTitleArray(1).Trim()
            End If
            'set graph title to chart title
            chart.Header.Text = graphTitle
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, graphTitle)

        Catch ex As Exception
            ' Errors from building or saving the image are shown to the user here and are not
            ' passed up.
            MessageBox.Show(ex.Message)
        Finally
            'set graph header visible to false
            chart.Header.Visible = False
        End Try
    End Sub
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(True)
    End Sub
    ''' <summary>
    ''' Shared by Print and Print Preview. The chart XML dataset is cleared first so the Add steps
    ''' rebuild it from scratch instead of adding to rows from an earlier print. UpdateGraphInfo
    ''' runs only after all three Add steps. The chart, legend and grids go to the report as
    ''' prepared copies; only the spectrum grid is prepared with True as its second flag.
    ''' </summary>
    Private Sub print(IsPreview As Boolean)
        atd.eccen.Spec.dsChartXML.Clear()
        AddChartInfo()
        AddReportInfo()
        AddGraphInfo()
        UpdateGraphInfo()
        Dim ReportChart As C1Chart = PrintingPreparation.PrepareChart(chart)
        Dim ReportLegendChart As C1Chart = PrintingPreparation.PrepareChart(ChartLegend)
        Dim ReportNamePlate As FpSpread = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        Dim ReportSpectrum As FpSpread = PrintingPreparation.PrepareGrid(gridSpectrum, True, False)
        Dim ReportTestData As FpSpread = PrintingPreparation.PrepareGrid(gridTestData, False, False)

        _reportRef.showEccenSpectrumReport(ReportChart, ReportLegendChart, ReportNamePlate, ReportSpectrum, ReportTestData, atd.eccen.Spec.dsChartXML, IsPreview)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal Sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim messagingRef As Object
        ' The message object is filled from the active test's asset fields and handed to the
        ' Messaging component. Because messagingRef is typed Object, methodInterface is resolved
        ' at run time.
        Dim composeMessageObj As New composeDiagnosticMsg
        Try
            ' The messaging component is found by name through the UI reference, not through a
            ' direct type reference.
            messagingRef = UI.getComponentRef("Messaging")
            composeMessageObj.AssetOrgSite = atd.com.m_AssetOrgSite
            composeMessageObj.MsgTypeId = 1
            composeMessageObj.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            composeMessageObj.TestTypeID = atd.com.m_TestTypeId
            composeMessageObj.AssetName = atd.com.m_AssetName
            composeMessageObj.AssetUUID = atd.com.m_AssetUUID
            messagingRef.methodInterface("composeDiagnosticMsg", composeMessageObj)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CorrectDisplayedDataMenu_click(sender As Object, e As EventArgs)
        ' When the active test history has tech type 9, a notice is shown and no dialog opens.
        If (_refs.UI.activeselection.testHistory.tech_type_id = 9) Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The dialog gets its test data, parent, UI reference and assembly location before
            ' FormInitialize runs, then opens modally over this form.
            Dim frm As FormCorrectionsDialog = New FormCorrectionsDialog(_refs, Me)
            frm.SetActiveTestData = atd
            frm.SetParentForm = Me
            frm.setUiRef(UI)
            frm.SetAssemblyLocation = assemblyLocation
            frm.FormInitialize()
            frm.StartPosition = FormStartPosition.CenterParent
            frm.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Public so code outside this form can call it after corrections. It redraws the eccentricity
    ''' display from atd and then marks the test data as not saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdateEccen(atd, isFormInitialize)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' All thirteen window function handlers follow this pattern. Only the menu item and the
    ''' WindowFunction value change, so a new window needs a field, an item in initMenu and a
    ''' handler like this one.
    ''' </summary>
    Private Sub funcRectangleMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcRectangleMenu, WindowFunction.Window_Rect)

    End Sub
    Private Sub funcTriangularMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcTriangularMenu, WindowFunction.Window_Triangular)
    End Sub
    Private Sub funcSineMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcSineMenu, WindowFunction.Window_Sine)
    End Sub
    Private Sub funcSineCubedMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcSineCubedMenu, WindowFunction.Window_SineCubed)
    End Sub
    Private Sub funcSineFourthMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcSineFourthMenu, WindowFunction.Window_SineFourth)
    End Sub
    Private Sub funcHammingMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcHammingMenu, WindowFunction.Window_Hamming)
    End Sub
    Private Sub funcHanningMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcHanningMenu, WindowFunction.Window_Hanning)
    End Sub
    Private Sub funcBlackmanMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanMenu, WindowFunction.BlackmanWindow)
    End Sub
    Private Sub funcBlackmanHarris3aMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanHarris3aMenu, WindowFunction.BlackmanHarrisWindow3a)
    End Sub
    Private Sub funcBlackmanHarris3bMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanHarris3bMenu, WindowFunction.BlackmanHarrisWindow3b)
    End Sub
    Private Sub funcBlackmanHarris4aMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanHarris4aMenu, WindowFunction.BlackmanHarrisWindow4a)
    End Sub
    Private Sub funcBlackmanHarris4bMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcBlackmanHarris4bMenu, WindowFunction.BlackmanHarrisWindow4b)
    End Sub
    Private Sub funcGuassianMenu_click(sender As Object, e As EventArgs)
        windowFunctionChange(funcGuassianMenu, WindowFunction.GaussianWindow)
    End Sub
#End Region

    ''' <summary>
    ''' Opens the input dialog for speed. frmInput is held as Object, so its members are bound at
    ''' run time.
    ''' </summary>
    Private Sub ChangeSpeedMenu_click(sender As Object, e As EventArgs)
        Try
            Dim frm As Object = New frmInput()
            frm.setParentFormRef = Me
            ' The current speed is formatted with "#.00": 1785.5 shows as "1785.50", and 0.5 shows
            ' as ".50" because "#" leaves out a leading zero.
            frm.setDefaultEntry = atd.eccen.Speed.ToString("#.00")
            ' The default entry and the parent reference are set before FormInitialize, and the
            ' dialog is shown modally.
            frm.FormInitialize("Speed")
            frm.StartPosition = FormStartPosition.CenterParent
            frm.ShowDialog(Me)
            frm = Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
