' Runs a WinVis-to-SQL database conversion from a progress window, started by the start button or,
' when initialization asks for it, by a one-shot timer after the form loads. startBtn_Click opens
' a log file and a Jet connection to the source .mdb. BeginConversion then backs that database up
' and fills a KeyRefs table with one row per machine, each holding a random id and a new UUID. The
' KeyRefs rows are read back, and runConversion converts each machine through clsconvert, places
' the assets in folders and runs clsDiagnostic. The shared _conversionInProgress flag blocks a
' second start and makes exit ask for confirmation while a run is active.
Imports System.IO
Imports belmemex.util
Public Class frmProgress
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SQL Server connection set by formInitialize; it is handed to clsconvert and clsDiagnostic
    ''' and also used directly to delete assets of failed machines.
    ''' </summary>
    Dim _sqlConnection As SqlClient.SqlConnection
    Dim _newConversion As Boolean
    ''' <summary>
    ''' When True, Load hides the start button and Timer1 starts the conversion without a click.
    ''' </summary>
    Dim _startOnLoad As Boolean
    ''' <summary>
    ''' True from just before the log opens until startBtn_Click's Finally; it guards re-entry and
    ''' the exit confirmation.
    ''' </summary>
    Dim _conversionInProgress As Boolean
    ''' <summary>
    ''' Intitializes the form.
    ''' </summary>
    ''' <param name="sqlConnect">The <see cref="SqlClient.SqlConnection">SqlConnection</see> to use for database access.</param>
    ''' <param name="isNewConversion">Flag indicating whether or not we are doing a new conversion.</param>
    ''' <param name="beginOnLoad">Flag indicating whether or not we should begin conversion on form load.</param>
    Public Sub formInitialize(ByRef sqlConnect As SqlClient.SqlConnection, ByVal isNewConversion As Boolean, ByVal beginOnLoad As Boolean)
        _sqlConnection = sqlConnect
        _newConversion = isNewConversion
        ' Load reads this flag, so calling formInitialize after the form has loaded has no effect
        ' on auto-start.
        _startOnLoad = beginOnLoad
        _conversionInProgress = False
    End Sub
    Private Sub exitBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles exitBtn.Click
        ' If the user answers No, the flag stays True, so the second test skips the shutdown and
        ' the form stays open.
        If _conversionInProgress Then
            If MessageBox.Show(MultiLang.TranslateFormat("A conversion is in progress. Are you sure you want to exit?{0}The converted database will not be usable.", Environment.NewLine), MultiLang.Translate("Conversion In Progress"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                _conversionInProgress = False
            End If
        End If
        If Not _conversionInProgress Then
            ' End stops the application immediately, so the SQL connection is closed before it.
            closeConnections()
            End
        End If
    End Sub
    ''' <summary>
    ''' This Sub does initial setup of AssetKeyReferences in Machine Reference table 
    ''' </summary>
    Private Sub BeginConversion(ByRef dsAccess As DataSet, ByRef AccessOleConnection As OleDb.OleDbConnection, ByRef strSourceDB As String, ByRef strConvDB As String, ByRef ProgressFormInstance As frmProgress)

        Dim keyMessage As String = ""
        Dim bNoErrors As Boolean = True

        Try

            ' The backup folder sits under clsUtil.GetPath() and is created on first use; each run
            ' overwrites the same backup file.
            Dim sOrigLinkDBBackupFolder As String = System.IO.Path.Combine(clsUtil.GetPath(), "backup")
            Dim sOrigLinkDBBackupFile As String = System.IO.Path.Combine(sOrigLinkDBBackupFolder, "ConverBackUp.mdb")

            'set fileinfo object to read attributes (added 08.19.2005)
            Dim fiOrigLinkDB As New System.IO.FileInfo(mGlobal.mGlobal_sOrigDB)

            If Not System.IO.Directory.Exists(sOrigLinkDBBackupFolder) Then
                pjtConvert.clsUtil.CreateNewFolder(sOrigLinkDBBackupFolder)
            End If

            If clsUtil.DoesFileExist(sOrigLinkDBBackupFile) Then
                'Set file attribute to normal to allow file to be overwritten 
                System.IO.File.SetAttributes(sOrigLinkDBBackupFile, IO.FileAttributes.Normal)
            End If

            ' The copy is taken before any KeyRefs DDL runs, because AccessOleConnection points at
            ' this same source database; the backup therefore keeps its state from before KeyRefs
            ' is replaced.
            clsUtil.CopyFileAndSetUsersGroupToFileAndFullControl(mGlobal.mGlobal_sOrigDB, sOrigLinkDBBackupFile, keyMessage)

            ' KeyRefs is rebuilt from scratch on every run, so a restarted conversion discards
            ' earlier keys, UUIDs and asset_converted marks.
            Dim sqlCreateKeyRefs As String = "DROP TABLE KeyRefs"

            clsUtil.ExecuteOleNonQuery(AccessOleConnection, sqlCreateKeyRefs)

            sqlCreateKeyRefs = "CREATE TABLE KeyRefs (keyval varchar(50) NOT NULL, asset_id int NOT NULL, asset_UUID string NOT NULL, motor_type int NOT NULL, asset_converted char(1) , data_converted char(1))"
            clsUtil.ExecuteOleNonQuery(AccessOleConnection, sqlCreateKeyRefs)

            ' The unique index makes keyval distinct, so a second insert with the same keyval is
            ' rejected by the database.
            sqlCreateKeyRefs = "CREATE UNIQUE INDEX keyval ON KeyRefs (keyval)WITH DISALLOW NULL"
            clsUtil.ExecuteOleNonQuery(AccessOleConnection, sqlCreateKeyRefs)

            'sql creates string for Key Refs table
            Dim sSource As String
            ' The machine table is named through the database path in Jet's [path].[table] form,
            ' four keyvals are excluded, and ordering by keyval matches the order in which KeyRefs
            ' is read back later.
            sSource = "Select * from [" & mGlobal_sOrigDB & "].[machine] where keyval not in ('T=AC', 'T=DC', 'T=SYNCH', 'T=WOUND') order by keyval"
            Dim dsdbAccess As OleDb.OleDbDataAdapter
            dsdbAccess = New OleDb.OleDbDataAdapter(sSource, AccessOleConnection)

            'holds the original values from the winvis database
            dsAccess = New DataSet()

            dsdbAccess.Fill(dsAccess, "Machines")

            ProgressFormInstance.lblProgress.Text = MultiLang.Translate("Creating Asset IDs For Machine Reference Table")
            System.Windows.Forms.Application.DoEvents()

            'Initialize the asset id with an arbitrary value
            Dim iNextAssetId As Short = 1

            'set up the progress bar
            With ProgressFormInstance.ProgressBar1
                ' Maximum is the row count and Value runs from 1 upward, so the bar fills on the
                ' last machine; with zero machines the loop body never runs.
                .Maximum = dsAccess.Tables(0).Rows.Count
                .Visible = True
            End With

            Dim oRow As DataRow


            For Each oRow In dsAccess.Tables(0).Rows
                Try

                    System.Windows.Forms.Application.DoEvents()

                    'Update the progress bar
                    ProgressFormInstance.ProgressBar1.Value = iNextAssetId

                    'Update the progress bar
                    ProgressFormInstance.Refresh()

                    With ProgressFormInstance.StatusBar1
                        .Visible = True
                        ' For example, the third of 40 rows shows "Processing 3 out of 40".
                        .Text = MultiLang.TranslateFormat("Please Wait...Processing {0} out of {1}", iNextAssetId, dsAccess.Tables(0).Rows.Count)
                    End With

                    ' The stored asset_id is this random number, not iNextAssetId, which only
                    ' drives the display. In the insert, apostrophes in keyval are doubled for the
                    ' SQL literal, and asset_converted and data_converted stay null until
                    ' runConversion marks the machine.
                    Dim iNextKeyref As Object = clsconvert.Random_number(2000000000)

                    ' creates new assets uuids and ids
                    clsUtil.ExecuteOleNonQuery(AccessOleConnection, "Insert into KeyRefs (keyval, asset_id, asset_UUID, motor_type) values ('" & oRow("KeyVal").ToString().Replace("'", "''") & "', " & iNextKeyref & ", '" & clsconvert.GUIDAsString() & "'," & oRow("mtrtype") & ")")

                    ' The counter advances only after a successful insert, so after a tolerated
                    ' error the next row reuses the same progress value and the bar stops short of
                    ' Maximum.
                    iNextAssetId += 1
                Catch ex As Exception
                    ' Err is filled from the caught exception; these three numbers skip only the
                    ' current row, and any other error leaves the loop and reaches
                    ' startBtn_Click's handler through the outer rethrow.
                    If Err.Number = 3265 Or Err.Number = 58 Or Err.Number = 3704 Then
                        'Item not found in this collection.
                        'File already exists

                    Else
                        Throw ex
                    End If
                End Try
            Next

            ' dsAccess is ByRef, so the caller receives an empty DataSet; startBtn_Click reloads
            ' it from KeyRefs afterwards.
            dsAccess = New DataSet() 'flush the dataset

            ProgressFormInstance.lblProgress.Text = ""

            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' The rethrow passes the exception to startBtn_Click, which logs it and ends the run.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Attaches a UUID to each row in dataset 
    ''' </summary>
    ''' <param name="access_dataset"> <see cref="DataSet"></see> </param>
    Private Sub getAssetUUIDs(ByRef access_dataset As DataSet)

        Dim oRow As DataRow

        For Each oRow In access_dataset.Tables(0).Rows

            Try
                ' A row without an asset_UUID column, or one that rejects the value, is skipped
                ' silently; otherwise each call overwrites any earlier UUID with a fresh one.
                oRow("asset_UUID") = clsconvert.GUIDAsString()
            Catch ex As Exception
            End Try

            System.Windows.Forms.Application.DoEvents()

        Next

    End Sub


    ''' <summary>
    ''' Converts each KeyRefs row in turn. tcount arrives as 1 and numbers the current machine, and
    ''' int1 is the open log's file number, closed here on normal completion. A machine stops at the
    ''' first step that returns False; the catch logs it, deletes its SQL asset, counts it in
    ''' iFailed, and the loop continues with the next machine.
    ''' </summary>
    Private Sub runConversion(ByRef AccessOleConnection As OleDb.OleDbConnection,
                              ByRef dsAccess As DataSet,
                              ByRef oConvert As clsconvert,
                              ByRef tcount As Short,
                              ByRef int1 As Short,
                              ByRef iNoErrors As Short,
                              ByRef bNoErrors As Boolean,
                              ByRef aryNPValues(,) As String)

        Dim str As String = ""
        Dim oRow As DataRow
        Dim iFailed As Short = 0

        For Each oRow In dsAccess.Tables(0).Rows

            Try

                With ProgressBar1
                    .Maximum = dsAccess.Tables(0).Rows.Count
                    .Visible = True
                End With

                ' Because tcount starts at 1, Value equals Maximum on the last row.
                ProgressBar1.Value = tcount

                Me.Refresh()

                With StatusBar1
                    .Visible = True
                    .Text = MultiLang.TranslateFormat("Please Wait...Processing {0} out of {1}", tcount, dsAccess.Tables(0).Rows.Count)
                End With


                ' Clean out our reference table

                clsUtil.ExecuteOleNonQuery(AccessOleConnection, "Delete from conv_ref_mlocs")
                lblProgress.Text = MultiLang.Translate("Inserting Asset")
                lblKeyVal.Text = "Keyval = " & oRow("KeyVal")

                ' This Asset Info procedure only does machines 

                str = ""
                ' str is cleared for each machine and passed to both InsertAsset and
                ' InsertTSCatchUpValues.
                bNoErrors = oConvert.InsertAsset(AccessOleConnection, oRow("KeyVal"), oRow("asset_uuid"), int1, str)

                ' The thrown Exception has the default message, which is what the log line shows
                ' for a step that returned False.
                If (bNoErrors = False) Or (iNoErrors = -1) Then
                    Throw New Exception()
                End If

                lblProgress.Text = MultiLang.Translate("Inserting Asset Numeric Data")

                bNoErrors = oConvert.InsertAsNum(AccessOleConnection, oRow("KeyVal"), oRow("asset_uuid"), int1, aryNPValues)

                If (bNoErrors = False) Or (iNoErrors = -1) Then
                    Throw New Exception()
                End If

                lblProgress.Text = MultiLang.Translate("Inserting missing Test Setup Data")
                bNoErrors = oConvert.InsertTSCatchUpValues(AccessOleConnection, oRow("KeyVal"), oRow("asset_uuid"), int1, str)

                If (bNoErrors = False) Or (iNoErrors = -1) Then
                    Throw New Exception()
                End If

                lblProgress.Text = MultiLang.Translate("Inserting Asset Character Data")

                bNoErrors = oConvert.InsertAsChr(AccessOleConnection, oRow("KeyVal"), oRow("asset_uuid"), int1)

                If (bNoErrors = False) Or (iNoErrors = -1) Then
                    Throw New Exception()
                End If

                lblProgress.Text = MultiLang.Translate("Inserting Measurement Locations")


                ' motor_type comes from KeyRefs, where BeginConversion copied it from the
                ' machine's mtrtype.
                bNoErrors = oConvert.InsertMeasLoc(AccessOleConnection, oRow("KeyVal"), oRow("asset_uuid"), oRow("motor_type"), int1)

                If (bNoErrors = False) Or (iNoErrors = -1) Then
                    Throw New Exception()
                End If

                ' Reached only when all five steps succeeded, so asset_converted = 'Y' marks
                ' exactly the machines that converted.
                clsUtil.ExecuteOleNonQuery(AccessOleConnection, "Update keyrefs set asset_converted = 'Y' where keyval = '" & oRow("KeyVal").ToString().Replace("'", "''") & "'")
            Catch ex As Exception
                iFailed += 1
                PrintLine(int1, MultiLang.Translate("Error During Conversion: ") & oRow("KeyVal").ToString() & " " & ex.Message)
                'Throw exception and delete asset record to prevent fake records 
                Dim sSQLString As String = "Delete from asset where asset_org_site = '" & mGlobal.mGlobal_iSiteCode & "' and UUID = '" & oRow("asset_uuid").ToString().Replace("'", "''") & "'"
                ' The delete matches on this site's code and the machine's UUID, so a partly
                ' inserted asset is removed from the SQL asset table.
                clsUtil.ExecuteNonQuery(_sqlConnection, sSQLString, "")
            End Try

            System.Windows.Forms.Application.DoEvents()

            ' tcount also advances for failed rows, so it counts processed rows; the number of
            ' successes is tcount - 1 - iFailed.
            tcount = tcount + 1

        Next

        'Scan asset table record and attach them to the proper MCE
        bNoErrors = oConvert.getChild(1, "MCE", 1, 1, AccessOleConnection, int1)

        ' A failure here or in InsertLooseMotorFolder throws out of runConversion and skips the
        ' diagnostic and FileClose; startBtn_Click's handler then logs the error and closes the
        ' file.
        If (bNoErrors = False) Or (iNoErrors = -1) Then
            Throw New Exception()
        End If

        'Moving loose Equipment to it's parent level
        bNoErrors = oConvert.InsertLooseMotorFolder(0, 0, AccessOleConnection, int1)

        If (bNoErrors = False) Or (iNoErrors = -1) Then
            Throw New Exception()
        End If

        Label1.Text = MultiLang.Translate("Please Wait...Data Diagnostic In Progress")
        System.Windows.Forms.Application.DoEvents()

        ' The diagnostic receives the same SQL connection, site code and log file number, so its
        ' output goes into the same log.
        Dim oDBDiagnostic As pjtConvert.clsDiagnostic = New clsDiagnostic
        oDBDiagnostic.setdbConn = _sqlConnection
        oDBDiagnostic.setFrmProgress = Me
        oDBDiagnostic.setSiteCode = mGlobal.mGlobal_iSiteCode
        oDBDiagnostic.Setfilenum = int1

        Dim sqlResults As String = ""
        Dim bRet As Boolean
        bRet = oDBDiagnostic.dbDiagnostic(mGlobal.mGlobal_isAllSiteDiagnostic, sqlResults)

        ' Text4 holds the end time, and Text3 holds the start time set by startBtn_Click.
        Text4.Text = Now
        If bRet Then

            'End of conversion
            Me.Text = MultiLang.TranslateFormat("{0} Conversion Terminated Time: {1}", mGlobal.mGlobal_sSiteName, Now)
            exitBtn.Visible = True
            StatusBar1.Text = MultiLang.Translate("Conversion Complete")
            ' tcount is taken to start at 1, so the count shown is tcount - 1 less the failed
            ' machines. With no failures, tcount
            ' = 2 gives "1 Asset Converted" and tcount = 4 gives "3 Assets Converted".
            lblProgress.Text = MultiLang.TranslateFormat("{0} Asset {1} Converted", (tcount - 1 - iFailed), IIf(tcount - iFailed = 2, "", "s"))
            Label1.Text = MultiLang.Translate("Conversion Complete")
        Else
            'End of conversion
            Me.Text = MultiLang.TranslateFormat("{0} Conversion Terminated Time: {1}", mGlobal.mGlobal_sSiteName, Now)
            exitBtn.Visible = True
            StatusBar1.Text = MultiLang.Translate("Conversion Terminated")
            ' For example, with 5 machines and 2 failures tcount ends at 6, which gives a count of
            ' 3, and the plural suffix is used because tcount - iFailed is 4, not 2.
            lblProgress.Text = MultiLang.TranslateFormat("{0} Asset {1} Converted", (tcount - 1 - iFailed), IIf(tcount - iFailed = 2, "", "s"))
            Label1.Text = MultiLang.Translate("Conversion Terminated")

            ' sqlResults is logged only on this branch, where the diagnostic reported a problem.
            PrintLine(int1, MultiLang.Translate("Error During Conversion: ") & sqlResults)

            MessageBox.Show(MultiLang.Translate("Database conversion encountered a problem. Please restart conversion."), MultiLang.Translate("Database Conversion"), MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End If

        ' The log is closed after either diagnostic outcome; when an exception cuts the run short,
        ' startBtn_Click's catch closes it instead.
        FileClose(int1)

    End Sub

    Private Sub closeConnections()
        ' Errors while closing are ignored; after a successful close the field is cleared, so a
        ' repeat call does nothing.
        If (Not _sqlConnection Is Nothing) Then
            Try
                If (_sqlConnection.State = ConnectionState.Open) Then
                    _sqlConnection.Close()
                End If
                _sqlConnection = Nothing
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub frmProgress_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Text1.Text = mGlobal.mGlobal_sOrigDB
        Label1.Text = MultiLang.Translate("Winvis Conversion")
        startBtn.Select()
        ' Starting through Timer1 lets Load return and the form appear before the long conversion
        ' runs on the UI thread.
        If _startOnLoad Then
            startBtn.Visible = False
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' The conversion driver: opens the WinVis database (mGlobal_sOrigDB, chosen on frmSite, or asked for here),
    ''' builds its KeyRefs rows, converts each machine and runs the data diagnostic.
    ''' </summary>
    Private Sub startBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles startBtn.Click
        ' DoEvents inside the conversion can dispatch another click or timer tick, and this check
        ' keeps a second run from starting inside the first.
        If _conversionInProgress Then Return
        Dim AccessOleConnection As OleDb.OleDbConnection = Nothing
        Dim dsAccess As New DataSet
        Dim oConvert As New clsconvert
        Dim tcount As Short = 1
        ' The file number used by FileOpen, PrintLine and FileClose for the log, shared with
        ' runConversion and clsDiagnostic.
        Dim int1 As Short = Get_ifilenum()
        Dim iNoErrors As Short = 0
        Dim bNoErrors As Boolean = True
        Dim aryNPValues(,) As String = Nothing

        If String.IsNullOrEmpty(mGlobal.mGlobal_sOrigDB) Then
            Dim db_path As String = ""
            ' If no database is chosen, the method returns before anything is opened or any flag
            ' is set.
            If Not clsUtil.GetConversionDatabase(clsUtil.GetPath(), "Database", "mdb", db_path, Me) Then Return
            mGlobal.mGlobal_sOrigDB = db_path
            Text1.Text = db_path
        End If

        _conversionInProgress = True
        ' Nothing here re-enables the start button, so the form performs one run per display; the
        ' exit button reappears in Finally.
        startBtn.Enabled = False
        exitBtn.Visible = False
        Text3.Text = Now
        Try
            ' runConversion writes to the log by its number and closes it at the end.
            FileOpen(int1, mGlobal.mGlobal_logFilePath, OpenMode.Append)
            ' The Jet 4.0 provider opens the .mdb directly, and KeyRefs and conv_ref_mlocs are
            ' written into that same file.
            AccessOleConnection = New OleDb.OleDbConnection("PROVIDER=Microsoft.Jet.OLEDB.4.0;Data Source=" & mGlobal.mGlobal_sOrigDB)
            AccessOleConnection.Open()

            oConvert.set_sqlConnection = _sqlConnection
            oConvert.set_progressFormInstance(Me)
            oConvert.CallingForm = Me
            ' oConvert is configured once and reused for every machine in runConversion.
            oConvert.initilizeGlobalSegmentDataTable()

            BeginConversion(dsAccess, AccessOleConnection, mGlobal.mGlobal_sOrigDB, mGlobal.mGlobal_sOrigDB, Me)

            ' The machines BeginConversion gave keys to, with their motor types and the asset UUIDs their folders' placements read back.
            Dim keyRefs As New OleDb.OleDbDataAdapter("Select keyval, asset_UUID, motor_type from KeyRefs order by keyval", AccessOleConnection)
            dsAccess = New DataSet
            keyRefs.Fill(dsAccess, "KeyRefs")

            runConversion(AccessOleConnection, dsAccess, oConvert, tcount, int1, iNoErrors, bNoErrors, aryNPValues)
        Catch ex As Exception
            Label1.Text = MultiLang.Translate("Conversion Terminated")
            StatusBar1.Text = MultiLang.Translate("Conversion Terminated")
            ' The inner Try covers the case where the log was never opened because FileOpen
            ' failed; errors here are ignored so the warning still appears.
            Try
                PrintLine(int1, MultiLang.Translate("Error During Conversion: ") & ex.Message)
                FileClose(int1)
            Catch
            End Try
            MessageBox.Show(MultiLang.Translate("Database conversion encountered a problem. Please restart conversion."), MultiLang.Translate("Database Conversion"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' The connection is still Nothing if the failure happened before it was created.
            If AccessOleConnection IsNot Nothing Then
                Try
                    AccessOleConnection.Close()
                Catch
                End Try
            End If
            ' The flag is reset in Finally, so exit closes without a confirmation after both
            ' success and failure.
            _conversionInProgress = False
            exitBtn.Visible = True
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped first so it fires only once.
        Timer1.Stop()
        Call startBtn_Click(New Object, New System.EventArgs)
    End Sub

End Class
