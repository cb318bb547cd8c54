' Reads and writes files stored in a two-layer text encoding: Base64 of the content, then every
' Base64 byte shifted up by 38. WriteEncodedXMLFile applies both layers and writes the bytes.
' getEncodedXMLFile reads a file, undoes the shift and then the Base64, and gives the raw bytes to
' the caller in a MemoryStream. Each function returns False instead of throwing when any step
' fails.
Option Explicit On
Option Strict On

Imports System
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Convert

Namespace BelmeMex.Util

    Public Class General

        ''' <summary>
        ''' The caller supplies ms, which must already exist. The decoded bytes are written at its
        ''' current position, and the position is then reset to 0 for reading. Example: a stored
        ''' byte 103 becomes 65, the Base64 character A.
        ''' </summary>
        Public Shared Function getEncodedXMLFile(ByVal FileLocation As String, ByRef ms As MemoryStream) As Boolean

            Dim fs As FileStream
            Dim BinReader As BinaryReader
            Dim BinWrite As BinaryWriter

            Dim byteStore() As Byte
            Dim byteStore2() As Byte

            Dim j As Long

            Dim charStore() As Char
            Dim StringStore As String

            Try

                fs = New FileStream(FileLocation, FileMode.Open, FileAccess.Read)
                BinReader = New BinaryReader(fs)

                'ByteStore is just a byte array that I'll resubmit to the stream file for the printwriter to chew on.
                Dim SizeVar As Integer = Convert.ToInt32(New FileInfo(FileLocation).Length)
                byteStore = CType(BinReader.ReadBytes(SizeVar), Byte())

                fs.Close()
                BinReader.Close()

                '--- decode ----
                ReDim byteStore2(byteStore.Length - 1)

                For j = 0 To byteStore.Length - 1
                    ' Byte minus 38 is computed as an Integer. A byte below 38 gives a negative
                    ' value whose conversion to Byte throws, so such a file returns False, as does
                    ' text that is not valid Base64.
                    byteStore2(CInt(j)) = CType((byteStore(CInt(j)) - 38), Byte)
                Next

                'take an array of bytes and string it together
                charStore = Encoding.ASCII.GetChars(byteStore2)
                StringStore = Convert.ToString(CType(charStore, Char()))
                Dim byteStore3 As Byte() = Convert.FromBase64String(StringStore)
                Dim decodedString As String = Encoding.ASCII.GetString(byteStore3)

                '--- decode ----

                BinWrite = New BinaryWriter(ms)
                ms.Write(byteStore3, 0, byteStore3.Length)
                ms.Position = 0
                getEncodedXMLFile = True
            Catch ex As Exception
                getEncodedXMLFile = False
            End Try

        End Function

        ''' <summary>
        ''' FileString becomes ASCII bytes, then Base64 text, then shifted bytes; the file at
        ''' FileLocation is created or overwritten.
        ''' </summary>
        Public Shared Function WriteEncodedXMLFile(ByRef FileString As String, ByVal FileLocation As String) As Boolean

            WriteEncodedXMLFile = True

            Dim j As Long

            Dim fs As FileStream
            Dim BinWrite As BinaryWriter

            Dim stringBytes() As Byte
            Dim b64String As String
            Dim stringBytes2() As Byte

            Try

                ' ASCII encoding replaces characters above 127 with '?', so only ASCII text
                ' survives the round trip.
                stringBytes = System.Text.Encoding.ASCII.GetBytes(FileString)

                b64String = System.Convert.ToBase64String(stringBytes)
                stringBytes2 = System.Text.Encoding.ASCII.GetBytes(b64String)

                fs = New FileStream(FileLocation, FileMode.Create)
                BinWrite = New BinaryWriter(fs)

                '---- encode -------
                For j = 0 To stringBytes2.Length - 1
                    ' Base64 characters range from 43 to 122, so adding 38 gives 81 to 160, which
                    ' fits in a Byte.
                    stringBytes2(CInt(j)) = CType((stringBytes2(CInt(j)) + 38), Byte)
                Next

                For j = 0 To stringBytes2.Length - 1
                    BinWrite.Write(stringBytes2(CInt(j)))
                Next

                fs.Close()
                BinWrite.Close()

            Catch ex As Exception
                WriteEncodedXMLFile = False
            End Try
        End Function

    End Class

End Namespace
