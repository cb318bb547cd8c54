Namespace belmemex.util

    ''' <summary>
    ''' Appends time-stamped lines to a text log file. Writing never throws: a log that cannot be
    ''' written is skipped.
    ''' </summary>
    Public Class Logger

        Private ReadOnly _path As String
        Private Shared ReadOnly _lock As New Object

        Public Sub New(ByVal log_file_path As String)
            _path = log_file_path
        End Sub

        Public ReadOnly Property LogFilePath As String
            Get
                Return _path
            End Get
        End Property

        Public Sub logMessage(ByVal message As String)
            Try
                SyncLock _lock
                    Dim folder = Path.GetDirectoryName(_path)
                    If folder <> "" AndAlso Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
                    File.AppendAllText(_path, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine)
                End SyncLock
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>Logs the exception with what it happened on (a text or the object's type).</summary>
        Public Sub logException(ByVal ex As Exception, Optional ByVal source As Object = Nothing)
            If ex Is Nothing Then Exit Sub
            Dim where As String = ""
            If source IsNot Nothing Then
                If TypeOf source Is String Then where = CStr(source) Else where = source.GetType.FullName
            End If
            logMessage("ERROR " & where & ": " & ex.Message & Environment.NewLine & ex.StackTrace)
        End Sub

    End Class

End Namespace
