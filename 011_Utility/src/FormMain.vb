' Hosts the application's main window, which swaps child screens into PanelChild and surrounds
' them with back, main and exit buttons. A caller constructs the form and then calls
' formInitialize. That call stores the paths, connection tokens and default SQL password, reads
' the application mode from the settings XML, and shows a FormStartup screen. The active screen is
' held late-bound in currentForm, so every screen placed there must expose Back and CloseForm. The
' main and exit buttons do nothing while inProcess is true.
Imports System.IO
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports belmemex.util

Public Class FormMain
    Public currentForm As Object
    Public StartUpPath As String
    Public MyPath As String
    Public dssFullPath As String
    Public dbcFullPath As String
    Public defaultSQLPassword As String
    Public applicationMode As AppMode
    Public localConnectToken As ConnectionToken
    Public netConnectToken As ConnectionToken

    ''' <summary>
    ''' When true, clicks on the exit and main buttons are ignored; within this class only the
    ''' constructor sets it, to False.
    ''' </summary>
    Public inProcess As Boolean

    Public Sub New()
        inProcess = False
#If DEBUG Then
        System.Diagnostics.Debug.WriteLine("b4 InitializeComponent")
#End If
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
#If DEBUG Then
        System.Diagnostics.Debug.WriteLine("after InitializeComponent")
#End If

    End Sub

    Public Sub formInitialize(ByVal dss_full_path _
                              As String, ByVal dbc_full_path As String, ByVal local_connect_token As ConnectionToken, ByVal net_connect_token As ConnectionToken, default_sql_password As String)
        Dim formStartup As FormStartup
        Dim cmds() As String

        dbcFullPath = dbc_full_path
        localConnectToken = local_connect_token
        netConnectToken = net_connect_token
        defaultSQLPassword = default_sql_password
        dssFullPath = dss_full_path

        Me.CenterToScreen()

        ' The mode is read from the first row's "mode" column of an "appmode" table. If the file
        ' is missing or unreadable, or lacks that table, the exception is discarded and
        ' applicationMode keeps its default value.
        Try
            Dim ds As New DataSet
            ds = General.getEncodedXMLFileWithUnknownEncoding(dss_full_path)
            If ds IsNot Nothing Then
                If ds.Tables.Contains("appmode") Then
                    applicationMode = CType(CInt(ds.Tables("appmode").Rows(0).Item("mode")), AppMode)
                End If
            End If
        Catch ex As Exception
        End Try

        ' Only the screen's PanelChild is shown, moved into this form's PanelChild; MyParent and
        ' MainForm are assigned before its formInitialize runs.
        formStartup = New FormStartup
        formStartup.MyParent = Me
        formStartup.MainForm = Me
        formStartup.formInitialize()
        currentForm = formStartup
        Me.PanelChild.Controls.Clear()
        Me.PanelChild.Controls.Add(formStartup.PanelChild)

        cmds = Environment.GetCommandLineArgs()
        ' If the first argument is "-init" (trimmed, any case), a named value is removed from the
        ' machine-wide Run registry key. The key is opened writable, and a missing key or value
        ' raises an exception that is discarded.
        If cmds.Length > 1 Then
            If cmds(1).ToLower.Trim = "-init" Then
                Try
                    Using regKey2 As RegistryKey = Registry.LocalMachine.OpenSubKey("Software" + Path.DirectorySeparatorChar + "Microsoft" + Path.DirectorySeparatorChar + "Windows" + Path.DirectorySeparatorChar + "CurrentVersion" + Path.DirectorySeparatorChar + "Run", True)
                        regKey2.DeleteValue("BelmeMex Utilities SetUp", True)
                        regKey2.Close()
                    End Using
                Catch ex As Exception
                End Try
            End If
        End If

        MyPath = Application.StartupPath
        ' StartUpPath is the parent of the executable's folder; for example, "C:\Apps\Util\bin"
        ' gives "C:\Apps\Util".
        StartUpPath = MyPath.Substring(0, MyPath.LastIndexOf(Path.DirectorySeparatorChar))
    End Sub

    Private Sub pbBack_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles backBtn.MouseEnter, exitBtn.MouseEnter, mainBtn.MouseEnter
        Me.Cursor = System.Windows.Forms.Cursors.Hand
    End Sub

    Private Sub pbBack_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles backBtn.MouseLeave, exitBtn.MouseLeave, mainBtn.MouseLeave
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub pbBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles backBtn.Click
        Try
            ' Delegates to the active screen, and any exception it throws is shown in a message
            ' box instead of propagating.
            currentForm.Back()
        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK)
        End Try
    End Sub


    Private Sub pbExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles exitBtn.Click
        If Not inProcess Then
            ' The child panel is detached and the screen closed first, then DoEvents lets pending
            ' messages be handled, and only then is this form closed.
            PanelChild.Controls.Clear()
            currentForm.CloseForm()
            Application.DoEvents()
            Me.Close()
            MyBase.Dispose()
        End If
    End Sub

    Private Sub pdMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mainBtn.Click
        If Not inProcess Then
            ' The new screen is built and initialized before the old screen's CloseForm runs;
            ' unlike at startup, its button flow is set left to right.
            Dim formStartup As New FormStartup
            formStartup.MyParent = Me
            formStartup.MainForm = Me
            formStartup.formInitialize()
            formStartup.FlowLayoutPanel1.FlowDirection = FlowDirection.LeftToRight
            currentForm.CloseForm()
            currentForm = formStartup
            PanelChild.Controls.Clear()
            PanelChild.Controls.Add(formStartup.PanelChild)
        End If
    End Sub

    ''' <summary>
    ''' Performs the same screen swap as the main button, but without the inProcess check or the
    ''' flow-direction change.
    ''' </summary>
    Private Sub callMain()
        Dim formStartup As New FormStartup
        formStartup.MyParent = Me
        formStartup.MainForm = Me
        formStartup.formInitialize()
        currentForm.CloseForm()
        currentForm = formStartup
        PanelChild.Controls.Clear()
        PanelChild.Controls.Add(formStartup.PanelChild)
    End Sub

End Class
