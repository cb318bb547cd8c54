' User control that places a given panel beneath a title bar. The title bar's arrow button and the
' side it docks to follow the chosen arrow direction. Title-bar button clicks are passed to the
' handler supplied at construction. Two fixed sizes are exposed for callers that lay out the shown
' and hidden states.
Imports Crownwood.DotNetMagic.Controls

Namespace belmemex.report
Public Class PanelControl

    Dim _arrowClick As EventHandler

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' arrow must hold an ArrowButton value, because it is cast with CType and compared against
    ''' each direction. arrowClick may be Nothing.
    ''' </summary>
    Public Sub New(ByVal p As System.Windows.Forms.Panel, ByVal preText As String, ByVal text As String, ByVal postText As String, ByVal arrow As Object, ByVal arrowClick As EventHandler)
        InitializeComponent()
        TitleBar.PreText = preText
        TitleBar.Text = text
        TitleBar.PostText = postText
        TitleBar.ArrowButton = CType(arrow, ArrowButton)
        Me.Controls.Add(p)
        ' Index 0 puts the panel at the front of the z-order, which WinForms docks last, so its
        ' Fill takes only the space the title bar leaves.
        Me.Controls.SetChildIndex(p, 0)
        p.Visible = True
        p.Enabled = True
        p.Dock = DockStyle.Fill
        _arrowClick = arrowClick

        ' Up, Down and None dock the bar to the top, and Right and Left dock it to those sides.
        ' Any other value leaves its dock unchanged.
        If arrow = ArrowButton.Up Or arrow = ArrowButton.Down Or arrow = ArrowButton.None Then
            TitleBar.Dock = DockStyle.Top
        End If
        If arrow = ArrowButton.Right Then
            TitleBar.Dock = DockStyle.Right
        End If
        If arrow = ArrowButton.Left Then
            TitleBar.Dock = DockStyle.Left
        End If

    End Sub

    Private Sub OnArrowClick(ByVal sender As Object, ByVal e As EventArgs) Handles TitleBar.ButtonClick
        ' No handler runs when none was supplied.
        If (Not (_arrowClick) Is Nothing) Then
            _arrowClick(sender, e)
        End If
    End Sub

    ReadOnly Property TheTitleBar() As Object
        Get
            Return Me.TitleBar
        End Get
    End Property

    ''' <summary>
    ''' Changes only the arrow; the docking side chosen in the constructor stays as it is.
    ''' </summary>
    WriteOnly Property Arrow() As Object
        Set(ByVal value As Object)
            Me.TitleBar.ArrowButton = CType(value, ArrowButton)
        End Set
    End Property


    ''' <summary>
    ''' Returns a new 23 by 23 Size on each read. MinimumHideSize keeps the same width but has zero
    ''' height.
    ''' </summary>
    ReadOnly Property MinimumRequiredSize() As Size
        Get
            Dim s As New Size(23, 23)
            Return s
        End Get
    End Property

    ReadOnly Property MinimumHideSize() As Size
        Get
            Dim s As New Size(23, 0)
            Return s
        End Get
    End Property

End Class
End Namespace
