Imports System.Drawing
Imports System.Windows.Forms

Namespace belmemex.util

    ''' <summary>Asset health levels, as lc_health_level_id holds them (the site-condition counts use the same numbers).</summary>
    Public Enum enumHealthLevel
        blanked = -2
        unassigned = 0
        severe = 2
        caution = 3
        observe = 4
        normal = 5
    End Enum

    ''' <summary>
    ''' Shows the health level of an asset: its name on the level's colour. Initialize reads the level
    ''' from the asset (lc_health_level_id, belmemex_health_name, lc_color_code as a Win32 colour).
    ''' </summary>
    Public Class healthLevelControl
        Inherits UserControl

        Private ReadOnly _label As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .BorderStyle = BorderStyle.FixedSingle}

        Public Event InitializeCompleted(sender As Object, e As EventArgs)

        Public Property References As ReferenceObjects
        Public Property SelectedAsset As selection.Asset
        Public Property AssetDS As DataSet
        Public Property HealthLevelID As Integer
        Public Property HealthName As String
        Public Property HealthColor As Color

        Public Sub New()
            Controls.Add(_label)
        End Sub

        Public ReadOnly Property ConditionText As String
            Get
                Return _label.Text
            End Get
        End Property

        Public Sub Initialize(references As ReferenceObjects, selected_asset As selection.Asset, asset_ds As DataSet)
            Me.References = references
            SelectedAsset = selected_asset
            AssetDS = asset_ds
            HealthLevelID = 0
            HealthName = ""
            HealthColor = SystemColors.Control
            If selected_asset IsNot Nothing Then
                Dim level As Integer
                If Integer.TryParse(selected_asset.lc_health_level_id, level) Then HealthLevelID = level
                HealthName = selected_asset.belmemex_health_name
                Dim color_code As Integer
                If Integer.TryParse(selected_asset.lc_color_code, color_code) Then HealthColor = ColorTranslator.FromWin32(color_code)
            End If
            _label.Text = MultiLang.Translate(If(HealthName, ""))
            _label.BackColor = HealthColor
            RaiseEvent InitializeCompleted(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' The last test of one technology on the selected asset: its date and severity. The date comes in
    ''' through UpdateLastMceTestDate / UpdateLastEmaxTestDate, raised by the forms that read the test.
    ''' </summary>
    Public MustInherit Class LastTestControlBase
        Inherits UserControl

        Protected ReadOnly _label As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}

        Public Property References As ReferenceObjects
        Public Property SelectedAsset As selection.Asset
        Public Property SeverityRank As Integer
        Public Property SeverityName As String
        Public Property SeverityColor As Color

        Protected MustOverride ReadOnly Property Caption As String

        Public Sub New()
            Controls.Add(_label)
        End Sub

        Public Sub Initialize(references As ReferenceObjects, selected_asset As selection.Asset, show_date As Boolean, test_ds As DataSet, show_severity As Boolean)
            Me.References = references
            SelectedAsset = selected_asset
            SetDate("")
        End Sub

        Protected Sub SetDate(test_date As String)
            _label.Text = MultiLang.Translate(Caption) & ": " & If(String.IsNullOrEmpty(test_date), MultiLang.Translate("None"), test_date)
        End Sub
    End Class

    Public Class LastMceTestControl
        Inherits LastTestControlBase
        Public Sub New()
            AddHandler UpdateLastMceTestDate.LastMceTestDateChanged, Sub(s, e) SetDate(e.TestDate)
        End Sub
        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Last MCE test"
            End Get
        End Property
    End Class

    Public Class LastEmaxTestControl
        Inherits LastTestControlBase
        Public Sub New()
            AddHandler UpdateLastEmaxTestDate.LastEmaxTestDateChanged, Sub(s, e) SetDate(e.TestDate)
        End Sub
        Protected Overrides ReadOnly Property Caption As String
            Get
                Return "Last EMAX test"
            End Get
        End Property
    End Class

    ''' <summary>Tells the last-MCE-test panes the date of the asset's latest MCE test.</summary>
    Public Class UpdateLastMceTestDate
        Public Class lastMceTestDateArgs
            Inherits EventArgs
            Public Property TestDate As String
            Public Property AssetOrgSite As String
            Public Property AssetUUID As String
        End Class
        Public Shared Event LastMceTestDateChanged(sender As Object, e As lastMceTestDateArgs)
        Public Shared Sub RaiseLastMCeTestDatePreviewPane(test_date As String)
            RaiseEvent LastMceTestDateChanged(Nothing, New lastMceTestDateArgs With {.TestDate = test_date})
        End Sub
    End Class

    ''' <summary>Tells the last-EMAX-test panes the date of the asset's latest EMAX test.</summary>
    Public Class UpdateLastEmaxTestDate
        Public Class lastEmaxTestDateArgs
            Inherits EventArgs
            Public Property TestDate As String
            Public Property AssetOrgSite As String
            Public Property AssetUUID As String
        End Class
        Public Shared Event LastEmaxTestDateChanged(sender As Object, e As lastEmaxTestDateArgs)
        Public Shared Sub RaiseLastEmaxTestDatePreviewPane(test_date As String)
            RaiseEvent LastEmaxTestDateChanged(Nothing, New lastEmaxTestDateArgs With {.TestDate = test_date})
        End Sub
    End Class

    ''' <summary>
    ''' A date-time picker whose Value may be DBNull (no date): it then shows a blank field and gives back DBNull.
    ''' </summary>
    Public Class clsDateTimePicker
        Inherits DateTimePicker

        Private _isNull As Boolean
        Private _format As DateTimePickerFormat = DateTimePickerFormat.Long
        Private _customFormat As String

        Public Shadows Property Format As DateTimePickerFormat
            Get
                Return _format
            End Get
            Set(value As DateTimePickerFormat)
                _format = value
                If Not _isNull Then MyBase.Format = value
            End Set
        End Property

        Public Shadows Property CustomFormat As String
            Get
                Return _customFormat
            End Get
            Set(value As String)
                _customFormat = value
                If Not _isNull Then MyBase.CustomFormat = value
            End Set
        End Property

        Public Shadows Property Value As Object
            Get
                If _isNull Then Return DBNull.Value
                Return MyBase.Value
            End Get
            Set(value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    _isNull = True
                    MyBase.Format = DateTimePickerFormat.Custom
                    MyBase.CustomFormat = " "
                Else
                    _isNull = False
                    MyBase.Format = _format
                    MyBase.CustomFormat = _customFormat
                    MyBase.Value = CDate(value)
                End If
            End Set
        End Property

        Protected Overrides Sub OnValueChanged(eventargs As EventArgs)
            If _isNull Then
                _isNull = False
                MyBase.Format = _format
                MyBase.CustomFormat = _customFormat
            End If
            MyBase.OnValueChanged(eventargs)
        End Sub
    End Class
End Namespace
