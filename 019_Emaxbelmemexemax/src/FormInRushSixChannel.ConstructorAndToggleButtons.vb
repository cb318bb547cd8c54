' Provides a six-channel inrush test form and a helper that exports a test's raw data to a local
' XML file. The form saves or closes through SaveTestData, depending on a flag on the active test
' history. It also keeps chart axis spacing across maximize and restore. Two 3×3 grids of display
' checkboxes are switched a whole row or column at a time. AssignCheckboxesToArray must run before
' any toggle button is clicked, because the toggle helpers index the grids directly and empty
' cells would throw.
Imports System.IO
Imports C1.Win.C1Report
Imports Belmemex_Tool
Imports ZenroLin.belmemex.emax
Imports Newtonsoft.Json

Partial Public Class FormInRushSixChannel
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base class dispose even if disposing the designer components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' When the test history is an eamtest, the form closes without saving. The function
        ' returns True in both branches, so it does not report whether SaveTest succeeded.
        If (UI.activeselection.testhistory.eamtest) Then
            Me.Close()
        Else
            SaveTest(New SaveInRushData(atd))
        End If
        Return True
    End Function

#Region "Init"

    ''' <summary>
    ''' Stores the references and creates the inrush graph helper from them. It also looks up the
    ''' component registered as "Charting".
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        _inrushGraphs = New InRushGraphs(_refs)
        _charting = _refs.GetComponentRef("Charting")

    End Sub


#End Region
#Region "Window Redraw"

    ''' <summary>
    ''' Starts at Minimized, so the first state change only records the new state. Neither branch
    ''' below matches a change coming from Minimized.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized

    Private Sub FormInRushSixChannel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If LastWindowState <> Me.WindowState Then

            ' Only a Normal-to-Maximized change saves the current major and minor units of all
            ' three axes. Maximizing from Minimized saves nothing.
            If Me.WindowState = FormWindowState.Maximized AndAlso Me.LastWindowState = FormWindowState.Normal Then
                If chart IsNot Nothing Then
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
                End If

            End If

            ' On a Maximized-to-Normal change, the saved units are written back and then automatic
            ' major, minor and origin scaling is switched on for each axis. Update and Refresh
            ' then repaint the form.
            If Me.WindowState = FormWindowState.Normal AndAlso Me.LastWindowState = FormWindowState.Maximized Then
                If chart IsNot Nothing Then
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

            ' Updated only when the state actually changed, so plain size changes within one state
            ' are ignored.
            LastWindowState = Me.WindowState
        End If
    End Sub


#End Region
#Region "Display"

    ''' <summary>
    ''' Rows are current, voltage and phase-to-phase, and columns are phases 1 to 3. Bounds (2, 2)
    ''' give indices 0 to 2 in each dimension.
    ''' </summary>
    Private _channelDisplayArray(2, 2) As CheckBox

    ''' <summary>
    ''' A second grid with the same layout for the raw-data checkboxes. It is toggled independently
    ''' of the first grid.
    ''' </summary>
    Private _channelDisplayArrayRaw(2, 2) As CheckBox

    Private Sub AssignCheckboxesToArray()
        _channelDisplayArray(0, 0) = cbCurrent1
        _channelDisplayArray(0, 1) = cbCurrent2
        _channelDisplayArray(0, 2) = cbCurrent3

        _channelDisplayArray(1, 0) = cbVoltage1
        _channelDisplayArray(1, 1) = cbVoltage2
        _channelDisplayArray(1, 2) = cbVoltage3

        _channelDisplayArray(2, 0) = cbVoltage1to2
        _channelDisplayArray(2, 1) = cbVoltage2to3
        _channelDisplayArray(2, 2) = cbVoltage3to1


        _channelDisplayArrayRaw(0, 0) = cbRawCurrent1
        _channelDisplayArrayRaw(0, 1) = cbRawCurrent2
        _channelDisplayArrayRaw(0, 2) = cbRawCurrent3

        _channelDisplayArrayRaw(1, 0) = cbRawVoltage1
        _channelDisplayArrayRaw(1, 1) = cbRawVoltage2
        _channelDisplayArrayRaw(1, 2) = cbRawVoltage3

        _channelDisplayArrayRaw(2, 0) = cbRawVoltage1to2
        _channelDisplayArrayRaw(2, 1) = cbRawVoltage2to3
        _channelDisplayArrayRaw(2, 2) = cbRawVoltage3to1

    End Sub

    ''' <summary>
    ''' Sets every checkbox in one row, walking the columns up to GetUpperBound(1). For example, row
    ''' 1 sets cbVoltage1, cbVoltage2 and cbVoltage3.
    ''' </summary>
    Private Sub ToggleRow(ByRef matrix(,) As CheckBox, ByVal row As Integer, ByVal enable As Boolean)

        For j As Integer = 0 To matrix.GetUpperBound(1)
            matrix(row, j).Checked = enable
        Next
    End Sub
    ''' <summary>
    ''' Sets every checkbox in one column, walking the rows up to GetUpperBound(0). For example,
    ''' column 0 sets cbCurrent1, cbVoltage1 and cbVoltage1to2.
    ''' </summary>
    Private Sub ToggleColumn(ByRef matrix(,) As CheckBox, ByVal column As Integer, ByVal enable As Boolean)
        For j As Integer = 0 To matrix.GetUpperBound(0)
            matrix(j, column).Checked = enable
        Next
    End Sub
    Private Sub btnTogglePhase1On_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTogglePhase3On.Click, btnTogglePhase2On.Click, btnTogglePhase1On.Click

        ' The clicked button's Tag is read late-bound and used as the column index, so each phase
        ' button's Tag must hold 0, 1 or 2. A Tag of 2 checks cbCurrent3, cbVoltage3 and
        ' cbVoltage3to1.
        ToggleColumn(_channelDisplayArray, sender.tag, True)
    End Sub

    Private Sub btnTogglePhase1Off_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTogglePhase3Off.Click, btnTogglePhase2Off.Click, btnTogglePhase1Off.Click

        ToggleColumn(_channelDisplayArray, sender.tag, False)
    End Sub

    Private Sub btnToggleCurrentOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTogglePhaseToPhaseOn.Click, btnToggleVoltageOn.Click, btnToggleCurrentOn.Click

        ' The Tag is used as the row index here: 0 selects the currents, 1 the voltages and 2 the
        ' phase-to-phase voltages.
        ToggleRow(_channelDisplayArray, sender.tag, True)
    End Sub

    Private Sub btnToggleCurrentOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTogglePhaseToPhaseOff.Click, btnToggleVoltageOff.Click, btnToggleCurrentOff.Click


        ToggleRow(_channelDisplayArray, sender.tag, False)
    End Sub


    ''' <summary>
    ''' Same column logic as the processed buttons, but applied only to the raw grid.
    ''' </summary>
    Private Sub btnTogglePhaseRawOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRawTogglePhase3On.Click, btnRawTogglePhase2On.Click, btnRawTogglePhase1On.Click
        ToggleColumn(_channelDisplayArrayRaw, sender.tag, True)
    End Sub

    Private Sub btnTogglePhaseRawOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRawTogglePhase3Off.Click, btnRawTogglePhase2Off.Click, btnRawTogglePhase1Off.Click
        ToggleColumn(_channelDisplayArrayRaw, sender.tag, False)
    End Sub

    Private Sub btnToggleCurrentRawOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRawTogglePhaseToPhaseOn.Click, btnRawToggleVoltageOn.Click, btnRawToggleCurrentOn.Click
        ToggleRow(_channelDisplayArrayRaw, sender.tag, True)
    End Sub

    Private Sub btnToggleCurrentRawOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRawTogglePhaseToPhaseOff.Click, btnRawToggleVoltageOff.Click, btnRawToggleCurrentOff.Click
        ToggleRow(_channelDisplayArrayRaw, sender.tag, False)
    End Sub
#End Region
End Class

Public Class SixChannelInrushHelper
    ''' <summary>
    ''' Writes one row describing the active test to a new XML file under location. Returns True on
    ''' success and False on any exception.
    ''' </summary>
    Public Function SaveDataToLocalFile(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, ByVal location As String) As Boolean
        Try
            ' The name combines asset name, site and a timestamp to the second. A second save for
            ' the same asset within one second targets the same path.
            Dim fileNameBase = String.Format("InRushRawData_{0}_{1}_{2}.xml", atd.com.m_AssetName, atd.com.m_AssetOrgSite, Date.Now.ToString("yyyyMMddHHmmss"))
            Dim fullPath As String = System.IO.Path.Combine(location, fileNameBase)

            Dim ds As New System.Data.DataSet
            Dim dt As New System.Data.DataTable("belmemex_sp_raw_data")
            dt.Columns.Add("raw_data")
            dt.Columns.Add("asset_org_site")
            dt.Columns.Add("asset_name")
            dt.Columns.Add("asset_UUID")
            dt.Columns.Add("gmt_test_time")
            ' AcceptChanges right after defining the columns leaves the table with no pending
            ' changes before the row is added.
            dt.AcceptChanges()

            Dim dr As System.Data.DataRow = dt.NewRow
            dr("asset_UUID") = atd.com.m_AssetUUID
            dr("asset_org_site") = atd.com.m_AssetOrgSite
            dr("asset_name") = atd.com.m_AssetName
            dr("gmt_test_time") = atd.com.m_GMTTestDateTime


            ' The converter's byte array is Base64-encoded so it can be stored as text in the
            ' raw_data column.
            Dim data = DataConverter.ConvertAtdArrayToBinary(atd)
            Dim s As String = Convert.ToBase64String(data)
            dr("raw_data") = s
            dt.Rows.Add(dr)
            ds.Tables.Add(dt)
            ds.AcceptChanges()

            ' WriteXml writes the data without a schema, so readers see every column as text.
            ds.WriteXml(fullPath)

            Return True
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try

    End Function

End Class
