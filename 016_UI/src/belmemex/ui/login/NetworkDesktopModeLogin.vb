' Login strategy for the network desktop mode. InitializeGui prefills an empty login name. Login
' connects over the network and, once connected, lets the UI run its admin password update with
' the form's login token.
Imports belmemex.util

Namespace belmemex.ui.login
Public Class NetworkDesktopModeLogin
    Implements IAppModeLogin

    Public ReadOnly Property AppModeName() As String Implements IAppModeLogin.AppModeName
        Get
            Return MultiLang.Translate("Network Desktop")
        End Get
    End Property

    Public ReadOnly Property WindowHeight() As Integer Implements belmemex.ui.login.IAppModeLogin.WindowHeight
        Get
            Return 300
        End Get
    End Property

    Public Sub InitializeGui(ByRef login_form As LoginDialog) Implements IAppModeLogin.InitializeGui
        login_form.DisplayLoginName(True)
        login_form.DisplaySite(False)
        login_form.DisplayServer(True)
        login_form.DisplayLoginMode(True)
        login_form.DisplayLanguageSelection(True)
        login_form.DisplayDisplayMode(False)
        login_form.DisplayAnalystMode(False)

        ' Only an empty name box is filled: the saved LastLoginName setting wins, and the form's
        ' last selected name is the fallback. The password box gets focus only in this branch, so
        ' a name already typed leaves focus where it was.
        If String.IsNullOrEmpty(login_form.LoginName()) Then
            If Not String.IsNullOrEmpty(My.Settings.LastLoginName) Then
                login_form.LoginName = My.Settings.LastLoginName
            Else
                login_form.LoginName = login_form.LastSelectedLoginName()
            End If

            login_form.tboxPassword.Select()
        End If
    End Sub

    Public Function Login(ByRef login_form As LoginDialog) As Boolean Implements IAppModeLogin.Login
        Dim can_login, can_go_to_server As Boolean
        ' can_login still holds its default False here, so can_go_to_server starts False and
        ' becomes True only after a successful connection.
        can_go_to_server = can_login

        can_login = login_form.CanConnectToNetwork()
        If can_login Then
            login_form.SetConnectionToNetwork()
            ' The log-in's first meeting with the database: an Administrator without a password (a database made by
            ' pjtConvert's Newdb), whom this log-in refuses, gets the default one.
            login_form.UI.updateAdminPasswordToDefault(login_form.getLoginToken())
            can_go_to_server = True
        Else
            ' print message out already handled in initializeTable( in the loginClass just look
        End If

        Return can_go_to_server


    End Function

    Public ReadOnly Property AppMode() As AppMode Implements belmemex.ui.login.IAppModeLogin.AppMode
        Get
            Return AppMode.NetworkDesktop
        End Get
    End Property
End Class
End Namespace
