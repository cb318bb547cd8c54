Imports belmemex.util
Imports System.Data.SqlClient

''' <summary>
''' Maintenance screen that scans for measurement values stored as NaN, records the matching test,
''' measurement and spectrum rows in _resultsDS, and deletes them on request. All work runs on the
''' UI thread and stays responsive through Application.DoEvents, which is also how pause and cancel
''' reach the loops.
''' </summary>
Public Class FormDiagnostics

    '-------------------------------------------------------------------------------------------------------------------------
    'Variables
    '-------------------------------------------------------------------------------------------------------------------------

    'Form handles
    Public MyParent As Object
    ''' <summary>
    ''' MyParent and MainForm are late-bound Objects. MainForm must expose inProcess and Cursor.
    ''' </summary>
    Public MainForm As Object

    Private _validConnection As Boolean

    '-------------------------------------------------------------------------------------------------------------------------
    'Connection variables
    '-------------------------------------------------------------------------------------------------------------------------

    'The global SQL ConnectionToken
    Private _globalConnectionToken As ConnectionToken

    'Used to determine if we connect using the Client or Application connection strings
    Private _applicationMode As AppMode

    '-------------------------------------------------------------------------------------------------------------------------
    'Control variables
    '-------------------------------------------------------------------------------------------------------------------------

    'Resultset dataset : Holds information on all corrupt assets found
    Private _resultsDS As DataSet

    'Holds a count of corrupt assets
    Private _indexCount As Integer

    'Boolean value to check if the scan is completed or remains incomplete.
    Private _testCompleted As Boolean

    'Boolean value to detect if the operation is currently paused
    Private _pause As Boolean

    'Boolean value to detect if the operation is currently being cancelled
    Private _cancel As Boolean

    '-------------------------------------------------------------------------------------------------------------------------
    'Data tables used for the temporary storage of data
    '-------------------------------------------------------------------------------------------------------------------------

    Private _testTableName As String = "dsBELMEMEXTestEvent"
    ''' <summary>
    ''' These names key the tables in _resultsDS. extractTableToSet creates the tables and
    ''' deleteSequence looks them up by the same names.
    ''' </summary>
    Private _measTableName As String = "dsMeasEvent"
    Private _spaTableName As String = "dsBELMEMEXSpaPeak"

    '-------------------------------------------------------------------------------------------------------------------------
    'SQL-SMO variables
    '-------------------------------------------------------------------------------------------------------------------------

    'The local variable that stores details for the Local server
    Private _localSRV As SQLSMO_Interface

    '-------------------------------------------------------------------------------------------------------------------------
    'Properties
    '-------------------------------------------------------------------------------------------------------------------------

    Public ReadOnly Property validConnection As Boolean
        Get
            Return _validConnection
        End Get
    End Property


    '-------------------------------------------------------------------------------------------------------------------------
    'Module/Sub/Function Procedures - Public
    '-------------------------------------------------------------------------------------------------------------------------

    'This subroutine performs some clean up and data reset tasks before returning control to the parent form.
    'Dispoal of resources have to be handled from the calling Main Form
    Public Sub Back()

        ' The scan runs on the UI thread and pumps messages with DoEvents, so this call can arrive
        ' while a scan is running. It is ignored until _testCompleted is set again.
        If _testCompleted Then

            ' In DualMode the parent is reinitialised with the connection token; other modes only
            ' refresh it.
            If _applicationMode = AppMode.DualMode Then

                MyParent.formInitialize(_globalConnectionToken)
            Else
                MyParent.formRefresh(_applicationMode)

            End If

            If doesAppModeReqSMO(_applicationMode) Then
                _localSRV.closeConnection()
                _localSRV = Nothing
            End If

            Call ClassEvents.Back(Me.MainForm, Me.MyParent)
            Close()
            MyBase.Dispose()
        Else
            'In progress

        End If

    End Sub

    Public Sub CloseForm()

        ' Same guard as Back: nothing is closed while a scan is running.
        If _testCompleted Then

            If doesAppModeReqSMO(_applicationMode) Then
                _localSRV.closeConnection()
                _localSRV = Nothing
            End If

            'this closes out all the forms and disposes the main forms references
            MyParent.CloseForm()

            MyParent = Nothing
            MainForm = Nothing
            Close()
            MyBase.Dispose()

        Else
            'In progress

        End If

    End Sub

    'This sub shows the hand cursor when the mouse enters a button
    Private Sub runScanPB_MouseEnter(sender As Object, e As EventArgs) Handles runScanBtn.MouseEnter, repairDBBtn.MouseEnter, cancelScanBtn.MouseEnter

        MainForm.Cursor = Cursors.Hand

    End Sub


    'This sub resets the cursor when the mouse leaves a button, showing the wait cursor while a scan is running
    Private Sub runScanPB_MouseLeave(sender As Object, e As EventArgs) Handles runScanBtn.MouseLeave, cancelScanBtn.MouseLeave

        ' During a scan, leaving the run or cancel button restores the wait cursor that MouseEnter
        ' replaced with the hand.
        If _testCompleted Then
            MainForm.Cursor = Cursors.Default
        Else
            MainForm.Cursor = Cursors.WaitCursor
        End If

    End Sub

    'This function resets the cursor back to the original cursor
    Private Sub cleanDBPB_MouseLeave(sender As Object, e As EventArgs) Handles repairDBBtn.MouseLeave

        MainForm.Cursor = Cursors.Default

    End Sub

    'This sub initiates the database diagnostic. The contents have been enclosed in a 'Try-Catch' block and any exception thrown
    'will be handled to display an error message
    Private Sub runScanPB_Click(sender As Object, e As EventArgs) Handles runScanBtn.Click

        Try

            'Set the global inProcess variable to true.
            MainForm.inProcess = True
            'Set the testcomplete variable to false to indicate that the scanning is in progress
            _testCompleted = False

            'Set the repiarDB button to invicible
            repairDBBtn.Visible = False

            'Clear any values in the listbox.
            resultsLB.Items.Clear()

            'Clear the contents of the results dataset
            _resultsDS.Clear()

            'Reset the index counter value to zero
            _indexCount = 0

            'Set the runScanBtn to invisible 
            runScanBtn.Visible = False

            'set the cancelScanBtn to visible
            cancelScanBtn.Visible = True

            'Change the descLabel text to indicate that the cancel button should be clicked
            descLabel.Text = MultiLang.TranslateFormat("Click on the 'Cancel Scan' button to cancel{0}the database scan.", Environment.NewLine)

            'Change the statusLabel text to indicate that the database scan is beginning.
            statusLabel.Text = MultiLang.Translate("Scanning database...")

            'set the pause variable to false
            _pause = False

            'Set the cancel variable to false
            _cancel = False

            ' The cursor is reset after dbDiagnostic returns, and again in the Catch if it throws.
            MainForm.Cursor = Cursors.WaitCursor

            'Start diagnostic of the database
            dbDiagnostic()
            MainForm.Cursor = Cursors.Default

            ' Cancel is checked first because a cancelled scan also ends with _testCompleted True
            ' and may already have counted faulty rows. Those rows stay in _resultsDS until the
            ' next scan clears it.
            If _cancel = False Then
                If _testCompleted And _indexCount > 0 Then
                    repairDBBtn.Visible = True
                    statusLabel.Text = MultiLang.TranslateFormat("Assets with faulty data were found.{0}Click on the 'Repair DB' button to repair the faulty data.", Environment.NewLine)
                Else
                    repairDBBtn.Visible = False
                    runScanBtn.Visible = True
                    statusLabel.Text = MultiLang.Translate("No faulty data was found.")
                    descLabel.Text = MultiLang.TranslateFormat("Click on the 'Scan DB' button to scan{0}the connected database.", Environment.NewLine)
                End If
            Else
                diagnosticPB.Value = 0
                statusLabel.Text = MultiLang.Translate("Scan was cancelled.")
                'Clear any values in the resultsLB list box
                resultsLB.Items.Clear()
                repairDBBtn.Visible = False
                runScanBtn.Visible = True
                descLabel.Text = MultiLang.TranslateFormat("Click on the 'Scan DB' button to scan{0}the connected database.", Environment.NewLine)
            End If



            cancelScanBtn.Visible = False
            MainForm.inProcess = False

        Catch ex As Exception
            statusLabel.Text = MultiLang.Translate("An error occurred : ") & ex.Message
            repairDBBtn.Visible = False
            runScanBtn.Visible = True
            cancelScanBtn.Visible = False
            MainForm.inProcess = False
            MainForm.Cursor = Cursors.Default
        End Try

        Call KillAllConnections(_globalConnectionToken, _applicationMode)
        ' Set after the Try so that a failed or cancelled scan still lets Back and CloseForm act.
        _testCompleted = True

    End Sub

    'Cancels the database diagnostic being run.
    Private Sub cancelScanPB_Click(sender As Object, e As EventArgs) Handles cancelScanBtn.Click

        ' The flag is raised before the dialog opens, so any scan loop that reaches a pause check
        ' while the question is showing waits in a DoEvents loop. On Yes it stays True together
        ' with _cancel, which lets those waits jump to their exit labels. On No both flags are
        ' cleared and the scan carries on.
        _pause = True

        Dim responseDialog As MsgBoxResult
        responseDialog = MessageBox.Show(MultiLang.Translate("Do you wish to cancel the database scan?"),
                                    MultiLang.Translate("Cancel database scan"),
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        ' MessageBox.Show returns a DialogResult. Comparing it with MsgBoxResult.Yes works because
        ' both enumerations give Yes the value 6.
        If responseDialog = MsgBoxResult.Yes Then
            statusLabel.Text = MultiLang.Translate("Canceling scan...")
            _cancel = True
        Else
            _pause = False
            _cancel = False
        End If

    End Sub

    'Repairs the faulty data that was found by the scan
    Private Sub cleanDBPB_Click(sender As Object, e As EventArgs) Handles repairDBBtn.Click

        'Get a database connection
        Dim sql_conn As New SqlConnection
        MainForm.inProcess = True

        Try
            ' The connection opened here is closed on both the success path and the error path below.
            getDBConn(_globalConnectionToken, sql_conn)

            ' Without the test table nothing is deleted, yet the status below still reports the
            ' data as cleared.
            If _resultsDS.Tables.Contains(_testTableName) Then

                statusLabel.Text = MultiLang.Translate("Repairing assets...")
                repairDBBtn.Enabled = False
                MainForm.Cursor = Cursors.WaitCursor

                'Call the deleteSequence function to perform repair
                deleteSequence(sql_conn, _resultsDS, _indexCount)
                MainForm.Cursor = Cursors.Default
                repairDBBtn.Enabled = True
                repairDBBtn.Visible = False
            End If

            runScanBtn.Visible = True
            statusLabel.Text = MultiLang.TranslateFormat("All faulty data has{0}been cleared.", Environment.NewLine)
            'Clear all the contents of the listbox (This holds information on the sites and assets with issues)
            resultsLB.Items.Clear()
            sql_conn.Close()
            sql_conn.Dispose()

        Catch ex As Exception
            MainForm.Cursor = Cursors.Default
            resultsLB.Items.Clear()
            statusLabel.Text = MultiLang.TranslateFormat("An error occurred while trying{0}to clean the database.", Environment.NewLine)
            repairDBBtn.Enabled = True
            repairDBBtn.Visible = False
            runScanBtn.Visible = True
            sql_conn.Close()
            sql_conn.Dispose()

        End Try

        Call KillAllConnections(_globalConnectionToken, _applicationMode)

        MainForm.inProcess = False

    End Sub

    'Initialize the form with the Connection Token and display the default values on the listboxes
    'and placeholders.
    Public Sub formInitialize(ByVal application_mode As belmemex.util.AppMode, ByVal connect_token As ConnectionToken)

        _globalConnectionToken = connect_token
        If doesAppModeReqSMO(application_mode) Then
            _validConnection = testLocalConnection(_globalConnectionToken)
        Else
            _validConnection = testConnNonSMO(_globalConnectionToken)
        End If


        If _validConnection Then

            _applicationMode = application_mode

            'Kill all connections that might be open on the Test Server
            Call KillAllConnections(_globalConnectionToken, _applicationMode)

            descLabel.Text = MultiLang.TranslateFormat("Click on the 'Scan DB' button to scan{0}the connected database.", Environment.NewLine)
            statusLabel.Text = MultiLang.Translate("No diagnostics have been run.")
            resultsGB.Text = MultiLang.Translate("Diagnostics results")
            resultsLabel.Text = MultiLang.Translate("Suspect motors :")
            diagnosticLabel.Text = MultiLang.Translate("Scan progress...")
            scanAssetLabel.Text = ""
            cancelScanBtn.Visible = False
            ' Cancel and repair share the run button's position. The handlers keep only one of the
            ' three buttons visible at a time.
            cancelScanBtn.Location = runScanBtn.Location
            repairDBBtn.Location = runScanBtn.Location
            repairDBBtn.Visible = False

            ' True here lets Back and CloseForm act before any scan has run.
            _testCompleted = True
            ' The dataset is created only on a valid connection and is reused by every later scan,
            ' which clears it rather than replacing it.
            _resultsDS = New DataSet

        Else
            ' _localSRV was assigned by testLocalConnection, so it is released here when the
            ' database check fails.
            If doesAppModeReqSMO(application_mode) Then
                _localSRV.closeConnection()
                _localSRV = Nothing
            End If
        End If

    End Sub

    'This function tests if a non-SMO connection to the server can be made.
    Public Function testConnNonSMO(connect_token As belmemex.util.ConnectionToken) As Boolean
        'Test the connection
        Dim validityCheck As Boolean = False
        Dim sql_connection As New SqlConnection

        Try
            'Set the SQL connection string
            getDBConn(connect_token, sql_connection)
            Dim dbName As String = connect_token.Database

            'Test for version of SQL server
            Dim sql As String = "SELECT  SERVERPROPERTY('productversion')"
            Dim sql_command As New SqlCommand(sql, sql_connection)
            Dim returnValue As Object
            returnValue = sql_command.ExecuteScalar

            Dim sql_select_database As String
            Dim productVersionString As String = returnValue.ToString
            Dim productVersionArray() As String = productVersionString.Split("."c)

            'If version of SQL server is higher than version 8, the master.dbo.sysdatabases was replace with sys.databases
            If CType(productVersionArray(0), Double) > 8 Then
                ' USE master changes the current database of this connection only, and the
                ' connection is closed right after.
                sql_select_database = "USE master SELECT Count(*) FROM sys.databases WHERE [name]=@db_name"
            Else
                sql_select_database = "USE master SELECT Count(*) FROM master.dbo.sysdatabases WHERE [name]=@db_name"
            End If

            sql_command = New SqlCommand(sql_select_database, sql_connection)
            sql_command.Parameters.Add(New SqlParameter("@db_name", dbName))

            returnValue = sql_command.ExecuteScalar


            'If the query retured a 0, this means that the connection was not made
            If returnValue = 0 Then
                validityCheck = False
            Else
                'The connection was made, so we close it and release the connection. The returning conn_sql connection will not be used.
                validityCheck = True
            End If


            sql_connection.Close()

        Catch ex As Exception
            validityCheck = False
            sql_connection.Close()
            sql_connection.Dispose()
        End Try

        Return validityCheck
    End Function

    'This function tests if a SQL-SMO connection to the server can be made.
    Public Function testLocalConnection(connect_token As ConnectionToken) As Boolean
        Dim validityCheck As Boolean = False

        Try
            _localSRV = New SQLSMO_Interface
            _localSRV.initialize(connect_token)


            ' _localSRV stays open after the check. KillAllConnections uses it, and Back and
            ' CloseForm close it.
            _localSRV.IsDBAttached(connect_token.Database, validityCheck)

        Catch ex As Exception
            validityCheck = False
        End Try

        Return validityCheck

    End Function

    'This sub opens a connection to the database
    Private Sub getDBConn(connect_token As ConnectionToken, ByRef sql_conn As SqlConnection)

        ' Opens the connection; closing and disposing it is left to the caller.
        Try
            'Set the SQL connection string
            sql_conn.ConnectionString = connect_token.GetSqlAuthenticationConnectionString()

            'Open database connection
            sql_conn.Open()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    'This sub will perform ad hoc querying of the database
    Public Function getData(ByRef sql_conn As SqlConnection, sql_stmt As String, ByRef return_dataset As DataSet) As Boolean
        'Database access objects
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        'Get the SQL statement
        Dim vsSQL As String = sql_stmt

        ' The caller's dataset variable is replaced with a new DataSet, so a Clear made on it
        ' beforehand acts on the old instance. The result table is named ReturnData, and callers
        ' read it as Tables(0).
        Try

            'Flush previous values in the dataset and then instantiate the dataset to hold the returned values
            return_dataset = New DataSet

            'Assign the SQL statement to the command object
            sql_command.CommandText = vsSQL
            sql_command.CommandType = CommandType.Text

            'Assign the connection to the command object
            sql_command.Connection = sql_conn

            'Assign the command object to the adapter's select command
            sql_adapter.SelectCommand = sql_command

            'Fill the dataset using the adapter.
            sql_adapter.Fill(return_dataset, "ReturnData")

            sql_command.Dispose()
            sql_adapter.Dispose()

            ' DoEvents lets repainting and clicks on the cancel button run between queries, since
            ' the scan runs on the UI thread.
            Application.DoEvents()

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    'This function queries the database with the given parameters
    Private Function getDataWithParams(ByRef sql_conn As SqlConnection, sql_stmt As String, ByRef return_dataset As DataSet, ByVal ParamArray sql_params() As SqlParameter) As Boolean
        'Database access objects
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        'Flush previous values in the dataset and then instantiate the dataset to hold the returned values
        return_dataset = New DataSet

        'Assign the SQL statement, its parameters and the connection to the command object
        sql_command.CommandText = sql_stmt
        sql_command.CommandType = CommandType.Text
        ' An SqlParameter can belong to only one command's collection, so callers build new
        ' parameters for every call.
        sql_command.Parameters.AddRange(sql_params)
        sql_command.Connection = sql_conn

        'Fill the dataset using the adapter.
        sql_adapter.SelectCommand = sql_command
        sql_adapter.Fill(return_dataset, "ReturnData")

        sql_command.Dispose()
        sql_adapter.Dispose()

        Application.DoEvents()

        Return True
    End Function


    'This function performs a diagnostic on the connected database
    Private Sub dbDiagnostic()

        Dim sql_conn As New SqlConnection
        getDBConn(_globalConnectionToken, sql_conn)

        Try
            'Create new datasets for each table
            Dim tempDataset As New DataSet
            Dim resultsDS As New DataSet

            'Get the list of sites
            Dim sql_statement As String = "Select site_code, user_tag_ident FROM Site"
            getData(sql_conn, sql_statement, resultsDS)

            ' With no sites, or no assets below, the scan stops with _indexCount still 0, so the
            ' repair button stays hidden.
            If resultsDS.Tables(0).Rows.Count = 0 Then
                statusLabel.Text = MultiLang.Translate("There were no sites attached to this database.")
                _testCompleted = True
                sql_conn.Close()
                sql_conn.Dispose()
                Exit Sub
            End If

            Dim assetCountDS As New DataSet
            sql_statement = "SELECT COUNT(asset_uuid) AS AssetCount FROM asset"
            getData(sql_conn, sql_statement, assetCountDS)

            ' The count comes back as an Object and is compared late-bound.
            If assetCountDS.Tables(0).Rows(0).Item("AssetCount") = 0 Then
                statusLabel.Text = MultiLang.Translate("There were no assets attached to this database.")
                _testCompleted = True
                sql_conn.Close()
                sql_conn.Dispose()
                Exit Sub
            End If

            Dim assetCount As Integer = assetCountDS.Tables(0).Rows(0).Item("AssetCount")

            Dim row_dataview As DataRow

            'Initiate a temporary dataset
            Dim returnDS As New DataSet
            Dim i As Integer = 0
            Dim siteCount As Integer = resultsDS.Tables(0).Rows.Count
            Dim indexCount As Integer = 0

            'Loop through a list of sites base on resultsDS ...
            For Each row_dataview In resultsDS.Tables(0).Rows
                ' Every DoEvents in the scan is a point where the cancel button's click handler
                ' can run and change _pause and _cancel.
                Application.DoEvents()

                'Set the label to indicate the site being scanned.
                resultsGB.Text = MultiLang.TranslateFormat("Scanning Site ({0} of {1}) : {2}", (i + 1), siteCount, row_dataview.Item("user_tag_ident"))
                'Handle the pausing of the system if the pause variable is set to True
                If _pause = True Then
                    ' Busy wait that keeps pumping messages until the dialog clears _pause or
                    ' _cancel is set.
                    Do Until _pause = False
                        Application.DoEvents()

                        If _cancel = True Then
                            ' Skips the remaining sites. The code at stopAllDiagnostic still
                            ' closes the connection, stores the partial count and marks the scan
                            ' as completed.
                            GoTo stopAllDiagnostic
                        End If

                        Application.DoEvents()

                    Loop
                End If
                Application.DoEvents()

                sql_statement = "SELECT asset_on_segment.asset_org_site, asset_on_segment.asset_uuid, asset.user_tag_ident FROM " _
                    & "asset_on_segment INNER JOIN asset ON asset_on_segment.asset_uuid = asset.asset_uuid WHERE" _
                    & "(asset_on_segment.segment_site = @site_code)"

                ' getDataWithParams replaces returnDS with a new DataSet in any case.
                returnDS.Clear()

                getDataWithParams(sql_conn, sql_statement, returnDS, New SqlParameter("@site_code", row_dataview.Item("site_code")))

                'Handle the pausing of the system if the pause variable is set to True
                If _pause = True Then
                    Do Until _pause = False
                        Application.DoEvents()

                        If _cancel = True Then
                            GoTo stopAllDiagnostic
                        End If

                        Application.DoEvents()

                    Loop
                End If
                Application.DoEvents()

                ' A site with no assets still shows a full bar, because Maximum becomes 1 and
                ' Value is set to it further down.
                If returnDS.Tables(0).Rows.Count > 0 Then

                    Dim n As Integer
                    Dim j As Integer = 0
                    n = returnDS.Tables(0).Rows.Count
                    'Set the value of the Diagnostic Progress bar
                    diagnosticPB.Maximum = n
                    diagnosticPB.Value = 0
                    Dim assetRowDS As DataRow

                    'Handle the pausing of the system if the pause variable is set to True
                    If _pause = True Then
                        Do Until _pause = False
                            Application.DoEvents()

                            If _cancel = True Then
                                GoTo stopAllDiagnostic
                            End If

                            Application.DoEvents()

                        Loop
                    End If

                    For Each assetRowDS In returnDS.Tables(0).Rows

                        Application.DoEvents()

                        diagnosticLabel.Text = MultiLang.Translate("Scanning asset")
                        scanAssetLabel.Text = MultiLang.TranslateFormat("({0} of {1}) : {2}", j + 1, n, assetRowDS.Item("user_tag_ident"))
                        ' ProgressBar throws when Value falls outside Minimum..Maximum. Maximum is
                        ' n here, so j + 1 stays in range, and any exception is ignored.
                        Try
                            diagnosticPB.Value = j + 1
                        Catch ex As Exception
                        End Try

                        'Handle the pausing of the system if the pause variable is set to True
                        If _pause = True Then
                            Do Until _pause = False
                                Application.DoEvents()

                                If _cancel = True Then
                                    ' This jump only leaves the asset loop. Because _pause and
                                    ' _cancel are both still True, the site-level pause check
                                    ' further down then jumps to stopAllDiagnostic.
                                    GoTo stopAssetScan
                                End If

                                Application.DoEvents()

                            Loop
                        End If
                        Application.DoEvents()

                        'Get the numeric measurement data of this asset
                        sql_statement = "SELECT mevent_num_data.meas_loc_site, mevent_num_data.meas_loc_id, " _
                            & "mevent_num_data.gmt_event, mevent_num_data.data_value " _
                            & "FROM meas_location INNER JOIN asset " _
                            & "ON meas_location.asset_uuid = asset.asset_uuid " _
                            & "INNER JOIN mevent_num_data " _
                            & "ON meas_location.meas_loc_site = mevent_num_data.meas_loc_site " _
                            & "AND meas_location.meas_loc_id = mevent_num_data.meas_loc_id " _
                            & "WHERE asset.asset_uuid = @asset_uuid"

                        tempDataset.Clear()

                        getDataWithParams(sql_conn, sql_statement, tempDataset, New SqlParameter("@asset_uuid", assetRowDS.Item("asset_uuid")))

                        'Handle the pausing of the system if the pause variable is set to True
                        If _pause = True Then
                            Do Until _pause = False
                                Application.DoEvents()

                                If _cancel = True Then
                                    GoTo stopAssetScan
                                End If

                                Application.DoEvents()

                            Loop
                        End If
                        Application.DoEvents()


                        Dim PreviousIndexCount As Integer = indexCount

                        If tempDataset.Tables(0).Rows.Count > 0 Then
                            ' Rows found for this asset go into _resultsDS, and indexCount rises
                            ' once for each faulty value that added rows.
                            Call MeasNumDataCheck(sql_conn, tempDataset, assetRowDS.Item("asset_org_site"), assetRowDS.Item("asset_uuid").ToString, _resultsDS, indexCount)

                        End If

                        ' MeasNumDataCheck may raise the count several times for one asset.
                        ' Comparing with the count from before the call adds the asset to the list
                        ' only once for this pass.
                        If PreviousIndexCount <> indexCount Then
                            resultsLB.Items.Add(assetRowDS.Item("user_tag_ident").ToString)
                        End If

                        'Increment the counter
                        j += 1
                        Application.DoEvents()

                        'Handle the pausing of the system if the pause variable is set to True
                        If _pause = True Then
                            Do Until _pause = False
                                Application.DoEvents()

                                If _cancel = True Then
                                    GoTo stopAssetScan
                                End If

                                Application.DoEvents()

                            Loop
                        End If

                    Next

stopAssetScan:

                Else
                    Application.DoEvents()
                    diagnosticLabel.Text = MultiLang.Translate("Scanning asset :")
                    scanAssetLabel.Text = MultiLang.Translate("Complete")
                    'Set the value of the Diagnostic Progress bar
                    diagnosticPB.Maximum = 1
                    Application.DoEvents()
                End If

                Application.DoEvents()
                diagnosticPB.Value = diagnosticPB.Maximum

                i += 1

                Application.DoEvents()

                'Handle the pausing of the system if the pause variable is set to True
                If _pause = True Then
                    Do Until _pause = False
                        Application.DoEvents()

                        If _cancel = True Then
                            GoTo stopAllDiagnostic
                        End If

                        Application.DoEvents()

                    Loop
                End If

            Next

stopAllDiagnostic:
            sql_conn.Close()
            sql_conn.Dispose()
            Application.DoEvents()
            resultsGB.Text = MultiLang.Translate("Scanning site : Complete")
            Application.DoEvents()
            ' The count is copied to the field only here, so after an exception _indexCount keeps
            ' the zero set when the scan started. It counts index groups (one per faulty value),
            ' so it can exceed the number of listed assets.
            _indexCount = indexCount
            _testCompleted = True


        Catch ex As Exception
            sql_conn.Close()
            sql_conn.Dispose()
            ' The caller sets _testCompleted back to True after its own Catch.
            _testCompleted = False
            resultsGB.Text = MultiLang.Translate("Scanning site : Halted")
            diagnosticLabel.Text = MultiLang.Translate("Scanning asset :")
            scanAssetLabel.Text = MultiLang.Translate("Halted")
            statusLabel.Text = MultiLang.Translate("Error: ") + ex.Message
            Throw ex
        End Try

    End Sub

    'This function runs through the dataset and searches for orphan data which is faulty and will halt the operation of the system
    Private Function MeasNumDataCheck(ByRef sql_conn As SqlConnection, ByVal mevent_num_data_dataset As DataSet, ByVal asset_org_site As String, ByVal asset_uuid As String, ByRef results_dataset As DataSet, ByRef return_index As Integer) As Boolean
        'Flags that show if data was added to the result tables
        Dim tcdext As Boolean
        Dim mcdext As Boolean
        Dim scdext As Boolean

        Try
            Dim sql_statement As String

            ' An empty filter keeps every row. The rows are visited in descending data_value
            ' order.
            Dim rowAssetDS() As DataRow = mevent_num_data_dataset.Tables(0).Select("", "data_value DESC")

            Dim data_value As Double
            Dim asset_n_site As String
            Dim asset_n_loc As Integer
            Dim gmt_event As String

            Dim dsBELMEMEXTestEvent As New DataSet

            Dim dsMeasEvent As New DataSet

            Dim dsBELMEMEXSpaPeak As New DataSet


            Dim rowDataView As DataRow
            Dim i As Integer = 0
            Dim n As Integer = rowAssetDS.Length

            For Each rowDataView In rowAssetDS
                'Handle the pausing of the system if the pause variable is set to True
                If _pause = True Then
                    Do Until _pause = False
                        Application.DoEvents()

                        If _cancel = True Then
                            GoTo endMeasNumData
                        End If

                        Application.DoEvents()

                    Loop
                End If
                Application.DoEvents()

                data_value = rowDataView.Item("data_value")
                asset_n_site = rowDataView.Item("meas_loc_site")
                asset_n_loc = rowDataView.Item("meas_loc_id")
                gmt_event = rowDataView.Item("gmt_event")

                ' Only NaN values count as faulty; all other values are skipped.
                If Double.IsNaN(data_value) Then
                    'Handle the pausing of the system if the pause variable is set to True
                    If _pause = True Then
                        Do Until _pause = False
                            Application.DoEvents()

                            If _cancel = True Then
                                GoTo endMeasNumData
                            End If

                            Application.DoEvents()

                        Loop
                    End If
                    Application.DoEvents()

                    ' The test event is matched on the asset, the measurement location of the NaN
                    ' value and its event time.
                    sql_statement = "SELECT BelmeMex_test_event.test_type_id, BelmeMex_test_event.asset_org_site, BelmeMex_test_event.asset_uuid, " _
                        & "BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.gmt_event " _
                        & "FROM meas_location " _
                        & "INNER JOIN BelmeMex_test_event " _
                        & "ON meas_location.asset_uuid = BelmeMex_test_event.asset_uuid " _
                        & "WHERE BelmeMex_test_event.asset_uuid = @asset_uuid " _
                        & "AND meas_location.meas_loc_id = " & asset_n_loc & " " _
                        & "AND meas_location.meas_loc_site = @meas_loc_site " _
                        & "AND BelmeMex_test_event.gmt_event = @gmt_event"

                    dsBELMEMEXTestEvent.Clear()

                    getDataWithParams(sql_conn, sql_statement, dsBELMEMEXTestEvent, New SqlParameter("@asset_uuid", asset_uuid), New SqlParameter("@meas_loc_site", asset_n_site), New SqlParameter("@gmt_event", gmt_event))

                    'Handle the pausing of the system if the pause variable is set to True
                    If _pause = True Then
                        Do Until _pause = False
                            Application.DoEvents()

                            If _cancel = True Then
                                GoTo endMeasNumData
                            End If

                            Application.DoEvents()

                        Loop
                    End If
                    Application.DoEvents()

                    ' Without a matching test event, nothing is recorded for this value and the
                    ' measurement and spectrum queries are not run.
                    If dsBELMEMEXTestEvent.Tables(0).Rows.Count > 0 Then
                        tcdext = False
                        Call extractTableToSet(dsBELMEMEXTestEvent.Tables(0), _testTableName, results_dataset, return_index, tcdext)

                        'Handle the pausing of the system if the pause variable is set to True
                        If _pause = True Then
                            Do Until _pause = False
                                Application.DoEvents()

                                If _cancel = True Then
                                    GoTo endMeasNumData
                                End If

                                Application.DoEvents()

                            Loop
                        End If

                        ' Only the first matching test event supplies the type and section ids for
                        ' the measurement and spectrum queries.
                        Dim test_type_id As Integer = dsBELMEMEXTestEvent.Tables(0).Rows(0).Item("test_type_id")
                        Dim belmemex_as_sect_id As Integer = dsBELMEMEXTestEvent.Tables(0).Rows(0).Item("belmemex_as_sect_id")

                        Application.DoEvents()

                        sql_statement = "SELECT DISTINCT meas_event.meas_loc_site, meas_event.meas_loc_id, meas_event.gmt_event " _
                            & "FROM BelmeMex_test_event " _
                            & "INNER JOIN ref_BelmeMex_test_mloc " _
                            & "ON BelmeMex_test_event.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id " _
                            & "AND BelmeMex_test_event.test_type_id = ref_BelmeMex_test_mloc.test_type_id " _
                            & "INNER JOIN meas_event " _
                            & " INNER JOIN meas_location " _
                            & "ON meas_event.meas_loc_site = meas_location.meas_loc_site " _
                            & "AND meas_event.meas_loc_id = meas_location.meas_loc_id " _
                            & "ON " _
                            & " ref_BelmeMex_test_mloc.belmemex_as_sect_id = meas_location.lc_belmemex_as_sect_id " _
                            & "AND ref_BelmeMex_test_mloc.belmemex_mloc_id = meas_location.lc_belmemex_mloc_id " _
                            & "AND BelmeMex_test_event.asset_uuid = meas_location.asset_uuid " _
                            & "And BelmeMex_test_event.gmt_event = meas_event.gmt_event " _
                            & "WHERE BelmeMex_test_event.test_type_id = " & test_type_id _
                            & " AND BelmeMex_test_event.belmemex_as_sect_id = " & belmemex_as_sect_id _
                            & " AND BelmeMex_test_event.asset_uuid = @asset_uuid" _
                            & " AND BelmeMex_test_event.gmt_event = @gmt_event"

                        Application.DoEvents()

                        dsMeasEvent.Clear()

                        getDataWithParams(sql_conn, sql_statement, dsMeasEvent, New SqlParameter("@asset_uuid", asset_uuid), New SqlParameter("@gmt_event", gmt_event))

                        'Handle the pausing of the system if the pause variable is set to True
                        If _pause = True Then
                            Do Until _pause = False
                                Application.DoEvents()

                                If _cancel = True Then
                                    GoTo endMeasNumData
                                End If

                                Application.DoEvents()

                            Loop
                        End If

                        mcdext = False
                        ' This extraction, and the spectrum one below, run even when the query
                        ' returned no rows. In that case extractTableToSet only makes sure the
                        ' named table exists.
                        Call extractTableToSet(dsMeasEvent.Tables(0), _measTableName, results_dataset, return_index, mcdext)

                        Application.DoEvents()

                        sql_statement = "Select DISTINCT BelmeMex_spa_peak.alarm_db_site, BelmeMex_spa_peak.alarm_db_id, BelmeMex_spa_peak.meas_loc_site, " _
                            & "BelmeMex_spa_peak.meas_loc_id, BelmeMex_spa_peak.ordering_seq, BelmeMex_spa_peak.gmt_event " _
                            & "FROM BelmeMex_test_event " _
                            & "INNER JOIN ref_BelmeMex_test_mloc " _
                            & "ON BelmeMex_test_event.belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id " _
                            & "AND BelmeMex_test_event.test_type_id = ref_BelmeMex_test_mloc.test_type_id " _
                            & "INNER JOIN meas_location " _
                            & "ON ref_BelmeMex_test_mloc.belmemex_as_sect_id = meas_location.lc_belmemex_as_sect_id " _
                            & "AND ref_BelmeMex_test_mloc.belmemex_mloc_id = meas_location.lc_belmemex_mloc_id " _
                            & "AND BelmeMex_test_event.asset_uuid = meas_location.asset_uuid " _
                            & "INNER JOIN BelmeMex_spa_peak " _
                            & "ON meas_location.meas_loc_site = BelmeMex_spa_peak.meas_loc_site " _
                            & "AND meas_location.meas_loc_id = BelmeMex_spa_peak.meas_loc_id " _
                            & "AND BelmeMex_test_event.gmt_event = BelmeMex_spa_peak.gmt_event " _
                            & "WHERE BelmeMex_test_event.test_type_id =  " & test_type_id _
                            & " AND BelmeMex_test_event.belmemex_as_sect_id = " & belmemex_as_sect_id _
                            & " AND (BelmeMex_test_event.asset_uuid = @asset_uuid" _
                            & " AND BelmeMex_test_event.gmt_event = @gmt_event)"

                        Application.DoEvents()

                        dsBELMEMEXSpaPeak.Clear()

                        getDataWithParams(sql_conn, sql_statement, dsBELMEMEXSpaPeak, New SqlParameter("@asset_uuid", asset_uuid), New SqlParameter("@gmt_event", gmt_event))

                        'Handle the pausing of the system if the pause variable is set to True
                        If _pause = True Then
                            Do Until _pause = False
                                Application.DoEvents()

                                If _cancel = True Then
                                    GoTo endMeasNumData
                                End If

                                Application.DoEvents()

                            Loop
                        End If


                        scdext = False
                        Call extractTableToSet(dsBELMEMEXSpaPeak.Tables(0), _spaTableName, results_dataset, return_index, scdext)


                        Application.DoEvents()

                        'Handle the pausing of the system if the pause variable is set to True
                        If _pause = True Then
                            Do Until _pause = False
                                Application.DoEvents()

                                If _cancel = True Then
                                    GoTo endMeasNumData
                                End If

                                Application.DoEvents()

                            Loop
                        End If
                    End If

                End If

                Application.DoEvents()

                ' One index value is used for each measurement row that added rows to any result
                ' table. The increment comes after all three extractTableToSet calls, so the test,
                ' measurement and spectrum rows from one NaN value share an index. For example,
                ' the first hit is stored as 0 and return_index then becomes 1.
                If tcdext = True Or mcdext = True Or scdext = True Then
                    return_index += 1
                    tcdext = False
                    mcdext = False
                    scdext = False
                End If

                i += 1
                Application.DoEvents()

                'Handle the pausing of the system if the pause variable is set to True
                If _pause = True Then
                    Do Until _pause = False
                        Application.DoEvents()

                        If _cancel = True Then
                            GoTo endMeasNumData
                        End If

                        Application.DoEvents()

                    Loop
                End If
            Next

            Return True

        Catch ex As Exception

            Throw ex

        End Try

' Reached only from a cancel jump. The function then returns False, which dbDiagnostic does not
' read.
endMeasNumData:

    End Function

    ''' <summary>
    ''' Copies source rows into the table named table_name in target_dataset. On first use it
    ''' creates that table from the source schema plus an "index" column. index_value tags the
    ''' copied rows. table_changed is only ever set to True here, so callers reset it before each
    ''' call.
    ''' </summary>
    Public Sub extractTableToSet(ByVal source_datatable As DataTable, ByVal table_name As String, ByRef target_dataset As DataSet, ByVal index_value As Integer, ByRef table_changed As Boolean)

        Dim temp_datatable As New DataTable

        Try

            Application.DoEvents()

            Dim belmemexTestRow As DataRow
            Dim dtColumn As DataColumn, cdRow As DataRow

            Dim selectCriteria As String = ""


            If target_dataset.Tables.Contains(table_name) Then
                'Use the existing table in the target dataset
                temp_datatable = target_dataset.Tables(table_name)
            Else
                ' Clone copies the columns but no rows.
                temp_datatable = source_datatable.Clone()

                'Add an index column
                Dim indexColumn As New DataColumn("index")
                ' The column is created without a DataType, so it holds strings. This is why
                ' deleteSequence selects it with a quoted value such as index='3'.
                temp_datatable.Columns.Add(indexColumn)
                temp_datatable.TableName = table_name

            End If


            If source_datatable.Rows.Count > 0 Then
                Application.DoEvents()

                For Each dtColumn In source_datatable.Columns
                    'Create a selectCriteria based on unique values across the source_datatable
                    Application.DoEvents()
                    If selectCriteria = "" Then
                        ' The criteria are built from the first source row only, with every value
                        ' quoted, in the form col1='v1' AND col2='v2'.
                        selectCriteria = dtColumn.ColumnName & "=" & "'" & source_datatable.Rows(0).Item(dtColumn.ColumnName) & "'"
                    Else
                        selectCriteria = selectCriteria & " AND " & dtColumn.ColumnName & "=" & "'" & source_datatable.Rows(0).Item(dtColumn.ColumnName) & "'"
                    End If
                    Application.DoEvents()
                Next

                'Find if the same column expression can be found in the target dataset
                Dim selectRowMD() As DataRow = temp_datatable.Select(selectCriteria)

                ' Rows are appended only when the first source row is not already in the target
                ' table. In that case every source row is copied under the same index and
                ' table_changed is set. A duplicate leaves both the table and the flag untouched.
                If selectRowMD.Length <= 0 Then
                    Application.DoEvents()

                    For Each belmemexTestRow In source_datatable.Rows
                        Application.DoEvents()
                        cdRow = temp_datatable.NewRow

                        For n = 0 To source_datatable.Columns.Count - 1
                            Application.DoEvents()
                            ' Copying by ordinal works because the target was cloned from a result
                            ' of the same query. Its leading columns therefore line up with the
                            ' source, and the added "index" column comes last.
                            cdRow(n) = belmemexTestRow(n)
                            Application.DoEvents()
                        Next

                        cdRow.Item("index") = index_value

                        temp_datatable.Rows.Add(cdRow)
                        Application.DoEvents()

                    Next

                    table_changed = True

                End If

            End If

            ' The table is added even when the source had no rows, so after the first hit the
            ' measurement and spectrum tables can exist while empty.
            If Not target_dataset.Tables.Contains(table_name) Then
                target_dataset.Tables.Add(temp_datatable)
            End If

            ' AcceptChanges marks every row in the dataset as unchanged. The rows are only read
            ' afterwards and are never written back through an adapter.
            target_dataset.AcceptChanges()


        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    'This function deletes the faulty data from the database
    Private Function deleteSequence(ByRef sql_conn As SqlConnection, asset_dataset As DataSet, index_count As Integer) As Boolean
        Dim returnValue As Boolean

        Dim rowDS() As DataRow
        Dim sqlStatement As String
        ' Value is reset before Maximum changes. The loop below sets Value to i, which stays
        ' within 0..index_count - 1.
        diagnosticPB.Value = 0
        diagnosticPB.Maximum = index_count

        'Delete the all records on each table as specified in the index count.
        For i = 0 To index_count - 1
            'Set the labels to show the user where the application thinks it's at.
            diagnosticLabel.Text = MultiLang.Translate("Repairing asset")
            scanAssetLabel.Text = MultiLang.TranslateFormat("( {0} of  {1} )", i + 1, index_count)
            'Increment the progessbar
            diagnosticPB.Value = i

            'Check if the measTable table Contains information referring to this asset.
            If asset_dataset.Tables.Contains(_measTableName) Then

                'If the meas_event table does contain information referencing this asset, select the data and delete it from the database
                rowDS = asset_dataset.Tables(_measTableName).Select("index='" & i & "'")
                If rowDS.Length > 0 Then
                    Dim rowMeasData As DataRow
                    For Each rowMeasData In rowDS
                        sqlStatement = "DELETE FROM meas_event WHERE(meas_loc_site = @meas_loc_site) AND (meas_loc_id = " & rowMeasData.Item("meas_loc_id") & ") AND (gmt_event = @gmt_event)"
                        Dim returned_boolean As Boolean = DeleteData(sql_conn, sqlStatement, New SqlParameter("@meas_loc_site", rowMeasData.Item("meas_loc_site")), New SqlParameter("@gmt_event", rowMeasData.Item("gmt_event")))
                    Next

                End If

                'Double check that the Spa Table contains spa information for this asset
                If asset_dataset.Tables.Contains(_spaTableName) Then
                    rowDS = asset_dataset.Tables(_spaTableName).Select("index='" & i & "'")
                    If rowDS.Length > 0 Then
                        Dim rowSpaData As DataRow
                        For Each rowSpaData In rowDS
                            sqlStatement = "DELETE FROM BelmeMex_spa_peak WHERE(alarm_db_site = @alarm_db_site) AND (alarm_db_id = " & rowSpaData.Item("alarm_db_id") & ") AND " _
                                & "(meas_loc_site = @meas_loc_site" _
                                & ") AND (meas_loc_id = " & rowSpaData.Item("meas_loc_id") & ") AND " _
                                & "(ordering_seq = " & rowSpaData.Item("ordering_seq") & ") AND " _
                                & "(gmt_event = @gmt_event)"
                            Dim returned_boolean As Boolean = DeleteData(sql_conn, sqlStatement, New SqlParameter("@alarm_db_site", rowSpaData.Item("alarm_db_site")), New SqlParameter("@meas_loc_site", rowSpaData.Item("meas_loc_site")), New SqlParameter("@gmt_event", rowSpaData.Item("gmt_event")))
                        Next
                    End If

                Else
                    'If the SPA table does not contain information referencing this asset, return false

                    returnValue = False
                End If

                'Double check that the BELMEMEX table does contain information about this asset_uuid
                If asset_dataset.Tables.Contains(_testTableName) Then
                    'In the Meas_Event table, the asset_uuid does not exist so we extract this information from the linking table
                    rowDS = asset_dataset.Tables(_testTableName).Select("index='" & i & "'")
                    If rowDS.Length > 0 Then
                        Dim rowBearingData As DataRow
                        For Each rowBearingData In rowDS
                            sqlStatement = "DELETE FROM BelmeMex_test_event WHERE test_type_id = " & rowBearingData.Item("test_type_id") _
                                & " AND " & "asset_uuid = @asset_uuid and " _
                                & "belmemex_as_sect_id = " & rowBearingData.Item("belmemex_as_sect_id") & " and " _
                                & "gmt_event = @gmt_event"

                            Dim returned_boolean As Boolean = DeleteData(sql_conn, sqlStatement, New SqlParameter("@asset_uuid", rowBearingData.Item("asset_uuid").ToString), New SqlParameter("@gmt_event", rowBearingData.Item("gmt_event")))
                        Next
                    End If
                Else
                    'If the test event table does not contain information referencing this asset, return false
                    returnValue = False
                End If

            Else
                'If the Measurement event table does not contain information referencing this asset, return false
                returnValue = False

            End If

        Next

        diagnosticPB.Value = diagnosticPB.Maximum

        ' Clear removes the rows but keeps the tables, so Tables.Contains stays True for the next
        ' scan and repair.
        asset_dataset.Clear()

        'Return the result of the repair
        Return returnValue

    End Function

    ''' <summary>
    ''' Runs one statement on the caller's open connection. No transaction is opened here, so an
    ''' error partway through a repair leaves earlier deletes in place, and the error is rethrown up
    ''' to cleanDBPB_Click.
    ''' </summary>
    Private Function DeleteData(ByRef sql_conn As SqlConnection, sql_stmt As String, ByVal ParamArray sql_params() As SqlParameter) As Boolean
        Try

            'Database access objects
            Dim sql_command As New SqlCommand
            Dim sql_adapter As New SqlDataAdapter

            Dim sql_delete_command As New SqlCommand
            Dim sql_delete_adapter As New SqlDataAdapter

            sql_delete_command = New SqlCommand(sql_stmt, sql_conn)
            sql_delete_command.CommandText = sql_stmt
            sql_delete_command.Parameters.AddRange(sql_params)
            sql_delete_command.ExecuteNonQuery()
            Application.DoEvents()

            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Only SMO modes have a _localSRV, so for other modes this does nothing.
    ''' </summary>
    Public Sub KillAllConnections(connect_token As ConnectionToken, application_mode As AppMode)
        If doesAppModeReqSMO(application_mode) Then
            _localSRV.KillAllConnections(connect_token.Database)
        End If
    End Sub
End Class
