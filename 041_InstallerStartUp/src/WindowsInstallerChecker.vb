' Tests whether the system msi.dll reports file version 4.5 or higher.
Imports System.IO
Public Class WindowsInstallerChecker

    'http://www.codeproject.com/Tips/468014/Gentle-Windows-Installer-Version-Detection


    Dim currentInstallerVersion As String

    Public Function isRequiredWindowsInstallerInstalled()
        Dim dllpath As String = Path.Combine(Environment.SystemDirectory, "msi.dll")
        Dim fvi As FileVersionInfo

        Try
            fvi = FileVersionInfo.GetVersionInfo(dllpath)
        Catch ex As Exception
            Return False
        End Try

        ' For example, 4.5 and 5.0 pass while 4.0 and 3.1 fail; a missing or unreadable file has
        ' already returned False.
        Return (fvi.FileMajorPart > 4) Or ((fvi.FileMajorPart = 4) And (fvi.FileMinorPart >= 5))
    End Function

End Class
