Namespace belmemex.util

    ''' <summary>
    ''' A tester's calibration file kept on this machine (an XML data set, one row per tester):
    ''' the folder and file name are given by the technology that owns it.
    ''' </summary>
    Public Class LocalCalibrationFile

        Private ReadOnly _folder As String
        Private ReadOnly _fileName As String

        Public Sub New(ByVal folder As String, ByVal file_name As String)
            _folder = folder
            _fileName = file_name
        End Sub

        Public ReadOnly Property FilePath As String
            Get
                Return System.IO.Path.Combine(_folder, _fileName)
            End Get
        End Property

        ''' <summary>The file as a data set; an empty data set when there is no file.</summary>
        Public Function GetCalFile() As DataSet
            Dim ds As New DataSet
            If System.IO.File.Exists(FilePath) Then ds.ReadXml(FilePath)
            Return ds
        End Function

        ''' <summary>When the tester's calibration was last written; MinValue when the file does not say.</summary>
        Public Overridable Function GetLastUpdateTime(ByVal testerID As String) As Date
            Return Date.MinValue
        End Function

    End Class

End Namespace
