' Implements a Windows Forms dialog that takes a company name and a six-part license key, decodes
' the key, and writes it only after a chain of checks, preparing the local database files as
' needed. The submit handler drives the flow. validateKey decodes the segments, and the version,
' OS and license-change checks can each stop it. A branch per application mode then detaches,
' copies or reattaches database files around SubmitKey through the shared SMO connection in
' _localSRV. formInitialize must run first, because the read-only step, SubmitKey and sameCompany
' all use the settings path it stores. At startup (fInitial) the form hides instead of closing and
' reports through fValidKey; otherwise it runs inside MainForm and uses MainForm's cursor and
' title.
Imports belmemex
Imports belmemex.util
Imports System.IO
Imports Utility.ClassStart
Imports Utility.installations
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Text
Imports KeyCommon
Imports KeyDecoding
Imports System.Net

Imports System.Data.SqlClient

Public Class FormLicenseKey
    ''' <summary>
    ''' Typed as Object, so its members are called late-bound; Back and CloseForm hand control back
    ''' through it.
    ''' </summary>
    Public MyParent As Object
    ''' <summary>
    ''' Late-bound host window: the code reads applicationMode, localConnectToken and dbcFullPath
    ''' from it and sets its Cursor and text, so it must be assigned before the form is used.
    ''' </summary>
    Public MainForm As Object
    ''' <summary>
    ''' Set after any successful key write; Back then opens a new startup form instead of returning
    ''' to MyParent.
    ''' </summary>
    Private _fileUpdated As Boolean = False
    ''' <summary>
    ''' Written only during an initial check, from the outcome of the latest submit; the caller
    ''' reads it through fValidKey after the form hides.
    ''' </summary>
    Private _fValidKey As Boolean = False
    ''' <summary>
    ''' True when the form runs on its own before the main window exists. It decides whether cursor
    ''' changes go to this form or to MainForm, and whether closing only hides the form.
    ''' </summary>
    Private _fInitial As Boolean = False
    ''' <summary>
    ''' Read only in the mode 2 branch; when True, the key is written and the attach flag recorded
    ''' without any database file work.
    ''' </summary>
    Private _attachedFlag As Boolean = False
    ''' <summary>
    ''' Set by setInternalOverride from the key's enterprise id; while True, the OS and
    ''' license-change checks return True at once. formInitialize resets it to False.
    ''' </summary>
    Private _internalKeyOverride As Boolean
    ''' <summary>
    ''' Counts submits that get past the early exits; during an initial check the form hides after
    ''' the third such attempt.
    ''' </summary>
    Private _tryCount As Byte = 0
    ''' <summary>
    ''' Passed straight through to WriteLicenseKey by SubmitKey.
    ''' </summary>
    Private _defaultPassword As String = ""
    ''' <summary>
    ''' Full path of the settings file. Its folder is where SubmitKey writes the key, and its
    ''' license_to table supplies the current company name for sameCompany.
    ''' </summary>
    Private _dssFullPath As String
    ''' <summary>
    ''' Connection used for every attach, detach and attached-state check; the mode 1 and mode 2
    ''' branches replace it with one bound to that mode's database.
    ''' </summary>
    Private _localSRV As belmemex.util.SQLSMO_Interface = New util.SQLSMO_Interface

#Region "Methods"

    ''' <summary>
    ''' Stays False until a submit made during an initial check succeeds.
    ''' </summary>
    Public ReadOnly Property fValidKey() As Boolean
        Get
            fValidKey = _fValidKey
        End Get
    End Property

    ''' <summary>
    ''' Must be set before the form is shown, since the close handler, the submit flow and every
    ''' cursor switch read it.
    ''' </summary>
    Public Property fInitial() As Boolean
        Get
            fInitial = _fInitial
        End Get
        Set(ByVal Value As Boolean)
            _fInitial = Value
        End Set
    End Property

    ''' <summary>
    ''' Closing the connection and dropping the reference first means the server link does not
    ''' outlive the form, whichever way control leaves.
    ''' </summary>
    Public Sub Back()

        'On back button disconnect from mechserver on the SA side if necessary
        If (installations.doesAppModeReqSMO(MainForm.applicationMode)) Then
            _localSRV.closeConnection()
            _localSRV = Nothing
        End If

        ' A key was written in this session, so a fresh startup form is built, initialized and
        ' shown in this form's place.
        If _fileUpdated Then
            _fileUpdated = False
            Dim frmPrv As New FormStartup
            frmPrv.MyParent = Me
            frmPrv.MainForm = MainForm
            frmPrv.formInitialize()
            LoadNextForm(MainForm, Me, frmPrv)
            Me.Close()
            Me.Dispose()
        Else
            ' No key was written, so control returns to MyParent.
            ClassEvents.Back(MainForm, MyParent)
            Me.Close()
            Me.Dispose()
        End If
    End Sub

    Public Sub CloseForm()

        ' Order matters: the connection is released, then the parent is asked to close while
        ' MyParent is still set, and only then are both references cleared and the form disposed.
        If (installations.doesAppModeReqSMO(MainForm.applicationMode)) Then
            _localSRV.closeConnection()
            _localSRV = Nothing
        End If

        MyParent.CloseForm()
        Me.MyParent = Nothing
        Me.MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Hand cursor over the submit button, applied to this form when it stands alone and to the
    ''' hosting form otherwise.
    ''' </summary>
    Private Sub pbSubmit_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles submitBtn.MouseEnter
        If _fInitial Then
            Me.Cursor = Cursors.Hand
        Else
            MainForm.Cursor = Cursors.Hand
        End If
    End Sub

    Private Sub pbSubmit_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles submitBtn.MouseLeave
        If _fInitial Then
            Me.Cursor = Cursors.Default
        Else
            ' Any error while resetting the host's cursor is swallowed, so leaving the button
            ' never raises.
            Try
                MainForm.Cursor = Cursors.Default
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' All six segment boxes share one character filter and one auto-advance handler; the advance
    ''' logic depends on each box's TabIndex and Tag.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler textSeg1.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg2.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg3.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg4.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg5.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg6.KeyPress, AddressOf SegKeyPress

        AddHandler textSeg1.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg2.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg3.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg4.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg5.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg6.KeyUp, AddressOf SegKeyUp

    End Sub

    ''' <summary>
    ''' In initial mode the close is cancelled and the form only hides, leaving the caller to act on
    ''' fValidKey.
    ''' </summary>
    Private Sub FormLicenseKey_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If (_fInitial) Then
            e.Cancel = True
            Me.Hide()
            'We don't want the 'X' to kill the application because if they fail the license check the app should close down.
        End If
    End Sub

    ''' <summary>
    ''' Focus starts on the company name, both on load and on every later activation.
    ''' </summary>
    Private Sub FormLicenseKey_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TextCompanyName.Focus()

    End Sub

    Private Sub FormLicenseKey_activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextCompanyName.Focus()
    End Sub

    ''' <summary>
    ''' Reads the installed version string from the first row of the AppInfo table in Setup.isn in
    ''' the startup folder, then compares its first dotted part with the key's major version; for
    ''' example, "5.2.0" yields "5". On a mismatch, return_message receives text that the caller
    ''' shows; on a match it is left unchanged.
    ''' </summary>
    Private Function isMajorVersionMatchOnInstall(ByVal cd_key_info As MCEGoldKeyInfo, ByRef return_message As String) As Boolean

        Dim return_value As String = False
        Dim dataset_target As New DataSet
        Dim major_versions_match As Boolean = False


        Dim update_file_location As String = Path.Combine(Application.StartupPath, "Setup.isn")

        ' A missing file, table or row throws here, and the caller's outer Try turns that into the
        ' license error box.
        dataset_target = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(update_file_location)
        Dim existing_version As String = dataset_target.Tables("AppInfo").Rows(0).Item("version")
        Dim version_parts() As String = existing_version.Split(".")

        If (version_parts(0) = cd_key_info.MajorVersion) Then
            return_value = True
        Else
            return_message = "Invalid Key: requires Major version update"
        End If

        Return return_value

    End Function

    ''' <summary>
    ''' Works like the major check but compares the second dotted part, so a version string with no
    ''' dot throws when index 1 is read.
    ''' </summary>
    Private Function isMinorVersionMatchOnInstall(ByVal cdkey_info As MCEGoldKeyInfo, ByRef return_message As String) As Boolean

        Dim return_value As String = False
        Dim dataset_target As New DataSet
        Dim major_versions_match As Boolean = False


        Dim update_file_location As String = Path.Combine(Application.StartupPath, "Setup.isn")

        dataset_target = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(update_file_location)
        Dim existing_version As String = dataset_target.Tables("AppInfo").Rows(0).Item("version")
        Dim version_parts() As String = existing_version.Split(".")

        If (version_parts(1) = cdkey_info.MinorVersion) Then
            return_value = True
        Else
            return_message = "Invalid Key: requires Minor version update"
        End If

        Return return_value

    End Function

    ''' <summary>
    ''' When user clicks the submit button, verify 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pbSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles submitBtn.Click

        ' Runs every check in order and returns at the first failure, leaving the label to explain
        ' it. updateStatus starts False, so any path that never calls SubmitKey counts as a failed
        ' attempt.
        Dim updateStatus As Boolean
        Dim mdfFullPath As String = ""
        Dim ldfFullPath As String = ""
        Dim dbcFullPath As String = ""
        Dim dbName As String = ""
        Dim defaultMdfFullPath As String = ""
        Dim defaultLdfFullPath As String = ""
        Dim busymsg As String = MultiLang.Translate("There was a problem connecting to the server")
        Dim busytitle As String = MultiLang.Translate("Could not connect to server")

        ' The wait cursor goes to whichever window is visible: this form when standalone, the host
        ' otherwise.
        If (_fInitial) Then
            Me.Cursor = Cursors.WaitCursor
        Else
            MainForm.Cursor = Cursors.WaitCursor
        End If

        Dim bypass_write_to_dss_file As Boolean = False

        Dim windows_system_path As String = Environment.SystemDirectory

        ' Pumping messages before and after the label change lets the new text paint before the
        ' blocking work below starts.
        Application.DoEvents()
        lblLicenseKeyDiscription.Text = MultiLang.Translate("Validating License Key ...")
        Application.DoEvents()

        Dim license_key_info As MCEGoldKeyInfo

        ' One Try covers the whole flow, so an exception from a file read, database call or key
        ' write ends in the single error box at the bottom.
        Try
            'CDK-2866 this block trys to remove the read only flag from the dss file so if the file has 
            'been manually changed by a user we can write the information to it
            'first check on the global file location
            If (File.Exists(_dssFullPath)) Then
                Dim ins As New installations
                ins.setReadOnly(_dssFullPath, False)
            Else
                bypass_write_to_dss_file = True
            End If
            ' validateKey fills license_key_info, which the version, OS, license-change and mode
            ' checks below all read.
            If validateKey(license_key_info) Then
                Dim reason As String = ""


                ' Major is checked before minor, and either mismatch stops here with its reason
                ' shown in the label.
                If isMajorVersionMatchOnInstall(license_key_info, reason) Then

                    If isMinorVersionMatchOnInstall(license_key_info, reason) Then
                    Else
                        lblLicenseKeyDiscription.Text = MultiLang.TranslateFormat(reason, Environment.NewLine)
                        Exit Sub
                    End If
                Else
                    lblLicenseKeyDiscription.Text = MultiLang.TranslateFormat(reason, Environment.NewLine)
                    Exit Sub
                End If

                ' Must come before the OS and license-change checks, because both return True at
                ' once when this sets the override.
                setInternalOverride(license_key_info.EnterpriseId)

                ' The OS check is skipped for any model that isMCEOnly reports.
                If (Not isMCEOnly(license_key_info.ModelId)) Then
                    If Not validKeyToOS(license_key_info.AppMode, license_key_info.ModelId) Then

                        If _fInitial Then
                            Me.Cursor = Cursors.Default
                        Else
                            MainForm.Cursor = Cursors.Default
                        End If
                        lblLicenseKeyDiscription.Text = MultiLang.TranslateFormat("This License Key is not valid for this Operating System.{0}Please check your License information and click the 'Submit' button again.", Environment.NewLine)
                        Exit Sub
                    End If
                End If

                'If is valid key

                If Not isValidLicenseChange(license_key_info.AppMode, license_key_info.ModelId, lblLicenseKeyDiscription) Then
                    ' A rejected change has already written its reason and shown a message box, so
                    ' only the cursor is reset before leaving.
                    If _fInitial Then
                        Me.Cursor = Cursors.Default
                    Else
                        MainForm.Cursor = Cursors.Default
                    End If
                    Exit Sub
                End If

                'This block prevents the user from entering an erroneous company after the utility was previously installed.
                Dim companyName As String = TextCompanyName.Text.Trim
                Dim installObj As New installations

                Dim localserverLocal As String
                localserverLocal = System.Net.Dns.GetHostName & Path.DirectorySeparatorChar & "MCEGold_EE"

                ' Each supported mode gets its own database handling around SubmitKey; a mode
                ' outside 1, 2, 4 and 6 falls through with updateStatus still False.
                Select Case license_key_info.AppMode
                    Case 1
                        'Run case to setup DB files that ship with this version.
                        dbName = "MCEGold_Local"
                        ' The host's connection token is pointed at the mode's database and the
                        ' server link is rebuilt from it, so the attach and detach calls below act
                        ' on that database.
                        MainForm.localConnectToken.database = "MCEGold_Local"
                        _localSRV.closeConnection()
                        _localSRV = New belmemex.util.SQLSMO_Interface
                        _localSRV.initialize(MainForm.localConnectToken, False)
                        ' If data files are found and the database is attached, it is detached
                        ' before the key is written.
                        If dbExists(mdfFullPath, ldfFullPath, dbcFullPath, defaultMdfFullPath, defaultLdfFullPath, "") Then
                            If isAttached(dbName) Then _localSRV.detachDB(dbName, True)
                        End If
                        updateStatus = SubmitKey(license_key_info)
                    Case 2
                        dbName = "MCEGold_FT"

                        MainForm.localConnectToken.database = "MCEGold_FT"
                        _localSRV.closeConnection()
                        _localSRV = New belmemex.util.SQLSMO_Interface

                        _localSRV.initialize(MainForm.localConnectToken, False)
                        ' Mode 2 needs the local server install; without it nothing is written,
                        ' and the label says why.
                        If installObj.isSQLMCEGold_EEInstalled Then 'Utility is being installed.

                            ' When the attach flag is already set, only the key write and the
                            ' attach-flag update in the settings file happen, with no database
                            ' file work.
                            If _attachedFlag Then
                                updateStatus = SubmitKey(license_key_info)
                                If updateStatus Then
                                    'If utility is being repaired, Setup assumes the db is already setup properly so it is goign to do nothing.
                                    installObj.setAttachFlag(_dssFullPath)
                                End If

                            Else
                                ' A company name that differs from the one in the settings file
                                ' means the existing database is only replaced after the user
                                ' agrees.
                                If Not sameCompany(companyName) Then
                                    'Abort key update securely. No database files should be attached or detached.
                                    'Dont copy any db files either.
                                    If dbExists(mdfFullPath, ldfFullPath, dbcFullPath, defaultMdfFullPath, defaultLdfFullPath, "") Then
                                        Dim caption As String = MultiLang.Translate("Local Field Tester database detected")
                                        Dim ask_for_database_update As String = MultiLang.TranslateFormat("You have an existing local Field Tester database.{0}Do you wish to overwrite the local{0}Field Tester database?", Environment.NewLine)

                                        Try
                                            ' The question defaults to No, so pressing Enter keeps
                                            ' the existing database and skips the key write.
                                            If MessageBox.Show(ask_for_database_update, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, CType(0, MessageBoxOptions), False) = Windows.Forms.DialogResult.Yes Then

                                                ' Detaching first frees the files; validDBSetup with
                                                ' auto_copy True then overwrites them with the
                                                ' defaults, which are attached under the same name.
                                                If isAttached(dbName) Then
                                                    _localSRV.detachDB(dbName, True)
                                                    updateStatus = SubmitKey(license_key_info)
                                                    If updateStatus Then
                                                        If validDBSetup(mdfFullPath, ldfFullPath, defaultMdfFullPath, defaultLdfFullPath, True) Then
                                                            _localSRV.attachDB(dbName, mdfFullPath, ldfFullPath)
                                                        End If
                                                    End If
                                                Else
                                                    updateStatus = SubmitKey(license_key_info)
                                                    If updateStatus Then
                                                        If validDBSetup(mdfFullPath, ldfFullPath, defaultMdfFullPath, defaultLdfFullPath, True) Then
                                                            If Not isAttached(dbName) Then
                                                                _localSRV.attachDB(dbName, mdfFullPath, ldfFullPath)
                                                            End If
                                                        End If
                                                    End If

                                                End If

                                            Else 'do nothing.
                                                ' Declining leaves updateStatus False, so the key is
                                                ' not saved and this attempt counts as failed.
                                                ask_for_database_update = MultiLang.Translate("Databases are attached to this Key. Updates cannot be made without overwriting them. No change will be made")
                                                MessageBox.Show(ask_for_database_update, caption, MessageBoxButtons.OK)
                                                lblLicenseKeyDiscription.Text = MultiLang.Translate("Databases are attached to this Key. Updates cannot be made without overwriting them")
                                            End If

                                        Catch ex As Exception

                                            ' Any failure in the overwrite path, whether detach,
                                            ' key write, copy or attach, is reported as a server
                                            ' connection problem.
                                            MessageBox.Show(busymsg, busytitle, MessageBoxButtons.OK)
                                        End Try
                                    Else 'db not exist.
                                        ' No files were found, so a leftover attachment is
                                        ' dropped, the key written, and the default files copied
                                        ' into place and attached.
                                        If isAttached(dbName) Then
                                            _localSRV.detachDB(dbName, True)
                                        End If
                                        updateStatus = SubmitKey(license_key_info)
                                        If updateStatus Then
                                            If validDBSetup(mdfFullPath, ldfFullPath, defaultMdfFullPath, defaultLdfFullPath, True) Then
                                                Try
                                                    If Not isAttached(dbName) Then
                                                        _localSRV.attachDB(dbName, mdfFullPath, ldfFullPath)
                                                    End If
                                                Catch ex As Exception

                                                    MessageBox.Show(busymsg, busytitle, MessageBoxButtons.OK)
                                                End Try
                                            End If
                                        End If

                                    End If
                                Else 'Same company
                                    'Update database file as needed. May shut everything down if tester.edb is not present.
                                    dbExists(mdfFullPath, ldfFullPath, dbcFullPath, defaultMdfFullPath, defaultLdfFullPath, "")
                                    ' With the same company, the existing database is kept: it is
                                    ' detached around the key write and reattached afterwards, and
                                    ' server errors are shown without stopping the flow.
                                    Try
                                        If isAttached(dbName) Then _localSRV.detachDB(dbName, True)
                                    Catch ex As Exception
                                        MessageBox.Show(busymsg, busytitle, MessageBoxButtons.OK)
                                    End Try
                                    ' In this branch, the reattach below happens whether or not
                                    ' the key write succeeded.
                                    updateStatus = SubmitKey(license_key_info)
                                    ' Existing files are reattached as they are; the defaults are
                                    ' copied in first only when neither data file is found.
                                    If dbExists(mdfFullPath, ldfFullPath, dbcFullPath, defaultMdfFullPath, defaultLdfFullPath, "") Then
                                        Try
                                            If Not isAttached(dbName) Then
                                                _localSRV.attachDB(dbName, mdfFullPath, ldfFullPath)
                                            End If
                                        Catch ex As Exception

                                            MessageBox.Show(busymsg, busytitle, MessageBoxButtons.OK)
                                        End Try

                                    Else
                                        If validDBSetup(mdfFullPath, ldfFullPath, defaultMdfFullPath, defaultLdfFullPath, True) Then
                                            Try
                                                If Not isAttached(dbName) Then
                                                    _localSRV.attachDB(dbName, mdfFullPath, ldfFullPath)
                                                End If
                                            Catch ex As Exception

                                                MessageBox.Show(busymsg, busytitle, MessageBoxButtons.OK)
                                            End Try
                                        End If
                                    End If
                                End If

                            End If
                        Else
                            lblLicenseKeyDiscription.Text = MultiLang.TranslateFormat("Software required to run this type of utility is missing.{0}Please run the installation CD to install the missing software.{0}No changes were made.", Environment.NewLine)
                        End If

                    Case 4, 6
                        ' Modes 4 and 6 need no local database work.
                        updateStatus = SubmitKey(license_key_info)
                End Select

                ' The host's mode changes only after a successful write, so a failed attempt keeps
                ' the previous mode.
                If updateStatus Then
                    MainForm.applicationMode = (license_key_info.AppMode)
                End If
            Else
                lblLicenseKeyDiscription.Text = MultiLang.Translate("Please check your License information and click the 'Submit' button again.")
            End If
            ' Reached both by a key that fails to decode and by a finished mode branch; the early
            ' exits above do not count toward the limit.
            _tryCount += 1S
            If _fInitial Then 'If license key check is on formstart, the program can not proceed until 
                'the key is verified so hide this form 
                _fValidKey = updateStatus
                ' For example, two failed submits leave the form open; the third makes _tryCount
                ' 3, which is above 2, so the form hides with fValidKey False.
                If updateStatus Then
                    Me.Hide()
                ElseIf _tryCount > 2 Then
                    Me.Hide()
                End If
            End If
            ' Makes Back open a fresh startup form instead of returning to MyParent.
            If updateStatus Then
                _fileUpdated = True
            End If

            If _fInitial Then
                Me.Cursor = Cursors.Default
            Else
                ' The host's title takes the trimmed company name typed here, whether or not the
                ' write succeeded.
                MainForm.text = MultiLang.Translate("MCEGold Utility : ") & TextCompanyName.Text.Trim()
                MainForm.Cursor = Cursors.Default
            End If

        Catch ex As Exception
            ' No cursor reset happens on this path.
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to write the License Key - ") & Environment.NewLine & ex.Message, MultiLang.Translate("License Key error"))
        End Try
    End Sub

    ''' <summary>
    ''' method for text box key press event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SegKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Each typed character is upper-cased and encoded as ASCII. Only digits (48-57), capital
        ' letters (65-90) and backspace (8) pass, and a lower-case letter is let through as its
        ' capital, so 'k' becomes 'K'. A non-ASCII character encodes as '?' and is rejected. Text
        ' set through pasteKeyBT does not raise KeyPress and skips this filter.
        Dim theEncoding As System.Text.Encoding = System.Text.Encoding.ASCII
        Dim theASCII As Byte()
        theASCII = theEncoding.GetBytes(UCase(e.KeyChar))
        If (theASCII(0) >= 48 And theASCII(0) <= 57) Or (theASCII(0) >= 65 And theASCII(0) <= 90) Or theASCII(0) = 8 Then
            e.KeyChar = (UCase(e.KeyChar))
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' move focus from one text box to next
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SegKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Once a box holds five or more characters and its Tag is still 0, focus moves to the box
        ' whose TabIndex is one higher, for TabIndex 1 to 5. Tag is then set to 1, so later keys
        ' in that box never jump again. Any other TabIndex matches no case, and focus stays.
        If sender.textlength >= 5 And sender.tag = 0 Then
            Select Case CByte(sender.tabindex)
                Case 1
                    textSeg2.Focus()
                Case 2
                    textSeg3.Focus()
                Case 3
                    textSeg4.Focus()
                Case 4
                    textSeg5.Focus()
                Case 5
                    textSeg6.Focus()
            End Select
            sender.tag = 1
        End If
    End Sub
    ''' <summary>
    ''' Must run before any submit, because the settings path is used by the read-only step,
    ''' SubmitKey and sameCompany; it also clears an override left by a previous key.
    ''' </summary>
    Public Sub formInitialize(ByVal dss_full_path As String, default_sql_password As String)

        _internalKeyOverride = False
        _dssFullPath = dss_full_path
        _defaultPassword = default_sql_password
    End Sub

    ''' <summary>
    ''' Joins the six boxes into the same hyphenated string that validateKey decoded and reads the
    ''' service pack version from setup.isn. It passes both, with the decoded info and the settings
    ''' folder, to WriteLicenseKey. The label reports the outcome, and the Boolean result decides
    ''' every mode branch's follow-up.
    ''' </summary>
    Public Function SubmitKey(ByVal license_key_info As MCEGoldKeyInfo) As Boolean
        Dim companyName As String = TextCompanyName.Text.Trim()
        Dim _temp As String = (textSeg1.Text &
                 "-" & textSeg2.Text &
                 "-" & textSeg3.Text &
                 "-" & textSeg4.Text &
                 "-" & textSeg5.Text &
                 "-" & textSeg6.Text)
        Dim install_obj As New installations

        Dim file_path As String

        file_path = Path.Combine(Application.StartupPath, "setup.isn")
        Dim sp_ver As String = install_obj.getSPVersion(file_path)

        If WriteLicenseKey(_temp, companyName, license_key_info, _defaultPassword, Directory.GetParent(_dssFullPath).FullName, sp_ver, MainForm.localConnectToken) Then
            lblLicenseKeyDiscription.Text = MultiLang.Translate("The License Key has been validated and updated successfully")
            Return True
        Else
            lblLicenseKeyDiscription.Text = MultiLang.Translate("Please check your License information and click the 'Submit' button again.")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Finds the install folder from the DataSync.dll entry in the .reg file beside the database
    ''' catalog, then builds the mode 2 data file paths and the default file paths under its db
    ''' folder. The ByRef paths are set before the existence test, so callers can use them even when
    ''' False comes back, unless an exception hits first and leaves them unchanged.
    ''' </summary>
    Public Function dbExists(ByRef mdf_file_path As String, ByRef ldf_file_path As String, ByRef return_dbc_path As String,
                             ByRef default_mdf_file_path As String, ByRef default_ldf_file_path As String,
                             Optional ByVal dbc_full_path As String = "") As Boolean

        Dim bypass_others As Boolean = False
        Dim mce_ee_install_location As String = ""
        Dim parent_dir As String = ""
        Dim regDS As New DataSet
        Dim dbc_reg_file_path As String
        Dim dr As DataRow
        Dim dataSync_service_location = ""

        ' A startup folder ending in bin moves up two levels, any other moves up one; the DataSync
        ' prefix is appended to that folder.
        parent_dir = Directory.GetParent(Application.StartupPath).ToString
        If Application.StartupPath.EndsWith("bin") Then
            parent_dir = Directory.GetParent(parent_dir).ToString
        End If

        ' An explicit catalog path wins, otherwise the host's dbcFullPath is used; the .reg path
        ' is the same name with .dbc swapped for .reg.
        If dbc_full_path <> "" Then
            dbc_reg_file_path = dbc_full_path.Replace(".dbc", ".reg")
            return_dbc_path = dbc_full_path
        Else
            dbc_reg_file_path = MainForm.dbcFullPath.Replace(".dbc", ".reg")
            return_dbc_path = MainForm.dbcFullPath
        End If

        Try

            regDS = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(dbc_reg_file_path)

            If Not regDS Is Nothing Then

                For Each dr In regDS.Tables("assembly").Rows
                    ' Backslashes become the platform separator before the search, so a stored
                    ' Windows-style path still matches.
                    dataSync_service_location = dr.Item("ServiceLocation").ToString.Replace("\"c, IO.Path.DirectorySeparatorChar)
                    If InStr(dataSync_service_location, Path.DirectorySeparatorChar & "DataSync.dll") Then
                        Dim temp(1) As String
                        ' The first matching row wins; temp(0) from the split is appended to the
                        ' parent folder.
                        belmemex.util.SQLSMO_Interface.tokenizer(dataSync_service_location, Path.DirectorySeparatorChar & "DataSync.dll", temp)
                        mce_ee_install_location = parent_dir & temp(0)
                        Exit For
                    End If
                Next
            End If

            ' If no row matched, the install location is still empty, so these become relative
            ' paths starting at db.
            mce_ee_install_location = Path.Combine(mce_ee_install_location, "db")
            mdf_file_path = Path.Combine(mce_ee_install_location, "MCEGold_FT" & Path.DirectorySeparatorChar & "belmemex_db_ft.mdf")
            ldf_file_path = Path.Combine(mce_ee_install_location, "MCEGold_FT" & Path.DirectorySeparatorChar & "belmemex_db_ft.ldf")
            default_mdf_file_path = Path.Combine(mce_ee_install_location, "default" & Path.DirectorySeparatorChar & "default.mdf")
            default_ldf_file_path = Path.Combine(mce_ee_install_location, "default" & Path.DirectorySeparatorChar & "default.ldf")
            ' Either data file on its own counts as an existing database.
            If File.Exists(mdf_file_path) Or File.Exists(ldf_file_path) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' A missing assembly table or an unreadable file lands here as False, with the ByRef
            ' paths not set.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The result is whatever IsDBAttached leaves in tf, which starts False.
    ''' </summary>
    Public Function isAttached(ByVal database_name As String) As Boolean
        Dim tf As Boolean = False
        _localSRV.IsDBAttached(database_name, tf, True)
        Return tf
    End Function

    ''' <summary>
    ''' The destination folder is two levels above the default .mdf, with MCEGold_FT appended, which
    ''' is the same layout dbExists builds.
    ''' </summary>
    Public Function copyDB(ByVal mdf_full_path As String, ByVal ldf_full_path As String, ByVal default_mdf_full_path As String, ByVal default_ldf_full_path As String) As Boolean
        Dim program_data_directory As String = (Directory.GetParent(Directory.GetParent(default_mdf_full_path).ToString)).ToString
        Dim destinationDir As String = Path.Combine(program_data_directory, "MCEGold_FT")


        Try
            If Not Directory.Exists(destinationDir) Then Directory.CreateDirectory(destinationDir)
            ' Old files are deleted first because File.Copy without the overwrite flag throws when
            ' the target exists; an error after a delete returns False with the old files already
            ' gone.
            If File.Exists(mdf_full_path) Then File.Delete(mdf_full_path)
            If File.Exists(ldf_full_path) Then File.Delete(ldf_full_path)

            File.Copy(default_mdf_full_path, mdf_full_path)
            File.Copy(default_ldf_full_path, ldf_full_path)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns whether usable data files are in place. If either default file is missing, the user
    ''' is told and False is returned before any copy.
    ''' </summary>
    Public Function validDBSetup(ByVal mdf_full_path As String, ByVal ldf_full_path As String, ByVal default_mdf_full_path As String, ByVal default_ldf_full_path As String,
                              Optional ByVal auto_copy As Boolean = False) As Boolean

        Dim user_confirmed_update As Boolean = True
        Dim file_exists As Boolean = True
        Dim db_dir_exists As Boolean = True
        ' Parent folder of the target .mdf; when it is absent, the prompt says the database files
        ' are missing.
        Dim program_data_directory As String = Directory.GetParent(mdf_full_path).ToString
        Dim msgBoxTitle As String = MultiLang.Translate("Files not found")
        Dim message As String = ""

        If Not File.Exists(default_mdf_full_path) Or Not File.Exists(default_ldf_full_path) Then
            message = MultiLang.TranslateFormat("One or more database files are missing.{0}Please run the repair from the MCEGold installation CD.", Environment.NewLine)
            MessageBox.Show(message, msgBoxTitle, MessageBoxButtons.OK)
            db_dir_exists = False
            file_exists = False
            Return file_exists
        End If


        ' user_confirmed_update is True, so this case runs when auto_copy is True and the defaults
        ' are copied without asking; every call in this form passes True.
        Select Case auto_copy
            Case user_confirmed_update
                If (db_dir_exists) Then file_exists = copyDB(mdf_full_path, ldf_full_path, default_mdf_full_path, default_ldf_full_path)
            Case Else
                ' With auto_copy False, the user is asked before any overwrite, and the question
                ' defaults to No.
                If Not Directory.Exists(program_data_directory) Then
                    message = MultiLang.TranslateFormat("The database files are missing.{0}Do you wish to use the default files?{0}Selecting 'Yes' will overwrite your current database.", Environment.NewLine)

                    Dim result As DialogResult = MessageBox.Show(message, msgBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, CType(0, MessageBoxOptions), False)
                    If result = Windows.Forms.DialogResult.Yes Then
                        If (db_dir_exists) Then
                            file_exists = copyDB(mdf_full_path, ldf_full_path, default_mdf_full_path, default_ldf_full_path)
                        Else
                            message = MultiLang.TranslateFormat("One or more database files are missing.{0}Please run the repair from the MCEGold installation CD.", Environment.NewLine)
                            MessageBox.Show(message, msgBoxTitle, MessageBoxButtons.OK)
                            file_exists = False
                        End If
                    Else 'user selected "No"
                        message = MultiLang.TranslateFormat("Necessary files are missing.{0}No changes will be made", Environment.NewLine)
                        MessageBox.Show(message, MultiLang.Translate("Invalid setup"),
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                        file_exists = False
                    End If

                Else
                    ' The folder exists but a data file is missing, so the same Yes/No prompt is
                    ' shown.
                    If Not File.Exists(mdf_full_path) Or Not File.Exists(ldf_full_path) Then
                        message = MultiLang.TranslateFormat("One or more of your database files are missing.{0}Do you wish to use the default files?{0}Selecting 'Yes' will overwrite your current database.", Environment.NewLine)
                        Dim result As DialogResult = MessageBox.Show(message, msgBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, CType(0, MessageBoxOptions), False)
                        If result = Windows.Forms.DialogResult.Yes Then
                            If (db_dir_exists) Then
                                file_exists = copyDB(mdf_full_path, ldf_full_path, default_mdf_full_path, default_ldf_full_path)
                            Else
                                message = MultiLang.TranslateFormat("One or more database files are missing.{0}Please run the repair from the MCEGold installation CD.", Environment.NewLine)
                                MessageBox.Show(message, msgBoxTitle, MessageBoxButtons.OK)
                                file_exists = False
                            End If
                        Else 'user selected "No"
                            message = MultiLang.TranslateFormat("Necessary files are missing.{0}No changes will be made", Environment.NewLine)
                            MessageBox.Show(message, MultiLang.Translate("Invalid setup"),
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                            file_exists = False
                        End If
                    Else 'database files exist
                        ' Both files exist, so nothing is copied and True is returned.
                        file_exists = True
                    End If
                End If

        End Select

        Return file_exists
    End Function

    ''' <summary>
    ''' Check if the company name is the same as from the existing installation.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function sameCompany(ByVal company_name As String) As Boolean
        ' Compares the trimmed, lower-cased name with the name in the first row of the license_to
        ' table in the settings file, so " North Works " matches "north works". A missing file or
        ' table gives False; a table with no rows throws to the caller.
        Dim utilitySettingsDs As New DataSet
        Dim licenseToName As String = ""
        Dim result As Boolean = False

        utilitySettingsDs = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(_dssFullPath)
        If Not utilitySettingsDs Is Nothing Then
            If utilitySettingsDs.Tables.Contains("license_to") Then
                licenseToName = utilitySettingsDs.Tables("license_to").Rows(0)("name").ToString
                If company_name.Trim.ToLower = licenseToName.Trim.ToLower Then
                    result = True
                Else
                    result = False
                End If
            Else
                result = False
            End If
        Else
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' The key is the six boxes joined by hyphens, such as AAAAA-BBBBB-CCCCC-DDDDD-EEEEE-FFFFF, and
    ''' is decoded together with the trimmed company name. Any decode exception becomes False, with
    ''' AppMode set to Invalid, so callers must check the result before using the info.
    ''' </summary>
    Public Function validateKey(ByRef license_key_info As MCEGoldKeyInfo) As Boolean


        Dim companyName As String = TextCompanyName.Text.Trim()
        Dim mceGoldKeyBool As Boolean = False
        Dim key As String
        Dim classStartObj As New ClassStart
        Dim legalFlagArray(7) As Boolean
        'Array to hold flags for a characters in the license key (currently there are 6 characters)
        Dim arrayBool(7) As Boolean
        'Array to hold flags for 3 blocks of license key information. Each block contains 4 characters.
        Dim blockBool(2) As Boolean

        key = (textSeg1.Text &
                     "-" & textSeg2.Text &
                     "-" & textSeg3.Text &
                     "-" & textSeg4.Text &
                     "-" & textSeg5.Text &
                     "-" & textSeg6.Text)

        Try
            license_key_info = MCEGoldKeyDecoder.DecodeKey(key, companyName)
            mceGoldKeyBool = True
        Catch ex As Exception
            license_key_info.AppMode = belmemex.util.AppMode.Invalid
            mceGoldKeyBool = False
        End Try
        Return mceGoldKeyBool
    End Function

    ''' <summary>
    ''' Deletes the MSEE Admin.lnk shortcut under the fixed Start Menu folder if present, and
    ''' returns False whether or not a file was deleted.
    ''' </summary>
    Public Function removeShortCut() As Boolean
        Dim parentDir As String = (("C:" & Path.DirectorySeparatorChar & "Documents and Settings" & Path.DirectorySeparatorChar & "All Users" & Path.DirectorySeparatorChar & "Start Menu" & Path.DirectorySeparatorChar & "Programs" & Path.DirectorySeparatorChar & "BelmeMex Corporation"))
        Dim bolExists As Boolean = False

        If File.Exists(Path.Combine(parentDir, "MSEE Admin.lnk")) = True Then
            File.Delete(Path.Combine(parentDir, "MSEE Admin.lnk"))
        End If

        Return bolExists

    End Function

    ''' <summary>
    ''' True only when both the folder and the shortcut file exist.
    ''' </summary>
    Public Function shortCutExists() As Boolean
        Dim parentDir As String = (("C:" & Path.DirectorySeparatorChar & "Documents and Settings" & Path.DirectorySeparatorChar & "All Users" & Path.DirectorySeparatorChar & "Start Menu" & Path.DirectorySeparatorChar & "Programs" & Path.DirectorySeparatorChar & "BelmeMex Corporation"))
        Dim bolExists As Boolean = False

        Dim di As New IO.DirectoryInfo(parentDir)
        If (di.Exists) Then
            If File.Exists(Path.Combine(parentDir, "MSEE Admin.lnk")) = True Then
                bolExists = True
            Else
                bolExists = False
            End If
        Else
            bolExists = False
        End If
        Return bolExists

    End Function

    ''' <summary>
    ''' Compares names case-insensitively against the trimmed argument and stops at the first match.
    ''' Process.ProcessName has no file extension, so pass "myapp" rather than "myapp.exe".
    ''' </summary>
    Public Function isProcessRunning(ByVal process_name As String) As Boolean
        Dim processList() As Diagnostics.Process = Diagnostics.Process.GetProcesses
        Dim processInst As Diagnostics.Process
        Dim bolProcessRunning As Boolean = False

        For Each processInst In processList
            If LCase(processInst.ProcessName.ToString) = process_name.ToLower.Trim() Then
                bolProcessRunning = True
                Exit For
            End If
        Next

        Return bolProcessRunning
    End Function

    ''' <summary>
    ''' Checks that the key being entered can be used to update
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isValidLicenseChange(ByVal intended_app_mode As belmemex.util.AppMode, intended_model_id As Integer, Optional label_obj As Object = Nothing) As Boolean

        ' Decides whether the installed license may be replaced by one with the intended mode and
        ' model. The current license is read from the .dss settings file in a UI folder beside the
        ' startup folder.
        Dim rtn As Boolean = False
        Dim reason As String = ""
        Dim mceEEInstallPath As String
        Dim db_app_settings_full_path As String
        Dim applicationSettingsDs As New DataSet

        Dim mce_utility_license_mode As belmemex.util.AppMode
        Dim mce_utility_license_model_name As String

        Dim current_manufacturer As Integer = 0

        mceEEInstallPath = Directory.GetParent(Application.StartupPath).ToString
        ' Running from a folder ending in bin, or with an override key, skips the check entirely;
        ' a missing settings file also returns True.
        If Application.StartupPath.ToLower.EndsWith("bin") Or _internalKeyOverride Then
            Return True
        End If
        mceEEInstallPath = Path.Combine(mceEEInstallPath, "UI")
        db_app_settings_full_path = Path.Combine(mceEEInstallPath, "MCEGold.dss")

        If File.Exists(db_app_settings_full_path) Then
            Try
                applicationSettingsDs = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(db_app_settings_full_path)

                ' Only the first row of the appmode and model tables is read; a missing table or
                ' row throws and is caught below as False, with no message.
                mce_utility_license_mode = applicationSettingsDs.Tables("appmode").Rows(0)("mode")
                mce_utility_license_model_name = applicationSettingsDs.Tables("model").Rows(0)("name")

                ' The manufacturer code comes from letters in the current model name: 'h' gives 1
                ' and is tested first, 'm' gives 2, and neither gives 0, so a name containing both
                ' letters gives 1.
                If mce_utility_license_model_name.ToLower.Trim.Contains("h") Then
                    current_manufacturer = 1
                ElseIf mce_utility_license_model_name.ToLower.Trim.Contains("m") Then
                    current_manufacturer = 2
                End If

                ' Allowed mode changes: to 1 only from 1, to 2 from 1 or 2, to 4 only from 4, and
                ' to 6 only from 6; any other target is refused.
                Select Case intended_app_mode
                    Case 1
                        If mce_utility_license_mode = 1 Then
                            rtn = True
                        Else
                            reason = MultiLang.Translate("License change to Stand Alone is not allowed.")
                            rtn = False
                        End If
                    Case 2
                        If mce_utility_license_mode = 1 Or mce_utility_license_mode = 2 Then
                            rtn = True
                        Else
                            reason = MultiLang.Translate("License change to Field Tester is not allowed.")
                            rtn = False
                        End If
                    Case 4
                        If mce_utility_license_mode = 4 Then
                            rtn = True
                        Else
                            reason = MultiLang.Translate("License change to Desktop is not allowed.")
                            rtn = False
                        End If
                    Case 6
                        If mce_utility_license_mode = 6 Then
                            rtn = True
                        Else
                            reason = MultiLang.Translate("License change to Stationay Tester is not allowed.")
                            rtn = False
                        End If
                    Case Else
                        reason = MultiLang.Translate("License change is not allowed.")
                        rtn = False
                End Select

                If rtn Then
                    ' Once the mode passes, the intended model id must fit the current
                    ' manufacturer code. Ids 17-26 need 2, ids 11-16 and 27-30 need 1, and any
                    ' other id needs 0. For example, model 20 against a current name containing
                    ' 'h' (code 1) is refused.
                    If intended_model_id >= 17 And intended_model_id <= 26 Then
                        If current_manufacturer <> 2 Then rtn = False
                    ElseIf (intended_model_id >= 11 And intended_model_id <= 16) Or (intended_model_id >= 27 And intended_model_id <= 30) Then
                        If current_manufacturer <> 1 Then rtn = False

                    Else
                        If current_manufacturer <> 0 Then rtn = False
                    End If
                End If

                ' Every refusal, by mode or by model, ends with the same reinstall message,
                ' replacing any reason set above.
                If Not rtn Then
                    reason = MultiLang.TranslateFormat("This type of License change requires a{0}reinstallation of the MCEGold software.", Environment.NewLine)

                    ' label_obj is only tested for Nothing; the text always goes to this form's
                    ' description label.
                    If (label_obj IsNot Nothing) Then lblLicenseKeyDiscription.Text = reason & Environment.NewLine & Environment.NewLine &
                        MultiLang.Translate("No changes were made.")
                    MessageBox.Show(reason, MultiLang.Translate("MCEGold Utility"),
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                rtn = False
            End Try
        Else
            rtn = True
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Only modes 1 and 2 are checked, and every other mode passes. Model ids above 10 pass on any
    ''' OS; lower ids need the first dotted part of the OS string to be 5 or less, so "5.1" passes
    ''' and "6.1" fails.
    ''' </summary>
    Public Function validKeyToOS(ByVal application_mode As belmemex.util.AppMode, model_id As Integer) As Boolean
        Dim installObj As New installations

        'Don't get OS info unless needed.
        Dim os As String

        Dim rtnBool As Boolean = False

        Try
            If _internalKeyOverride Then
                Return True
            End If

            ' Queried only after the override check; an error here or in the parse below returns
            ' False.
            os = getOSInformation(True, True)

            If application_mode = 2 Or application_mode = 1 Then

                If model_id > 10 Then 'New style mtype reader Mxxx.
                    rtnBool = True
                Else 'PD arm or 100
                    ' The string part is compared with 5 through late-bound numeric conversion, so
                    ' a non-numeric prefix throws and is caught as False.
                    Dim version As String = os.Split(".")(0)
                    If version <= 5 Then
                        rtnBool = True
                    End If
                End If
            Else
                rtnBool = True
            End If
        Catch ex As Exception
            rtnBool = False
        End Try

        Return rtnBool
    End Function

    ''' <summary>
    ''' Sets the override when the id matches one of the four listed. Nothing here clears it, so it
    ''' lasts until formInitialize runs again.
    ''' </summary>
    Public Sub setInternalOverride(company_id As Integer)
        Dim override_company_ids As List(Of Integer) = New List(Of Integer)

        override_company_ids.Add(1008)
        override_company_ids.Add(1160)
        override_company_ids.Add(1123)
        override_company_ids.Add(1021)

        For Each company In override_company_ids
            If company_id = company Then
                _internalKeyOverride = True
                Exit For
            End If
        Next
    End Sub

    Public Function isMCEOnly(ByVal model_id As Integer) As Boolean

        Dim rtn As Boolean = False
        Dim lockout As Integer
        ' Looks up the model's lockout value in model.def in the Req folder under the startup
        ' folder.
        Dim model_def_full_path As String = Path.Combine(Application.StartupPath, "Req", "model.def")
        Try
            Dim ins As New installations

            lockout = ins.getLockoutComponentName(model_id, model_def_full_path)

            ' Only a lockout value of 2 gives True; any lookup error leaves False.
            If lockout = 2 Then rtn = True
        Catch ex As Exception
            'do nothing
        End Try


        Return rtn
    End Function


#End Region 'Public Methods

    ''' <summary>
    ''' The trimmed clipboard text must split on '-' into exactly six parts. Each part goes to the
    ''' box at the same position. Setting Text directly does not raise KeyPress, so pasted parts
    ''' skip the upper-case filter, and empty parts, as in "A--B-C-D-E", are accepted.
    ''' </summary>
    Private Sub pasteKeyBT_Click(sender As Object, e As EventArgs) Handles pasteKeyBT.Click
        'Check the nature of the data on the clipboard, and see if it is a license key
        If System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then

            Dim licenseKey As String = System.Windows.Forms.Clipboard.GetText()
            licenseKey = licenseKey.Trim
            Dim keyParts As String()
            keyParts = licenseKey.Split("-")
            If (keyParts.Length = 6) Then
                Dim index As Integer = 0
                For Each part As String In keyParts
                    ' index advances with the loop, so keyParts(index) is the same string as part.
                    pastKeyToKeySegmentTextBox(keyParts(index), index)
                    index = index + 1
                Next

            Else
                MessageBox.Show(belmemex.util.MultiLang.Translate("Invalid Key length"))
            End If


        Else
            MessageBox.Show(belmemex.util.MultiLang.Translate("No data in clip board, please copy license text"))
        End If
    End Sub
    ''' <summary>
    ''' Positions 0 to 5 map to boxes 1 to 6; any other position is ignored.
    ''' </summary>
    Private Sub pastKeyToKeySegmentTextBox(ByVal segment_text As String, ByVal segment_id As Integer)
        Select Case segment_id
            Case 0
                textSeg1.Text = segment_text
            Case 1
                textSeg2.Text = segment_text
            Case 2
                textSeg3.Text = segment_text
            Case 3
                textSeg4.Text = segment_text
            Case 4
                textSeg5.Text = segment_text
            Case 5
                textSeg6.Text = segment_text
        End Select
    End Sub
End Class
