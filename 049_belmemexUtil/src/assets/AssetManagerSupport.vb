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

End Namespace
