''' <summary>
''' The login dialog's server sign-in: the sign-in method
''' of the chosen server and the sign-in over the web services.
''' </summary>
Partial Public Class LoginDialog

    ''' <summary>
    ''' The sign-in method (0 own account, 1 Windows, 2 OAuth) the chosen database asks for in its
    ''' db_info login_method; the local database in Local mode. Any failure gives 0, own account.
    ''' </summary>
    Private Function getLogInAuthenticationMethod() As Integer
        If _appMode = AppMode.Local Then
            Return getLogInAuthenticationModeFromLocalDBInfo()
        End If
        Try
            If _sConnectTokenHolder Is Nothing OrElse _localPDO Is Nothing Then Return 0
            _localPDO.connecttoken = _sConnectTokenHolder
            Return getServerLoginAuthenticationMode(_localPDO.getDBInfo())
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Signs in through the web services of the chosen server: the dialog then goes on with that
    ''' connection, as a network sign-in does.
    ''' </summary>
    Private Sub LoginForWebServices()
        _isLoginOk = CanConnectToNetwork()
        If _isLoginOk Then
            SetConnectionToNetwork()
        Else
            MessageBox.Show(MultiLang.Translate("Error Establishing Connection"), MultiLang.Translate("Login"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

End Class
