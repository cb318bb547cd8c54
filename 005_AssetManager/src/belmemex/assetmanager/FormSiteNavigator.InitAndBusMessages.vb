' Sets up the site navigator form and reacts to messages from the Azure bus. init resets the
' display flags, registers the form on the bus, builds the tree icons, loads sites and controls,
' and sets _formInitialized only at the very end. Until then receiveBusMessage drops every
' message. After that it moves each message onto the UI thread and keeps only those from other
' agents that address this agent or one of the active segment's tasks. Completed tasks are read
' back from the task queue and shown as test history or a trend plot, with _finishedTask letting
' only the first completion through. Closing the form takes it off the bus list again.
Imports FarPoint.Win.Misc
Imports FarPoint.Win.Spread
Imports System.IO
Imports belmemex.util
Imports belmemex.assetmanager
Imports C1.C1Excel
Imports Newtonsoft.Json.Linq
Imports AssetManager.belmemex.assetmanager
Imports AssetManager.UserPreferences

Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits BelmemexForm

    ''' <summary>
    ''' In adminPlus mode both rights are granted without asking the agent rights. Otherwise each
    ''' flag comes from the active agent's rights. An exception is only displayed, so the flags keep
    ''' whatever values they had before.
    ''' </summary>
    Private Sub checkRights()  'Throws agentRightsNullException, Exception
        Try
            If UI.getAppMode <> AppMode.adminPlus Then
                _layoutRight = UI.activeselection.agentrights.checkRights(agentRightsEnum.procstruct_layout)
                _addAssetRight = UI.activeselection.agentrights.checkRights(agentRightsEnum.asset_maint)
            Else
                _layoutRight = True
                _addAssetRight = True
            End If
        Catch ex As Exception
            DisplayError(ex, "")
        End Try
    End Sub
    Public Sub init(Optional is_initial_start As Boolean = False)
        Try
            _showSites = True
            _showTree = True
            _showList = True
            _highLightListViewColor = False
            ' Cleared first so that bus messages arriving while the controls below are still being
            ' built are ignored. If any later step throws, the outer Catch runs and the flag stays
            ' False, so the form keeps ignoring the bus.
            _formInitialized = False

            Debug.WriteLine("loading azure")
            Try
                ' Has its own Try so a bus registration failure is reported but the rest of the
                ' setup still runs.
                AzureBus.AddObjectToParentList(Me)
            Catch ex As Exception
                DisplayError(ex, "error loading azure")
            End Try

            Debug.WriteLine("setting menu events")
            setMenuEvents()

            Debug.WriteLine("loading site navs")
            ' Builds the image list that both tree views share before the tree is filled with
            ' sites.
            loadSiteNavImageList()

            Debug.WriteLine("loading tree sites")
            loadTreeWithSites("")

            ' Caches the spread's active sheet for later use through _ssAssetList.
            _ssAssetList = fpsSegmentsAndAssets.ActiveSheet

            UpdateCurrentSelectionByActiveSelection()

            LastMceTestControl1.Initialize(References, References.ActiveAsset, True, Nothing, True)
            LastEmaxTestControl1.Initialize(References, References.ActiveAsset, True, Nothing, True)

            Call SETUP_AddHandlers()
            Call SETUP_ToolTips()

            _previewPane = New PreviewPane(References)

            Dim siteSelection As String = ""
            ' Only row 0 of SystemPrefs is read. ShowAllSites 0 gives True and 1 gives False. Any
            ' other value, or missing preferences, leaves siteSelection at its initial value when
            ' it is handed to ToggleSitePanel.
            Try
                If UI.SystemPreferences IsNot Nothing Then
                    Dim ds As SystemPreferencesDS = UI.SystemPreferences
                    Select Case ds.SystemPrefs(0).ShowAllSites
                        Case CInt(0)
                            siteSelection = True
                        Case CInt(1)
                            siteSelection = False
                    End Select
                End If

            Catch ex As Exception
                DisplayError(ex, "")
            End Try


            ' On first start the first root node of TreeViewRS is selected and its segments are
            ' loaded. If the tree has no nodes, Nodes(0) throws, the error is displayed and
            ' _formInitialized stays False.
            If is_initial_start Then
                Me.Select()
                TreeViewRS.Select()
                TreeViewRS.SelectedNode = TreeViewRS.Nodes(0)
                loadSelectedSiteSegments()
                viewSites(Nothing, New System.EventArgs)
            Else
                ToggleSitePanel(siteSelection)
            End If

            _formInitialized = True

        Catch ex As Exception
            DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Bus callbacks can arrive off the UI thread. In that case the method calls itself again
    ''' through Invoke with the same arguments, and on the UI thread InvokeRequired is False so the
    ''' else branch does the work.
    ''' </summary>
    Public Sub receiveBusMessage(bus_message As String, ByRef response_message As String)
        Try
            If _formInitialized Then
                If Me.InvokeRequired Then
                    Me.Invoke(New receiveBusMessageDelegate(AddressOf receiveBusMessage), New Object() {bus_message, response_message})
                Else
                    Dim bus_control As New eacDefinitions.bodInterface(bus_message)
                    Dim sender_id As String = bus_control.getSenderID
                    Dim receiver_id As String = bus_control.getReceiverID

                    ' The empty branch is how syncStatus and showEamState messages are skipped.
                    ' The test looks at the whole raw message text, not at one field.
                    If bus_message.Contains("syncStatus") OrElse bus_message.Contains("showEamState") Then
                    Else
                        ' Messages whose sender is the active agent itself are ignored.
                        If Not sender_id = UI.activeSelection.Agent.agent_uuid Then
                            Dim task_list As List(Of Guid) = UI.activeSelection.Segment.taskList
                            Dim got_task_id As Boolean = False
                            ' got_task_id becomes True only if the message's task ID parses as a
                            ' GUID found in the active segment's taskList. An empty list, a task
                            ' ID that fails to parse, or any other exception leaves it False.
                            Try
                                For Each task_guid As Guid In task_list
                                    If task_list.Contains(Guid.Parse(bus_control.getTaskID)) Then
                                        got_task_id = True
                                        Exit For
                                    End If
                                Next
                            Catch ex As Exception
                                got_task_id = False
                            End Try

                            ' A message is handled when it is addressed to this agent or belongs
                            ' to a tracked task. Because Or does not short-circuit, both sides are
                            ' always evaluated.
                            If receiver_id = UI.activeSelection.Agent.agent_uuid Or got_task_id Then
                                Dim task_row As Integer = CInt(azureBusPanel.Location.Y + (azureBusPanel.Height / 2))

                                If bus_message.Contains("syncRetrievedData") Then
                                    Dim task_id As String = bus_control.getTaskID
                                    Dim window_width As Integer = 20
                                    Dim window_height As Integer = 0

                                    Dim ds_task_queue_data As New DataSet
                                    Dim agent_id As String = "0"

                                    ' Only the first row of q_belmemex_eac_task_queue is read, and
                                    ' its completed value must be the text "1". An empty table
                                    ' throws, which lands in the outer Catch.
                                    ds_task_queue_data = PdO.getEACTaskQueue(task_id)
                                    Dim test1 As String = ds_task_queue_data.Tables("q_belmemex_eac_task_queue").Rows(0).Item("completed").ToString
                                    If ds_task_queue_data.Tables("q_belmemex_eac_task_queue").Rows(0).Item("completed").ToString = "1" Then
                                        Dim task_queue_data_value As String = ds_task_queue_data.Tables("q_belmemex_eac_task_queue").Rows(0).Item("data_value").ToString

                                        ' The queue row's data_value tells which request the task
                                        ' answered. receivedCurrentTask is set even for messages
                                        ' matched only by receiver_id, but the package is
                                        ' processed only when got_task_id is True.
                                        If task_queue_data_value.Contains("getTestHistoryEventPackage") Then
                                            UI.activeSelection.segment.receivedCurrentTask = True
                                            If Not got_task_id Then Exit Sub
                                            ' _finishedTask lets the first completion win, and
                                            ' later duplicate messages for it exit here. The check
                                            ' timer is stopped and the waiting form is closed
                                            ' before the package is fetched.
                                            If _finishedTask Then
                                                Exit Sub
                                            Else
                                                _finishedTask = True
                                                _timerCheckTaskCompleted.Stop()
                                                If formAwaiting IsNot Nothing Then formAwaiting.Close()

                                                Dim ds_task_package As New DataSet
                                                ds_task_package = PdO.getEACTaskPackageList(task_id)

                                                ' In diagnostic mode the package DataSet is written
                                                ' as XML to a timestamped file under a relative
                                                ' path. The timestamp has one-second resolution and
                                                ' the writer does not append, so two dumps in the
                                                ' same second leave only the last.
                                                If UI.isDiagnosticMode Then
                                                    Dim sw As New StringWriter()
                                                    ds_task_package.WriteXml(sw)
                                                    Dim dsfiles As String = sw.ToString()
                                                    Dim fileWriter2 As System.IO.StreamWriter = New System.IO.StreamWriter("Case2TestHistoryPackage_" & DateTime.Now.ToString("yyyy_MM_dd__T_HH_mm_ss") & ".txt", False)
                                                    fileWriter2.Write(dsfiles)
                                                    fileWriter2.Close()
                                                End If

                                                ' Removing the task from both lists means later
                                                ' messages for it no longer set got_task_id or match
                                                ' the on-demand check. Removing a GUID that is not
                                                ' in a list has no effect.
                                                UI.activeSelection.Segment.taskList.Remove(Guid.Parse(task_id))
                                                UI.activeSelection.Segment.taskListOnDemand.Remove(Guid.Parse(task_id))

                                                Dim task_package_data_value As String = ds_task_package.Tables("q_belmemex_eac_task_package").Rows(0).Item("data_value").ToString

                                                ' The ProcessLayer component is used late-bound. Its
                                                ' TestHistory object turns the package string into
                                                ' an event package, which is stored on the active
                                                ' selection before showEACTestHistory is called to
                                                ' display it.
                                                Dim componentRef As Object = UI.getComponentRef("ProcessLayer")
                                                Dim eventPackage As Object = componentRef.TestHistoryEventPackage
                                                Dim testHistory As Object = componentRef.TestHistory

                                                eventPackage = testHistory.convertToTestHistoryPackageFromString(task_package_data_value)
                                                UI.activeSelection.TestHistory.eacTestHistory = eventPackage

                                                UI.executeMethod("showEACTestHistory", "AssetManager", Nothing)

                                                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                                            End If
                                        ElseIf task_queue_data_value.Contains("getMeventNumData") Then
                                            UI.activeSelection.segment.receivedCurrentTask = True
                                            If Not got_task_id Then Exit Sub
                                            If _finishedTask Then
                                                Exit Sub
                                            Else
                                                _finishedTask = True
                                                _timerCheckTaskCompleted.Stop()
                                                If formAwaiting IsNot Nothing Then formAwaiting.Close()

                                                Dim ds_task_package As New DataSet
                                                ds_task_package = PdO.getEACTaskPackageList(task_id)

                                                If UI.isDiagnosticMode Then
                                                    Dim sw As New StringWriter()
                                                    ds_task_package.WriteXml(sw)
                                                    Dim dsfiles As String = sw.ToString()
                                                    Dim fileWriter1 As System.IO.StreamWriter = New System.IO.StreamWriter("Case1TrendPlotPackage_" & DateTime.Now.ToString("yyyy_MM_dd__T_HH_mm_ss") & ".txt", False)
                                                    fileWriter1.Write(dsfiles)
                                                    fileWriter1.Close()
                                                End If
                                                Dim task_package_data_value As String = ds_task_package.Tables("q_belmemex_eac_task_package").Rows(0).Item("data_value").ToString
                                                ' The package's data_value is wrapped in a
                                                ' bodInterface, and its JSON string is what
                                                ' FormTrendPlotChart receives.
                                                Dim task_package_bodInterface = New eacDefinitions.bodInterface(task_package_data_value)
                                                Dim pointDataList As New List(Of List(Of String))
                                                Dim dataValue As String = task_package_bodInterface.getJsonString

                                                ' Any failure while building or showing the chart is
                                                ' treated as "no data" and reported to the user. The
                                                ' task is still removed from both lists afterwards.
                                                Try
                                                    Dim formTrend As New FormTrendPlotChart(dataValue, References)
                                                    UI.AddForm(formTrend)
                                                    formTrend.Show()
                                                Catch ex As Exception
                                                    ' Make sure there is existing data before you show the trend plot chart.
                                                    MessageBox.Show(MultiLang.TranslateFormat("No data was found for trend plot chart.{0} Please try again after surveillance or scheduled tests.", Environment.NewLine), MultiLang.Translate("Trend Plot"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                End Try

                                                UI.activeSelection.Segment.taskList.Remove(Guid.Parse(task_id))
                                                UI.activeSelection.Segment.taskListOnDemand.Remove(Guid.Parse(task_id))

                                                System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                                            End If
                                        End If
                                    End If
                                ElseIf bus_message.Contains("showTaskState") Then
                                    Dim bus_control1 As New eacDefinitions.bodInterface(bus_message)
                                    Dim local_completed_flag As String = bus_control1.getPropertyValue("local_completed", False)
                                    Dim network_completed_flag As String = bus_control1.getPropertyValue("network_completed", False)
                                    If network_completed_flag = "0" Then
                                        Dim task_uuid As String = bus_control1.getPropertyValue("task_uuid", False)
                                        Dim task_list_on_demand As List(Of Guid) = UI.activeSelection.Segment.taskListOnDemand
                                        Try
                                            For Each task_guid As Guid In task_list_on_demand
                                                If task_list_on_demand.Contains(Guid.Parse(task_uuid)) Then
                                                    Dim transducer_id As String = UI.activeSelection.EAC.UUID

                                                    ' The wait cursor set here is reset in this branch
                                                    ' only if an exception occurs.
                                                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                                                    ' The upsync request names the active agent as
                                                    ' sender and carries the active EAC's UUID. It is
                                                    ' sent as JSON over the same bus.
                                                    Dim synchronize_objects = New eacDefinitions.bodInterface("processUpsync", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", transducer_id, "", "", "", """message"" : ""sync status""", False)
                                                    AzureBus.SendMessage(synchronize_objects.getJsonString)

                                                    getTaskStateCreateBusMessage(task_uuid)

                                                    Exit For
                                                End If
                                            Next
                                        Catch ex As Exception
                                            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                                            DisplayError(ex, "")
                                        End Try
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If 'form initialized
        Catch ex As Exception
            ' Any unhandled failure while processing a message only resets the capture progress
            ' bar, and nothing is displayed.
            progressBarEAMCapture.Value = 0
        End Try
    End Sub
    Private Sub form_Closing(sender As Object, e As EventArgs) Handles Me.FormClosing
        ' Unregisters by BUS_GUID_UUID, while init registered the form instance itself.
        AzureBus.RemoveObjectFromParentList(BUS_GUID_UUID)
    End Sub
    ''' <summary>
    ''' The order of names in list_of_icons fixes each image's index in ImageListTree. Each icon is
    ''' looked up first in the assembly's Icons folder, then in the ui component folder, then
    ''' replaced by the default icon. If one icon fails to load, its error is shown and it is
    ''' skipped, which moves every later image down one index.
    ''' </summary>
    Public Sub loadSiteNavImageList()
        Dim img_index As Integer = 0

        Dim img As Image
        Dim icon_path As String
        'string list of icons to load into the imageList
        Dim list_of_icons() As String = {"base_site.ico", "closed.ico", "open.ico", "condition_normal.ico", "condition_observe.ico", "condition_warning.ico",
                                         "condition_severe.ico", "condition_unassigned.ico", "DriveIcon.ico", "pdmaeye_segment.ico", "belmemex_segment_drive.ico"}

        ' A fresh list is built and given to both tree views before the old one is disposed, so
        ' neither view is ever left holding a disposed list.
        Dim oldImageList As ImageList = ImageListTree
        ImageListTree = New ImageList
        With ImageListTree
            .ImageSize = New Drawing.Size(16, 16)
            .ColorDepth = ColorDepth.Depth32Bit
        End With

        ImageListTree.Images.Clear()

        For img_index = 0 To list_of_icons.Length - 1
            Try
                icon_path = IO.Path.Combine(_assemblyLocation, "Icons", list_of_icons(img_index))
                If Not File.Exists(icon_path) Then
                    icon_path = IO.Path.Combine(UI.getcomponentAssemblyLocation("ui"), list_of_icons(img_index))
                    If Not File.Exists(icon_path) = True Then
                        icon_path = UI.returnDefaultIcon()
                    End If
                End If


                ' The icon is loaded at the list's 16x16 size so the bitmap matches ImageSize.
                ' Using disposes the Icon, while the bitmap made from it is kept in the list.
                Using ico As New Icon(icon_path, ImageListTree.ImageSize)
                    img = ico.ToBitmap
                End Using
                ImageListTree.Images.Add(img)
            Catch ex As Exception
                DisplayError(ex, "")
            End Try
        Next

        TreeViewRS.ImageList = ImageListTree
        TreeViewSegment.ImageList = ImageListTree
        If oldImageList IsNot Nothing AndAlso oldImageList IsNot ImageListTree Then
            oldImageList.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' When a column is auto-sorted, the sort indicators on every column of the active sheet are
    ''' cleared and hidden.
    ''' </summary>
    Private Sub WatchListFPSColumnSort(sender As Object, e As AutoSortingColumnEventArgs) Handles fpsSegmentsAndAssets.AutoSortingColumn
        Try
            For Each col As Column In fpsSegmentsAndAssets.ActiveSheet.Columns
                col.SortIndicator = 0
                col.ShowSortIndicator = False
            Next
        Catch ex As Exception
            DisplayError(ex, "")
        End Try

    End Sub

End Class

End Namespace
