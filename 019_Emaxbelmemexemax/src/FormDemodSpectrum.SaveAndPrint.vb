' Handles the demodulated spectrum form's menu actions for saving test data, exporting chart data
' to an .xls file, saving the chart as an image and printing, and also restores chart axis units
' when the window is un-maximized. Saving depends on two checks: whether the test is already saved
' (atd.com.m_IsTestSaved) and whether FormControlSharedMethods.noChangesToDB reports True. When
' that check is False, the server's asset count decides between saving with reduced content and
' telling the user to reopen the window. Saves that go ahead call SaveDemod with different
' arguments, except the EAM branch, which uses the shared EAM routine.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Xml.Serialization
Imports C1.Win.C1Chart
Imports C1.C1Excel
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Imports Emax.belmemex.util
Imports belmemex.util
Imports BELMEMEXLookupTables.belmemex.emax.LookupTableSpecDef
Imports Emax.belmemex.intfc
Imports belmemex.entity
Imports belmemex.emax.emaxLicenseManager
Imports ZenroLin

Partial Public Class FormDemodSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region "SaveTestDataMenu"
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' An already-saved test is not saved again from this menu; later edits go through
        ' SaveChangedDataMenu or SaveTestData.
        If atd.com.m_IsTestSaved Then
            InformUser.Info(MultiLang.Translate("This test data has already been saved"), MultiLang.Translate("Test Saved"))
        Else
            If FormControlSharedMethods.noChangesToDB(atd) = True Then
                Try
                    ' EAM test histories go through the shared EAM routine and the form then
                    ' closes. Other tests go to SaveTestData, which reaches SaveNewDemodData
                    ' because m_IsTestSaved is False on this branch.
                    If UI.activeselection.testhistory.eamtest Then
                        FormControlSharedMethods.updateSaveEAMUnsavedTestRoutine(UI, atd)
                        Me.Close()
                    Else
                        SaveTestData()
                    End If
                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                End Try
            Else
                Dim svr = atd.GetPDORef
                Dim cnfg = atd.GetUIRef
                Dim strOrg As String = cnfg.activeSelection.asset.asset_org_site
                Dim strUuid As String = cnfg.activeSelection.asset.asset_UUID
                Dim status As String
                Try
                    ' A positive count means the asset still exists on the server, so the test is
                    ' saved with True as the second SaveDemod argument. A count of zero saves
                    ' nothing.
                    Dim nRows As Integer = svr.getAssetCount(strOrg, strUuid)
                    If (nRows > 0) Then
                        status = MultiLang.TranslateFormat("Some changes were made to the Network Database.{0}The test will be saved without any of the alarms changed.", System.Environment.NewLine)
                        MessageBox.Show(status, MultiLang.Translate("Save Status"))
                        SaveDemod(atd, True)
                        status = MultiLang.TranslateFormat("The test was saved.{0}Please close and reopen the window to view the changes to the data.", System.Environment.NewLine)
                        MessageBox.Show(status, MultiLang.Translate("Save Status"))
                    Else
                        status = MultiLang.TranslateFormat("The Asset No longer exists on the Database.{0}Please close and reopen the window.", System.Environment.NewLine)
                        MessageBox.Show(status, MultiLang.Translate("Database Changes"))
                    End If
                Catch ex As Exception
                    ' SaveDemod runs inside this Try, so a failed save is also reported as a
                    ' server connection warning, not only a failed count.
                    InformUser.Warning(MultiLang.Translate("Could not gather information on the Test."), MultiLang.Translate("Server connection"))
                End Try
            End If
        End If
    End Sub

#End Region

#Region "SaveChangedDataMenu"
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When noChangesToDB is False, no SaveDemod call is made. The data is still marked saved
        ' through setDataSaved, and the user is told the edits were lost.
        If FormControlSharedMethods.noChangesToDB(atd) Then
            Try
                SaveDemod(atd, True)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        Else
            FormControlSharedMethods.setDataSaved(atd, True)
            Dim status As String = MultiLang.TranslateFormat("Some changes were made to the network database.{0}Your changes could not be saved.{0}Please close and reopen the window to view the changes to the data.", System.Environment.NewLine)
            MessageBox.Show(status, MultiLang.Translate("Save Status"))
        End If
    End Sub

#End Region

#Region "SaveChartDataAsMenu"
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The spreadsheet is built in memory and is only filled if the user confirms the dialog.
        ' SaveExcel returning False is the only failure that gets reported.
        Dim spr As New FpSpread

        Dim sfd As New SaveFileDialog
        sfd.DefaultExt = "xls"
        sfd.CheckFileExists = False
        sfd.InitialDirectory = Application.StartupPath
        sfd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
        sfd.Title = MultiLang.Translate("Save Data")
        ' The default name adds a 14-digit timestamp, running from year to second, so repeated
        ' exports do not suggest the same file name.
        sfd.FileName = "data_" + Format(Now, "yyyyMMddHHmmss") + ".xls"

        If sfd.ShowDialog() = DialogResult.OK Then
            ' Only the series of the chart group indexed by atd.demod.Spec.chGroup_Prm are
            ' exported.
            ExportToExcel.SaveChartDataToExcel(atd, Me.Text, spr, chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList)
            If spr.SaveExcel(sfd.FileName) = False Then MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
        End If
    End Sub
#End Region

#Region "SaveBitmapMenu"
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim filename As String = Me.Text
        ' A title with exactly one pipe yields its trimmed right-hand part: "Site | Pump 3"
        ' becomes "Pump 3". A title with no pipe, or with two or more, is used whole.
        Dim breakOut() As String = filename.Split("|"c)
        If breakOut.Length = 2 Then
            filename = breakOut(1).Trim
        End If

        ' The header is shown only while the image is written, so the saved picture carries the
        ' name, and is hidden again afterwards.
        chart.Header.Text = filename
        chart.Header.Visible = True

        _chartingObj.saveChartToFileDialog(chart, filename)

        chart.Header.Visible = False
    End Sub

#End Region

#Region "PrintMenu"
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' False prints directly; the preview handler below passes True.
        print(False)
    End Sub
#End Region

#Region "PrintPreviewMenu"
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(True)
    End Sub
#End Region

#Region "Save"
    Private Sub SaveNewDemodData()

        If FormControlSharedMethods.noChangesToDB(atd) = True Then
            Try
                ' A new test is saved with False, True and a fourth argument of 1. The fallback
                ' call further down passes the same first two arguments without the fourth.
                SaveDemod(atd, False, True, 1)
            Catch Ex As Exception
                Debug.DisplayError(Ex, "")
            End Try
        Else
            Try
                Dim svr = atd.GetPDORef
                Dim cnfg = atd.GetUIRef
                ' This is the same asset existence check as in the save menu handler: a positive
                ' count allows a save, and zero only informs the user.
                Dim nRows As Integer = svr.getAssetCount(cnfg.activeSelection.asset.asset_org_site, cnfg.activeSelection.asset.asset_UUID)
                Dim status As String
                Dim caption As String = MultiLang.Translate("Database Changes")
                If (nRows > 0) Then
                    status = MultiLang.Translate("Some changes were made to the Network Database.") & Environment.NewLine & MultiLang.Translate("The test will be saved without any of the Peaks Changed.")

                    MessageBox.Show(status, caption)

                    SaveDemod(atd, False, True)
                    status = MultiLang.Translate("Please close and reopen the window to view the changed data.")
                    MessageBox.Show(status, caption)
                Else
                    status = MultiLang.Translate("The Asset No longer exists on the Database.") & Environment.NewLine & MultiLang.Translate("Please close and reopen the window.")
                    MessageBox.Show(status, caption)
                End If
            Catch ex As Exception
                ' Unlike the menu handler, this path shows the debug error and also the user
                ' warning.
                Debug.DisplayError(ex, "")
                InformUser.Warning(MultiLang.Translate("Could not gather information on the Test."), MultiLang.Translate("Server connection"))
            End Try

        End If
    End Sub

    Private Sub SavePreviouslySavedDemodData()

        If FormControlSharedMethods.noChangesToDB(atd) = True Then
            Try
                SaveDemod(atd, True)
                ' After an already-saved test is re-saved, its speed is passed on through
                ' UpdateSpeedForAllAtd. If SaveDemod throws, this step is skipped.
                UpdateSpeedForAllAtd(atd.demod.Speed)
            Catch Ex As Exception
                Debug.DisplayError(Ex, "")
            End Try
        Else
            ' This mirrors the changed-data menu: the data is flagged as saved even though nothing
            ' was written, and the user is told to reopen.
            FormControlSharedMethods.setDataSaved(atd, True)
            Dim msg As String = MultiLang.TranslateFormat("Some changes were made to the Network database, therefore your changes could not be saved.{0}Please close and reopen the window to view the changed data.", System.Environment.NewLine)
            Dim cap As String = MultiLang.Translate("Changes could not be saved")
            InformUser.ProgramError(msg, cap)
        End If
    End Sub

    ''' <summary>
    ''' Returns True in every case. Failures are reported to the user inside the called methods and
    ''' are not signalled to the caller.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        If atd.com.m_IsTestSaved Then
            SavePreviouslySavedDemodData()
        Else
            SaveNewDemodData()
        End If
        Return True
    End Function

#End Region

    Private Sub FormDemodSpectrum_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Resize fires repeatedly, so work happens only when the window state actually changes.
        If Me.WindowState <> LastWindowState Then
            ' Only a Normal-to-Maximized change captures the axis units. Entering maximized from
            ' Minimized leaves the stored values as they were.
            If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
                If Not chart Is Nothing Then
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
                End If
            End If
            ' Returning from Maximized to Normal writes back the stored units, then turns on auto
            ' major, minor and origin for all three axes and redraws the form. Going from
            ' Maximized to Minimized and then to Normal matches neither branch, so nothing is
            ' restored.
            If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                If Not chart Is Nothing Then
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

            ' The last state is recorded on every change, including changes to or from Minimized,
            ' so each comparison above uses the immediately previous state.
            LastWindowState = Me.WindowState
        End If
    End Sub

End Class
