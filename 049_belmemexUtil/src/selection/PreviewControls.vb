Namespace belmemex.util.selection

    ''' <summary>
    ''' The health level of the selected asset, as the preview panes of the result screens show it:
    ''' its name on the colour of its level (asset row lc_health_level_id, health_level_type).
    ''' </summary>
    Public Class healthLevelControl
        Inherits UserControl

        Private ReadOnly _caption As New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter}

        Public Property References As ReferenceObjects
        Public Property SelectedAsset As Asset
        Public Property AssetDS As DataSet
        Public Property HealthColor As Drawing.Color
        Public Property HealthLevelID As Integer
        Public Property HealthName As String

        Public Sub New()
            Controls.Add(_caption)
        End Sub

        ''' <summary>Shows the asset's health level; asset_ds, when given, is the asset row already read.</summary>
        Public Sub Initialize(ByVal refs As ReferenceObjects, ByVal selected_asset As Asset, ByVal asset_ds As DataSet)
            References = refs
            SelectedAsset = selected_asset
            AssetDS = asset_ds
            If selected_asset Is Nothing Then Exit Sub
            Dim name As String = ""
            Dim rgb As String = ""
            Dim level As Integer = 0
            If General.GetHealthLevel(refs.Pdo, selected_asset.asset_org_site, selected_asset.asset_UUID, level, name, rgb, -1) Then
                HealthLevelID = level
                HealthName = name
                If rgb <> "" Then HealthColor = Drawing.ColorTranslator.FromWin32(General.convertRGBStringToInteger(rgb))
                _caption.Text = MultiLang.Translate(name)
                If Not HealthColor.IsEmpty Then _caption.BackColor = HealthColor
            End If
        End Sub
    End Class

    ''' <summary>The date and severity of the asset's last test of one technology, as the preview panes show it.</summary>
    Public MustInherit Class LastTestControl
        Inherits UserControl

        Protected ReadOnly _caption As New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleLeft}

        Public Property References As ReferenceObjects
        Public Property SelectedAsset As Asset
        Public Property SeverityColor As Drawing.Color
        Public Property SeverityName As String
        Public Property SeverityRank As Integer

        Public Sub New()
            Controls.Add(_caption)
        End Sub

        ''' <summary>Keeps the asset; the date is shown when the test events report it (ShowLastTestDate).</summary>
        Public Sub Initialize(ByVal refs As ReferenceObjects, ByVal selected_asset As Asset, ByVal show_caption As Boolean, ByVal test_history_controller As Object, ByVal allow_navigation As Boolean)
            References = refs
            SelectedAsset = selected_asset
            _caption.Text = Caption & ":"
        End Sub

        Protected MustOverride ReadOnly Property Caption As String

        Public Sub ShowLastTestDate(ByVal last_test As Date)
            _caption.Text = Caption & ": " & BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(last_test)
        End Sub
    End Class

    Public Class LastMceTestControl
        Inherits LastTestControl
        Protected Overrides ReadOnly Property Caption As String
            Get
                Return MultiLang.Translate("Last MCE Test")
            End Get
        End Property
    End Class

    Public Class LastEmaxTestControl
        Inherits LastTestControl
        Protected Overrides ReadOnly Property Caption As String
            Get
                Return MultiLang.Translate("Last EMAX Test")
            End Get
        End Property
    End Class

End Namespace
