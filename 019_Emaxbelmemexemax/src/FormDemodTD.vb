' Shows one time-domain chart of the active test data in atd, with a legend, a name plate panel, a
' probe label, a zoom combo box and a horizontal scroll bar, plus a menu bar for saving, printing,
' messaging and graph style. The constructor only stores references and creates the DemodGraphs
' helper; FormInitialize has to be called afterwards, once setLocation, setReportRef and
' ActiveTestData have been set, because it reads assemblyLocation, Report and atd. FormInitialize
' builds the menus, draws the chart, fills atd.demod.TD.dsChartXML with chart, report and graph
' rows, and only then sets isFormInitialize. The scroll and zoom handlers do nothing until that
' flag is True. Most chart work goes through late-bound calls on the "Charting" component.
Imports System.Windows.Forms
Imports belmemex.util

Public Class FormDemodTD
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Becomes True near the end of FormInitialize. The scroll and scale handlers check it, so the
    ''' SelectedIndexChanged raised while cboScale is being filled does not call into the charting
    ''' component before setup is done.
    ''' </summary>
    Public isFormInitialize As Boolean
    ''' <summary>
    ''' Reference container handed to the base constructor. It is also used for the DemodGraphs
    ''' helper, the "Charting" lookup, the corrections dialog and the condition code control.
    ''' </summary>
    Private _refs As ReferenceObjects
    Private _demodGraphs As DemodGraphs
    Private Pdo As Object
    ''' <summary>
    ''' Late-bound report object. Its getReportLabelDef DataSet supplies the display labels for the
    ''' ReportInfo and GraphInfo rows.
    ''' </summary>
    Private Report As Object

    ''' <summary>
    ''' Late-bound "Charting" component fetched in the constructor. Its members are resolved only at
    ''' run time, so a call that does not match fails only when it is made.
    ''' </summary>
    Private _chartingRef As Object
    ''' <summary>
    ''' Set through setLocation and passed on to SetReportTitle, ReportTitle.Generate and the
    ''' corrections dialog.
    ''' </summary>
    Friend assemblyLocation As String
    ''' <summary>
    ''' Spread taken from the name plate panel in InitializeNamePlateData and translated at the end
    ''' of FormInitialize.
    ''' </summary>
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' These are the only File menu items kept in fields after initMenu returns.
    ''' </summary>
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    ''' <summary>
    ''' The checked state of these items is toggled by their click handlers and passed to the
    ''' charting component as the on/off flag.
    ''' </summary>
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    ''' <summary>
    ''' Created with the form, filled by initMenu and then added to Controls.
    ''' </summary>
    Private menuBar As New MenuStrip
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    ''' <summary>
    ''' Built in AddContextMenus. MenuShowAll and MenuShowGraphOnly keep exactly one of its two
    ''' items checked.
    ''' </summary>
    Public WithEvents showGraphMenu As ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem

    ''' <summary>
    ''' InitializeComponent must run before chart, ChartLegend or the panels are touched. Nothing is
    ''' drawn here; drawing waits for FormInitialize.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Used only in FormInitialize, where TimeDomain draws atd onto chart and ChartLegend.
        _demodGraphs = New DemodGraphs(_refs)

        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    ''' <summary>
    ''' Set this before FormInitialize, because SetReportTitle and AddReportInfo read
    ''' assemblyLocation at that point.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        Me.Pdo = pdo
    End Sub
    ''' <summary>
    ''' Set this before FormInitialize. If it is still Nothing, the late-bound getReportLabelDef
    ''' call throws, and the empty Catch blocks leave ReportInfo and GraphInfo without rows.
    ''' </summary>
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            Me.Report = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps atd, which every menu, chart, report and save step reads, so it must be set before
    ''' FormInitialize.
    ''' </summary>
    Public Overloads Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = Value
        End Set
    End Property

    ''' <summary>
    ''' Always returns True.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Records this form's hash code as the selected form and the Emax name as the active selection
    ''' group whenever the form gets focus.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub
    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus in that order. If the generated View
    ''' menu ends up empty, both View and Windows are hidden.
    ''' </summary>
    Private Sub initMenu()
        Dim FileMenu As ToolStripMenuItem
        Dim EditMenu As ToolStripMenuItem
        Dim OptionsMenu As ToolStripMenuItem
        Dim GraphLineStyleMenu As ToolStripMenuItem

        ' The "&" makes the first character of the translated text the Alt access key.
        FileMenu = menuBar.Items.Add("&" & MultiLang.Translate("File"))

        With FileMenu.DropDownItems
            ' Shortcuts are Ctrl+S to save, Ctrl+Alt+S to save changed data and Ctrl+Shift+S for
            ' Save Data As.
            SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.Control Or Keys.S)
            .Add(SaveTestDataMenu)
            SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, Keys.Control Or Keys.Alt Or Keys.S)
            .Add(SaveChangedDataMenu)
            .Add(New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, Keys.Control Or Keys.Shift Or Keys.S))
            .Add(New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click))
            .Add(New ToolStripSeparator)
            .Add(New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click))
            .Add(New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click))
            .Add(New ToolStripSeparator)
            .Add(New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, Keys.Control Or Keys.X))
            .Add(New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, Keys.Control Or Keys.Shift Or Keys.X))
        End With
        ' Called only after both save items exist, so it can act on them for this atd.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)
        EditMenu = CType(menuBar.Items.Add(MultiLang.Translate("Edit")), ToolStripMenuItem)
        With EditMenu.DropDownItems
            .Add(New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M))
        End With

        ' * Menu View
        ViewMenu = CType(menuBar.Items.Add(MultiLang.Translate("View")), ToolStripMenuItem)
        ' The form id comes from FormID indexed by atd.com.m_TestTypeId. The same lookup feeds the
        ' window list, report titles, drag and drop and FormId.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.demod.TD.FormID(atd.com.m_TestTypeId))

        OptionsMenu = CType(menuBar.Items.Add(MultiLang.Translate("Options")), ToolStripMenuItem)
        BaselineMenu = CType(OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line")), ToolStripMenuItem)
        ' Runs after BaselineMenu is assigned, so the baseline items it creates have their parent
        ' menu in place.
        CreateSetBaseLineMenu(Me, atd)
        GraphLineStyleMenu = DirectCast(OptionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style")), ToolStripMenuItem)
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, AddressOf ShowPatternsMenu_Click)
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, AddressOf ShowMarkersMenu_Click)
        With GraphLineStyleMenu.DropDownItems
            .Add(ShowPatternsMenu)
            .Add(ShowMarkersMenu)
        End With

        menuBar.Items.Add(WindowsMenu)
        ' Registers this form in the window lists under the same form id used for the View
        ' buttons.
        AddWindowItemToAll(Me, atd, atd.demod.TD.FormID(atd.com.m_TestTypeId))

        ' With no generated View buttons, the Windows menu is hidden along with View.
        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If

        Me.Controls.Add(menuBar)
        MainMenuStrip = menuBar
        MainMenuStrip = New MenuStrip
    End Sub

    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveTestData()
    End Sub

    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Exports into a new FpSpread on each click, so no earlier export is carried over. The primary
    ''' chart group's series list is written via ExportToExcel, then SaveExcel. Cancel does nothing;
    ''' a False save result shows a message.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' * Clear the spread from any old data.
            Dim spread As New FarPoint.Win.Spread.FpSpread
            Dim fileSaveDlg As New SaveFileDialog
            fileSaveDlg.DefaultExt = "xls"
            fileSaveDlg.CheckFileExists = False
            fileSaveDlg.InitialDirectory = UI.GetFileSaveLocation
            fileSaveDlg.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            fileSaveDlg.Title = MultiLang.Translate("Save Data")

            ' The default name is "data_" plus a 14-digit year-to-second timestamp from the
            ' current time, with the .xls extension.
            fileSaveDlg.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
            If fileSaveDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The chosen path is passed to UpdateDefaultSaveLocation before the export, so
                ' this happens even when the save later fails.
                UI.UpdateDefaultSaveLocation(fileSaveDlg.FileName)


                ' * Save the data to excel.
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, spread, chart.ChartGroups(atd.demod.TD.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)

                '* Save the file.
                If spread.SaveExcel(fileSaveDlg.FileName) = False Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub Close_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub Save_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(True)
    End Sub

    Private Sub print(ByVal IsPreview As Boolean)

    End Sub

    Private Sub Results_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    '******* @G-2000.157 Grafiken als externe Datei speichern (@328)
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' When the title splits on "|" into exactly two parts, only the trimmed second part is
            ' used; for example "Pump | Trend " gives "Trend". Any other count keeps the whole
            ' title.
            Dim graphTitle As String
            graphTitle = Me.Text
            Dim graphTitleA() As String
            graphTitleA = graphTitle.Split("|")
            If graphTitleA.Length = 2 Then
                graphTitle = graphTitleA(1).Trim
            End If

            ' The charting component shows the save dialog. Any exception here is swallowed with
            ' no message.
            _chartingRef.saveChartToFileDialog(chart, graphTitle)
        Catch ex As Exception
            'NOP
        End Try
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Setting CloseAll before closing makes Form_Closed call ReleaseChildren.
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    '******* @G-2000.164 Kommentar an CM (@239)
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Fills a composeDiagnosticMsg from atd.com asset fields, converting the numeric ids to
        ' strings, and sends it by method name to the "Messaging" component. That component is
        ' found through UI rather than _refs. Failures go to Debug.DisplayError.
        Dim msg As New methodInterfaceObjects.composeDiagnosticMsg
        Dim messageRef As Object

        Try
            messageRef = UI.getComponentRef("Messaging")


            msg.AssetOrgSite = atd.com.m_AssetOrgSite
            msg.MsgTypeId = CStr(1)
            msg.BelmemexAssetSectionId = CStr(atd.com.m_BelmemexAssetSectionId)
            msg.TestTypeID = CStr(atd.com.m_TestTypeId)
            msg.AssetName = atd.com.m_AssetName
            msg.AssetUUID = atd.com.m_AssetUUID
            messageRef.methodInterface("composeDiagnosticMsg", msg)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim aFormAutomaticCorrectionDialog As FormCorrectionsDialog

        ' When the active selection's test history tech_type_id is 9, only an information box is
        ' shown. Otherwise a modal corrections dialog is opened.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            Windows.Forms.MessageBox.Show("Not Available", "Correct Displayed Data", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
        Else
            aFormAutomaticCorrectionDialog = New FormCorrectionsDialog(_refs, Me)
            aFormAutomaticCorrectionDialog.SetActiveTestData = atd
            aFormAutomaticCorrectionDialog.SetParentForm = Me
            aFormAutomaticCorrectionDialog.setUiRef(UI)
            aFormAutomaticCorrectionDialog.SetAssemblyLocation = assemblyLocation
            ' The dialog is given atd, this form, UI and assemblyLocation before FormInitialize.
            ' It is shown modally and disposed once ShowDialog returns.
            aFormAutomaticCorrectionDialog.FormInitialize()
            aFormAutomaticCorrectionDialog.StartPosition = FormStartPosition.CenterParent
            aFormAutomaticCorrectionDialog.ShowDialog(Me)
            aFormAutomaticCorrectionDialog.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Public so another object can report that displayed data changed. It marks atd as not saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Flips the item's Checked state.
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

    ''' <summary>
    ''' The check is toggled first, so the new state goes to the charting component for both chart
    ''' and legend on the primary chart group. Both are refreshed so the change shows at once.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)

        _chartingRef.SetPatternUse(chart, atd.demod.TD.chGroup_Prm, 0, 1, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.demod.TD.chGroup_Prm, 0, 1, ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()

    End Sub
    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same toggle-then-apply order as ShowPatternsMenu_Click, but for markers.
        changeMenuButtonCheck(ShowMarkersMenu)

        _chartingRef.SetMarkerUse(chart, atd.demod.TD.chGroup_Prm, 0, 1, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.demod.TD.chGroup_Prm, 0, 1, ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()

    End Sub

    ''' <summary>
    ''' The clicked item's late-bound text is the key SendFormToFront uses to find the form.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub

    ''' <summary>
    ''' Forwards clicks from the generated View buttons together with this form's atd.
    ''' </summary>
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Children are released only when the CloseAll flag is set, for example by
        ' closeAllMenu_Click.
        If atd.com.CloseAll Then ReleaseChildren(atd)
    End Sub

    Public Sub showForm()
        MyBase.Show()
    End Sub


    ''' <summary>
    ''' The order of steps matters. The chart is drawn before SetSlider runs; the probe label is
    ''' filled before AddChartInfo reads it; and dsChartXML is created and passed to
    ''' CreateChartDataSet before the Add...Info methods look up its tables by name. Any exception
    ''' is rethrown, and isFormInitialize stays False.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            initMenu()
            AddContextMenus()
            _demodGraphs.TimeDomain(chart, ChartLegend, atd)

            Dim id As Integer

            ' * Add the values to the scale box.
            cboScale.Items.Add(MultiLang.Translate("Full"))
            ' Index 0 is "Full" and indexes 1 to 7 read "x 2", "x 4" and so on up to "x 128"
            ' (2^7). The index itself, not the factor, goes to SetSlider and ChartZoom.
            For id = 1 To 7
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", CInt(Math.Pow(2, id))))
            Next
            ' This raises SelectedIndexChanged, but the handler is skipped because the flag is
            ' still False, so the slider is set up explicitly on the next line.
            cboScale.SelectedIndex = 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            InitializeNamePlateData()

            ' This label text is later copied into the chart info rows by AddChartInfo.
            lblValProbeSetting.Text = GetProbeIdDisplay(Me, _
                                       atd.demod.ProbeSetting, _
                                       Nothing)

            SetReportTitle(assemblyLocation, atd.demod.TD, atd)

            '* Set all graph information for this form even though it may not be displayed.
            atd.demod.TD.dsChartXML = New DataSet("DemodTD")

            '* Add this forms information to the data set.
            _chartingRef.CreateChartDataSet(atd.demod.TD.dsChartXML)

            '* Add Chart Information to Data set.
            AddChartInfo()

            '* Add Report Information to Data set.
            AddReportInfo()

            AddGraphInfo()
            ' Set only after every data set row has been added. The lines below still run after it
            ' is set.
            isFormInitialize = True

            MultiLang.TranslateSpreadSheet(gridNamePlate)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            ' FormId uses the same FormID lookup as the menus and report title.
            FormId = atd.demod.TD.FormID(atd.com.m_TestTypeId)
            Me.ConditionCodeControl1.Initialize(_refs, _refs.activeAsset, Nothing)
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The spread is assumed to be control 0 of the panel that CreateNamePlatePanel returns; the
    ''' CType throws if it is not. Errors are rethrown.
    ''' </summary>
    Private Sub InitializeNamePlateData()
        Try
            Dim namePlatePanel As Panel

            '* Create a name plate panel.
            namePlatePanel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary)

            '* Get a reference to the namePlatePanel Spread object.
            gridNamePlate = CType(namePlatePanel.Controls(0), FarPoint.Win.Spread.FpSpread)


            ' The panel is added to PanelNP first, then docked to fill it.
            PanelNP.Controls.Add(namePlatePanel)
            '* Set the panel to dock fill in panel 2D
            namePlatePanel.Dock = DockStyle.Fill


        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Add Report Information to Data set.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddReportInfo()
        ' Adds seven rows, each with Name, Display_Name and Value: Title, TestName, Reporter,
        ' CreatedDate, TestDate, AssetName and AssetLocation. Labels come from the first row of
        ' DataAnalysis_Header. An exception ends the method silently, keeping only the rows added
        ' so far.
        Try
            Dim tempDt As DataTable
            Dim oReportRow As DataRow
            Dim reportLabels As DataSet

            tempDt = atd.demod.TD.dsChartXML.Tables("ReportInfo")
            reportLabels = Report.getReportLabelDef

            oReportRow = tempDt.NewRow
            oReportRow.Item("Name") = "Title"
            oReportRow.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("Title")


            '* Put the name on the display.
            Dim display As String
            display = ReportTitle.Generate(assemblyLocation, CInt(atd.demod.TD.FormID(atd.com.m_TestTypeId)), "ShortTitle")

            ' The value has the form "<short title> (<asset name> - <display test date>)".
            oReportRow.Item("Value") = display & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"

            tempDt.Rows.Add(oReportRow)

            oReportRow = tempDt.NewRow
            oReportRow.Item("Name") = "TestName"
            oReportRow.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            oReportRow.Item("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.demod.TD.FormID(atd.com.m_TestTypeId)), "FullTitle")
            tempDt.Rows.Add(oReportRow)

            oReportRow = tempDt.NewRow
            oReportRow.Item("Name") = "Reporter"
            oReportRow.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            oReportRow.Item("Value") = atd.com.m_AgentName
            tempDt.Rows.Add(oReportRow)

            oReportRow = tempDt.NewRow
            oReportRow.Item("Name") = "CreatedDate"
            oReportRow.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")

            ' CreatedDate is today's date when the form is initialized, formatted MM/dd/yyyy.
            ' TestDate below takes the GMT test time unformatted.
            oReportRow.Item("Value") = Format(Now, "MM/dd/yyyy")
            tempDt.Rows.Add(oReportRow)

            oReportRow = tempDt.NewRow
            oReportRow.Item("Name") = "TestDate"
            oReportRow.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            oReportRow.Item("Value") = atd.com.m_GMTTestDateTime
            tempDt.Rows.Add(oReportRow)

            oReportRow = tempDt.NewRow
            oReportRow.Item("Name") = "AssetName"
            oReportRow.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            oReportRow.Item("Value") = atd.com.m_AssetName
            tempDt.Rows.Add(oReportRow)

            oReportRow = tempDt.NewRow
            oReportRow.Item("Name") = "AssetLocation"
            oReportRow.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            oReportRow.Item("Value") = atd.com.m_AssetLocation
            tempDt.Rows.Add(oReportRow)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds Chart Info to Data set.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddChartInfo()
        Try
            ' Passes the probe caption and its value, which GetProbeIdDisplay set in
            ' FormInitialize, to the charting component.
            _chartingRef.AddChartInfo(atd.demod.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception
            'nop
        End Try
    End Sub
    ''' <summary>
    '''  Adds Graph Info to Data set.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddGraphInfo()
        ' Adds one GraphInfo row. ShowGraph is the string "True", Scale is blank, and the scale
        ' label comes from DataAnalysis_Report.
        Try
            Dim tempDt As DataTable
            Dim oGraphRow As DataRow
            Dim reportLabels As DataSet

            tempDt = atd.demod.TD.dsChartXML.Tables("GraphInfo")
            reportLabels = Report.getReportLabelDef

            oGraphRow = tempDt.NewRow
            oGraphRow.Item("ShowGraph") = "True"
            oGraphRow.Item("Name") = "VC Harmonics"
            oGraphRow.Item("Type") = "Demod Time Domain"
            oGraphRow.Item("Displayed_Data") = ""
            oGraphRow.Item("Scale_Display_Name") = reportLabels.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            oGraphRow.Item("Scale") = ""
            tempDt.Rows.Add(oGraphRow)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize = True Then
            ' Moves the visible X range of the primary chart group to the scroll bar position.
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.TD.chGroup_Prm), ScrollHChart)
        End If
    End Sub

    Private Sub CboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        If isFormInitialize = True Then
            ' Zooms the X axis by the selected index, then stores that index in
            ' atd.demod.TD.ScaleIndex as a Short. Sender is read late-bound.
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.TD.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.demod.TD.ScaleIndex = CShort(sender.SelectedIndex)
        End If
    End Sub
    ''' <summary>
    ''' The initial state is "Show All" checked, which matches all panels being visible.
    ''' </summary>
    Public Sub AddContextMenus()
        Try
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True

            showGraphMenu = New ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)

            Me.ContextMenu = showGraphMenu

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Overrides Sub MenuShowAll()
        ' The guard turns a repeated call into a no-op, so the form is never grown twice.
        If ctxtMenuShowAll.Checked Then Exit Sub

        PanelTop.Visible = True
        PanelBottom.Visible = True
        PanelRight.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True

        '* Increase the size of the form by the amount of items that were hidden.
        Me.Width = Me.Width + PanelRight.Width
        ' Example: a 600x450 graph-only form with PanelRight 200 wide, PanelTop 50 and PanelBottom
        ' 100 high becomes 800x600. This reverses MenuShowGraphOnly.
        Me.Height = Me.Height + (PanelTop.Height + PanelBottom.Height)
    End Sub

    Public Overrides Sub MenuShowGraphOnly()
        ' The guard turns a repeated call into a no-op, so the form is never shrunk twice.
        If ctxtMenuShowGraphOnly.Checked Then Exit Sub

        PanelTop.Visible = False
        PanelBottom.Visible = False
        PanelRight.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False

        '* Decrease the size of the form by the amount of items that were hidden.
        Me.Width = Me.Width - PanelRight.Width
        ' The panels keep their Width and Height while hidden, so the same amounts can be added
        ' back by MenuShowAll.
        Me.Height = Me.Height - (PanelTop.Height + PanelBottom.Height)
    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
        ' A drag starts only with the left button held, and only when Ctrl alone is pressed or the
        ' pointer is over the chart's data area. The form id is passed twice, along with the
        ' current scale index.
        If e.Button = MouseButtons.Left Then
            If (Control.ModifierKeys = Keys.Control) Or (chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.DataArea) Then
                Call PerformChartDoDragDrop(atd, chart, atd.demod.TD.FormID(atd.com.m_TestTypeId), atd.demod.TD.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wraps atd in SaveDemodData for SaveTest and always returns True, whatever SaveTest does.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SaveDemodData(atd))
        Return True

    End Function

    Private Sub FormDemodTD_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Acts only when the window state changes. Going from Normal to Maximized saves the axis
        ' units; going from Maximized back to Normal restores them, turns auto scaling back on and
        ' repaints.
        If Me.WindowState <> LastWindowState Then

            ' * Store this state for the next pass.
            If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
                If Not chart Is Nothing Then
                    'No need to do this since the chart is always maximized.
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor

                End If
            End If
            If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                If Not chart Is Nothing Then
                    chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    chart.ChartArea.AxisY2.UnitMinor = prevY2Minor
                    chart.ChartArea.AxisX.AutoMajor = True
                    chart.ChartArea.AxisX.AutoMinor = True
                    chart.ChartArea.AxisX.AutoOrigin = True
                    chart.ChartArea.AxisY.AutoMajor = True
                    chart.ChartArea.AxisY.AutoMinor = True
                    chart.ChartArea.AxisY.AutoOrigin = True
                    chart.ChartArea.AxisY2.AutoMajor = True
                    chart.ChartArea.AxisY2.AutoMinor = True
                    chart.ChartArea.AxisY2.AutoOrigin = True
                    Me.Update()
                    Me.Refresh()
                End If
            End If
            ' Records the state for the next comparison, so any other change of state, such as
            ' from Minimized, is just recorded.
            LastWindowState = Me.WindowState

        End If

    End Sub

    ''' <summary>
    ''' Starts as Minimized, so the first Resize with a different state only records it and leaves
    ''' the axes alone.
    ''' </summary>
    Dim LastWindowState As FormWindowState = FormWindowState.Minimized
    ''' <summary>
    ''' Hold the X, Y and Y2 major and minor units captured on maximize, which are restored when the
    ''' window returns to Normal.
    ''' </summary>
    Dim prevXMajor As Double
    Dim prevXMinor As Double
    Dim prevYMajor As Double
    Dim prevYMinor As Double
    Dim prevY2Major As Double
    Dim prevY2Minor As Double

End Class
