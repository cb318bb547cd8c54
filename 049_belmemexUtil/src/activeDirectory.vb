Imports System.DirectoryServices.AccountManagement

Namespace belmemex.util

    ''' <summary>
    ''' Accounts of the computer's Windows domain (Active Directory). Where no domain answers, no user is found.
    ''' </summary>
    Public Class activeDirectory

        ''' <summary>True when the domain knows the logon.</summary>
        Public Shared Function doesUserExist(ByVal logon As String) As Boolean
            Dim user_guid As String = ""
            Return findUser(logon, user_guid)
        End Function

        ''' <summary>True when the domain knows the logon; user_guid then is its Guid.</summary>
        Public Shared Function findUser(ByVal logon As String, ByRef user_guid As String) As Boolean
            Try
                Using context As New PrincipalContext(ContextType.Domain)
                    Using user As UserPrincipal = UserPrincipal.FindByIdentity(context, logon)
                        If user Is Nothing OrElse Not user.Guid.HasValue Then Return False
                        user_guid = user.Guid.Value.ToString
                        Return True
                    End Using
                End Using
            Catch ex As Exception
                Debug.WriteLine("activeDirectory.findUser: no domain: " & ex.Message)
                Return False
            End Try
        End Function

    End Class

End Namespace
