' Windows form that charts an asset's history, built from references and asset keys that the
' caller injects through the setters. The File and Create menus save the chart image, print or
' preview it, close the form, or hand the asset's keys to the messaging component to compose a
' diagnostic message. loadStatusListView fills a nameplate grid from the asset summary, and
' AddReportInfo and AddGraphInfo append header rows to _chartDS using the report's label
' definitions. The setters must run first, because these methods read the stored fields, and
' AddGraphInfo must run before UpdateGraphInfo, which edits the row that AddGraphInfo adds.
Imports AssetManager.belmemex.util
Imports C1.Win.C1Chart
Imports System.Data.SqlClient
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util
Imports BelteDor
Imports ZenroLin
Imports ZenroLinVB
Imports System.IO

Namespace belmemex.assetmanager
Public Class FormHistoryGraph
    Inherits Form

    Dim _refObj As ReferenceObjects
    ''' <summary>
    ''' These fields have no type, so they are Object, and calls on them such as
    ''' getBelmeMexAssetSummaryList, getReportLabelDef and saveChartToFileDialog bind late at run
    ''' time; a wrong member name fails only when it is reached.
    ''' </summary>
    Dim Pdo
    Dim ui
    Dim Report
    Dim charting
    Dim openFormData
    Dim _gridNamePlate As FpSpread

    'Graph
    Dim _menuBar As New MenuStrip
    ''' <summary>
    ''' Must hold a ReportInfo table (Name, Display_Name, Value) and a GraphInfo table (Name, Type,
    ''' Displayed_Data, ShowGraph, Scale_Display_Name, Scale) before AddReportInfo or AddGraphInfo
    ''' runs.
    ''' </summary>
    Dim _chartDS As DataSet
    Dim _oScalarDataDS As DataSet
    Dim _chGroupPrm As Byte = 0


    Private _spreadColumnCount As Integer
    Private _spreadrowcount As Integer

    Dim _healthName As String
    Dim _healthColor As Integer
    Dim _HealthLevelID As Integer
    Dim _asDBSite As String
    Dim _asDBID As String
    Dim _asTypeCode As String
    Dim _assetOrgSite As String
    Dim _assetUUID As String
    Dim _assetName As String
    Dim _assetLocation As String
    Dim _agentName As String
    Dim _belmemexAssetSectionName As String
    Dim _belmemexAsSectID As Integer
    Dim _testName As String
    Dim _testTypeId As Integer
    Dim _listOfTestDates As List(Of String)
    Dim _listOfBelmemexMlocTypeID As List(Of String)

    ''' <summary>
    ''' Must be set before loadStatusListView or the Notes menu runs, since both call into ui.
    ''' </summary>
    Sub setUiRef(ByRef UI As Form)
        Me.ui = UI
    End Sub

    Sub setpdoRef(ByRef pdo)
        Me.Pdo = pdo
    End Sub

    ''' <summary>
    ''' Supplies getReportLabelDef to AddReportInfo and AddGraphInfo, so it must be set before
    ''' either runs.
    ''' </summary>
    WriteOnly Property setReportRef
        Set(ByVal value)
            Report = value
        End Set
    End Property

    Sub setOpenFormData(ByRef openFormData)
        Me.openFormData = openFormData
    End Sub

    ''' <summary>
    ''' Keeps the caller's list object itself, so later changes the caller makes to it are seen
    ''' here.
    ''' </summary>
    Public Sub SetListOfSelectedDates(ByVal dates As List(Of String))
        _listOfTestDates = dates
    End Sub

    Public Sub SetListOfBelmemexMlocTypeID(ByVal listOfBelmemexMlocTypeID As List(Of String))
        _listOfBelmemexMlocTypeID = listOfBelmemexMlocTypeID
    End Sub

    WriteOnly Property setas_db_site As String
        Set(value As String)
            _asDBSite = value
        End Set
    End Property

    WriteOnly Property setas_db_id As String
        Set(value As String)
            _asDBID = value
        End Set
    End Property

    WriteOnly Property setas_type_code As String
        Set(value As String)
            _asTypeCode = value
        End Set
    End Property

    WriteOnly Property setoScalarData As DataSet
        Set(value As DataSet)
            _oScalarDataDS = value
        End Set
    End Property

    WriteOnly Property setasset_UUID As String
        Set(value As String)
            _assetUUID = value
        End Set
    End Property


    WriteOnly Property setasset_org_site As String
        Set(value As String)
            _assetOrgSite = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.BringToFront()
        ' The later CenterToParent call decides the final position.
        CenterToScreen()
        CenterToParent()
    End Sub

    Private Sub initMenu()
        'Graph Menu
        Dim optionMenu As ToolStripMenuItem = _menuBar.Items.Add("&" + MultiLang.Translate("File"))
        Dim cmsShowInClipBoard As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)
        Dim saveBitMapMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        optionMenu.DropDownItems.Add(saveBitMapMenu)
        Dim printPreviewMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        optionMenu.DropDownItems.Add(printPreviewMenu)

        Dim printMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        optionMenu.DropDownItems.Add(printMenu)
        Dim saveDataAsExcel As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf saveAsExcelMenu_Click)
        optionMenu.DropDownItems.Add(New ToolStripSeparator())
        ' Ctrl+X closes the form through exitMenu_Click.
        Dim exitMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, AddressOf exitMenu_Click, Keys.Control Or Keys.X)
        optionMenu.DropDownItems.Add(exitMenu)

        Dim createMenu As ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Create"))
        ' Ctrl+N opens the diagnostic-message composer.
        Dim createMsgMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Notes"), Nothing, AddressOf createMsgMenu_Click, Keys.Control Or Keys.N)
        createMenu.DropDownItems.Add(createMsgMenu)

        Controls.Add(_menuBar)
        ' Registering the strip as MainMenuStrip, and not only adding it to Controls, lets the
        ' form treat it as its main menu for keyboard access.
        MainMenuStrip = _menuBar
    End Sub

    Private Sub showInClipBoardMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tempFileName As String
        tempFileName = Text

        ' The default file name comes from the title. For example, "History | Pump A" splits into
        ' two parts and becomes "Pump A". A title with no bar, or with two or more bars, is used
        ' unchanged.
        Dim fileNameArray() As String = tempFileName.Split(New [Char]() {"|"c})
        If fileNameArray.Length = 2 Then
            tempFileName = fileNameArray(1).Trim
        End If

        charting.saveChartToFileDialog(c1Chart1, tempFileName)
    End Sub

    ''' <summary>
    ''' The flag chooses the mode: False prints directly and True previews.
    ''' </summary>
    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(True)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub exitMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub createMsgMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The asset's keys are packed into a parameter object and passed by method name to the
        ' "Messaging" component, so the asset fields must be set beforehand.
        Dim retParamClass As New methodInterfaceObjects.composeDiagnosticMsg
        Dim uiComponents = ui.getComponentRef("Messaging")

        retParamClass.AssetOrgSite = _assetOrgSite
        ' The message type goes as the string "1" because the parameter is a string.
        retParamClass.MsgTypeId = CStr(1)
        retParamClass.BelmemexAssetSectionId = _belmemexAsSectID
        retParamClass.TestTypeID = _testTypeId
        retParamClass.AssetName = _assetName
        retParamClass.AssetUUID = _assetUUID

        uiComponents.methodInterface("composeDiagnosticMsg", retParamClass)

    End Sub

    ''' <summary>
    ''' Gets the summary for the current org site and UUID, then builds the nameplate panel and
    ''' keeps its first child control. That control must be an FpSpread, or the implicit conversion
    ''' fails at run time.
    ''' </summary>
    Private Sub loadStatusListView()
        Dim utility As New Util
        Dim returnedData As DataSet
        returnedData = Pdo.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)
        _gridNamePlate = Spreads.CreateNamePlatePanel(ui, returnedData, False, False, False).Controls.Item(0)
        ' Padding is set before the grid is docked into PanelNamePlate, so the 10-pixel left gap
        ' applies when it fills the panel.
        _gridNamePlate.DockPadding.Left = 10

        PanelNamePlate.Controls.Add(_gridNamePlate)
        _gridNamePlate.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Appends six rows to ReportInfo: Title, TestName, Reporter, CreatedDate, AssetName and
    ''' AssetLocation. Each display name is read from the first row of DataAnalysis_Header. Calling
    ''' it twice appends duplicate rows.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim reportInfodt As DataTable = _chartDS.Tables("ReportInfo")


            Dim labelDef As DataSet = Report.getReportLabelDef

            Dim dr As DataRow = reportInfodt.NewRow
            dr("Name") = "Title"
            dr("Display_Name") = labelDef.Tables("DataAnalysis_Header").Rows(0)("Title")
            ' The form's current caption becomes the report title, so it should be final before
            ' this runs.
            dr("Value") = Text
            reportInfodt.Rows.Add(dr)

            dr = reportInfodt.NewRow
            dr("Name") = "TestName"
            dr("Display_Name") = labelDef.Tables("DataAnalysis_Header").Rows(0)("TestName")
            dr("Value") = _testName
            reportInfodt.Rows.Add(dr)

            dr = reportInfodt.NewRow
            dr("Name") = "Reporter"
            dr("Display_Name") = labelDef.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            dr("Value") = _agentName
            reportInfodt.Rows.Add(dr)

            dr = reportInfodt.NewRow
            dr("Name") = "CreatedDate"
            dr("Display_Name") = labelDef.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' Uses the local clock, formatted month-day-year with dashes.
            dr("Value") = Format(Now, "MM-dd-yyyy")
            reportInfodt.Rows.Add(dr)

            dr = reportInfodt.NewRow
            dr("Name") = "AssetName"
            dr("Display_Name") = labelDef.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            dr("Value") = _assetName
            reportInfodt.Rows.Add(dr)


            dr = reportInfodt.NewRow
            dr("Name") = "AssetLocation"
            dr("Display_Name") = labelDef.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            dr("Value") = _assetLocation
            reportInfodt.Rows.Add(dr)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Appends a single XYPlot row with a blank scale, taking the scale label from the first row of
    ''' DataAnalysis_Report. UpdateGraphInfo expects this row at index 0.
    ''' </summary>
    Private Sub AddGraphInfo()
        Dim graphInfodt As DataTable = _chartDS.Tables("GraphInfo")
        Dim dr As DataRow = graphInfodt.NewRow
        dr("Name") = "History Graph"
        dr("Type") = "XYPlot"
        dr("Displayed_Data") = ""
        dr("ShowGraph") = "True"
        dr("Displayed_Data") = ""
        Dim labelDef As DataSet = Report.getReportLabelDef
        dr("Scale_Display_Name") = labelDef.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
        dr("Scale") = ""
        graphInfodt.Rows.Add(dr)
    End Sub

    ''' <summary>
    ''' Clears the scale of the first GraphInfo row. It throws if AddGraphInfo has not yet added
    ''' that row.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Dim graphInfodt As DataTable = _chartDS.Tables("GraphInfo")
        graphInfodt.Rows(0)("Scale") = ""
    End Sub

End Class
End Namespace
