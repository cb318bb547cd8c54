' Lets a user enter a six-segment server license key and a company name, decodes the key, and
' writes the licensed enterprise, seat, site, server type and optional subscription dates into the
' encoded settings blob held in the db_info table. formInitialize must run first: it checks the
' connection token, stores it and fills the display labels through displayServerKey. The submit
' handler calls decodeServerKey, which gets the key data from validateKey. It then merges that
' data into a dataset loaded from the UserRight.def file and saves the dataset's encoded XML back
' to the database. Key handlers wired in the constructor limit each segment to digits and letters
' and move focus forward as segments fill.
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json
Imports System.Windows.Forms

Public Class FormServerKey
    ''' <summary>
    ''' Late-bound references assigned by the caller; MainForm receives every cursor change and both
    ''' are passed to ClassEvents.Back, so they need to be set before those paths run.
    ''' </summary>
    Public MyParent, MainForm As Object
    ''' <summary>
    ''' Becomes True only after formInitialize accepts the token and displayServerKey returns
    ''' without throwing.
    ''' </summary>
    Private _fValidConnection As Boolean = False

    Public ReadOnly Property fValidConnection As Boolean
        Get
            Return _fValidConnection
        End Get
    End Property

    ''' <summary>
    ''' Set in formInitialize and read by both database reads and the save; it stays Nothing when
    ''' the token is rejected.
    ''' </summary>
    Private _connectionToken As belmemex.util.ConnectionToken

    ''' <summary>
    ''' Hands navigation back to ClassEvents with both references, then closes and disposes this
    ''' form.
    ''' </summary>
    Sub Back()
        ClassEvents.Back(MainForm, MyParent)
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The parent is asked to close first; both references are then cleared before this form closes
    ''' and disposes itself.
    ''' </summary>
    Sub CloseForm()
        MyParent.CloseForm()
        MyParent = Nothing
        MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The cursor is changed on MainForm rather than on this form.
    ''' </summary>
    Private Sub pbSubmit_MouseEnter(sender As Object, e As EventArgs) Handles submitBtn.MouseEnter
        MainForm.Cursor = Cursors.Hand
    End Sub
    Private Sub pbSubmit_MouseLeave(sender As Object, e As EventArgs) Handles submitBtn.MouseLeave
        MainForm.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Starts input in the company name, which decoding and the saved enterprise name both depend
    ''' on.
    ''' </summary>
    Private Sub FormLicenseKey_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextCompanyName.Focus()
    End Sub

    ''' <summary>
    ''' Decodes the entered key, merges its values into the UserRight.def dataset and saves the
    ''' encoded result to the first matching db_info row.
    ''' </summary>
    Private Sub pbSubmit_Click(sender As Object, e As EventArgs) Handles submitBtn.Click

        Dim ent_id As String = "", z8_number As String = "", no_of_sites As String = "", no_of_seats As String = "", license_type_id As String = "", license_type_name As String = ""
        Dim start_date As String = "", end_date As String = ""
        Dim has_sub_date_range As Boolean = False

        MainForm.Cursor = Cursors.WaitCursor

        ' The ByRef arguments are filled only when decoding succeeds; otherwise they keep their
        ' empty defaults and only the label text changes.
        If decodeServerKey(ent_id, z8_number, no_of_sites, no_of_seats, license_type_id, has_sub_date_range, start_date, end_date) Then

            Dim startupPath As String = Application.StartupPath.ToString
            Dim ds As New DataSet
            Dim userRightDefXML As String
            Dim userRightDefPath As String
            userRightDefPath = Path.Combine(startupPath, "Req", "UserRight.def")

            ' The string id is compared with numeric cases, so "1" yields "Professional"; any id
            ' other than 0, 1 or 2 leaves the name empty.
            Select Case license_type_id
                Case 0
                    license_type_name = "Basic"
                Case 1
                    license_type_name = "Professional"
                Case 2
                    license_type_name = "Enterprise"
            End Select

            ' The local UserRight.def file is the base document; tables it already holds keep
            ' their other values and only the fields below are overwritten.
            ds = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(userRightDefPath)
            ' Each section follows one pattern: a missing table is created with its columns and
            ' one blank row so that Rows(0) can be written, while an existing table has its first
            ' row overwritten.
            If ds.Tables.Contains("enterprise") = False Then
                Dim dt As New DataTable("enterprise")
                Dim col_id As New DataColumn("id")
                Dim col_name As New DataColumn("name")
                dt.Columns.Add(col_id)
                dt.Columns.Add(col_name)
                Dim dr As DataRow = dt.NewRow
                dt.Rows.Add(dr)
                ds.Tables.Add(dt)
            End If
            ds.Tables("enterprise").Rows(0)("id") = ent_id
            ' The enterprise name comes from the text box, not from the key.
            ds.Tables("enterprise").Rows(0)("name") = TextCompanyName.Text

            If ds.Tables.Contains("seats") = False Then
                Dim dt As New DataTable("seats")
                Dim col_licensed As New DataColumn("licensed")
                dt.Columns.Add((col_licensed))
                Dim dr As DataRow = dt.NewRow
                dt.Rows.Add(dr)
                ds.Tables.Add(dt)
            End If
            ds.Tables("seats").Rows(0)("licensed") = no_of_seats

            If ds.Tables.Contains("sites") = False Then
                Dim dt As New DataTable("sites")
                Dim col_licensed As New DataColumn("licensed")
                dt.Columns.Add((col_licensed))
                Dim dr As DataRow = dt.NewRow
                dt.Rows.Add(dr)
                ds.Tables.Add(dt)
            End If
            ds.Tables("sites").Rows(0)("licensed") = no_of_sites

            If ds.Tables.Contains("server_type") = False Then
                Dim dt As New DataTable("server_type")
                Dim col_id As New DataColumn("id")
                Dim col_name As New DataColumn("name")
                dt.Columns.Add(col_id)
                dt.Columns.Add(col_name)
                Dim dr As DataRow = dt.NewRow
                dt.Rows.Add(dr)
                ds.Tables.Add(dt)
            End If
            ds.Tables("server_type").Rows(0)("id") = license_type_id
            ds.Tables("server_type").Rows(0)("name") = license_type_name

            ' database_type is only created here with an empty row; no values are written into it.
            If ds.Tables.Contains("database_type") = False Then
                Dim dt As New DataTable("database_type")
                Dim col_id As New DataColumn("id")
                Dim col_name As New DataColumn("name")
                dt.Columns.Add(col_id)
                dt.Columns.Add(col_name)
                Dim dr As DataRow = dt.NewRow
                dt.Rows.Add(dr)
                ds.Tables.Add(dt)
            End If

            ' alotted_accounts is set to "0" only when the table is created, so an existing value
            ' survives.
            If ds.Tables.Contains("integration_info") = False Then
                Dim dt As New DataTable("integration_info")
                dt.Columns.Add("alotted_accounts")
                Dim dr As DataRow = dt.NewRow
                dr.Item("alotted_accounts") = "0"
                dt.Rows.Add(dr)
                ds.Tables.Add(dt)
            End If

            ' Keys without a subscription range leave any existing date range table untouched.
            If has_sub_date_range Then
                If ds.Tables.Contains("on_prem_subscription_date_range") = False Then
                    Dim dt As New DataTable("on_prem_subscription_date_range")
                    dt.Columns.Add("start_date")
                    dt.Columns.Add("end_date")
                    Dim dr As DataRow = dt.NewRow
                    dt.Rows.Add(dr)
                    ds.Tables.Add(dt)
                End If
                ds.Tables("on_prem_subscription_date_range").Rows(0)("start_date") = start_date
                ds.Tables("on_prem_subscription_date_range").Rows(0)("end_date") = end_date
            End If

            Try
                Dim ds_result As DataSet = New DataSet
                Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
                Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
                Dim sqlConnection As SqlConnection

                Dim cb As SqlClient.SqlCommandBuilder
                Dim data_value() As Byte = Nothing

                ' Serialized only after every table edit above, so the saved XML includes them
                ' all.
                userRightDefXML = ds.GetXml

                ' The connection is not opened here; Fill and Update open and close it themselves
                ' when it is closed.
                sqlConnection = New SqlConnection(_connectionToken.GetSqlAuthenticationConnectionString)
                cmd.Connection = sqlConnection
                cmd.CommandText = "Select * from db_info  where (version_id<>'-1' and version_id<>'0')"

                da.SelectCommand = cmd
                ' The command builder derives an update command from the select, which needs the
                ' result to include a primary key or unique column.
                cb = New SqlClient.SqlCommandBuilder(da)
                da.Fill(ds_result)

                If ds_result.Tables.Contains("acm_data_value") = True Then
                    If ds_result.Tables.Item(0).Rows(0)("acm_data_value").ToString.Trim = "" Then
                        ' A blank acm_data_value in the first row is filled with the encoded XML
                        ' of a freshly generated password requirements dataset.
                        Dim pr As belmemex.util.passwordRequirements = New belmemex.util.passwordRequirements
                        Dim acm_bytes() As Byte = Nothing
                        Dim acm_xml As String = ""
                        acm_xml = pr.generateDataset.GetXml

                        If belmemex.util.General.WriteEncodedXMLFile(acm_xml, acm_bytes) = True Then
                            ds_result.Tables.Item(0).Rows(0)("acm_data_value") = acm_bytes
                        End If
                    End If
                End If

                ' WriteEncodedXMLFile fills data_value through its ByRef argument; when it returns
                ' False nothing is saved and no message is shown.
                If belmemex.util.General.WriteEncodedXMLFile(userRightDefXML, data_value) = True Then
                    ds_result.Tables.Item(0).Rows(0)("data_value") = data_value
                    cb.GetUpdateCommand()
                    da.Update(ds_result)
                    ' The labels are refreshed by reading the row back from the database, not from
                    ' the local dataset.
                    displayServerKey()
                    lblLicenseKeyDiscription.Text = belmemex.util.MultiLang.Translate("The License Key has been validated and updated successfully.")
                    MessageBox.Show(belmemex.util.MultiLang.Translate("Server License Updated"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                ' Any failure while building, reading or saving the data ends here with a single
                ' generic message.
                MessageBox.Show(belmemex.util.MultiLang.Translate("Server License could not be updated"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        Else
            ' Reached when the key does not decode against the entered company name.
            lblLicenseKeyDiscription.Text = belmemex.util.MultiLang.Translate("Please check your License information and click the 'Submit' button again.")
        End If
        MainForm.Cursor = Cursors.Default

    End Sub

    Private Sub SegKeyPress(sender As Object, e As KeyPressEventArgs)

        ' Upper-casing first lets lower-case letters through; characters outside ASCII encode as
        ' '?' and are rejected.
        Dim cCode As Byte() = System.Text.Encoding.ASCII.GetBytes(UCase(e.KeyChar))
        ' Accepts codes 48 to 57 (digits), 65 to 90 (upper-case letters) and 8 (backspace); for
        ' example 'a' becomes 'A' (65) and is kept, while '-' (45) is blocked.
        If (cCode(0) >= 48 And cCode(0) <= 57) Or (cCode(0) >= 65 And cCode(0) <= 90) Or cCode(0) = 8 Then
            e.KeyChar = UCase(e.KeyChar)
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Sub SegKeyUp(sender As Object, e As KeyEventArgs)
        ' Once a segment holds five or more characters, focus jumps to the segment whose number
        ' follows its tab index; a tab index of 6 has no target.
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
            ' Marking the tag stops the box from jumping again, so going back to edit a full
            ' segment does not steal focus.
            sender.tag = 1
        End If
    End Sub

    ''' <summary>
    ''' The same two handlers serve all six segment boxes and tell them apart through sender.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        AddHandler Me.textSeg1.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg2.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg3.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg4.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg5.KeyPress, AddressOf SegKeyPress
        AddHandler Me.textSeg6.KeyPress, AddressOf SegKeyPress

        AddHandler Me.textSeg1.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg2.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg3.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg4.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg5.KeyUp, AddressOf SegKeyUp
        AddHandler Me.textSeg6.KeyUp, AddressOf SegKeyUp
    End Sub

    ''' <summary>
    ''' The token must be validated and stored before displayServerKey, which builds its connection
    ''' from it.
    ''' </summary>
    Public Sub formInitialize(net_connect_token As belmemex.util.ConnectionToken)
        Dim is_valid_connect_token As Boolean = isConnectTokenValid(net_connect_token)

        If is_valid_connect_token Then
            Try
                _connectionToken = net_connect_token
                displayServerKey()
                ' Reached only when displayServerKey did not throw, so the flag means the database
                ' row could be read.
                _fValidConnection = True
            Catch ex As Exception
                MessageBox.Show(belmemex.util.MultiLang.Translate("Invalid database setup"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reads the first db_info row with a version_id other than -1 or 0, decodes its data_value
    ''' blob into a dataset and shows the enterprise, seat, site and server type values.
    ''' </summary>
    Private Sub displayServerKey()
        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim sqlConnection As SqlConnection = New SqlConnection(_connectionToken.GetSqlAuthenticationConnectionString)
        Dim ds As New DataSet
        cmd.Connection = sqlConnection
        cmd.CommandText = "Select * from db_info  where (version_id<>'-1' and version_id<>'0')"
        da.SelectCommand = cmd
        Dim value() As Byte
        Try
            da.Fill(ds, "db_info")
            ' An empty result or missing column throws here and is passed on to the caller, which
            ' for formInitialize shows the setup message.
            value = ds.Tables("db_info").Rows(0)("data_value")
        Catch ex As Exception
            Throw ex

        End Try

        Dim ms As New System.IO.MemoryStream
        Dim ds_data As DataSet = New DataSet
        'Setup client information
        If value.Length > 0 Then
            ' When decoding fails the dataset stays empty, so the lookups below throw and the
            ' labels keep their previous text.
            If belmemex.util.General.getEncodedXMLFile(value, ms) Then
                ds_data.ReadXml(ms)
            End If
        Else
            ' An empty blob is treated as bad setup data and stops before any label is touched.
            MessageBox.Show(belmemex.util.MultiLang.Translate("Invalid database information"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Try
            ' Each label is set in turn; the first missing table or null field stops the remaining
            ' updates silently.
            If ds_data.Tables("enterprise").Rows(0)("name") <> "" Then
                enterpriseName.Text = ds_data.Tables("enterprise").Rows(0)("name")
            Else
                enterpriseName.Text = ""
            End If
            If ds_data.Tables("seats").Rows(0)("licensed") <> "" Then
                noOfSeats.Text = ds_data.Tables("seats").Rows(0)("licensed")
            Else
                noOfSeats.Text = ""
            End If
            If ds_data.Tables("sites").Rows(0)("licensed") <> "" Then
                noOfSites.Text = ds_data.Tables("sites").Rows(0)("licensed")
            Else
                noOfSites.Text = ""
            End If
            If ds_data.Tables("server_type").Rows(0)("name") <> "" Then
                serverType.Text = ds_data.Tables("server_type").Rows(0)("name")
            Else
                serverType.Text = ""
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Joins the six segments with hyphens and passes them with the trimmed company name to the
    ''' server key decoder; any decoding exception is reported as False.
    ''' </summary>
    Function validateKey(ByRef license_key_info As KeyCommon.ServerKeyInfo) As Boolean

        Dim enteredKey As String
        Dim cu_name As String = TextCompanyName.Text.Trim
        Dim decoded As Boolean = False
        Dim startup As ClassStart = New ClassStart

        Dim decode_status(7), encode_status(7), rgb3(2) As Boolean
        ' Six five-character segments give a 35-character key, for example
        ' "AB123-CD456-EF789-GH012-IJ345-KL678".
        enteredKey = textSeg1.Text & "-" & textSeg2.Text & "-" & textSeg3.Text & "-" & textSeg4.Text & "-" & textSeg5.Text & "-" & textSeg6.Text
        Try
            license_key_info = KeyDecoding.ServerKeyDecoder.DecodeKey(enteredKey, cu_name)
            decoded = True
        Catch ex As Exception
            decoded = False
        End Try

        Return decoded

    End Function

    ''' <summary>
    ''' Wraps validateKey and converts the decoded key fields to strings for the caller; every
    ''' output is optional and ByRef, so callers can ask only for what they need.
    ''' </summary>
    Function decodeServerKey(Optional ByRef ent_id As String = "", _
                             Optional ByRef z8_number As String = "", _
                             Optional ByRef no_of_sites As String = "", _
                             Optional ByRef no_of_seats As String = "", _
                             Optional ByRef license_type_id As String = "", _
                             Optional ByRef return_contains_on_prem_subscription As Boolean = False, _
                             Optional ByRef on_prem_start_day As String = "", _
                             Optional ByRef on_prem_end_day As String = "") As Boolean

        Dim enteredKey As String
        Dim cu_name As String = TextCompanyName.Text
        Dim decoded As Boolean = False

        enteredKey = textSeg1.Text & "-" & textSeg2.Text & "-" & textSeg3.Text & "-" & textSeg4.Text & "-" & textSeg5.Text & "-" & textSeg6.Text
        Try
            Dim license_key_info As KeyCommon.ServerKeyInfo
            If validateKey(license_key_info) = True Then

                ' Numeric key fields become strings through implicit conversion when assigned to
                ' the ByRef outputs.
                ent_id = license_key_info.EnterpriseId
                no_of_seats = license_key_info.NumberOfSeats
                no_of_sites = license_key_info.NumberOfSites
                license_type_id = license_key_info.ServerLicenseType

                ' The 1970 epoch start date marks a key without a subscription range; both date
                ' outputs are then empty.
                If New DateTime(1970, 1, 1) = license_key_info.ActivationStartDate Then
                    return_contains_on_prem_subscription = False
                    on_prem_start_day = ""
                    on_prem_end_day = ""
                Else
                    return_contains_on_prem_subscription = True
                    ' Dates are formatted as two-digit day, two-digit month and four-digit year
                    ' with slashes, independent of the machine's culture.
                    on_prem_start_day = license_key_info.ActivationStartDate.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                    on_prem_end_day = license_key_info.ActivationEndDate.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                End If

                decoded = True
            Else
                decoded = False
            End If
        Catch ex As Exception
            decoded = False
        End Try

        Return decoded

    End Function

    ''' <summary>
    ''' Rejects a missing token and tokens flagged for web services, showing a distinct warning for
    ''' each case before returning False.
    ''' </summary>
    Private Function isConnectTokenValid(connection_token As belmemex.util.ConnectionToken) As Boolean
        If connection_token Is Nothing Then
            MessageBox.Show(belmemex.util.MultiLang.Translate("Please setup database connection before entering server License Key."), belmemex.util.MultiLang.Translate("Invalid database setup"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        ElseIf connection_token.isWebServices Then
            MessageBox.Show(belmemex.util.MultiLang.Translate("This feature is not available on web services."), belmemex.util.MultiLang.Translate("Web Services"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Return True
    End Function
End Class
