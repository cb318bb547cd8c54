' Shows the test history fields of ui.activeSelection in a Windows Forms child window and keeps
' ui.openFormData informed about this form. The caller passes in the pdo and ui objects through
' setpdoRef and setUiRef. setUiRef must run before the form gains focus, closes or calls
' showActiveSelection, because each of those reads ui. Gaining focus marks this form as selected
' and sets the active group to Mce.name.
Imports System.Windows.Forms
Imports BelmemexVB

Namespace belmemex.mce
Public Class FormMceChild

    Friend assemblyLocation As String
    Public WriteOnly Property setLocation() As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property

    Private pdo

    ''' <summary>
    ''' Declared without a type, so ui is Object and each member access on it is resolved late, at
    ''' run time.
    ''' </summary>
    Private ui


    Public Sub New()
        Dim asmName As New System.Reflection.AssemblyName()
        InitializeComponent()
    End Sub

#Region "Public Procedures"

    Public Sub setpdoRef(ByRef pdo)
        Me.pdo = pdo
    End Sub

    Public Sub setUiRef(ByRef UI)
        Me.ui = UI
    End Sub

#End Region

#Region "Overrides"
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)

        ' The form's hash code is its key in ui.openFormData, and OnClosing removes it under the
        ' same key.
        ui.openFormData.selectedForm = Me.GetHashCode
        ui.activeFormSelectionGroup = Mce.name
        Exit Sub

    End Sub
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ui.openFormData.removeForm(Me.GetHashCode)

    End Sub

#End Region


    Public Sub showForm()
        Me.Show()
    End Sub

    Public Sub showActiveSelection()

        ' Labels 1 to 7 show the values and Labels 8 to 14 show their column names, in matching
        ' order.
        Me.Label1.Text = ui.activeSelection.testHistory.gmt_date
        Me.Label2.Text = ui.activeSelection.testHistory.gmt_time
        Me.Label3.Text = ui.activeSelection.testHistory.belmemex_as_sect_id
        Me.Label4.Text = ui.activeSelection.testHistory.belmemex_as_sect_name

        Me.Label5.Text = ui.activeSelection.testHistory.belmemex_class_name

        Me.Label6.Text = ui.activeSelection.testHistory.test_name
        Me.Label7.Text = ui.activeSelection.testHistory.test_type_id

        '*******************************************************************************************************************
        ' This section is being added to display the column names at runtime,
        ' to ease the reconstruction of the stored procs.
        Me.Label8.Text = "gmt_date"
        Me.Label9.Text = "gmt_time"
        Me.Label10.Text = "belmemex_as_sect_id"
        Me.Label11.Text = "belmemex_as_sect_name"
        Me.Label12.Text = "belmemex_class_name"
        Me.Label13.Text = "test_name"
        Me.Label14.Text = "test_type_id"
        '*******************************************************************************************************************

    End Sub

    Private Sub FormMceChild_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
End Namespace
