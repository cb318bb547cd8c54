' Assigns measurement-location GUIDs to the rows of several tables in an import DataSet, using a
' lookup table that maps meas_loc_id to UUID. The lookup table gains a row for each location it
' does not yet hold. A second helper copies one row into another table, matching columns by name.
Imports System.Xml.Schema

Partial Public Class clsImportExport

    Public Sub fillImportDatasetWithMeasLocUUID(ByRef meas_dataset As DataSet, meas_loc_uuid_datatable As DataTable, Optional ByRef import_logging As clsLogging = Nothing)
        ' fill all the other datatables in the meas_dataset with foreign key GUIDs of the measurement locations

        Dim data_tables() As String = {"meas_location", "meas_event", "mevent_num_data", "spa_alarm_reg", "BelmeMex_sp_raw_data", "BelmeMex_spa_peak"}
        Dim fk_column_names() As String = {"UUID", "meas_loc_UUID", "meas_loc_UUID", "meas_loc_UUID", "meas_loc_UUID", "meas_loc_UUID"}
        For i = 0 To data_tables.Length - 1
            Dim meas_data_table = data_tables(i)
            Dim fk_col_name = fk_column_names(i)
            Dim new_fk_column As Boolean = False
            Try
                If meas_dataset.Tables.Contains(meas_data_table) Then
                    If Not meas_dataset.Tables(meas_data_table).Columns.Contains(fk_col_name) Then
                        meas_dataset.Tables(meas_data_table).Columns.Add(fk_col_name, Type.GetType("System.Guid"))
                        If fk_col_name = "meas_loc_UUID" Then
                            new_fk_column = True
                        End If
                    End If
                    For Each row As DataRow In meas_dataset.Tables(meas_data_table).Rows
                        Dim regs() As DataRow
                        ' If the table already carried meas_loc_UUID values, rows match the lookup
                        ' on UUID. If that column was just added and is empty, rows match on
                        ' meas_loc_id instead.
                        If meas_dataset.Tables(meas_data_table).Columns.Contains("meas_loc_UUID") And Not new_fk_column Then
                            regs = meas_loc_uuid_datatable.Select("UUID='" & row("meas_loc_UUID").ToString & "'")
                        Else
                            regs = meas_loc_uuid_datatable.Select("meas_loc_id='" & row("meas_loc_id").ToString & "'")
                        End If
                        If regs.Length > 0 Then
                            row(fk_col_name) = regs(0).Item("UUID").ToString
                        Else
                            ' No match, so a lookup row is added. Later rows and later tables then
                            ' reuse the same GUID: for two meas_event rows with meas_loc_id 7, the
                            ' first creates the GUID and the second finds it.
                            Dim new_uuid_row As DataRow = meas_loc_uuid_datatable.NewRow
                            new_uuid_row.Item("UUID") = System.Guid.NewGuid().ToString
                            If meas_dataset.Tables(meas_data_table).Columns.Contains("meas_loc_UUID") And Not new_fk_column Then
                                new_uuid_row.Item("UUID") = row("meas_loc_UUID").ToString
                            Else
                                new_uuid_row.Item("meas_loc_id") = row("meas_loc_id").ToString
                            End If
                            row(fk_col_name) = new_uuid_row.Item("UUID").ToString
                            meas_loc_uuid_datatable.Rows.Add(new_uuid_row)
                        End If
                    Next
                End If
            Catch ex As Exception
                If import_logging IsNot Nothing Then import_logging.add("ERROR adding MeacsLoc GUID", clsLogging.logType.EXCEPTION, ex)
            End Try
        Next
    End Sub

    Public Function copyRowToDifferentTable(ByRef destination_datatable As DataTable, src_datarow As DataRow) As Boolean
        Dim new_row As DataRow
        Try
            new_row = destination_datatable.NewRow()
            ' Only columns present in both tables are copied; columns only in the destination keep
            ' their defaults.
            For Each col As DataColumn In src_datarow.Table.Columns
                If destination_datatable.Columns.Contains(col.ColumnName) Then
                    new_row(col.ColumnName) = src_datarow(col.ColumnName)
                End If
            Next
            destination_datatable.Rows.Add(new_row)
            Return True
        Catch ex As Exception
            ' On any exception, such as a type or constraint mismatch, the method returns False
            ' and adds no row.
            Return False
        End Try
    End Function

End Class
