' Pairs a label with a tech summary attribute set and a Panel, so one selectable entry carries
' both the text it shows and the objects the caller acts on when it is picked. The object only
' stores what it is given.
Namespace belmemex.assetmanager.simplified
    Public Class SectionSelectionItem
        Private _text As String
        Private _belmemexTechSummaryAttribs As belmemexTechSummaryAttribs
        Private _panel As Panel


        ''' <summary>
        ''' Text, attributes and panel all stay Nothing, so ToString returns Nothing until Text is
        ''' set.
        ''' </summary>
        Public Sub New()
            ' Default constructor
        End Sub

        Public Sub New(incoming_text As String, tech_summary_attrib As belmemexTechSummaryAttribs, incoming_panel As Panel)
            _text = incoming_text
            _belmemexTechSummaryAttribs = tech_summary_attrib
            _panel = incoming_panel

        End Sub

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
            End Set
        End Property

        Public Property BelmemexTechSummaryAttribs As belmemexTechSummaryAttribs
            Get
                Return _belmemexTechSummaryAttribs
            End Get
            Set(value As belmemexTechSummaryAttribs)
                _belmemexTechSummaryAttribs = value
            End Set
        End Property

        Public Property Panel As Panel
            Get
                Return _panel
            End Get
            Set(value As Panel)
                _panel = value
            End Set
        End Property

        ''' <summary>
        ''' Returning _text makes any control or string conversion that calls ToString show the
        ''' entry's label instead of the type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class
End Namespace
