' A Windows Forms utility that checks whether a tester responds over the serial link. Main refuses
' to start while any process named mcegold is running; otherwise it builds the form, calls
' formInitialize and runs it. formInitialize locates an installation folder, reads an encoded
' registry file into regFileDS and late-binds an MCERun object from the assembly that file names.
' It then loads the encoded dss file into dssFileDS and derives _isMSeries from it. The check
' button calls MCEPowerOn on MCERun and records the outcome in fCommCheck, which the exit button
' reads before ending the process.
Imports WinForm = System.Windows.Forms

Public Class FormCommCheck
    ''' <summary>
    ''' Becomes True only after MCEPowerOn returns 1, and is reset on any failure, so ButtonExit
    ''' closes the port only after a successful check.
    ''' </summary>
    Dim fCommCheck As Boolean = False
    Private m_MCERunAssembly As System.Reflection.Assembly
    ''' <summary>
    ''' Typed as Object, so every call on it is resolved by name at run time. It stays Nothing if
    ''' formInitialize could not create it, and calls on it then throw.
    ''' </summary>
    Private MCERun As Object
    Private regFileDS As DataSet
    Private _isMSeries As Boolean = False
    Private dssFileDS As New DataSet

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public ReadOnly Property isMSeries() As Boolean
        Get
            Return _isMSeries
        End Get
    End Property

    Public Function getComponentRef(ByVal componentName As String) As Object
        Try
            Dim baseDir As String = ""
            ' Only the first globals row is read. It is joined to ServiceLocation with no
            ' separator, so "C:\App\" plus "bin\x.dll" gives "C:\App\bin\x.dll".
            baseDir = regFileDS.Tables("globals").Rows(0)("basedir")
            Dim relLoc As String = ""
            ' Single quotes are doubled for the Select filter, so a name a'b becomes 'a''b' rather
            ' than ending the literal early.
            Dim dr As DataRow() = regFileDS.Tables("assembly").Select("ComponentName = '" + Replace(componentName, "'", "''") + "'")
            If dr.Length > 0 Then
                relLoc = dr(0)("ServiceLocation")
                m_MCERunAssembly = System.Reflection.Assembly.LoadFrom(baseDir + relLoc)
                ' ClassName must be a namespace-qualified type in that assembly. If it is not,
                ' GetType yields Nothing and CreateInstance throws, which the Catch turns into
                ' Nothing.
                Dim ref As Object = Activator.CreateInstance(m_MCERunAssembly.GetType(dr(0)("ClassName")))
                Return ref
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Any failure collapses to Nothing, including a missing table or file, or regFileDS
            ' not yet read.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The mce table takes priority: if it has a Modular column, its first row decides regardless
    ''' of Hybrid. With neither table, the function returns the default False.
    ''' </summary>
    Public Function DetermineIfTesterIsMSeries() As Boolean
        If Me.dssFileDS.Tables.Contains("mce") Then
            If (Me.dssFileDS.Tables("mce").Columns.Contains("Modular")) Then
                Return Me.dssFileDS.Tables("mce").Rows(0)("Modular")
            End If
        End If
        If Me.dssFileDS.Tables.Contains("emax") Then
            ' And, not AndAlso, so isHybrid is evaluated even when Modular is False. Modular=True
            ' with Hybrid=True gives False.
            If (Me.dssFileDS.Tables("emax").Rows(0)("Modular") = True And Me.isHybrid() = False) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function isHybrid() As Boolean
        If (Me.dssFileDS.Tables.Contains("emax")) Then
            Return Me.dssFileDS.Tables("emax").Rows(0)("Hybrid")
        Else
            Return False
        End If
    End Function

    Public Sub LoadDSSFile(ByRef msSecurityStream As System.IO.MemoryStream, ByVal assemblyLocation As String)
        Dim path As String = Environment.SystemDirectory
        ' The boolean result of getEncodedXMLFile decides whether the stream it filled is parsed
        ' at all.
        If belmemex.util.General.getEncodedXMLFile(assemblyLocation & System.IO.Path.DirectorySeparatorChar & "MCEGold.dss", msSecurityStream) Then
            Try
                Me.dssFileDS.ReadXml(msSecurityStream)
            Catch ex As Exception
                ' End stops the process at once, so a missing or unreadable dss file prevents the
                ' form from ever showing.
                WinForm.MessageBox.Show("Invalid License Information", "MCEGold", WinForm.MessageBoxButtons.OK, WinForm.MessageBoxIcon.Exclamation)
                End
            End Try
        Else
            WinForm.MessageBox.Show("Invalid License Information", "MCEGold", WinForm.MessageBoxButtons.OK, WinForm.MessageBoxIcon.Exclamation)
            End
        End If
    End Sub

    Private Sub ButtonCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCheck.Click
        Dim rc As Integer
        Dim sz8 As String
        ' Both buttons stay disabled during the blocking power-on call. The Finally re-enables
        ' them on every path.
        ButtonCheck.Enabled = False
        ButtonExit.Enabled = False
        Me.lblMessage.Text = "Checking. Please Wait..."
        Try
            ' A return of 1 means the tester answered. sz8 is shown only on success, so that
            ' result relies on the call filling it.
            rc = MCERun.MCEPowerOn(1, sz8, Application.StartupPath)
            If rc <> 1 Then
                Me.lblMessage.Text = "Communication Check Fail."
                Dim strMessage As String
                strMessage = NEWLINE() & "Please check the following:"
                strMessage = strMessage & NEWLINE() & "1.   RJ 45 Serial Port connection from computer to tester."
                strMessage = strMessage & NEWLINE() & "2.   MCE Battery installed and seated."
                strMessage = strMessage & NEWLINE() & "3.   MCE Battery fully charged."
                strMessage = strMessage & NEWLINE() & "4.   Serial Port Setting  (See User Guide)."
                WinForm.MessageBox.Show(strMessage, "The Tester Is Not Responding", WinForm.MessageBoxButtons.OK, WinForm.MessageBoxIcon.Error)
                ButtonCheck.Enabled = True
                ButtonExit.Enabled = True
                fCommCheck = False
            Else
                Me.lblMessage.Text = "Communication Check Complete."
                lblZ8Number.Text = sz8
                fCommCheck = True
            End If

        Catch ex As Exception
            Me.lblMessage.Text = "Communication Check Error."
            fCommCheck = False
        Finally
            ButtonCheck.Enabled = True
            ButtonExit.Enabled = True
        End Try

    End Sub

    Public Function NEWLINE() As String
        NEWLINE = vbNewLine
    End Function

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        Dim rc As Integer
        If fCommCheck Then
            ' End then terminates the process whether or not the port was opened.
            rc = MCERun.CloseCommport(False)
        End If
        End
    End Sub

    Private Sub FormCommCheck_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblZ8Number.Text = ""
    End Sub

    Private Sub formInitialize()
        Dim assemblyLocation As String
        Try
            Dim regFileFullPath As String
            ' For a bin folder under a path containing "recon", the path is cut just after those
            ' five letters and UI\bin is appended. For example, C:\src\Recon\Tool\bin becomes
            ' C:\src\Recon\UI\bin. Otherwise C:\App\Check becomes C:\App\UI.
            If Application.StartupPath.ToLower.EndsWith("bin") AndAlso Application.StartupPath.ToLower.IndexOf("recon") >= 0 Then
                Dim pos As Integer = Application.StartupPath.ToLower.IndexOf("recon")
                assemblyLocation = Application.StartupPath.Substring(0, pos + 5)
                assemblyLocation += System.IO.Path.DirectorySeparatorChar + "UI" + System.IO.Path.DirectorySeparatorChar + "bin"
            Else
                assemblyLocation = System.IO.Directory.GetParent(Application.StartupPath).FullName
                assemblyLocation += System.IO.Path.DirectorySeparatorChar & "UI"
            End If
            regFileFullPath = assemblyLocation + System.IO.Path.DirectorySeparatorChar + "mcegold.reg"
            If (System.IO.File.Exists(regFileFullPath)) Then
                regFileDS = New DataSet
                Dim msSourceStream As New System.IO.MemoryStream
                Call belmemex.util.General.getEncodedXMLFile(regFileFullPath, msSourceStream)
                regFileDS.ReadXml(msSourceStream)
                Dim baseDir As String = ""
                baseDir = regFileDS.Tables("globals").Rows(0)("basedir")
                Dim relLoc As String = ""
                ' The component name is fixed here. If no row matches, relLoc stays empty, the
                ' path is baseDir alone and File.Exists fails.
                Dim dr As DataRow() = regFileDS.Tables("assembly").Select("ComponentName = 'MCERunNet'")
                If (dr.Length > 0) Then
                    relLoc = dr(0)("ServiceLocation")
                End If
                Dim strMCERunLoc As String = baseDir + relLoc
                If (System.IO.File.Exists(strMCERunLoc)) Then
                    m_MCERunAssembly = System.Reflection.Assembly.LoadFrom(baseDir + relLoc)
                    ' The type name is fixed here rather than taken from the ClassName column that
                    ' getComponentRef uses.
                    MCERun = Activator.CreateInstance(m_MCERunAssembly.GetType("MCERun.clsMCERun"))
                Else
                    WinForm.MessageBox.Show("Could not find the necessary files to run this program.")
                End If
            Else
                WinForm.MessageBox.Show("Could not find the registry file needed to run this program.")
            End If
        Catch ex As Exception
            ' After this message, execution still continues to the dss load below.
            WinForm.MessageBox.Show("MCEGold is not configured to run a Communication Check - 1.", "Communication Check Error", WinForm.MessageBoxButtons.OK, WinForm.MessageBoxIcon.Information)
        End Try
        Dim msSecurityStream As New System.IO.MemoryStream
        LoadDSSFile(msSecurityStream, assemblyLocation)
        ' This must follow LoadDSSFile, because DetermineIfTesterIsMSeries reads dssFileDS.
        _isMSeries = DetermineIfTesterIsMSeries()
        Try
            ' If MCERun was never created, this call throws and only a message is shown, but the
            ' form still runs.
            MCERun.setUiRef(Me)
            MCERun.methodinterface("setup", Nothing)
        Catch ex As Exception
            Dim stackTrace As String = System.Environment.NewLine + ex.StackTrace
            WinForm.MessageBox.Show("MCEGold is not configured to run a Communication Check." + stackTrace, "Communication Check Error", WinForm.MessageBoxButtons.OK, WinForm.MessageBoxIcon.Information)
        End Try
    End Sub

    <STAThread()> Public Shared Sub Main()
        ' Every running process is compared by program name, and a single match blocks startup.
        Dim allprocess() As Process = Process.GetProcesses
        Dim mcegoldRunningCount As Integer = 0
        Dim aProc As Process
        For Each aProc In allprocess
            If LCase(belmemex.util.General.GetProgramName(aProc)) = "mcegold" Then
                mcegoldRunningCount += 1
            End If
        Next
        ' Exits when the main program (MCEGold.exe) is running at all.
        If (mcegoldRunningCount > 0) Then
            WinForm.MessageBox.Show("Please turn off MCEGold before running communication check.", "MCEGold", WinForm.MessageBoxButtons.OK, WinForm.MessageBoxIcon.Exclamation)
            End
        Else
            Dim startForm As New FormCommCheck
            ' Initialisation runs before Application.Run, so MCERun and the license data are in
            ' place before the form loads.
            startForm.formInitialize()
            System.Windows.Forms.Application.Run(startForm)
        End If
    End Sub

End Class
