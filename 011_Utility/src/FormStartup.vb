' A startup menu reads license data from the file at MainForm.dssFullPath, adapts its labels,
' panels and database button to the licensed application mode, and opens other screens through
' ClassEvents.LoadNextForm. MainForm must be assigned before formInitialize runs, because every
' path and connection token comes from it. Members on MainForm are reached through an Object
' reference, so they are resolved at run time. getCompanyName, getAppMode and isMseries each parse
' the license file again. _applicationMode is set in formInitialize and later passed on by
' FormFTDatabase_Click.
Imports belmemex.util

Public Class FormStartup
    Inherits Form

    Public MyParent As Object
    Public MainForm As Object

    ''' <summary>
    ''' Holds the zero AppMode value until formInitialize stores the mode read by getAppMode.
    ''' </summary>
    Private _applicationMode As AppMode = CType(0, AppMode)

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub
    Public Sub formInitialize()
        'Retrieve license information from DSS file and set label for the main form

        Dim companyName As String
        ' Returns "-1" when the file cannot be read or has no license_to table, and then the title
        ' is left alone.
        companyName = getCompanyName(MainForm.dssFullPath)

        _applicationMode = getAppMode(MainForm.dssFullPath)

        ' The colon check keeps the suffix from being added twice if formInitialize runs again.
        ' For example, "Title" becomes "Title : X" once. A title that already contains a colon is
        ' never changed.
        If companyName <> "-1" And Not MainForm.text.contains(":") Then
            MainForm.text = MainForm.text & " : " & companyName
        End If

        ' The string mode is matched against "1", "2", "3", "4" and "6". Any other value,
        ' including "-1" from a failed read, matches no case and leaves every control as the
        ' designer set it.
        Select Case _applicationMode
            Case "1"
                versionLabel.Text = MultiLang.Translate("Version: Stand Alone")
                If isMseries(MainForm.dssFullPath) Then
                End If
                serverKeyGB.Visible = False
                ' databaseBtn has no Handles clause, so it is wired only here. Both handlers are
                ' removed before one is added, so repeated calls leave exactly one handler.
                ' Removing a handler that is not attached has no effect.
                RemoveHandler databaseBtn.Click, AddressOf FormFTDatabase_Click
                RemoveHandler databaseBtn.Click, AddressOf pbDataBase_Click
                AddHandler databaseBtn.Click, AddressOf pbDataBase_Click

            Case "2"
                versionLabel.Text = MultiLang.Translate("Version: Field Tester")
                If isMseries(MainForm.dssFullPath) Then
                End If
                serverKeyGB.Visible = False
                RemoveHandler databaseBtn.Click, AddressOf pbDataBase_Click
                RemoveHandler databaseBtn.Click, AddressOf FormFTDatabase_Click
                AddHandler databaseBtn.Click, AddressOf FormFTDatabase_Click
            Case "3"
                versionLabel.Text = MultiLang.Translate("Version: Network Tester")
                RemoveHandler databaseBtn.Click, AddressOf FormFTDatabase_Click
                RemoveHandler databaseBtn.Click, AddressOf pbDataBase_Click
                AddHandler databaseBtn.Click, AddressOf pbDataBase_Click
            Case "4"
                versionLabel.Text = MultiLang.Translate("Version: Network Desktop")
                ' Mode "4" is the only case that shows DatabaseGB and the server key group.
                DatabaseGB.Visible = True
                serverKeyGB.Visible = True
                RemoveHandler databaseBtn.Click, AddressOf pbDataBase_Click
                RemoveHandler databaseBtn.Click, AddressOf FormFTDatabase_Click
                AddHandler databaseBtn.Click, AddressOf FormFTDatabase_Click
            Case "6"
                versionLabel.Text = MultiLang.Translate("Version: Workstation")
                serverKeyGB.Visible = False
                RemoveHandler databaseBtn.Click, AddressOf pbDataBase_Click
                RemoveHandler databaseBtn.Click, AddressOf FormFTDatabase_Click
                AddHandler databaseBtn.Click, AddressOf FormFTDatabase_Click
        End Select

    End Sub
    ''' <summary>
    ''' Returns True when the first model name contains the letter m in either case. There is no Try
    ''' block, so a missing model table or row throws to the caller.
    ''' </summary>
    Public Function isMseries(ByVal dss_full_path As String) As Boolean
        Dim o_DSSfile As DataSet = New DataSet()
        Dim m_ser As Boolean = False
        o_DSSfile = General.getEncodedXMLFileWithUnknownEncoding(dss_full_path)
        Dim model As String = o_DSSfile.Tables("model").Rows(0)("name").ToString

        If model.ToLower.Contains("m") Then
            m_ser = True
        End If
        Return m_ser
    End Function
    Public Function getAppMode(ByVal dss_full_path As String) As String
        Dim o_appmode As DataSet = New DataSet()
        Dim appModeString As String = "-1" ' set to -1 so we know if error unknown
        Try
            o_appmode = General.getEncodedXMLFileWithUnknownEncoding(dss_full_path)
            If Not o_appmode Is Nothing Then
                ' With several appmode rows, "6" takes priority over "2". For example, rows 2 and
                ' 6 give "6", while rows 3 and 4 match neither and give "-1".
                If o_appmode.Tables("appmode").Rows.Count > 1 Then
                    Dim modeOrder() As String = {"6", "2"}
                    For i As Integer = 0 To modeOrder.Length - 1
                        Dim drow() As DataRow = o_appmode.Tables("appmode").Select("mode='" & modeOrder(i) & "'")
                        If drow.Length > 0 Then
                            appModeString = modeOrder(i)
                            Exit For
                        End If
                    Next
                Else
                    ' With a single row, its mode is used as it stands. An empty table throws here
                    ' and is handled by the Catch below.
                    appModeString = o_appmode.Tables("appmode").Rows(0)("mode").ToString

                End If
            Else 'load demo modes default

                MessageBox.Show(MultiLang.Translate("Invalid License Information"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ' Any failure, such as an unreadable file or a missing appmode table, shows the
            ' message and returns "-1".
            MessageBox.Show(MultiLang.Translate("Invalid License Information"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return appModeString
    End Function
    Public Function getCompanyName(ByVal dss_full_path As String) As String
        Dim o_license_to As DataSet = New DataSet()
        Dim drow As DataRow
        Dim CompanyString As String = "-1" ' set to -1 so we know if error unknown
        Try
            o_license_to = General.getEncodedXMLFileWithUnknownEncoding(dss_full_path)
            If Not o_license_to Is Nothing Then
                ' A missing license_to table returns "-1" without a message. A table with no rows
                ' throws and shows the message.
                If o_license_to.Tables.Contains("license_to") Then
                    drow = o_license_to.Tables("license_to").Rows(0)
                    CompanyString = drow("name")
                End If

            Else 'load demo modes default
                MessageBox.Show(MultiLang.Translate("Invalid License Information"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Invalid License Information"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Return CompanyString
    End Function
    ''' <summary>
    ''' One handler serves all four buttons, and it changes MainForm's cursor, not the cursor of
    ''' this form.
    ''' </summary>
    Private Sub pbCal_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles databaseBtn.MouseEnter, licenseKeyBtn.MouseEnter, serverKeyBtn.MouseEnter, infoBtn.MouseEnter
        MainForm.Cursor = Cursors.Hand
    End Sub

    Private Sub pbCal_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles databaseBtn.MouseLeave, licenseKeyBtn.MouseLeave, serverKeyBtn.MouseLeave, infoBtn.MouseLeave
        MainForm.Cursor = Cursors.Default
    End Sub

    Private Sub pbCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim f As New FormCalibration
        ClassEvents.LoadNextForm(MainForm, Me, f)

    End Sub
    Private Sub pbDataBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim f As New FormDataBase
        ' The wait cursor covers the possibly slow database setup and is restored before the
        ' screen switches.
        MainForm.Cursor = Cursors.WaitCursor
        f.formInitialize(MainForm.localConnectToken)
        MainForm.Cursor = Cursors.Default
        ClassEvents.LoadNextForm(MainForm, Me, f)
    End Sub
    Private Sub FormFTDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim f As New FormFTDatabase
        MainForm.Cursor = Cursors.WaitCursor
        ' This handler is attached only in modes "2", "4" and "6". The stored mode goes along so
        ' the next form knows which mode it runs under.
        f.formInitialize(MainForm.localConnectToken, MainForm.netConnectToken, MainForm.dbcFullPath, MainForm.defaultSQLPassword, _applicationMode)
        MainForm.Cursor = Cursors.Default
        ClassEvents.LoadNextForm(MainForm, Me, f)
    End Sub

    Private Sub pdInitial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim f As New FormInitial
        ClassEvents.LoadNextForm(MainForm, Me, f)
    End Sub

    Private Sub pbLicenseKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles licenseKeyBtn.Click
        Dim f As New FormLicenseKey
        ' The license key screen gets the same license file path that this form read its mode
        ' from.
        f.formInitialize(MainForm.dssFullPath, MainForm.defaultSQLPassword)
        ClassEvents.LoadNextForm(MainForm, Me, f)
    End Sub

    Private Sub pbServerKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles serverKeyBtn.Click
        Dim f As New FormServerKey
        f.formInitialize(MainForm.netConnectToken)
        ' The screen opens only when FormServerKey reports a valid connection after initializing.
        ' Otherwise the user stays on this form without a message.
        If f.fValidConnection Then
            ClassEvents.LoadNextForm(MainForm, Me, f)
        End If

    End Sub

    Private Sub pbInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles infoBtn.Click
        Dim f As New FormInformation
        ' formInitialize returns False when the information cannot be read, and then a message is
        ' shown instead of switching screens.
        If f.formInitialize(MainForm.dssFullPath) Then
            ClassEvents.LoadNextForm(MainForm, Me, f)
        Else
            MessageBox.Show(MultiLang.Translate("Information could not be retrieved. The form will not load."), MultiLang.Translate("Form error"), MessageBoxButtons.OK)
        End If
    End Sub
    Public Sub Back()


    End Sub

    ''' <summary>
    ''' Both owner references are cleared before closing and disposing, so this form keeps no links
    ''' to them afterwards. Any later handler that touches MainForm would fail.
    ''' </summary>
    Public Sub CloseForm()
        MyParent = Nothing
        MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub busBtn_Click(sender As Object, e As EventArgs) Handles busBtn.Click
        Dim f As New FormBusInfo
        ' The bus information screen takes the path held in MainForm.dbcFullPath, not the license
        ' file path.
        f.formInitialize(MainForm.dbcFullPath)
        ClassEvents.LoadNextForm(MainForm, Me, f)
    End Sub
End Class
