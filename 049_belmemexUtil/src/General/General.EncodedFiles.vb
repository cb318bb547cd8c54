Imports System.IO
Imports System.Text

Namespace belmemex.util

    ''' <summary>
    ''' The encoded XML files of the program (.dss, .dbc, .isn, .reg, .diag ...): the XML text in
    ''' Base64, every byte of which is stored with 38 added. Older files hold the Base64 text as
    ''' ASCII, newer ones as UTF-16 (Unicode). The path-and-stream reader and the path writer are
    ''' 033_RalneTix's (linked into this class); these are the other forms the program reads and
    ''' writes, in the same format as 045_updater's encoder.
    ''' </summary>
    Partial Public Class General

        Private Shared Function ShiftDown(ByVal data() As Byte) As Byte()
            Dim recovered(data.Length - 1) As Byte
            For i As Integer = 0 To data.Length - 1
                recovered(i) = CByte(data(i) - 38)
            Next
            Return recovered
        End Function

        Private Shared Function ShiftUp(ByVal data() As Byte) As Byte()
            Dim shifted(data.Length - 1) As Byte
            For i As Integer = 0 To data.Length - 1
                shifted(i) = CByte(data(i) + 38)
            Next
            Return shifted
        End Function

        ''' <summary>Decodes encoded bytes into ms (rewound to 0).</summary>
        Public Shared Function getEncodedXMLFile(ByVal input_data() As Byte, ByRef ms As MemoryStream) As Boolean
            Try
                Dim decoded = Convert.FromBase64String(Encoding.ASCII.GetString(ShiftDown(input_data)))
                If ms Is Nothing Then ms = New MemoryStream
                ms.Write(decoded, 0, decoded.Length)
                ms.Position = 0
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Decodes encoded bytes into the XML text.</summary>
        Public Shared Function getEncodedXMLFile(ByVal input_data() As Byte, ByRef output As String) As Boolean
            Try
                output = Encoding.ASCII.GetString(Convert.FromBase64String(Encoding.ASCII.GetString(ShiftDown(input_data))))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads an ASCII-encoded file into a new dataset; a missing file returns False with ds untouched.</summary>
        Public Shared Function getEncodedXMLFile(ByVal file_location As String, ByRef ds As DataSet) As Boolean
            If Not File.Exists(file_location) Then Return False
            Dim ms As New MemoryStream
            Try
                If Not getEncodedXMLFile(file_location, ms) Then
                    ds = Nothing
                    Return False
                End If
                ds = New DataSet
                ds.ReadXml(ms)
                Return True
            Catch ex As Exception
                ds = Nothing
                Return False
            End Try
        End Function

        Private Shared Function ReadShiftedBase64(ByVal file_location As String, ByVal encoding_type As Encoding) As Byte()
            Dim content = ShiftDown(File.ReadAllBytes(file_location))
            Return Convert.FromBase64String(encoding_type.GetString(content))
        End Function

        ''' <summary>Reads a Unicode-encoded file into ds (created when Nothing).</summary>
        Public Shared Function GetUnicodeEncodedXMLFile(ByVal file_location As String, ByRef ds As DataSet) As Boolean
            Try
                Dim text = Encoding.Unicode.GetString(ReadShiftedBase64(file_location, Encoding.Unicode))
                If ds Is Nothing Then ds = New DataSet
                ds.ReadXml(New StringReader(text))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>True when the file is in the Unicode layout.</summary>
        Public Shared Function isUnicode(ByVal file_location As String) As Boolean
            Try
                Dim text = Encoding.Unicode.GetString(ReadShiftedBase64(file_location, Encoding.Unicode))
                Return text.TrimStart.StartsWith("<")
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads either layout (Unicode first, then ASCII); Nothing when neither reads.</summary>
        Public Shared Function getEncodedXMLFileWithUnknownEncoding(ByVal file_path As String) As DataSet
            Try
                Dim ds As New DataSet
                If GetUnicodeEncodedXMLFile(file_path, ds) Then Return ds
                Dim ms As New MemoryStream
                If getEncodedXMLFile(file_path, ms) Then
                    ds = New DataSet
                    ds.ReadXml(ms)
                    Return ds
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>Encodes XML text (ASCII layout) into bytes.</summary>
        Public Shared Function WriteEncodedXMLFile(ByRef file_string As String, ByRef output_data() As Byte) As Boolean
            Try
                output_data = ShiftUp(Encoding.ASCII.GetBytes(Convert.ToBase64String(Encoding.ASCII.GetBytes(file_string))))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes XML text to a file in the Unicode layout, which keeps non-ASCII text.</summary>
        Public Shared Function WriteUnicodeEncodedXmlFile(ByRef file_string As String, ByVal file_location As String) As Boolean
            Try
                Dim encoded = Encoding.Unicode.GetBytes(Convert.ToBase64String(Encoding.Unicode.GetBytes(file_string)))
                File.WriteAllBytes(file_location, ShiftUp(encoded))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Reads a plain or encoded XML file into a dataset; Nothing when it cannot be read.</summary>
        Public Shared Function ReadFileToDS(ByVal file_path As String) As DataSet
            Try
                Dim ds As New DataSet
                ds.ReadXml(file_path)
                Return ds
            Catch ex As Exception
                Return getEncodedXMLFileWithUnknownEncoding(file_path)
            End Try
        End Function

    End Class

End Namespace
