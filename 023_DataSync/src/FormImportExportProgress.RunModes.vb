Imports System.Data
Imports System.IO
Imports belmemex.util

''' <summary>
''' The run modes of the progress form that hand the work to clsImportExport, as getMultiAssetExportData and
''' getSingleAssetMergeData do: each builds the importer/exporter on the form's UI, data layer and folder, gives it this
''' form as its progress container and closes the form (ending its dialog) once the work returns.
''' </summary>
Partial Public Class FormImportExportProgress

    Sub getSingleAssetExportData()
        Dim ie As Object = New clsImportExport(_ui, assemblyLocation, _pdo)
        ie.belmemexSingleAssetExport(AssetOrgSite, AssetUUID, SavePath, Me, True)
        Me.Close()
    End Sub

    Sub getSingleAssetImportData()
        Dim ie As Object = New clsImportExport(_ui, assemblyLocation, _pdo)
        ie.belmemexSingleAssetImport(SegmentSite, SegmentUUID, SavePath, Me)
        Me.Close()
    End Sub

    ''' <summary>The dropped .pdp files; the form stays open with its list of assets and their logs.</summary>
    Sub getMultiAssetImportData()
        Dim ie As Object = New clsImportExport(_ui, assemblyLocation, _pdo)
        ie.belmemexMultipleAssetImport(SegmentSite, SegmentUUID, multipleImportFilePath, Me)
    End Sub

    Sub getSingleAssetImportDataFromFolder()
        Dim ie As Object = New clsImportExport(_ui, assemblyLocation, _pdo)
        ie.belmemexSingleAssetImportFromDirectory(SegmentSite, SegmentUUID, SavePath, Me)
        Me.Close()
    End Sub

    Sub getSingleAssetImportMergeData()
        Dim ie As Object = New clsImportExport(_ui, assemblyLocation, _pdo)
        ie.belmemexSingleAssetImportMerge(AssetOrgSite, AssetUUID, SavePath, Me)
        Me.Close()
    End Sub

    Sub getMIT1020ImportData()
        Dim ie As Object = New clsImportExport(_ui, assemblyLocation, _pdo)
        ie.MIT1020Import(AssetOrgSite, AssetUUID, AssetName, FilePath, Me)
        Me.Close()
    End Sub

End Class
