' Holds one selectable technology entry: the label it shows, its tech summary attributes, a
' separate Name and an optional GroupBox of section choices. Text and Name are stored
' independently, so the label shown can differ from the name.
Namespace belmemex.assetmanager.simplified
    Public Class TechSelectionItem
        Private _text As String
        Private _belmemexTechSummaryAttribs As belmemexTechSummaryAttribs
        Private _name As String
        Private _sectionGroupBox As GroupBox

        ''' <summary>
        ''' All fields stay Nothing here.
        ''' </summary>
        Public Sub New()
            ' Default constructor
        End Sub

        ''' <summary>
        ''' SectionSelectionBox is not set here and stays Nothing until it is assigned through its
        ''' property.
        ''' </summary>
        Public Sub New(text As String, belmemexTechSummaryAttributes As belmemexTechSummaryAttribs, name As String)
            _text = text
            _belmemexTechSummaryAttribs = belmemexTechSummaryAttributes
            _name = name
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

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Public Property SectionSelectionBox As GroupBox
            Get
                Return _sectionGroupBox
            End Get
            Set(value As GroupBox)
                _sectionGroupBox = value
            End Set
        End Property

        ''' <summary>
        ''' Only Text, not Name, is returned, so that is what a string conversion of the entry
        ''' shows.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _text
        End Function
    End Class
End Namespace
