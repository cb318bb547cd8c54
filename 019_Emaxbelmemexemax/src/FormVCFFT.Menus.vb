' Builds the menu bar of the FFT results form and handles its commands: saving test data,
' exporting chart data to a spreadsheet file, saving the graph image, printing, composing a
' diagnostic message, correcting displayed data and toggling series patterns and markers. Many
' handlers and initMenu itself read the shared ActiveTestData in atd, so atd must be assigned
' before initMenu runs. Printing fills atd.power.vc_FFT.dsChartXML and passes it, with print-ready
' chart and grid objects, to the object set through setReportRef. CorrectDisplayUpdated redraws
' the power data and marks the test as unsaved.
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.graph
Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports belmemex.util
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Newtonsoft
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml
Imports C1.Win.C1Chart
Imports System.Math
Imports C1.Win.C1Report
Partial Public Class FormVCFFT
    Inherits ClsFormControlUtil
    Implements ISaveTestData
#Region "Form Private Variables"
#End Region

#Region "Form Menu Variables"
    ''' <summary>
    ''' Only stores the path; the corrections dialog receives it later through SetAssemblyLocation.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property
    ''' <summary>
    ''' The ByRef parameter is only read, so the caller's variable is left unchanged; only the
    ''' reference is kept in Pdo.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo As Object)
        Me.Pdo = pdo
    End Sub
    ''' <summary>
    ''' Untyped property, so any object is accepted here; print later calls showVCFFTReport on it,
    ''' so it must be set before printing.
    ''' </summary>
    Public WriteOnly Property setReportRef()
        Set(value)
            Me.Report = value
        End Set
    End Property
    Public WriteOnly Property setTestSelectionRef()
        Set(value)
            Me.TestSelection = value
        End Set
    End Property

    ''' <summary>
    ''' Backing field for the form's test data; initMenu dereferences atd.com and atd.power, so this
    ''' must be set before the menus are built.
    ''' </summary>
    Public Property ActiveTestData As ActiveTestData
        Get
            Return atd
        End Get
        Set(value As ActiveTestData)
            atd = value
        End Set
    End Property
    ''' <summary>
    ''' Returns True unconditionally, so callers always treat this form as allowing graph-only
    ''' resizing.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property
    Public WriteOnly Property setCursorName() As String
        Set(ByVal value As String)
            Me.CursorName = value
        End Set
    End Property
#End Region
#Region "Form"
    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        ' The selected form is this one, by its hash code (the colour change marks the active form).
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub
#End Region
#Region "Form Menus"


#Region "Menu"

    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus in order, then attaches the strip to
    ''' the form; the save items are stored in fields because other code reads them after this
    ''' method returns.
    ''' </summary>
    Private Sub initMenu()

        ' The ampersand makes F the Alt access key for the File menu.
        Dim fileMenu As ToolStripMenuItem = menuBar.Items.Add("&" & MultiLang.Translate("File")), m2, m3, m4, m5, m6, m7, m8, m6a As ToolStripMenuItem
        m2 = New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf showInClipBoardMenu_Click))
        m3 = New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf SaveTestDataMenu_Click), Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)
        m7 = New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf saveBitmapMenu_Click))
        m4 = New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))
        m5 = New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))
        m8 = New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New EventHandler(AddressOf saveAsExcelMenu_Click))
        m6 = New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf closeMenu_Click), Keys.Control Or Keys.X)
        m6a = New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)
        ' Save commands come first; separators set the print commands and the close commands apart
        ' in their own groups.
        With fileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(m3)
            .Add(m7)
            .Add(New ToolStripSeparator)
            .Add(m4)
            .Add(m5)
            .Add(New ToolStripSeparator)
            .Add(m6)
            .Add(m6a)
        End With
        ' Called only after SaveTestDataMenu and SaveChangedDataMenu have been created, passing
        ' the form and its test data.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)
        ' Edit Menu
        Dim editMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Edit")), _
            m17 As ToolStripMenuItem
        m17 = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click), Keys.Control Or Keys.M)
        With editMenu.DropDownItems
            .Add(m17)
        End With

        ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))
        ' The View entries are generated from the test's control definition name and the form ID
        ' derived from m_TestTypeId; the count check below depends on what this adds.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.power.vc_FFT.FormID(atd.com.m_TestTypeId))

        Dim optionMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Options")), _
        CorrectDataMenu As ToolStripMenuItem

        CorrectDataMenu = New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf CorrectDisplayedDataMenu_click))
        With optionMenu.DropDownItems
            .Add(CorrectDataMenu)
        End With
        optionMenu.DropDownItems.Add(New ToolStripSeparator)
        ' BaselineMenu is assigned before CreateSetBaseLineMenu, which receives the whole form.
        BaselineMenu = optionMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))
        CreateSetBaseLineMenu(Me, atd)
        Dim GraphLineMenu As ToolStripMenuItem
        GraphLineMenu = optionMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf ShowPatternsMenu_Click))
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf ShowMarkersMenu_Click))

        With GraphLineMenu
            .DropDownItems.Add(ShowPatternsMenu)
            .DropDownItems.Add(ShowMarkersMenu)
        End With

        menuBar.Items.Add(WindowsMenu)
        ' Registers this form in the Windows menu using the same form ID as the View menu.
        AddWindowItemToAll(Me, atd, atd.power.vc_FFT.FormID(atd.com.m_TestTypeId))
        ' With no View entries, both View and Windows are hidden rather than shown empty.
        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If
        Me.Controls.Add(Me.menuBar)
        MainMenuStrip = menuBar
        MainMenuStrip = New MenuStrip()
    End Sub


    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub
    ''' <summary>
    ''' The flag is set before Close so that Form_Closed sees it and releases child forms too.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        atd.com.CloseAll = True
        Me.Close()

    End Sub

    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveTestData()
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub
    ''' <summary>
    ''' Writes the primary group's series 0 to 3 and the secondary group's series 0 to 6 into an
    ''' in-memory spreadsheet, then saves it to the chosen file; a False result from SaveExcel and
    ''' an exception show the same message.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim spreadSave As New FarPoint.Win.Spread.FpSpread
            Dim fbd As New System.Windows.Forms.SaveFileDialog() '3/18/2014
            fbd.DefaultExt = "xml"
            fbd.CheckFileExists = False
            fbd.InitialDirectory = UI.GetFileSaveLocation

            fbd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            fbd.Title = MultiLang.Translate("Save Data")
            ' The yyyyMMddHHmmss stamp gives a 14-digit name, so repeated saves seldom collide.
            fbd.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
            If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The chosen folder is remembered before writing, so it is kept even if the save
                ' then fails.
                UI.UpdateDefaultSaveLocation(fbd.FileName)

                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, spreadSave, chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList, 0, 3, chart.ChartGroups(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList, 0, 6)
                If Not spreadSave.SaveExcel(fbd.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
        End Try
    End Sub
    ''' <summary>
    ''' Uses the window title as the image header and suggested file name.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            'echo text from form
            Dim fileName As String = Me.Text, fileNameSplit = fileName.Split(New Char() {"|"c})
            ' Only a title with exactly one pipe is cut: "X | Y" gives "Y"; a title with no pipe
            ' or with two or more keeps its full text.
            If fileNameSplit.Length = 2 Then
                fileName = fileNameSplit(1).Trim
            End If
            chart.Header.Text = fileName
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, fileName)
            ' The header is shown only while saving; the Catch block hides it too, so an error
            ' cannot leave it visible on screen.
            chart.Header.Visible = False
        Catch ex As Exception
            chart.Header.Visible = False
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save the graph image"))
        End Try
    End Sub

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(True)
    End Sub

    ''' <summary>
    ''' Clearing the dataset first keeps entries from an earlier print or preview from building up;
    ''' the three Add steps and UpdateGraphInfo then refill it before the report is shown.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        Dim printChart As C1Chart, printLegend As C1Chart, printGridName As FpSpread, printGridCursor As FpSpread

        atd.power.vc_FFT.dsChartXML.Clear()

        AddChartInfo()
        AddReportInfo()
        AddGraphInfo()

        UpdateGraphInfo()

        ' The chart, legend and both grids are passed through PrintingPreparation, and the report
        ' receives those results rather than the live controls.
        printChart = PrintingPreparation.PrepareChart(chart)
        printLegend = PrintingPreparation.PrepareChart(ChartLegend)
        printGridName = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        printGridCursor = PrintingPreparation.PrepareGrid(GridCursor, True, False)
        Report.showVCFFTReport(printChart, printLegend, printGridName, printGridCursor, atd.power.vc_FFT.dsChartXML, IsPreview)

    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Collects the asset and test identifiers from atd.com into a message object and passes it to
    ''' the messaging component through a late-bound call, since messageform is typed as Object.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim messageform As Object
        Dim message As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            messageform = UI.getComponentRef("Messaging")
            message.AssetOrgSite = atd.com.m_AssetOrgSite
            ' The message type is sent as the string "1" because the message fields are strings.
            message.MsgTypeId = CStr(1)
            message.BelmemexAssetSectionId = CStr(atd.com.m_BelmemexAssetSectionId)
            message.TestTypeID = CStr(atd.com.m_TestTypeId)
            message.AssetName = atd.com.m_AssetName
            message.AssetUUID = atd.com.m_AssetUUID
            messageform.methodInterface("composeDiagnosticMsg", message)
        Catch ex As Exception
            ' Failures, including a missing component, are only reported through DisplayError; no
            ' message box is shown.
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' For tech_type_id 9 only a notice is shown and no dialog opens.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim form As FormCorrectionsDialog
            ' The dialog gets this form both as its ISaveTestData target and as its parent, plus
            ' the test data, UI reference and assembly location; FormInitialize is called only
            ' after all of these are set.
            form = New FormCorrectionsDialog(_refs, CType(Me, ISaveTestData))
            form.SetActiveTestData = atd
            form.SetParentForm = Me
            form.setUiRef(UI)

            form.SetAssemblyLocation = assemblyLocation

            form.FormInitialize()
            form.StartPosition = FormStartPosition.CenterParent
            ' Modal with this form as owner, so the form stays blocked until the dialog closes.
            form.ShowDialog(CType(Me, IWin32Window))
        End If
    End Sub

    ''' <summary>
    ''' Redraws the power display from atd, then marks the data unsaved so it can be saved again.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(atd, 1)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub


#End Region


#End Region

#Region "Limit"
    ''' <summary>
    ''' The check state is flipped first, and the new value is applied to series 0 to 3 of the
    ''' primary group on both the chart and the legend, so the two stay in step.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)

        _chartingRef.SetPatternUse(chart, atd.power.vc_FFT.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.power.vc_FFT.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)

        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    ''' <summary>
    ''' Same flow as ShowPatternsMenu_Click, applied to series markers instead of patterns.
    ''' </summary>
    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.power.vc_FFT.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.power.vc_FFT.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)

        chart.Refresh()
        ChartLegend.Refresh()
    End Sub
    ''' <summary>
    ''' Inverts Checked: a checked item becomes unchecked, an unchecked item becomes checked.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With

    End Sub


#End Region

#Region "WindowMenu"
    Public Overrides Sub windowItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The clicked item's text is read late-bound and used to find the form to bring to the
        ' front.
        SendFormToFront(atd, sender.text)
    End Sub
#End Region

#Region "FormControlMenu"
    ''' <summary>
    ''' Forwards the click with this form's test data, so the shared handler can act on this test.
    ''' </summary>
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

#End Region

#Region "Form"
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Child forms are released only when the form was closed through Close All.
        If atd.com.CloseAll Then FormControlSharedMethods.ReleaseChildren(atd)

    End Sub

    Public Sub showForm()
        ' Shows the form without blocking the caller.
        MyBase.Show()
    End Sub
#End Region

End Class
