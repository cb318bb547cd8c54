' Maps how the import's intended database version relates to a given system version string onto an
' ImportDataVersionComparisonResult, by passing both strings to compareMCEGoldVersions. The
' comparer keeps the ImportVersion it was built with and reads the intended version from it on
' every call.
Imports belmemex.util.FilesControl
Imports belmemex.util.GenUtils
Imports DataSync.belmemex.datasync.Util
Imports belmemex.util
Imports DataSync.belmemex.datasync

Namespace belmemex.datasync
Public Class ImportVersionComparer

    Dim _versionImport As ImportVersion

    Sub New(ByVal import_version As ImportVersion)
        If import_version IsNot Nothing Then
            _versionImport = import_version
        Else
            ' Rejecting Nothing here means the compare method can always read from _versionImport
            ' without its own check.
            Throw New NullReferenceException("VersionImport cannot be null when initializing an ImportVersionComparer")
        End If
    End Sub

#Region "Version Compare"
    Public Function CompareSystemVersionToIntendedImportVersion(ByVal system_version As String) As ImportDataVersionComparisonResult
        Dim rtn_result As ImportDataVersionComparisonResult
        Dim intended_version As String = _versionImport.GetIntendedDatabaseVersion
        ' An absent or empty intended version is reported as the system being newer, and
        ' compareMCEGoldVersions is not called.
        If intended_version Is Nothing Or intended_version = "" Then
            rtn_result = ImportDataVersionComparisonResult.SystemVersionIsNewerThanIntendedVersion
        Else
            ' The intended version goes first, so -1 means intended is older than the system. A
            ' return outside -1, 0 and 1 leaves rtn_result at the enum's default value.
            Select Case compareMCEGoldVersions(intended_version, system_version)
                Case -1
                    'the transfer version string is less than the system version string
                    rtn_result = ImportDataVersionComparisonResult.SystemVersionIsNewerThanIntendedVersion
                Case 0
                    'versions are the same
                    rtn_result = ImportDataVersionComparisonResult.VersionsAreTheSame
                Case 1
                    'the transfer version string is greater than the system version string
                    rtn_result = ImportDataVersionComparisonResult.IntendedVersionIsNewerThanSystemVersion
            End Select
        End If

        Return rtn_result
    End Function
#End Region
End Class
End Namespace
