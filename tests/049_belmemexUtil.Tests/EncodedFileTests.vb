''' <summary>
''' Checks the encoded XML files of General. An ASCII-encoded file is read back from disk, from
''' bytes and by the reader that detects the encoding. A Unicode-encoded file keeps non-ASCII text,
''' and a file in neither form reads as Nothing.
''' </summary>
Public Class EncodedFileTests

    Private Shared Function SampleXml() As String
        Dim ds As New DataSet("dbc")
        Dim table = ds.Tables.Add("connectionstring")
        table.Columns.Add("server")
        table.Columns.Add("alias")
        table.Rows.Add("dbhost", "Zürich")
        Return ds.GetXml
    End Function

    <Fact>
    Public Sub AsciiFileWrittenByRalneTixWriterReadsBack()
        Dim file_path = Path.GetTempFileName
        Try
            ' The umlaut is replaced for the ASCII writer; the Unicode test below keeps it.
            Dim xml = SampleXml().Replace("Zürich", "Main")
            Assert.True(General.WriteEncodedXMLFile(xml, file_path))
            ' Every stored byte is a Base64 character plus 38.
            Assert.All(File.ReadAllBytes(file_path), Sub(b) Assert.True(b >= 43 + 38))

            Dim ms As New MemoryStream
            Assert.True(General.getEncodedXMLFile(file_path, ms))
            Dim ds = General.getEncodedXMLFileWithUnknownEncoding(file_path)
            Assert.Equal("Main", ds.Tables("connectionstring").Rows(0)("alias"))

            Dim bytes() As Byte = Nothing
            ' The byte overload must produce exactly the bytes written to the file, and decoding
            ' them must return the XML text unchanged.
            Assert.True(General.WriteEncodedXMLFile(xml, bytes))
            Assert.Equal(File.ReadAllBytes(file_path), bytes)
            Dim text As String = Nothing
            Assert.True(General.getEncodedXMLFile(bytes, text))
            Assert.Equal(xml, text)
        Finally
            File.Delete(file_path)
        End Try
    End Sub

    <Fact>
    Public Sub UnicodeFileKeepsNonAsciiText()
        Dim file_path = Path.GetTempFileName
        Try
            Assert.True(General.WriteUnicodeEncodedXmlFile(SampleXml(), file_path))
            ' The unknown-encoding reader has to take this file as Unicode to give the umlaut
            ' back.
            Assert.True(General.isUnicode(file_path))
            Dim ds = General.getEncodedXMLFileWithUnknownEncoding(file_path)
            Assert.Equal("Zürich", ds.Tables("connectionstring").Rows(0)("alias"))
        Finally
            File.Delete(file_path)
        End Try
    End Sub

    <Fact>
    Public Sub UnreadableFileGivesNothing()
        Dim file_path = Path.GetTempFileName
        Try
            File.WriteAllText(file_path, "<plain/>")
            ' Plain XML that was never encoded gives Nothing rather than an exception.
            Assert.Null(General.getEncodedXMLFileWithUnknownEncoding(file_path))
        Finally
            File.Delete(file_path)
        End Try
    End Sub

End Class
