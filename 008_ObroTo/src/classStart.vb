''' <summary>
''' Builds and checks license keys made of six dash-separated groups, and writes decoded license
''' data into an encoded XML settings file. CreateKey turns four 16-bit values into hex words and
''' appends a CRC over the licensee, those words and the private key. It then runs the words through
''' the bit-swap table, appends a second CRC over everything so far, turns digits into letters and
''' shuffles characters with the character-swap table. ValidateKey runs these steps backwards,
''' walking both swap tables from last entry to first, so both methods depend on the constructor
''' filling the tables the same way on every instance. WriteKey decodes a key through external
''' decoder classes, merges the result into data read from model.def beside the executable, and
''' writes the settings file and, for version 0 keys, a database configuration.
''' </summary>
Friend Class ClassStart
    ''' <summary>
    ''' Appended to the input of the fifth segment's CRC in CreateKey and chained last into the
    ''' recomputed CRC in ValidateKey, so changing it makes every key already issued fail
    ''' validation.
    ''' </summary>
    Private Const m_PrivateKey As String = "AGN0AKTBQPR99VKE"
    ''' <summary>
    ''' Bit-swap table filled by AddSwapBits and read by SwapBit; m_nSwaps counts its entries and is
    ''' also the index of the next free slot.
    ''' </summary>
    Private m_Bits() As TBits
    Private m_nSwaps As Integer
    ''' <summary>
    ''' Character-swap table filled by AddSwapChars and read by SwapChar; m_cSwaps counts its
    ''' entries in the same way m_nSwaps does for the bit table.
    ''' </summary>
    Private m_Chars() As TChars
    Private m_cSwaps As Integer
    Private Enum MapFileChecksumErrors
        CHECKSUM_SUCCESS = &H0
        CHECKSUM_OPEN_FAILURE = &H1
        CHECKSUM_MAP_FAILURE = &H2
        CHECKSUM_MAPVIEW_FAILURE = &H3
        CHECKSUM_UNICODE_FAILURE = &H4
    End Enum

    ''' <summary>
    ''' Positions in the six-element segment array: four data words, then the CRC over data and
    ''' private key, then the CRC over the whole key.
    ''' </summary>
    Private Enum Segments
        iZ8 = 0
        iSerial = 1
        iUserData1 = 2
        iUserData2 = 3
        iCRC = 4
        iCRC2 = 5
    End Enum

    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal lpDest As Integer, ByVal lpSource As Integer, ByVal nBytes As Integer)
    Private Declare Function MapFileAndCheckSumA Lib "IMAGEHLP.DLL" (ByVal FileName As String, ByRef HeaderSum As Integer, ByRef CheckSum As Integer) As Integer

    ''' <summary>
    ''' One bit-swap entry holds a segment index and a bit number for each of its two bits, with bit
    ''' 0 being the least significant bit of the 16-bit word.
    ''' </summary>
    Private Structure TBits

        Dim iWord1 As Byte
        Dim iBit1 As Byte
        Dim iWord2 As Byte
        Dim iBit2 As Byte

    End Structure

    ''' <summary>
    ''' One character-swap entry with 1-based segment (1 to 6) and character (1 to 4) positions;
    ''' SwapChar subtracts one before indexing.
    ''' </summary>
    Private Structure TChars

        Dim iSegment1 As Byte
        Dim iChar1 As Byte
        Dim iSegment2 As Byte
        Dim iChar2 As Byte

    End Structure

    ''' <summary>
    ''' Fills both swap tables in a fixed order. ValidateKey replays them from last to first, so
    ''' reordering, adding or removing an entry here makes every existing key fail, and keys from
    ''' another instance only validate because each instance builds the same tables.
    ''' </summary>
    Public Sub New()
        ' AddSwapBits(Word1, Bit1, Word2, Bit2)
        AddSwapBits(0, 0, 1, 0)
        AddSwapBits(0, 2, 1, 1)
        AddSwapBits(0, 4, 2, 0)
        AddSwapBits(0, 5, 2, 1)
        AddSwapBits(2, 0, 3, 0)
        AddSwapBits(2, 6, 3, 1)
        AddSwapBits(2, 7, 1, 3)
        AddSwapBits(3, 5, 0, 5)

        AddSwapBits(1, 3, 2, 1)
        AddSwapBits(2, 2, 3, 7)
        AddSwapBits(3, 5, 2, 3)
        AddSwapBits(2, 0, 3, 2)
        AddSwapBits(3, 6, 2, 7)
        AddSwapBits(2, 7, 1, 3)

        ' AddSwapChars(Segment1, Char1, Segment2, Char2)
        AddSwapChars(1, 2, 6, 3)
        AddSwapChars(3, 1, 5, 2)
        AddSwapChars(1, 4, 2, 3)
        AddSwapChars(5, 1, 2, 1)
        AddSwapChars(2, 2, 6, 3)
        AddSwapChars(2, 1, 5, 1)
        AddSwapChars(1, 1, 5, 3)
        AddSwapChars(3, 2, 5, 1)

        AddSwapChars(1, 3, 6, 1)
        AddSwapChars(4, 2, 3, 4)
        AddSwapChars(5, 2, 6, 2)
        AddSwapChars(3, 1, 1, 4)
        AddSwapChars(2, 3, 5, 4)
        AddSwapChars(2, 1, 5, 3)
    End Sub

    Public Function CreateKey(ByVal Licensee As String, ByVal Z8Number As UInt16, ByVal Serial As UInt16, ByVal UserData1 As UInt16, ByVal UserData2 As UInt16) As String
        '---------------------------------------------------------------------------------------
        ' Procedure	: CreateKey
        ' Purpose	: Generates a new license key.
        ' Variables	:
        '   [I] Z8Number	- Z8 Number
        '   [I] Serial		- Serial Number (also seed value)
        ' Returns	: Should return the newly created license key.
        '---------------------------------------------------------------------------------------
        '
        Dim i As Integer
        Dim LicenseKey As String()
        ReDim LicenseKey(5)

        ' Each value becomes four lowercase hex digits, high byte first; for example 6699 becomes
        ' 1a2b.
        LicenseKey(0) = HexWORD(Z8Number)
        LicenseKey(1) = HexWORD(Serial)
        LicenseKey(2) = HexWORD(UserData1)
        LicenseKey(3) = HexWORD(UserData2)
        ' CRC over the uppercased licensee, the four data words and the private key as one UTF-16
        ' buffer. ValidateKey rebuilds it by chaining separate CRC calls, which gives the same
        ' value because each call continues from the previous register value.
        LicenseKey(4) = HexWORD(CRC(System.Text.Encoding.Unicode.GetBytes(UCase(Licensee & LicenseKey(0) & LicenseKey(1) & LicenseKey(2) & LicenseKey(3) & m_PrivateKey))))
        ' The bit table only names words 0 to 3, so the fifth segment stays as computed. This step
        ' must follow the CRC above because ValidateKey checks that CRC only after undoing the
        ' step.
        For i = 0 To m_nSwaps - 1
            SwapBit(m_Bits(i), LicenseKey)
        Next i
        ' The second CRC covers the words after the bit step plus the first CRC, without the
        ' private key. ValidateKey checks it before touching any bit.
        LicenseKey(5) = HexWORD(CRC(System.Text.Encoding.Unicode.GetBytes(UCase(Licensee & LicenseKey(0) & LicenseKey(1) & LicenseKey(2) & LicenseKey(3) & LicenseKey(4)))))
        Dim CharsOnlyKey(5) As String
        ' The uppercase copies are the ones that get altered, while LicenseKey keeps plain hex so
        ' addASCIICode can read segments 4 and 5 from it.
        CharsOnlyKey(0) = UCase(LicenseKey(0))
        CharsOnlyKey(1) = UCase(LicenseKey(1))
        CharsOnlyKey(2) = UCase(LicenseKey(2))
        CharsOnlyKey(3) = UCase(LicenseKey(3))
        CharsOnlyKey(4) = UCase(LicenseKey(4))
        CharsOnlyKey(5) = UCase(LicenseKey(5))

        ' Only segments 0 to 3 of the copy change. The two CRC segments stay hex, and
        ' subtractASCIICode relies on that to reverse the step.
        addASCIICode(LicenseKey, CharsOnlyKey)

        ' Character swaps run last and may move characters between any of the six segments,
        ' including the CRC ones, so ValidateKey undoes them first, in reverse order.
        For i = 0 To m_cSwaps - 1
            SwapChar(m_Chars(i), CharsOnlyKey)
        Next i


        ' The result is six groups of four characters joined by dashes, the shape SplitKey
        ' requires.
        Return CharsOnlyKey(0) & "-" & CharsOnlyKey(1) & "-" & CharsOnlyKey(2) & "-" & CharsOnlyKey(3) & "-" & CharsOnlyKey(4) & "-" & CharsOnlyKey(5)

    End Function

    ''' <summary>
    ''' Shows a message box and returns False when the key does not decode or any later step throws.
    ''' On success the settings file, and for version 0 keys the database configuration, has been
    ''' written. sqlPassword, installedLanguage and sqlVersion only reach the configuration update.
    ''' </summary>
    Public Function WriteKey(ByVal LicenseKey As String, ByVal Licensee As String, Optional ByVal sqlPassword As String = "", Optional ByVal destinationPath As String = Nothing, Optional ByVal spVersion As String = "", Optional ByVal installedLanguage As Integer = 0, Optional ByVal sqlVersion As Integer = 2005) As Boolean

        Dim strModel_def_path As String
        Dim strSQLConfig_path As String
        Dim strdss_path As String
        Dim oMCEGoldKeyInfo As KeyCommon.MCEGoldKeyInfo

        ' ValidateNewKey fills the key info through its ByRef parameter, so every value copied
        ' below comes from the decoded key.
        If ValidateNewKey(LicenseKey, Licensee, oMCEGoldKeyInfo) Then
            Dim modeldefDS As DataSet = New DataSet()
            Dim dssDS As DataSet = New DataSet()
            Dim tempDSS As DataSet = New DataSet()
            Dim xmlWorkingReader As Xml.XmlTextReader


            ' Hold data retrived from .def file or .dss
            Dim unitID As UShort
            Dim isInternal As Boolean
            Dim isValidation As Boolean
            Dim enterpriseId As UInt16
            Dim LichenseKey_flag As Boolean
            Dim bAppMode As Byte
            Dim iModelID As Byte
            Dim sFolder As String
            Dim sDestinationFolder As String
            Dim unitZ8Nbr As UShort
            Dim xmlDoc As Xml.XmlDocument
            Dim sXMLEntry As String
            Dim sConfigDBpath As String
            Dim sClientName As String
            Dim bKeyFlags(7) As Boolean
            Dim boolComponent(2) As Boolean
            Dim totalKeyBits As Byte
            Dim encodedStream As System.IO.MemoryStream


            Try


                enterpriseId = oMCEGoldKeyInfo.EnterpriseId
                isInternal = oMCEGoldKeyInfo.IsInternal
                isValidation = oMCEGoldKeyInfo.IsValidation
                LichenseKey_flag = True


                bAppMode = CByte(oMCEGoldKeyInfo.AppMode)
                iModelID = oMCEGoldKeyInfo.ModelId

                ' model.def is always read from the executable's folder, whatever destinationPath
                ' says.
                sFolder = Application.StartupPath
                strModel_def_path = IO.Path.Combine(sFolder, "model.def")

                ' Without destinationPath the folder under Program Files depends on the app mode.
                ' When a path is given, the leadOffGauge mode still uses a fixed folder on drive C
                ' and ignores the argument.
                If destinationPath Is Nothing Then
                    If oMCEGoldKeyInfo.AppMode = belmemex.util.AppMode.leadOffGauge Then
                        Dim programFilesCommonFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                        sDestinationFolder = IO.Path.Combine(programFilesCommonFolderPath, "BelmeMex Corporation" & System.IO.Path.DirectorySeparatorChar & "BelmeMexEye" & System.IO.Path.DirectorySeparatorChar & "EAC_0")

                    Else
                        Dim programFilesCommonFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                        sDestinationFolder = IO.Path.Combine(programFilesCommonFolderPath, "BelmeMex Corporation" & System.IO.Path.DirectorySeparatorChar & "MCEGold" & System.IO.Path.DirectorySeparatorChar & "UI")
                    End If
                Else

                    If oMCEGoldKeyInfo.AppMode = belmemex.util.AppMode.leadOffGauge Then
                        sDestinationFolder = "C:\BelmeMex Corporation\BelmeMexEye\EAC_0\EAC\"
                    Else
                        sDestinationFolder = destinationPath
                    End If
                End If

                xmlDoc = New Xml.XmlDocument
                ' Resolvers are switched off on the document and on each reader, so references in
                ' the file to external DTDs or entities are not fetched.
                xmlDoc.XmlResolver = Nothing
                encodedStream = New System.IO.MemoryStream
                ' The updater decodes the file into memory before parsing, and the stream is
                ' closed once the document holds the data.
                updater.encoder.getEncodedXMLFile(strModel_def_path, encodedStream)
                xmlDoc.Load(encodedStream)
                encodedStream.Close()

                ' Only the first key_info element is read into the DataSet, and its child elements
                ' become the tables written below. A missing table or first row makes the Rows(0)
                ' writes throw, which ends in the catch.
                sXMLEntry = xmlDoc.GetElementsByTagName("key_info").Item(0).OuterXml
                xmlWorkingReader = New Xml.XmlTextReader(sXMLEntry, Xml.XmlNodeType.Document, Nothing)
                xmlWorkingReader.XmlResolver = Nothing
                dssDS.ReadXml(xmlWorkingReader)

                'populate CoreInfo table
                dssDS.Tables("license_to").Rows(0).Item("name") = Licensee
                dssDS.Tables("enterprise_info").Rows(0).Item("id") = enterpriseId


                dssDS.Tables("appmode").Rows(0).Item("mode") = Convert.ToByte(bAppMode)

                ' Modes 2 and 6 get a second appmode row (3 and 4 respectively), so those keys
                ' carry two modes in the file.
                Select Case Convert.ToByte(bAppMode)
                    Case 2
                        Dim appmodeTempRow As DataRow
                        appmodeTempRow = dssDS.Tables("appmode").NewRow
                        appmodeTempRow.Item("mode") = 3
                        dssDS.Tables("appmode").Rows.Add(appmodeTempRow)
                        dssDS.AcceptChanges()
                    Case 6
                        Dim appmodeExtraRow As DataRow
                        appmodeExtraRow = dssDS.Tables("appmode").NewRow
                        appmodeExtraRow.Item("mode") = 4
                        dssDS.Tables("appmode").Rows.Add(appmodeExtraRow)
                        dssDS.AcceptChanges()

                End Select
                ' Booleans are stored as bytes, 1 for True and 0 for False.
                dssDS.Tables("app_use").Rows(0).Item("internal") = Convert.ToByte(isInternal)
                dssDS.Tables("app_use").Rows(0).Item("validation") = Convert.ToByte(isValidation)

                dssDS.Tables("unit_id").Rows(0).Item("z8_number") = Convert.ToString(unitZ8Nbr)
                ' TesterSerialId is padded to five digits; 42 becomes 00042.
                dssDS.Tables("serial").Rows(0).Item("number") = Format(Convert.ToInt32(oMCEGoldKeyInfo.TesterSerialId), "00000")

                ' Version 0 keys also get names looked up in the reference tables of the same
                ' model.def. A missing id makes foundRows(0) throw, which lands in the catch and
                ' returns False.
                If oMCEGoldKeyInfo.KeyVersion = 0 Then
                    tempDSS = updater.encoder.getEncodedXMLFileWithUnknownEncoding(strModel_def_path)
                    Dim foundRows() As DataRow
                    foundRows = tempDSS.Tables("ref_appmode").Select("id = '" & bAppMode & "'")
                    dssDS.Tables("appmodename").Rows(0).Item("name") = foundRows(0)("description")

                    foundRows = tempDSS.Tables("ref_model").Select("id = '" & iModelID & "'")

                    If oMCEGoldKeyInfo.AppMode <> belmemex.util.AppMode.iProfiler And oMCEGoldKeyInfo.AppMode <> belmemex.util.AppMode.leadOffGauge Then
                        dssDS.Tables("model").Rows(0).Item("name") = foundRows(0)("number")
                        ' The model number doubles as an XML element name in model.def, and that
                        ' element's contents are merged into the data set.
                        sXMLEntry = xmlDoc.GetElementsByTagName(foundRows(0)("number")).Item(0).OuterXml
                        xmlWorkingReader = New Xml.XmlTextReader(sXMLEntry, Xml.XmlNodeType.Document, Nothing)
                        xmlWorkingReader.XmlResolver = Nothing
                        modeldefDS.ReadXml(xmlWorkingReader)
                        dssDS.Merge(modeldefDS)
                    End If


                    ' boardtype is overwritten only when the merged model data brought an emax
                    ' table.
                    If dssDS.Tables.Contains("emax") Then
                        With dssDS.Tables("emax").Rows(0)
                            .Item("boardtype") = 309
                        End With
                    End If

                End If

                ' The service pack section is optional. Its table and single row are created when
                ' absent, and any error here is swallowed so it cannot stop the write.
                If Not spVersion = "" Then
                    Try
                        If Not dssDS.Tables.Contains("sp_info") Then
                            Dim dtSPInfo As New DataTable("sp_info")
                            Dim spColumn As New DataColumn("version")
                            dtSPInfo.Columns.Add(spColumn)
                            dssDS.Tables.Add(dtSPInfo)
                            dssDS.AcceptChanges()
                        End If

                        If dssDS.Tables("sp_info").Rows.Count = 0 Then
                            Dim dr As DataRow
                            dr = dssDS.Tables("sp_info").NewRow
                            dssDS.Tables("sp_info").Rows.Add(dr)
                        End If

                        dssDS.Tables("sp_info").Rows(0).Item("version") = spVersion
                        dssDS.AcceptChanges()
                    Catch ex As Exception
                    End Try

                End If
                ' Component rows are rebuilt from the key's MAK value on every write.
                addMakKeyCompsToDSS(dssDS, oMCEGoldKeyInfo)
                Dim sEncodedDataSet As String
                sEncodedDataSet = dssDS.GetXml()
                ' The whole data set is serialized to XML, encoded by the updater, and written to
                ' mcegold.dss in the destination folder.
                updater.encoder.WriteEncodedXMLFile(sEncodedDataSet, IO.Path.Combine(sDestinationFolder, "mcegold.dss"))

                If oMCEGoldKeyInfo.KeyVersion = 0 Then
                    If oMCEGoldKeyInfo.AppMode = belmemex.util.AppMode.leadOffGauge Then
                        ' The configuration file's subfolder and name depend on the app mode. The
                        ' client name joins the local host name and a fixed instance name with the
                        ' path separator.
                        strSQLConfig_path = IO.Path.Combine(IO.Path.Combine(sDestinationFolder, "Files"), "config.dbc")
                    Else
                        strSQLConfig_path = IO.Path.Combine(IO.Path.Combine(sDestinationFolder, "Req"), "mcegold.dbc")
                    End If

                    sClientName = Net.Dns.GetHostName() & System.IO.Path.DirectorySeparatorChar & "MCEGold_EE"

                    ClassEvents.UpdateReconCfg_local(strSQLConfig_path, sClientName, sqlPassword, Convert.ToByte(bAppMode), installedLanguage, sqlVersion)
                End If

                Return True
            Catch ex As Exception
                MessageBox.Show("Unable to Write License Key." & Environment.NewLine & ex.Message, "MCEGold", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False

            End Try
        Else
            MessageBox.Show("Invalid License Information", "MCEGold", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

    End Function
    ''' <summary>
    ''' Turns the MAK bit mask into component numbers and stores one componentAccess row per number.
    ''' The table is created with a single componentNumber column when absent.
    ''' </summary>
    Private Sub addMakKeyCompsToDSS(ByRef dssDS As System.Data.DataSet, ByVal licenseKeyInfo As KeyCommon.MCEGoldKeyInfo)

        Dim MAKPermissions As List(Of UInt32) = New List(Of UInt32)
        MAKPermissions = DeMapFeaturesKey(licenseKeyInfo.MAK)


        'find the featureAccess table in dssDS
        If Not dssDS.Tables.Contains("componentAccess") Then
            Dim dt As New DataTable("componentAccess")
            Dim newColumn As New DataColumn("componentNumber")


            dt.Columns.Add(newColumn)

            dssDS.Tables.Add(dt)
            dssDS.AcceptChanges()
        Else
            ' An existing table from model.def is emptied, so afterwards it lists only the
            ' components granted by this key.
            dssDS.Tables("componentAccess").Clear()
            dssDS.AcceptChanges()
        End If

        ' DeMapFeaturesKey returns its list sorted, so rows are added in ascending component
        ' order.
        For i As Integer = 0 To MAKPermissions.Count - 1
            Dim newRow As DataRow = dssDS.Tables("componentAccess").NewRow()
            newRow("componentNumber") = MAKPermissions(i)
            dssDS.Tables("componentAccess").Rows.Add(newRow)
        Next
        dssDS.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Greedily subtracts powers of two from 2^15 down to 2^0 and records i for each power taken,
    ''' so bit k of the mask becomes component number k + 1. For 5 (binary 101) it takes 4 at i = 3
    ''' and 1 at i = 1, returning [1, 3] after sorting. Zero or a negative value returns an empty
    ''' list.
    ''' </summary>
    Public Function DeMapFeaturesKey(ByVal featuresKey As Integer) As List(Of UInt32)
        Dim DeMappedKey As List(Of UInt32) = New List(Of UInt32)
        Dim subtractionKey As Integer
        Dim i As Long

        i = 16
        Do While featuresKey > 0 And i >= 0
            subtractionKey = Math.Pow(2, i - 1)
            If featuresKey >= subtractionKey Then
                featuresKey = featuresKey - subtractionKey
                DeMappedKey.Add(i)
            ElseIf subtractionKey = 1 Then
                featuresKey = featuresKey - subtractionKey
                DeMappedKey.Add(i)
            End If
            i = i - 1
        Loop
        DeMappedKey.Sort()
        Return DeMappedKey
    End Function

    ''' <summary>
    ''' Decodes the key with the external decoder and replaces the caller's key info with the
    ''' result, forcing evaluation keys to the kProfiler app mode. An exception from decoding sets
    ''' the app mode to invalid and returns False. Otherwise it returns True boxed as Object, which
    ''' WriteKey's If converts back.
    ''' </summary>
    Public Function ValidateNewKey(ByVal LicenseKey As String, ByVal Licensee As String, ByRef licenseKeyInfo As KeyCommon.MCEGoldKeyInfo) As Object
        Dim tempAppMode As Integer = licenseKeyInfo.AppMode
        Dim licensedType As Boolean = True
        Dim cs As ClassStart = New ClassStart()
        Dim cScramble As ClassStart = New ClassStart()

        Try

            licenseKeyInfo = KeyDecoding.MCEGoldKeyDecoder.DecodeKey(LicenseKey, Licensee)
            'check if again for eval
            Dim appModeKeyType As KeyCommon.KeyType = KeyDecoding.LicenseKeyInfo.DetermineKeyType(LicenseKey, Licensee)
            If appModeKeyType = KeyCommon.KeyType.eval Then
                licenseKeyInfo.AppMode = belmemex.util.AppMode.kProfiler
            End If

        Catch ex As Exception
            licenseKeyInfo.AppMode = belmemex.util.AppMode.invalid
            licensedType = False
        End Try

        Return licensedType
    End Function
    ''' <summary>
    ''' Reverses CreateKey step by step and, on success, returns the four data words through the
    ''' ByRef parameters, which stay untouched when the key fails. Any exception, such as a non-hex
    ''' segment reaching SegmentValue, returns False.
    ''' </summary>
    Public Function ValidateKey(ByVal LicenseKey As String, ByVal Licensee As String, ByRef Z8Number As UInt16, ByRef SerialNumber As UInt16, ByRef UserData1 As UInt16, ByRef UserData2 As UInt16) As Boolean
        '---------------------------------------------------------------------------------------
        ' Procedure	: ValidateKey
        ' Purpose	: Validates a given license key.
        ' Variables	:
        '   [I] LicenseKey	- Desired License Key
        '   [I] Licensee	- Licensee Name
        '   [O] Z8Number	- Z8 Number
        '   [O] Serial		- Serial Number (also seed value)
        '   [O] UserData1	- IC and ModelNumber
        '   [O] UserData2	- Various
        ' Returns	: True/False depending on validity of key.
        '---------------------------------------------------------------------------------------
        '
        Dim x As Integer
        Dim KeySegs As Object = Nothing
        Dim keyCrc, z8Crc, dataCrc, finalCrc As Integer
        Dim CrcBuffer() As Byte
        Try
            ' SplitKey rejects keys that do not contain exactly six dash-separated segments.
            If Not SplitKey(LicenseKey, KeySegs) Then
                Return (False)
            End If
            'License key is 6 segments separated by a dash


            For x = m_cSwaps - 1 To 0 Step -1
                ' Each swap is its own inverse, so replaying the table from last to first restores
                ' the segments as they were before CreateKey's character step.
                SwapChar(m_Chars(x), KeySegs)
            Next
            ' Letters beyond F become digits again. The CRC segments were never shifted, so they
            ' supply the same offsets CreateKey used.
            subtractASCIICode(KeySegs)


            ' Uses the same input as the second CRC in CreateKey, because the words still carry
            ' the bit step. Uppercase hex here gives the same bytes as the uppercased lowercase
            ' hex there.
            keyCrc = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(Licensee) & KeySegs(Segments.iZ8) & KeySegs(Segments.iSerial) & KeySegs(Segments.iUserData1) & KeySegs(Segments.iUserData2) & KeySegs(Segments.iCRC)))
            If (keyCrc <> SegmentValue(KeySegs(Segments.iCRC2))) Then
                Return (False)
            End If

            'Un-swap bits
            For x = m_nSwaps - 1 To 0 Step -1
                ' Walks the bit table backwards, mirroring CreateKey's forward pass.
                SwapBit(m_Bits(x), KeySegs)
            Next

            ' keyCrc restarts from the licensee alone. Each following call feeds its result into
            ' the next, which yields the same CRC as one pass over licensee, words and private key
            ' joined together.
            If (SegmentValue((KeySegs(Segments.iCRC2))) = keyCrc) Then
                CrcBuffer = System.Text.Encoding.Unicode.GetBytes(UCase(Licensee))
                keyCrc = CRC(CrcBuffer)
            End If
            z8Crc = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(KeySegs(Segments.iZ8))), keyCrc)
            dataCrc = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(KeySegs(Segments.iSerial))), z8Crc)
            dataCrc = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(KeySegs(Segments.iUserData1))), dataCrc)
            dataCrc = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(KeySegs(Segments.iUserData2))), dataCrc)

            finalCrc = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(m_PrivateKey)), dataCrc)
            ' The words are returned only when the chained CRC equals the fifth segment. Otherwise
            ' execution falls through and the function returns its default, False.
            If (finalCrc = SegmentValue(KeySegs(Segments.iCRC))) Then
                Z8Number = SegmentValue(KeySegs(Segments.iZ8))
                SerialNumber = SegmentValue(KeySegs(Segments.iSerial))
                UserData1 = SegmentValue(KeySegs(Segments.iUserData1))
                UserData2 = SegmentValue(KeySegs(Segments.iUserData2))

                Return (True)
            End If

        Catch ex As Exception
            Return (False)
        End Try
    End Function

    'Add ASCII code to try and make keys more randomized without changing the ValidateKey code
    Public Sub addASCIICode(KeySegs() As String, ByRef CreatedKeySegs() As String)

        ' Replaces decimal digits in segments 0 to 3 with letters. Each digit is added to the
        ' digit at the same position of segment 4 (for segments 0 and 2) or segment 5 (for
        ' segments 1 and 3) and mapped to 71 + sum, a letter from G to Y. For '3' paired with '2'
        ' the result is 76, 'L'. A character stays as it is when either side is a hex letter,
        ' since A to F lie above 57, or when the result would be 79 ('O'), which SplitKey would
        ' turn into '0'.
        Dim dataSegs(3) As Byte
        Dim newSegs(3) As Byte
        Dim x As Int16
        Dim y As Int16
        Dim createdSegs(3) As Byte


        ' GetBytes replaces the preallocated arrays with arrays the length of each string, so
        ' segments must be four ASCII characters for the fixed 0 to 3 loop.
        dataSegs = System.Text.Encoding.ASCII.GetBytes(UCase(KeySegs(4)))

        newSegs = System.Text.Encoding.ASCII.GetBytes(UCase(KeySegs(5)))

        For x = 0 To 3
            createdSegs = System.Text.Encoding.ASCII.GetBytes(UCase(CreatedKeySegs(x)))
            For y = 0 To 3
                Select Case x
                    Case 0, 2
                        If (createdSegs(y) <= 57) And (dataSegs(y) <= 57) Then
                            Dim tempVal As Byte = 71 + ((createdSegs(y) - 48) + (dataSegs(y) - 48))
                            If Not tempVal = 79 Then
                                createdSegs(y) = tempVal
                            End If
                        End If
                    Case 1, 3
                        If (createdSegs(y) <= 57) And (newSegs(y) <= 57) Then
                            Dim tempVal As Byte = 71 + ((createdSegs(y) - 48) + (newSegs(y) - 48))
                            If Not tempVal = 79 Then
                                createdSegs(y) = tempVal
                            End If
                        End If
                End Select
            Next y
            ' Assigning the Char array to a String element builds the new segment text.
            CreatedKeySegs(x) = System.Text.Encoding.ASCII.GetChars(createdSegs)
        Next x

    End Sub
    'Subtract ASCII value for unscrambler algorithm
    Public Sub subtractASCIICode(KeySegs() As String)
        ' Reverses addASCIICode: any character above 70 ('F') must be a shifted digit, and its
        ' original is the value minus the paired digit minus 71 plus 48. Reversing the example, 76
        ' with a paired '2' gives 76 - 2 - 71 + 48 = 51, which is '3'. Digits and A to F pass
        ' through, and the caller's array elements are replaced in place.
        Dim dataSegs(3) As Byte
        Dim newSegs(3) As Byte
        Dim x As Int16
        Dim y As Int16
        Dim createdSegs(3) As Byte

        dataSegs = System.Text.Encoding.ASCII.GetBytes(UCase(KeySegs(4)))

        newSegs = System.Text.Encoding.ASCII.GetBytes(UCase(KeySegs(5)))

        For x = 0 To 3
            createdSegs = System.Text.Encoding.ASCII.GetBytes(UCase(KeySegs(x)))
            Select Case x
                Case 0, 2
                    For y = 0 To 3
                        If createdSegs(y) > 70 Then

                            createdSegs(y) = createdSegs(y) - ((dataSegs(y) - 48)) - 71 + 48
                        End If
                    Next y
                Case 1, 3
                    For y = 0 To 3
                        If createdSegs(y) > 70 Then
                            createdSegs(y) = createdSegs(y) - ((newSegs(y) - 48)) - 71 + 48
                        End If

                    Next y
            End Select

            KeySegs(x) = System.Text.Encoding.ASCII.GetChars(createdSegs)
        Next x

    End Sub


    ''' <summary>
    ''' Appends one entry and grows the array by one, allocating it fresh on the first call. No
    ''' range is checked here; the constructor's entries use words 0 to 3 and bits 0 to 7.
    ''' </summary>
    Friend Sub AddSwapBits(ByVal Word1 As Integer, ByVal Bit1 As Integer, ByVal Word2 As Integer, ByVal Bit2 As Integer)
        '---------------------------------------------------------------------------------------
        ' Procedure	: AddSwapBits
        ' Purpose	: Adds the entries for bit swapping.
        ' Variables	:
        '   [I] Word1	- Word Index for the first bit.
        '   [I] Bit1	- Bit Index for the first bit.
        '   [I] Word2	- Word Index for the second bit.
        '   [I] Bit2	- Bit Index for the second bit.
        ' Returns	: Nothing
        '---------------------------------------------------------------------------------------
        '
        Try
            If m_nSwaps = 0 Then
                ReDim m_Bits(m_nSwaps)
            Else
                ReDim Preserve m_Bits(m_nSwaps)
            End If
            m_nSwaps += 1
            With m_Bits(m_nSwaps - 1)
                .iWord1 = Word1
                .iBit1 = Bit1
                .iWord2 = Word2
                .iBit2 = Bit2
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Appends one entry like AddSwapBits, but stores the positions only when both segments lie in
    ''' 1 to 6 and both characters in 1 to 4. An out-of-range call still takes a slot, whose fields
    ''' stay zero.
    ''' </summary>
    Friend Sub AddSwapChars(ByVal Segment1 As Integer, ByVal Char1 As Integer, ByVal Segment2 As Integer, ByVal Char2 As Integer)
        '---------------------------------------------------------------------------------------
        ' Procedure	: AddSwapChars
        ' Purpose	: Adds the entries for character swapping.
        ' Variables	:
        '   [I] Segment1	- Segment Index for the first character.
        '   [I] Char1		- Character Index for the first character.
        '   [I] Segment2	- Segment Index for the second character.
        '   [I] Char2		- Character Index for the second character.
        ' Returns	: Nothing
        '---------------------------------------------------------------------------------------
        '
        If m_cSwaps = 0 Then
            ReDim m_Chars(m_cSwaps)
        Else
            ReDim Preserve m_Chars(m_cSwaps)
        End If

        m_cSwaps += 1
        If (Segment1 < 1) Or (Segment1 > 6) Or (Segment2 < 1) Or (Segment2 > 6) Then

        ElseIf (Char1 < 1) Or (Char1 > 4) Or (Char2 < 1) Or (Char2 > 4) Then

        Else
            With m_Chars(m_cSwaps - 1)
                .iSegment1 = Segment1
                .iChar1 = Char1
                .iSegment2 = Segment2
                .iChar2 = Char2
            End With
        End If
    End Sub

    ''' <summary>
    ''' Replaces every 'o' or 'O' with '0', because the text comparison ignores case, then
    ''' uppercases and splits into at most six pieces, so extra dashes stay inside the last piece.
    ''' Fewer than six pieces returns False. Since LicenseKey is ByRef, the caller's string also
    ''' receives the replacement.
    ''' </summary>
    Private Function SplitKey(ByRef LicenseKey As String, ByRef KeySegs As Object) As Boolean
        '---------------------------------------------------------------------------------------
        ' Procedure	: SplitKey
        ' Purpose	: Splits the given license key into 6 segments.
        ' Variables	:
        '   [I] LicenseKey	- Desired License Key
        '   [O] KeySegs		- Returns the split segments.
        ' Returns	: False if there was an error splitting, True if split ok.
        '---------------------------------------------------------------------------------------
        '
        Dim Flag As Boolean = False
        If (InStr(LicenseKey, "-") = 0) Then
            Return (Flag)
        End If

        LicenseKey = Replace(LicenseKey, "o", "0", , , CompareMethod.Text)
        KeySegs = Split(UCase(LicenseKey), "-", 6)

        If (UBound(KeySegs) <> 5) Then
            Return (Flag)
        End If

        Flag = True
        Return (Flag)
    End Function

    ''' <summary>
    ''' Reads hex pairs from the right into a little-endian byte array and returns the low two bytes
    ''' as a word. For 1a2b it stores 2B and then 1A and returns 6699. An odd length or more than
    ''' eight characters returns 0, a third or fourth byte is dropped, and a pair that is not hex
    ''' makes CByte throw.
    ''' </summary>
    Private Function SegmentValue(ByVal HexString As String) As UInt16
        '---------------------------------------------------------------------------------------
        ' Procedure	: SegmentValue
        ' Purpose	: Returns a numeric value for a hex string.
        ' Variables	:
        '   [I] HexString	- String representation of a hex value
        ' Returns	: Numeric value for a hex string.
        '---------------------------------------------------------------------------------------
        '
        Dim i As Integer
        Dim tempArray(3) As Byte
        Dim x As Integer = 0

        If (Len(HexString) Mod 2 = 0) Then
            If Len(HexString) > 8 Then
                Return 0
            End If

            For x = Len(HexString) To 1 Step -2
                tempArray(i) = CByte("&H" & Mid(HexString, x - 1, 2))
                i = i + 1
            Next

            SegmentValue = Convert.ToUInt16(tempArray(0) + tempArray(1) * 256.0)
        End If
    End Function

    ''' <summary>
    ''' Each half decodes one segment, tests one bit in it (bit iBit2 of word iWord1, then bit iBit1
    ''' of word iWord2), and writes the word back through HexWORD with that bit set or cleared
    ''' according to the test. The write-back also leaves the segment as four lowercase hex digits.
    ''' </summary>
    Private Sub SwapBit(ByRef BitList As TBits, ByRef KeySegs As Object)
        '---------------------------------------------------------------------------------------
        ' Procedure	: SwapBit
        ' Purpose	: Swaps the given bits.
        ' Variables	:
        '   [I] BitList	- Defines the bits to be swapped.
        '   [I] KeySegs	- The common KeySegs array.
        ' Returns	: Nothing
        '---------------------------------------------------------------------------------------
        '
        If (CLng(SegmentValue(KeySegs(BitList.iWord1))) And CDbl(2 ^ BitList.iBit2)) = (2 ^ BitList.iBit2) Then
            KeySegs(BitList.iWord1) = HexWORD(CInt(SegmentValue(KeySegs(BitList.iWord1))) Or (2 ^ BitList.iBit2))
        Else
            KeySegs(BitList.iWord1) = HexWORD(CInt(SegmentValue(KeySegs(BitList.iWord1))) And (Not (2 ^ BitList.iBit2)))
        End If


        If (CLng(SegmentValue(KeySegs(BitList.iWord2))) And CDbl(2 ^ BitList.iBit1)) = (2 ^ BitList.iBit1) Then
            KeySegs(BitList.iWord2) = HexWORD(CInt(SegmentValue(KeySegs(BitList.iWord2))) Or (2 ^ BitList.iBit1))
        Else
            KeySegs(BitList.iWord2) = HexWORD(CInt(SegmentValue(KeySegs(BitList.iWord2))) And (Not (2 ^ BitList.iBit1)))
        End If

    End Sub

    ''' <summary>
    ''' Exchanges one character between two segments, working on Char array copies of both and
    ''' writing each back as a string. Positions are 1-based and must fit the segments' lengths, or
    ''' indexing throws.
    ''' </summary>
    Private Sub SwapChar(ByRef CharList As TChars, ByRef KeySegs As Object)
        '---------------------------------------------------------------------------------------
        ' Procedure	: SwapChar
        ' Purpose	: Swaps the given characters.
        ' Variables	:
        '   [I] CharList	- Defines the characters to be swapped.
        '   [I] KeySegs		- The common KeySegs array.
        ' Returns	: Nothing
        '---------------------------------------------------------------------------------------
        '
        Dim Temp1 As Char
        Dim Temp2 As Char

        'Split segments into character arrays
        Dim CharArr1() As Char = KeySegs(CharList.iSegment1 - 1).ToCharArray()
        Dim CharArr2() As Char = KeySegs(CharList.iSegment2 - 1).ToCharArray()

        'assign to temporary variables to hold the chars to swap
        Temp1 = CharArr1(CharList.iChar1 - 1)
        Temp2 = CharArr2(CharList.iChar2 - 1)

        'Swap the chars in their respective arrays
        CharArr1(CharList.iChar1 - 1) = Temp2
        CharArr2(CharList.iChar2 - 1) = Temp1

        'Create strings from the arrays with the swapped characters
        KeySegs(CharList.iSegment1 - 1) = CharArr1
        KeySegs(CharList.iSegment2 - 1) = CharArr2

    End Sub

    ''' <summary>
    ''' Bitwise 16-bit CRC with polynomial 0x1021 and no final inversion, feeding each byte least
    ''' significant bit first. For each bit the register's top bit is XORed with the data bit, the
    ''' register shifts left with bit 15 dropped by the And with 7FFF, and 0x1021 is XORed in when
    ''' that XOR was 1. The result can be passed back as InputCrc, so CRC(b, CRC(a)) equals the CRC
    ''' of a followed by b, and an empty buffer returns InputCrc.
    ''' </summary>
    Private Function CRC(ByRef Buffer() As Byte, Optional ByRef InputCrc As Integer = 0) As Integer
        '---------------------------------------------------------------------------------------
        ' Procedure	: CRC
        ' Purpose	: Calculates the CRC for a given buffer (minus the CRC word)
        ' Variables	:
        '   [I] Buffer	- Input buffer
        ' Returns	: 16 Bit CRC
        '---------------------------------------------------------------------------------------
        '
        Dim CrcHi As Integer
        Dim Bit As Integer
        Dim Index As Integer

        Try
            ' Crc is the function's own return value, since VB names ignore case.
            Crc = InputCrc

            For Index = LBound(Buffer) To UBound(Buffer)
                For Bit = 0 To 7
                    ' CInt of True is -1, so a nonzero CrcHi means the register's top bit and the
                    ' data bit differed.
                    CrcHi = CInt(((Crc And &H8000) = &H8000) Xor ((CLng(Buffer(Index)) And CDbl(2 ^ Bit)) = (2 ^ Bit)))
                    Crc = CShort(Crc And &H7FFF) * 2
                    If CrcHi <> 0 Then Crc = Crc Xor &H1021
                Next Bit
            Next Index
        Catch E As Exception
            Debug.Assert(False, "")
        End Try

    End Function

    ''' <summary>
    ''' Splits the value into low and high bytes and appends them after Prefix, high byte first, as
    ''' two lowercase hex digits each. 6699 gives bytes 2B and 1A and returns 1a2b, and 10 returns
    ''' 000a.
    ''' </summary>
    Private Function HexWORD(ByVal WORD As Integer, Optional ByVal Prefix As String = "") As String
        '---------------------------------------------------------------------------------------
        ' Procedure	: HexWORD
        ' Purpose	: Returns the Hex representation of a WORD value.
        ' Variables	:
        '   [I] WORD	- WORD value (0-65535)
        ' Returns	: String hex representation of WORD.
        '---------------------------------------------------------------------------------------
        '
        Dim idx As Integer
        Dim b(1) As Byte

        b(0) = WORD Mod 256
        ' Subtracting the low byte first makes the division exact. Without it, 255 / 256 would
        ' round to 1 when stored in the Byte.
        b(1) = (WORD - b(0)) / 256

        HexWORD = Prefix
        For idx = UBound(b) To LBound(b) Step -1
            If Len(Hex(b(idx))) = 1 Then
                HexWORD &= "0" & LCase(Hex(b(idx)))
            Else
                HexWORD &= LCase(Hex(b(idx)))
            End If
        Next
    End Function

    Friend Function LoByte(ByVal w As UInt16) As Byte
        ' Keeps bits 0 to 7; for &H1A2B it returns &H2B.
        Return w And &HFFS
    End Function

    Friend Function HiByte(ByVal w As UInt16) As Byte
        ' Masks the upper byte and shifts it down by integer division; for &H1A2B it returns &H1A.
        Return (w And &HFF00S) \ 256
    End Function

    Friend Function MakeWord(ByVal LoByte As Byte, ByVal HiByte As Byte) As UInt16
        ' Inverse of LoByte and HiByte: MakeWord(&H2B, &H1A) gives &H1A2B.
        Return (HiByte * 256 + LoByte)
    End Function

    Friend Function BitArrayToByte(ByRef Bits() As Boolean) As Byte
        'The byte is a little endian value. The real life configuration would be Bit7,Bit6,Bit5,...,Bit0 and the array index = 0 to 7.
        'The array index 0 to 7 holds bit 0 through bit 7 and is walked from LBound to UBound.
        Dim BitCount As Integer
        Dim ResultByte As Byte = 0

        ' Index i contributes 2^i, so {True, False, True} gives 5.
        For BitCount = 0 To Bits.Length - 1
            ResultByte = ResultByte + Convert.ToUInt16(Bits(BitCount)) * (2 ^ BitCount)
        Next
        Return ResultByte
    End Function

    ''' <summary>
    ''' Walks from the highest index down, setting an element and subtracting 2^i whenever the
    ''' remaining value reaches it. 5 written into an eight-element array sets indices 0 and 2. The
    ''' array's length decides how many bits are written.
    ''' </summary>
    Friend Sub ByteToBitArray(ByVal ByteValue As Byte, ByRef TempBitArray() As Boolean)
        Dim BitCount As Integer

        For BitCount = TempBitArray.Length - 1 To 0 Step -1
            If ByteValue >= (2 ^ BitCount) Then
                TempBitArray(BitCount) = True
                ByteValue = ByteValue - (2 ^ BitCount)
            Else
                TempBitArray(BitCount) = False
            End If
        Next
    End Sub
End Class
