Imports System.IO
Imports System.Text

''' <summary>
''' The log of one asset package import: its lines (information, warnings, errors with their exception) in order, kept
''' for the import list (getLogString) and written to a log file under the component's folder (Logs\Import\) by createLog.
''' </summary>
Public Class clsLogging

    Public Enum logType
        INFO
        WARNING
        EXCEPTION
    End Enum

    Private ReadOnly _name As String
    Private ReadOnly _lines As New List(Of String)
    Private _hasErrors As Boolean = False

    ''' <summary>Set once the import has completed.</summary>
    Public Property completed As Boolean = False

    ''' <summary>name: what is imported (the package's file name).</summary>
    Public Sub New(ByVal name As String)
        _name = name
    End Sub

    Public Sub add(ByVal message As String, Optional ByVal type As logType = logType.INFO, Optional ByVal ex As Exception = Nothing)
        If type = logType.EXCEPTION Then _hasErrors = True
        Dim line As String = String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}: {2}", Date.Now, type, message)
        If ex IsNot Nothing Then line &= " - " & ex.Message
        _lines.Add(line)
    End Sub

    ''' <summary>The log's lines; with_header puts the package's name and its result first.</summary>
    Public Function getLogString(Optional ByVal with_header As Boolean = False) As String
        Dim text As New StringBuilder
        If with_header Then
            text.AppendLine(_name)
            text.AppendLine(If(_hasErrors, "Errors", If(completed, "Completed", "Not completed")))
        End If
        For Each line In _lines
            text.AppendLine(line)
        Next
        Return text.ToString
    End Function

    ''' <summary>Writes the log to Logs\Import\&lt;name&gt;_&lt;time&gt;.log under the folder; returns the file's path.</summary>
    Public Function createLog(ByVal folder As String, Optional ByVal with_header As Boolean = False) As String
        Dim log_folder As String = Path.Combine(folder, "Logs", "Import")
        Directory.CreateDirectory(log_folder)
        Dim file_path As String = Path.Combine(log_folder, String.Format("{0}_{1:yyyyMMddHHmmss}.log", Path.GetFileNameWithoutExtension(_name), Date.Now))
        File.WriteAllText(file_path, getLogString(with_header))
        Return file_path
    End Function

End Class
