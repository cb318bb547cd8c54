' Creates, checks and applies six-group hexadecimal license keys, and writes the licensed settings
' into an XML settings file and a database connection file. CreateKey turns four 16-bit values and
' a licensee name into a key: two CRC-16 checks, a set of bit swaps, a digit-to-letter step and a
' set of character swaps. ValidateKey undoes the character swaps and the letter step, checks both
' CRCs, and hands the four values back. WriteKey, writeKeyInfoToDSS and WriteFeaturesKey use those
' values, or a supplied info object, to fill a template from model.def, then write the .dss file.
' Both keys and checks depend on the swap tables the constructor builds, so they must match and
' stay in the same order.
Imports KeyCommon
Imports belmemex.util

Friend Class ClassStart
    Private Enum MapFileChecksumErrors
        CHECKSUM_SUCCESS
        CHECKSUM_OPEN_FAILURE
        CHECKSUM_MAP_FAILURE
        CHECKSUM_MAPVIEW_FAILURE
        CHECKSUM_UNICODE_FAILURE
    End Enum

    ''' <summary>
    ''' Secret suffix for the first CRC. CreateKey appends it to the hashed text and ValidateKey
    ''' chains it in last, so both sides must use the same value or no key will validate.
    ''' </summary>
    Private Const m_PrivateKey As String = "AGN0AKTBQPR99VKE"

    ''' <summary>
    ''' One bit-swap rule. iWord1 and iWord2 index the segment array directly, with 0 as the first
    ''' group. iBit1 and iBit2 are bit positions inside those 16-bit words.
    ''' </summary>
    Private Structure TBits
        Dim iWord1 As Byte
        Dim iBit1 As Byte
        Dim iWord2 As Byte
        Dim iBit2 As Byte
    End Structure

    ''' <summary>
    ''' Positions of the six key groups, in the order they appear in the finished key. Groups 0–3
    ''' carry data, 4 carries the first CRC and 5 the second.
    ''' </summary>
    Private Enum Segments
        iZ8
        iSerial
        iUserData1
        iUserData2
        iCRC
        iCRC2
    End Enum

    ''' <summary>
    ''' Bit-swap rules filled by AddSwapBits in the constructor. m_nSwaps counts the used entries.
    ''' </summary>
    Private m_Bits() As TBits
    Private m_nSwaps As Integer
    ''' <summary>
    ''' One character-swap rule. Segment and character numbers are 1-based: segments 1–6 and
    ''' characters 1–4, because SwapChar subtracts 1 from each.
    ''' </summary>
    Private Structure TChars
        Dim iSegment1 As Byte
        Dim iChar1 As Byte
        Dim iSegment2 As Byte
        Dim iChar2 As Byte
    End Structure

    ''' <summary>
    ''' Character-swap rules filled by AddSwapChars. CreateKey applies them in order and ValidateKey
    ''' in reverse, so the table order is part of the key format.
    ''' </summary>
    Private m_Chars() As TChars
    Private m_cSwaps As Integer

    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByVal lpDest As Integer, ByVal lpSource As Integer, ByVal nBytes As Integer)

    Private Declare Function MapFileAndCheckSumA Lib "IMAGEHLP.DLL" (ByVal FileName As String, ByRef HeaderSum As Integer, ByRef CheckSum As Integer) As Integer

    '
    '   Public function to create MEProLic key based on supplied input
    '
    '       Parameters:
    '           licensee_name       string  Name of the intended user of MEProLic
    '                                           function will use the first 31 characters
    '           z8_number           uword   MeasurementXpert-based instrument ID
    '           serial_val          uword   Serial number associated with the unit/instrument
    '           user_data_1         uword   Value passed initially by the customer for informational purposes
    '           user_data_2         uword   Value passed initially by the customer for informational purposes
    '
    '       Returns:
    Public Function CreateKey(ByVal licensee_name As String, ByVal z8_number As UShort, ByVal serial_val As UShort, ByVal user_data_1 As UShort, ByVal user_data_2 As UShort) As String
        '
        '   This function does all the heavy lifting.  Since this
        '       code will be distributed for many different implementations
        '       of tools that utilize the MEProLic license scheme, the comments
        '       will be fairly extensive.
        '
        Dim iSegVal(5) As String                                                ' Array to hold all segments

        ' Each data value becomes a 4-digit lowercase hex group. CRC1 covers the uppercased name,
        ' the four groups and the private key. After the bit swaps, CRC2 covers the name, the
        ' groups and the CRC1 group. The digit-to-letter step and the character swaps run last, on
        ' the uppercased groups.
        Dim iCRC As Integer
        Dim iCRC2 As Integer

        '
        Dim key_result() As String

        ' Convert Z8 to string
        iSegVal(Segments.iZ8) = HexWORD(z8_number)

        ' Convert Serial Value to String
        iSegVal(Segments.iSerial) = HexWORD(serial_val)

        ' Convert user_data_1 to string
        iSegVal(Segments.iUserData1) = HexWORD(user_data_1)

        ' Convert user_data_2 to string
        iSegVal(Segments.iUserData2) = HexWORD(user_data_2)

        ' Calculate crc1 -- User for CheckSum
        iCRC = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(licensee_name & iSegVal(Segments.iZ8) & iSegVal(Segments.iSerial) & iSegVal(Segments.iUserData1) & iSegVal(Segments.iUserData2) & m_PrivateKey)))

        ' Set crc output to segment
        iSegVal(Segments.iCRC) = HexWORD(iCRC)

        ' The bit swaps must run between the two CRCs. ValidateKey checks CRC2 before it undoes
        ' them and checks CRC1 after.
        For j As Integer = 0 To (m_nSwaps - 1)                                ' Swapping for Secondary Segment
            SwapBit(m_Bits(j), iSegVal)
        Next j

        ' Calculate crc2 -- Used for swap state validation
        iCRC2 = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(licensee_name & iSegVal(Segments.iZ8) & iSegVal(Segments.iSerial) & iSegVal(Segments.iUserData1) & iSegVal(Segments.iUserData2) & iSegVal(Segments.iCRC))))

        ' Set crc output to segment
        iSegVal(Segments.iCRC2) = HexWORD(iCRC2)

        ' Return Formatted Key
        ReDim key_result(5)
        ' The groups are uppercased before encoding. addASCIICode compares character codes, and
        ' hex letters must be above 57 ('9') to stay out of the digit rule.
        key_result(0) = UCase(iSegVal(0))
        key_result(1) = UCase(iSegVal(1))
        key_result(2) = UCase(iSegVal(2))
        key_result(3) = UCase(iSegVal(3))
        key_result(4) = UCase(iSegVal(4))
        key_result(5) = UCase(iSegVal(5))
        ' iSegVal is passed as the source of the CRC digits, while key_result receives the encoded
        ' groups. Only groups 0–3 change; groups 4 and 5 stay plain hex, so the step can be
        ' reversed.
        addASCIICode(iSegVal, key_result)

        ' Character swaps can move characters between any of the six groups, including the CRC
        ' groups. ValidateKey must undo them before subtractASCIICode reads groups 4 and 5.
        For j As Integer = 0 To (m_cSwaps - 1)
            SwapChar(m_Chars(j), key_result)                              ' Swapping for Secondary Segment
        Next j

        ' Six 4-character groups joined by hyphens give a 29-character key, which SplitKey later
        ' breaks apart at the hyphens.
        Return key_result(0) & "-" & key_result(1) & "-" & key_result(2) & "-" & key_result(3) & "-" & key_result(4) & "-" & key_result(5)
    End Function

    ''' <summary>
    ''' Hides digits in groups 0–3 as letters, using the CRC1 digits for groups 0 and 2 and the CRC2
    ''' digits for groups 1 and 3. The work is done position by position, j = 0..3. created_key_segs
    ''' is changed in place.
    ''' </summary>
    Public Sub addASCIICode(ByVal key_segs() As String, ByRef created_key_segs() As String)
        Dim i, j As Int16
        Dim ascii_bytes_segment_4(3) As Byte
        Dim ascii_bytes_segment_5(3) As Byte
        Dim crypto_bytes(3) As Byte

        ' Both CRC groups are exactly four hex characters, so each byte array has four entries
        ' that line up with positions 0–3 of each data group.
        ascii_bytes_segment_4 = System.Text.Encoding.ASCII.GetBytes(UCase(key_segs(4)))             ' The CRC bytes.  No offsets required
        ascii_bytes_segment_5 = System.Text.Encoding.ASCII.GetBytes(UCase(key_segs(5)))             ' The CRC 2 bytes.  No offsets required

        ' Groups 4 and 5 are not touched, because subtractASCIICode needs them intact to reverse
        ' this step.
        For i = 0 To 3                                                                                  ' Loops through the segments
            crypto_bytes = System.Text.Encoding.ASCII.GetBytes(UCase(created_key_segs(i)))      ' Convert each segments to bytes
            For j = 0 To 3
                Dim temp_char As Byte
                Select Case (i)
                    Case 0, 2
                        ' There is an alpha character.  As is.
                        If (crypto_bytes(j) <= 57) And (ascii_bytes_segment_4(j) <= 57) Then
                            ' The rule applies only when both characters are digits. The result is
                            ' 'G' plus the sum of the two digit values, which falls in 71..89
                            ' ('G'..'Y'), above any hex letter. Example: '2' with CRC digit '4'
                            ' gives 71+2+4 = 77, 'M'.
                            temp_char = 71 + (crypto_bytes(j) - 48) + (ascii_bytes_segment_4(j) - 48)
                            ' A result of 79 ('O') is not written and the digit stays as it was,
                            ' because SplitKey turns every 'o'/'O' into '0'. Example: '3' with '5'
                            ' gives 71+3+5 = 79, so '3' is kept.
                            If temp_char <> 79 Then                                     ' Bypass o to rectify the error
                                crypto_bytes(j) = temp_char
                            End If
                        End If
                    Case 1, 3
                        'There is a numeric character.  Account for the numeric characters
                        If (crypto_bytes(j) <= 57) And (ascii_bytes_segment_5(j) <= 57) Then
                            ' Same rule for groups 1 and 3, using the CRC2 digit at the same
                            ' position.
                            temp_char = 71 + (crypto_bytes(j) - 48) + (ascii_bytes_segment_5(j) - 48)
                            If temp_char <> 79 Then                                     ' Bypass o to rectify the error
                                crypto_bytes(j) = temp_char
                            End If
                        End If
                End Select
            Next j
            ' The byte array is turned back into text by ASCII decoding, so each group stays four
            ' characters long.
            created_key_segs(i) = System.Text.Encoding.ASCII.GetChars(crypto_bytes)
        Next i
    End Sub

    ''' <summary>
    ''' Reverses addASCIICode in place on key_segs. It must run after the character swaps are
    ''' undone, so that groups 4 and 5 hold the CRC digits used for encoding.
    ''' </summary>
    Public Sub subtractASCIICode(ByVal key_segs() As String)
        Dim i, j As Int16
        Dim ascii_bytes_segment_4(3) As Byte
        Dim ascii_bytes_segment_5(3) As Byte
        Dim crypto_bytes(3) As Byte

        ' These are read before the loop. Groups 4 and 5 are never changed here, so they give the
        ' same digits that were used for encoding.
        ascii_bytes_segment_4 = System.Text.Encoding.ASCII.GetBytes(UCase(key_segs(4)))             ' The CRC bytes.  No offsets required
        ascii_bytes_segment_5 = System.Text.Encoding.ASCII.GetBytes(UCase(key_segs(5)))             ' The CRC 2 bytes.  No offsets required

        For i = 0 To 3                                                                                      ' Loops through the segments
            crypto_bytes = System.Text.Encoding.ASCII.GetBytes(UCase(key_segs(i)))                      ' Convert each segments to bytes
            Select Case (i)                                                                                 ' Selective processing based on segment
                Case 0, 2                                                                                   ' Segments 1&3 will incorporate CRC bytes
                    For j = 0 To 3
                        ' Plain hex tops out at 70 ('F'), so only a character made by the letter
                        ' rule is decoded. A digit that was left alone, including the kept 'O'
                        ' case, passes through unchanged.
                        If crypto_bytes(j) > 70 Then
                            ' Inverse of the encoding: letter − CRC digit − 71 + 48. Example:
                            ' 'M'(77) with CRC digit '4' gives 77 − 4 − 71 + 48 = 50, which is
                            ' '2'.
                            crypto_bytes(j) = crypto_bytes(j) - (ascii_bytes_segment_4(j) - 48) - 71 + 48
                        End If
                    Next j
                Case 1, 3                                                                                   ' Segments 2&4 will incorporate CRC2 bytes
                    For j = 0 To 3
                        If crypto_bytes(j) > 70 Then
                            crypto_bytes(j) = crypto_bytes(j) - (ascii_bytes_segment_5(j) - 48) - 71 + 48
                        End If
                    Next j
            End Select
            ' key_segs is an array reference, so the decoded groups are seen by ValidateKey
            ' without being returned.
            key_segs(i) = System.Text.Encoding.ASCII.GetChars(crypto_bytes)
        Next i
    End Sub

    ''' <summary>
    ''' Builds and writes the .dss settings and the database connection config from a supplied
    ''' key-info object, with no key decoding. The model.def template, reference lookups and file
    ''' writes follow the same path as WriteKey. The feature list comes from the object's MAK
    ''' bitmask. Any exception shows a message box and returns False.
    ''' </summary>
    Public Function writeKeyInfoToDSS(ByVal license_key_val As String,
                                      ByVal licensee_name As String,
                                      ByVal license_key_info As MCEGoldKeyInfo,
                                      ByVal default_password As String,
                                      Optional ByVal destination_path As String = Nothing,
                                      Optional ByVal sp_version As String = "",
                                      Optional ByVal local_connect_token As belmemex.util.ConnectionToken = Nothing) As Boolean
        Try
            Dim key_info As String
            Dim trend_info As String
            Dim ds_key_info As New DataSet
            Dim ds_trend_info As New DataSet
            Dim ds_ref As New DataSet
            Dim sysdir As String
            Dim mcegold_InstallDir_Path As String
            Dim model_def_path As String
            Dim dss_path As String
            Dim dbc_path_and_filename As String
            Dim server As String
            Dim password As String

            sysdir = System.Environment.SystemDirectory
            ' model.def is read from a Req folder under the running program's folder. The output
            ' folder defaults to a fixed path under Program Files when no destination is given.
            mcegold_InstallDir_Path = Application.StartupPath
            model_def_path = IO.Path.Combine(mcegold_InstallDir_Path, "Req", "model.def")

            If destination_path Is Nothing Then
                dss_path = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "BelmeMex Corporation" & IO.Path.DirectorySeparatorChar & "MCEGold" & IO.Path.DirectorySeparatorChar & "UI")
            Else
                dss_path = destination_path
            End If

            Dim model_def As New Xml.XmlDocument
            Dim xml_text_reader As Xml.XmlTextReader
            Dim encoded_text_io As New IO.MemoryStream
            ' model.def is stored in an encoded form. The helper decodes it into the memory
            ' stream, which the XmlDocument then loads.
            belmemex.util.General.getEncodedXMLFile(model_def_path, encoded_text_io)
            model_def.Load(encoded_text_io)
            encoded_text_io.Close()
            ' The first key_info element is the template. Its child elements become DataSet
            ' tables, and row 0 of each is overwritten below. A missing element or table throws,
            ' and the outer Catch handles it.
            key_info = model_def.GetElementsByTagName("key_info").Item(0).OuterXml
            xml_text_reader = New System.Xml.XmlTextReader(key_info, System.Xml.XmlNodeType.Document, Nothing)
            ds_trend_info.ReadXml(xml_text_reader)

            ' license_to
            '   name
            ds_trend_info.Tables("license_to").Rows.Item(0).Item("name") = licensee_name
            ' enterprise_info
            '   id
            ds_trend_info.Tables("enterprise_info").Rows.Item(0).Item("id") = license_key_info.EnterpriseId
            ' appmode
            '   mode
            ds_trend_info.Tables("appmode").Rows.Item(0).Item("mode") = Convert.ToInt32(license_key_info.AppMode)
            ' Diagnostic mode adds a second appmode row of 3, and OEM adds a row of 4. The enum
            ' value set above stays in row 0.
            If license_key_info.AppMode = AppMode.DIAGNOSTIC Then
                Dim appModeRow As DataRow = ds_trend_info.Tables("appmode").NewRow
                appModeRow.Item("mode") = 3
                ds_trend_info.Tables("appmode").Rows.Add(appModeRow)
                ds_trend_info.AcceptChanges()
            ElseIf license_key_info.AppMode = AppMode.OEM Then
                Dim appModeRow As DataRow = ds_trend_info.Tables("appmode").NewRow
                appModeRow.Item("mode") = 4
                ds_trend_info.Tables("appmode").Rows.Add(appModeRow)
                ds_trend_info.AcceptChanges()
            End If
            ' app_use
            '   internal
            '   validation
            ds_trend_info.Tables("app_use").Rows.Item(0).Item("internal") = Convert.ToByte(license_key_info.isInternal)                           ' Boolean to Byte
            ds_trend_info.Tables("app_use").Rows.Item(0).Item("validation") = Convert.ToByte(license_key_info.isValidation)                       ' Boolean to Byte
            ' serial
            '   number
            ds_trend_info.Tables("serial").Rows.Item(0).Item("number") = Format(Convert.ToInt32(license_key_info.TesterSerialId), "00000")
            Dim serialNumberAsString As String = Format(license_key_info.TesterSerialId, "00000")

            ' Get all the refs
            ds_ref = belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(model_def_path)
            ' Looks up the mode's description in the ref_appmode table by its numeric id, compared
            ' as text. With no match, appmodes(0) throws and the whole write fails.
            Dim appmodes() As DataRow = ds_ref.Tables("ref_appmode").Select("id = '" & CInt(license_key_info.AppMode) & "'")

            ' appmodename
            '   name
            ds_trend_info.Tables("appmodename").Rows.Item(0).Item("name") = appmodes(0).Item("description")

            ' The model's "number" field is also the tag name of the model's own element in
            ' model.def. That element's tables are merged into the settings.
            Dim MCEGoldModels() As DataRow = ds_ref.Tables("ref_model").Select("id = '" & license_key_info.ModelId & "'")


            ' Sandbox mode keeps the template's model row and skips the model-specific merge.
            If Not (license_key_info.AppMode = AppMode.SANDBOX) Then
                ds_trend_info.Tables("model").Rows.Item(0).Item("name") = MCEGoldModels(0).Item("number")
                trend_info = model_def.GetElementsByTagName(MCEGoldModels(0).Item("number")).Item(0).OuterXml
                xml_text_reader = New System.Xml.XmlTextReader(trend_info, System.Xml.XmlNodeType.Document, Nothing)
                ds_key_info.ReadXml(xml_text_reader)
                ds_trend_info.Merge(ds_key_info)
            End If

            ' The emax table exists only when the merged model section supplies it. Here its board
            ' type is always set to 309.
            If ds_trend_info.Tables.Contains("emax") Then

                Dim emaxTable As System.Data.DataRow = ds_trend_info.Tables.Item("emax").Rows(0)
                emaxTable.Item("boardtype") = 309

            End If

            ' Fixing up the SP change
            If Not (sp_version = "") Then
                ' The service-pack table, its version column and its first row are created if
                ' missing. Errors are swallowed so a failed version entry does not stop the key
                ' from being written.
                Try
                    If Not (ds_trend_info.Tables.Contains("sp_info")) Then
                        Dim spTable As New DataTable("sp_info")
                        Dim versionColumn As New DataColumn("version")
                        spTable.Columns.Add(versionColumn)
                        ds_trend_info.Tables.Add(spTable)
                        ds_trend_info.AcceptChanges()

                    End If
                    If (ds_trend_info.Tables.Item("sp_info").Rows.Count = 0) Then
                        Dim spRow As DataRow = ds_trend_info.Tables.Item("sp_info").NewRow()
                        ds_trend_info.Tables.Item("sp_info").Rows.Add(spRow)
                    End If
                    ds_trend_info.Tables.Item("sp_info").Rows.Item(0).Item("version") = sp_version
                    ds_trend_info.AcceptChanges()

                Catch ex As Exception

                End Try
            End If

            ' Each set bit of the 16-bit MAK becomes one componentAccess row, holding its 1-based
            ' bit number.
            Dim featuresArray As New List(Of UInteger)

            featuresArray = DeMapFeaturesKey(license_key_info.MAK)

            Dim componentTable As DataTable

            ' An existing componentAccess table is cleared rather than added to, so the written
            ' list holds exactly the current features.
            If Not (ds_trend_info.Tables.Contains("componentAccess")) Then
                componentTable = New DataTable("componentAccess")
                Dim componentColumn As New DataColumn("componentNumber")
                componentTable.Columns.Add(componentColumn)
                ds_trend_info.Tables.Add(componentTable)
                ds_trend_info.AcceptChanges()
            Else
                '    Clear
                ds_trend_info.Tables.Item("componentAccess").Clear()
                ds_trend_info.AcceptChanges()
            End If

            For iFeatureIterator = 0 To (featuresArray.Count - 1)
                Dim componentRow As System.Data.DataRow
                componentRow = ds_trend_info.Tables.Item("componentAccess").NewRow
                componentRow.Item("componentNumber") = featuresArray(iFeatureIterator)
                ds_trend_info.Tables.Item("componentAccess").Rows.Add(componentRow)
            Next

            ds_trend_info.AcceptChanges()

            ' The .dss file is written before the connection config is updated. If the config
            ' update throws, the settings file has already changed even though the method returns
            ' False.
            belmemex.util.General.WriteEncodedXMLFile(ds_trend_info.GetXml, System.IO.Path.Combine(dss_path, "mcegold.dss"))

            ' Without a connection token, the server is this machine's name plus a fixed instance
            ' name, and the caller's default password is used.
            If local_connect_token Is Nothing Then
                server = System.Net.Dns.GetHostName() & System.IO.Path.DirectorySeparatorChar & "MCEGold_EE"
                password = default_password
            Else
                server = local_connect_token.Server
                password = local_connect_token.Password
            End If

            ' When the program runs from a folder ending in "bin", the .dbc file sits directly in
            ' the output folder; otherwise it is in its Req subfolder.
            If Application.StartupPath.ToLower.EndsWith("bin") Then
                dbc_path_and_filename = System.IO.Path.Combine(dss_path, "mcegold.dbc")
            Else
                dbc_path_and_filename = System.IO.Path.Combine(dss_path, "Req", "mcegold.dbc")
            End If

            ClassEvents.UpdateReconCfg_local(dbc_path_and_filename, server, password, license_key_info.AppMode)

            Return True

        Catch ex As Exception

            ' Any failure in the steps above, including missing template tables or lookups, ends
            ' here and is reported with one generic message.
            MessageBox.Show(MultiLang.Translate("Unable to Write License Key."), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Decodes a license key with ValidateKey, unpacks its fields, and writes the .dss settings and
    ''' connection config the same way writeKeyInfoToDSS does. Returns False with a message box when
    ''' the key does not validate or when any later step throws.
    ''' </summary>
    Public Function WriteKey(ByVal license_key_val As String,
                             ByVal licensee_name As String,
                             ByVal default_password As String,
                             Optional ByVal destination_path As String = Nothing,
                             Optional ByVal sp_version As String = "",
                             Optional ByVal local_connect_token As belmemex.util.ConnectionToken = Nothing) As Boolean
        ' Compared with the type bit below to choose the enterprise board type.
        Dim trendEnterprise As Boolean = True

        Dim gGeneral As New belmemex.util.General
        Dim result As Boolean
        Dim z8_number As UShort
        Dim user_data As Byte
        Dim appmode_val As Byte
        Dim model_abbrev As Byte
        Dim user_data_1 As UShort
        Dim user_data_2 As UShort
        Dim enterprise_id As UShort
        Dim serial_number As UShort

        Dim iAppMode As Byte
        Dim internal As Boolean
        Dim validation As Boolean
        Dim type As Boolean
        Dim bArrayUse0(7) As Boolean    'Create an empty bit array
        Dim bArrayUse1(2) As Boolean    'For appmode

        ' On success the four ByRef arguments hold the key's data groups: unit number, serial,
        ' enterprise id, and the packed flags/model word.
        If ValidateKey(license_key_val,
                       licensee_name,
                       z8_number,
                       serial_number,
                       user_data_1,
                       user_data_2) Then

            Dim iModelId As UShort
            Dim key_info As String
            Dim trend_info As String
            Dim ds_key_info As New DataSet
            Dim ds_trend_info As New DataSet
            Dim ds_ref As New DataSet
            Dim sysdir As String
            Dim mcegold_InstallDir_Path As String
            Dim model_def_path As String
            Dim dss_path As String
            Dim dbc_path_and_filename As String
            Dim server As String
            Dim password As String


            Try
                ' The round trip through a string converts the UShort value to the UShort variable
                ' without changing it.
                enterprise_id = Convert.ToString(user_data_1)
                ' The high byte of user_data_2 packs the flags: bit 0 internal, bit 1 validation,
                ' bit 2 board type, bits 5–7 app mode.
                user_data = Convert.ToString(HiByte(user_data_2))
                ' Element i receives bit i, so the indexes below match bit positions.
                ByteToBitArray(user_data, bArrayUse0)   'translate decimal user data to binary array to read bits
                internal = bArrayUse0(0)
                validation = bArrayUse0(1)
                type = bArrayUse0(2)

                bArrayUse1(0) = bArrayUse0(5)
                bArrayUse1(1) = bArrayUse0(6)
                bArrayUse1(2) = bArrayUse0(7)
                ' Three mode bits give 0..7, and adding 1 gives modes 1..8. Example: high byte
                ' 0x45 sets bits 0, 2 and 6, so bits 5–7 are [0,1,0] = 2 and the mode is 3.
                iAppMode = BitArrayToByte(bArrayUse1) + 1

                ' The low byte of user_data_2 is the model id, looked up in ref_model below.
                model_abbrev = Convert.ToString(LoByte(user_data_2))

                sysdir = System.Environment.SystemDirectory
                mcegold_InstallDir_Path = Application.StartupPath
                model_def_path = IO.Path.Combine(mcegold_InstallDir_Path, "Req", "model.def")

                If destination_path Is Nothing Then
                    dss_path = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "BelmeMex Corporation" & IO.Path.DirectorySeparatorChar & "MCEGold" & IO.Path.DirectorySeparatorChar & "UI")
                Else
                    dss_path = destination_path
                End If

                Dim model_def As New Xml.XmlDocument
                Dim xml_text_reader As Xml.XmlTextReader
                Dim encoded_text_io As New IO.MemoryStream
                belmemex.util.General.getEncodedXMLFile(model_def_path, encoded_text_io)
                model_def.Load(encoded_text_io)
                encoded_text_io.Close()
                key_info = model_def.GetElementsByTagName("key_info").Item(0).OuterXml
                xml_text_reader = New System.Xml.XmlTextReader(key_info, System.Xml.XmlNodeType.Document, Nothing)
                ds_trend_info.ReadXml(xml_text_reader)

                ' license_to
                '   name
                ds_trend_info.Tables("license_to").Rows.Item(0).Item("name") = licensee_name
                ' enterprise_info
                '   id
                ds_trend_info.Tables("enterprise_info").Rows.Item(0).Item("id") = enterprise_id
                ' appmode
                '   mode
                ds_trend_info.Tables("appmode").Rows.Item(0).Item("mode") = Convert.ToByte(iAppMode)
                ' Modes 2 and 6 each add a second appmode row, holding 3 and 4.
                If Convert.ToByte(iAppMode) = 2 Then
                    Dim appModeRow As DataRow = ds_trend_info.Tables("appmode").NewRow
                    appModeRow.Item("mode") = 3
                    ds_trend_info.Tables("appmode").Rows.Add(appModeRow)
                    ds_trend_info.AcceptChanges()
                ElseIf Convert.ToByte(iAppMode) = 6 Then
                    Dim appModeRow As DataRow = ds_trend_info.Tables("appmode").NewRow
                    appModeRow.Item("mode") = 4
                    ds_trend_info.Tables("appmode").Rows.Add(appModeRow)
                    ds_trend_info.AcceptChanges()
                End If
                ' app_use
                '   internal
                '   validation
                ds_trend_info.Tables("app_use").Rows.Item(0).Item("internal") = Convert.ToByte(internal)                           ' Boolean to Byte
                ds_trend_info.Tables("app_use").Rows.Item(0).Item("validation") = Convert.ToByte(validation)                       ' Boolean to Byte
                ' unit_id
                '   z8_number
                ds_trend_info.Tables("unit_id").Rows.Item(0).Item("z8_number") = Convert.ToString(z8_number)
                ' serial
                '   number
                ds_trend_info.Tables("serial").Rows.Item(0).Item("number") = Format(serial_number, "00000")

                ' Get all the refs
                ds_ref = gGeneral.getEncodedXMLFileWithUnknownEncoding(model_def_path)
                ' Mode ids are compared as text in the DataTable filter. A mode with no reference
                ' row makes appmodes(0) throw, and the Catch reports it.
                Dim appmodes() As DataRow = ds_ref.Tables("ref_appmode").Select("id = '" & iAppMode & "'")

                ' appmodename
                '   name
                ds_trend_info.Tables("appmodename").Rows.Item(0).Item("name") = appmodes(0).Item("description")

                ' The model id from the low byte must exist in ref_model. Its "number" names the
                ' model-specific element merged below.
                Dim MCEGoldModels() As DataRow = ds_ref.Tables("ref_model").Select("id = '" & model_abbrev & "'")

                ds_trend_info.Tables("model").Rows.Item(0).Item("name") = MCEGoldModels(0).Item("number")
                ' The model's section has to be its own document for XmlTextReader, so its
                ' OuterXml is read separately and then merged into the template tables.
                trend_info = model_def.GetElementsByTagName(MCEGoldModels(0).Item("number")).Item(0).OuterXml
                xml_text_reader = New System.Xml.XmlTextReader(trend_info, System.Xml.XmlNodeType.Document, Nothing)
                ds_key_info.ReadXml(xml_text_reader)
                ds_trend_info.Merge(ds_key_info)

                If ds_trend_info.Tables.Contains("emax") Then

                    Dim emaxTable As System.Data.DataRow = ds_trend_info.Tables.Item("emax").Rows(0)

                    ' Board type is 309 whenever the model is hybrid or modular. Otherwise the
                    ' key's type bit picks 122 (bit clear) or 214 (bit set).
                    If (emaxTable.Item("Hybrid") = 0 And emaxTable.Item("Modular") = 0) Then
                        If (type = False) Then
                            emaxTable.Item("boardtype") = 122
                        ElseIf (type = trendEnterprise) Then
                            emaxTable.Item("boardtype") = 214
                        End If
                    Else
                        emaxTable.Item("boardtype") = 309
                    End If

                End If

                ' Fixing up the SP change
                If Not (sp_version = "") Then
                    ' The service-pack entry is best effort: errors are ignored so the rest of the
                    ' write goes on.
                    Try
                        If Not (ds_trend_info.Tables.Contains("sp_info")) Then
                            Dim spTable As New DataTable("sp_info")
                            Dim versionColumn As New DataColumn("version")
                            spTable.Columns.Add(versionColumn)
                            ds_trend_info.Tables.Add(spTable)
                            ds_trend_info.AcceptChanges()

                        End If
                        If (ds_trend_info.Tables.Item("sp_info").Rows.Count = 0) Then
                            Dim spRow As DataRow = ds_trend_info.Tables.Item("sp_info").NewRow()
                            ds_trend_info.Tables.Item("sp_info").Rows.Add(spRow)
                        End If
                        ds_trend_info.Tables.Item("sp_info").Rows.Item(0).Item("version") = sp_version
                        ds_trend_info.AcceptChanges()

                    Catch ex As Exception

                    End Try
                End If

                ' Unlike writeKeyInfoToDSS, no componentAccess table is built here, and the
                ' template's unit_id row is filled from the key.
                belmemex.util.General.WriteEncodedXMLFile(ds_trend_info.GetXml, System.IO.Path.Combine(dss_path, "mcegold.dss"))

                If local_connect_token Is Nothing Then
                    server = System.Net.Dns.GetHostName() & System.IO.Path.DirectorySeparatorChar & "MCEGold_EE"
                    password = default_password
                Else
                    server = local_connect_token.Server
                    password = local_connect_token.Password
                End If

                If Application.StartupPath.ToLower.EndsWith("bin") Then
                    dbc_path_and_filename = System.IO.Path.Combine(dss_path, "mcegold.dbc")
                Else
                    dbc_path_and_filename = System.IO.Path.Combine(dss_path, "Req", "mcegold.dbc")
                End If

                ' The decoded mode number is passed on as the AppMode enum, cast straight from its
                ' byte value.
                ClassEvents.UpdateReconCfg_local(dbc_path_and_filename, server, password, CType(System.Convert.ToByte(iAppMode), belmemex.util.AppMode))

                result = True


            Catch ex As Exception

                MessageBox.Show(MultiLang.Translate("Unable to Write License Key."), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                result = False

            End Try          ' The license_name, serial_val, user_id, and user_data_2 values are filled.

        Else

            ' ValidateKey gives no reason for a failure, so every rejected key gets the same
            ' message.
            MessageBox.Show(MultiLang.Translate("Invalid License Information"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            result = False

        End If

        Return result

    End Function

    ''' <summary>
    ''' Validation runs the key-building steps in reverse. Split into six groups, undo the character
    ''' swaps, decode the letters, check CRC2, undo the bit swaps, then rebuild CRC1 as a chain and
    ''' compare it. The ByRef outputs are set only when both checks pass. Any exception, such as a
    ''' malformed group, returns False.
    ''' </summary>
    Public Function ValidateKey(ByVal license_key_val As String,
                                ByVal licensee_name As String,
                                ByRef z8_number As UShort,
                                ByRef serial_number As UShort,
                                ByRef user_data_1 As UShort,
                                ByRef user_data_2 As UShort) As Boolean
        Try
            Dim key_segs As Object = Nothing

            ' SplitKey rejects a key with no hyphen or without exactly six groups, and leaves the
            ' groups uppercased with every 'o' turned into '0'.
            If Not SplitKey(license_key_val, key_segs) Then
                Return False
            End If

            Dim key_crc As Integer
            Dim uc_crc As Integer
            Dim crc_name As Integer
            Dim crc_serial_num As Integer
            Dim iTemp As Integer
            Dim i As Integer

            ' Going from the last entry to the first reverses CreateKey's order. Swaps that share
            ' a position, such as group 6 character 3, only undo correctly in this order.
            For i = m_cSwaps - 1 To 0 Step -1
                SwapChar(m_Chars(i), key_segs)
            Next

            subtractASCIICode(key_segs)
            ' CRC2 is rebuilt over the same text CreateKey hashed after its bit swaps: the
            ' uppercased name, the four data groups and the CRC1 group.
            key_crc = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(licensee_name) & key_segs(Segments.iZ8) & key_segs(Segments.iSerial) & key_segs(Segments.iUserData1) & key_segs(Segments.iUserData2) & key_segs(Segments.iCRC)))

            ' The stored CRC2 group is read back as a 16-bit number for the comparison.
            uc_crc = SegmentValue(key_segs(Segments.iCRC2))

            If key_crc <> uc_crc Then
                Return False
            End If

            ' The bit swaps run in reverse table order, and only on the data groups indexed 0–3.
            For i = m_nSwaps - 1 To 0 Step -1
                SwapBit(m_Bits(i), key_segs)
            Next

            ' Reaching this line means CRC2 already matched, and the bit swaps never touch group
            ' 5, so key_crc is always restarted here as the CRC of the uppercased name alone.
            If (SegmentValue(key_segs(Segments.iCRC2))) = key_crc Then

                '(This is the used for the AppMode)
                key_crc = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(licensee_name)))
                '(End appmode)
            End If

            ' CRC passes its register from one call to the next, so feeding the name, each group
            ' and then the private key in turn gives the same value as CreateKey's single CRC over
            ' the joined text.
            crc_name = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(key_segs(Segments.iZ8))), key_crc)
            crc_serial_num = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(key_segs(Segments.iSerial))), crc_name)
            crc_serial_num = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(key_segs(Segments.iUserData1))), crc_serial_num)
            crc_serial_num = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(key_segs(Segments.iUserData2))), crc_serial_num)

            ' Coded for the EE. We are seperating llc and ee.
            iTemp = CRC(System.Text.Encoding.Unicode.GetBytes(UCase(m_PrivateKey)), crc_serial_num)

            ' The chained result must equal the CRC1 group, or the name and data groups do not
            ' match the key.
            If (iTemp <> SegmentValue(key_segs(Segments.iCRC))) Then
                Return False
            End If
            ' Only after both checks pass are the outputs written; on failure the caller's
            ' variables keep their earlier values.
            z8_number = SegmentValue(key_segs(Segments.iZ8))
            serial_number = SegmentValue(key_segs(Segments.iSerial))
            user_data_1 = SegmentValue(key_segs(Segments.iUserData1))
            user_data_2 = SegmentValue(key_segs(Segments.iUserData2))

            Return True

        Catch ex As Exception

            ' If anything else failed, just print a generic error.
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Checks a features key against the existing .dss file and rewrites its componentAccess table
    ''' from the key's first group. The licensee name used for the check is built from the stored
    ''' mode and id, not typed by the user. No Try surrounds the file read, so a missing file or
    ''' table throws to the caller.
    ''' </summary>
    Public Function WriteFeaturesKey(ByVal license_key_val As String,
                                     Optional ByVal destination_path As String = Nothing) As Boolean

        Dim gGeneral As New belmemex.util.General
        Dim result As Boolean
        Dim features_key As UShort
        Dim z8_number As UShort
        Dim serial_val As UShort
        Dim ds_trend_info As New DataSet
        Dim dss_path As String
        Dim licensee_name As String = ""
        Dim serial_number As UShort
        Dim app_mode As belmemex.util.AppMode

        If (destination_path Is Nothing) Then
            dss_path = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "BelmeMex Corporation" & IO.Path.DirectorySeparatorChar & "MCEGold" & IO.Path.DirectorySeparatorChar & "UI")
        Else
            dss_path = destination_path
        End If

        ds_trend_info = gGeneral.getEncodedXMLFileWithUnknownEncoding(System.IO.Path.Combine(dss_path, "mcegold.dss"))

        ' The pseudo-name has the form "FK-", a mode digit, "-" and an id. Example: trend mode
        ' with enterprise id 42 gives "FK-2-42".
        licensee_name = "FK-"
        ' The mode and enterprise id come from row 0 of the settings already written by WriteKey
        ' or writeKeyInfoToDSS.
        app_mode = CType(ds_trend_info.Tables.Item("appmode").Rows(0).Item("mode"), belmemex.util.AppMode)
        ' This reads the enterprise id. Despite the variable name it is not a unit number, and
        ' ValidateKey overwrites it below.
        z8_number = CUShort(ds_trend_info.Tables.Item("enterprise_info").Rows(0).Item("id"))
        ' Déjà vu mode keys on the serial number, and the other listed modes key on the enterprise
        ' id. Any other mode is refused with False and no message.
        Select Case app_mode
            Case belmemex.util.AppMode.DÉJÀ_VU
                licensee_name = licensee_name & "1-" & CInt(ds_trend_info.Tables.Item("serial").Rows(0).Item("number").ToString)
            Case belmemex.util.AppMode.DIAGNOSTIC, belmemex.util.AppMode.TREND
                licensee_name = licensee_name & "2-" & z8_number.ToString
            Case belmemex.util.AppMode.SANDBOX
                licensee_name = licensee_name & "4-" & z8_number.ToString
            Case belmemex.util.AppMode.OEM
                licensee_name = licensee_name & "6-" & z8_number.ToString
            Case Else
                Return False
        End Select

        ' The arguments are shifted against ValidateKey's names: group 0 lands in features_key,
        ' and the rest go into unused locals.
        If ValidateKey(license_key_val,
                       licensee_name,
                       features_key,
                       serial_val,
                       z8_number,
                       serial_number) Then ' The license_name, serial_val, user_id, and user_data_2 values are filled.

            Try
                Dim componentTable As System.Data.DataTable
                Dim features_array As New List(Of UInteger)

                ' The first group's 16-bit value is a feature bitmask, and each set bit becomes
                ' one component number.
                features_array = DeMapFeaturesKey(features_key)

                Dim componentIterator As Integer

                ' Creating the table or clearing it first makes the file hold exactly the features
                ' of this key.
                If Not (ds_trend_info.Tables.Contains("componentAccess")) Then
                    componentTable = New DataTable("componentAccess")
                    Dim componentColumn As New DataColumn("componentNumber")
                    componentTable.Columns.Add(componentColumn)
                    ds_trend_info.Tables.Add(componentTable)
                    ds_trend_info.AcceptChanges()
                Else
                    '    Clear
                    ds_trend_info.Tables.Item("componentAccess").Clear()
                    ds_trend_info.AcceptChanges()
                End If

                For componentIterator = 0 To (features_array.Count - 1)
                    Dim componentRow As System.Data.DataRow
                    componentRow = ds_trend_info.Tables.Item("componentAccess").NewRow
                    componentRow.Item("componentNumber") = features_array(componentIterator)
                    ds_trend_info.Tables.Item("componentAccess").Rows.Add(componentRow)
                Next

                ds_trend_info.AcceptChanges()

                ' Only the .dss file is rewritten. The connection config is not touched by this
                ' method.
                belmemex.util.General.WriteEncodedXMLFile(ds_trend_info.GetXml, System.IO.Path.Combine(dss_path, "mcegold.dss"))


                result = True

            Catch ex As Exception

                MessageBox.Show(MultiLang.Translate("Unable to Write Features Key."), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                result = False

            End Try          ' The license_name, serial_val, user_id, and user_data_2 values are filled.


        Else

            MessageBox.Show(MultiLang.Translate("Invalid License Information"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            result = False

        End If

        Return result

    End Function

    ''' <summary>
    ''' Turns a bitmask into the sorted 1-based numbers of its set bits, for values up to 65535.
    ''' Example: 5 (binary 101) gives [1, 3]. Zero or a negative value gives an empty list.
    ''' </summary>
    Public Function DeMapFeaturesKey(ByVal features_key As Integer) As List(Of UInteger)

        Dim resultArray As New List(Of UInteger)
        Dim iCurrentValue As Integer
        Dim i As Long

        ' i is a 1-based bit number, so it starts at 16 for bit 15, worth 32768.
        i = 16
        Do While ((features_key > 0) And (i >= 0))
            ' The value is 2^(i−1). Subtracting it whenever it fits removes the set bits from the
            ' top down.
            iCurrentValue = 2 ^ (i - 1)
            If features_key >= iCurrentValue Then

                features_key = features_key - iCurrentValue
                resultArray.Add(CUInt(i))

            Else                                                      ' Catch the last bit of the puzzle.

                If iCurrentValue = 1 Then

                    features_key = features_key - iCurrentValue
                    resultArray.Add(CUInt(i))

                End If

            End If
            i -= 1
        Loop

        ' Bits are found from high to low, so sorting gives the caller ascending numbers.
        resultArray.Sort()
        Return resultArray

    End Function


    ''' <summary>
    ''' Adds one bit-swap rule to the end of m_Bits. The constructor call order fixes the order in
    ''' which CreateKey applies the rules, and ValidateKey reverses it.
    ''' </summary>
    Friend Sub AddSwapBits(ByVal word_1 As Integer, ByVal bit_1 As Integer, ByVal word_2 As Integer, ByVal bit_2 As Integer)
        Try
            ' ReDim to index m_nSwaps grows the array to m_nSwaps + 1 entries. Preserve keeps the
            ' earlier rules.
            If m_nSwaps = 0 Then
                ReDim m_Bits(m_nSwaps)
            Else
                ReDim Preserve m_Bits(m_nSwaps)
            End If

            ' The count goes up before the new last slot is filled, so m_nSwaps − 1 is its index.
            m_nSwaps = m_nSwaps + 1

            With m_Bits(m_nSwaps - 1)
                .iWord1 = word_1
                .iBit1 = bit_1
                .iWord2 = word_2
                .iBit2 = bit_2
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds one character-swap rule to the end of m_Chars. As with bit swaps, the call order is
    ''' part of the key format.
    ''' </summary>
    Friend Sub AddSwapChars(ByVal segment_1 As Integer, ByVal char_1 As Integer, ByVal segment_2 As Integer, ByVal char_2 As Integer)
        If m_cSwaps = 0 Then
            ReDim m_Chars(m_cSwaps)
        Else
            ReDim Preserve m_Chars(m_cSwaps)
        End If

        m_cSwaps = m_cSwaps + 1

        ' Groups must be 1–6 and characters 1–4, matching six 4-character groups.
        If segment_1 < 1 Or segment_1 > 6 Or segment_2 < 1 Or segment_2 > 6 Then
            Exit Sub
        End If

        If char_1 < 1 Or char_1 > 4 Or char_2 < 1 Or char_2 > 4 Then
            Exit Sub
        End If

        With m_Chars(m_cSwaps - 1)
            .iSegment1 = segment_1
            .iChar1 = char_1
            .iSegment2 = segment_2
            .iChar2 = char_2
        End With
    End Sub

    ''' <summary>
    ''' Breaks a key into six uppercase groups. key_segs receives a String array through the Object
    ''' parameter. The ByRef key text is also changed, so callers should pass a copy.
    ''' </summary>
    Private Function SplitKey(ByRef license_key_val As String, ByRef key_segs As Object) As Boolean
        Dim result As Boolean
        result = False

        ' A key with no hyphen is refused before any other processing.
        If InStr(license_key_val, "-") = 0 Then
            Exit Function
        End If

        ' Text comparison replaces both 'o' and 'O' with '0'. This is why addASCIICode never
        ' produces 'O'.
        license_key_val = Replace(license_key_val, "o", "0", , , CompareMethod.Text)
        ' At most 6 pieces are split off, so any extra hyphens stay inside the last group.
        key_segs = Split(UCase(license_key_val), "-", 6)
        ' Exactly six groups are required, which means UBound is 5.
        If Not UBound(key_segs) = 5 Then
            Exit Function
        End If
        result = True
        SplitKey = result
    End Function

    ''' <summary>
    ''' Reads a hex string of up to 8 characters as its low 16 bits. Example: "1a2b" reads "2b" = 43
    ''' then "1a" = 26, giving 26×256 + 43 = 6699. A string of odd length or longer than 8 returns
    ''' 0.
    ''' </summary>
    Private Function SegmentValue(ByVal hex_string As String) As UShort
        Dim barray() As Byte
        Dim i, count As Integer
        ReDim barray(3)
        count = 0

        ' Hex is read in two-character pairs, so an odd length cannot be split into bytes.
        If Len(hex_string) Mod 2 <> 0 Then
            Exit Function
        End If
        If Len(hex_string) > 8 Then
            Exit Function
        End If

        ' Pairs are read from the right, so barray(0) is the lowest byte. Each "&H.." string is
        ' converted to a Byte, and non-hex text throws.
        For i = Len(hex_string) To 1 Step -2
            barray(count) = "&H" & Mid(hex_string, i - 1, 2)
            count += 1
        Next i

        ' Only the two low bytes form the result, since it must fit a UShort.
        SegmentValue = barray(0) + (barray(1) * 256)
    End Function

    ''' <summary>
    ''' For each word, the bit named in the rule is tested and the word is written back through
    ''' HexWORD with that bit set or cleared to the tested state. This also rewrites the group as 4
    ''' lowercase hex digits.
    ''' </summary>
    Private Sub SwapBit(ByRef bit_list As TBits, ByRef key_segs As Object)
        ' Word 1 is tested against bit iBit2.
        If (SegmentValue(key_segs(bit_list.iWord1)) And 2 ^ bit_list.iBit2) = 2 ^ bit_list.iBit2 Then
            key_segs(bit_list.iWord1) = HexWORD(SegmentValue(key_segs(bit_list.iWord1)) Or 2 ^ bit_list.iBit2)
        Else
            key_segs(bit_list.iWord1) = HexWORD(SegmentValue(key_segs(bit_list.iWord1)) And Not 2 ^ bit_list.iBit2)
        End If

        ' Word 2 is tested against bit iBit1.
        If (SegmentValue(key_segs(bit_list.iWord2)) And 2 ^ bit_list.iBit1) = 2 ^ bit_list.iBit1 Then
            key_segs(bit_list.iWord2) = HexWORD(SegmentValue(key_segs(bit_list.iWord2)) Or 2 ^ bit_list.iBit1)
        Else
            key_segs(bit_list.iWord2) = HexWORD(SegmentValue(key_segs(bit_list.iWord2)) And Not 2 ^ bit_list.iBit1)
        End If
    End Sub

    ''' <summary>
    ''' Swaps one character between two groups, using the 1-based positions from the rule. Running
    ''' the same swap twice restores the groups, which is what lets ValidateKey undo the table in
    ''' reverse.
    ''' </summary>
    Private Sub SwapChar(ByRef char_list As TChars, ByRef key_segs As Object)
        Dim c1 As Char()
        Dim c2 As Char()
        Dim ctemp As Char

        ' Each group must have at least as many characters as the positions used, which holds for
        ' 4-character groups.
        c1 = key_segs(char_list.iSegment1 - 1).ToCharArray
        c2 = key_segs(char_list.iSegment2 - 1).ToCharArray
        ctemp = c1(char_list.iChar1 - 1)
        c1(char_list.iChar1 - 1) = c2(char_list.iChar2 - 1)
        c2(char_list.iChar2 - 1) = ctemp
        ' The Char arrays are stored back into the array elements, which hold strings.
        key_segs(char_list.iSegment1 - 1) = c1
        key_segs(char_list.iSegment2 - 1) = c2
    End Sub

    ''' <summary>
    ''' CRC-16 with the 0x1021 (4129) polynomial. It takes each byte's bits from least to most
    ''' significant, against the top bit of a 16-bit register. input_crc seeds the register, so
    ''' calls can be chained over consecutive pieces of a buffer.
    ''' </summary>
    Private Function CRC(ByRef byte_buffer() As Byte, Optional ByRef input_crc As Integer = 0) As Integer
        Try
            Dim j, i As Integer
            Dim exor_bit As Integer

            ' With the default seed of 0, an empty buffer returns 0.
            CRC = input_crc
            For j = LBound(byte_buffer) To UBound(byte_buffer)
                For i = 0 To 7
                    ' The feedback bit is register bit 15 XOR the current data bit. Example:
                    ' register 0 with data bit 1 gives feedback 1.
                    If ((CRC And 32768) = 32768) Xor ((byte_buffer(j) And 2 ^ i) = 2 ^ i) Then
                        exor_bit = 1
                    Else
                        exor_bit = 0
                    End If

                    ' Masking off bit 15 before doubling keeps the register within 16 bits.
                    CRC = (CRC And 32767) * 2
                    If exor_bit Then
                        ' Continuing the example: 0 shifted is 0, then XOR 4129 gives 4129 after
                        ' the first bit.
                        CRC = CRC Xor 4129
                    End If
                Next i
            Next j
        Catch e As Exception
            ' Any failure breaks into the debugger in debug builds and otherwise returns the
            ' register as it stood.
            Debug.Assert(False)
        End Try
    End Function

    ''' <summary>
    ''' Formats the low 16 bits as 4 lowercase hex digits, high byte first, after an optional
    ''' prefix. Example: 6699 gives "1a2b". Values of 65536 or more overflow the high Byte and
    ''' throw.
    ''' </summary>
    Private Function HexWORD(ByVal incoming_word As Integer, Optional ByVal incoming_prefix As String = "") As String
        Dim bytes(1) As Byte
        Dim i As Integer
        ' Taking off the low byte first makes the division below exact.
        bytes(0) = incoming_word Mod 256
        bytes(1) = (incoming_word - bytes(0)) / 256
        HexWORD = incoming_prefix
        ' Each byte is padded to two digits, so every group has exactly four characters, which
        ' SegmentValue and the swap rules depend on.
        For i = UBound(bytes) To LBound(bytes) Step -1
            If Len(Hex(bytes(i))) = 1 Then
                HexWORD = HexWORD & "0" & LCase(Hex(bytes(i)))
            Else
                HexWORD = HexWORD & LCase(Hex(bytes(i)))
            End If
        Next i
    End Function

    ''' <summary>
    ''' Returns bits 0–7, which WriteKey uses as the model id.
    ''' </summary>
    Friend Function LoByte(ByVal incoming_val As UShort) As Byte
        LoByte = CByte(incoming_val And &HFF)
    End Function

    ''' <summary>
    ''' Masking before dividing keeps the result within 0–255 for any UShort.
    ''' </summary>
    Friend Function HiByte(ByVal incoming_val As UShort) As Byte
        HiByte = CByte((incoming_val And &HFF00) / 256)
    End Function

    ''' <summary>
    ''' Example: lo 0x2B and hi 0x1A give 6699.
    ''' </summary>
    Friend Function MakeWord(ByVal lo_byte As Byte, ByVal hi_byte As Byte) As UShort
        MakeWord = hi_byte * 256 + lo_byte
    End Function

    ''' <summary>
    ''' Element i adds 2^i, so element 0 is the least significant bit. Example: [True, False, True]
    ''' gives 5. Arrays longer than 8 can overflow the Byte.
    ''' </summary>
    Friend Function BitArrayToByte(ByRef bits_array() As Boolean) As Byte
        Dim iIncrementor As Integer
        Dim result As Byte = 0                                                                  ' Initialize the result to 0
        For iIncrementor = 0 To bits_array.Length - 1                                           ' Loop through the array
            result = result + (System.Convert.ToUInt16(bits_array(iIncrementor)) * (2 ^ iIncrementor))  ' Calculate the value of the bit
        Next
        Return result                                                                           ' Return the result
    End Function

    ''' <summary>
    ''' Sets element i to bit i of the byte. The array's length decides how many bits are read, and
    ''' it must be long enough for the value.
    ''' </summary>
    Friend Sub ByteToBitArray(ByVal byte_value As Byte, ByRef temp_bit_array() As Boolean)
        Dim iIterator As Integer
        ' Subtracting each power of two, from the highest index down, leaves the lower bits for
        ' the later steps.
        For iIterator = (temp_bit_array.Length - 1) To 0 Step -1
            If byte_value >= (2 ^ iIterator) Then
                temp_bit_array(iIterator) = True
                byte_value = byte_value - (2 ^ iIterator)
            Else
                temp_bit_array(iIterator) = False
            End If
        Next
    End Sub


    ''' <summary>
    ''' Fills both swap tables in a fixed order. Every key ever created depends on these exact
    ''' entries and this order, so any change makes earlier keys fail validation.
    ''' </summary>
    Public Sub New()
        '    .iWord1     word    First segment to swap
        '    .iBit1      byte    Bit representation in iWord1 to copy to iWord2
        '    .iWord2     word    Second segment to swap
        '    .iBit2      byte    Bit representation in iWord2 to copy to iWord1
        '    m_nSwaps    integer Control variable -- do not change this

        AddSwapBits(0, 0, 1, 0)
        ' The same positions come up in several rules, for example (2,7,1,3) twice, so each rule's
        ' effect depends on the rules applied before it.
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


        '
        '   With m_Chars(n)
        '       .iSegment1  Byte    First segment to swap
        '       .iChar1     Byte    Non-zero base character to swap in iSegment1
        '       .iSegment2  Byte    Second segment to swap to
        '       .iChar2     Byte    Non-zero base character to swap in iSegment2
        '   m_cSwaps    Integer     Control variable -- do not change this

        AddSwapChars(1, 2, 6, 3)
        ' Rules share positions, such as group 6 character 3 in the first and fifth entries, so
        ' ValidateKey must apply them in exactly reverse order.
        AddSwapChars(3, 1, 5, 2)
        AddSwapChars(1, 4, 2, 3)
        AddSwapChars(5, 1, 2, 1)
        AddSwapChars(2, 2, 6, 3)
        AddSwapChars(2, 1, 5, 1)
        AddSwapChars(1, 1, 5, 3)
        AddSwapChars(3, 2, 5, 1)
        AddSwapChars(1, 3, 6, 1)

        ' Moving c and d around to account for the "o" problem
        AddSwapChars(4, 2, 3, 4)
        ' Rules added after the first nine move characters between groups after letter encoding,
        ' so the letters do not stay in groups 1–4.
        AddSwapChars(5, 2, 6, 2)
        AddSwapChars(3, 1, 1, 4)
        AddSwapChars(2, 3, 5, 4)
        AddSwapChars(2, 1, 5, 3)

    End Sub


End Class
