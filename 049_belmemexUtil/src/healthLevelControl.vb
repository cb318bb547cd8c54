' Shows an asset's health level as a centred label that fills the control, its text the level name
' and its background the level colour. Initialize stores the references, the asset and the
' dataset, and copies id, name and colour when the object is a selection.Asset. It raises
' InitializeCompleted in every case, also when the asset is of another type and nothing was
' copied.
Namespace belmemex.util

    ''' <summary>
    ''' The condition code (health level) of the selected asset on a result window: shows the
    ''' level's name in its colour. Initialize takes the level from the asset selection.
    ''' </summary>
    Public Class healthLevelControl
        Inherits UserControl

        Private ReadOnly _label As New Label()
        ''' <summary>
        ''' Color.Empty means no colour was set; the HealthColor setter then paints the label in the
        ''' system control colour instead.
        ''' </summary>
        Private _healthColor As System.Drawing.Color = System.Drawing.Color.Empty
        Private _healthName As String

        Public Event InitializeCompleted(ByVal sender As Object, ByVal e As EventArgs)

        Public Property References As ReferenceObjects
        Public Property SelectedAsset As Object
        Public Property AssetDS As DataSet
        Public Property HealthLevelID As Integer

        Public Sub New()
            _label.Dock = DockStyle.Fill
            _label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Controls.Add(_label)
        End Sub

        Public Property HealthName As String
            Get
                Return _healthName
            End Get
            Set(value As String)
                _healthName = value
                _label.Text = value
            End Set
        End Property

        ''' <summary>The condition as shown: the level's name.</summary>
        Public ReadOnly Property ConditionText As String
            Get
                Return If(_healthName, "")
            End Get
        End Property

        Public Property HealthColor As System.Drawing.Color
            Get
                Return _healthColor
            End Get
            Set(value As System.Drawing.Color)
                _healthColor = value
                _label.BackColor = If(value.IsEmpty, System.Drawing.SystemColors.Control, value)
            End Set
        End Property

        ''' <summary>Takes the level of the asset (a selection.Asset: lc_health_level_id, belmemex_health_name, lc_color_code "r,g,b").</summary>
        Public Sub Initialize(ByVal refs As ReferenceObjects, ByVal asset As Object, Optional ByVal dsLevels As DataSet = Nothing)
            References = refs
            SelectedAsset = asset
            AssetDS = dsLevels
            Dim a = TryCast(asset, selection.Asset)
            If a IsNot Nothing Then
                Dim id As Integer
                ' An id that does not parse as an integer leaves HealthLevelID at its previous
                ' value rather than resetting it.
                If Integer.TryParse(a.lc_health_level_id, id) Then HealthLevelID = id
                HealthName = a.belmemex_health_name
                ' With no colour code the previous HealthColor stays. FromWin32 reads the integer
                ' as a Win32 colour value, with red in the lowest byte.
                If Not String.IsNullOrEmpty(a.lc_color_code) Then
                    HealthColor = System.Drawing.ColorTranslator.FromWin32(General.convertRGBStringToInteger(a.lc_color_code))
                End If
            End If
            RaiseEvent InitializeCompleted(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
