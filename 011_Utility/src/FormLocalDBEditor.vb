' Edits the local database connection stored in a dbc XML file and shows it in this form.
' formInitialize picks the local database name from the application mode, stores the file path and
' the default password, then calls getInfo, which fills the text boxes and SQL labels from the
' file's "localserver" and "installation" tables. The submit and restore buttons all go through
' updateDBCFile, which rebuilds the "localserver" table with updateDBCStructure, writes the file
' back and then copies the new login into MainForm's connection token. The clear button empties
' the "installation" table through clearDBCInstallation. _localPassword is shared state: it is
' read from the file, refreshed after each successful write, and checked by submit to decide
' whether the current password must be verified first.
Imports belmemex

Public Class FormLocalDBEditor

    ''' <summary>
    ''' Built in getInfo from the host name, then shown in the read-only server box and written by
    ''' the restore buttons.
    ''' </summary>
    Dim _expressInstanceName As String 'server name of user's local installation
    Dim _localDBName As String 'name of user's local database
    Dim _dbcPath As String 'full path to dbc file
    Dim _defaultUser As String = "sa" 'default sql user
    ''' <summary>
    ''' Replaced by formInitialize with the caller's default password; used both as the password
    ''' restored by the restore2008 button and to skip password verification on submit.
    ''' </summary>
    Dim _defaultpassWord As String = "" 'default sql password for client SQL server
    ''' <summary>
    ''' Password written by the restore2005 button in place of the caller's default.
    ''' </summary>
    Dim _default2005Password As String = "<SQL_EXPRESS_2005_SA_PASSWORD>"  'default express password not for client SQL server
    ''' <summary>
    ''' Empty until getInfo finds a "password" column; an empty value lets submit skip verification.
    ''' </summary>
    Dim _localPassword As String = ""   'password of local instance of sql express
    ''' <summary>
    ''' Late-bound, so members such as Cursor and localConnectToken are resolved only at run time.
    ''' </summary>
    Public MyParent As Object
    Public MainForm As Object

    Private Sub Button_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) _
         Handles submitBtn.MouseEnter, clearInstallationBtn.MouseEnter, restore2005Btn.MouseEnter
        ' The cursor is set on MainForm, not on this form.
        MainForm.Cursor = Cursors.Hand
    End Sub


    Private Sub Button_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) _
         Handles submitBtn.MouseLeave, clearInstallationBtn.MouseLeave, restore2005Btn.MouseLeave
        MainForm.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Must run before any other call, since getInfo and the update methods rely on _localDBName
    ''' and _dbcPath set here.
    ''' </summary>
    Public Sub formInitialize(ByVal application_mode As util.AppMode, ByVal dbc_full_path As String, ByVal default_sql_password As String)
        Select Case application_mode
            ' For a mode not listed in these cases, _localDBName stays Nothing and the database
            ' box is left blank.
            Case util.AppMode.Manager : _localDBName = "MCEGold_Local"
            Case util.AppMode.Tablet, util.AppMode.Tablet_Viewer : _localDBName = "MCEGold_FT"
        End Select
        infoLabel.Text = util.MultiLang.TranslateFormat("Please enter the local database information{0}then click on the 'Submit' button", Environment.NewLine)
        sqlInfoLabel.Text = util.MultiLang.Translate("Local MCEGold SQL Installation information")
        ' The server and database boxes are read-only, so submit always writes the values getInfo
        ' placed there.
        serverTB.ReadOnly = True
        databaseTB.ReadOnly = True
        _dbcPath = dbc_full_path
        _defaultpassWord = default_sql_password
        getInfo()
    End Sub

    Public Sub getInfo()
        Dim ds As New DataSet
        Dim use_default_sql_version As Boolean = True
        Dim hostname As String = System.Net.Dns.GetHostName()
        ' A fixed instance name on this machine, e.g. a host named PC1 gives "PC1" followed by the
        ' separator and the instance suffix.
        _expressInstanceName = hostname & IO.Path.DirectorySeparatorChar & "MCEGold_EE"
        'get user info from dbc file
        If System.IO.File.Exists(_dbcPath) Then
            Try
                ' Any exception in this block, such as a missing "localserver" table, is swallowed
                ' and the read stops where it failed.
                ds = util.General.getEncodedXMLFileWithUnknownEncoding(_dbcPath) 'get data in dbc file
                If ds IsNot Nothing Then
                    'read basic user information
                    If ds.Tables("localserver").Rows.Count > 0 Then
                        With ds.Tables("localserver").Rows(0)
                            ' A file without a "userid" column falls back to the default user.
                            If ds.Tables("localserver").Columns.Contains("userid") Then
                                Me.logInTB.Text = .Item("userid")
                            Else
                                Me.logInTB.Text = _defaultUser
                            End If
                            If ds.Tables("localserver").Columns.Contains("password") Then
                                Me.passwordTB.Text = .Item("password")
                                ' Kept so that submit can ask for this password before it is
                                ' changed.
                                _localPassword = .Item("password")
                            End If

                            ' Server and database are always taken from this machine and the
                            ' application mode, not from the file's own values.
                            serverTB.Text = _expressInstanceName
                            databaseTB.Text = _localDBName
                        End With
                    End If
                    'read installation info if it exists
                    If ds.Tables.Contains("installation") Then
                        If ds.Tables("installation").Rows.Count > 0 Then
                            ' Only a table with at least one row counts; clearDBCInstallation
                            ' empties the rows, so after a clear this falls through to the default
                            ' labels.
                            use_default_sql_version = False
                            With ds.Tables("installation").Rows(0)
                                sqlVersionLabel.Text = "SQL Server Express " & .Item("sql_version")
                                ' Example: a stored language of "2" shows "French", while any code
                                ' other than 1 to 3, including an empty one, shows "Default".
                                Select Case .Item("language").ToString
                                    Case "1"
                                        sqlLangLabel.Text = "German"
                                    Case "2"
                                        sqlLangLabel.Text = "French"
                                    Case "3"
                                        sqlLangLabel.Text = "Sweden"
                                    Case Else
                                        sqlLangLabel.Text = "Default"
                                End Select
                            End With
                        End If
                    End If

                    If use_default_sql_version Then
                        sqlVersionLabel.Text = "SQL Server Express 2005"
                        sqlLangLabel.Text = "Default"
                    End If
                End If
            Catch ex As Exception
                'do not read user data
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True without writing when the file gives no data or has no "installation" table.
    ''' </summary>
    Public Function clearDBCInstallation() As Boolean
        Dim success As Boolean = True
        Dim mydata As New DataSet
        Try
            mydata = util.General.getEncodedXMLFileWithUnknownEncoding(_dbcPath) 'get data in dbc file
            'update DBC file structure is necessary
            If mydata IsNot Nothing Then
                If mydata.Tables.Contains("installation") Then
                    ' The table keeps its columns and only loses its rows.
                    mydata.Tables("installation").Clear()
                    mydata.AcceptChanges()
                    util.General.WriteEncodedXMLFile(mydata.GetXml(), _dbcPath)
                End If
            End If
        Catch ex As Exception
            ' Failures are reported here, so the caller only has to check the returned value.
            MessageBox.Show(util.MultiLang.Translate("An error occurred while clearing the database connection - ") & Environment.NewLine & ex.Message, util.MultiLang.Translate("Write Error 0"))
            success = False
        End Try
        Return success
    End Function

    Public Function updateDBCFile(ByVal user_id As String, ByVal user_password As String, ByVal server_name As String, ByVal database_name As String) As Boolean
        Dim success As Boolean = False
        Try
            'get data in dbc file
            Dim mydata As New DataSet
            mydata = util.General.getEncodedXMLFileWithUnknownEncoding(_dbcPath) 'get data in dbc file
            'update DBC file structure is necessary
            If mydata IsNot Nothing Then
                ' A False result, for example when the file has no "localserver" row, skips the
                ' write and the method returns False.
                If Me.updateDBCStructure(mydata) Then
                    mydata.Tables("localserver").Rows(0)("userid") = user_id
                    mydata.Tables("localserver").Rows(0)("password") = user_password
                    mydata.Tables("localserver").Rows(0)("server") = server_name
                    mydata.Tables("localserver").Rows(0)("database") = database_name
                    ' Fills the alias with the database name only when the copied alias is empty,
                    ' so an existing alias is kept.
                    If mydata.Tables("localserver").Rows(0)("alias") = "" Then
                        mydata.Tables("localserver").Rows(0)("alias") = database_name
                    End If
                    mydata.AcceptChanges()
                    ' These in-memory updates run after the file is written, so
                    ' MainForm.localConnectToken keeps the old login if the write throws.
                    util.General.WriteEncodedXMLFile(mydata.GetXml(), _dbcPath)
                    _localPassword = user_password
                    MainForm.localConnectToken.password = user_password
                    MainForm.localConnectToken.login = user_id
                    success = True
                End If
            End If
        Catch ex As Exception
            ' Both logs the error and shows it; any failure before the write leaves the file
            ' unchanged.
            Debug.DisplayError(ex, "update DBC")
            MessageBox.Show(util.MultiLang.Translate("An error occurred while updating the database connection - ") & Environment.NewLine & ex.Message, util.MultiLang.Translate("Write Error"))
            success = False
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Replaces the "localserver" table with a fresh one holding exactly six columns and one row,
    ''' copying alias, databasetype, server and database from the old first row; userid and password
    ''' are left empty for updateDBCFile to fill, and any other old columns are dropped.
    ''' </summary>
    Public Function updateDBCStructure(ByRef dbc_dataset As DataSet) As Boolean
        Dim success As Boolean = False
        Try
            Dim newdata As New DataTable("localserver")
            Dim col As New DataColumn("alias")
            newdata.Columns.Add(col)
            col = New DataColumn("databasetype")
            newdata.Columns.Add(col)
            col = New DataColumn("server")
            newdata.Columns.Add(col)
            col = New DataColumn("database")
            newdata.Columns.Add(col)
            col = New DataColumn("userid")
            newdata.Columns.Add(col)
            col = New DataColumn("password")
            newdata.Columns.Add(col)
            newdata.AcceptChanges()

            Dim rowData As DataRow = newdata.NewRow()
            ' Throws when the old table or its first row is missing, which the Catch turns into
            ' False.
            rowData("alias") = dbc_dataset.Tables("localserver").Rows(0).Item("alias")
            rowData("databasetype") = dbc_dataset.Tables("localserver").Rows(0).Item("databasetype")
            rowData("server") = dbc_dataset.Tables("localserver").Rows(0).Item("server")
            rowData("database") = dbc_dataset.Tables("localserver").Rows(0).Item("database")
            newdata.Rows.Add(rowData)
            newdata.AcceptChanges()

            ' The old table must be removed first because a DataSet cannot hold two tables with
            ' the same name.
            dbc_dataset.Tables.Remove("localserver")
            dbc_dataset.AcceptChanges()
            dbc_dataset.Tables.Add(newdata)
            dbc_dataset.AcceptChanges()
            success = True
        Catch ex As Exception
            success = False
        End Try

        Return success
    End Function

    'close current form
    Public Sub Back()
        ' Notifies the parent through ClassEvents before closing, unlike CloseForm, which only
        ' drops the references.
        ClassEvents.Back(Me.MainForm, Me.MyParent)
        Me.Close()
        Me.Dispose()
    End Sub

    'close current form
    Public Sub CloseForm()
        MyParent = Nothing
        MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub submitPB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles submitBtn.Click
        ' Both boxes must be non-empty; the server and database boxes are not checked because the
        ' user cannot edit them.
        If logInTB.Text.Length > 0 And passwordTB.Text.Length > 0 Then
            Dim msg_caption, msg_text As String
            Dim use_dbc_info As Boolean = False
            msg_caption = util.MultiLang.Translate("Update local database information")
            msg_text = util.MultiLang.TranslateFormat("This will update the local database connection.{0}Are you sure you wish to continue?", Environment.NewLine)
            If MessageBox.Show(msg_text, msg_caption, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                ' No verification is asked when the stored password is empty or still the default,
                ' so only a changed password needs to be confirmed.
                If _localPassword = "" Or _localPassword = _defaultpassWord Then
                    use_dbc_info = True
                Else
                    Dim myform As New FormPasswordVerification
                    myform.formInitialize(_localPassword)
                    myform.ShowDialog()
                    ' Cancelling the dialog leaves use_dbc_info False, which ends in the "No
                    ' changes" message.
                    If Not myform.cancelled Then use_dbc_info = myform.allowChange
                End If

                If use_dbc_info Then
                    If updateDBCFile(logInTB.Text, passwordTB.Text, serverTB.Text, databaseTB.Text) Then
                        msg_caption = util.MultiLang.Translate("Update Successful")
                        msg_text = util.MultiLang.Translate("The local database has been updated successfully.")
                    Else
                        msg_caption = util.MultiLang.Translate("Update Failed")
                        msg_text = util.MultiLang.Translate("The local database was not updated.")
                    End If
                Else
                    msg_caption = util.MultiLang.Translate("No changes")
                    msg_text = util.MultiLang.Translate("No changes to the local database connection was made.")
                End If
                ' One result message covers success, failure and the no-change case.
                MessageBox.Show(msg_text, msg_caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            Dim msg_caption As String = util.MultiLang.Translate("Empty field(s)")
            Dim msg_text As String = util.MultiLang.TranslateFormat("Some fields were not filled out.{0}Please check the entered information and click on the 'Submit' button", Environment.NewLine)
            MessageBox.Show(msg_text, msg_caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub clearInstallationPB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearInstallationBtn.Click
        Dim msg_caption As String = util.MultiLang.Translate("Clear database installation information")
        Dim msg_text As String = util.MultiLang.TranslateFormat("This will clear the server installation information.{0}Are you sure you wish to continue?", Environment.NewLine)
        If MessageBox.Show(msg_text, msg_caption, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' Also reports success when the file has no "installation" table, because
            ' clearDBCInstallation then returns True without writing.
            If clearDBCInstallation() Then
                msg_caption = util.MultiLang.Translate("Clear Successful")
                msg_text = util.MultiLang.Translate("The local installation information has been cleared successfully.")
            Else
                msg_caption = util.MultiLang.Translate("Clear Failed")
                msg_text = util.MultiLang.Translate("The local installation information failed to clear.")
            End If
            MessageBox.Show(msg_text, msg_caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub restorePic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles restore2005Btn.Click
        ' Both restore buttons share updateDefaultPassword and differ only in the password they
        ' pass.
        updateDefaultPassword(_default2005Password)
    End Sub

    Private Sub restore2008Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles restore2008Btn.Click
        updateDefaultPassword(_defaultpassWord)
    End Sub

    ''' <summary>
    ''' Writes the default user with the given password and this machine's server and database after
    ''' a single Yes/No prompt, without the password check that submit performs.
    ''' </summary>
    Private Sub updateDefaultPassword(ByVal password_to_use As String)
        Dim msg_caption As String = util.MultiLang.Translate("Update local database information")
        Dim msg_text As String = util.MultiLang.TranslateFormat("This will restore the local database default connection values.{0}Are you sure you wish to continue?", Environment.NewLine)
        If MessageBox.Show(msg_text, msg_caption, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            ' On success updateDBCFile also refreshes _localPassword, so a later submit with a
            ' default password skips verification.
            If updateDBCFile(_defaultUser, password_to_use, _expressInstanceName, _localDBName) Then
                msg_caption = util.MultiLang.Translate("Update Successful")
                msg_text = util.MultiLang.Translate("The local database has been updated successfully.")
            Else
                msg_caption = util.MultiLang.Translate("Update Failed")
                msg_text = util.MultiLang.Translate("The local database was not updated.")
            End If
            MessageBox.Show(msg_text, msg_caption, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
End Class
