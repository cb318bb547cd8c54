' Holds shared helpers for an installer's wizard and its licence settings. Back and LoadNextForm
' move between pages by swapping which form's PanelChild is shown inside the main form's
' PanelChild and recording that form as currentForm. WriteLicenseKey and ValidateServerKey pass
' key handling to ClassStart. UpdateReconCfg_local rewrites an XML configuration file through the
' updater encoder. It adds any missing tables or columns first, so the same call works on a new
' file and on a partly filled one.
Imports System.Data
Imports updater
Public Class ClassEvents

#Region "Events"
    ''' <summary>
    ''' Returns to the previous page by showing the parent's PanelChild again. Calls are late-bound
    ''' on Object, so both arguments must expose PanelChild, and MainForm must also expose
    ''' currentForm.
    ''' </summary>
    Public Shared Sub Back(ByRef MainForm As Object, ByRef MyParent As Object)
        MainForm.PanelChild.Controls.Clear()
        MainForm.PanelChild.Controls.Add(MyParent.PanelChild)
        MainForm.currentForm = MyParent
    End Sub

    Public Shared Sub LoadNextForm(ByRef MainForm As Object, ByRef currentForm As Object, ByRef childForm As Object)
        ' Gives the child page its MainForm before it is shown, so the child can call these
        ' helpers itself.
        childForm.MainForm = MainForm
        MainForm.PanelChild.Controls.Clear()
        MainForm.PanelChild.Controls.Add(childForm.PanelChild)
        MainForm.currentForm = childForm
    End Sub
#End Region


#Region "Methods"

    ''' <summary>
    ''' Passes every argument unchanged to ClassStart.WriteKey and returns its result. When
    ''' sqlVersion is not given, the value 2005 is passed.
    ''' </summary>
    Public Shared Function WriteLicenseKey(ByVal LicenseKey As String, ByVal CompanyName As String, Optional ByVal sqlPassword As String = "", Optional ByVal destinationPath As String = Nothing, Optional ByVal spVersion As String = "", Optional ByVal installedLanguage As Integer = 0, Optional ByVal sqlVersion As Integer = 2005) As Boolean
        Dim start As New ClassStart
        Return start.WriteKey(LicenseKey, CompanyName, sqlPassword, destinationPath, spVersion, installedLanguage, sqlVersion)
    End Function

    ''' <summary>
    ''' Returns True after the file is written again as Unicode XML. Any exception returns Nothing,
    ''' which converts to False for this Boolean function. The "installation" table always ends up
    ''' with exactly one row in use, holding the language and SQL version.
    ''' </summary>
    Public Shared Function UpdateReconCfg_local(ByVal dbcPath As String, ByVal ServerName As String, ByVal dbPassWord As String, ByVal mode As Integer, ByVal installedLanguage As Integer, ByVal sqlVersion As Integer) As Boolean
        Try
            Dim reconcfg As New encoder
            Dim xmlConfig As New DataSet("reconcfg")
            Dim containsPassword As Boolean = False
            Dim dbcFile As String = dbcPath
            ' A non-empty password is the only thing that adds and fills the userid and password
            ' columns.
            If dbPassWord <> "" Then
                containsPassword = True
            End If

            ' The file is read without knowing its encoding in advance. The whole DataSet is
            ' replaced, so the empty DataSet made above is discarded.
            xmlConfig = encoder.getEncodedXMLFileWithUnknownEncoding(dbcFile)
            If Not xmlConfig.Tables.Contains("installation") Then
                Dim installationTable As New DataTable("installation")
                installationTable.Columns.Add("language")
                installationTable.Columns.Add("sql_version")
                xmlConfig.Tables.Add(installationTable)
            End If
            Dim installationRow As DataRow
            If xmlConfig.Tables.Item("installation").Rows.Count = 0 Then
                installationRow = xmlConfig.Tables.Item("installation").NewRow()
                xmlConfig.Tables.Item("installation").Rows.Add(installationRow)
            Else
                installationRow = xmlConfig.Tables.Item("installation").Rows(0)
            End If
            installationRow.Item("language") = installedLanguage
            installationRow.Item("sql_version") = sqlVersion
            xmlConfig.Tables("installation").AcceptChanges()

            If xmlConfig.Tables.Contains("localserver") Then
                If Not xmlConfig.Tables.Item("localserver").Columns.Contains("alias") Then
                    Dim locServAlias As New DataColumn("alias")
                    xmlConfig.Tables.Item("localserver").Columns.Add(locServAlias)
                End If
                If Not xmlConfig.Tables.Item("localserver").Columns.Contains("databasetype") Then
                    Dim locServServers As New DataColumn("databasetype")
                    xmlConfig.Tables.Item("localserver").Columns.Add(locServServers)
                End If
                If Not xmlConfig.Tables.Item("localserver").Columns.Contains("server") Then
                    Dim locServServers As New DataColumn("server")
                    xmlConfig.Tables.Item("localserver").Columns.Add(locServServers)
                End If
                If Not xmlConfig.Tables.Item("localserver").Columns.Contains("database") Then
                    Dim locServServers As New DataColumn("database")
                    xmlConfig.Tables.Item("localserver").Columns.Add(locServServers)
                End If
                If containsPassword Then
                    If Not xmlConfig.Tables.Item("localserver").Columns.Contains("userid") Then
                        Dim locServServers As New DataColumn("userid")
                        xmlConfig.Tables.Item("localserver").Columns.Add(locServServers)
                    End If
                    If Not xmlConfig.Tables.Item("localserver").Columns.Contains("password") Then
                        Dim locServServers As New DataColumn("password")
                        xmlConfig.Tables.Item("localserver").Columns.Add(locServServers)
                    End If
                End If
                ' From here on installationRow holds the localserver row, not the installation
                ' row. An existing localserver table must already have a row; if it has none, the
                ' exception is caught and the function returns False.
                installationRow = xmlConfig.Tables.Item("localserver").Rows(0)
            Else
                Dim localserver As New DataTable("localserver")
                localserver.Columns.Add("alias")
                localserver.Columns.Add("databasetype")
                localserver.Columns.Add("server")
                localserver.Columns.Add("database")
                If containsPassword Then
                    localserver.Columns.Add("userid")
                    localserver.Columns.Add("password")
                End If
                xmlConfig.Tables.Add(localserver)
                installationRow = xmlConfig.Tables.Item("localserver").NewRow
                xmlConfig.Tables.Item("localserver").Rows.Add(installationRow)
            End If

            ' Chooses the alias and database name from the mode. For example, mode 2 or 3 gives
            ' "MCEGold_FT", and mode 4 blanks both values. Any mode not listed leaves the values
            ' already in the file.
            Select Case mode
                Case 1
                    installationRow("alias") = "MCEGold_Local"
                    installationRow("database") = "MCEGold_Local"
                Case 2, 3
                    installationRow("alias") = "MCEGold_FT"
                    installationRow("database") = "MCEGold_FT"
                Case 4
                    installationRow("alias") = ""
                    installationRow("database") = ""
                Case 8
                    installationRow("alias") = "MCEGold_EAC"
                    installationRow("database") = "MCEGold_EAC"
            End Select

            installationRow("databasetype") = "SQL"
            installationRow("server") = ServerName
            ' With a password, the user id is always set to "sa".
            If containsPassword Then
                installationRow("userid") = "sa"
                installationRow("password") = dbPassWord
            End If

            ' The mode is set on the existing row, or on a new row when the table has none.
            If xmlConfig.Tables.Item("application").Rows.Count > 0 Then
                xmlConfig.Tables.Item("application").Rows(0).Item("mode") = mode
            Else
                ' The application table itself must already exist in the file; only its mode
                ' column is added when missing.
                If Not xmlConfig.Tables.Item("application").Columns.Contains("mode") Then
                    xmlConfig.Tables.Item("application").Columns.Add("mode")
                End If
                Dim appRow As DataRow = xmlConfig.Tables.Item("application").NewRow()
                appRow.Item("mode") = mode
                xmlConfig.Tables.Item("application").Rows.Add(appRow)
            End If
            Dim xml As String = xmlConfig.GetXml

            encoder.WriteUnicodeEncodedXmlFile(xml, dbcFile)
            Return True
        Catch ex As Exception
            Return (Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Checks the key against the licensee through ClassStart.ValidateKey, then unpacks the parts
    ''' it returns into display strings. NoOfSeats comes from KeyPart2. NoOfSites comes from the low
    ''' byte of the combined field. The server type comes from two bits of the high byte.
    ''' </summary>
    Public Shared Function ValidateServerKey(ByVal LicenseKey As String, ByVal Licensee As String, ByRef NoOfSeats As String, ByRef NoOfSites As String, ByRef serverType As String) As Boolean

        Dim KeyPart1, KeyPart2, NumOfSeatsKey, NumOfSitesAndServerType As UShort
        Dim NumOfSeats As UInt16
        Dim serverTypeByte As Byte
        Dim serverTypeBitArray(7) As Boolean
        Dim serverTypeArray(1) As Boolean
        Dim fieldValue As Integer

        Dim startupSP As New ClassStart

        If startupSP.ValidateKey(LicenseKey, Licensee, KeyPart1, KeyPart2, NumOfSeatsKey, NumOfSitesAndServerType) Then
            Try
                NumOfSeats = Convert.ToString(NumOfSeatsKey)
                NoOfSeats = Convert.ToString(KeyPart2)
                NoOfSites = Convert.ToString(startupSP.LoByte(NumOfSitesAndServerType))
                serverTypeByte = Convert.ToString(startupSP.HiByte(NumOfSitesAndServerType))
                ' Takes the bit array entries at positions 6 and 7 and packs them into a small
                ' value. A value of 0, 1 or 2 names the server type; any other value leaves
                ' serverType unchanged.
                startupSP.ByteToBitArray(serverTypeByte, serverTypeBitArray)

                serverTypeArray(0) = serverTypeBitArray(6)
                serverTypeArray(1) = serverTypeBitArray(7)

                fieldValue = startupSP.BitArrayToByte(serverTypeArray)
                Select Case fieldValue
                    Case 0
                        serverType = "SQL Express"
                    Case 1
                        serverType = "Professional"
                    Case 2
                        serverType = "Enterprise"
                End Select

            Catch ex As Exception
                NoOfSeats = ""
                NoOfSites = ""
                serverType = ""
                MessageBox.Show("Invalid License Information", "SOLREZOGold", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End Try
            Return True
        Else
            NoOfSeats = ""
            NoOfSites = ""
            serverType = ""
            MessageBox.Show("Invalid License Information", "SOLREZOGold", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
    End Function
#End Region


End Class
