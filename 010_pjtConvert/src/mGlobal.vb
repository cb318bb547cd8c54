' Starts the conversion tool and holds the shared state its forms and helpers read. Main finds the
' application folder and reads the encoded license into a DataSet. It then sets the site and
' enterprise IDs and takes the conversion type, server and password from the command line or from
' dialogs. Finally it opens the error log and hands control to the site form or the progress form.
' The module fields are set in Main and read elsewhere, so Main must run before the helpers that
' log through the error file number. The other routines load reference tables from XML into SQL
' Server, decode stored fields, look up list IDs, and compute motor pole counts and mean and
' standard deviation.
Imports belmemex
Imports System.IO

Module mGlobal

    ''' <summary>
    ''' Copies ByteLen raw bytes from an Integer into a Single through the Windows RtlMoveMemory
    ''' export, so the Integer's bit pattern is read as a floating-point value rather than converted
    ''' numerically.
    ''' </summary>
    Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef PDest As Single, ByRef pSrc As Integer, ByVal ByteLen As Integer)

    Public mGlobal_iSiteCode As String
    Public Const mGlobal_Constant_MimosaSiteCode As String = "0000000000000000"
    Public Const mGlobal_Constant_BelmeMexSiteCode As String = "000003F0066FD34F"
    Public mGlobal_NewConversion As Boolean
    Public mGlobal_FillRefTbl As Boolean
    ''' <summary>
    ''' Set in Main, either from a random number cut to eight digits or from the license serial
    ''' number.
    ''' </summary>
    Public mGlobal_SiteID As Integer
    Public mGlobal_EnterpriseID As Integer
    Public mGlobal_iDbId As Integer
    Public mGlobal_sOrigDB As String
    Public mGlobal_sCompanyName As String
    Public mGlobal_bAvgResult As Boolean
    Public mGlobal_iNP_Freq As Integer
    Public mGlobal_sSiteName As String
    ''' <summary>
    ''' Passed to ErrFile along with the log folder when Main opens the error log.
    ''' </summary>
    Public mGlobal_logFilePath As String
    Public Enum ConvType
        Newdb        '0
        Localdb      '1 
        WinvisConvertdb  '2
        ReconConvertdb     '3
    End Enum
    ''' <summary>
    ''' Left at Newdb, the enum's zero value, when a command-line type name matches none of the enum
    ''' names.
    ''' </summary>
    Public mGlobal_ConvType As ConvType
    Public mGlobal_TZ As TimeZoneInfo

    Public mGlobal_isAllSiteDiagnostic As Boolean = False
    Public mGlobal_bDemodBandsInserted As Boolean = False
    ''' <summary>
    ''' Set only from the fifth command-line argument, and only when exactly four user arguments are
    ''' given.
    ''' </summary>
    Public mGlobal_IsMSDEServer As Boolean = False
    ''' <summary>
    ''' Subfolder under clsUtil.GetPath that holds one XML file per reference table, read by
    ''' load_ref_tables.
    ''' </summary>
    Private _pjConvertRequiredXMLFolder As String = "pj_req"
    ''' <summary>
    ''' File number returned by ErrFile in Main; load_ref_tables writes to it with PrintLine, and
    ''' Get_ifilenum exposes it. It stays 0 until Main reaches ErrFile.
    ''' </summary>
    Private _errorLogFileNumber As Integer


    '===================================================================================================
    '=
    '=  Purpose:   Initialize the form to start the conversion process
    '=
    '=  Returns:   Nothing
    '=
    '=  Inputs:    none
    '=
    '===================================================================================================
    <STAThread>
    Public Sub Main()
        ' Receives the license XML; the code later reads its appmode, serial, enterprise_info and
        ' license_to tables.
        Dim labelSetting As New System.Data.DataSet
        Dim newUtil As New belmemex.util.General
        Dim isDebugMode As Boolean = False

        Try
            Dim appPath As String = ""
            Dim appLicFile As String = ""
            Dim lookup As Boolean = True
            appPath = Application.StartupPath
            ' A startup path ending in "bin" marks a debug build, so "bin" is added back once the
            ' "ui" folder is found.
            isDebugMode = appPath.ToLower.EndsWith("bin")
            ' Climbs one parent folder per pass until a folder containing "ui" is found. If none
            ' exists, Parent eventually returns Nothing at the root, and the exception is caught
            ' below and reported as invalid license information.
            While lookup
                If IO.Directory.Exists(IO.Path.Combine(appPath, "ui")) Then
                    lookup = False
                    appPath = IO.Path.Combine(appPath, "ui")
                    If isDebugMode Then
                        appPath = IO.Path.Combine(appPath, "bin")
                    End If
                Else
                    appPath = (New IO.DirectoryInfo(appPath)).Parent.FullName
                End If
            End While
            appLicFile = IO.Path.Combine(appPath, "mcegold.dss")
            If IO.File.Exists(appLicFile) Then
                Dim licEncoded As New MemoryStream
                ' The helper reports success as a Boolean, and only then is the stream read as the
                ' license DataSet; a failed decode ends the program with a message.
                If belmemex.util.General.getEncodedXMLFile(appLicFile, licEncoded) Then
                    labelSetting.ReadXml(licEncoded)
                Else
                    MessageBox.Show(belmemex.util.MultiLang.Translate("Invalid License Information"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Else
                MessageBox.Show(belmemex.util.MultiLang.Translate("Missing License Information"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show(belmemex.util.MultiLang.Translate("Invalid License Information"), belmemex.util.MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        ' In mode 4 the site ID is random rather than taken from the license serial.
        If labelSetting.Tables("appmode").Rows(0).Item("mode") = 4 Then 'convert
            mGlobal_SiteID = CInt(clsconvert.Random_number(2000000000))
            ' Str adds a leading space for positive numbers, so a length over 8 means at least 8
            ' digits. For 1234567890, Str gives 11 characters, and Left keeps "12345678", which is
            ' stored back as 12345678.
            If Len(Str(mGlobal_SiteID)) > 8 Then
                mGlobal_SiteID = Left(mGlobal_SiteID, 8)
            End If
        Else
            mGlobal_SiteID = System.Convert.ToInt32(labelSetting.Tables("serial").Rows(0).Item("Number"))
        End If
        mGlobal_EnterpriseID = labelSetting.Tables("enterprise_info").Rows(0).Item("id")
        mGlobal_sCompanyName = labelSetting.Tables("license_to").Rows(0).Item("name")

        Dim convert As New clsconvert
        Dim connectToken = New belmemex.util.ConnectionToken()
        Dim SQLConnect As SqlClient.SqlConnection = Nothing

        Dim loginName, loginPassword, servername As String

        servername = ""
        loginName = ""
        loginPassword = ""

        ' These values reset on every run, before either the command line or the dialogs can
        ' change them.
        mGlobal_iDbId = 1
        mGlobal_NewConversion = False
        mGlobal_FillRefTbl = False

        ' The command-line path never changes these, so it always runs standalone with a new
        ' location.
        Dim isStandAlone As Boolean = True
        Dim getNewLocation As Boolean = True
        'Check if user is using command line args
        Dim args() As String = Environment.GetCommandLineArgs()
        ' args(0) is the program path, so more than 3 elements means at least a type name, a
        ' server and a password. The type name is compared case-insensitively against the enum
        ' member names.
        If args.Length > 3 Then
            Select Case args(1).ToLower()
                Case NameOf(ConvType.Newdb).ToLower()
                    mGlobal_ConvType = ConvType.Newdb
                Case NameOf(ConvType.Localdb).ToLower()
                    mGlobal_ConvType = ConvType.Localdb
                Case NameOf(ConvType.WinvisConvertdb).ToLower()
                    mGlobal_ConvType = ConvType.WinvisConvertdb
                Case NameOf(ConvType.ReconConvertdb).ToLower()
                    mGlobal_ConvType = ConvType.ReconConvertdb
            End Select
            servername = args(2)
            loginPassword = args(3)
            'options for reconverting
            If args.Length = 5 Then
                ' CBool throws if this argument is not a Boolean or numeric string.
                mGlobal_IsMSDEServer = CBool(args(4))
            End If
        Else
            'ask to see if user is logging in with no password
            Dim formNoPass As New formPassword
            ' Closing this dialog without access granted ends the program before any conversion
            ' setting is read.
            formNoPass.ShowDialog()
            If formNoPass.allowAccess Then
                formNoPass.Dispose()
            Else
                formNoPass.Dispose()
                Exit Sub
            End If


            Dim confFrm As New formConversionInfo
            confFrm.formInitialize()
            confFrm.ShowDialog()

            ' Each value is copied off the form before Dispose, because the form is discarded
            ' right after.
            If confFrm.cancelled = False Then
                mGlobal_ConvType = confFrm.conversionType
                isStandAlone = confFrm.isStandAlone
                getNewLocation = confFrm.getNewLocation
                servername = confFrm.serverName
                loginPassword = confFrm.userPassword
                confFrm.Dispose()
            Else
                confFrm.Dispose()
                Exit Sub
            End If
        End If

        'Add logging
        Dim logPath As String = Path.Combine(clsUtil.GetPath(), "LOG")

        ' A failure to create the folder is ignored, and ErrFile is still called with this path.
        If Not IO.Directory.Exists(logPath) Then
            Try
                IO.Directory.CreateDirectory(logPath)
            Catch ex As Exception

            End Try
        End If

        ' From here on, the file number is the log target for load_ref_tables and for any caller
        ' of Get_ifilenum.
        _errorLogFileNumber = convert.ErrFile(logPath, clsUtil.GetNowGMT, mGlobal_logFilePath)

        If isStandAlone Then

            ' An empty server or password, possible from the command line or the dialog, ends the
            ' program before any connection is built.
            If servername = "" Or loginPassword = "" Then
                Exit Sub
            End If
            ' Standalone mode always counts as a new conversion without reference-table filling.
            ' It connects as "sa" to the local database on port 1433, and SQLConnect stays
            ' Nothing.
            mGlobal_NewConversion = True
            mGlobal_FillRefTbl = False
            loginName = "sa"
            connectToken = New belmemex.util.ConnectionToken(belmemex.util.ConnectionToken.connectionType.sql,
                                                         loginName, loginPassword, servername,
                                                         "MCEGold_Local", True, "1433", "", belmemex.util.ConnectionToken.security_mode.None,
                                                         Nothing, Nothing, 1, 15)
        Else
            ' Network mode takes the new-conversion and fill-reference flags, an open connection
            ' and a token from the setup form instead.
            Dim newNetSetupForm As New frmNetworkSetup
            newNetSetupForm.formInitialize()
            newNetSetupForm.ShowDialog()

            If newNetSetupForm.cancelled Then
                Exit Sub
            Else
                mGlobal_NewConversion = newNetSetupForm.isNewConversion
                mGlobal_FillRefTbl = newNetSetupForm.fillRefTbl
                SQLConnect = newNetSetupForm.sqlConnect
                connectToken = newNetSetupForm.connectToken
                newNetSetupForm.Dispose()
            End If
        End If


        ' Standalone runs always take this branch, because mGlobal_NewConversion was set to True
        ' above.
        If mGlobal_NewConversion Then
            Dim SiteForm As New frmSite
            SiteForm.formInitalize(SQLConnect, connectToken, _errorLogFileNumber, mGlobal_FillRefTbl, isStandAlone, getNewLocation)
            SiteForm.ShowDialog()
        Else
            Dim progressBar As New frmProgress
            ' This branch is reached only when the flag is False, so the progress form always
            ' receives False here.
            progressBar.formInitialize(SQLConnect, mGlobal_NewConversion, False)
            progressBar.ShowDialog()
        End If
        Try
            ' SQLConnect is Nothing in standalone mode, so only a connection handed over by the
            ' network setup form is closed. Errors on closing are ignored.
            If Not SQLConnect Is Nothing Then
                If SQLConnect.State = ConnectionState.Open Then
                    SQLConnect.Close()
                End If
                SQLConnect = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Function Get_ifilenum() As Integer
        ' Returns 0 if called before Main has opened the log.
        Get_ifilenum = _errorLogFileNumber
    End Function
    '=========================================================================================================
    '*
    '* Saves data into a HDS File
    '*
    '=========================================================================================================
    '=  Purpose:   Saves data into the specified table of the HDS file
    '=
    '=  Returns:   none
    '=
    '=  Inputs:    sql_connection - pass reference to the HDS server connection
    '=
    '=========================================================================================================
    Public Sub load_ref_tables(ByRef sql_connection As SqlClient.SqlConnection, ByRef SiteForm As frmSite)
        Dim table_index As Short
        Dim ref_xml As System.Xml.XmlDocument = Nothing
        Dim ref_xmlNodelist As System.Xml.XmlNode = Nothing
        Dim sub_ref_node As System.Xml.XmlNode = Nothing
        Dim attibute_node As System.Xml.XmlNode = Nothing
        Dim tce_xml As System.Xml.XmlDocument = Nothing
        Dim tce_xmlNodelist As System.Xml.XmlNode = Nothing
        Dim tce_Subxmlnodelist As System.Xml.XmlNode = Nothing
        Dim table_xmlnode As System.Xml.XmlNode = Nothing
        Dim cnt As Short = 0
        Dim index As Short
        Dim index2 As Object
        Dim index3 As Short
        Dim ds As New DataSet
        Dim sqlCmd As SqlClient.SqlDataAdapter = Nothing
        ' The table list comes from the "Req" folder, while each table's records come from this
        ' folder.
        Dim pjConvertRequiredXMLFolder As String = Path.Combine(clsUtil.GetPath, _pjConvertRequiredXMLFolder)

        ref_xml = New Xml.XmlDocument
        tce_xml = New Xml.XmlDocument
        ' Each child element of the root names one SQL table and also the XML file, <name>.xml,
        ' that holds its records.
        tce_xml.Load(IO.Path.Combine(clsUtil.GetPath(), "Req", "ref_tables.xml"))

        'Get the number of tables in the HDS file
        tce_xmlNodelist = tce_xml.SelectSingleNode("table_names")

        'Loop through all the tables in the HDS
        Do While cnt < tce_xmlNodelist.ChildNodes.Count
            ' One pass handles one table. cnt moves on only after a successful update or a skipped
            ' 3219 error; any other error logs the table name and ends the routine.
            Try
                'Open the reference table xml file
                ref_xml.Load(Path.Combine(pjConvertRequiredXMLFolder, tce_xml.DocumentElement.ChildNodes.Item(cnt).Name & ".xml"))
                'Get its table element
                ref_xmlNodelist = ref_xml.SelectSingleNode(tce_xml.DocumentElement.ChildNodes.Item(cnt).Name)
                ' The existing rows are selected so that the DataSet has the table's column
                ' layout. Rows built below are added to it and later inserted.
                If ref_xml.ChildNodes.Count > 0 Then
                    'This get the record element
                    table_xmlnode = ref_xmlNodelist.ChildNodes.Item(cnt)

                    ds = New DataSet
                    ' The table name is joined straight into the SQL text, so it must be a valid
                    ' table name in this database.
                    sqlCmd = New SqlClient.SqlDataAdapter("select * FROM " + tce_xml.DocumentElement.ChildNodes.Item(cnt).Name, sql_connection)
                    'Fill the data set w/ the sql table
                    sqlCmd.Fill(ds, "RefTable")
                    'Loop through all the records in the xml table
                    For table_index = 0 To ref_xmlNodelist.ChildNodes.Count - 1
                        Try
                            ' DoEvents lets the site form repaint its progress labels during the
                            ' long loop.
                            Application.DoEvents()
                            SiteForm.lblProgress.Text = "Filling " + tce_xml.DocumentElement.ChildNodes.Item(cnt).Name + " table"
                            SiteForm.lblRecCount.Text = table_index
                            'Get the record from the xml table
                            sub_ref_node = ref_xmlNodelist.ChildNodes.Item(table_index)
                            'Get the attributes node element from the record
                            attibute_node = sub_ref_node.FirstChild
                            'Create a new record in the data set, this record will be saved into the hds later
                            Dim newRow As DataRow = ds.Tables(0).NewRow
                            'Loop through all the attribute values in the record
                            For index = 0 To attibute_node.Attributes.Count - 1
                                ' Attribute i goes into column i by position, so attribute order
                                ' in the XML must match the table's column order. An empty
                                ' attribute leaves that column at its default.
                                If attibute_node.Attributes.Item(index).Value <> "" Then
                                    ' InStr returns 0 when the character is absent, so adding 1
                                    ' makes "found" mean greater than 1. "12:30" has a colon but
                                    ' no hyphen, so index2 is 1 and the text is kept as given.
                                    index2 = InStr(1, attibute_node.Attributes.Item(index).Value, "-", CompareMethod.Text) + 1
                                    index3 = InStr(1, attibute_node.Attributes.Item(index).Value, ":", CompareMethod.Text) + 1
                                    If index2 > 1 And index3 > 1 Then
                                        ' Any value containing both a hyphen and a colon is stored
                                        ' as this fixed timestamp literal instead of its own text.
                                        newRow.Item(index) = "2001-04-15T18:00:00.000000000"
                                    Else
                                        newRow.Item(index) = attibute_node.Attributes.Item(index).Value
                                    End If
                                End If
                                ' These are reset for each attribute, although every non-empty
                                ' value recomputes them anyway.
                                index2 = 0
                                index3 = 0
                            Next index
                            'Add the new record to the data set
                            ds.Tables(0).Rows.Add(newRow)
                            Application.DoEvents()
                        Catch ex As Exception
                            ' Errors 91 and -2147467259 clear the error and continue with the next
                            ' record. For 3219, the error either goes to the outer handler or ends
                            ' the routine after logging. Any other error leaves the Try and
                            ' continues with the next record.
                            Select Case Err.Number
                                Case 91, -2147467259
                                    Err.Clear()
                                    If cnt = tce_xmlNodelist.ChildNodes.Count Then
                                        'End the subroutine
                                        Exit Sub
                                    Else
                                        If ref_xmlNodelist.ChildNodes.Count >= table_index - 1 Then
                                            'skip to the next table when rows are equal
                                        Else
                                            'skip to the next table when the rows of the hds file are less than that in the xml file
                                        End If
                                    End If
                                Case 3219 ' Another errors
                                    If ref_xmlNodelist.ChildNodes.Count >= table_index - 1 Then
                                        Throw ex
                                    Else
                                        PrintLine(_errorLogFileNumber, "Program Load Tables Stopped At: " & tce_xml.DocumentElement.ChildNodes.Item(cnt).Name)
                                        PrintLine(_errorLogFileNumber, "Error Description: " & Err.Description)
                                        Exit Sub
                                    End If
                                Case Else
                                    Exit Try
                            End Select
                        End Try
                    Next table_index
                End If
                Application.DoEvents()
                SiteForm.lblRecCount.Text = 0
                ' The command builder generates an INSERT from the select statement, so Update
                ' writes every row added to RefTable.
                Dim cmdbuilder As New SqlClient.SqlCommandBuilder(sqlCmd)
                sqlCmd.Update(ds, "RefTable")
                ds = Nothing
                sqlCmd.Dispose()
                cmdbuilder.Dispose()
                cnt += 1
            Catch ex As Exception
                'Handle errors on table readings
                If Err.Number = 3219 Then
                    ' When this count test holds, the table is skipped and the next one is tried;
                    ' otherwise the table name and error are logged and loading stops.
                    If ref_xmlNodelist.ChildNodes.Count >= table_index - 1 Then
                        cnt += 1
                    Else
                        PrintLine(_errorLogFileNumber, "Program Load Tables Stopped At: " & tce_xml.DocumentElement.ChildNodes.Item(cnt).Name)
                        PrintLine(_errorLogFileNumber, "Error Description: " & Err.Description)
                        Exit Sub
                    End If
                Else
                    PrintLine(_errorLogFileNumber, "Program Load Tables Stopped At: " & tce_xml.DocumentElement.ChildNodes.Item(cnt).Name)
                    PrintLine(_errorLogFileNumber, "Error Description: " & Err.Description)
                    Exit Sub
                End If
            End Try
        Loop
        ' These references are released only when every table has been processed; each early Exit
        ' Sub skips this.
        ref_xml = Nothing
        ref_xmlNodelist = Nothing
        sub_ref_node = Nothing
        attibute_node = Nothing
        tce_xml = Nothing
        tce_xmlNodelist = Nothing
        tce_Subxmlnodelist = Nothing
        table_xmlnode = Nothing
    End Sub


    '#####################################################################################################################
    '#
    '# Decrypts fields in the DB
    '#
    '#     Argument:
    '#     1) String to decrypt
    '#
    '#     return: returns the decrypted string
    '#
    '######################################################################################################################
    Public Function DecryptField(ByVal InputData As String) As String
        Dim nCount As Short
        Dim nCurrentPos As Short
        Dim sTempString As String
        Dim sRealString As String

        sTempString = ""
        ' First step: every two hex digits become one character. "41" becomes Chr(65). An
        ' odd-length input ends with a single digit.
        nCurrentPos = Len((InputData))
        nCount = 1
        While (nCount <= nCurrentPos)
            sTempString = sTempString & Chr(Val("&h" & Mid(InputData, nCount, 2)))
            nCount = nCount + 2
        End While

        nCurrentPos = Len((sTempString))
        nCount = 1
        sRealString = ""

        While (nCount <= nCurrentPos)
            ' Second step: the character at 1-based position n is shifted by 12 - n. Chr(65) at
            ' position 1 becomes Chr(76); position 12 is unchanged, and later positions shift
            ' downward.
            sRealString = sRealString & Chr(Asc(Mid(sTempString, nCount, 1)) + 12 - nCount)
            nCount = nCount + 1
        End While

        DecryptField = CStr(sRealString)

    End Function

    ''' <summary>
    ''' Byte-array form of the same decoding: it first rebuilds the hex text and then applies the
    ''' same two steps as the string overload.
    ''' </summary>
    Public Function DecryptField(ByVal InputData() As Byte) As String
        Dim nCount As Short
        Dim nCurrentPos As Short
        Dim sTempString As String
        Dim sTempDecrypt As String
        Dim sRealString As String

        sTempString = ""
        sTempDecrypt = ""
        sRealString = ""
        nCurrentPos = InputData.Length - 1
        nCount = 0
        ' Only the bytes at even indexes are taken, so each hex digit is read from one byte of a
        ' two-byte pair. Bytes {52,0,49,0} give "41".
        While (nCount <= nCurrentPos)
            sTempDecrypt = sTempDecrypt & Chr(CInt(InputData(nCount)))
            nCount = nCount + 2
        End While

        nCurrentPos = Len((sTempDecrypt))
        nCount = 1

        While (nCount <= nCurrentPos)
            sTempString = sTempString & Chr(Val("&h" & Mid(sTempDecrypt, nCount, 2)))
            nCount = nCount + 2
        End While

        nCurrentPos = Len((sTempString))
        nCount = 1

        While (nCount <= nCurrentPos)
            sRealString = sRealString & Chr(Asc(Mid(sTempString, nCount, 1)) + 12 - nCount)
            nCount = nCount + 1
        End While

        DecryptField = CStr(sRealString)

    End Function


    '=========================================================================================================
    '*
    '* Gets the list id number
    '*
    '=========================================================================================================
    '=  Purpose:  Gets the list id number
    '=
    '=  Returns:  the np_value_id of the matching value
    '=
    '=  Inputs:   np_value string, list id and sql connection
    '=
    '=========================================================================================================
    Public Function get_list_id(ByVal np_value As String, ByRef np_list_id As Short, ByVal sql_connection As SqlClient.SqlConnection) As String
        Dim labelSetting As New DataSet
        Dim sqlCmd As SqlClient.SqlDataAdapter
        Dim sqlCmdString As String = ""

        ' np_value and np_list_id are passed as parameters, and a Nothing value is sent as an
        ' empty string.
        get_list_id = ""
        sqlCmdString = "select np_value_id from ref_belmemex_np_values where np_value = @np_value and np_list_id = @np_list_id"
        sqlCmd = New SqlClient.SqlDataAdapter(sqlCmdString, sql_connection)
        sqlCmd.SelectCommand.Parameters.AddWithValue("@np_value", If(np_value, ""))
        sqlCmd.SelectCommand.Parameters.AddWithValue("@np_list_id", np_list_id)
        sqlCmd.Fill(labelSetting, "ProbeSettings")
        ' Only the first matching row is used. With no match, Rows(0) raises an exception to the
        ' caller. The ID is returned as a String.
        get_list_id = labelSetting.Tables(0).Rows(0).Item("np_value_id")
    End Function
    '=========================================================================================================
    '*
    '* Calculates the number of poles used for a motor
    '*
    '=========================================================================================================
    '=  Purpose:   Calculates the number of poles used for a motor
    '=
    '=  Returns:   nPoles - number of poles in a motor
    '=
    '=  Inputs:    LineFreq - motor line frequency
    '=             NPSpeed - motor nameplate speed
    '=
    '=========================================================================================================
    Public Function CalculateNPPoles(LineFreq As Short, NPSpeed As Short) As Double
        '#########################################################
        '# Calculate number of poles in the motor
        '#########################################################
        Dim nSpln_Sp As Single
        Dim nCtr As Short
        Dim nPoles As Single

        nCtr = 0
        ' For 60 Hz at 1750 rpm, 120*60/1750 is about 4.11.
        nSpln_Sp = 120 * LineFreq / NPSpeed

        ' Subtracts 2 per pass: 4.11 becomes 2.11 and then 0.11, so nCtr is 2 and the result is 4
        ' poles.
        Do While nSpln_Sp > 2
            nCtr = nCtr + 1
            nSpln_Sp = nSpln_Sp - 2
        Loop
        nPoles = 2 * nCtr
        ' A remainder above 1 rounds up by one more pole pair. A ratio of 3.5 leaves 1.5 after one
        ' pass, giving 2 + 2 = 4 poles.
        If nSpln_Sp > 1 Then
            nPoles = nPoles + 2
        End If
        Return nPoles
    End Function
    '=========================================================================================================
    '*
    '* Calculates the mean and standard deviation of the values in an array
    '*
    '=========================================================================================================
    '=  Purpose:   Calculates the mean and standard deviation of the values in an array
    '=
    '=  Returns:   MeanFigure - value of the mean - Always converted to double value
    '=             StdFigure - value of standard deviation - Always converted to double value
    '=
    '=  Inputs:    TestValues - array of values, always converted to single value
    '=             MaxValues - total number of values
    '=             MaxRow - which row of the value do we want to check?
    '=
    '===========================================================================================================
    Public Sub CalcStdDev(ByVal TestValues(,) As Single, ByRef MeanFigure As Double, ByRef stdfigure As Double, ByVal MaxValues As Integer, ByVal MaxRow As Integer)
        MeanFigure = 0
        ' -99999 marks "no deviation" and is kept unless at least two values are read.
        stdfigure = -99999
        Dim Count As Integer
        Dim nCount As Long
        Dim nTotal As Double
        Dim nSumOfSquares As Double
        Dim Row As Integer

        nTotal = 0
        nCount = 0
        nSumOfSquares = 0

        ' Each pass reads the values of one row, from row 0 up to MaxRow - 1. With MaxRow or
        ' MaxValues at 0 or below, the mean stays 0 and the deviation stays -99999.
        For Row = 0 To MaxRow - 1
            For Count = 0 To MaxValues - 1
                nCount = nCount + 1
                ' The array is indexed (value, row), so MaxValues bounds the first dimension and
                ' MaxRow the second.
                nTotal = nTotal + TestValues(Count, Row)
                nSumOfSquares = nSumOfSquares + TestValues(Count, Row) ^ 2
            Next Count 'numValues
        Next Row

        If nCount > 0 Then
            MeanFigure = nTotal / nCount
            If nCount > 1 Then
                ' Population deviation computed as sqrt(n*sum of squares - total^2)/n. For the
                ' values 2 and 4: (2*20 - 36)/4 = 1, so the deviation is 1 and the mean is 3. Abs
                ' keeps the Sqrt argument non-negative when rounding makes the difference slightly
                ' below zero.
                stdfigure = Math.Sqrt(Math.Abs(nCount * nSumOfSquares - nTotal ^ 2) / nCount ^ 2)
            End If
        End If
    End Sub
End Module
