''' <summary>
''' Asset packages (.pdp): an asset exported through the DataSync menu, behind the licence check as the main program
''' loads the component, over the data layer and the SQL Server stand-in.
''' </summary>
Public Class AssetPackageTests

    <Fact>
    Public Sub AnAssetExportedFromTheMenuIsPackedWithItsSiteAndVersion()
        Dim package = Path.Combine(Path.GetTempPath(), "asset-" & Guid.NewGuid.ToString("N") & ".pdp")
        Dim unpacked = Path.Combine(Path.GetTempPath(), "asset-" & Guid.NewGuid.ToString("N"))
        Try
            Using program As New ProgramBehindTheCheck(Global.belmemex.util.AppMode.NetworkDesktop)
                ' What the login gives besides the fixture's: the database's version; the right to export assets.
                program.Form.activeSelection.CurrentDBVersion = "1040.0.0"
                program.GrantRights(Global.belmemex.util.agentRightsEnum.EditInvestigation)
                program.Form.ConstructUIMenus()
                Dim asset = program.NewAsset("Pump A")
                ' The asset selected in the site navigator.
                program.Form.activeSelection.NodeType = "asset"
                program.Form.activeSelection.setSingleSelectMode()
                With program.Form.activeSelection.asset
                    .asset_UUID = asset
                    .asset_org_site = ProgramBehindTheCheck.SiteCode
                    .name = "Pump A"
                    .as_db_site = "BELMEMEX"
                    .as_db_id = "1"
                    .as_type_code = "1"
                    .asset_segmentsite = ProgramBehindTheCheck.SiteCode
                    .asset_segment_uuid = program.VirtualSegment.ToString
                    .belmemex_as_type_id = "1"
                End With
                Dim menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "DataSync")
                Dim item = menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Export Asset...")

                Dim boxes = WithFileDialog(package, Sub() item.PerformClick())

                Assert.Equal({"Single Asset Export|Single Asset Export has completed successfully!"}, boxes)
                ' The package as the import reads it: each table's schema (.pdd) and data (.pdx), the version header.
                Global.belmemex.util.FilesControl.Unzip(package, unpacked)
                Dim exported As New DataSet
                exported.ReadXmlSchema(Path.Combine(unpacked, "Export_Asset.pdd"))
                exported.ReadXml(Path.Combine(unpacked, "Export_Asset.pdx"))
                Assert.Equal("Pump A", exported.Tables("asset").Rows.Cast(Of DataRow).Single()("user_tag_ident"))
                Assert.Equal(asset, exported.Tables("asset").Rows(0)("UUID").ToString)
                Dim site As New DataSet
                site.ReadXml(Path.Combine(unpacked, "Export_site.pdx"))
                Assert.Equal(ProgramBehindTheCheck.SiteCode, site.Tables("site").Rows(0)("site_code"))
                Dim version As New DataSet
                version.ReadXml(Path.Combine(unpacked, "version_header.pdx"))
                Assert.Equal("1040.0.0", version.Tables("db_version_header").Rows(0)("db_version"))
            End Using
        Finally
            File.Delete(package)
            If Directory.Exists(unpacked) Then Directory.Delete(unpacked, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the action on a UI thread that answers the file dialog with file_name and every message box with Yes/OK;
    ''' gives the message boxes shown. The dialog fills its file list from a worker thread: it is answered once it has
    ''' been open a second.
    ''' </summary>
    Private Shared Function WithFileDialog(file_name As String, action As Action) As List(Of String)
        Return MessageBoxAnswerer.Run(
            Sub()
                Dim ticks As New Dictionary(Of Form, Integer)
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray
                            If f.GetType.Name <> "DialogForm" OrElse Not f.Visible Then Continue For
                            Dim dialog = TryCast(f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FileDialog)
                            If dialog Is Nothing Then Continue For
                            Dim seen As Integer = 0
                            ticks.TryGetValue(f, seen)
                            ticks(f) = seen + 1
                            If seen <> 10 Then Continue For
                            Dim fields = GetType(FileDialog)
                            CType(fields.GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), ComboBox).Text = file_name
                            CType(fields.GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button).PerformClick()
                        Next
                    End Sub
                timer.Start()
                Try
                    action()
                Finally
                    timer.Dispose()
                End Try
            End Sub,
            Function(caption, text) If(text.StartsWith("Do you want"), DialogResult.Yes, DialogResult.OK))
    End Function

End Class
