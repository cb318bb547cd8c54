' Builds alert/alarm rows for the measurements on screen, copies formatting between neighbouring
' spreadsheet cells, and supplies the save and form-stack interface members. getAATemplateDataSet
' first fetches an empty template from the "Alert Alarm" component. It then has
' AddAlertAlarmToAATemplateData fill Tables(0) of that template, and finally passes the filled
' table to calcAABatch, so the fetch must come before the fill. Component references are looked up
' through _refs on every property read. Most methods swallow exceptions, so a failure leaves
' partial results rather than raising an error.
Imports System.Drawing
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Linq
Imports ZenroLin
Imports belmemex.util

Partial Public Class PowerResultsForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData, ZenroLin.Simplified.IFormStackable

    ''' <summary>
    ''' Adds one row to dsAATemplateData.Tables(0) for each measurement row. The rows come from the
    ''' in-memory template table mevent_num_data while an edited test is still unsaved, and
    ''' otherwise from the loaded q_belmemex_test_scalar_data. Any exception stops the loop
    ''' silently, so rows added before it stay in the table.
    ''' </summary>
    Private Sub AddAlertAlarmToAATemplateData()
        Try

            Dim dsAA As New DataSet
            Dim strMessage As String = ""
            Dim datasetRowCollection() As DataRow
            Dim AtestBaselineExist As Boolean

            If (atd.com.m_Mode = DB_EDIT) And (Not atd.com.m_IsTestSaved) Then
                ' The baseline call is the same in both branches. Only the source of the
                ' measurement rows differs.
                AtestBaselineExist = General.isTestEventBaselineExist(atd.GetPDORef, atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, "", atd.com.m_BelmemexAssetSectionId, CType(atd.com.m_TestTypeId, String), "", "", False, "", strMessage, dsAA)
                ' An empty filter string selects every row of the table.
                datasetRowCollection = atd.com.m_TestDataTemplate.Tables("mevent_num_data").Select("")
            Else
                AtestBaselineExist = General.isTestEventBaselineExist(atd.GetPDORef, atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, "", atd.com.m_BelmemexAssetSectionId, CType(atd.com.m_TestTypeId, String), "", "", False, "", strMessage, dsAA)
                datasetRowCollection = atd.com.m_TestDataDataSet.Tables("q_belmemex_test_scalar_data").Select("")
            End If

            For Each rw As DataRow In datasetRowCollection
                Dim newRow As DataRow = dsAATemplateData.Tables(0).NewRow
                newRow("asset_org_site") = atd.com.m_AssetOrgSite
                newRow("asset_UUID") = atd.com.m_AssetUUID
                newRow("belmemex_mloc_id") = rw("belmemex_mloc_id")
                newRow("belmemex_mloc_type_id") = rw("belmemex_mloc_type_id")
                newRow("belmemex_as_sect_id") = rw("belmemex_as_sect_id")
                newRow("data_value") = rw("Data_Value")
                newRow("data_status") = rw("lc_Status")
                Dim dp As Integer = rw("decimal_point")
                ' severity_rank starts as null, and Display_label starts as the raw value. The
                ' rating step that follows in getAATemplateDataSet works on this table.
                newRow("severity_rank") = DBNull.Value
                newRow("Display_label") = rw("Data_Value")
                newRow("belmemex_ml_name") = rw("belmemex_ml_name")

                If (AtestBaselineExist) Then
                    ' Matches baseline rows by location type id. For type 7 the filter is
                    ' "belmemex_mloc_type_id = 7", and only the first matching row is used. With
                    ' no match, the three baseline columns stay unset.
                    Dim dsSearch As String = "belmemex_mloc_type_id = " & rw("belmemex_mloc_type_id")
                    Dim datasetRowCollection1() As DataRow = dsAA.Tables("q_belmemex_test_scalar_data").Select(dsSearch)
                    If (datasetRowCollection1.Length > 0) Then
                        newRow("baseline_value") = datasetRowCollection1(0)("data_value")
                        newRow("baseline_status") = datasetRowCollection1(0)("lc_status")
                        newRow("baseline_display_label") = datasetRowCollection1(0)("data_value")
                    End If
                End If
                ' The row is added whether or not a baseline was found.
                dsAATemplateData.Tables(0).Rows.Add(newRow)
            Next

        Catch ex As Exception

        End Try

    End Sub

    Private Sub grids_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)

        Try
            ' Fires on every mouse move while the left button is held, so dragging rebuilds the
            ' condensed page repeatedly.
            If e.Button = Windows.Forms.MouseButtons.Left Then getCondensedResultPage()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies cell type, colours and boldness from column c-1 into column c. The font is rebuilt as
    ''' either Bold or Regular, so other styles such as italic are not carried over.
    ''' </summary>
    Private Sub copyLeftCellFormat(ByVal cell As Cells, ByVal r As Short, ByVal c As Short)
        Try
            cell(r, c).CellType = cell(r, c - 1).CellType
            cell(r, c).BackColor = cell(r, c - 1).BackColor
            cell(r, c).ForeColor = cell(r, c - 1).ForeColor
            If cell(r, c - 1).Font.Bold Then
                cell(r, c).Font = New Font(cell(r, c - 1).Font, FontStyle.Bold)
            Else
                cell(r, c).Font = New Font(cell(r, c - 1).Font, FontStyle.Regular)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The mirror of copyLeftCellFormat, taking the format from column c+1.
    ''' </summary>
    Private Sub copyRightCellFormat(ByVal cell As Cells, ByVal r As Short, ByVal c As Short)
        Try
            cell(r, c).CellType = cell(r, c + 1).CellType
            cell(r, c).BackColor = cell(r, c + 1).BackColor
            cell(r, c).ForeColor = cell(r, c + 1).ForeColor
            If cell(r, c + 1).Font.Bold Then
                cell(r, c).Font = New Font(cell(r, c + 1).Font, FontStyle.Bold)
            Else
                cell(r, c).Font = New Font(cell(r, c + 1).Font, FontStyle.Regular)
            End If
        Catch ex As Exception

        End Try

    End Sub

    '*******************************************************************************************************
    'Name: getCellTypeDefaulNumPlaces
    'Returns: a cellType object based on the passed cell
    'Description:  When the existing cell value is not 0, returns a number cell type with the given number
    '               of decimal places; otherwise returns the passed cell's own cellType.
    '*******************************************************************************************************
    Private Function getCellTypeDefaulNumPlaces(ByVal cell As Cell, Optional ByVal defDecimalPlaces As Short = 2) As Object
        Try
            ' Value is compared late-bound against 0. A value that cannot be compared raises an
            ' exception and falls through to the catch, which also returns the cell's own type.
            If cell.Value <> 0 Then
                Dim ct As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType
                ct.DecimalPlaces = defDecimalPlaces
                Return ct
            Else
                Return cell.CellType
            End If
        Catch ex As Exception
            Return cell.CellType
        End Try
    End Function

    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' Returns True whenever SaveTest returns without throwing. The result of the save is not
        ' checked.
        SaveTest(New SavePowerData(atd))
        Return True
    End Function


    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Me.Close()
    End Sub

    ''' <summary>
    ''' Overloads hides the base Show so that it can satisfy the interface, and it still only
    ''' delegates to the base form.
    ''' </summary>
    Public Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' These properties are untyped, so calls made through them are late-bound and are resolved at
    ''' run time.
    ''' </summary>
    Private ReadOnly Property AA
        Get
            Return _refs.GetComponentRef("Alert Alarm")
        End Get
    End Property

    Private ReadOnly Property PdO
        Get
            Return _refs.Pdo
        End Get
    End Property

    Private ReadOnly Property Charting
        Get
            Return _refs.GetComponentRef("Charting")
        End Get
    End Property

    Private ReadOnly Property Report
        Get
            Return _refs.Report
        End Get
    End Property

    ''' <summary>
    ''' The alert/alarm data of the shown results: the "Alert Alarm" component's empty batch (dsAATemplateData),
    ''' one row a measurement (AddAlertAlarmToAATemplateData), rated against the asset's alert/alarm
    ''' settings by its type's global rules (calcAABatch, as 037 rates them), so each cell can take its colour.
    ''' </summary>
    Private Sub getAATemplateDataSet()
        ' AA is read once so that fetching the template and calculating the batch use the same
        ' component reference.
        Dim alert_alarm As Object = AA
        dsAATemplateData = alert_alarm.getCalcAATemplate()
        AddAlertAlarmToAATemplateData()
        Dim settings As DataSet = General.GetAASettingsDataSet(_refs.Pdo, atd.com.m_AssetOrgSite, atd.com.m_AssetUUID, "")
        ' Rates the filled table using the asset's settings and the list that PdO returns for this
        ' asset type id.
        alert_alarm.calcAABatch(dsAATemplateData, settings, _refs.Pdo.getAAMlocsByBelmemexList(atd.com.m_AssetTypeID))
    End Sub
End Class
