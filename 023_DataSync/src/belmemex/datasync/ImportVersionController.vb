Imports System.IO
Imports belmemex
Imports belmemex.util
Namespace belmemex.datasync
''' <summary>
''' 1. This class controls the ImportVersion by delegating behavior to the ImportVersion 
'''    and ImportVersionComparer classes 
''' 2. Its principal role being to disallow import processes that attempt to import data from a 
'''    databases with a more current MCEGold version to a databases with an older MCEGold version 
'''   
''' </summary>
Public Class ImportVersionController
    'Variables members
    Private _intendedVersion As String = ""
    Private _minRequirement As String = ""
    Private _versionHeaderFileLocation As String
    Private _userPrompt As IUserPrompt
    Private _versionImport As ImportVersion = Nothing
    Private ReadOnly _versionFileName As String = "version_header.pdx"

    '' <summary>
    '' Creates a ImportVersionController object. 
    '' </summary>
    '' <param name="parent_folder_path">The root directory where the version_header.pdx is located</param>
    '' <param name="user_prompt">An instance of IUserPrompt. This is use to communicate message especially to the users</param>
    '' <remarks>For usage see <see cref="IUserPrompt"></remarks>
    Public Sub New(parent_folder_path As String, user_prompt As IUserPrompt)

        If user_prompt Is Nothing Then
            Throw New ArgumentNullException("UserPrompt cannot be null")
        Else
            _userPrompt = user_prompt
        End If

        ' Path.Combine throws if the folder path is Nothing.
        _versionHeaderFileLocation = Path.Combine(parent_folder_path, _versionFileName)
        ' The file is read once here, so later changes to it are not seen by this instance.
        LoadTheFileIntoVersionImport(_versionHeaderFileLocation)

    End Sub

    Private Sub LoadTheFileIntoVersionImport(file_location As String)
        ' A missing header file is not an error: both version fields stay empty strings and the
        ' import is later allowed.
        If (File.Exists(file_location) = False) Then Return

        Dim ds As New DataSet
        ' Malformed XML makes ReadXml throw, and that exception leaves the constructor.
        ds.ReadXml(file_location)

        _versionImport = New ImportVersion(ds)

        _intendedVersion = _versionImport.GetIntendedDatabaseVersion()
        _minRequirement = _versionImport.GetMinimumDatabaseVersionRequired()

    End Sub

    'Returns false if the intended import version is newer than the system db version
    'Returning false stops the import process.
    'Returns true if the intended import version is older or equal to the system db version
    Public Function ShouldAllowImportToRun(system_db_version As String) As Boolean
        ' With no header file there is nothing to compare, so the import is allowed rather than
        ' blocked.
        If _versionImport Is Nothing Then Return True
        Dim comparer As New ImportVersionComparer(_versionImport)
        Dim comparison As ImportDataVersionComparisonResult = comparer.CompareSystemVersionToIntendedImportVersion(system_db_version)
        ' Only a newer intended version blocks the import; equal, older or any other comparison
        ' result lets it run.
        If (comparison = ImportDataVersionComparisonResult.IntendedVersionIsNewerThanSystemVersion) Then
            InformUser.Exception(MultiLang.Translate("You are attempting to import data from a more current version of MCEGold. Such action is not allowed in order to prevent data loss and inconsistency"),
                                 Nothing, MultiLang.Translate("Import not allowed"))
            Return False
        End If

        Return True

    End Function

    Public ReadOnly Property IntendedDatabaseVersion() As String
        Get
            Return _intendedVersion
        End Get
    End Property

    Public ReadOnly Property MinimumDatabaseVersionRequirement() As String
        Get
            Return _minRequirement
        End Get
    End Property

End Class

End Namespace
