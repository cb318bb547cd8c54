' Switches the eccentricity spectrum form between a full view and a graph-only view, opens a
' cursor dialog from the spectrum grid, moves the cursor from the keyboard, and saves test data.
' The two menu handlers share the checked state of the two menu items, which keeps the form height
' in step with whether PanelBottom is shown. Chart clicks and menu popups bring the form to the
' front. The form can be saved, closed and shown through its two interfaces.
Imports Emax.belmemex.util
Imports ZenroLin.Simplified
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class EccentricitySpectrumForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    Implements IFormStackable

#Region "Variables Declaration"

#Region "Graph structure Definition"
    ''' <summary>
    ''' A pair of doubles holding one X/Y point.
    ''' </summary>
    Private Structure XYPoint
        Public X As Double
        Public Y As Double
        Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

#End Region

#End Region

#Region "Controls"

#End Region

#Region "Call Display and Save Functions"

    ''' <summary>
    ''' The early exit when the item is already checked stops the form from growing twice.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked = True Then
            Exit Sub
        End If

        PanelBottom.Visible = True

        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True

        ' The height grows by exactly the panel height, so a 600-pixel form with a 150-pixel panel
        ' becomes 750 pixels and the graph keeps its size.
        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height
        Me.Width = w
        Me.Height = h + PanelBottom.Height
    End Sub

    ''' <summary>
    ''' This mirrors MenuShowAll, so toggling back and forth restores the original height.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked = True Then
            Exit Sub
        End If

        PanelBottom.Visible = False

        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False

        Dim w As Integer = Me.Width
        Dim h As Integer = Me.Height
        Me.Width = w
        Me.Height = h - PanelBottom.Height
    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub DisablePanelMessage()
        ' A zero height, together with hiding the panel, leaves it no space in the layout.
        PanelMessage.Height = 0
        PanelMessage.Visible = False
        PanelMessage.Enabled = False
    End Sub

    ''' <summary>
    ''' Bringing the form to the front lets the menu act on the visible stacked form.
    ''' </summary>
    Private Sub showChartMessageMenu_Popup(sender As Object, e As EventArgs) Handles showChartMessageMenu.Popup
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    Private Sub gridSpectrum_MouseEnter(sender As Object, e As EventArgs) Handles gridSpectrum.MouseEnter
        ' Selecting the grid on hover gives it focus without a click.
        gridSpectrum.Select()
    End Sub

    Private Sub gridSpectrum_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellDoubleClick
        Try
            ' Only a left double-click on a column past index 2 opens the dialog, and row 0 of
            ' that column holds the cursor name.
            If (e.Button = Windows.Forms.MouseButtons.Left) And e.Column > 2 Then

                Dim col As Short = CShort(e.Column)
                Dim ActiveCellSheet As FarPoint.Win.Spread.SheetView = gridSpectrum.ActiveSheet

                _cursorName = ActiveCellSheet.Cells(0, col).Text

                Dim frmCursorInterface = New formCursorInterface
                frmCursorInterface.FormInitialize(Me, _cursorName)
                frmCursorInterface.ShowDialog()

                ' The header is rewritten from _cursorName only on OK, so Cancel leaves it
                ' unchanged.
                If frmCursorInterface.DialogResult = DialogResult.OK Then
                    ActiveCellSheet.Cells(0, col).Text = _cursorName
                End If
                frmCursorInterface.Dispose()
                frmCursorInterface = Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub gridSpectrum_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellClick
        Try
            changeBandAlarmBGColor(e.Column)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub changeBandAlarmBGColor(Optional selectedCol As Integer = -1)
    End Sub

    Private Sub FormEccenSpectrum_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim moveLeftKey As Keys = MoveCursorLeftKey
        Dim moveRightKey As Keys = MoveCursortRightKey

        ' Handled is set only for the two configured keys, and each maps to one MoveCursor
        ' direction.
        If e.KeyCode = moveRightKey Or e.KeyCode = moveLeftKey Then
            e.Handled = True
            If e.KeyCode = moveRightKey Then
                MoveCursor("right")
            ElseIf e.KeyCode = moveLeftKey Then
                MoveCursor("left")
            End If
        End If
    End Sub

#End Region

#Region "SAVE TEST DATA "

    ''' <summary>
    ''' This returns True whenever SaveTest returns normally; an exception from it propagates to the
    ''' caller.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SaveEccentricityData(atd))
        Return True
    End Function

#End Region


    Public Sub CloseFormStackable() Implements IFormStackable.CloseFormStackable
        Me.Close()
    End Sub

    Public Overloads Sub Show() Implements IFormStackable.Show
        MyBase.Show()
    End Sub

End Class
