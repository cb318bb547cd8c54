' Collects conversion settings from the user. Two radio buttons choose between a new database and
' a conversion, and a stand-alone check box enables the server name and password boxes. OK copies
' the control state into private fields and closes the form. Cancel only raises the cancelled
' flag, so callers should check cancelled before reading the other read-only properties.
' formInitialize syncs the text boxes and clears the flag before an instance is shown again.
Imports belmemex.util
Public Class formConversionInfo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Changes only when OK is clicked with one of the two radio buttons checked; otherwise it
    ''' keeps its previous value.
    ''' </summary>
    Private _conversionType As mGlobal.ConvType
    Private _isCancelled As Boolean = False
    Private _isStandAlone As Boolean
    Private _getNewLocation As Boolean
    Private _serverName As String
    Private _userPassword As String

    Public ReadOnly Property cancelled() As Boolean
        Get
            Return (_isCancelled)
        End Get
    End Property

    Public ReadOnly Property isStandAlone() As Boolean
        Get
            Return (_isStandAlone)
        End Get
    End Property
    Public ReadOnly Property getNewLocation() As Boolean
        Get
            Return (_getNewLocation)
        End Get
    End Property
    Public ReadOnly Property serverName() As String
        Get
            Return (_serverName)
        End Get
    End Property
    Public ReadOnly Property userPassword() As String
        Get
            Return (_userPassword)
        End Get
    End Property

    ''' <summary>
    ''' Returns the enum value converted to its underlying integer.
    ''' </summary>
    Public ReadOnly Property conversionType() As Integer
        Get
            Return (_conversionType)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        CenterToScreen()
    End Sub

    ''' <summary>
    ''' Call this before reusing an instance, because a previous Cancel leaves _isCancelled set to
    ''' True.
    ''' </summary>
    Public Sub formInitialize()
        txtServerName.Enabled = cbStandAlone.Checked
        txtUserPassword.Enabled = cbStandAlone.Checked
        _isCancelled = False
        CenterToScreen()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If rbNewDB.Checked Then
            _conversionType = mGlobal.ConvType.Newdb
        ElseIf rbWinvisConvertdb.Checked Then
            _conversionType = mGlobal.ConvType.WinvisConvertdb
        End If

        _isStandAlone = cbStandAlone.Checked
        ' Both flags read the same check box, so getNewLocation always equals isStandAlone.
        _getNewLocation = cbStandAlone.Checked
        ' The text is copied even when the boxes are disabled, so earlier entries survive after
        ' stand-alone is unticked.
        _serverName = txtServerName.Text
        _userPassword = txtUserPassword.Text
        Me.Close()

    End Sub

    Private Sub cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBtn.Click
        _isCancelled = True
        Me.Close()
    End Sub

    Private Sub rbNewDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNewDB.CheckedChanged
        ' Sets the conversion button to the opposite state, which keeps the two options mutually
        ' exclusive.
        rbWinvisConvertdb.Checked = Not rbNewDB.Checked
    End Sub

    Private Sub cbStandAlone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStandAlone.CheckedChanged
        txtServerName.Enabled = cbStandAlone.Checked
        txtUserPassword.Enabled = cbStandAlone.Checked
    End Sub

End Class
