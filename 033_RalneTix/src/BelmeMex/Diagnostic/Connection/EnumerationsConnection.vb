' Defines two sets of statuses: the result of locating a server on the network, and the result of
' trying to log in to a database.
Option Explicit On
Option Strict On

Namespace BelmeMex.Diagnostic.Connection

    Public Enum ServerAccessStatus

        ServerLocated
        NetworkAddressNotFound
        UnresolvedError

    End Enum

    Public Enum DatabaseAccessStatus

        NetworkAddressNotFound
        InvalidDatabase
        LoginFailed
        ConnectionRefused
        SqlError
        LoginSuccessful
        LoginFailedForTrustedConnection

    End Enum

End Namespace
