' Dialog that shows an asset's stored health level and lets the user pick and save a new one. On
' construction it reads the level through PdO and paints lblCurrentCC to match one of the
' condition buttons. Clicking a condition button copies that button's look and Tag onto
' lblSelectedCC. The update handler reads that Tag, converts it to a health level, saves it and
' closes with OK.
Imports belmemex.util
Public Class FormChangeHealthLevel : Inherits Global.belmemex.util.BelmemexForm
    Public Sub New(ByRef ref_object As ReferenceObjects)
        MyBase.New(ref_object, False)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        SetCurrenthealthLevel()

        CenterToScreen()

        ' The update button is wired here at runtime, while the condition and cancel buttons use
        ' Handles clauses.
        AddHandler btnUpdateHealth.Click, AddressOf btnUpdateHealth_Click
    End Sub
    Private Sub SetCurrenthealthLevel()
        Try
            Dim condition_code_id As Integer = PdO.getAssetHealthLevelID(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)
            Dim labelToChange As Control = Me.lblCurrentCC
            ' Levels 5 to 2 map to the Normal, Observe, Warning and Critical buttons, the same
            ' values the update handler saves. For 0, 1 or any other id the label stays its own
            ' source and copies its own text and colors, so it is left unchanged.
            Select Case condition_code_id
                Case 0
                    labelToChange = Me.lblCurrentCC
                Case 1
                Case 2
                    labelToChange = Me.btnCritical
                Case 3
                    labelToChange = Me.btnWarning
                Case 4
                    labelToChange = Me.btnObserve
                Case 5
                    labelToChange = Me.btnNormal
            End Select

            With labelToChange
                Me.lblCurrentCC.Text = .Text
                Me.lblCurrentCC.BackColor = .BackColor
                Me.lblCurrentCC.ForeColor = .ForeColor
            End With


        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to get the selected asset's health level."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub SetCurrentConditionCode(code_number As Integer)
    End Sub

    ''' <summary>
    ''' Saves the chosen health level for the asset (the buttons' tags are severity ranks: 0 normal,
    ''' 1 observe, 5 caution, 10 severe; stored as health levels 5, 4, 3, 2) and closes with OK.
    ''' </summary>
    Private Sub btnUpdateHealth_Click(sender As Object, e As EventArgs)
        ' Tag stays Nothing until a condition button has been clicked, so this stops a save with
        ' no selection.
        If lblSelectedCC.Tag Is Nothing Then
            InformUser.Warning(MultiLang.Translate("Please select a health level."), MultiLang.Translate("Health Level"))
            Exit Sub
        End If
        Dim level_by_rank As New Dictionary(Of String, Integer) From {{"0", 5}, {"1", 4}, {"5", 3}, {"10", 2}}
        Try
            ' For example, tag "5" gives level 3. A tag outside the four keys throws
            ' KeyNotFoundException, which the Catch reports as a failed change.
            Dim level As Integer = level_by_rank(lblSelectedCC.Tag.ToString)
            If PdO.editAssetHealthLevel(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID, level, UI.activeSelection.agent.agent_org_site,
                                        UI.activeSelection.agent.agent_uuid, UI.activeSelection.site.site_code) Then
                ' The cached asset is updated only after a successful save, so the caller can read
                ' the new level without reloading it.
                ActiveAsset.lc_health_level_id = level.ToString
                DialogResult = DialogResult.OK
                Close()
            Else
                MessageBox.Show(MultiLang.Translate("The health level could not be changed."), MultiLang.Translate("Health Level"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("The health level could not be changed."), MultiLang.Translate("Health Level"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Setting DialogResult on a modal form closes it.
        DialogResult = DialogResult.Cancel
    End Sub
    Private Sub AssetConditionButton_Click(sender As Object, e As EventArgs) Handles btnNormal.Click, btnWarning.Click, btnObserve.Click, btnCritical.Click
        lblSelectedCC.Visible = True

        lblSelectedCC.Text = sender.text
        lblSelectedCC.BackColor = sender.backcolor
        lblSelectedCC.ForeColor = sender.forecolor
        lblSelectedCC.Font = sender.font
        ' The Tag holds the button's rank for the update handler to look up. These members are
        ' late-bound on Object.
        lblSelectedCC.Tag = sender.tag
    End Sub

End Class
