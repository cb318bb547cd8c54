Imports System.ComponentModel
Imports Emax.belmemex.emax.DBCalls
Imports Belmemex
Imports ZenroLin
Imports ZenroLin.Emax.Test
Imports ZenroLin.belmemex.asset
Imports ZenroLin.belmemex.emax

Partial Public Class ContinuousPower

    Private refs As ReferenceObjects
    Private dsTestSetup As DataSet
    Private assetSummaryList As DataSet
    Private timerIntervalInSeconds As Integer = 60
    Private AssetUUID As String
    Private AssetOrgSite As String

    ' flag to run counter
    Private counterEnabled As Boolean = True

    ' power Test Setup
    Private powerTestSetup As PowerTestSetup
    ' data capture class - put here to load once for each test
    Private dataCapture As EmaxDataCapture


    Public Sub New(ByRef refobjects As ReferenceObjects)

        ' Store reference object locally
        refs = refobjects

        ' This call is required by the designer.
        InitializeComponent()

        ' These two values must be read before PrepForPowerTest, which queries with AssetUUID and
        ' AssetOrgSite.
        AssetOrgSite = refs.UI.activeSelection.asset.asset_org_site
        AssetUUID = refs.UI.activeSelection.asset.asset_UUID

        ' Add any initialization after the InitializeComponent() call.
        lblAssetName.Text = refs.UI.activeselection.asset.name

        ' make calls to DB stuff here
        PrepForPowerTest()

        'setup for power
        powerTestSetup = New PowerTestSetup(dsTestSetup, BelmemexSectionType.Power, Nothing, Nothing, Nothing, Nothing)

        ' One capture object is created per form and reused for every reading.
        dataCapture = New EmaxDataCapture(refs)
    End Sub

    Private Sub PrepForPowerTest()
        Try
            'fill dataset
            assetSummaryList = refs.Pdo.getBelmeMexTechSummaryByAssetList(AssetUUID)

            'use query to just find the power sections
            Dim sectionRows As DataRow() = assetSummaryList.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = 13")

            'now grab the first valued object and make sure to put it into emax_data of test for history...
            With refs.UI.activeselection.test
                ' If the asset has no section with test_type_id 13, this indexing throws. The
                ' catch below then logs "FAILED testing prep", and the test setup dataset and the
                ' test's asset fields are left unset.
                .belmemex_as_sect_id = sectionRows(0).Item("belmemex_as_sect_id")
                .belmemex_as_sect_name = sectionRows(0).Item("belmemex_as_sect_name")
                .belmemex_class_name = sectionRows(0).Item("belmemex_class_name")
                .tech_type_id = 2
                .test_type_id = 13
                .test_name = "Power"
                'and make sure to set the test's asset_uuid/asset_org_site
            End With

            'get the testsetup information for the power
            If (dsTestSetup Is Nothing) Then
                ' The setup dataset is fetched only when none is loaded yet.
                dsTestSetup = refs.Pdo.getTestSetupDatasetByAsset(AssetOrgSite, AssetUUID)
            End If

            refs.UI.activeSelection.Test.asset_org_site = AssetOrgSite
            refs.UI.activeSelection.Test.asset_UUID = AssetUUID

            ' Display Test Counts
            DisplayTestCount()

            ' SUCCESS
            AddStatusMessage("Prepped for testing!")

        Catch ex As Exception
            AddStatusMessage("FAILED testing prep")
            ' On failure the form stays open, but testing cannot be started.
            btnStart.Enabled = False
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ' Display the count of the asset's power tests
    Private Sub DisplayTestCount()
        Dim test_count As String = ""
        refs.Pdo.getTestEventsByAssetList(AssetOrgSite, AssetUUID, , , refs.UI.activeSelection.test.belmemex_as_sect_id, "13", , , True, test_count)
        lblTestCount.Text = test_count
    End Sub

    ' Add status message
    Private Sub AddStatusMessage(message As String)
        listBoxStatusHistory.Items.Add(message)
        ' Scrolling to the last item keeps the newest message in view.
        listBoxStatusHistory.TopIndex = listBoxStatusHistory.Items.Count - 1
    End Sub

    'SAVES POWER TEST
    Private Function SavePowerTest(active_test_data As ActiveTestData) As Boolean
        Try

            '******
            'just a quick idea of a save routine for later...
            Dim saveAllTestData As New SavePowerData(active_test_data)
            Return saveAllTestData.SaveContinuousPowerTest()
            '******

        Catch ex As Exception
            ' FAIL - display error message
            Debug.DisplayError(ex, "")
            ' A failed save becomes False, so the tick still finishes and the timer is restarted.
            Return False
        End Try
    End Function

    Private Sub RunPowerTestTick()

        ' STOP the timer as we capture data. 
        ' This keeps it from ticking while all the functions are being executed.
        ' Otherwise you have data stepping on each other
        testTimer.Stop()
        AddStatusMessage("Timer stopped while testing.")

        ' Alert of capture with time
        AddStatusMessage("Capturing data at: " & DateTime.Now.ToString("H:mm:ss"))

        ' Capture the power data
        Dim active_test_data As ActiveTestData = dataCapture.Power(powerTestSetup)

        ' Make sure we have data
        If (active_test_data IsNot Nothing) Then

            ' Add status message
            AddStatusMessage("Captured data.")

            ' save the data!
            If (SavePowerTest(active_test_data)) Then
                ' Add status message
                AddStatusMessage("Saved data.")

                ' Increment count of save happened
                If counterEnabled Then
                    ' The count is refreshed only after a successful save, and only while the
                    ' counter checkbox is ticked.
                    DisplayTestCount()
                End If
            End If

        Else
            ' Add status message
            AddStatusMessage("Failed - Did not capture data/calculations failed")
        End If

        ' START the timer back up. 
        ' Make sure you context the next tick so the UI can update while it waits.
        AddStatusMessage("Timer started at: " & DateTime.Now.ToString("H:mm:ss"))
        ' The interval restarts here, so it is counted from the end of the capture and save, not
        ' from the previous tick.
        testTimer.Start()

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' close with no questions asked
        Close()
    End Sub

    Private Sub testTimer_Tick(sender As Object, e As EventArgs) Handles testTimer.Tick
        ' On timer tick, continue the test with next reading
        RunPowerTestTick()
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        Try
            btnStart.Enabled = False
            btnStop.Enabled = True
            ' Close stays disabled while testing and is enabled again only by Stop.
            btnClose.Enabled = False

            ' The first reading is taken at once, so the user does not wait a full interval after
            ' pressing Start.
            RunPowerTestTick()
            SetTimerInterval()
            testTimer.Start()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    '************** BUTTON CLICKS TO RUN CONTINUOUS TEST ********************************
    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click

        ' Stop the test from running
        testTimer.Stop()

        ' toggle controls off for stop
        btnStop.Enabled = False
        btnStart.Enabled = True
        btnClose.Enabled = True

    End Sub

    Private Sub ContinuousPower_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Cannot close while continuous testing is running... have the user stop
        If testTimer.Enabled Then
            ' testTimer.Enabled is the only "testing running" flag here. Stop clears it, which
            ' lets the form close.
            e.Cancel = True
            InformUser.Info(
                "Cannot close while still testing. Stop the testing, then you may close!",
                "Still testing!")
        End If

    End Sub

    Private Sub ContinuousPower_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set the label
        lblTick.Text = TrackBar1.Value
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles cboxCounterEnabled.CheckedChanged
        ' turn on/off the counter
        counterEnabled = cboxCounterEnabled.Checked
    End Sub

    Private Sub TrackBar1_ValueChanged(sender As Object, e As EventArgs) Handles TrackBar1.ValueChanged

        ' Set the label
        lblTick.Text = TrackBar1.Value & " s"

        ' Set the timer tick variables
        timerIntervalInSeconds = TrackBar1.Value
        ' Moving the slider while testing applies the new interval right away, without pressing
        ' Start again.
        SetTimerInterval()
    End Sub

    Private Sub SetTimerInterval()
        ' set timer tick rate
        If timerIntervalInSeconds = 0 Then
            ' Timer.Interval must be at least 1, so a zero setting maps to 100 ms instead of 0 ms.
            ' Any other value is whole seconds, so 20 becomes 20000 ms and 120 becomes 120000 ms.
            testTimer.Interval = 100
        Else
            testTimer.Interval = timerIntervalInSeconds * 1000
        End If
    End Sub

    Private Sub btnLeft_Click(sender As Object, e As EventArgs) Handles btnLeft.Click
        ' decrement the trackbar
        TrackBar1.Value = Math.Max(TrackBar1.Value - TrackBar1.SmallChange, TrackBar1.Minimum)
    End Sub

    Private Sub btnRight_Click(sender As Object, e As EventArgs) Handles btnRight.Click
        ' increment the trackbar
        TrackBar1.Value = Math.Min(TrackBar1.Value + TrackBar1.SmallChange, TrackBar1.Maximum)
    End Sub

End Class
