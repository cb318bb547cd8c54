Imports belmemex.util
Public Class FormChangeHealthLevel : Inherits Global.belmemex.util.BelmemexForm
    Public Sub New(ByRef ref_object As ReferenceObjects)
        MyBase.New(ref_object, False)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        SetCurrenthealthLevel()

        CenterToScreen()

        AddHandler btnUpdateHealth.Click, AddressOf btnUpdateHealth_Click
    End Sub
    ''' <summary>
    ''' Runs after InitializeComponent because it copies text and colours from the designer buttons.
    ''' </summary>
    Private Sub SetCurrenthealthLevel()
        Try
            Dim condition_code_id As Integer = PdO.getAssetHealthLevelID(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)
            Dim labelToChange As Control = Nothing
            ' These ids come from PdO and differ from the button Tag values: 2 is critical, 3
            ' warning, 4 observe, 5 normal.
            Select Case condition_code_id
                ' Id 0 copies lblCurrentCC onto itself, so it keeps its designer look.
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
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Reads sender late-bound (Option Strict Off); lblSelectedCC.Tag gets the pressed button's Tag
    ''' string, e.g. "10" for critical.
    ''' </summary>
    Private Sub AssetConditionButton_Click(sender As Object, e As EventArgs) Handles btnNormal.Click, btnWarning.Click, btnObserve.Click, btnCritical.Click
        lblSelectedCC.Visible = True

        lblSelectedCC.Text = sender.text
        lblSelectedCC.BackColor = sender.backcolor
        lblSelectedCC.ForeColor = sender.forecolor
        lblSelectedCC.Font = sender.font
        lblSelectedCC.Tag = sender.tag
    End Sub

End Class
