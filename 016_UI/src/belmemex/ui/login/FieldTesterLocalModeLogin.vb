' Login strategy for the field tester local mode. InitializeGui shows the name, server, mode,
' language and analyst fields and points the dialog at the local server. Login accepts the user
' only when the local database is attached, reachable and holds at least one asset.
Imports belmemex.util

Namespace belmemex.ui.login
Public Class FieldTesterLocalModeLogin
    Implements IAppModeLogin

    Public ReadOnly Property AppModeName() As String Implements IAppModeLogin.AppModeName
        Get
            Return MultiLang.Translate("Field Tester Local")
        End Get
    End Property

    Public ReadOnly Property WindowHeight() As Integer Implements belmemex.ui.login.IAppModeLogin.WindowHeight
        Get
            ' 340 is the tallest height among the five login modes here; the others are 325, 300,
            ' 300 and 265.
            Return 340
        End Get
    End Property

    Public Sub InitializeGui(ByRef login_form As LoginDialog) Implements IAppModeLogin.InitializeGui
        login_form.DisplayLoginName(True)
        login_form.DisplaySite(False)
        login_form.DisplayServer(True)
        login_form.DisplayLoginMode(True)
        login_form.DisplayLanguageSelection(True)
        login_form.DisplayDisplayMode(False)
        login_form.DisplayAnalystMode(True)
        ' AppMode is this class's own property, so this passes FieldTesterLocal.
        login_form.SetLocalServerLogin(AppMode)

        login_form.tboxPassword.Select()
    End Sub

    Public Function Login(ByRef login_form As LoginDialog) As Boolean Implements IAppModeLogin.Login
        Dim can_login As Boolean = False
        ' can_login stays False when the database is not attached, so no connection is attempted.
        If login_form.isFTLocalDBAttached(False) Then
            can_login = login_form.CanConnectToLocal()
        End If

        If can_login Then
            login_form.SetConnectionToLocal()
        Else
            Return False
        End If


        ' The asset check runs only after the connection has been switched to local.
        If login_form.DoesLocalDatabaseHaveAssets Then
            Return True
        Else
            MessageBox.Show(MultiLang.TranslateFormat("There were no assets found on the local database.{0}{0}Please log in to the 'Field Tester Network' and downsync at least 1 asset{0}before trying to log in to the 'Field Tester Local' database.", Environment.NewLine),
                            MultiLang.Translate("No Assets Found"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
    End Function

    Public ReadOnly Property AppMode() As AppMode Implements belmemex.ui.login.IAppModeLogin.AppMode
        Get
            Return AppMode.FieldTesterLocal
        End Get
    End Property
End Class
End Namespace
