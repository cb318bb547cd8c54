' Shows, in one docked label, the date of an asset's last test of a single technology. The base
' control builds the label from the subclass's Caption and rewrites it each time ShowLastTestDate
' runs. Each subclass subscribes that method to its own preview-pane event in its constructor and
' removes it in Dispose. Initialize stores the references and asset and shows the bare caption
' until a date arrives.
Namespace belmemex.util.selection

    ''' <summary>The date and severity of the asset's last test of one technology, as the preview panes show it.</summary>
    Public MustInherit Class LastTestControl
        Inherits UserControl

        ''' <summary>
        ''' Fills the whole control, so the caption text is its only content, left-aligned and
        ''' vertically centred.
        ''' </summary>
        Protected ReadOnly _caption As New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleLeft}

        Public Property References As ReferenceObjects
        Public Property SelectedAsset As Asset
        Public Property SeverityColor As Drawing.Color
        Public Property SeverityName As String
        Public Property SeverityRank As Integer

        Public Sub New()
            Controls.Add(_caption)
        End Sub

        ''' <summary>Keeps the asset; the date is shown when the last-test events report it (each control handles its event with ShowLastTestDate).</summary>
        Public Sub Initialize(ByVal refs As ReferenceObjects, ByVal selected_asset As Asset, ByVal show_caption As Boolean, ByVal test_history_controller As Object, ByVal allow_navigation As Boolean)
            References = refs
            SelectedAsset = selected_asset
            _caption.Text = Caption & ":"
        End Sub

        ''' <summary>
        ''' Read on every caption update, so Translate runs each time the text is rebuilt.
        ''' </summary>
        Protected MustOverride ReadOnly Property Caption As String

        ''' <summary>
        ''' The date is treated as GMT and shown in the selected time zone with the display
        ''' patterns. For example, Date.MinValue gives just the caption and colon.
        ''' </summary>
        Public Sub ShowLastTestDate(ByVal last_test As Date)
            ' An asset without a test of this technology is reported with no date (Date.MinValue).
            _caption.Text = Caption & ":" & If(last_test = Date.MinValue, "", " " & BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(last_test))
        End Sub
    End Class

    Public Class LastMceTestControl
        Inherits LastTestControl
        Public Sub New()
            ' The subscription starts at construction, so a date can arrive before Initialize. It
            ' replaces the whole caption text.
            AddHandler Global.belmemex.util.events.UpdateLastMceTestDate.LastMceTestDatePreviewPane, AddressOf ShowLastTestDate
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            RemoveHandler Global.belmemex.util.events.UpdateLastMceTestDate.LastMceTestDatePreviewPane, AddressOf ShowLastTestDate
            ' The base runs after the handler is removed, so a disposed control no longer receives
            ' dates.
            MyBase.Dispose(disposing)
        End Sub
        Protected Overrides ReadOnly Property Caption As String
            Get
                Return MultiLang.Translate("Last MCE Test")
            End Get
        End Property
    End Class

    Public Class LastEmaxTestControl
        Inherits LastTestControl
        Public Sub New()
            AddHandler Global.belmemex.util.events.UpdateLastEmaxTestDate.LastEmaxTestDatePreviewPane, AddressOf ShowLastTestDate
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            RemoveHandler Global.belmemex.util.events.UpdateLastEmaxTestDate.LastEmaxTestDatePreviewPane, AddressOf ShowLastTestDate
            MyBase.Dispose(disposing)
        End Sub
        Protected Overrides ReadOnly Property Caption As String
            Get
                Return MultiLang.Translate("Last EMAX Test")
            End Get
        End Property
    End Class

End Namespace
