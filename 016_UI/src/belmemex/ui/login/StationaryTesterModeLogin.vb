' Login strategy for the workstation mode. InitializeGui shows the display mode box, offers the
' Basic mode only to users with advanced test access, and restores the last used display mode.
' Login saves that choice before connecting over the network.
Imports belmemex.util

Namespace belmemex.ui.login
Public Class StationaryTesterModeLogin
    Implements IAppModeLogin

    Public ReadOnly Property AppModeName() As String Implements IAppModeLogin.AppModeName
        Get
            Return MultiLang.Translate("Workstation")
        End Get
    End Property

    Public ReadOnly Property WindowHeight() As Integer Implements belmemex.ui.login.IAppModeLogin.WindowHeight
        Get
            Return 325
        End Get
    End Property

    Public Sub InitializeGui(ByRef login_form As LoginDialog) Implements IAppModeLogin.InitializeGui
        login_form.DisplayLoginName(True)
        login_form.DisplayPasswordBox(True)
        login_form.DisplaySite(False)
        login_form.DisplayServer(True)
        login_form.DisplayLoginMode(True)
        login_form.DisplayLanguageSelection(True)
        login_form.DisplayDisplayMode(True)
        login_form.DisplayAnalystMode(False)
        login_form.DisplayAuthenticationMode(False)

        ' Display either the basic mode or advanced mode, depending
        ' On what ever they have the component_id rights for
        Dim has_advanced As Boolean = login_form.CheckComponentAccess(ComponentId.TESTS_ADVANCED)
        ' The item added is Basic, tagged DisplayMode.Basic, so only users with TESTS_ADVANCED
        ' access can pick it.
        If has_advanced Then
            Dim advanced_gui_item As New GuiItem(MultiLang.Translate("Basic"), DisplayMode.Basic)
            login_form.DisplayModeCombobox.Items.Add(advanced_gui_item)
        End If

        ' Check if the user was logged in the last time or was using a different appmode
        Dim lastDisplayMode As Integer = DisplayMode.Advanced
        Try
            If Not String.IsNullOrEmpty(My.Settings.LastLoginDisplayMode) Then
                lastDisplayMode = My.Settings.LastLoginDisplayMode
            Else
                If Not String.IsNullOrEmpty(login_form.LastSelectedDisplayMode()) Then
                    lastDisplayMode = CInt(login_form.LastSelectedDisplayMode())
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        ' Default to the advanced mode
        For Each item As GuiItem In login_form.DisplayModeCombobox.Items
            ' The first item whose tag equals the remembered mode is selected, and Return skips
            ' the fallback below.
            If item.Tag = lastDisplayMode Then
                login_form.DisplayModeCombobox.SelectedItem = item
                Return
            End If
        Next
        ' Choose the first item, which has to be "Advanced" at this point
        login_form.DisplayModeCombobox.SelectedIndex = 0
        ' This is reached when no tag matches, for example when a remembered Basic belongs to a
        ' user who now lacks advanced access, since that item was never added.
        login_form.DisplayModeCombobox.SelectedItem = login_form.DisplayModeCombobox.Items(0)
    End Sub

    Public Function Login(ByRef login_form As LoginDialog) As Boolean Implements IAppModeLogin.Login
        ' The display mode is saved before the connection attempt, so it is kept even when the
        ' network cannot be reached.
        login_form.SaveSelectedDisplayMode()

        If login_form.CanConnectToNetwork Then

            login_form.SetConnectionToNetwork()
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property AppMode() As AppMode Implements belmemex.ui.login.IAppModeLogin.AppMode
        Get
            Return AppMode.StationaryTester
        End Get
    End Property
End Class
End Namespace
