' Gives the edit and record pages shared update, insert and delete calls. Each one creates a new
' clsDBGlobals, passes the caller's connection, data and definition datasets and table-and-keys
' array to the matching clsDBGlobals method with a fixed True argument, and lets any exception
' propagate.
Imports System.Data.SqlClient
Namespace PDL
Public Class clsPDSCommon

    ' Checks in the data and update the db
    ' Included on this class instead of the DB classes so they for the use of both the edit and record pages
    Friend Shared Sub editDB(ByVal sql_connection As SqlConnection, _
                             ByRef update_data_dataset As DataSet, _
                             ByRef update_def_dataset As DataSet, _
                             ByRef table_and_keys_list_temp As String(,))
        Try
            ' A fresh clsDBGlobals is built on every call, so these shared methods hold no
            ' instance between calls.
            Dim db_class As New clsDBGlobals
            db_class.UpdateDS(sql_connection, update_data_dataset, update_def_dataset, table_and_keys_list_temp, True)
        Catch ex As Exception
            ' Nothing is handled here, so the calling page must deal with failed updates.
            Throw ex
        End Try

    End Sub

    ' insert into db
    Friend Shared Function insertIntoDB(ByVal sql_connection As SqlConnection, _
                                        ByRef insert_data_dataset As DataSet, _
                                        ByRef insert_def_dataset As DataSet, _
                                        ByRef table_and_keys_list_temp As String(,), _
                                        ByRef foreign_keys_list_temp As String(,), _
                                        Optional ByVal ent_id As String = "", _
                                        Optional ByVal site_id As String = "", _
                                        Optional ByVal r_stat_type_code As String = "1") As Object
        Try
            Dim dbClass As New clsDBGlobals
            ' ent_id and site_id default to empty strings and r_stat_type_code to "1" when
            ' omitted; InsertDS's result comes back untyped as Object.
            Dim sRecord_id As Object = dbClass.InsertDS(sql_connection, insert_data_dataset, insert_def_dataset, table_and_keys_list_temp, foreign_keys_list_temp, True, ent_id, site_id, r_stat_type_code)
            Return sRecord_id
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ' delete entities and dependencies from the DB
    Friend Shared Sub deleteFromDB(ByVal sql_connection As SqlConnection, _
                                   ByRef delete_data_dataset As DataSet, _
                                   ByRef delete_def_dataset As DataSet, _
                                   ByRef table_and_keys_list_temp As String(,))
        Try
            Dim db_class As New clsDBGlobals
            ' Unlike insertIntoDB, no foreign-keys list is passed.
            db_class.DeleteDS(sql_connection, delete_data_dataset, delete_def_dataset, table_and_keys_list_temp, True)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
End Namespace
