''' <summary>
''' Lets the user choose whether a 2005 or a 2008 SQL Server Express instance gets installed, and
''' records the choice in public fields for the caller. formInitialize stores the component table
''' and calls determineSqlInstallation, which picks a version itself from the OS version and whether
''' 2005 Express is present. It sets _showFormNeeded only when the user must choose.
''' setSQLParameters and both button handlers read _compDT, so formInitialize must run first.
''' </summary>
Public Class FormSQLInstallerSelector

    Private _a As System.Reflection.Assembly
    Private _installations As Object
    Private _compDT As DataTable
    ''' <summary>
    ''' True only when the OS string is not "5.0" and 2005 Express is already installed.
    ''' </summary>
    Public _showFormNeeded As Boolean = False
    Public _installStr As String = ""
    Public _location As String = ""
    Public _SQLVersion As Integer = 2005
    Public _skipAllInstalls As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub formInitialize(ByVal componentDT As DataTable)

        Me.CenterToScreen() 'Center form to this computer's screen resolution
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.Text = "SQL Server Express Installation Selector"

        Me.infoLabel.Text = "ZenlaRia has detected an installed version of " + Environment.NewLine + _
                            "SQL Server 2005 Express Edition. There are 2 options : " + Environment.NewLine + Environment.NewLine + _
                            "  1) Install an ZenlaRia 2005 instance" + Environment.NewLine + Environment.NewLine + _
                            "  2) Install an ZenlaRia 2008 instance" + Environment.NewLine + _
                            "     (NOTE : You will have to manually uninstall SQL Server 2005 Express)"

        Me.sql2005Btn.Text = "Install a 2005 Instance"
        Me.sql2008Btn.Text = "Install a 2008 Instance"

        Try
            _compDT = componentDT
            determineSqlInstallation()

        Catch ex As Exception
            MessageBox.Show("formInitialize ERROR - " + ex.Message + Environment.NewLine + "TRACE - " + ex.StackTrace)
        End Try

    End Sub
    Public Sub determineSqlInstallation()
        Dim installations As New updater.installations
        Dim firstDecimal As String = ""
        ' The OS string is split on "." and its first two parts rejoined, so "6.1.7601" becomes
        ' "6.1"; fewer than two parts would throw.
        Dim installOSstr As String = updater.installations.getOSInformation(True, True, -1, -1, -1, "-1", -1, -1)
        Dim strOsArray As String() = installOSstr.Split(".")
        Dim OSstr As String = strOsArray(0) + "." + strOsArray(1)

        Select Case OSstr
            Case "5.0"

                setSQLParameters(2005)
                _showFormNeeded = False

            Case Else

                'Test to see if 2005 is installed
                Dim isSQL2005Installed As Boolean = installations.isSQLExpressInstalled(2005)

                If (isSQL2005Installed) Then
                    'Tell the user they have installed SQL 2005
                    'They have only two options, install 2005 instance
                    'or manually remove 2005 and use 2008
                    _showFormNeeded = True
                Else
                    setSQLParameters(2008)
                    _showFormNeeded = False
                End If

        End Select

    End Sub
    Private Sub setSQLParameters(ByVal year As Integer)

        ' Only rows with id 3 are searched; if none has a matching location, _location and
        ' _installStr keep their earlier values.
        Dim drArray As DataRow() = _compDT.Select("id='3'")
        Dim i As Integer = 0
        _SQLVersion = year

        While (i <= (drArray.Length - 1))
            ' The year is matched as text, so 2008 matches any location containing "2008".
            If (drArray(i)("location").ToString.Contains(year)) Then
                _location = drArray(i)("location")
                ' Keeps the part after the first semicolon, e.g. "setup.exe;/q" gives "/q"; a
                ' command without a semicolon throws here.
                _installStr = drArray(i)("command").ToString.Split(";")(1)
                Exit While
            End If
            i += 1
        End While

    End Sub
    Private Sub sql2005Btn_Click(sender As Object, e As EventArgs) Handles sql2005Btn.Click

        _skipAllInstalls = False
        setSQLParameters(2005)
        _SQLVersion = 2005
        Me.Close()

    End Sub
    Private Sub sql2008Btn_Click(sender As Object, e As EventArgs) Handles sql2008Btn.Click

        ' Choosing 2008 sets _skipAllInstalls to True, while the 2005 button sets it to False.
        _skipAllInstalls = True
        setSQLParameters(2008)
        _SQLVersion = 2008
        Me.Close()

    End Sub
End Class
