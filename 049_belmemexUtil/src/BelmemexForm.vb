Namespace belmemex.util

    ''' <summary>
    ''' The program's base form: it knows the main window (UI), the data layer (PdO) and the
    ''' references, and takes its size and place from the user's workspace.
    ''' </summary>
    Public Class BelmemexForm
        Inherits Form

        Private _ui As Object
        Private _pdo As Object

        Public Property References As ReferenceObjects

        Public Sub New()
        End Sub

        ''' <summary>Keeps the references; as_mdi_child makes the form a child of the main window (UI.AddForm).</summary>
        Public Sub New(ByRef refs As ReferenceObjects, Optional ByVal as_mdi_child As Boolean = False)
            References = refs
            If as_mdi_child AndAlso refs IsNot Nothing AndAlso refs.UI IsNot Nothing Then refs.UI.AddForm(Me)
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

        Private _assemblyLocation As String

        ''' <summary>The program folder the form reads its data files from; the references' folder unless set.</summary>
        Public Property AssemblyLocation As String
            Get
                If _assemblyLocation Is Nothing AndAlso References IsNot Nothing Then Return References.Location
                Return _assemblyLocation
            End Get
            Set(value As String)
                _assemblyLocation = value
            End Set
        End Property

        ''' <summary>Shows the form; bring_to_front also makes it the active window.</summary>
        Public Overloads Sub Show(ByVal bring_to_front As Boolean)
            MyBase.Show()
            If bring_to_front Then
                BringToFront()
                Activate()
            End If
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
