' A Windows Forms dialog that shows and changes the link between the MTAP unit held by the
' controller and the asset currently selected. Each action button hands the change to the
' controller and then calls RefreshAndDisplayInfo, which rereads controller state and rewrites
' every label and the link buttons, so the form keeps no link data of its own. The constructor
' stores the controller before calling DetermineManualEntry and RefreshAndDisplayInfo, because
' both read it. OK and Cancel only set DialogResult.
Imports ZenroLin.belmemex.mtap

Namespace belmemex.mtap
Public Class MtapConfiguration
    Inherits Global.belmemex.util.BelmemexForm

    Private _controller As MtapConfigurationController

    Sub New(ByRef refObjects As ReferenceObjects, controller As ZenroLin.belmemex.mtap.MtapConfigurationController, Optional displayInStandAloneMode As Boolean = False)
        MyBase.New(refObjects, True)

        Debug.WriteLine("In MtapConfiguration.New()")

        _controller = controller

        Me.InitializeComponent()

        ' In standalone mode Cancel is hidden and disabled and OK is relabelled Close, leaving a
        ' single way out.
        If displayInStandAloneMode Then
            btnCancel.Visible = False
            btnCancel.Enabled = False
            btnOkay.Text = Global.belmemex.util.MultiLang.Translate("Close")
        End If

        ' Runs after InitializeComponent and after _controller is set, since it reads both the
        ' controls and the controller.
        DetermineManualEntry()

        RefreshAndDisplayInfo()
    End Sub

    Private Sub DetermineManualEntry()
        Try
            ' The manual entry button shows when any one of three conditions holds: tests are
            ' allowed, the app is not in tester mode, or debug mode is on. For example, a
            ' tester-mode session without test permission or debug mode keeps it hidden.
            Dim showManualEntryBtn As Boolean = False
            If Me.UI.AllowedToRunTests Then
                showManualEntryBtn = True
            End If
            If Me.UI.isAppModeTester = False Then
                showManualEntryBtn = True
            End If
            If Me.UI.DebugMode Then
                showManualEntryBtn = True
            End If
            btnManual.Visible = showManualEntryBtn
            btnManual.Enabled = showManualEntryBtn

            Dim showUnlinkOfActiveAsset As Boolean = False
            ' With no selected asset the unlink button stays hidden.
            If _controller.CurrentSelectedAsset IsNot Nothing Then
                showUnlinkOfActiveAsset = _controller.CurrentSelectedAsset.isLinked()
            End If
            btnUnlinkActiveAsset.Visible = showUnlinkOfActiveAsset
            btnUnlinkActiveAsset.Enabled = showUnlinkOfActiveAsset

            ' Visible and Enabled are set here at construction. RefreshAndDisplayInfo later updates
            ' both on this button.
            btnRemoveLinkCurrentMtap.Enabled = _controller.Mtap.isLinked()
            btnRemoveLinkCurrentMtap.Visible = _controller.Mtap.isLinked()
        Catch ex As Exception
            ' Errors here are only passed to Debug.DisplayError, so construction goes on and
            ' RefreshAndDisplayInfo still runs.
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the view from controller state and is called after every change the controller
    ''' makes.
    ''' </summary>
    Private Sub RefreshAndDisplayInfo()
        Try
            If _controller.CurrentSelectedAsset IsNot Nothing Then
                lblCurrentSelectedAsset.Text = _controller.CurrentSelectedAsset.AssetName
                Dim mtapId As String = Global.belmemex.util.MultiLang.Translate("No MTAP Linked")
                If _controller.CurrentSelectedAsset.isLinked Then
                    mtapId = CStr(_controller.CurrentSelectedAsset.MtapId)
                    btnUnlinkActiveAsset.Visible = True
                    btnUnlinkActiveAsset.Enabled = True
                Else
                    btnUnlinkActiveAsset.Visible = False
                    btnUnlinkActiveAsset.Enabled = False
                End If
                lblCurrentSelectedAssetMtapId.Text = mtapId
                ' The link button is visible whenever an asset is selected; whether it can be
                ' clicked is decided further down.
                btnLinkCurrentSelectedAsset.Visible = True
            Else
                btnLinkCurrentSelectedAsset.Visible = False
                lblCurrentSelectedAssetMtapId.Text = "---"
            End If

            ' A null or empty LinkedName both show the placeholder text.
            If String.IsNullOrEmpty(_controller.Mtap.LinkedName) Then
                lblCurrentMtapLinkedAssetName.Text = Global.belmemex.util.MultiLang.Translate("(No Asset Linked)")
            Else
                lblCurrentMtapLinkedAssetName.Text = _controller.Mtap.LinkedName
            End If

            Dim linkedToMtapId As String = Global.belmemex.util.MultiLang.Translate("No MTAP Linked")
            Dim isMtapLinked As Boolean = _controller.Mtap.isLinked()
            If isMtapLinked Then
                linkedToMtapId = CStr(_controller.Mtap.MtapId)
            End If
            btnRemoveLinkCurrentMtap.Enabled = isMtapLinked
            btnRemoveLinkCurrentMtap.Visible = isMtapLinked
            lblCurrentMtapLinkedAssetMtapId.Text = CType(linkedToMtapId, String)

            ' The button is disabled when the MTAP is already linked to the selected asset.
            If _controller.isMtapLinkedToActiveSelection() Then
                btnLinkCurrentSelectedAsset.Enabled = False
            Else
                btnLinkCurrentSelectedAsset.Enabled = True
            End If

            ' An MtapId of 0 is shown as not found, and this overrides the Enabled value set just
            ' above, so the link button stays disabled even if the selection is unlinked.
            If _controller.Mtap.MtapId = 0 Then
                lblMtapId.Text = Global.belmemex.util.MultiLang.Translate("MTAP ID not found")
                btnLinkCurrentSelectedAsset.Enabled = False
            Else
                lblMtapId.Text = CStr(_controller.Mtap.MtapId)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ' Unlike the button handlers, a failure here is also shown to the user.
            InformUser.Exception(Global.belmemex.util.MultiLang.Translate("An error occurred!"), ex, "Error")
        End Try
    End Sub

    Private Sub btnLinkCurrentSelectedAsset_Click(sender As Object, e As EventArgs) Handles btnLinkCurrentSelectedAsset.Click
        Try
            ' The Finally block restores the cursor even if the controller throws; in that case
            ' the refresh is skipped and the display keeps its earlier state.
            Me.Cursor = Cursors.WaitCursor
            _controller.LinkMtapToCurrentSelectedAsset()
            RefreshAndDisplayInfo()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub btnRemoveLinkCurrentMtap_Click(sender As Object, e As EventArgs) Handles btnRemoveLinkCurrentMtap.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            _controller.RemoveCurrentMtapLinkToAsset()
            RefreshAndDisplayInfo()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Rereads the id from the hardware, so the MtapId check in RefreshAndDisplayInfo can
            ' change from not found to a number.
            _controller.ReadHardwareMtapId()
            RefreshAndDisplayInfo()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnManual_Click(sender As Object, e As EventArgs) Handles btnManual.Click
        Try
            ' The view is refreshed only when EnterMtapManually returns True; no wait cursor is
            ' shown here.
            If _controller.EnterMtapManually() Then
                RefreshAndDisplayInfo()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub btnOkay_Click(sender As Object, e As EventArgs) Handles btnOkay.Click
        ' Setting DialogResult on a form shown as a dialog closes it with that result.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnUnlinkActiveAsset_Click(sender As Object, e As EventArgs) Handles btnUnlinkActiveAsset.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Removes the link from the selected asset's side, whereas btnRemoveLinkCurrentMtap
            ' works from the MTAP's side.
            _controller.RemoveCurrentAssetLinkToMtap()
            RefreshAndDisplayInfo()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
End Namespace
