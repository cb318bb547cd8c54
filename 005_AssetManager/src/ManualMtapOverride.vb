''' <summary>
''' A form for viewing and overriding the MTap serial reported by the component registered as
''' "MCIRunM", and for opening the MTap configuration dialog. That component is fetched once in the
''' constructor and held as a late-bound Object, so its members resolve only at run time. Each
''' override button calls its Debug_SetMtapIdOverride and then refreshes the label through
''' DisplayMtapId.
''' </summary>
Public Class ManualMtapOverride
    Private _mcirunm As Object = Nothing
    Private _refs As ReferenceObjects
    Public Sub New(ByRef references As ReferenceObjects)
        InitializeComponent()
        _refs = references
        _mcirunm = _refs.UI.getComponentRef("MCIRunM")
    End Sub

    Private Sub btnReadMtap_Click(sender As Object, e As EventArgs) Handles btnReadMtap.Click
        Try
            ' The override is turned off first, so the label shows the serial the component now
            ' reports.
            _mcirunm.Debug_SetMtapIdOverride(False)
            DisplayMtapId()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub btnAssign_Click(sender As Object, e As EventArgs) Handles btnAssign.Click
        _mcirunm.Debug_SetMtapIdOverride(True, tboxMtapIdInput.Text)
        DisplayMtapId()

    End Sub

    Private Sub btnSetUndetected_Click(sender As Object, e As EventArgs) Handles btnSetUndetected.Click
        ' An empty id is passed with the override enabled.
        _mcirunm.Debug_SetMtapIdOverride(True, "")
        DisplayMtapId()
    End Sub

    Private Sub ManualMtapOverride_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DisplayMtapId()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        DisplayMtapId()
    End Sub

    Private Sub btnOpenConfigWindow_Click(sender As Object, e As EventArgs) Handles btnOpenConfigWindow.Click
        Try
            ' One instance serves as both data-store arguments of the controller.
            Dim dataStore As ZenroLin.belmemex.mtap.IMtapLinkDataStore = New ZenroLin.belmemex.mtap.MtapLinkDbInterface(_refs)
            Dim config As New ZenroLin.belmemex.mtap.MtapConfigurationController(_refs, dataStore, dataStore)
            ' Asset selections change only for a linked MTap, but the dialog opens either way.
            If config.Mtap.isLinked() Then
                Dim dockAssetId = config.Mtap.LinkedId
                Dim dockOrgId = config.Mtap.LinkedOrgSiteId
                Dim ai As belmemex.assetmanager.AssetInterface = belmemex.assetmanager.AssetInterface.GetInstance()
                ai.updateAssetActiveSelections(dockOrgId, dockAssetId, True, belmemex.assetmanager.tree_form_type.none, "", "")
            End If
            ' Using disposes the modal form once it closes.
            Using frm As New belmemex.mtap.MtapConfiguration(_refs, config, True)
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub DisplayMtapId()
        Try
            ' Errors are shown, not rethrown, so Load and the Refresh button do not fail.
            lblCurrentMtapId.Text = GetMtapId()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Function GetMtapId() As String
        Return _mcirunm.MTapSerialNumber
    End Function


End Class
