Namespace belmemex.util

    ''' <summary>
    ''' The program's base form: it knows the main window (UI), the data layer (PdO) and the
    ''' references, and takes its size and place from the user's workspace.
    ''' </summary>
    Public Class BelmemexForm
        Inherits Form

        Private _ui As Object
        Private _pdo As Object
        Private _report As Object

        Public Property References As ReferenceObjects
        ''' <summary>The folder of the form's component (its Req\ beside it); the component may set another.</summary>
        Public AssemblyLocation As String = ""

        Public Sub New()
            AssemblyLocation = IO.Path.GetDirectoryName(Me.GetType.Assembly.Location)
        End Sub

        Private _asMdiChild As Boolean

        ''' <summary>
        ''' Keeps the references; as_mdi_child makes the form a child of the main window (UI.AddForm) when it is
        ''' shown as a window (Show), not when it is shown as a dialog (ShowDialog takes a top-level form).
        ''' </summary>
        Public Sub New(ByRef refs As ReferenceObjects, Optional ByVal as_mdi_child As Boolean = False)
            References = refs
            AssemblyLocation = IO.Path.GetDirectoryName(Me.GetType.Assembly.Location)
            _asMdiChild = as_mdi_child
        End Sub

        Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
            If value AndAlso _asMdiChild AndAlso Not Modal AndAlso MdiParent Is Nothing AndAlso References IsNot Nothing AndAlso References.UI IsNot Nothing Then
                _asMdiChild = False
                References.UI.AddForm(Me)
            End If
            MyBase.SetVisibleCore(value)
        End Sub

        ''' <summary>The main window; from the references when not set directly.</summary>
        Public Property UI As Object
            Get
                If _ui Is Nothing AndAlso References IsNot Nothing Then Return References.UI
                Return _ui
            End Get
            Set(value As Object)
                _ui = value
            End Set
        End Property

        ''' <summary>The report component; the main window's "Report" component when not set directly.</summary>
        Public Property Report As Object
            Get
                If _report Is Nothing AndAlso References IsNot Nothing Then Return References.GetComponentRef("Report")
                Return _report
            End Get
            Set(value As Object)
                _report = value
            End Set
        End Property

        ''' <summary>The data layer; from the references when not set directly.</summary>
        Public Property PdO As Object
            Get
                If _pdo Is Nothing AndAlso References IsNot Nothing Then Return References.Pdo
                Return _pdo
            End Get
            Set(value As Object)
                _pdo = value
            End Set
        End Property

        ''' <summary>The asset of the active selection.</summary>
        Public ReadOnly Property ActiveAsset As selection.Asset
            Get
                If References Is Nothing Then Return Nothing
                Return References.ActiveAsset
            End Get
        End Property

        ''' <summary>The bus component (AzureBus) the form registers with for its bus messages.</summary>
        Public ReadOnly Property AzureBus As Object
            Get
                If References Is Nothing Then Return Nothing
                Return References.AzureBus
            End Get
        End Property

        ''' <summary>Prints the form as it shows on screen, or shows the print preview first.</summary>
        Public Sub print(ByVal preview As Boolean)
            Dim image As New Drawing.Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
            Me.DrawToBitmap(image, New Drawing.Rectangle(0, 0, image.Width, image.Height))
            Dim document As New Drawing.Printing.PrintDocument With {.DocumentName = Me.Text}
            AddHandler document.PrintPage,
                Sub(sender As Object, e As Drawing.Printing.PrintPageEventArgs)
                    Dim scale = Math.Min(e.MarginBounds.Width / image.Width, e.MarginBounds.Height / image.Height)
                    e.Graphics.DrawImage(image, e.MarginBounds.Left, e.MarginBounds.Top, CSng(image.Width * Math.Min(scale, 1)), CSng(image.Height * Math.Min(scale, 1)))
                End Sub
            If preview Then
                Using dialog As New PrintPreviewDialog With {.Document = document}
                    dialog.ShowDialog(Me)
                End Using
            Else
                document.Print()
            End If
        End Sub

        ''' <summary>Shows the form; as_mdi_child first makes it a child of the main window (UI.AddForm), as the constructor does.</summary>
        Public Overloads Sub Show(ByVal as_mdi_child As Boolean)
            If as_mdi_child AndAlso UI IsNot Nothing Then UI.AddForm(Me)
            MyBase.Show()
        End Sub

        Protected Sub DisplayError(ByVal ex As Exception, Optional ByVal message As String = "")
            Debug.DisplayError(ex, message)
        End Sub

        ''' <summary>
        ''' Sizes and places the form from the workspace row named like the form (columns name,
        ''' is_percent, width, height, xlocation, ylocation). Percent values (0..1) are parts of
        ''' the MDI parent's client area, or of the screen's working area without a parent.
        ''' </summary>
        Public Overridable Sub ResizeForm(ByVal workspace As DataSet)
            If workspace Is Nothing OrElse workspace.Tables.Count = 0 Then Exit Sub
            Dim rows = workspace.Tables(0).Select("name = '" & Me.Name.Replace("'", "''") & "'")
            If rows.Length = 0 Then Exit Sub
            Dim row = rows(0)
            Try
                Dim area As Drawing.Size
                If Me.MdiParent IsNot Nothing Then
                    area = Me.MdiParent.ClientSize
                Else
                    area = Screen.PrimaryScreen.WorkingArea.Size
                End If
                Dim inv = Globalization.CultureInfo.InvariantCulture
                Dim width = Double.Parse(row("width").ToString, inv)
                Dim height = Double.Parse(row("height").ToString, inv)
                Dim x = Double.Parse(row("xlocation").ToString, inv)
                Dim y = Double.Parse(row("ylocation").ToString, inv)
                If row("is_percent").ToString.Equals("true", StringComparison.OrdinalIgnoreCase) Then
                    width *= area.Width : height *= area.Height : x *= area.Width : y *= area.Height
                End If
                Me.WindowState = FormWindowState.Normal
                Me.StartPosition = FormStartPosition.Manual
                Me.Location = New Drawing.Point(CInt(x), CInt(y))
                Me.Size = New Drawing.Size(CInt(width), CInt(height))
            Catch ex As Exception
                Debug.DisplayError(ex, "ResizeForm " & Me.Name)
            End Try
        End Sub

    End Class

End Namespace
