' Each show method either brings an already open window to the front or builds a new one, shows it
' and registers it with the UI's open-form list. When building fails, the method clears the stored
' reference so the next call starts fresh. Window references live either in the shared clsFormRef
' slots, which other forms also read, or in this object's private fields. The MTap dialogs are
' modal and are not tracked.
Imports belmemex.util

Namespace belmemex.assetmanager
''' <summary>
''' Opens the component's own windows for AssetInterface: each one once, brought to the front when
''' it is already open (clsFormRef holds the open ones), as a child of the main window.
''' </summary>
Friend Class FormDisplayer

    ''' <summary>
    ''' Shared lookup objects (UI, data object, location, active selection) passed on to every
    ''' window built here.
    ''' </summary>
    Private _refs As ReferenceObjects
    Private _consolidatedView As ConsolidatedViewController
    Private _eacManager As FormEACSiteManager
    Private _historian As FormHistorian
    Private _eamLiveStatus As FormEAC_EAMTestSchedulesStatus

    Public Sub New(ByRef reference_objects As ReferenceObjects)
        _refs = reference_objects
    End Sub

    ''' <summary>
    ''' The disposed check matters because closing a form disposes it while the stored reference
    ''' remains.
    ''' </summary>
    Private Shared Function IsOpen(form As Form) As Boolean
        Return form IsNot Nothing AndAlso Not form.IsDisposed
    End Function

    Private Sub Register(form As Form, title As String)
        ' The form's hash code is the key, with the translated title as the caption.
        _refs.UI.openFormData.addForm(form.GetHashCode, MultiLang.Translate(title), form)
    End Sub

    Public Sub SiteNavigator(Optional ByVal is_initial_start As Boolean = False)
        If IsOpen(clsFormRef.FormSiteNavigator) Then
            clsFormRef.FormSiteNavigator.BringToFront()
            Exit Sub
        End If
        Try
            Dim frm As New FormSiteNavigator(_refs)
            ' The slot is filled before init so the catch block can clear it if init or Show
            ' fails.
            clsFormRef.FormSiteNavigator = frm
            frm.init(is_initial_start)
            frm.Show()
            Register(frm, "Site Navigator")
        Catch ex As Exception
            clsFormRef.FormSiteNavigator = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>The windows the component opens when the program starts: the site navigator.</summary>
    Public Sub DefaultStartupForms()
        SiteNavigator(True)
    End Sub

    ''' <summary>
    ''' Unlike the other windows, an open one is re-initialized on each call, so it follows the
    ''' currently active site.
    ''' </summary>
    Public Sub SiteCondition(Optional ByVal is_tree_loading As Boolean = False)
        Try
            Dim frm As FormSiteCondition = clsFormRef.SiteCondition
            Dim is_new As Boolean = Not IsOpen(frm)
            If is_new Then
                frm = New FormSiteCondition()
                frm.setUiRef(_refs.UI)
                frm.setpdoRef(_refs.Pdo)
                _refs.UI.AddForm(frm)
                clsFormRef.SiteCondition = frm
            End If
            Dim active_site = _refs.ActiveSelection.site
            frm.site_code = active_site.site_code
            frm.setSiteName = active_site.site_name
            ' Runs for both new and reused windows; only a new one is shown and registered.
            frm.FormInitialize()
            If is_new Then
                frm.Show()
                Register(frm, "Site Condition")
            Else
                frm.BringToFront()
            End If
        Catch ex As Exception
            clsFormRef.SiteCondition = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub WatchList(Optional ByVal is_initial_start As Boolean = False)
        If IsOpen(clsFormRef.FormWatchList) Then
            clsFormRef.FormWatchList.BringToFront()
            Exit Sub
        End If
        Try
            Dim frm As New FormWatchList(_refs)
            clsFormRef.FormWatchList = frm
            frm.setLocation = _refs.Location
            frm.formInitialize(False, is_initial_start)
            frm.Show()
            Register(frm, "Watch List")
        Catch ex As Exception
            clsFormRef.FormWatchList = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub WatchListLocal(Optional ByVal is_initial_start As Boolean = False)
        ' This uses the same slot as WatchList, so while either kind is open the other kind is not
        ' created.
        If IsOpen(clsFormRef.FormWatchList) Then
            clsFormRef.FormWatchList.BringToFront()
            Exit Sub
        End If
        Try
            Dim frm As New FormWatchListLocal(_refs)
            clsFormRef.FormWatchList = frm
            frm.setLocation = _refs.Location
            frm.formInitialize(is_initial_start)
            frm.Show()
            Register(frm, "Watch List")
        Catch ex As Exception
            clsFormRef.FormWatchList = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' With no dataset, the existing controller refreshes using error_code. A dataset replaces the
    ''' controller with a new one.
    ''' </summary>
    Public Sub ConsolidatedView(Optional ByVal summary_list_dataset As DataSet = Nothing, Optional ByVal error_code As Integer = -1)
        Try
            If _consolidatedView IsNot Nothing Then
                Try
                    If summary_list_dataset Is Nothing Then
                        _consolidatedView.PerformActiveSelectionRefresh(error_code)
                    Else
                        _consolidatedView = New ConsolidatedViewController(_refs, summary_list_dataset, error_code)
                    End If
                    _consolidatedView.Show()
                    Exit Sub
                Catch ex As ObjectDisposedException
                    ' The window was closed: a new one is opened below.
                End Try
            End If
            _consolidatedView = New ConsolidatedViewController(_refs, summary_list_dataset, error_code)
            _consolidatedView.Show()
        Catch ex As Exception
            _consolidatedView = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub MTapConfiguration()
        Try
            Dim links As ZenroLin.belmemex.mtap.IMtapLinkDataStore = New ZenroLin.belmemex.mtap.MtapLinkDbInterface(_refs)
            ' The same link object serves as both of the controller's data-store arguments.
            Dim controller As New ZenroLin.belmemex.mtap.MtapConfigurationController(_refs, links, links)
            Dim frm As New belmemex.mtap.MtapConfiguration(_refs, controller, False)
            frm.ShowDialog()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub ManualMtapOverride()
        Try
            Dim frm As New Global.AssetManager.ManualMtapOverride(_refs)
            frm.ShowDialog()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub showEACManager()
        If IsOpen(_eacManager) Then
            _eacManager.BringToFront()
            Exit Sub
        End If
        Try
            _eacManager = New FormEACSiteManager(_refs)
            ' Kept in both places; the open check above reads only the private field.
            clsFormRef.FormEACSiteManager = _eacManager
            _eacManager.Show()
            Register(_eacManager, "Controller Dashboard")
        Catch ex As Exception
            _eacManager = Nothing
            clsFormRef.FormEACSiteManager = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub showHistorian()
        If IsOpen(_historian) Then
            _historian.BringToFront()
            Exit Sub
        End If
        Try
            _historian = New FormHistorian(_refs)
            ' Added to the UI's forms in the same way as the site condition window.
            _refs.UI.AddForm(_historian)
            _historian.Show()
            Register(_historian, "Historian")
        Catch ex As Exception
            _historian = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub showEAMLiveStatus()
        If IsOpen(_eamLiveStatus) Then
            _eamLiveStatus.BringToFront()
            Exit Sub
        End If
        Try
            _eamLiveStatus = New FormEAC_EAMTestSchedulesStatus(_refs)
            ' The window is initialized and loads all live statuses before it is shown.
            _eamLiveStatus.init(True)
            _eamLiveStatus.getAllLiveEAMStatus()
            _eamLiveStatus.Show()
            Register(_eamLiveStatus, "PdMAEYE Live Status")
        Catch ex As Exception
            _eamLiveStatus = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub
End Class
End Namespace
