' Preview window that registers itself with a shared open-forms tracker under its hash code. The
' tracker and the ui object must be set through setOpenFormData and setUiRef before the form gets
' focus or closes, because those handlers use them without checks.
Namespace belmemex.report
Public Class PrintPreview

    Dim pdo As Object
    Dim ui As Object
    Dim openFormData As OpenFormData
    Friend assemblyLocation As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    Sub setpdoRef(ByRef pdo As Object)
        Me.pdo = pdo
    End Sub
    Sub setUiRef(ByRef UI_obj As Object)

        ui = UI_obj
    End Sub

    Sub setOpenFormData(ByRef openFormData As OpenFormData)
        Me.openFormData = openFormData
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)

        ' Focus marks this form as the selected one and makes its report's name the active
        ' selection group.
        openFormData.selectedForm = Me.GetHashCode

        ui.activeFormSelectionGroup = Report.name


    End Sub
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Closing removes the same hash-code key that focus registered.
        openFormData.removeForm(Me.GetHashCode)


    End Sub

    Public Sub formInitialize()


    End Sub

    Private Sub PrintPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub
End Class
End Namespace
