Imports belmemex.util

Namespace belmemex.datasync

    ''' <summary>
    ''' Component "DataSync" as the main program loads it from its registry file: it is handed the main window, the data
    ''' layer and the report component, and runs its commands by name through methodInterface (the menu's methods and
    ''' the names other components send). Each command goes to the shared DataSyncInterface, which checks the selection
    ''' and rights and opens the form that does the work.
    ''' </summary>
    Public Class DataSync

        ''' <summary>The component's name: the registry's ComponentName, also the group of its open forms.</summary>
        Public Const name As String = "DataSync"

        Private _ui As Object
        Private _pdo As Object
        Private _report As Object
        Private _assemblyLocation As String

        Public WriteOnly Property setLocation() As String
            Set(ByVal value As String)
                _assemblyLocation = value
                DataSyncInterface.GetInstance.setLocation = value
            End Set
        End Property

        Public Sub setUiRef(ByRef ui_obj As Object)
            _ui = ui_obj
            DataSyncInterface.GetInstance.setUiRef(ui_obj)
        End Sub

        ''' <summary>The network data layer.</summary>
        Public Sub setpdoRef(ByRef pdo_obj As Object)
            _pdo = pdo_obj
            DataSyncInterface.GetInstance.setNetworkPDORef(pdo_obj)
        End Sub

        Public WriteOnly Property setReportRef As Object
            Set(ByVal value As Object)
                _report = value
            End Set
        End Property

        ''' <summary>
        ''' Runs a command by its name (case ignored). The local data layer is the one the main window holds at the time
        ''' of the call (it has one once logged in as a field tester on the network).
        ''' </summary>
        Public Function methodInterface(ByVal interface_name As String, Optional ByRef argument_object As Object = Nothing, Optional ByVal second_argument As Object = Nothing) As Object
            Dim sync As DataSyncInterface = DataSyncInterface.GetInstance
            If _ui IsNot Nothing Then sync.setLocalPdoRef(_ui.localPDO)
            Select Case interface_name.Trim.ToLower
                Case "showdatasync"
                    sync.initShowDataSync()
                Case "hiddendatasync"
                    sync.initHiddenDataSync(argument_object)
                Case "pdmasingleassetexport"
                    sync.initpdmaSingleAssetExport()
                Case "belmemexassetexportsettings"
                    sync.initBelmemexAssetExportSettings()
                Case "pdmasingleassetimport"
                    sync.initpdmaSingleAssetImport()
                Case "pdmasingleassetimportfromfolder"
                    sync.initpdmaSingleAssetImportFromFolder()
                Case "pdmapdpdragdrop"
                    sync.initpdmaPDPDragDrop(argument_object)
                Case "pdmasingleassetimportandmerge"
                    sync.initpdmaSingleAssetImportAndMerge()
                Case "mergeassetdialogbox"
                    sync.initmergeAssetDialogBox()
                Case "pdmasingleassetmerge"
                    ' The merge dataset, and whether the merge runs on the network database (else the local one).
                    If second_argument Is Nothing Then
                        sync.initpdmaSingleAssetMerge(argument_object)
                    Else
                        sync.initpdmaSingleAssetMerge(argument_object, CBool(second_argument))
                    End If
                Case "updateserverprobes"
                    sync.initUpdateServerProbes(argument_object)
                Case "pdmafaultzoneexport"
                    sync.initpdmaFaultzoneExport()
                Case "synchmcecalfilewithdatabase"
                    sync.SynchMceCalFileWithDatabase(argument_object)
                Case "showcalfilemanager"
                    sync.ShowCalFileManager()
                Case "pdmaremovesite"
                    sync.initpdmaremovesite()
                Case "mit1020piimport"
                    sync.initMIT1020PIImport()
                Case "belmemexxmlassetimport"
                    sync.initBelmemexXMLAssetImport()
                Case "closecomponent"
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                        If f.GetType.Assembly Is GetType(DataSync).Assembly Then f.Close()
                    Next
            End Select
            Return Nothing
        End Function

    End Class

End Namespace
