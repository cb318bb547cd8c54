Imports System.IO
Imports ZenroLinVB
Namespace belmemex.ui
''' <summary>
''' Remembers the last save folder for the session and falls back to the first System preference
''' row.
''' </summary>
Public Class FileSaveLocation
    Private _agentPrefs As AgentPreferences
    Private _lastSaveLocation As String = Nothing

    Public Sub New(ByRef agentPreferences As AgentPreferences)
        _agentPrefs = agentPreferences
    End Sub

    ''' <summary>
    ''' The preference is read only once. After that the cached folder is returned, even if the
    ''' preferences change.
    ''' </summary>
    Public Function GetFileSaveLocation() As String
        If _lastSaveLocation Is Nothing Then
            _lastSaveLocation = _agentPrefs.System.Item(0).DefaultSaveLocation
        End If

        Return _lastSaveLocation
    End Function

    Public Function GetDefaultFileSaveLocation() As String
        ' Create the directory in case it doesn't exist and if it already exists don't worry about it
        Dim dirName = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "BelmeMex Corporation")
        If Not System.IO.Directory.Exists(dirName) Then
            System.IO.Directory.CreateDirectory(dirName)
        End If
        Return dirName
    End Function

    ''' <summary>
    ''' Failures are logged and swallowed, so a bad path leaves the previous location in place.
    ''' </summary>
    Public Sub UpdateDefaultSaveLocation(ByVal path As String)
        Try
            Dim directorypath As String = GetPathDirectory(path)
            _lastSaveLocation = directorypath

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' For an existing C:\Data\run.csv this returns C:\Data. For a missing C:\Data\new whose parent
    ''' C:\Data exists, it also returns C:\Data. Otherwise it returns the path itself. Empty or
    ''' Nothing throws DirectoryNotFoundException.
    ''' </summary>
    Public Function GetPathDirectory(ByVal path As String) As String
        If String.IsNullOrEmpty(path) Then Throw New System.IO.DirectoryNotFoundException

        Dim fileInfo = New FileInfo(path)
        If fileInfo.Exists Then
            'I am under the assumption that they want to save in the current directory
            Return FormatStringWithCorrectEndChar(fileInfo.Directory)
        End If

        Dim dirInfo As DirectoryInfo = New DirectoryInfo(path)

        If Not dirInfo.Exists Then
            If dirInfo.Parent.Exists Then
                'I'm assuming that the user wants to save to the this number as a file
                Return FormatStringWithCorrectEndChar(dirInfo.Parent)
            End If
        End If

        Return FormatStringWithCorrectEndChar(dirInfo)
    End Function

    ''' <summary>
    ''' Trims trailing separators so C:\Data\ and C:\Data give the same text. A root such as C:\
    ''' becomes C:.
    ''' </summary>
    Private Function FormatStringWithCorrectEndChar(ByVal dir As DirectoryInfo) As String
        Return dir.FullName.TrimEnd(System.IO.Path.DirectorySeparatorChar)
    End Function

End Class
End Namespace
