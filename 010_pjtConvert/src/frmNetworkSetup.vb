' Collects SQL Server login details and conversion options, tries to connect, and exposes the
' results through read-only properties for the caller to read after the form closes. OK closes the
' form only after a successful connection; a confirmed cancel sets the cancelled flag instead.
Imports System.Data.SqlClient
Imports belmemex.util

Public Class frmNetworkSetup
    ''' Private variables
    Private _connectToken As ConnectionToken
    Private _sqlConnection As SqlConnection
    Private _isNewConversion As Boolean = True
    Private _fillRefTbl As Boolean = False
    Private _cancelled As Boolean = False

    ''' <summary>
    ''' Public variables
    ''' </summary>
    Public ReadOnly Property cancelled As Boolean
        Get
            Return _cancelled
        End Get
    End Property
    Public ReadOnly Property connectToken As ConnectionToken
        Get
            Return _connectToken
        End Get
    End Property

    Public ReadOnly Property sqlConnect As SqlConnection
        Get
            Return _sqlConnection
        End Get
    End Property

    Public ReadOnly Property isNewConversion As Boolean
        Get
            Return _isNewConversion
        End Get
    End Property

    Public ReadOnly Property fillRefTbl As Boolean
        Get
            Return _fillRefTbl
        End Get
    End Property

    Public Sub formInitialize()
        Me.CenterToScreen()
    End Sub

    ''Private event
    Private Sub okBtn_Click(sender As Object, e As EventArgs) Handles okBtn.Click
        Dim conv As New clsconvert()
        Dim success As Boolean
        ' These flags and the token are overwritten on every OK click, even when the connection
        ' then fails.
        _fillRefTbl = chkRefTables.Checked
        _isNewConversion = optNew.Checked

        ' Builds a SQL Server token with the fixed port 1433 from the four text boxes.
        _connectToken = New ConnectionToken(ConnectionToken.connectionType.sqlServer, Me.txtUsername.Text, Me.txtPassword.Text, Me.txtServer.Text, Me.txtDB.Text, True, "1433", "", ConnectionToken.security_mode.none, Nothing, Nothing, 1, 15)

        success = conv.MakeConnection(_connectToken.GetSqlAuthenticationConnectionString(), _sqlConnection)

        ' On failure the form stays open so the user can correct the details and retry.
        If Not success Then
        Else
            Me.Close()
        End If

    End Sub

    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click

        If MessageBox.Show("Are you cure you want to cancel the setup?", "Cancel setup", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Lets the caller tell a cancel apart from a successful close.
            _cancelled = True
            Me.Close()
        End If

    End Sub

End Class
