Imports belmemex.util

''' <summary>An asset's nameplate opened from the site navigator's asset list, edited and saved through the data layer.</summary>
Public Class NameplateTests

    <Fact>
    Public Sub EditAsset_FromTheAssetListsMenu_ChangedSerialNumber_IsSavedToTheAsset()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint, agentRightsEnum.CanSave)
            Dim folder = program.NewFolder("Line 2")
            Dim asset_uuid = program.NewAsset("Fan 4", folder)
            program.Exec("update asset set serial_number = 'SN-100' where UUID = @uuid", "@uuid", asset_uuid)
            ' The induction motor's required horsepower, as the add window saves it.
            program.Exec("update asset_num_data set data_value = 40 where asset_UUID = @uuid", "@uuid", asset_uuid)
            Dim shown_value As String = Nothing
            Dim box_in_sight As Boolean
            Dim listed As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim navigator = program.OpenNavigatorAtSite()
                    ProgramBehindTheCheck.ClickFolder(navigator, "Line 2")
                    ProgramBehindTheCheck.AssetMenu(navigator, "Fan 4", "Edit Asset")
                    Dim nameplate = ProgramBehindTheCheck.OpenForm("FormNamePlateChild")
                    Dim box = ProgramBehindTheCheck.FieldBox(nameplate, "serial_number")
                    shown_value = box.Text
                    box_in_sight = WhollyShown(box)
                    ProgramBehindTheCheck.TypeInto(box, "SN-200")
                    ProgramBehindTheCheck.TypeInto(ProgramBehindTheCheck.FieldBox(nameplate, "user_tag_ident"), "Fan 5")
                    ProgramBehindTheCheck.Click(nameplate, "buttonOk")
                    Dim sheet = ProgramBehindTheCheck.Member(navigator, "fpsSegmentsAndAssets").ActiveSheet
                    listed = Enumerable.Range(0, sheet.RowCount * sheet.ColumnCount).Any(Function(i) sheet.Cells(i \ sheet.ColumnCount, i Mod sheet.ColumnCount).Text = "Fan 5")
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Empty(shown)
            Assert.Equal("SN-100", shown_value)
            ' The nameplate's tabs fill the window: the box is not cut off by its page or the window.
            Assert.True(box_in_sight)
            ' The renamed asset shows its new name in the list.
            Assert.True(listed)
            Assert.Equal("SN-200", program.Scalar("select serial_number from asset where UUID = @uuid", "@uuid", asset_uuid))
        End Using
    End Sub

    ''' <summary>The box lies wholly in its page, the pages' panel and its window (the window's place among the others aside).</summary>
    Private Shared Function WhollyShown(box As Control) As Boolean
        Dim area = box.RectangleToScreen(box.ClientRectangle)
        Dim parent = box.Parent
        Do
            If Not parent.RectangleToScreen(parent.ClientRectangle).Contains(area) Then Return False
            If parent Is box.FindForm() Then Return True
            parent = parent.Parent
        Loop
    End Function

End Class
