' Stores up to six form layouts in the agent preferences' layout table and reads them back as
' copies. Save copies ten named columns from each non-null slot of the given array into new table
' rows, swaps them in, accepts changes, then asks uiRef to persist its preferences. Load copies
' every stored row into new rows that are never added to the table. Both methods reach the
' preferences late-bound through uiRef, which must expose AgentPreferences, and also
' SavePreferences for Save.
Imports Emax.belmemex.entities

Public Class UserSelectedEmaxForms

    Public Shared Sub Save(ByRef uiRef As Object, formArrayLayout As DataRow())
        Try
            Dim pp As AgentPreferences = uiRef.AgentPreferences
            ' New rows are built first and the table is cleared afterwards, so each save
            ' replaces the stored layouts instead of adding to them.
            Dim newRows As New List(Of AgentPreferences.EmaxAutoTestResultsFormLayoutRow)
            ' Only slots 0 to 5 are read. A shorter array throws, and the table is left unchanged,
            ' because it is cleared only after this loop.
            For i = 0 To 5
                ' Empty slots are skipped, so later rows keep their slot order.
                If formArrayLayout(i) IsNot Nothing Then
                    Dim nr = pp.EmaxAutoTestResultsFormLayout.NewEmaxAutoTestResultsFormLayoutRow
                    With nr
                        ' Values are converted late-bound. A DBNull or mismatched value throws and
                        ' aborts the whole save.
                        .ButtonName = formArrayLayout(i)("ButtonName")
                        .FullTitle = formArrayLayout(i)("FullTitle")
                        .Mode = formArrayLayout(i)("Mode")
                        .Name = formArrayLayout(i)("Name")
                        .Rank = formArrayLayout(i)("Rank")
                        .ShortTitle = formArrayLayout(i)("ShortTitle")
                        .TestDisplayName = formArrayLayout(i)("TestDisplayName")
                        .TestTypeId = formArrayLayout(i)("TestTypeId")
                        ._Interface = formArrayLayout(i)("Interface")
                        .ReportTypeId = formArrayLayout(i)("ReportTypeId")
                    End With
                    newRows.Add(nr)
                Else

                End If
            Next
            pp.EmaxAutoTestResultsFormLayout.Rows.Clear()
            For Each r In newRows
                pp.EmaxAutoTestResultsFormLayout.Rows.Add(r)
            Next
            pp.AcceptChanges()
            uiRef.SavePreferences()
        Catch ex As Exception
            ' The error is shown but not rethrown, so the caller cannot tell that the save failed.
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Shared Function Load(ByRef uiRef As Object) As AgentPreferences.EmaxAutoTestResultsFormLayoutRow()
        Try
            Dim pp As AgentPreferences = uiRef.AgentPreferences
            ' Select with no filter returns every row in the layout table.
            Dim drr = CType(pp.EmaxAutoTestResultsFormLayout.Select, AgentPreferences.EmaxAutoTestResultsFormLayoutRow())
            ' When there are no rows, the upper bound is -1 and the array is empty, but Nothing is
            ' returned instead.
            Dim al(drr.Length - 1) As AgentPreferences.EmaxAutoTestResultsFormLayoutRow
            If drr.Length > 0 Then
                For i = 0 To drr.Length - 1
                    ' The new row has the table's schema but is not added to it, so editing the
                    ' returned rows leaves the stored preferences untouched.
                    al(i) = pp.EmaxAutoTestResultsFormLayout.NewEmaxAutoTestResultsFormLayoutRow
                    With al(i)
                        .ButtonName = drr(i)("ButtonName")
                        .FullTitle = drr(i)("FullTitle")
                        .Mode = drr(i)("Mode")
                        .Name = drr(i)("Name")
                        .Rank = drr(i)("Rank")
                        .ShortTitle = drr(i)("ShortTitle")
                        .TestDisplayName = drr(i)("TestDisplayName")
                        .TestTypeId = drr(i)("TestTypeId")
                        ._Interface = drr(i)("Interface")
                        .ReportTypeId = drr(i)("ReportTypeId")
                    End With
                Next
                Return al
            Else

            End If
            Return Nothing
        Catch ex As Exception
            ' A failure also returns Nothing, so it looks the same as an empty table.
            Return Nothing
        End Try
    End Function

End Class
