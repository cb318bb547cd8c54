' Login strategy for stand-alone mode. The account is fixed to Administrator, the name and
' password boxes are hidden, and the site field is shown. Login simply switches to the local
' connection when it can be reached.
Imports belmemex.util

Namespace belmemex.ui.login
Public Class StandAloneModeLogin
    Implements IAppModeLogin

    Public ReadOnly Property AppModeName() As String Implements IAppModeLogin.AppModeName
        Get
            Return MultiLang.Translate("Stand Alone")
        End Get
    End Property

    Public ReadOnly Property WindowHeight() As Integer Implements belmemex.ui.login.IAppModeLogin.WindowHeight
        Get
            Return 265
        End Get
    End Property

    Public Sub InitializeGui(ByRef login_form As LoginDialog) Implements IAppModeLogin.InitializeGui
        ' The name is set before the boxes are hidden, so the login still carries an account name
        ' even though the user never sees it.
        login_form.LoginName = "Administrator"
        login_form.SetLocalServerLogin(AppMode)
        login_form.DisplayLoginName(False)
        login_form.DisplayPasswordBox(False)
        login_form.DisplaySite(True)
        login_form.DisplayServer(False)
        login_form.DisplayLoginMode(True)
        login_form.DisplayLanguageSelection(True)
        login_form.DisplayDisplayMode(False)
        login_form.DisplayAnalystMode(True)
        login_form.DisplayAuthenticationMode(False)
        ' With no text fields to fill, focus goes straight to the OK button, so pressing Enter
        ' logs in.
        login_form.okButton.Select()

    End Sub

    Public Function Login(ByRef login_form As LoginDialog) As Boolean Implements IAppModeLogin.Login
        If login_form.CanConnectToLocal() Then
            login_form.SetConnectionToLocal()
            Return True
        Else
            Return False
        End If

    End Function

    Public ReadOnly Property AppMode() As AppMode Implements belmemex.ui.login.IAppModeLogin.AppMode
        Get
            Return AppMode.StandAlone
        End Get
    End Property


End Class
End Namespace
