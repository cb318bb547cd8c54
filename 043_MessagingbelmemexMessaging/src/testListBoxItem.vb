''' <summary>
''' Pairs a DataRow with a display string. Both are set once in the constructor and exposed only
''' through the read-only Tag and Text properties.
''' </summary>
Public Class testListBoxItem
    Private m_Tag As DataRow
    Private m_Text As String

    Public Sub New(ByVal Tag As DataRow, ByVal [Text] As String)
        MyBase.New()
        Me.m_Tag = Tag
        Me.m_Text = [Text]
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return m_Text
        End Get
    End Property

    Public ReadOnly Property Tag() As DataRow
        Get
            Return m_Tag
        End Get
    End Property
End Class
