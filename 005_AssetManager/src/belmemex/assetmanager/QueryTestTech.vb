' Turns rows from ADO.NET DataSets into ArrayLists of belmemexTechSummaryAttribs, one object per
' row, with the column values copied onto fields of the same name. get_belmemex_tech_Groups keeps
' one entry per technology class id. The two get_belmemex_as_sect_name_Groups overloads keep one
' entry per section, matched either by name within one class or by id across all tables.
' get_test_name_List returns the ordered tests of one section and class, with button and method
' details read from a component that the caller's UI object supplies. The private contains helper
' does the trimmed duplicate checks for the first function and the first overload.
Namespace belmemex.assetmanager
    Public Class QueryTestTech

        ''' <summary>
        ''' Result order follows first appearance. For example, rows whose class ids run "3", "5",
        ''' "3 " give two entries: the first "3" row and the "5" row, because contains trims before
        ''' comparing. Every table in the set must carry each column read below, or the row indexer
        ''' throws.
        ''' </summary>
        Public Function get_belmemex_tech_Groups(ByVal myDataSet As DataSet) As ArrayList
            Dim myDataRow As DataRow
            Dim myDataTable As DataTable
            Dim belmemexTechAttributesColl As New ArrayList

            Dim belmemexTechGroupAttributesColl As New ArrayList

            Dim belmemexTechGroupColl As New ArrayList
            ' First pass: flatten every row of every table into a single list, keeping duplicates.
            For Each myDataTable In myDataSet.Tables
                For Each myDataRow In myDataTable.Rows
                    Dim belmemexTechSummaryAttributes = New belmemexTechSummaryAttribs
                    belmemexTechSummaryAttributes.belmemex_as_sect_id = myDataRow("belmemex_as_sect_id")
                    belmemexTechSummaryAttributes.belmemex_tech_class_id = myDataRow("belmemex_tech_class_id")
                    belmemexTechSummaryAttributes.belmemex_class_name = myDataRow("belmemex_class_name")
                    belmemexTechSummaryAttributes.belmemex_as_sect_name = myDataRow("belmemex_as_sect_name")
                    belmemexTechSummaryAttributes.test_type_id = myDataRow("test_type_id")
                    belmemexTechSummaryAttributes.test_name = myDataRow("test_name")
                    belmemexTechSummaryAttributes.test_ordering_seq = myDataRow("test_ordering_seq")
                    belmemexTechSummaryAttributes.belmemex_class_name = myDataRow("belmemex_class_name")
                    belmemexTechAttributesColl.Add(belmemexTechSummaryAttributes)
                Next myDataRow
            Next myDataTable

            ' Second pass: keep only the first object for each trimmed class id.
            For iCount = 0 To belmemexTechAttributesColl.Count - 1
                Dim tempBelmemexTechAttribute As belmemexTechSummaryAttribs
                tempBelmemexTechAttribute = belmemexTechAttributesColl.Item(iCount)
                If Not contains(belmemexTechGroupAttributesColl, "belmemex_tech_class_id", tempBelmemexTechAttribute.belmemex_tech_class_id) Then
                    belmemexTechGroupAttributesColl.Add(tempBelmemexTechAttribute)
                End If

            Next iCount

            Dim tempBelmemexTechFieldAttributes As belmemexTechSummaryAttribs = Nothing
            ' Fills the result with Nothing placeholders up to the deduplicated count. The
            ' ArrayList indexer assignment below only works for indexes below Count, so without
            ' this fill that loop would throw.
            For iCount = 1 To belmemexTechGroupAttributesColl.Count
                belmemexTechGroupColl.Add(tempBelmemexTechFieldAttributes)
            Next iCount

            For iCount = 0 To belmemexTechGroupAttributesColl.Count - 1
                Dim belmemexTechGroupAttributes As belmemexTechSummaryAttribs
                belmemexTechGroupAttributes = belmemexTechGroupAttributesColl.Item(iCount)
                belmemexTechGroupColl.Item(iCount) = belmemexTechGroupAttributes

            Next iCount

            For iCount = 0 To belmemexTechGroupColl.Count - 1
                Dim belmemexTechGroupAttributes As belmemexTechSummaryAttribs
                belmemexTechGroupAttributes = belmemexTechGroupColl.Item(iCount)
            Next iCount

            Return belmemexTechGroupColl

        End Function

        ''' <summary>
        ''' Reads only the first table of asset_sections_dataset. It keeps rows whose class id
        ''' matches the argument, and then only the first row for each trimmed section name, so the
        ''' result holds distinct section names in row order.
        ''' </summary>
        Public Function get_belmemex_as_sect_name_Groups(ByVal belmemex_as_sect_dataset As DataSet, ByVal asset_sections_dataset As DataSet, ByVal belmemex_tech_class_id As String) As ArrayList
            Dim myDataRow As DataRow

            Dim belmemexTechSectionAttributesColl As ArrayList = New ArrayList
            ' The class id is placed inside quotes, so the DataTable filter compares it as text
            ' against the column.
            Dim select_condition As String = "belmemex_tech_class_id='" & belmemex_tech_class_id & "'"
            Dim graph_rows_of_data As DataRow() = asset_sections_dataset.Tables.Item(0).Select(select_condition)

            For Each myDataRow In graph_rows_of_data
                If Not contains(belmemexTechSectionAttributesColl, "belmemex_as_sect_name", myDataRow("belmemex_as_sect_name")) Then

                    Dim belmemexTechSectionAttributes = New belmemexTechSummaryAttribs
                    belmemexTechSectionAttributes.belmemex_as_sect_id = myDataRow("belmemex_as_sect_id")
                    belmemexTechSectionAttributes.belmemex_tech_class_id = myDataRow("belmemex_tech_class_id")
                    belmemexTechSectionAttributes.belmemex_class_name = myDataRow("belmemex_class_name")
                    belmemexTechSectionAttributes.belmemex_as_sect_name = myDataRow("belmemex_as_sect_name")
                    ' A row counts as drive-enabled only when its trimmed drive_enabled text is
                    ' exactly "1". Other values, such as "0", "true" or a DBNull (whose ToString
                    ' is empty), give False.
                    If myDataRow.Item("drive_enabled").ToString.Trim = "1" Then
                        belmemexTechSectionAttributes.driveEnabled = True
                    Else
                        belmemexTechSectionAttributes.driveEnabled = False
                    End If
                    belmemexTechSectionAttributesColl.Add(belmemexTechSectionAttributes)
                End If

            Next

            Return belmemexTechSectionAttributesColl

        End Function


        ''' <summary>
        ''' Unlike the overload above, this one filters no class and scans every table. It drops a
        ''' row when its trimmed belmemex_as_sect_id already appears in the list, and it copies the
        ''' test columns too. That leaves one entry per section id, taken from its first row.
        ''' </summary>
        Public Function get_belmemex_as_sect_name_Groups(ByVal myDataSet As DataSet) As ArrayList
            Dim myDataRow As DataRow
            Dim myDataTable As DataTable

            Dim belmemexTechSectionAttributesColl As ArrayList = New ArrayList
            For Each myDataTable In myDataSet.Tables
                For Each myDataRow In myDataTable.Rows
                    Dim bAdd As Boolean = True
                    ' The scan does not stop at a match; bAdd only changes from True to False, so
                    ' the result is the same either way.
                    For Each tempBelmemexTechSectionAttributes As belmemexTechSummaryAttribs In belmemexTechSectionAttributesColl
                        If tempBelmemexTechSectionAttributes.belmemex_as_sect_id.Trim = myDataRow.Item("belmemex_as_sect_id").ToString.Trim Then
                            bAdd = False
                        End If
                    Next
                    If bAdd = True Then
                        Dim belmemexTechSectionAttributes = New belmemexTechSummaryAttribs
                        belmemexTechSectionAttributes.belmemex_as_sect_id = myDataRow("belmemex_as_sect_id")
                        belmemexTechSectionAttributes.belmemex_tech_class_id = myDataRow("belmemex_tech_class_id")
                        belmemexTechSectionAttributes.belmemex_class_name = myDataRow("belmemex_class_name")
                        belmemexTechSectionAttributes.belmemex_as_sect_name = myDataRow("belmemex_as_sect_name")
                        belmemexTechSectionAttributes.test_type_id = myDataRow("test_type_id")
                        belmemexTechSectionAttributes.test_name = myDataRow("test_name")
                        belmemexTechSectionAttributes.test_ordering_seq = myDataRow("test_ordering_seq")
                        belmemexTechSectionAttributes.belmemex_class_name = myDataRow("belmemex_class_name")
                        belmemexTechSectionAttributesColl.Add(belmemexTechSectionAttributes)
                    End If
                Next myDataRow
            Next myDataTable

            Return belmemexTechSectionAttributesColl

        End Function


        ''' <summary>
        ''' Only the two strType values handled below search the list; any other value falls through
        ''' and returns False. Both sides are trimmed, so "A " matches "A".
        ''' </summary>
        Private Function contains(ByVal array As ArrayList, ByVal strType As String, ByVal str As String) As Boolean

            Select Case strType
                Case "belmemex_tech_class_id"
                    For Each attribs As belmemexTechSummaryAttribs In array
                        If attribs.belmemex_tech_class_id.Trim = str.Trim Then Return True
                    Next
                Case "belmemex_as_sect_name"
                    For Each attribs As belmemexTechSummaryAttribs In array
                        If attribs.belmemex_as_sect_name.Trim = str.Trim Then Return True
                    Next
            End Select

            Return False

        End Function

        ''' <summary>
        ''' Each table is filtered on its own and sorted by test_ordering_seq ascending, and the
        ''' per-table results are joined in table order. The sort is therefore only guaranteed
        ''' within a single table.
        ''' </summary>
        Public Function get_test_name_List(belmemex_as_sect_dataset As DataSet, ByVal belmemex_as_sect_id As Integer, ByVal belmemex_tech_class_id As Integer, ByRef ui_object As Object) As ArrayList
            Dim belmemexTechSectionAttrColl As New ArrayList
            Dim belmemexTechSectionTestColl As New ArrayList
            For Each myDataTable As DataTable In belmemex_as_sect_dataset.Tables
                Dim tempRows() As DataRow
                ' Both ids are written into the filter without quotes, so the columns are compared
                ' as numbers.
                tempRows = myDataTable.Select("belmemex_as_sect_id=" & belmemex_as_sect_id & " and belmemex_tech_class_id=" & belmemex_tech_class_id, "test_ordering_seq asc")
                For Each myDataRow As DataRow In tempRows
                    Dim belmemexTechSectionAttributes = New belmemexTechSummaryAttribs
                    belmemexTechSectionAttributes.belmemex_as_sect_id = myDataRow("belmemex_as_sect_id")
                    belmemexTechSectionAttributes.belmemex_tech_class_id = myDataRow("belmemex_tech_class_id")
                    belmemexTechSectionAttributes.belmemex_class_name = myDataRow("belmemex_class_name")
                    belmemexTechSectionAttributes.belmemex_as_sect_name = myDataRow("belmemex_as_sect_name")
                    belmemexTechSectionAttributes.test_type_id = myDataRow("test_type_id")
                    belmemexTechSectionAttributes.test_name = myDataRow("test_name")
                    belmemexTechSectionAttributes.test_ordering_seq = myDataRow("test_ordering_seq")
                    belmemexTechSectionAttributes.belmemex_class_name = myDataRow("belmemex_class_name")
                    ' ui_object is typed Object, so getComponentRef and the calls on its result
                    ' are bound at run time. A missing member only fails when it is called.
                    Dim reference = ui_object.getComponentRef(belmemexTechSectionAttributes.belmemex_tech_class_id)
                    ' When no component is returned, the four button and method fields are not set
                    ' here and keep whatever the new object starts with.
                    If reference IsNot Nothing Then
                        ' The configuration is loaded again for every row, and always before the
                        ' enabled flags and method names are queried.
                        reference.loadConfigEmaxXml()
                        belmemexTechSectionAttributes.dataButtonSelected = reference.isDataEnabled(belmemexTechSectionAttributes.test_type_id)
                        belmemexTechSectionAttributes.dataMethodCall = reference.getMethodName("Data", belmemexTechSectionAttributes.test_type_id)
                        belmemexTechSectionAttributes.testSelectionButtonSelected = reference.isTestEnabled(belmemexTechSectionAttributes.test_type_id)
                        belmemexTechSectionAttributes.testSelectionMethodCall = reference.getMethodName("Test", belmemexTechSectionAttributes.test_type_id)
                        ' For test type 99, the component's answers are replaced: the data button
                        ' is turned off and has no method, and the test button is turned on and
                        ' calls "showmceautotest".
                        If belmemexTechSectionAttributes.test_type_id = 99 Then
                            belmemexTechSectionAttributes.dataButtonSelected = False
                            belmemexTechSectionAttributes.dataMethodCall = Nothing
                            belmemexTechSectionAttributes.testSelectionButtonSelected = True
                            belmemexTechSectionAttributes.testSelectionMethodCall = "showmceautotest"
                        End If
                    End If
                    belmemexTechSectionTestColl.Add(belmemexTechSectionAttributes)
                Next myDataRow
            Next
            Return belmemexTechSectionTestColl

        End Function


    End Class

End Namespace
