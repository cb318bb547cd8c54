Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports ZenroLin
Imports belmemex.util
Imports FarPoint.Win.Spread
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FormEccenSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData
#Region "Class Member Declarations"

    'These variables are used for resizing to allow more/less space for controls.
#End Region

    'Defines a structure for X,Y points from data
    Private Structure XYPoint
        Dim X As Double
        Dim Y As Double
        Public Sub New(xValue As Double, yValue As Double)
            Me.X = xValue
            Me.Y = yValue
        End Sub
    End Structure

    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.eccen.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
            'If there is no HealthLevel, then use healthname.
            If (atd.com.m_HealthLevelID <> -1) Then
                ' A level is set, so its name goes in together with the health colour.
                _chartingRef.AddChartInfo(atd.eccen.Spec.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthName, "", False, atd.com.m_HealthColor)
            Else
                ' No level (-1), so the ID value itself goes in.
                _chartingRef.AddChartInfo(atd.eccen.Spec.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthLevelID, "", True)
            End If
        Catch ex As Exception
            'unable to update chart info
        End Try
    End Sub

    Private Sub AddGraphInfo()
        Try
            Dim dtGraphInfo As DataTable = atd.eccen.Spec.dsChartXML.Tables("GraphInfo")
            Dim drGraphInfo As DataRow
            Dim dsLabelDef As DataSet
            dsLabelDef = _reportRef.getReportLabelDef
            drGraphInfo = dtGraphInfo.NewRow
            drGraphInfo("ShowGraph") = "True"
            drGraphInfo("Name") = "Eccentricity Spectrum"
            drGraphInfo("Type") = "XYPlot"
            drGraphInfo("Displayed_Data") = ""
            ' Scale label comes from the first DataAnalysis_Report row; Scale stays empty until
            ' UpdateGraphInfo sets it.
            drGraphInfo("Scale_Display_Name") = dsLabelDef.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            drGraphInfo("Scale") = ""
            dtGraphInfo.Rows.Add(drGraphInfo)
        Catch ex As Exception
            'unable to add graph info.
        End Try
    End Sub

    Private Sub UpdateGraphInfo()
        Try
            Dim dtGraphInfo As DataTable = atd.eccen.Spec.dsChartXML.Tables("GraphInfo")
            ' Index 0 stores an empty scale; any other choice stores the item itself.
            If (cboScale.SelectedIndex = 0) Then
                ' Writes the first GraphInfo row, which AddGraphInfo creates; with no row the
                ' error is swallowed and nothing changes.
                dtGraphInfo.Rows(0).Item("Scale") = ""
            Else
                dtGraphInfo.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If
        Catch
            'nothing can be done if unable to update
        End Try

    End Sub

    Public Sub AddContextMenus()
        'this is activated only when the report is activated of a form that needs a report

        Try
            'assign the default status
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ' Starts in full view, so the first Show All click is ignored by its guard.
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True
            'add them to the menu
            showGraphMenu = New ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub ctxtMenuRemoveMessage_Click(sender As Object, e As EventArgs) Handles ctxtMenuRemoveMessage.Click
        DisablePanelMessage()
    End Sub
    Public Overrides Sub MenuShowAll()
        ' The Checked guard keeps the form from growing twice; this grows by the same panel sizes
        ' MenuShowGraphOnly removes.
        If ctxtMenuShowAll.Checked = True Then Exit Sub
        'Change size of form and turn on all the panels
        PanelTop.Visible = True
        PanelBottom.Visible = True
        PanelRight.Visible = True
        Me.ctxtMenuShowGraphOnly.Checked = False
        Me.ctxtMenuShowAll.Checked = True
        Me.Width += Me.PanelRight.Width
        Me.Height += (Me.PanelTop.Height + Me.PanelBottom.Height)
    End Sub
    Public Overrides Sub MenuShowGraphOnly()
        ' The Checked guard keeps the form from shrinking twice; the size change must stay the
        ' exact reverse of MenuShowAll.
        If ctxtMenuShowGraphOnly.Checked = True Then Exit Sub
        'Change size of form and turn off the panels.
        PanelTop.Visible = False
        PanelBottom.Visible = False
        PanelRight.Visible = False
        Me.ctxtMenuShowGraphOnly.Checked = True
        Me.ctxtMenuShowAll.Checked = False
        Me.Width -= Me.PanelRight.Width
        Me.Height -= (Me.PanelTop.Height + Me.PanelBottom.Height)
    End Sub
    Private Sub ctxtMenuShowAll_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowAll.Click

        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()

    End Sub
    Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub
    Private Sub DisablePanelMessage()
        ' Height 0 as well as hidden, so the panel takes no room in the layout.
        Me.PanelMessage.Height = 0
        Me.PanelMessage.Visible = False
        Me.PanelMessage.Enabled = False
    End Sub

    Private Sub showChartMessageMenu_Popup(sender As Object, e As EventArgs) Handles showChartMessageMenu.Popup
        'make sure the form is in front of all background apps.
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        'make sure the form is in front of all background apps.
        'to use context menu, be sure to change control panel to use single click activation, not turn webpage into desktap ( default is web page)
        Me.BringToFront()
    End Sub

    Private Sub gridSpectrum_MouseEnter(sender As Object, e As EventArgs) Handles gridSpectrum.MouseEnter
        ' Gives the grid focus on hover, so it takes the wheel and keys without a click.
        gridSpectrum.Select()
    End Sub

    Private Sub gridSpectrum_CellDoubleClick(sender As Object, e As CellClickEventArgs) Handles gridSpectrum.CellDoubleClick
        Try
            ' Columns 0 to 2 are not cursors; row 0 of each later column holds the cursor name.
            If e.Button = MouseButtons.Left And e.Column > 2 Then
                Dim currCol As Short = e.Column

                With Me.gridSpectrum.ActiveSheet
                    _cursorName = .Cells(0, currCol).Text
                    Dim formInterface As New formCursorInterface()
                    formInterface.FormInitialize(Me, _cursorName)
                    formInterface.ShowDialog()
                    'sets the cursor name in the grid if OK is clicked.
                    If formInterface.DialogResult = DialogResult.OK Then
                        .Cells(0, currCol).Text = _cursorName
                    End If
                    formInterface = Nothing
                End With

            End If
        Catch ex As Exception
            'handle error
            Throw ex
        End Try
    End Sub

    Private Sub gridSpectrum_CellClick(sender As Object, e As CellClickEventArgs) Handles gridSpectrum.CellClick
        Try


            'color the selected column indicating current band
            changeBandAlarmBGColor(e.Column)

        Catch ex As Exception
            'handle error
            Throw ex
        End Try
    End Sub

    Private Sub changeBandAlarmBGColor(Optional selectedCol As Integer = -1)
        'Must find way to highlight a selected cell without creating interference on the FX1 spectrum chart


    End Sub

    Private Sub FormEccenSpectrum_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim leftKey As Keys = Me.MoveCursorLeftKey
        Dim rightKey As Keys = Me.MoveCursortRightKey
        ' The form sees these keys before its child controls only if KeyPreview is on.
        If e.KeyCode = rightKey Or
            e.KeyCode = leftKey Then
            'we don't want the key to take action in something else or we wouldn't be looking at it here.
            e.Handled = True
            If e.KeyCode = rightKey Then
                MoveCursor("right")
            ElseIf e.KeyCode = leftKey Then
                MoveCursor("left")
            End If
        End If
    End Sub
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SaveEccentricityData(atd))
        Return True
    End Function

    Private Sub FormEccenSpectrum_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' First compare current FormWindowState with state of Form on last call 
        ' to catch SIZE_MINIMIZED also..
        ' ..this is necessary to AVOID LOOPING.. 
        If (Me.WindowState <> Me.LastWindowState) Then
            If ((Me.WindowState = System.Windows.Forms.FormWindowState.Maximized) _
              AndAlso (Me.LastWindowState = System.Windows.Forms.FormWindowState.Normal)) Then

                'Record the previous force settings so they can be restored
                If chart IsNot Nothing Then
                    ' Snapshot taken only on Normal to Maximized; until the first such change the
                    ' saved values stay 0.
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor


                End If
            End If

            If (Me.WindowState = System.Windows.Forms.FormWindowState.Normal) _
                AndAlso (Me.LastWindowState = System.Windows.Forms.FormWindowState.Maximized) Then
                'Set the grid and graph back to their original states.

                If chart IsNot Nothing Then
                    ' The units saved before maximizing are written back first; the Auto flags are
                    ' then turned on for all three axes.
                    chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    chart.ChartArea.AxisY2.UnitMinor = prevY2Minor


                    chart.ChartArea.AxisX.AutoMajor = True
                    chart.ChartArea.AxisX.AutoMinor = True
                    chart.ChartArea.AxisX.AutoOrigin = True
                    chart.ChartArea.AxisY.AutoMajor = True
                    chart.ChartArea.AxisY.AutoMinor = True
                    chart.ChartArea.AxisY.AutoOrigin = True
                    chart.ChartArea.AxisY2.AutoMajor = True
                    chart.ChartArea.AxisY2.AutoMinor = True
                    chart.ChartArea.AxisY2.AutoOrigin = True

                    Me.Update()
                    Me.Refresh()

                End If
            End If
            ' Assign last known Form state to current state..
            Me.LastWindowState = Me.WindowState
        End If
    End Sub

End Class
