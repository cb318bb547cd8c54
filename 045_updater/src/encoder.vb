' Reads and writes XML that is kept as Base64 text with every stored byte raised by 38. Decoding
' subtracts 38, reads the bytes as text, Base64-decodes that text, and returns the result as a
' MemoryStream, a string or a DataSet. Files exist in ASCII and Unicode (UTF-16) forms.
' getEncodedXMLFileWithUnknownEncoding tries Unicode first and falls back to ASCII. The file-path
' members share GetBytes and the two private Specified-encoding helpers, while the byte-array and
' string overloads repeat the same steps in memory; all members are Shared and keep no state.
Imports System.IO
Imports System.Text

Public Class encoder

#Region "XML File Decoding"

    ''' <summary>
    ''' Decodes an in-memory ASCII payload into ms and returns False instead of throwing on bad
    ''' input; for example a stored byte 103 becomes 65, the Base64 character 'A'.
    ''' </summary>
    Public Shared Function getEncodedXMLFile(ByVal InputData() As Byte, ByRef ms As MemoryStream) As Boolean
        Try
            Dim recoveredBytes As Byte() = New Byte(InputData.Length - 1) {}
            Dim i As Long
            For i = 0 To InputData.Length - 1
                ' A stored byte below 38 gives a negative value that does not fit a Byte; under
                ' VB's default overflow checking this throws, and the Catch returns False.
                recoveredBytes(i) = InputData(i) - 38
            Next

            Dim EncodedFileString As Char() = Encoding.ASCII.GetChars(recoveredBytes)
            Dim EncodedFileSstring As String = Convert.ToString(New [String](EncodedFileString))
            Dim DesEncFileString As Byte() = Convert.FromBase64String(EncodedFileSstring)
            Dim DecodedFileString As String = Encoding.ASCII.GetString(DesEncFileString)

            Dim bw As BinaryWriter = New BinaryWriter(ms)
            ' The Base64-decoded bytes themselves are written, so the stream is not affected by
            ' ASCII's replacement of bytes above 127.
            ms.Write(DesEncFileString, 0, DesEncFileString.Length)
            ' Write leaves the position at the end; rewinding lets a reader such as
            ' DataSet.ReadXml start at the first byte.
            ms.Position = 0
            Return True
        Catch e As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same decoding as the stream overload but returns text; bytes above 127 come back as '?'
    ''' because Encoding.ASCII replaces them.
    ''' </summary>
    Public Shared Function getEncodedXMLFile(ByVal InputData() As Byte, ByRef Output As String) As Boolean
        Try
            Dim recoveredBytes As Byte() = New Byte(InputData.Length - 1) {}
            Dim i As Long
            For i = 0 To InputData.Length - 1
                recoveredBytes(i) = InputData(i) - 38
            Next

            Dim EncodedFileString As Char() = Encoding.ASCII.GetChars(recoveredBytes)
            Dim EncodedFileSstring As String = Convert.ToString(New [String](EncodedFileString))
            Dim DesEncFileString As Byte() = Convert.FromBase64String(EncodedFileSstring)
            Dim DecodedFileString As String = Encoding.ASCII.GetString(DesEncFileString)

            Output = DecodedFileString
            Return True
        Catch e As Exception
            Return False
        End Try

    End Function

    Public Shared Function getEncodedXMLFile(ByVal FileLocation As String, ByRef DS As DataSet) As Boolean

        ' Starts as False so a missing file returns False while DS keeps its incoming value.
        getEncodedXMLFile = False

        Try

            If File.Exists(FileLocation) Then

                Dim fs As FileStream
                fs = New FileStream(FileLocation, FileMode.Open, FileAccess.Read)
                Dim br As New BinaryReader(fs)
                ' CInt limits this to Int32.MaxValue; a longer file throws and ends in the Catch.
                Dim streamLng As Integer = CInt(New FileInfo(FileLocation).Length)
                Dim data() As Byte = br.ReadBytes(streamLng)
                Dim ms As MemoryStream = New MemoryStream
                Dim i As Long
                Dim recoveredBytes As Byte() = New Byte(data.Length - 1) {}

                fs.Close()
                br.Close()

                ' DS is replaced before decoding, and any later failure sets it to Nothing, so
                ' callers must check the return value before using DS.
                DS = New DataSet

                For i = 0 To data.Length - 1
                    recoveredBytes(i) = data(i) - 38 'subtract 38 from the bytes
                Next

                'decode the byte array back into a string by this point the data should be reandable as text
                Dim EncodedFileString As Char() = Encoding.ASCII.GetChars(recoveredBytes)
                Dim EncodedFileSstring As String = Convert.ToString(New [String](EncodedFileString))
                Dim DesEncFileString As Byte() = Convert.FromBase64String(EncodedFileSstring)
                Dim DecodedFileString As String = Encoding.ASCII.GetString(DesEncFileString)

                Dim bw As BinaryWriter = New BinaryWriter(ms)
                ms.Write(DesEncFileString, 0, DesEncFileString.Length)
                ms.Position = 0
                ' Malformed XML throws here, making the method return False with DS set to
                ' Nothing.
                DS.ReadXml(ms)

                getEncodedXMLFile = True
            Else
                getEncodedXMLFile = False
            End If


        Catch ex As Exception
            DS = Nothing
            getEncodedXMLFile = False
        End Try

    End Function

    ''' <summary>
    ''' ds must already be non-null; failures in reading, Base64 decoding or XML parsing all yield
    ''' False.
    ''' </summary>
    Private Shared Function DecodeWithSpecifiedEncoding(ByVal fileLocation As String, ByRef ds As DataSet, ByVal encodingType As Encoding) _
        As Boolean
        Try
            Dim contents As Byte() = GetBytes(fileLocation, encodingType)
            ' The decoded bytes are read as text in the same encoding the writer used, e.g. UTF-16
            ' for Unicode files.
            Dim encodedContents As String = encodingType.GetString(contents)
            Dim sr As New StringReader(encodedContents)
            ds.ReadXml(sr)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stream variant: puts the decoded XML bytes into ms without converting them to text and
    ''' rewinds it for the caller.
    ''' </summary>
    Private Shared Function DecodeWithSpecifiedEncoding(ByVal fileLocation As String, ByRef ms As MemoryStream, _
                                                        ByVal encodingType As Encoding) _
        As Boolean
        Try
            Dim contents As Byte() = GetBytes(fileLocation, encodingType)
            Dim bw As BinaryWriter = New BinaryWriter(ms)
            ms.Write(contents, 0, contents.Length)
            ms.Position = 0
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exceptions are not caught here; they reach the caller's Try.
    ''' </summary>
    Private Shared Function GetBytes(ByVal fileLocation As String, ByVal encodingType As Encoding) As Byte()
        ' Open the file.
        Dim fs As New FileStream(fileLocation, FileMode.Open, FileAccess.Read)
        Dim br As New BinaryReader(fs, encodingType)
        Dim streamLng As Integer = CInt(New FileInfo(fileLocation).Length)
        Dim encodedBytes As Byte() = br.ReadBytes(streamLng)
        fs.Close()
        br.Close()
        Dim contentBytes As Byte() = New Byte(encodedBytes.Length - 1) {}

        ' Copy and subtract 38 from the bytes
        For i As Long = 0 To encodedBytes.Length - 1
            ' In Unicode files each Base64 character is two bytes; its zero high byte was stored
            ' as 38 and returns to 0 here, e.g. 103,38 becomes 65,0, which UTF-16 reads as 'A'.
            contentBytes(i) = CByte(encodedBytes(i) - 38)
        Next
        Dim content As String = encodingType.GetString(contentBytes)

        Return Convert.FromBase64String(content)
    End Function

    ''' <summary>
    ''' Returns Nothing rather than throwing when neither encoding works.
    ''' </summary>
    Public Shared Function getEncodedXMLFileWithUnknownEncoding(ByVal filePath As String) As DataSet
        Dim DS As New DataSet
        Try
            'Decode as Unicode. If that fails, we know we have an old-style xml file (in ASCII)
            If Not GetUnicodeEncodedXMLFile(filePath, DS) Then
                Dim ms As New MemoryStream()
                ' Resolves to the file-path overload below, which fills and rewinds ms.
                If getEncodedXMLFile(filePath, ms) Then
                    DS.ReadXml(ms)
                Else
                    DS = Nothing
                End If
            End If
            Return DS
        Catch ex As Exception
            DS = Nothing
            Return DS
        End Try
    End Function

    Public Shared Function GetUnicodeEncodedXMLFile(ByVal fileLocation As String, ByRef ds As DataSet) As Boolean
        Return DecodeWithSpecifiedEncoding(fileLocation, ds, Encoding.Unicode)
    End Function

    ''' <summary>
    ''' File-path form of the stream overload; it reads through GetBytes instead of taking a byte
    ''' array.
    ''' </summary>
    Public Shared Function getEncodedXMLFile(ByVal FileLocation As String, ByRef ms As MemoryStream) As Boolean
        Return DecodeWithSpecifiedEncoding(FileLocation, ms, Encoding.ASCII)
    End Function

#End Region

#Region "XML File Encoding"

    ''' <summary>
    ''' Builds the stored form in memory; characters outside ASCII become '?' before Base64
    ''' encoding.
    ''' </summary>
    Public Shared Function WriteEncodedXMLFile(ByRef FileString As String, ByRef OutputData() As Byte) As Boolean
        Try
            'up to this point our string is a text based XML
            'encode the byte array
            Dim noEncBytes As Byte() = Encoding.ASCII.GetBytes(FileString)

            'convert the string to base64 encoded text
            Dim EncodedFileString As String = Convert.ToBase64String(noEncBytes)

            'we should now have a base 64 encoded XML file
            'convert back to bytes for byte manipulation
            Dim BaseEncBytes As Byte() = Encoding.ASCII.GetBytes(EncodedFileString)

            Dim i As Long
            For i = 0 To BaseEncBytes.Length - 1
                ' Base64 characters go no higher than 122 ('z'), so the sum is at most 160 and
                ' always fits a Byte.
                BaseEncBytes(i) = BaseEncBytes(i) + 38 'add 38 to the bytes
            Next

            OutputData = BaseEncBytes
            Return True
        Catch e As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Produces the ASCII form, which Unicode decoding rejects and the ASCII readers accept.
    ''' </summary>
    Public Shared Function WriteEncodedXMLFile(ByRef FileString As String, ByVal FileLocation As String) As Boolean
        Return EncodeWithSpecifiedEncoding(FileLocation, FileString, Encoding.ASCII)
    End Function

    Public Shared Function WriteUnicodeEncodedXmlFile(ByRef filestring As String, ByVal fileLocation As String) As Boolean
        Return EncodeWithSpecifiedEncoding(fileLocation, filestring, Encoding.Unicode)
    End Function

    ''' <summary>
    ''' Overwrites any existing file at fileLocation (FileMode.Create) and returns False on any I/O
    ''' or encoding error.
    ''' </summary>
    Private Shared Function EncodeWithSpecifiedEncoding(ByVal fileLocation As String, ByVal fileString As String, _
                                                        ByVal encoding As System.Text.Encoding) As Boolean
        Try
            'encode the file
            Dim noEncBytes As Byte() = encoding.GetBytes(fileString)

            'convert the string to base64 encoded text
            Dim EncodedFileString As String = Convert.ToBase64String(noEncBytes)

            'we should now have a base 64 encoded XML file
            'convert back to bytes for byte manipulation
            Dim baseEncBytes As Byte() = encoding.GetBytes(EncodedFileString)

            'create the output file
            Dim FS As New FileStream(fileLocation, FileMode.Create)
            Dim bw As BinaryWriter = New BinaryWriter(FS)

            Dim i As Long
            For i = 0 To baseEncBytes.Length - 1
                ' With Unicode the zero high bytes become 38 and the low bytes stay at most 160,
                ' matching what GetBytes subtracts.
                baseEncBytes(i) = baseEncBytes(i) + 38 'add 38 to the bytes
            Next

            'write the output file
            For i = 0 To baseEncBytes.Length - 1
                bw.Write(baseEncBytes(i))
            Next
            FS.Close()
            bw.Close()
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

#End Region

End Class
