' Tests the Diagnostic component inside the main program's window by putting a plain test object
' in place of the window's "ProcessLayer" component reference. The object exposes members with the
' names the component calls. GiveFaultZones fills that object with one fault-zone entity for the
' selected asset: three zones, three readings and a description for one reading type. Each test
' selects an asset with SelectNewAsset, which gives the UUID the entity is keyed to. It then
' reaches Diagnostic either through methodInterface or through the main menu, and checks the
' returned dataset, the doughnut chart, the list form or the database row. Message boxes are
' collected by MessageBoxAnswerer.Run and answered OK.
Imports ProcessLayerDef.Diagnostic

''' <summary>
''' Component "Diagnostic" as the main program loads it (Req\mcegold.reg), behind the licence check.
''' Its fault zones come from component "ProcessLayer" (017, a registry row): where a test needs
''' given fault zones, the test hands the main window, in its place, a ProcessLayer that answers with the fault-zone
''' entities of 018 (ProcessLayerDef.Diagnostic.FaultZone), as 017's getFaultZone returns them.
''' </summary>
Public Class FaultZoneTests

    ''' <summary>What the tests need of component "ProcessLayer": Diagnostic.getFaultZone and Test.getLastTestEvents.</summary>
    Public Class ProcessLayerOfTheTest
        ''' <summary>
        ''' The members created with New give the component an object to call straight away;
        ''' FaultZone and LastTestClassEvent stay Nothing.
        ''' </summary>
        Public Property Diagnostic As New DiagnosticData
        Public Property FaultZone As Object
        Public Property Test As New TestData
        Public Property LastTestClassEvent As Object
        Public Property FaultZoneMessage As New FaultZoneMessageData
    End Class

    Public Class FaultZoneMessageData
        ''' <summary>
        ''' The same Result is returned for every asset; its MlocBaseType rows supply the name and
        ''' description that the fault-zone window shows for a reading.
        ''' </summary>
        Public Result As New ProcessLayerDef.Diagnostic.FaultZoneMessage
        Public Sub setRefObjects(ByVal refs As Object)
        End Sub
        Public Function getFaultZoneMessage(ByVal asset_org_site As String, ByVal asset_UUID As String, ByVal asset_type_id As String) As Object
            Return Result
        End Function
    End Class

    Public Class DiagnosticData
        Public Result As FaultZone
        ''' <summary>Where set, the one asset that has the fault zones (the others have none).</summary>
        Public ForAsset As String
        ''' <summary>
        ''' The component hands over its references here; the stub needs none, so the call only has
        ''' to exist.
        ''' </summary>
        Public Sub setRefObjects(ByVal refs As Object)
        End Sub
        Public Function getFaultZone(ByVal asset_org_site As String, ByVal asset_UUID As String) As Object
            ' With ForAsset set to the fan motor's UUID, a request for the pump motor returns
            ' Nothing and one for the fan motor returns Result. With ForAsset Nothing, every asset
            ' gets Result, which is itself Nothing in an unfilled stub.
            If ForAsset IsNot Nothing AndAlso asset_UUID <> ForAsset Then Return Nothing
            Return Result
        End Function
    End Class

    Public Class TestData
        Public Class LastTests
            Public Property oMeasurement As New List(Of Object)
        End Class
        ''' <summary>
        ''' A new LastTests with an empty measurement list is returned each time, so no asset has
        ''' last test events.
        ''' </summary>
        Public Function getLastTestEvents(ByVal asset_org_site As String, ByVal asset_UUID As String) As Object
            Return New LastTests
        End Function
    End Class

    Private Shared Sub AddProcessLayer(w As MainWindow, process_layer As ProcessLayerOfTheTest)
        ' Removing first means a repeated call replaces the stub instead of leaving two rows named
        ' ProcessLayer.
        RemoveProcessLayer(w)
        ' The private field is cast to the list type and changed in place, so the window itself
        ' sees the added row.
        Dim refs = CType(MainWindow.GetField(w.Form, "_componentRefArrayList"), List(Of UI.belmemex.ui.ComponentRefAttributes))
        refs.Add(New UI.belmemex.ui.ComponentRefAttributes With {.componentName = "ProcessLayer", .ref = process_layer})
    End Sub

    Private Shared Sub RemoveProcessLayer(w As MainWindow)
        ' Every row named ProcessLayer goes, including one the window loaded itself; the
        ' missing-component test relies on that.
        CType(MainWindow.GetField(w.Form, "_componentRefArrayList"), List(Of UI.belmemex.ui.ComponentRefAttributes)).RemoveAll(Function(r) r.componentName = "ProcessLayer")
    End Sub

    Private Shared Function Zone(name As String, id As String, rank As String, condition As String, win32_color As Integer) As Abstract
        ' Colours travel as Win32 integers in string form: Color.Red becomes 255 and Color.Lime
        ' 65280, since Win32 puts red in the low byte.
        Return New Abstract With {.FaultZone = name, .FaultZone_ID = id, .SeverityRank = rank, .Condition = condition,
                                  .BackColor = win32_color.ToString, .ForeColor = "0", .Bold = False}
    End Function

    Private Shared Function Reading(zone As String, id As String, label As String, value As String, color As Drawing.Color) As Details
        ' The label serves as both type name and type label. Bold is the string "false" here,
        ' while Abstract takes a Boolean.
        Return New Details With {.FaultZone = zone, .FaultZoneId = id, .TestTypeName = label, .TestTypeLabel = label, .Value = value,
                                 .BackColor = Drawing.ColorTranslator.ToWin32(color).ToString, .ForeColor = "0", .Bold = "false", .SubZone = "",
                                 .TestDate = "2024-03-01T10:00:00", .TestTypeID = "13", .belmemex_mloc_base_type_id = "40", .tech_class_name = "EMAX"}
    End Function

    ''' <summary>Three zones of the motor, a reading each (Stator: Severe, red, insulation resistance), handed to the main window as its ProcessLayer.</summary>
    Private Shared Sub GiveFaultZones(w As MainWindow, motor As String)
        Dim process_layer As New ProcessLayerOfTheTest
        ' The zone order is Power Quality, Stator, Rotor, and the tests expect it back unchanged.
        ' The Stator reading is listed first, so it is Details row 0 in the dataset.
        process_layer.Diagnostic.Result = New FaultZone With {
            .Abstract = New List(Of Abstract) From {
                Zone("Power Quality", "1", "0", "Normal", Drawing.ColorTranslator.ToWin32(Drawing.Color.Lime)),
                Zone("Stator", "3", "10", "Severe", Drawing.ColorTranslator.ToWin32(Drawing.Color.Red)),
                Zone("Rotor", "4", "5", "Caution", Drawing.ColorTranslator.ToWin32(Drawing.Color.Yellow))},
            .Details = New List(Of Details) From {
                New Details With {.FaultZone = "Stator", .FaultZoneId = "3", .TestTypeName = "Insulation", .TestTypeLabel = "IR", .Value = "0.8",
                                  .BackColor = Drawing.ColorTranslator.ToWin32(Drawing.Color.Red).ToString, .ForeColor = "0", .Bold = "false", .SubZone = "",
                                  .TestDate = "2024-03-01T10:00:00", .TestTypeID = "1", .belmemex_mloc_base_type_id = "12", .tech_class_name = "MCE"},
                Reading("Power Quality", "1", "VU", "0.4", Drawing.Color.Lime), Reading("Rotor", "4", "RB", "52", Drawing.Color.Yellow)},
            .AssetInfo = New AssetInfo With {.AssetName = "Fan motor 3", .AssetLocation = "Plant 4", .AssetOrgSite = MainWindow.Site, .AssetUUID = motor,
                                             .AssetTypeId = "1", .AsDbId = "0", .AsDbSite = "R", .AsTypeCode = "901", .UserAssetId = ""}}
        ' Base type id 12 matches the Stator reading, so a click on Stator shows this name and
        ' description; the other readings use 40, which matches no row.
        process_layer.FaultZoneMessage.Result.MlocBaseType.Add(New MlocBaseType With {.belmemexMlocBaseTypeId = "12", .belmemexMlocTypeName = "Insulation resistance", .Description = "Resistance to ground of the windings."})
        AddProcessLayer(w, process_layer)
    End Sub

    <Fact>
    Public Sub FaultZonesOfTheSelectedAsset_AreGivenByZone_WithTheirCaptionsConditionsAndColours()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Fan motor 3")
            GiveFaultZones(w, motor)

            ' The fault zones of the asset as a dataset (the list screen and other components read it).
            Dim request As New Global.belmemex.util.methodInterfaceObjects.FaultZonesByAsset With {.AssetUUID = motor, .AssetOrgSite = MainWindow.Site, .showreport = False}
            Dim result As DataSet = Nothing
            ' methodInterface is late bound: the request object goes in, and a DataSet with
            ' Abstract, Details and AssetInfo tables comes back.
            Dim shown = MessageBoxAnswerer.Run(Sub() result = w.Component("Diagnostic").methodInterface("FaultZonesByAsset", request), Function(c, t) DialogResult.OK)

            Assert.Empty(shown)
            Dim zones = result.Tables("Abstract").Rows.Cast(Of DataRow).ToList
            Assert.Equal({"Power Quality", "Stator", "Rotor"}, zones.Select(Function(r) r("FaultZone").ToString))
            Assert.Equal({"Normal", "Severe", "Caution"}, zones.Select(Function(r) r("Condition").ToString))
            ' The colours are compared through ToArgb, because Color equality also compares
            ' whether a colour is named, and a colour made by FromWin32 is not named.
            Assert.Equal({Drawing.Color.Lime.ToArgb, Drawing.Color.Red.ToArgb, Drawing.Color.Yellow.ToArgb},
                         zones.Select(Function(r) Drawing.ColorTranslator.FromWin32(CInt(r("backcolor"))).ToArgb))
            Dim reading = result.Tables("Details").Rows(0)
            Assert.Equal({"Stator", "3", "IR", "0.8"}, {reading("FaultZone"), reading("FaultZone_ID"), reading("TestTypeLabel"), reading("Value")}.Select(Function(v) v.ToString))
            Assert.Equal("Fan motor 3", result.Tables("AssetInfo").Rows(0)("AssetName"))
        End Using
    End Sub

    <Fact>
    Public Sub FaultZoneWindow_OpensFromTheMainMenu_WithASlicePerZone_AndAClickOnAZoneShowsItsReadings()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Fan motor 3")
            GiveFaultZones(w, motor)
            ' From the main program's menu: Diagnostics > Fault Zones.
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    ' The menu is built before Show so that Diagnostics > Fault Zones can be found
                    ' by its text.
                    w.Form.ConstructUIMenus()
                    w.Form.Show()
                    Dim diagnostics = w.Form.Menu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Diagnostics")
                    diagnostics.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Fault Zones").PerformClick()
                    ' DoEvents lets the window opened by the click finish showing before OpenForms
                    ' is searched.
                    Application.DoEvents()
                End Sub, Function(c, t) DialogResult.OK)
            Assert.Empty(shown)
            Dim window As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "stackedDoughnutForm")
            Try
                Dim chart = CType(MainWindow.Member(window, "Chart1"), System.Windows.Forms.DataVisualization.Charting.Chart)
                ' The chart fits in its panel beside the right-hand panel.
                Assert.True(chart.Parent.ClientRectangle.Contains(chart.Bounds) AndAlso chart.Parent.Right <= CType(MainWindow.Member(window, "rightPNL"), Control).Left, chart.Bounds.ToString & " outside " & chart.Parent.Bounds.ToString)
                ' Points whose value is zero draw no slice and are dropped; the three that remain
                ' follow the Abstract order.
                Dim zones = chart.Series("INNER_SERIES").Points.Where(Function(p) p.YValues(0) > 0).ToList
                Assert.Equal({"Power Quality", "Stator", "Rotor"}, zones.Select(Function(p) p.AxisLabel))
                Assert.Equal({Drawing.Color.Lime.ToArgb, Drawing.Color.Red.ToArgb, Drawing.Color.Yellow.ToArgb}, zones.Select(Function(p) p.Color.ToArgb))

                ' A left click on the Stator slice of the inner ring loads its reading into the outer ring.
                Dim stator As Drawing.Point = Nothing
                ' Every second pixel is hit-tested to find a point on inner-series point 1, which
                ' is Stator by the order just asserted. An unfound point stays (0,0), so IsEmpty
                ' fails the next assert.
                For x = 0 To chart.Width - 1 Step 2
                    For y = 0 To chart.Height - 1 Step 2
                        Dim hit = chart.HitTest(x, y)
                        If hit.ChartElementType = System.Windows.Forms.DataVisualization.Charting.ChartElementType.DataPoint AndAlso hit.Series.Name = "INNER_SERIES" AndAlso hit.PointIndex = 1 Then stator = New Drawing.Point(x, y)
                    Next
                Next
                Assert.False(stator.IsEmpty)
                ' The chart's mouse-down handling is called directly with a single left click at
                ' the found point.
                MainWindow.Invoke(chart, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, stator.X, stator.Y, 0))
                Dim readings = chart.Series("OUTER_SERIES").Points.Where(Function(p) p.YValues(0) > 0).ToList
                ' The outer label is the type label, a new line and the value with two decimals,
                ' so "0.8" becomes "0.80". Only the Stator reading belongs to that zone.
                Assert.Equal({"IR" & Environment.NewLine & "0.80"}, readings.Select(Function(p) p.AxisLabel))
                Assert.Equal(Drawing.Color.Red.ToArgb, readings(0).Color.ToArgb)
                ' The description of the reading shown first.
                Assert.Equal({"Insulation resistance", "Resistance to ground of the windings."}, {MainWindow.Member(window, "faultzoneLB").Text, MainWindow.Member(window, "infoLabel").Text})
            Finally
                ' The window is closed even when an assert fails, so a later test's Single does
                ' not find two stackedDoughnutForm windows.
                window.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The fault-zone window the simplified screens ask for with an asset's selection (a test's results, of an asset
    ''' other than the one chosen in the main window): it shows the zones of the asset asked for.
    ''' </summary>
    <Fact>
    Public Sub FaultZoneDisplayForSelection_OfAnAssetNotChosen_ShowsThatAssetsZones()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Fan motor 3")
            GiveFaultZones(w, motor)
            ' The process layer has fault zones for the fan motor only; the pump motor is chosen since.
            CType(w.Component("ProcessLayer"), ProcessLayerOfTheTest).Diagnostic.ForAsset = motor
            ' Once the pump motor is chosen, the main window's asset differs from the one in the
            ' selection, so zones can come only from the selection passed in.
            w.SelectNewAsset("Pump motor")
            Dim selection As New ZenroLin.SelectionIdentifier With {.AssetOrgSite = MainWindow.Site, .AssetUUID = motor}
            Dim window As Form = Nothing
            Dim zones As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    ' This entry takes an object array holding the selection and Nothing, and
                    ' returns the window or Nothing.
                    window = w.Component("Diagnostic").methodInterface("get_fault_zone_display_for_selection", New Object() {selection, Nothing})
                    ' With no window, zones stays empty and the assert below fails showing what
                    ' was found.
                    If window Is Nothing Then Return
                    Dim chart = CType(MainWindow.Member(window, "Chart1"), System.Windows.Forms.DataVisualization.Charting.Chart)
                    zones.AddRange(chart.Series("INNER_SERIES").Points.Where(Function(p) p.YValues(0) > 0).Select(Function(p) p.AxisLabel))
                    window.Dispose()
                End Sub, Function(c, t) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal({"Power Quality", "Stator", "Rotor"}, zones)
        End Using
    End Sub

    <Fact>
    Public Sub SetAssetHealth_FromTheFaultZoneList_SetsTheAssetsHealthLevel()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Fan motor 3")
            GiveFaultZones(w, motor)
            ' The signed-in agent gets the asset update right before the health level is changed.
            w.GrantRights(Global.belmemex.util.agentRightsEnum.agentAssetUpdate)
            ' Its full load amps typed in its nameplate.
            w.Exec("INSERT INTO asset_num_data (UUID, asset_UUID, an_type_code, an_db_site, an_db_id, asset_org_site, data_value, eu_db_site, eu_db_id, eu_type_code, rstat_type_code) VALUES (newid(), @p0, 115, '0000000000000000', 1, @p1, 20, '0000000000000000', 0, 245, 1)", motor, MainWindow.Site)
            Dim plate As String() = Nothing
            ' Diagnostics > Fault Zones, its list view (its nameplate), then Options > Set Asset Health > Severe.
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    w.Form.ConstructUIMenus()
                    w.Form.Show()
                    Dim diagnostics = w.Form.Menu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Diagnostics")
                    diagnostics.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Fault Zones").PerformClick()
                    Application.DoEvents()
                    Dim chart As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "stackedDoughnutForm")
                    CType(MainWindow.Member(chart, "FaultZoneListViewToolStripMenuItem"), ToolStripMenuItem).PerformClick()
                    Dim list As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "FormFaultZones")
                    Dim sheet As Object = CType(MainWindow.Member(list, "gridNamePlate"), Object).ActiveSheet
                    ' Each grid row is read late-bound as column 0, "=", column 1.
                    plate = Enumerable.Range(0, CInt(sheet.RowCount)).Select(Function(r) CStr(sheet.Cells(r, 0).Text) & "=" & CStr(sheet.Cells(r, 1).Text)).ToArray
                    Dim health As ToolStripMenuItem = MainWindow.Member(list, "HealthLevelMenu")
                    health.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "Severe").PerformClick()
                    list.Close()
                    chart.Close()
                End Sub, Function(c, t) DialogResult.OK)
            Assert.Empty(shown)
            Assert.Equal({"Full Load Amps=20 A"}, plate)
            ' The level's change as the data layer records it: by the signed-in agent, to Severe.
            Assert.Equal("Severe", w.Scalar("SELECT t.name FROM asset_health h JOIN health_level_type t ON t.UUID = h.health_level_UUID WHERE h.asset_UUID = @p0 AND h.by_agent_uuid = @p1", motor, w.AgentUuid))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutFaultZoneData_TheSelectionGetsTheNoDataNotice_AndNothing()
        Using w As New MainWindow
            w.SelectNewAsset("New motor")
            ' The process layer has no fault zones for the asset.
            AddProcessLayer(w, New ProcessLayerOfTheTest)
            ' The "unset" start value lets Assert.Null prove the call ran and returned Nothing.
            Dim result As Object = "unset"
            Dim shown = MessageBoxAnswerer.Run(Sub() result = w.Component("Diagnostic").methodInterface("ShowFaultZonesByActiveSelection", Nothing), Function(c, t) DialogResult.OK)
            Assert.Equal({"No Data|No FaultZone information exists for this asset."}, shown)
            Assert.Null(result)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutTheProcessLayerComponent_FaultZonesByAssetGivesNothing()
        Using w As New MainWindow
            Dim motor = w.SelectNewAsset("Pump motor")
            ' Without a ProcessLayer row, the request gives Nothing and shows no message box.
            RemoveProcessLayer(w)
            Dim request As New Global.belmemex.util.methodInterfaceObjects.FaultZonesByAsset With {.AssetUUID = motor, .AssetOrgSite = MainWindow.Site, .showreport = False}
            Dim result As Object = "unset"
            Dim shown = MessageBoxAnswerer.Run(Sub() result = w.Component("Diagnostic").methodInterface("FaultZonesByAsset", request), Function(c, t) DialogResult.OK)
            Assert.Empty(shown)
            Assert.Null(result)
        End Using
    End Sub

End Class
