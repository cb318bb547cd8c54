Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Windows.Forms
Imports System.ServiceProcess

Imports eacMangement
Imports KeyDecoding
Imports KeyCommon
Imports System.Text

Imports System.Threading
Imports updater

''' <summary>
''' Main installer window: it waits for background pre-install checks, then runs the clean-install
''' or update steps for the mode they choose.
''' </summary>
Public Class ObroTo

    Inherits System.Windows.Forms.Form

    Private Enum installationType
        fullInstallation
        fullUpdate
        componentInstallation
        componentUpdate
    End Enum

    ''' <summary>
    ''' The values are set explicitly and are not in declaration order, so anything that stores or
    ''' compares these as integers depends on the numbers, not on their position.
    ''' </summary>
    Enum appModeSelected
        standAlone = 1
        fieldTester = 2
        stationaryTester = 6
        desktop = 4
    End Enum

    Public _licenseKeyInfo As MCEGoldKeyInfo
    Public _eacAlias As String
    Public _eacUUID As System.Guid
    Public _eacEnterpriseID As String
    Public _appInfo As New applicationInfo
    Public _appInfoFromReg As New appInfoFromRegistry
    Public _dbcInfo As New dbcInfoClass
    Public _appinstallationMode As InstallationModeDecider.installationMode
    Public currentForm As Object
    Public _updatePreReqPath As String = Path.Combine(Application.StartupPath, "updatePreReq.rif")
    Public _mode As Integer

    ''' <summary>
    ''' Starts at -1, which matches no appModeSelected value.
    ''' </summary>
    Public _appMode As Integer = -1
    Public _virtualDirectoryName As String
    Public _isWebServiceInstall As Boolean = False
    Public _rebootNow As Boolean = True
    Public _isStandAlonePreviewInstall As Boolean = False
    Public _coName As String
    Public _licenseKey As String
    Public _lockoutCompName As String
    Public _pageName As String = "License Agreement"
    Public _updateComplete As Boolean
    Public _specialPSeriesVistaInstall As Boolean
    Public _compsToBypass As ArrayList
    Public _fileMoveStarted As Boolean = False
    Public _fileMoveFinished As Boolean = False
    Private _t As Threading.Thread
    Private _nextPage As Integer = 1
    Private _pause As Boolean = False
    Public _cancel As Boolean = False
    Public loaderAnim As New LoaderAnimation
    Public Property pause()
        Get
            Return _pause
        End Get
        Set(value)
            _pause = value
        End Set
    End Property

    Public Property cancel()
        Get
            Return _cancel
        End Get
        Set(value)
            _cancel = value
        End Set
    End Property
    '''<summary>
    ''' closes all thread before the form closes
    ''' </summary>
    Private Sub closeAll(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a thread that is still running is aborted; with no thread there is nothing to stop.
        If _t IsNot Nothing Then
            If _t.IsAlive Then
                _t.Abort()
            End If
        Else
            Exit Sub
        End If
    End Sub

    '''<summary>
    ''' change cursor shape when mouse enters a button
    ''' </summary>
    Private Sub buttonEnter(sender As Object, e As System.EventArgs)
        Me.Cursor = Cursors.Hand
    End Sub

    '''<summary>
    ''' change cursor shape when mouse leaves a button
    ''' </summary>
    Private Sub buttonLeave(sender As Object, e As System.EventArgs)
        Me.Cursor = Cursors.Default
    End Sub


    '''<summary>
    ''' constructor
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        CenterToScreen()
    End Sub

    ''' <summary>
    ''' Adds event handlers created for controls.
    ''' NOTE: These handlers are created dynamically and, since not controls do not exist at design time, must be created at run
    ''' </summary>
    Private Sub addHandlers()
        AddHandler cancelPB.MouseEnter, AddressOf Me.buttonEnter
        AddHandler cancelPB.MouseLeave, AddressOf Me.buttonLeave
        AddHandler nextPB.MouseEnter, AddressOf Me.buttonEnter
        AddHandler nextPB.MouseLeave, AddressOf Me.buttonLeave
    End Sub

    ''' <summary>
    ''' Opens an inservice set file and determines if it is a web service install or not
    ''' </summary>
    ''' <param name="appInfo">Information about the application to be installed.</param>
    ''' <returns>True if it is a web service install, false if it is not.</returns>
    Private Function isWebServiceInstall(appInfo As applicationInfo) As Boolean

        Dim isnDataSet As New DataSet
        Dim isWebService As Boolean = False

        updater.encoder.getEncodedXMLFile(appInfo.isnPath, isnDataSet)

        ' Without a web_service_install table this is not a web service install; only the first
        ' row's is_checked is read.
        If isnDataSet.Tables.Contains("web_service_install") = True Then
            If isnDataSet.Tables("web_service_install").Rows(0).Item("is_checked") = True Then
                isWebService = True
            End If
        End If

        Return isWebService

    End Function


    ''' <summary>
    ''' Each load step feeds the next: the registry lookup needs the package info, and the install
    ''' path needs the registry info, so keep this order.
    ''' </summary>
    Private Sub ObroTo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim myUpdates As New updater.installations
        Dim infoLoader As New AppInfoLoader
        Dim isnPath As String = Path.Combine(Application.StartupPath, "setup.isn")


        'load information about the application to be installed.
        Try
            Me._appInfo = infoLoader.loadAppInfoFromInstallerIsn(isnPath)
            Me._appInfoFromReg = infoLoader.loadAppInfoFromRegistry(Me._appInfo)
            Me._appInfo.appPath = infoLoader.loadBelmemexPath(Me._appInfoFromReg)
            Me._appInfo.userSelectedInstallationDirectory = Me._appInfoFromReg.userSelectedInstallationDirectory
            Dim appStarter As AppStart = New AppStart(Me)

            ' Shown before the worker starts so it is on screen while the checks run.
            loaderAnim.Show()

            'initialize the BackGroundWorker
            AppPreProcessingWorker.WorkerSupportsCancellation = True
            AppPreProcessingWorker.RunWorkerAsync()

            'wait for the thread to finish (the worker isBusy until it completes
            While AppPreProcessingWorker.IsBusy
                Application.DoEvents()
            End While

        Catch ex As Exception
            ' Any load failure is shown to the user and Load returns, so the window still opens.
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the UI thread once pre-processing has finished, so controls can be changed directly.
    ''' </summary>
    Private Sub runInstaller()
        AddHandler closePB.MouseEnter, AddressOf Me.buttonEnter
        AddHandler closePB.MouseLeave, AddressOf Me.buttonLeave
        _specialPSeriesVistaInstall = False
        Dim myUpdates As updater.installations
        Dim applicationInstallationName As String = Me.getApplicationInstallationName

        'run appropriate setup form based on installation mode set by pre-setup logic
        myUpdates = New updater.installations

        'set _isWebServiceInstall to the proper value
        _isWebServiceInstall = isWebServiceInstall(Me._appInfo)

        ' A clean or component installation runs the installation pages; an update of an installed copy or component the update page.
        Select Case _appinstallationMode
            Case InstallationModeDecider.installationMode.cleanInstall, InstallationModeDecider.installationMode.compInstallation, InstallationModeDecider.installationMode.belmemexEyeInstall

                ' A clean install has no Close button; the title shows the current page, "License
                ' Agreement" at first.
                Me.closePB.Visible = False
                Me.Text = applicationInstallationName & " Installation - " & Me._pageName
                Dim cleanInstaller As New CleanInstallationExecutor
                cleanInstaller.MainForm = Me
                cleanInstaller.appInfo = Me._appInfo
                cleanInstaller.runCleanInstallLogic()

            Case InstallationModeDecider.installationMode.installationUpdate, InstallationModeDecider.installationMode.compUpdate
                Dim myUpdate As New UpdateInstallationExecutor
                myUpdate.MainForm = Me
                myUpdate.runInstallationUpdateLogic(Me._appInfo, Me._appInfoFromReg)

                ' The update logic runs first, then Next and Cancel are hidden and Close takes
                ' over Cancel's place at the right edge.
                Me.nextPB.Visible = False
                Me.cancelPB.Visible = False
                Me.closePB.Location = Me.cancelPB.Location
                Me.Text = applicationInstallationName & " Installation - Update"
                _rebootNow = False
                _cancel = True
        End Select


    End Sub



    ''' <summary>
    ''' Begins execution per-requisites to installing the application (copying reg files, scanning for previous installations, creating text files, etc).
    ''' </summary>
    ''' <param name="sender">"Source" that raises the event.</param>
    ''' <param name="e">Contains information about the event.</param>
    Private Sub AppPreProcessingWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles AppPreProcessingWorker.DoWork
        ' Runs on the worker thread; the installation mode is read only after pre-processing
        ' finishes.
        Dim appStarter As AppStart = New AppStart(Me)
        appStarter.ProcessPreAppInfoAndRequirements()
        If Me._appinstallationMode = InstallationModeDecider.installationMode.belmemexEyeInstall Then
            AppPreProcessingWorker.CancelAsync()
            e.Cancel = True
            ' The form belongs to the UI thread, so closing it goes through Invoke; this relies on
            ' the DoEvents loop in Load to run the call.
            Me.Invoke(Sub() Me.Close())
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Retrieves the intended installation utility path from _appInfo
    ''' </summary>
    ''' <returns>String containing the intended installation utility path.</returns>
    Public Function getIntendedInstallationUtilityPath() As String
        Return Me._appInfo.getIntendedInstallationUtilityPath()
    End Function

    ''' <summary>
    ''' Retrieves the intended installation path from _appInfo
    ''' </summary>
    ''' <returns>String containing the intended installation path.</returns>
    Public Function getIntendedInstallationPath() As String
        Return Me._appInfo.getIntendedInstallationPath()
    End Function

    ''' <summary>
    ''' retrieves _appinfo.appInstallationName
    ''' </summary>
    ''' <returns>String containing appinfo.appInstallationName"></returns>
    Public Function getApplicationInstallationName() As String
        Return Me._appInfo.getApplicationInstallationName()
    End Function

    ''' <summary>
    ''' Retrieves _appinfo.appInstallationVersion
    ''' </summary>
    Public Function getApplicationInstallationVersion() As String
        Return Me._appInfo.getApplicationInstallationVersion
    End Function

    ''' <summary>
    ''' runs when the pre-processing worker has completed.
    ''' </summary>
    ''' <param name="sender">"Source" that raises the event.</param>
    ''' <param name="e">Contains information about the event.</param>
    Private Sub AppPreProcessingWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles AppPreProcessingWorker.RunWorkerCompleted
        'load the required setup dialogs and logic
        Me.loaderAnim.Close()

        If e.Cancelled Then
            Exit Sub
        End If

        runInstaller()


    End Sub

    Private Sub closePB_Click(sender As Object, e As EventArgs) Handles closePB.Click

    End Sub

    Private Sub cancelPB_Click(sender As Object, e As EventArgs) Handles cancelPB.Click

    End Sub


End Class
