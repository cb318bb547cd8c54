Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Namespace belmemex.util

    ''' <summary>Whether a row waits to be sent (lc_IsPending): yes, or neither sent nor waiting.</summary>
    Public Enum LCIsPending
        NEITHER = 0
        YES = 1
    End Enum

    ''' <summary>The same flag under the name the nameplate forms use.</summary>
    Public Enum IsPending
        NO = 0
        YES = 1
    End Enum

    ''' <summary>The selection modes of the asset lists.</summary>
    Public Enum enumarationSelectionMode
        single_selection = 0
        multi_selection = 1
    End Enum

    ''' <summary>The actions recorded in a segment's PdMAEYE history (ipm_history_changes names the same codes).</summary>
    Public Enum EAMHistoryActionCodes
        INSERT = 1
        REMOVED = 2
    End Enum

    Public Enum ipm_history_changes
        eam_inserted = 1
        eam_removed = 2
    End Enum

    ''' <summary>Technology types by belmemex_tech_type_id.</summary>
    Public Enum belmemexTechTypeEnum
        rULM = 3
        rVib = 4
    End Enum

    Public Enum expectedReturnFormatEnum
        DATETIMESECSString = 0
    End Enum

    Public Enum BelmemexDateTimeFormatEnum
        LOCAL = 0
        GMT = 1
    End Enum

    Public Enum appMgrModeOptionsEnum
        normal = 0
        userQA = 1
    End Enum

    ''' <summary>System preference values.</summary>
    Public Class syspref
        ''' <summary>SpecialTempDisplay: the unit temperatures are shown in.</summary>
        Public Enum TempUnits
            Fahrenheit = 0
            Celcius = 1
        End Enum
    End Class

    ''' <summary>The navigation components whose layout is kept per user.</summary>
    Public Enum navComponents
        lvModelManagerAM = 0
    End Enum

    ''' <summary>Checks of names the user types for assets, segments and templates.</summary>
    Public Class stringSanitizer
        Private Shared ReadOnly Forbidden As Char() = {"'"c, """"c, "<"c, ">"c, "\"c, "|"c, ";"c}

        ''' <summary>True when the text is not empty and holds none of the characters the database and paths refuse.</summary>
        Public Shared Function IsValidString(ByVal text As String) As Boolean
            If String.IsNullOrWhiteSpace(text) Then Return False
            Return text.IndexOfAny(Forbidden) < 0
        End Function
    End Class

    Public Class DisplayFormatter
        ''' <summary>The asset's name followed by its id in brackets.</summary>
        Public Shared Function AssetNameWithId(ByVal asset_name As String, ByVal asset_id As String) As String
            If String.IsNullOrEmpty(asset_id) Then Return asset_name
            Return String.Format("{0} [{1}]", asset_name, asset_id)
        End Function
    End Class

    Public Class SpreadsheetUtil
        ''' <summary>The rows selected in a sheet, in order (one entry a row).</summary>
        Public Shared Function getFpListSelectedItemsCurrentRows(ByVal sheet As SheetView) As Short()
            Dim rows As New List(Of Short)
            For Each range In sheet.GetSelections()
                Dim first = Math.Max(0, range.Row)
                Dim count = If(range.RowCount <= 0, sheet.RowCount, range.RowCount)
                For r = first To Math.Min(sheet.RowCount - 1, first + count - 1)
                    If Not rows.Contains(CShort(r)) Then rows.Add(CShort(r))
                Next
            Next
            rows.Sort()
            Return rows.ToArray()
        End Function
    End Class

    Public Class UserInputGeneral
        ''' <summary>
        ''' The temperature the user typed, in the test setup's unit (field temp_unit of its first table: 1 °C,
        ''' otherwise °F), checked against the range of that unit; error_message says why it is refused (then 0
        ''' is given back).
        ''' </summary>
        Public Shared Function CheckTemperatureFromUserInput(ByVal text As String, ByRef error_message As String, ByVal test_setup As DataSet, ByVal min_celsius As Single, ByVal max_celsius As Single) As Single
            error_message = ""
            Dim value As Double
            If Not Double.TryParse(text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, value) Then
                error_message = MultiLang.Translate("Please enter a number for the temperature.")
                Return 0
            End If
            Dim is_celsius = True
            Try
                If test_setup IsNot Nothing AndAlso test_setup.Tables.Count > 0 AndAlso test_setup.Tables(0).Columns.Contains("temp_unit") AndAlso test_setup.Tables(0).Rows.Count > 0 Then
                    is_celsius = test_setup.Tables(0).Rows(0)("temp_unit").ToString = "1"
                End If
            Catch ex As Exception
            End Try
            Dim low As Double = min_celsius, high As Double = max_celsius
            If Not is_celsius Then low = General.ConvertCelsiusToFahrenheit(min_celsius) : high = General.ConvertCelsiusToFahrenheit(max_celsius)
            If value < low OrElse value > high Then
                error_message = MultiLang.TranslateFormat("The temperature must be between {0} and {1}.", low, high)
                Return 0
            End If
            Return CSng(value)
        End Function
    End Class

    ''' <summary>
    ''' The grids the parts show an asset's nameplate, model nameplate and test setup in: one row a field
    ''' (its name and its value), read from the first row of the dataset's first table.
    ''' </summary>
    Public Class Spreads

        Public Shared Function CreateNamePlatePanel(ByRef ui As Object, ByVal ds As DataSet, ByVal show_header As Boolean, ByVal read_only As Boolean, ByVal auto_size As Boolean,
                                                    Optional ByVal font As Object = Nothing, Optional ByVal fill As Boolean = False, Optional ByRef asset_summary_panel As Object = Nothing) As Panel
            Dim panel As New Panel With {.Dock = DockStyle.Fill}
            Dim spread = CreateFieldSpread(ds, show_header, read_only)
            If TypeOf font Is Font Then spread.Font = CType(font, Font)
            panel.Controls.Add(spread)
            If auto_size Then SetPreferredRowWidthAndColumnHeight(spread)
            asset_summary_panel = panel
            Return panel
        End Function

        Public Shared Function CreateModelNamePlatePanel(ByRef ui As Object, ByVal ds As DataSet, ByVal show_header As Boolean, ByVal read_only As Boolean, ByVal auto_size As Boolean,
                                                         Optional ByVal font As Object = Nothing) As Panel
            Return CreateNamePlatePanel(ui, ds, show_header, read_only, auto_size, font)
        End Function

        Public Shared Function CreateTestSetupPanel(ByRef ui As Object, ByVal ds As DataSet, ByVal read_only As Boolean, Optional ByVal font As Object = Nothing) As FpSpread
            Dim spread = CreateFieldSpread(ds, True, read_only)
            If TypeOf font Is Font Then spread.Font = CType(font, Font)
            Return spread
        End Function

        ''' <summary>Columns as wide as their texts.</summary>
        Public Shared Sub SetPreferredRowWidthAndColumnHeight(ByVal spread As FpSpread)
            For Each sheet As SheetView In spread.Sheets
                For c = 0 To sheet.ColumnCount - 1
                    sheet.Columns(c).Width = Math.Max(sheet.Columns(c).Width, sheet.Columns(c).GetPreferredWidth())
                Next
            Next
        End Sub

        Public Shared Sub defaultGridSetup(ByVal spread As FpSpread, ByVal mode As OperationMode)
            For Each sheet As SheetView In spread.Sheets
                sheet.OperationMode = mode
                sheet.RowHeaderVisible = False
            Next
        End Sub

        Private Shared Function CreateFieldSpread(ByVal ds As DataSet, ByVal show_header As Boolean, ByVal read_only As Boolean) As FpSpread
            Dim spread As New FpSpread With {.Dock = DockStyle.Fill}
            Dim sheet As New SheetView
            spread.Sheets.Add(sheet)
            sheet.ColumnCount = 2
            sheet.RowHeaderVisible = False
            sheet.ColumnHeaderVisible = show_header
            sheet.ColumnHeader.Cells(0, 0).Value = MultiLang.Translate("Field")
            sheet.ColumnHeader.Cells(0, 1).Value = MultiLang.Translate("Value")
            If read_only Then sheet.OperationMode = OperationMode.ReadOnly
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim table = ds.Tables(0)
                Dim row = table.Rows(0)
                sheet.RowCount = table.Columns.Count
                For i = 0 To table.Columns.Count - 1
                    sheet.Cells(i, 0).Value = MultiLang.Translate(table.Columns(i).ColumnName)
                    sheet.Cells(i, 1).Value = If(row.IsNull(i), "", row(i).ToString)
                    sheet.Cells(i, 1).Tag = table.Columns(i).ColumnName
                Next
            End If
            Return spread
        End Function
    End Class

End Namespace
