Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEACTestHistory

    ''' <summary>The references of the main window the history works against.</summary>
    Public Sub setReferences(ByRef reference_objects As ReferenceObjects)
        References = reference_objects
    End Sub

    Private Sub SetAsBaseline()
        TestHistoryActions.SetBaseline(_ui, _pdo, 1)
    End Sub

    Private Sub UndoAsBaseline()
        TestHistoryActions.SetBaseline(_ui, _pdo, 0)
    End Sub

    Private Function deleteTest() As Boolean
        Return TestHistoryActions.DeleteChosenTest(_ui, _pdo)
    End Function

    Private Sub graphHistoryChartSelection()
        ShowHistoryGraph(TestHistoryActions.SelectedMlocTypeIds(_memberSpreadSender), _rightTabAttribs.ScalarDataset)
    End Sub

    Private Function AddReportInfo(ByVal test_count As Integer) As DataSet
        Return TestHistoryActions.ReportInfo(_ui, test_count)
    End Function

    Private Sub SetActiveMenuItem()
        TestHistoryActions.SetMenuRights(_ui, _menuBar.Items)
    End Sub

    ''' <summary>A double click on a test column opens that test's raw data, as in the asset history.</summary>
    Private Sub FpSpread_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs)
        _memberSpreadSender = sender
        If e.Column >= 0 Then
            _ui.activeSelection.testHistory.gmt_date_time = sender.ActiveSheet.Cells(0, e.Column).Tag
            _ui.executeMethod("showTestRawData", "AssetManager", Nothing)
        End If
    End Sub

    ''' <summary>The awaited history task has come in (receiveBusMessage set _finishedTask): both task timers stop.</summary>
    Private Sub _timerCheckTaskCompleted_Tick(sender As Object, e As EventArgs) Handles _timerCheckTaskCompleted.Tick
        If _finishedTask Then
            _timerCheckTaskCompleted.Stop()
            If _timerWaitingForTaskTimeout IsNot Nothing Then _timerWaitingForTaskTimeout.Stop()
            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>The controller did not answer in time: both timers stop and the user is told.</summary>
    Private Sub _timerWaitingForTaskTimeout_Tick(sender As Object, e As EventArgs) Handles _timerWaitingForTaskTimeout.Tick
        _timerWaitingForTaskTimeout.Stop()
        If _timerCheckTaskCompleted IsNot Nothing Then _timerCheckTaskCompleted.Stop()
        Cursor = Cursors.Default
        If Not _finishedTask Then
            InformUser.Warning(MultiLang.Translate("The PdMAEYE controller did not answer in time. Please try again later."), MultiLang.Translate("Test History"))
        End If
    End Sub

End Class
End Namespace
