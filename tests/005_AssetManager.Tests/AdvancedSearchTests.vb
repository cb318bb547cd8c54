' Drives the advanced search window as a user would and checks which motors its results window
' lists. Each test makes a folder with two motors and sets a nameplate value or criticality
' straight in the tables. It then calls OpenAdvancedSearch, which opens the navigator, clicks the
' folder, selects one motor and asks the asset manager component for showAdvancedSearch. The
' criteria are set on the window's controls, btnSearch is clicked, and the results window's grid
' is read. Each test runs inside MessageBoxAnswerer.Run, which answers every message box with OK
' and returns those shown, so an empty join means none appeared.
Imports belmemex.util

''' <summary>The advanced search, opened from the Assets menu's command, searching the site's assets by a nameplate value.</summary>
Public Class AdvancedSearchTests

    ''' <summary>Clicks an asset's row in the navigator's list: it becomes the selection (its menu that opens is left unused).</summary>
    Private Shared Sub SelectAsset(navigator As Form, asset_name As String)
        ' The grid is reached by its field name and read late-bound, so a renamed control or a
        ' different sheet type fails only at run time.
        Dim spread As Control = CType(ProgramBehindTheCheck.Member(navigator, "fpsSegmentsAndAssets"), Control)
        Dim sheet = spread.GetType.GetProperty("ActiveSheet").GetValue(spread)
        For row = 0 To sheet.RowCount - 1
            For column = 0 To sheet.ColumnCount - 1
                ' Every cell of every row is compared with the exact name, so the asset is found
                ' in whichever column shows it.
                If sheet.Cells(row, column).Text <> asset_name Then Continue For
                Dim cell = CType(ProgramBehindTheCheck.Invoke(spread, "CellRect", row, column), Drawing.Rectangle)
                ' A right-button mouse down two pixels inside the cell goes through the protected
                ' OnMouseDown, the path a real click takes, so the row becomes the selection.
                ProgramBehindTheCheck.RaiseOn(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, cell.X + 2, cell.Y + 2, 0))
                ' DoEvents lets the selection handlers finish before returning; the first matching
                ' cell ends the search.
                Application.DoEvents()
                Return
            Next
        Next
        ' Failing here names the missing asset instead of letting the search open with another
        ' selection.
        Throw New InvalidOperationException("No row of the list shows " & asset_name)
    End Sub

    ''' <summary>Opens the navigator at the folder, selects the asset there and opens the advanced search from the Assets menu's command.</summary>
    Private Shared Function OpenAdvancedSearch(program As ProgramBehindTheCheck, folder_name As String, asset_name As String) As Form
        Dim navigator = program.OpenNavigatorAtSite()
        ProgramBehindTheCheck.ClickFolder(navigator, folder_name)
        SelectAsset(navigator, asset_name)
        ' Called only after the folder click and the asset selection; DoEvents then lets the
        ' window come up before OpenForm looks for it.
        program.AssetManager.methodInterface("showAdvancedSearch")
        Application.DoEvents()
        Return ProgramBehindTheCheck.OpenForm("FormAdvancedSearch")
    End Function

    ''' <summary>The motors that the results window's asset list shows, as the user reads it.</summary>
    Private Shared Function ListedMotors() As IEnumerable(Of String)
        Dim found As New List(Of String)
        Dim sheet = ProgramBehindTheCheck.Member(ProgramBehindTheCheck.OpenForm("FormAdvancedSearchResults"), "fpAdvSearch").ActiveSheet
        For r = 0 To sheet.RowCount - 1
            For c = 0 To sheet.ColumnCount - 1
                ' Any cell whose text starts with "Motor " counts, so the name's column in the
                ' results does not matter.
                If CStr(sheet.Cells(r, c).Text).StartsWith("Motor ") Then found.Add(sheet.Cells(r, c).Text)
            Next
        Next
        ' Distinct drops a name shown in more than one cell and keeps first-seen order, so the
        ' assertions against arrays also check order.
        Return found.Distinct()
    End Function

    <Fact>
    Public Sub AdvancedSearch_ByHorsepower_ListsTheMatchingMotorOnly()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            Dim folder = program.NewFolder("Line 11")
            Dim big = program.NewAsset("Motor 250", folder)
            Dim small = program.NewAsset("Motor 100", folder)
            ' The update has no type code, so every numeric nameplate value of each motor becomes
            ' 250 or 100, the horsepower among them.
            program.Exec("update asset_num_data set data_value = 250 where asset_UUID = @uuid", "@uuid", big)
            program.Exec("update asset_num_data set data_value = 100 where asset_UUID = @uuid", "@uuid", small)
            Dim found As IEnumerable(Of String) = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim window = OpenAdvancedSearch(program, "Line 11", "Motor 100")
                    ' The nameplate row of the horsepower: "=" checked, the value typed.
                    Dim nameplate = CType(ProgramBehindTheCheck.Member(window, "pnl_NP_NC"), Panel)
                    ' Single picks the one nameplate row whose label reads "Horsepower", and fails
                    ' if there is none or more than one.
                    Dim row = nameplate.Controls.Cast(Of Panel)().Single(Function(p) p.Controls.OfType(Of Label)().Any(Function(l) l.Text = "Horsepower"))
                    CType(row.Controls("cbEqual"), CheckBox).Checked = True
                    row.Controls("txtValue").Text = "250"
                    ProgramBehindTheCheck.Click(window, "btnSearch")
                    found = ListedMotors()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal("", String.Join(" / ", shown))
            ' Motor 100, the selected asset, must not appear: only the exact match on 250 is
            ' listed.
            Assert.Equal({"Motor 250"}, found)
        End Using
    End Sub

    ''' <summary>The criticality box with "<" checked lists the motors whose criticality is below the value typed.</summary>
    <Fact>
    Public Sub AdvancedSearch_ByCriticalityBelowAValue_ListsTheLessCriticalMotorOnly()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            Dim folder = program.NewFolder("Line 12")
            ' Motor C3 gets criticality 3 and Motor C1 gets 1; with "<" and 2 typed, only C1 (1 <
            ' 2) should match.
            program.Exec("update asset set lc_criticality = 3 where UUID = @uuid", "@uuid", program.NewAsset("Motor C3", folder))
            program.Exec("update asset set lc_criticality = 1 where UUID = @uuid", "@uuid", program.NewAsset("Motor C1", folder))
            Dim found As IEnumerable(Of String) = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim window = OpenAdvancedSearch(program, "Line 12", "Motor C1")
                    CType(ProgramBehindTheCheck.Member(window, "cbCritLess"), CheckBox).Checked = True
                    CType(ProgramBehindTheCheck.Member(window, "txtCriticality"), TextBox).Text = "2"
                    ProgramBehindTheCheck.Click(window, "btnSearch")
                    found = ListedMotors()
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal("", String.Join(" / ", shown))
            Assert.Equal({"Motor C1"}, found)
        End Using
    End Sub

    ''' <summary>
    ''' A click on the results' HP header sorts the motors by their horsepower as numbers (its hidden numeric copy), so 50 hp
    ''' comes before 100 hp (as text "100" sorts before "50").
    ''' </summary>
    <Fact>
    Public Sub AdvancedSearchResults_HeaderClickOnHP_SortsByTheNumber()
        Using program As New ProgramBehindTheCheck()
            program.GrantRights(agentRightsEnum.procstruct_layout, agentRightsEnum.asset_maint)
            Dim folder = program.NewFolder("Line 13")
            Dim big = program.NewAsset("Motor 100", folder)
            Dim small = program.NewAsset("Motor 50", folder)
            program.Exec("update asset_num_data set data_value = 100 where asset_UUID = @uuid", "@uuid", big)
            program.Exec("update asset_num_data set data_value = 50 where asset_UUID = @uuid", "@uuid", small)
            Dim order As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim window = OpenAdvancedSearch(program, "Line 13", "Motor 50")
                    Dim nameplate = CType(ProgramBehindTheCheck.Member(window, "pnl_NP_NC"), Panel)
                    Dim row = nameplate.Controls.Cast(Of Panel)().Single(Function(p) p.Controls.OfType(Of Label)().Any(Function(l) l.Text = "Horsepower"))
                    CType(row.Controls("cbGreater"), CheckBox).Checked = True
                    ' "Greater than 1" matches both motors (100 and 50), so both reach the results
                    ' and the sort has two rows to order.
                    row.Controls("txtValue").Text = "1"
                    ProgramBehindTheCheck.Click(window, "btnSearch")
                    Dim results = ProgramBehindTheCheck.OpenForm("FormAdvancedSearchResults")
                    Dim spread = CType(ProgramBehindTheCheck.Member(results, "fpAdvSearch"), Control)
                    ' The user clicks the HP header (column 2), just above its first row.
                    Dim cell = CType(ProgramBehindTheCheck.Invoke(spread, "CellRect", 0, 2), Drawing.Rectangle)
                    ' The point is the middle of column 2, three pixels above its first row, so
                    ' the left click lands on the header rather than on a cell.
                    ProgramBehindTheCheck.RaiseOn(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X + cell.Width \ 2, cell.Y - 3, 0))
                    Application.DoEvents()
                    Dim sheet = spread.GetType.GetProperty("ActiveSheet").GetValue(spread)
                    ' Column 0 holds the names. Sorted by number, 50 < 100 gives Motor 50 first;
                    ' sorted as text, "100" < "50" would put Motor 100 first.
                    For r = 0 To sheet.RowCount - 1
                        order.Add(sheet.Cells(r, 0).Text)
                    Next
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal("", String.Join(" / ", shown))
            Assert.Equal({"Motor 50", "Motor 100"}, order)
        End Using
    End Sub

End Class
