' Hosts a two-panel split layout: the left panel holds exactly one auto-test manager form as the
' control menu, and the right panel is a workspace where callers add and remove other forms.
' Embedded forms become child controls by clearing TopLevel before they are added. The tile and
' maximize buttons, and closing this form, do no layout work here. They only raise events for a
' listener to act on. Callers can read the right panel's size to arrange the workspace forms
' themselves.
Imports belmemex.emax
Imports belmemex.emax.clsPowerDataTrending
Imports belmemex.util

Public Class FormAutoTestContainer
    Inherits Global.belmemex.util.BelmemexForm


#Region " Events"

    Public Event TileWindowsRequestEvent()
    Public Event MaximizeWindowsRequestEvent()
    Public Event ClosingContainerFormRequestEvent()

#Region " Event Handlers"
    Public Sub New(ByRef referenceObject As ReferenceObjects)
        MyBase.New(referenceObject, True)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Clearing Panel1 first leaves only the new menu form there. TopLevel must be False before a
    ''' Form can be added to another control's collection, or WinForms throws.
    ''' </summary>
    Public Sub SetFormAsControlMenu(ByRef form As formAutoTestManager)
        splitContainer.Panel1.Controls.Clear()
        form.TopLevel = False
        splitContainer.Panel1.Controls.Add(form)
        form.WindowState = FormWindowState.Normal
        form.Dock = DockStyle.Fill
        form.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        form.Show()
    End Sub

    ''' <summary>
    ''' Only detaches the form and adds it. Docking, sizing and showing are left to the caller, for
    ''' example using GetRightPanelWidth and GetRightPanelHeight.
    ''' </summary>
    Public Sub AddFormToWorkspace(ByRef form As Form)
        form.TopLevel = False
        splitContainer.Panel2.Controls.Add(form)
    End Sub


    Public Sub RemoveFormFromWorkspace(ByRef form As Form)
        ' A form that is not in the workspace is ignored rather than causing an error.
        If (splitContainer.Panel2.Controls.Contains(form)) Then
            splitContainer.Panel2.Controls.Remove(form)
        Else
        End If
    End Sub

    Public Function GetRightPanelWidth() As Integer
        Return splitContainer.Panel2.Width
    End Function

    Public Function GetRightPanelHeight() As Integer
        Return splitContainer.Panel2.Height
    End Function


    ''' <summary>
    ''' The close itself is not cancelled; listeners are only notified.
    ''' </summary>
    Private Sub FormAutoTestContainer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RaiseEvent ClosingContainerFormRequestEvent()
    End Sub

    Private Sub FormAutoTestContainer_Load(sender As Object, e As EventArgs) Handles Me.Load
        WindowState = FormWindowState.Normal
        ' Docking to Fill gives the form the size of its container. That size is then kept after
        ' undocking, with the form pinned to the top-left corner, so it can still be moved or
        ' resized.
        Me.Dock = DockStyle.Fill
        Dim fh = Me.Height
        Dim fw = Me.Width
        Me.Dock = DockStyle.None
        Me.Width = fw
        Me.Height = fh
        Me.Top = 0
        Me.Left = 0
    End Sub


    Private Sub MaximizeAllWindows_Click(sender As Object, e As EventArgs) Handles MaximizeAllWindows.Click
        RaiseEvent MaximizeWindowsRequestEvent()
    End Sub

    Private Sub TileWindows_Click(sender As Object, e As EventArgs) Handles TileWindows.Click
        RaiseEvent TileWindowsRequestEvent()
    End Sub

#End Region
#End Region

End Class
