' Shows a stored search criteria string in a text box with one criterion per line, using "|" as
' the separator. The caller sets the criteria string and the results form through the write-only
' properties before calling forminitialize. When this form is disposed, it clears the results
' form's reference to it.
Imports BelmemexVbTypes
Imports Util

Namespace belmemex.assetmanager
Public Class formAdvancedSearchCriteria

    Private _criteriaString As String = ""
    Private _resultsRef As FormAdvancedSearchResults

    Public WriteOnly Property setResultsRef As FormAdvancedSearchResults
        Set(value As FormAdvancedSearchResults)
            _resultsRef = value
        End Set
    End Property
    Public WriteOnly Property setCriteriaString As String
        Set(value As String)
            _criteriaString = value
        End Set
    End Property
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Private Sub textBoxCriteria_TextChanged(sender As Object, e As EventArgs) Handles textBoxCriteria.TextChanged
        Try
            ' Any text change resets the box to the stored criteria, so "a|b" shows lines "a" and
            ' "b"; exceptions are ignored.
            textBoxCriteria.Lines = _criteriaString.Split("|"c)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub forminitialize()
        textBoxCriteria.Text = _criteriaString.Replace("|", Environment.NewLine)
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    Private Sub onDispose(sender As Object, e As EventArgs) Handles Me.Disposed
        ' _resultsRef must already be set when the form is disposed.
        _resultsRef.formAdvancedSearchCriteriaRef = Nothing
    End Sub
    Private Sub onclose(e As EventArgs)

        _resultsRef.formAdvancedSearchCriteriaRef = Nothing

    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)

    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)

    End Sub
End Class
End Namespace
