' Shows a progress dialog for an on-demand capture test and ends it by graphing the captured data,
' by timing out, or by the user's dismiss or cancel. Control arrives by three routes: bus messages
' that init registers with AzureBus and that reach receiveBusMessage, the Tick handlers of the
' polling and timeout timers, and the fakeProgress loop. That loop keeps the UI alive through
' Application.DoEvents in WaitNSeconds, so ticks and messages re-enter while it runs. All routes
' share _finishedTask, _fakeProgressMode, UI.activeSelection.Test.eacProgressDismissed and
' UI.activeSelection.Segment.currentOnDemandTestTaskUUID. Each exit sets the dismissed flag or
' _finishedTask, and the timers check these and stop themselves.
Imports System.Configuration
Imports System.IO
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEAMTestProgress
    Inherits Global.belmemex.util.BelmemexForm
    ''' <summary>
    ''' Polling timer that sends getEamState requests when no showEamState message has arrived for
    ''' more than five seconds.
    ''' </summary>
    Private WithEvents _timer As Timer
    ''' <summary>
    ''' Polling timer that checks the task queue on every tick, so completion is still found when no
    ''' syncRetrievedData message arrives.
    ''' </summary>
    Private WithEvents _timerCheckTestCompleted As Timer
    ''' <summary>
    ''' Created by InitTimeoutTimer only after the capture finishes (state 4, or the fake bar
    ''' reaching 100); it bounds the wait for the data to be processed.
    ''' </summary>
    Private WithEvents _timeoutTimer As Timer
    ''' <summary>
    ''' One-shot timeout for the start of capture; its handler gives up unless a state 2, 3 or 4
    ''' message has set _recievedFirstStateMessage first.
    ''' </summary>
    Private WithEvents _timerRecieveBusMessageTimeout As Timer
    ''' <summary>
    ''' Set to True just before graphing starts. After that receiveBusMessage returns at once, the
    ''' timers stop on their next tick, and the fakeProgress loops end.
    ''' </summary>
    Public _finishedTask As Boolean = False
    ''' <summary>
    ''' Runs from construction until the first state 3 message with a nonzero percentage; its
    ''' elapsed seconds tell fakeProgress how fast capture is going.
    ''' </summary>
    Private WithEvents _stopwatchProgress As Stopwatch
    Private _assemblyLocation As String
    Private _formInitialized As Boolean
    ''' <summary>
    ''' UTC time of the last showEamState message, or of construction; Timer_Tick compares it
    ''' against a five-second gap.
    ''' </summary>
    Private _lastUpdated As DateTime
    Private _taskUUID As String
    Private _pathLog As String
    ''' <summary>
    ''' Set once capture percentages are no longer reported by the bus (state 3 with a nonzero
    ''' percentage, or state 4). From then on showEamState messages are ignored and the polling
    ''' timer stops.
    ''' </summary>
    Private _fakeProgressMode As Boolean = False
    Private _preTriggerPct As Integer = 0
    Private _recievedFirstStateMessage As Boolean = False
    ''' <summary>
    ''' Counts matching showEamState messages that were passed over before state codes are acted on;
    ''' compared with minGetEamStateUntilProceed.
    ''' </summary>
    Private _eamStateCounter As Integer = 0
    ''' <summary>
    ''' Signature used to marshal receiveBusMessage onto the form's thread through Control.Invoke.
    ''' </summary>
    Delegate Sub receiveBusMessageDelegate(ByVal bus_message As String, ByRef response_message As String)
    ''' <summary>
    ''' The intervals come from appSettings strings and are converted to Integer milliseconds on
    ''' assignment. Both polling timers share getEamStateInterval, and the capture timeout uses
    ''' waitingForCaptureTimeout.
    ''' </summary>
    Public Sub InitTimer()
        ' Baseline for Timer_Tick's five-second check, so the first getEamState request waits
        ' until more than five seconds after construction.
        _lastUpdated = DateTime.Now.ToUniversalTime()
        _timer = New Timer()
        _timer.Interval = ConfigurationManager.AppSettings("getEamStateInterval")
        _timer.Start()

        _timerCheckTestCompleted = New Timer()
        _timerCheckTestCompleted.Interval = ConfigurationManager.AppSettings("getEamStateInterval")
        _timerCheckTestCompleted.Start()


        _timerRecieveBusMessageTimeout = New Timer()
        _timerRecieveBusMessageTimeout.Interval = ConfigurationManager.AppSettings("waitingForCaptureTimeout")
        _timerRecieveBusMessageTimeout.Start()

    End Sub

    ''' <summary>
    ''' Because the interval is waitingForCaptureTimeout, this runs once that long after
    ''' construction unless a state message, completion or dismissal came first. Those cases stop
    ''' the timer without showing anything.
    ''' </summary>
    Private Sub TimeoutRecieveBusMessage_Tick() Handles _timerRecieveBusMessageTimeout.Tick
        If _finishedTask Or UI.activeSelection.Test.eacProgressDismissed Or _recievedFirstStateMessage Then
            _timerRecieveBusMessageTimeout.Stop()
            Exit Sub
        End If

        ' Clearing the task UUID before Close means FormClosing finds nothing to add to taskList,
        ' and the dismissed flag stops the remaining timers.
        UI.activeSelection.Segment.currentOnDemandTestTaskUUID = Guid.Empty
        UI.activeSelection.Test.eacProgressDismissed = True

        MessageBox.Show(MultiLang.TranslateFormat("Starting the test is taking longer than usual{0}{0}Please check the Unsaved Tests in Site Condition later", Environment.NewLine), MultiLang.Translate("Data Capture"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Each call creates and starts a fresh timer and stores it in the field; it is reached from
    ''' state 4 and from every point where fakeProgress gives up on estimating.
    ''' </summary>
    Sub InitTimeoutTimer()
        _timeoutTimer = New Timer()
        _timeoutTimer.Interval = ConfigurationManager.AppSettings("waitingForDataTimeout")
        _timeoutTimer.Start()

    End Sub
    ''' <summary>
    ''' Same pattern as the capture timeout, but for the wait after capture. It fires after
    ''' waitingForDataTimeout unless the test finished or was dismissed first.
    ''' </summary>
    Private Sub TimeoutTimer_Tick() Handles _timeoutTimer.Tick
        If _finishedTask Or UI.activeSelection.Test.eacProgressDismissed Then
            _timeoutTimer.Stop()
            Exit Sub
        End If

        UI.activeSelection.Segment.currentOnDemandTestTaskUUID = Guid.Empty
        UI.activeSelection.Test.eacProgressDismissed = True

        MessageBox.Show(MultiLang.TranslateFormat("Retrieving the data is taking longer than usual{0}{0}Please check the Unsaved Tests in Site Condition later", Environment.NewLine), MultiLang.Translate("Data Capture"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()

    End Sub

    Sub InitStopwatchProgress()
        _stopwatchProgress = Stopwatch.StartNew()
    End Sub
    ''' <summary>
    ''' The flag check sits inside the five-second branch, so the timer keeps ticking until a
    ''' request would be due. Sending does not move _lastUpdated, so a request goes out on every
    ''' tick until a showEamState message arrives.
    ''' </summary>
    Private Sub Timer_Tick() Handles _timer.Tick

        ' TotalSeconds is rounded to Integer. 5.4 seconds gives 5, which sends nothing; 5.6 gives
        ' 6, which sends a request.
        Dim totalSeconds As Integer = (DateTime.Now.ToUniversalTime - _lastUpdated).TotalSeconds
        If totalSeconds > 5 Then
            If _finishedTask Or UI.activeSelection.Test.eacProgressDismissed Or _fakeProgressMode Then
                _timer.Stop()
                Exit Sub
            End If
            getEAMStateCreateBusMessage()
        End If

    End Sub
    ''' <summary>
    ''' Database-side check for completion; it stops only on finish or dismissal, so it also covers
    ''' the fake-progress phase.
    ''' </summary>
    Private Sub TimerCheckTestsCompleted_Tick() Handles _timerCheckTestCompleted.Tick
        If _finishedTask Or UI.activeSelection.Test.eacProgressDismissed Then
            _timerCheckTestCompleted.Stop()
            Exit Sub
        End If

        isTestUpsyncedAndCompleted()
    End Sub
    WriteOnly Property setAssemblyLocationRef() As String
        Set(value As String)
            _assemblyLocation = value
        End Set
    End Property

    ''' <summary>
    ''' The timers start before the dismissed flag is reset. WinForms timer ticks run only from the
    ''' message loop, so no tick can see a stale True flag from an earlier test.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)

        MyBase.New(references, True)
        ' This call is required by the designer.
        InitializeComponent()
        InitTimer()
        InitStopwatchProgress()


        ' Resets the flag that a previous test's dialog may have left True; every timer handler
        ' and receiveBusMessage would otherwise do nothing.
        UI.activeSelection.Test.eacProgressDismissed = False

        If UI.isDiagnosticMode Then
            ' CodeBase is a file URI, so the combined path is passed through Uri.LocalPath to get
            ' a file-system path in a busLog folder beside the assembly.
            _pathLog = New Uri(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\busLog\FormEAMTestProgress.txt").LocalPath
            Dim file As New IO.FileInfo(_pathLog)
            If file.Directory.Exists = False Then
                System.IO.Directory.CreateDirectory(file.DirectoryName)
            End If


            ' WriteAllText overwrites, so each dialog starts a fresh log whose first line is the
            ' current task UUID; later entries are appended.
            System.IO.File.WriteAllText(_pathLog, UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString)
        End If

    End Sub


    ''' <summary>
    ''' Registers the form with AzureBus. receiveBusMessage ignores everything until
    ''' _formInitialized is set, and a failed registration is only reported, leaving the form to the
    ''' timers.
    ''' </summary>
    Public Sub init(Optional ByVal is_initial_start As Boolean = False)


        Try
            AzureBus.AddObjectToParentList(Me)
            _formInitialized = True

        Catch ex As Exception
            Debug.DisplayError(ex, "error loading azure")
        End Try

    End Sub


    ''' <summary>
    ''' Entry point for bus traffic; it may run off the form's thread, so it re-invokes itself on
    ''' that thread first. It handles two message kinds. syncRetrievedData for the current task
    ''' graphs the data and closes the form. showEamState drives the status label and progress bar.
    ''' Any exception marks the progress dismissed and closes the form.
    ''' </summary>
    Public Sub receiveBusMessage(ByVal bus_message As String, ByRef response_message As String)
        If _finishedTask Then Exit Sub


        Try
            If _formInitialized And UI.activeSelection.Test.eacProgressDismissed = False Then
                If Me.InvokeRequired Then
                    Me.Invoke(New receiveBusMessageDelegate(AddressOf receiveBusMessage), New Object() {bus_message, response_message})
                Else
                    Dim bod_obj As New eacDefinitions.bodInterface(bus_message)
                    Dim sender_id As String = bod_obj.getSenderID()
                    Dim receiver_id As String = bod_obj.getReceiverID()
                    ' A message containing syncStatus is skipped unless it also contains
                    ' showEamState; all others go on.
                    If bus_message.Contains("syncStatus") = False Or bus_message.Contains("showEamState") Then
                        ' Drops messages this agent sent itself.
                        If sender_id <> UI.activeSelection.Agent.agent_uuid Then
                            Dim taskMatches As Boolean
                            Try
                                ' A missing or malformed task id makes Guid.Parse throw; this
                                ' counts as no match rather than an error.
                                If CType(UI.activeSelection.Segment.currentOnDemandTestTaskUUID, Guid) = Guid.Parse(bod_obj.getTaskID) Then
                                    taskMatches = True
                                Else
                                    taskMatches = False
                                End If
                            Catch ex As Exception
                                taskMatches = False
                            End Try

                            ' The message must be addressed to this agent or carry the current
                            ' task id.
                            If (receiver_id = UI.activeSelection.Agent.agent_uuid Or taskMatches) AndAlso Not _finishedTask Then

                                If UI.isDiagnosticMode Then

                                    Dim diagnosticFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(_pathLog, True)
                                    diagnosticFile.WriteLine(bus_message)
                                    diagnosticFile.WriteLine("===================================================")
                                    diagnosticFile.Close()
                                End If

                                ' Graphing needs the task id to match; a message only addressed to
                                ' this agent falls through to the showEamState branch.
                                If bus_message.Contains("syncRetrievedData") And taskMatches Then
                                    Dim task_uuid As String = bod_obj.getTaskID
                                    Dim dstask As New DataSet
                                    dstask = PdO.getEACTaskQueue(task_uuid)

                                    Dim completed_str As String = dstask.Tables("q_belmemex_eac_task_queue").Rows(0).Item("completed").ToString
                                    ' Only a queue row with completed = "1" goes on. If the task
                                    ' has no row, Rows(0) throws and the outer Catch closes the
                                    ' form.
                                    If dstask.Tables("q_belmemex_eac_task_queue").Rows(0).Item("completed").ToString = "1" Then
                                        Dim dataValue = dstask.Tables("q_belmemex_eac_task_queue").Rows(0).Item("data_value").ToString
                                        ' Packages whose data_value mentions
                                        ' getTestHistoryEventPackage or getMeventNumData are not
                                        ' graphed here, and the form stays open.
                                        If dataValue.Contains("getTestHistoryEventPackage") Then

                                        ElseIf dataValue.Contains("getMeventNumData") Then


                                        Else

                                            Dim dsAssets As New DataSet
                                            Dim settingName As String = ""
                                            Dim dspackage As New DataSet

                                            dspackage = PdO.getEACTaskPackageList(task_uuid)

                                            Dim taskData As String
                                            Try
                                                ' No package row yet: return without closing, and
                                                ' the completion timer keeps polling.
                                                taskData = dspackage.Tables("q_belmemex_eac_task_package").Rows(0).Item("data_value").ToString()
                                            Catch ex As Exception
                                                Exit Sub
                                            End Try
                                            Dim taskDataBOD As New eacDefinitions.bodInterface(taskData)
                                            ' Stores the test event from the package payload on
                                            ' the shared test history before graphing.
                                            Dim test_event_uuid As String = taskDataBOD.getPropertyValue("test_event_uuid", False)
                                            UI.activeselection.testhistory.test_event_uuid = test_event_uuid

                                            ' Read again here because its gmt_completed_time is
                                            ' passed to the graph.
                                            Dim dstaskCompleted As DataSet = PdO.getEACTaskQueue(task_uuid)

                                            dsAssets = PdO.getAssetsOnSegmentList(UI.activeSelection.Segment.segment_site, UI.activeSelection.Segment.segment_uuid, , False, settingName)

                                            ' Graphs only when the segment has assets; otherwise
                                            ' nothing changes and the form keeps waiting.
                                            If dsAssets.Tables(0).Rows.Count > 0 Then
                                                lblEAMStatus.Text = "Graphing capture data"
                                                lblEAMStatus.Refresh()
                                                ' Set before the graph call, so timers and messages
                                                ' that arrive while graphing return at once.
                                                _finishedTask = True
                                                Me.progressBarEAMCapture.Value = 100
                                                dsAssets = New DataSet
                                                dsAssets = PdO.getEAMOnSegment(UI.activeSelection.Segment.segment_uuid)
                                                Dim eam_uuid As String = dsAssets.Tables(0).Rows(0).Item("eam_uuid").ToString

                                                Me.Hide()
                                                Dim trendForm = UI.getComponentRef("2")
                                                UI.activeSelection.testhistory.eamTest = True
                                                ' The graph is skipped if the user dismissed the
                                                ' dialog meanwhile; the cleanup below still runs.
                                                If UI.activeSelection.Test.eacProgressDismissed = False Then
                                                    trendForm.graphFromEAM_ATD(eam_uuid, dstaskCompleted.Tables(0).Rows(0).Item("gmt_completed_time").ToString, References)
                                                End If

                                                ' Removes the package, clears the task and marks the
                                                ' progress dismissed so no other path graphs it
                                                ' again. The 500 ms sleep blocks the UI thread
                                                ' before closing.
                                                PdO.removeEACTaskPackage(dspackage)
                                                UI.activeSelection.Segment.currentOnDemandTestTaskUUID = Guid.Empty
                                                UI.activeSelection.Test.eacProgressDismissed = True
                                                Threading.Thread.Sleep(500)
                                                Me.Close()

                                            End If

                                        End If


                                    End If
                                ElseIf bus_message.Contains("showEamState") AndAlso Not _fakeProgressMode Then
                                    ' Updated before the task check, so a showEamState message for
                                    ' any task still holds off the polling requests for five
                                    ' seconds.
                                    _lastUpdated = DateTime.Now.ToUniversalTime()

                                    If _finishedTask Then Exit Sub
                                    Dim boddtl As New eacDefinitions.bodInterface(bus_message)

                                    Dim task_id As String = boddtl.getPropertyValue("task_id", False)

                                    If task_id = "" Then
                                        Exit Sub

                                    End If
                                    Dim taskMatchesDtl As Boolean
                                    Try
                                        If CType(UI.activeSelection.Segment.currentOnDemandTestTaskUUID, Guid) = Guid.Parse(task_id) Then
                                            taskMatchesDtl = True
                                        Else
                                            taskMatchesDtl = False
                                        End If
                                    Catch ex As Exception
                                        taskMatchesDtl = False
                                    End Try
                                    If Not taskMatchesDtl Then
                                        Exit Sub
                                    End If

                                    If _fakeProgressMode Then Exit Sub

                                    ' Skips the first messages before trusting state codes. With a
                                    ' setting of 3 the counter goes 0→1, 1→2, 2→3 and 3→4 on
                                    ' messages one to four, which are skipped, and the fifth is
                                    ' acted on.
                                    Dim minStateCounter As Integer = ConfigurationManager.AppSettings("minGetEamStateUntilProceed")
                                    If _eamStateCounter <= minStateCounter Then
                                        _eamStateCounter += 1

                                        If UI.isDiagnosticMode Then

                                            Dim diagnosticFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(_pathLog, True)
                                            diagnosticFile.WriteLine("State Counter:" + _eamStateCounter.ToString)
                                            diagnosticFile.WriteLine("Waiting on counter to reach:" + minStateCounter.ToString())
                                            diagnosticFile.WriteLine("===================================================")
                                            diagnosticFile.Close()

                                        End If

                                        Exit Sub
                                    End If

                                    Dim eam_state_code As String = boddtl.getPropertyValue("eam_state_code", False)
                                    Dim success As String = boddtl.getPropertyValue("success", False)
                                    ' A failed state stops only the polling timer. The form stays
                                    ' open, and the capture-timeout and completion timers keep
                                    ' running.
                                    If success = "0" Then
                                        Me.lblEAMStatus.Text = "Error"
                                        Me.progressBarEAMCapture.Value = 0
                                        Dim msg As String = boddtl.getPropertyValue("message_details", False)
                                        Dim msg_type As String = boddtl.getPropertyValue("message_text", False)

                                        MessageBox.Show(msg, msg_type)
                                        _timer.Stop()
                                        Exit Sub
                                    End If
                                    ' Code 0 only relabels once the bar is full, 2 shows the
                                    ' reported percentage, 3 hands over to estimated progress, and
                                    ' 4 means capture is done. Other codes change nothing.
                                    Select Case eam_state_code
                                        Case "0"

                                            If (Me.progressBarEAMCapture.Value = 100) Then
                                                Me.lblEAMStatus.Text = "Calculating..."
                                            Else


                                            End If
                                        Case "2"
                                            If UI.activeselection.test.test_type_id = 12 Then
                                                Me.lblEAMStatus.Text = "Waiting for trigger..."
                                            Else
                                                Me.lblEAMStatus.Text = "Capturing"
                                            End If
                                            Me.lblEAMStatus.Refresh()
                                            ' Any of states 2, 3 or 4 disarms the capture-start
                                            ' timeout on its next tick.
                                            _recievedFirstStateMessage = True
                                            Dim pct_completed As String = boddtl.getPropertyValue("pct_completed", False)
                                            Me.progressBarEAMCapture.Value = CInt(pct_completed)
                                            _preTriggerPct = CInt(pct_completed)

                                        Case "3"
                                            Me.lblEAMStatus.Text = "Capturing"
                                            Me.lblEAMStatus.Refresh()
                                            _recievedFirstStateMessage = True
                                            Dim pct_completed As String = boddtl.getPropertyValue("pct_completed", False)
                                            ' On the first nonzero percentage the stopwatch stops,
                                            ' so its elapsed time is how long capture took to
                                            ' reach that percentage. Example: 20% after 30
                                            ' seconds.
                                            If Convert.ToInt32(pct_completed) > 0 Then
                                                _stopwatchProgress.Stop()
                                                ' Set before fakeProgress starts, because its loop
                                                ' pumps messages and re-entering showEamState
                                                ' messages must now be ignored.
                                                _fakeProgressMode = True
                                                ' This call does not return until the estimated bar
                                                ' fills or the task finishes, so the handler stays
                                                ' inside it for the whole estimate.
                                                fakeProgress(Convert.ToInt32(pct_completed), _stopwatchProgress.Elapsed.TotalSeconds)

                                            End If

                                        Case "4"
                                            'Captured 
                                            Me.progressBarEAMCapture.Value = 100
                                            _stopwatchProgress.Stop()


                                            ' The real duration of the processing is unknown, so
                                            ' the bar switches to marquee and the data timeout
                                            ' timer bounds the wait.
                                            Me.progressBarEAMCapture.Style = ProgressBarStyle.Marquee
                                            Me.lblEAMStatus.Text = "Waiting for data"
                                            Me.lblEAMStatus.Refresh()
                                            _recievedFirstStateMessage = True
                                            _fakeProgressMode = True

                                            InitTimeoutTimer()
                                    End Select

                                End If

                            End If
                        End If
                    End If
                End If

            End If
        Catch ex As Exception

            ' Logs the exception in diagnostic mode, then closes with the task UUID left set.
            If UI.isDiagnosticMode Then

                Dim diagnosticFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(_pathLog, True)
                diagnosticFile.WriteLine(ex.ToString())
                diagnosticFile.WriteLine("=====================EXCEPTION receiveBusMessage==============================")
                diagnosticFile.Close()
            End If
            UI.activeSelection.Test.eacProgressDismissed = True
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Polls the database for the current task and, once it is complete, graphs and closes. It
    ''' mirrors the syncRetrievedData branch of receiveBusMessage. Callers here ignore the Boolean.
    ''' Nothing set, a not-completed row, a missing package and any exception all give False.
    ''' </summary>
    Public Function isTestUpsyncedAndCompleted() As Boolean
        Dim foundTestUUID As Boolean = False

        Dim dsTaskQueue As DataSet = New DataSet
        Try


            dsTaskQueue = PdO.getEACTaskQueue(UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString)
            If dsTaskQueue Is Nothing Then
                Return False
            End If
            ' A query with no rows makes Rows(0) throw; the Catch logs it and returns False.
            Dim completed_str As String = dsTaskQueue.Tables("q_belmemex_eac_task_queue").Rows(0).Item("completed").ToString
            If dsTaskQueue.Tables("q_belmemex_eac_task_queue").Rows(0).Item("completed").ToString = "1" Then

                Dim dsAssets As New DataSet
                Dim settingName As String = ""
                Dim dspackage As New DataSet


                dspackage = PdO.getEACTaskPackageList(UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString)

                Dim taskData As String
                Try
                    taskData = dspackage.Tables("q_belmemex_eac_task_package").Rows(0).Item("data_value").ToString()
                Catch ex As Exception
                    Return False

                End Try


                Dim taskDataBOD As New eacDefinitions.bodInterface(taskData)
                Dim test_event_uuid As String = taskDataBOD.getPropertyValue("test_event_uuid", False)
                UI.activeselection.testhistory.test_event_uuid = test_event_uuid


                Dim dstask As DataSet = PdO.getEACTaskQueue(UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString)

                dsAssets = PdO.getAssetsOnSegmentList(UI.activeSelection.Segment.segment_site, UI.activeSelection.Segment.segment_uuid, , False, settingName)

                ' With no assets on the segment, nothing is graphed and the next tick tries again.
                If dsAssets.Tables(0).Rows.Count > 0 Then
                    lblEAMStatus.Text = "Graphing capture data"
                    lblEAMStatus.Refresh()
                    _finishedTask = True
                    dsAssets = New DataSet
                    dsAssets = PdO.getEAMOnSegment(UI.activeSelection.Segment.segment_uuid)
                    Dim eam_uuid As String = dsAssets.Tables(0).Rows(0).Item("eam_uuid").ToString

                    Me.Hide()
                    Dim trendForm = UI.getComponentRef("2")
                    UI.activeSelection.testhistory.eamTest = True
                    If UI.activeSelection.Test.eacProgressDismissed = False Then
                        trendForm.graphFromEAM_ATD(eam_uuid, dstask.Tables(0).Rows(0).Item("gmt_completed_time").ToString, References)
                    End If

                    PdO.removeEACTaskPackage(dspackage)
                    UI.activeSelection.Segment.currentOnDemandTestTaskUUID = Guid.Empty
                    UI.activeSelection.Test.eacProgressDismissed = True
                    Threading.Thread.Sleep(500)
                    Me.Close()

                End If


            Else
                Return False
            End If


        Catch ex As Exception

            If UI.isDiagnosticMode Then
                If UI.isDiagnosticMode Then

                    Dim diagnosticFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(_pathLog, True)
                    diagnosticFile.WriteLine(ex.ToString())
                    diagnosticFile.WriteLine("=====================EXCEPTION isTestUpsyncedAndCompleted==============================")
                    diagnosticFile.Close()
                End If

            End If


            Return False
        End Try

    End Function


    ''' <summary>
    ''' Moves the bar forward by estimate, one step per second, until it reaches 100 or a completion
    ''' path sets _finishedTask. The loops run on the UI thread, and WaitNSeconds pumps messages so
    ''' ticks and bus messages keep working. Every tenth pass polls isTestUpsyncedAndCompleted.
    ''' </summary>
    Public Sub fakeProgress(ByVal pctCompleted As Integer, ByVal secondsTakenToReachPercentage As Integer)
        Try


            Dim counter As Integer = 0
            ' Guards the divisions below against zero.
            If pctCompleted = 0 Then
                pctCompleted = 1
            End If
            Dim remainingPercentage As Integer = 100
            ' Whole-run time as a multiple of the time taken so far. Example: 20% in 30 s gives
            ' 100/20 = 5, an estimated total of 150 s and a step of 1.5% per second, so from 20
            ' the bar reaches 100 after 54 steps. The Integer assignment rounds, so 30% gives 3,
            ' not 3.33.
            Dim secondsToGoFromPercent As Integer = remainingPercentage / pctCompleted
            Dim estimatedTotal As Integer = secondsToGoFromPercent * secondsTakenToReachPercentage

            Dim howOftenToUpdate As Double = estimatedTotal / remainingPercentage
            ' If the stopwatch read 0 seconds the estimate is 0, and a 5% step is used instead.
            If howOftenToUpdate <= 0 Then
                howOftenToUpdate = 5
            End If

            ' Test type 12 scales by the cycle count in the setup row with ts_nc_id 5. Example:
            ' 25% done and 20 cycles give pctPerCycle 4, remainingCycles 5, cyclesAfterTrigger 15,
            ' remainingPercentage 75 and a step of 75/15 = 5% per second. With no such row dr is
            ' Nothing, and the outer Catch closes the form.
            If UI.activeselection.test.test_type_id = 12 Then
                Dim dc As DataTable = UI.activeSelection.Test.test_setup.Tables("q_belmemex_ts_channel_num_data_by_channel")

                ' Takes the first setup row whose ts_nc_id equals "5"; its data_value is read as
                ' the cycle count.
                Dim dr As DataRow = dc.Rows.Cast(Of Object)().Where(Function(column) (column("ts_nc_id") = "5")).FirstOrDefault()
                Dim cyclesDone As Integer = Convert.ToInt32(dr.Item("data_value").ToString)
                Dim pctPerCycle As Double = remainingPercentage / pctCompleted
                Dim remainingCycles As Integer = cyclesDone / pctPerCycle
                Dim cyclesAfterTrigger As Integer = cyclesDone - remainingCycles
                If cyclesAfterTrigger <= 0 Then
                    'Remaining time after trigger less than 0 seoncds. Assume that data is parsing now....
                    Me.lblEAMStatus.Text = "Waiting for data"
                    Me.lblEAMStatus.Refresh()
                    Me.progressBarEAMCapture.Value = 100
                    Me.progressBarEAMCapture.Style = ProgressBarStyle.Marquee

                    InitTimeoutTimer()
                    Exit Sub
                Else

                    remainingPercentage = remainingPercentage - pctCompleted 'Remove the pctCompleted as the incrementing loop will get to this number.

                    ' fakepct is a Double, so fractional steps add up; the bar shows the rounded
                    ' value.
                    Dim fakepct As Double = pctCompleted
                    ' Each loop pass waits one second, so the cycles left after the trigger are
                    ' treated as seconds.
                    howOftenToUpdate = remainingPercentage / cyclesAfterTrigger
                    While fakepct < 100 AndAlso _finishedTask = False
                        WaitNSeconds(1)
                        fakepct = fakepct + howOftenToUpdate

                        If fakepct >= 100 Then
                            Me.lblEAMStatus.Text = "Waiting for data"
                            Me.lblEAMStatus.Refresh()
                            Me.progressBarEAMCapture.Value = 100
                            Me.progressBarEAMCapture.Style = ProgressBarStyle.Marquee

                            InitTimeoutTimer()
                            Exit While
                        End If
                        ' The counter starts at 0 and is incremented after this check, so the
                        ' first poll comes on the 11th pass and then every 10th.
                        If counter = 10 Then
                            isTestUpsyncedAndCompleted()
                            counter = 0
                        End If
                        Me.progressBarEAMCapture.Value = fakepct
                        counter = counter + 1

                    End While
                End If
            ElseIf UI.activeselection.test.test_type_id = 15 Then
                ' Test type 15 uses a fixed 60 in place of a cycle count. Example: 25% gives
                ' pctPerCycle 4, remainingCycles 15, cyclesAfterTrigger 45 and a step of 75/45 =
                ' 1.67%. At 100% cyclesAfterTrigger is 0, and the bar goes straight to waiting for
                ' data.
                Dim secondsTakenToReachPercentage2 As Integer = 60
                Dim pctPerCycle As Double = remainingPercentage / pctCompleted
                Dim remainingCycles As Integer = secondsTakenToReachPercentage2 / pctPerCycle
                Dim cyclesAfterTrigger As Integer = secondsTakenToReachPercentage2 - remainingCycles
                If cyclesAfterTrigger <= 0 Then
                    'Remaining time after trigger less than 0 seoncds. Assume that data is parsing now....
                    Me.lblEAMStatus.Text = "Waiting for data"
                    Me.lblEAMStatus.Refresh()
                    Me.progressBarEAMCapture.Value = 100
                    Me.progressBarEAMCapture.Style = ProgressBarStyle.Marquee

                    InitTimeoutTimer()
                    Exit Sub
                Else

                    remainingPercentage = remainingPercentage - pctCompleted 'Remove the pctCompleted as the incrementing loop will get to this number.

                    Dim fakepct = pctCompleted
                    howOftenToUpdate = remainingPercentage / cyclesAfterTrigger
                    While fakepct < 100 AndAlso _finishedTask = False
                        WaitNSeconds(1)
                        fakepct = fakepct + howOftenToUpdate

                        If fakepct >= 100 Then
                            Me.lblEAMStatus.Text = "Waiting for data"
                            Me.lblEAMStatus.Refresh()
                            Me.progressBarEAMCapture.Value = 100
                            Me.progressBarEAMCapture.Style = ProgressBarStyle.Marquee

                            InitTimeoutTimer()
                            Exit While
                        End If
                        If counter = 10 Then
                            isTestUpsyncedAndCompleted()
                            counter = 0
                        End If
                        Me.progressBarEAMCapture.Value = fakepct
                        counter = counter + 1

                    End While
                End If
            Else
                ' Other test types use the step worked out from the stopwatch above.
                Dim fakepct As Double = pctCompleted

                While fakepct < 100 AndAlso _finishedTask = False
                    WaitNSeconds(1)
                    fakepct = fakepct + howOftenToUpdate

                    ' Reaching 100 stops the estimate, shows the marquee and starts the data
                    ' timeout; the completion paths still finish the job.
                    If fakepct >= 100 Then
                        Me.lblEAMStatus.Text = "Waiting for data"
                        Me.lblEAMStatus.Refresh()

                        Me.progressBarEAMCapture.Value = 100
                        Me.progressBarEAMCapture.Style = ProgressBarStyle.Marquee

                        InitTimeoutTimer()
                        Exit While

                    Else
                        Me.progressBarEAMCapture.Value = fakepct

                    End If
                    If counter = 10 Then
                        isTestUpsyncedAndCompleted()
                        counter = 0
                    End If
                    counter = counter + 1

                End While
            End If


        Catch ex As Exception
            ' Any failure, such as a missing setup row or a bar value out of range, marks the
            ' progress dismissed and closes the form.
            MessageBox.Show(MultiLang.Translate("An Error occurred with capture. Please check the Unsaved Tests later for results"))
            UI.activeSelection.Test.eacProgressDismissed = True
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Waits by spinning with Application.DoEvents so the form, timers and bus callbacks keep
    ''' running during the wait. If the progress was dismissed it hides the form and returns at
    ''' once, without waiting.
    ''' </summary>
    Private Sub WaitNSeconds(ByVal secs As Integer)
        If UI.activeSelection.Test.eacProgressDismissed = True Then

            Me.Hide()
            Exit Sub
        End If

        If secs < 1 Then
            Exit Sub
        End If

        ' Holds the end of the wait, not its start.
        Dim start_time As Date = Date.Now.AddSeconds(secs)


        Do While Date.Now < start_time
            Application.DoEvents()
        Loop



    End Sub

    ''' <summary>
    ''' Builds a getTaskState request whose arguments are a JSON fragment naming the task, then
    ''' sends it through AzureBus.
    ''' </summary>
    Public Sub getTaskStateCreateBusMessage(ByVal taskUUID As String)

        Dim sender_uuid As String = UI.activeSelection.EAC.UUID
        Dim command_arguments As String = ""
        command_arguments = command_arguments & """task_uuid"" : """ & taskUUID & """, "

        Dim bod_obj As New eacDefinitions.bodInterface("getTaskState", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", sender_uuid, "", "", "", command_arguments, False)
        AzureBus.SendMessage(bod_obj.getJsonString)

    End Sub


    ''' <summary>
    ''' Asks for the state of the segment's EAM device. Failures are swallowed; _lastUpdated is
    ''' untouched, so the next tick sends again.
    ''' </summary>
    Public Sub getEAMStateCreateBusMessage()
        Dim dsLog As New DataSet
        Dim dsUnits As New DataSet
        Try

            Dim eam_uuid As String = UI.activeSelection.Segment.eamUUID.ToString
            Dim sender_uuid As String = UI.activeSelection.EAC.UUID
            Dim command_arguments As String = """eamState"":{""eam_uuid"":""" + eam_uuid + """}"

            Dim bod_obj As New eacDefinitions.bodInterface("getEamState", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", sender_uuid, "", "", "", command_arguments, False)
            AzureBus.SendMessage(bod_obj.getJsonString)

        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnDismiss_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDismiss.Click
        Try
            ' Keeps the task in the segment's task list so its result can be found later. If Add
            ' throws, such as when taskList is Nothing, a new one-item list replaces it.
            UI.activeSelection.Segment.taskList.Add(Guid.Parse(UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString))
        Catch ex As Exception
            Dim listItemsInGridView As New List(Of Guid)
            listItemsInGridView.Add(Guid.Parse(UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString))
            UI.activeSelection.Segment.taskList = listItemsInGridView

        End Try
        ' Cleared before Close, so FormClosing does not add the same task a second time.
        UI.activeSelection.Segment.currentOnDemandTestTaskUUID = Guid.Empty
        UI.activeSelection.Test.eacProgressDismissed = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancels the task. The dismissed flag is set first so the timers stop. The queue row is then
    ''' marked status "2" with this agent as canceller, and a syncTasks message is sent. The UUID is
    ''' read before it is cleared.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click

        lblEAMStatus.Text = "Canceling"
        Update()
        Refresh()
        UI.activeSelection.Test.eacProgressDismissed = True
        ' This Pdo call is reached through References, unlike the PdO calls above; the row it
        ' returns is edited and saved back for the segment's site.
        Dim dsTaskQueue As DataSet = References.Pdo.getEACTaskQueueWithNoDataValue(UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString)
        UI.activeSelection.Segment.currentOnDemandTestTaskUUID = Guid.Empty
        dsTaskQueue.Tables(0).Rows(0)("status") = "2"
        dsTaskQueue.Tables(0).Rows(0)("cancelled_agent_uuid") = UI.activeSelection.Agent.agent_uuid
        References.Pdo.editEACTaskQueueNoDataValue(dsTaskQueue, UI.activeSelection.Segment.segment_site)
        Dim bod_object As New eacDefinitions.bodInterface("syncTasks", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", UI.activeSelection.EAC.UUID, "", "", "", """message"" : ""sync status""", False)

        AzureBus.SendMessage(bod_object.getJsonString)
        ' Blocks the UI thread for two seconds after sending, before the form closes.
        Threading.Thread.Sleep(2000)
        Me.Close()
    End Sub


    Private Sub FormEAMTestProgress_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' When the user closes the window while a task is still set, the task is kept in taskList as a
    ''' dismissal would keep it. The shared state is then reset; other close reasons leave it
    ''' untouched.
    ''' </summary>
    Private Sub FormEAMTestProgress_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            ' Compared as strings against the empty GUID; the paths above that clear the UUID
            ' before closing skip this.
            If UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString <> Guid.Empty.ToString Then
                Try
                    UI.activeSelection.Segment.taskList.Add(Guid.Parse(UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString))

                Catch ex As Exception
                    Dim listItemsInGridView As New List(Of Guid)
                    listItemsInGridView.Add(Guid.Parse(UI.activeSelection.Segment.currentOnDemandTestTaskUUID.ToString))
                    UI.activeSelection.Segment.taskList = listItemsInGridView
                End Try
            End If
            UI.activeSelection.Segment.currentOnDemandTestTaskUUID = Guid.Empty
            UI.activeSelection.Test.eacProgressDismissed = True
        End If
    End Sub

End Class
End Namespace
