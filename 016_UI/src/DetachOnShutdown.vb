' Decides at shutdown whether to detach the local database, based on a stored preference: 0
' detaches without asking, 2 asks through a dialog, and any other value does nothing. After a
' successful detach, it reopens the configuration file read by DBCFile, records the database file
' path with attach_on_boot set to 1 for the next startup, and writes the file back. When the
' dialog's remember option is set, the answer replaces the stored preference.
Imports System.Data.SqlClient
Imports ZenroLin.SystemPreferencesDS
Public Class DetachOnShutdown
    Dim _systemPrefsRef As SystemPreferencesDS
    Dim _refObjects As ReferenceObjects

    Public Sub New(ByRef systemPreferencesReferences As SystemPreferencesDS, ByRef refObjects As ReferenceObjects)
        _systemPrefsRef = systemPreferencesReferences
        _refObjects = refObjects
    End Sub
    Public Sub HandleDetach()
        Dim detachOptions = _systemPrefsRef.SystemPrefs(0).DetachDatabaseOnCloseOptions
        Select Case detachOptions
            Case 0
                detachLocalDBOnClosing()
            Case 1
            Case 2
                PromptUserToDetach()

        End Select
    End Sub

    Private Sub PromptUserToDetach()
        Dim shutdownDialog As New ShutdownDialog
        Dim returnRes = shutdownDialog.ShowDialog()
        If returnRes = DialogResult.Yes Then
            detachLocalDBOnClosing()
        End If

        ' Yes stores 0, No stores 1, and any other result stores 2, so the prompt appears again.
        ' AcceptChanges only marks the in-memory row as unchanged.
        If shutdownDialog.RememberSelection Then
            'save userSelect
            If returnRes = DialogResult.Yes Then
                _systemPrefsRef.SystemPrefs(0).DetachDatabaseOnCloseOptions = 0
            ElseIf returnRes = DialogResult.No Then
                _systemPrefsRef.SystemPrefs(0).DetachDatabaseOnCloseOptions = 1
            Else
                _systemPrefsRef.SystemPrefs(0).DetachDatabaseOnCloseOptions = 2
            End If
            _systemPrefsRef.SystemPrefs(0).AcceptChanges()
        End If

    End Sub
    Public Sub detachLocalDBOnClosing()
        Dim sqlInterface As New Global.belmemex.util.SQLSMO_Interface

        sqlInterface.initialize(_refObjects.Pdo.connectToken, False, "-1")
        ' Read before the detach. The path is lower-cased and ".ldf" becomes ".mdf", so a log-file
        ' path turns into the data-file path.
        Dim db_connect_path = sqlInterface.databasePath("MCEGold_Local").ToLower.Replace(".ldf", ".mdf")
        If sqlInterface.detachDB("MCEGold_Local", True) Then
            'save path for startup
            Dim dbcDS As New DataSet
            Dim fullFilePath As String
            ' Running from a folder ending in "bin" finds the file directly under Location;
            ' otherwise it is under the Req subfolder.
            If Application.StartupPath.ToLower.EndsWith("bin") Then
                fullFilePath = IO.Path.Combine(_refObjects.Location, "mcegold.dbc")
            Else
                fullFilePath = IO.Path.Combine(_refObjects.Location, "Req", "mcegold.dbc")
            End If

            Try
                dbcDS = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(fullFilePath)

                ' Errors while loading or writing the file are logged only, and the database stays
                ' detached.
                If dbcDS IsNot Nothing Then
                    addLocalAttachedToDBC(dbcDS, db_connect_path)
                    Dim DBCdataXML = dbcDS.GetXml
                    Global.belmemex.util.General.WriteEncodedXMLFile(DBCdataXML, fullFilePath)
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Creates the local_db_path table with its full_path and attach_on_boot columns if absent,
    ''' ensures one row exists, and overwrites row 0. It changes the passed DataSet in place and
    ''' rethrows after logging; detachLocalDBOnClosing catches the error.
    ''' </summary>
    Public Sub addLocalAttachedToDBC(ByRef dbcDS As DataSet, ByVal fullDBCPath As String)
        Try


            Dim localDBCTable As DataTable
            Dim newDBCRow As DataRow
            If Not dbcDS.Tables.Contains("local_db_path") Then
                localDBCTable = New DataTable("local_db_path")
                Dim tempColumn = New DataColumn("full_path")
                localDBCTable.Columns.Add(tempColumn)

                tempColumn = New DataColumn("attach_on_boot")
                localDBCTable.Columns.Add(tempColumn)
                dbcDS.Tables.Add(localDBCTable)
                dbcDS.AcceptChanges()
            End If
            localDBCTable = dbcDS.Tables("local_db_path")
            If localDBCTable.Rows.Count = 0 Then
                newDBCRow = localDBCTable.NewRow
                localDBCTable.Rows.Add(newDBCRow)
            End If

            localDBCTable.Rows(0)("full_path") = fullDBCPath
            localDBCTable.Rows(0)("attach_on_boot") = 1
            dbcDS.AcceptChanges()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try

    End Sub

End Class
