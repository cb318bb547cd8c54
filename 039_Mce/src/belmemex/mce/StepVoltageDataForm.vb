' Shows one step-voltage test as two charts: a time chart that plots a primary group on AxisY and
' a secondary group on AxisY2, and a voltage chart, with a separate legend chart. Scale combo
' boxes and sliders zoom and scroll the axes through the late-bound charting helper. When the sync
' box is checked, each chart's controls are mirrored onto the other chart. Dragging a chart with
' the left button starts a drag-drop of a graph package built by MCEGraphing. The form depends on
' the ReferenceObjects passed in for its UI, pdo and icon location.
Imports ZenroLin.Simplified
Imports ZenroLin
Imports belmemex.util
Imports System.IO
Imports System.ComponentModel

Namespace belmemex.mce
Public Class StepVoltageDataForm
    Inherits Form
    Implements IFormStackable

    Dim AssetManager As Object
    ''' <summary>
    ''' Declared As Object, so calls such as chartzoom and SliderScroll are bound at run time, and a
    ''' wrong member name fails only when that line executes.
    ''' </summary>
    Dim charting As Object
    Private TestData As Object
    ''' <summary>
    ''' These identity fields are compared in updateAssetInfo and passed into the drag-drop payload.
    ''' </summary>
    Dim AgentName, AssetSiteId, AssetUUID, AssetName, AssetLocation, GMTDateTime, FormatedDisDT As String
    Dim BelmemexAssetSectionId As Integer
    Dim BelmemexAssetSectionName, BelmemexTechClassName, TestName As String
    Private TestTypeId As Integer
    Private TechTypeId As String

    Dim m_TestData As DataSet
    ''' <summary>
    ''' VB bounds are inclusive, so this starts as a 4-by-1 array.
    ''' </summary>
    Dim m_RawData(3, 0) As Single
    Dim Increment As Single
    Dim m_GraphInfoV(2) As String
    Dim m_GraphInfoT(2) As String
    Private m_HealthName As String
    Private m_HealthColor As Integer
    Private m_HealthLevelID As Integer
    Private m_dsChart As DataSet
    Private m_as_db_id As String
    Private m_as_db_site As String
    Private m_as_type_code As String
    Private cLinelegendTime As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegendVoltage As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' Group indices: Prm is drawn against AxisY and Sec against AxisY2 in the time chart; the
    ''' voltage chart uses only Prm.
    ''' </summary>
    Private ChGroup_Prm As Byte = 0 'Zero based, First group of voltage
    Private ChGroup_Sec As Byte = 1 'Zero based, Second group of voltage
    ''' <summary>
    ''' Has no type clause, so it is Object.
    ''' </summary>
    Private m_ChartID
    Dim gridNamePlate As FarPoint.Win.Spread.FpSpread

    Private references As ReferenceObjects
    Private selectedTest As TestDataIdentifierArgs

    Private ReadOnly Property UI As Object
        Get
            Return references.UI
        End Get
    End Property

    Private ReadOnly Property pdo As Object
        Get
            Return references.Pdo
        End Get
    End Property

    ''' <summary>
    ''' Both fields are assigned before InitializeComponent, so any handler raised while the
    ''' designer code runs already sees them.
    ''' </summary>
    Public Sub New(ByRef referenceObject As ReferenceObjects, dataArgs As TestDataIdentifierArgs)
        ' This call is required by the Windows Form Designer.
        references = referenceObject
        selectedTest = dataArgs
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Resolves icons under the Icons folder at references.Location; for example "a.png" becomes
    ''' Location\Icons\a.png.
    ''' </summary>
    Private Function FullPathLocation(ByVal fileName As String) As String
        Return Path.Combine(Me.references.Location, "Icons", fileName)
    End Function

    Private Sub Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Public WriteOnly Property setChartID()
        Set(ByVal value)
            Me.m_ChartID = value
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        UI.activeFormSelectionGroup = Mce.name
    End Sub

    Protected Overrides Sub OnClosing(e As CancelEventArgs)
    End Sub

    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal dsAsset As DataSet)
        ' Uses non-short-circuit Or, so every comparison runs. Any mismatch exits, so only the
        ' asset this form shows can change its title.
        If asset_UUID <> AssetUUID Or
            asset_org_site <> AssetSiteId Or
            as_db_id <> m_as_db_id Or
            as_db_site <> m_as_db_site Or
            as_type_code <> m_as_type_code Then Exit Sub
        ' Reads the first row of the "asset" table, so that table must hold at least one row.
        Me.AssetName = dsAsset.Tables("asset").Rows(0)("user_tag_ident")
        ' Builds a title such as "Data History | <test> (<asset> - <date>)", translating only the
        ' fixed prefix.
        Me.Text = Global.belmemex.util.MultiLang.Translate("Data History | ") & Me.TestName & " (" & Me.AssetName & " - " & FormatedDisDT & ")"
    End Sub

    Private Sub calcChartWidth()
    End Sub

    ''' <summary>
    ''' Flips the item's checked state.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    Private Sub StepVoltageData_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.calcChartWidth()
    End Sub

    ''' <summary>
    ''' Copies the style, label and legend entry of series 0 from each time-chart group into series
    ''' 0 and 1 of the legend chart's primary group. Each time-chart group needs at least one
    ''' series, and the legend group needs at least two. The series copied from the primary group
    ''' becomes the voltage legend line, and the one from the secondary group becomes the time
    ''' legend line.
    ''' </summary>
    Private Sub InitiateChartLegend()
        charting.InitializeChartLegends(Me.ChartLegend, ChGroup_Prm, 2)
        Dim ch0s0 As C1.Win.C1Chart.ChartDataSeries = Me.ChartTime.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0)
        Dim ch0s1 As C1.Win.C1Chart.ChartDataSeries = Me.ChartTime.ChartGroups(ChGroup_Sec).ChartData.SeriesList(0)
        Dim ch1s0 As C1.Win.C1Chart.ChartDataSeries = Me.ChartLegend.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0)
        Dim ch1s1 As C1.Win.C1Chart.ChartDataSeries = Me.ChartLegend.ChartGroups(ChGroup_Prm).ChartData.SeriesList(1)
        'codes to copy group of series to another chart and get it to display in legend
        With ch1s0
            .LineStyle = ch0s0.LineStyle
            .SymbolStyle = ch0s0.SymbolStyle
            .Display = C1.Win.C1Chart.SeriesDisplayEnum.Visible
            .Label = ch0s0.Label
            .LegendEntry = ch0s0.LegendEntry
        End With

        With ch1s1
            .LineStyle = ch0s1.LineStyle
            .SymbolStyle = ch0s1.SymbolStyle
            .Display = C1.Win.C1Chart.SeriesDisplayEnum.Visible
            .Label = ch0s1.Label
            .LegendEntry = ch0s1.LegendEntry
        End With
        Me.cLinelegendVoltage = ch1s0
        Me.cLinelegendTime = ch1s1
    End Sub

    Private Sub cboScaleCT_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScaleCT.SelectedIndexChanged
        ' Both time-chart axes share one index and one slider, so the two groups always zoom
        ' together.
        charting.chartzoom(Me.ChartTime.ChartArea.AxisY2, Me.ChartTime.ChartGroups(ChGroup_Sec), Me.cboScaleCT.SelectedIndex, Me.GraphSliderCT)
        charting.chartzoom(Me.ChartTime.ChartArea.AxisY, Me.ChartTime.ChartGroups(ChGroup_Prm), Me.cboScaleCT.SelectedIndex, Me.GraphSliderCT)
        If Me.chkSyncCont.Checked Then
            ' This sets the voltage combo, whose handler sets this combo back to the same index.
            ' WinForms does not raise SelectedIndexChanged when the index is unchanged, which ends
            ' the round trip.
            Me.cboScaleCV.SelectedIndex = Me.cboScaleCT.SelectedIndex
        End If
    End Sub

    Private Sub cboScaleCV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScaleCV.SelectedIndexChanged
        charting.chartzoom(Me.ChartVoltage.ChartArea.AxisY, Me.ChartVoltage.ChartGroups(ChGroup_Prm), Me.cboScaleCV.SelectedIndex, Me.GraphSliderCV)
        If Me.chkSyncCont.Checked Then
            Me.cboScaleCT.SelectedIndex = Me.cboScaleCV.SelectedIndex
        End If
    End Sub

    Private Sub chkSyncCont_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSyncCont.CheckedChanged
        ' Turning sync on copies the time chart's scale and slider to the voltage chart. Turning
        ' it off leaves both charts where they are.
        If chkSyncCont.Checked Then
            Me.cboScaleCV.SelectedIndex = Me.cboScaleCT.SelectedIndex
            Me.GraphSliderCV.Value = Me.GraphSliderCT.Value
            charting.SliderScroll(Me.ChartVoltage.ChartArea.AxisY, Me.ChartVoltage.ChartGroups(ChGroup_Prm), Me.GraphSliderCV)
        End If
    End Sub

    Private Sub UpdateGraphInfo()
    End Sub

    Private Sub GraphSliderCT_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphSliderCT.ValueChanged
        charting.SliderScroll(Me.ChartTime.ChartArea.AxisY2, Me.ChartTime.ChartGroups(ChGroup_Sec), Me.GraphSliderCT)
        charting.SliderScroll(Me.ChartTime.ChartArea.AxisY, Me.ChartTime.ChartGroups(ChGroup_Prm), Me.GraphSliderCT)
        ' The inequality check stops the ping-pong: the voltage handler writes back only when the
        ' values differ, so each move causes at most one echo.
        If Me.chkSyncCont.Checked And Me.GraphSliderCV.Value <> Me.GraphSliderCT.Value Then
            Me.GraphSliderCV.Value = Me.GraphSliderCT.Value
            charting.SliderScroll(Me.ChartVoltage.ChartArea.AxisY, Me.ChartVoltage.ChartGroups(ChGroup_Prm), Me.GraphSliderCV)
        End If
    End Sub

    Private Sub GraphSliderCV_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphSliderCV.ValueChanged
        charting.SliderScroll(Me.ChartVoltage.ChartArea.AxisY, Me.ChartVoltage.ChartGroups(ChGroup_Prm), Me.GraphSliderCV)
        If Me.chkSyncCont.Checked And Me.GraphSliderCT.Value <> Me.GraphSliderCV.Value Then
            Me.GraphSliderCT.Value = Me.GraphSliderCV.Value
            charting.SliderScroll(Me.ChartTime.ChartArea.AxisY2, Me.ChartTime.ChartGroups(ChGroup_Sec), Me.GraphSliderCT)
            charting.SliderScroll(Me.ChartTime.ChartArea.AxisY, Me.ChartTime.ChartGroups(ChGroup_Prm), Me.GraphSliderCT)
        End If
    End Sub

    Private Sub ChartTime_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ChartTime.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A drag starts with Ctrl alone held (Ctrl+Shift does not match) or when the pointer
            ' is over the region that ChartRegionFromCoord reports as 1. Non-short-circuit Or
            ' means the region lookup runs in every case.
            If Control.ModifierKeys = Keys.Control Or Me.ChartTime.ChartRegionFromCoord(e.X, e.Y) = 1 Then
                ' Each chart passes its own fixed code string ("100902" here, "100901" for the
                ' voltage chart) together with the asset and test identity.
                Me.DoDragDrop(MCEGraphing.SetDragDropGraphInUI(Me.UI, Me.ChartTime, "100902", Me.AssetSiteId,
                                                                     Me.AssetUUID, Me.TestTypeId, Me.GMTDateTime, Me.BelmemexAssetSectionId,
                                                                     Me.pdo, Me.FormatedDisDT, Me.AssetName, "Step Voltage"), DragDropEffects.All)
            End If
        End If
    End Sub

    Private Sub ChartVoltage_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ChartVoltage.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys = Keys.Control Or Me.ChartVoltage.ChartRegionFromCoord(e.X, e.Y) = 1 Then
                Me.DoDragDrop(MCEGraphing.SetDragDropGraphInUI(Me.UI, Me.ChartVoltage, "100901", Me.AssetSiteId,
                                                                     Me.AssetUUID, Me.TestTypeId, Me.GMTDateTime, Me.BelmemexAssetSectionId,
                                                                     Me.pdo, Me.FormatedDisDT, Me.AssetName, "Step Voltage"), DragDropEffects.All)
            End If
        End If
    End Sub


#Region "IFormStackable"
    ''' <summary>
    ''' Lets the form stack close this form through the interface.
    ''' </summary>
    Public Sub CloseFormStackable() Implements IFormStackable.CloseFormStackable
        Me.Close()
    End Sub

    ''' <summary>
    ''' Overloads hides Form.Show for callers typed as this class, while also serving as the
    ''' interface's Show.
    ''' </summary>
    Public Overloads Sub Show() Implements IFormStackable.Show

        ' The form is shown first so that Width has its final value before the splitter is placed.
        MyBase.Show()
        Try
            ' Width / 2 is a Double that is converted to Integer with banker's rounding; for
            ' example, width 801 gives 400.5, which becomes 400.
            Me.GraphSplitter.SplitPosition = Me.Width / 2
        Catch ex As Exception
            ' A failure is only logged, so the form stays open with its default splitter position.
            Debug.Danger("Could not set splitter location")
        End Try
    End Sub

#End Region

End Class
End Namespace
