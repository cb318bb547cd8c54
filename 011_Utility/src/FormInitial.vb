' Lets the user convert the EmaxCal.mdb and CalValue.txt calibration files, and either create a
' new database or convert a WinVis one, with the work handed to ClassEvents using paths and
' connection details read from MainForm. On construction, init fills in the default file locations
' where the files exist. It also reads mcegold.dss to hide the Emax controls on hybrid
' installations and to collapse the MCE panel on M-series ones. The caller must set MainForm and
' MyParent before any handler runs, because every handler dereferences them through late binding.
Option Explicit On

Imports System.IO
Imports System.Drawing.Drawing2D
Imports belmemex
Imports belmemex.util

Public Class FormInitial
    ''' <summary>
    ''' Late-bound parent; CloseForm calls its CloseForm method, so the object assigned here must
    ''' provide one.
    ''' </summary>
    Public MyParent As Object
    ''' <summary>
    ''' Late-bound main window that must expose Cursor, StartUpPath, MyPath and localConnectToken
    ''' with server and password; the handlers below read all of them.
    ''' </summary>
    Public MainForm As Object
    ''' <summary>
    ''' Fixed default location, used only when init finds the file there.
    ''' </summary>
    Private _emaxMDBPath As String = "c:" + Path.DirectorySeparatorChar + "winvisn" + Path.DirectorySeparatorChar + "EmaxCal.mdb"
    Private _calTxtPath As String = "c:" + Path.DirectorySeparatorChar + "winvisn" + Path.DirectorySeparatorChar + "Calvalue.txt"

    Public Sub New()
        InitializeComponent()
        init()
    End Sub

    ''' <summary>
    ''' Shared by all three action buttons; it restores the cursor on MainForm rather than on this
    ''' form, pairing with the MouseEnter handler below.
    ''' </summary>
    Private Sub pbCalEmax_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mceConvertBtn.MouseLeave, emaxConvertBtn.MouseLeave, nextBtn.MouseLeave
        MainForm.Cursor = Cursors.Default
    End Sub


    Private Sub pbCalEmax_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mceConvertBtn.MouseEnter, emaxConvertBtn.MouseEnter, nextBtn.MouseEnter
        MainForm.Cursor = Cursors.Hand

    End Sub


    ''' <summary>
    ''' ClassEvents.Back runs first, while MainForm and MyParent are still set; only then is the
    ''' form closed and disposed.
    ''' </summary>
    Public Sub Back()
        ClassEvents.Back(MainForm, MyParent)
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The parent is told to close before its reference is cleared, since clearing it first would
    ''' leave nothing to call.
    ''' </summary>
    Public Sub CloseForm()
        MyParent.CloseForm()
        MyParent = Nothing
        MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub pbCalEmax_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles emaxConvertBtn.Click
        MyBase.Cursor = Cursors.WaitCursor

        ' When no path is given, the user is asked to pick a file; if a file is picked, no
        ' conversion runs on this click, so a second click converts it.
        If txtEmaxCalLoc.Text.Trim = "" Then
            MessageBox.Show(MultiLang.Translate("Please select an EmaxCal.mdb"), MultiLang.Translate("Select EmaxCal.mdb"), MessageBoxButtons.OK, MessageBoxIcon.Information)


            If Not ClassEvents.SetNewEmaxCalVal(txtEmaxCalLoc, lblEmaxCal) Then
                ' DoEvents lets pending window messages run before the wait cursor is removed.
                Application.DoEvents()
                MyBase.Cursor = Cursors.Default
                Exit Sub
            End If
        Else
            ClassEvents.ConvertEmaxCal(MainForm.StartUpPath, MainForm.MyPath, txtEmaxCalLoc.Text, lblEmaxCal)
        End If

        Application.DoEvents()
        MyBase.Cursor = Cursors.Default
    End Sub

    Private Sub pbConvertdb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles nextBtn.Click


        ' A MyPath ending in bin, in any case, is mapped to a sibling folder, e.g.
        ' C:\App\Utility\bin becomes C:\App\Utility\Conversion\bin; any other MyPath is used as
        ' is.
        Dim conversionDir As String = MainForm.MyPath
        If MainForm.MyPath.ToString.ToLower.EndsWith("bin") Then
            conversionDir = Directory.GetParent(conversionDir).FullName
            conversionDir = Path.Combine(conversionDir, "Conversion" + Path.DirectorySeparatorChar + "bin")
        End If

        ' The radio buttons choose between creating an empty database and converting the WinVis
        ' one; both calls get the same paths and server credentials.
        If rbInitialDB.Checked Then
            ClassEvents.CreatNewDatabase(MainForm.StartUpPath, conversionDir, MainForm.localConnectToken.server, MainForm.localConnectToken.password, lblDBConvert)
        Else
            ClassEvents.ConvertWinVisDatabase(MainForm.StartUpPath, conversionDir, MainForm.localConnectToken.server, MainForm.localConnectToken.password, lblDBConvert)
        End If

    End Sub

    Private Sub pdcalMCE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mceConvertBtn.Click
        MyBase.Cursor = Cursors.WaitCursor
        ' Follows the same pick-then-convert pattern as the Emax handler, so a freshly picked
        ' CalValue.txt is converted only on the next click.
        If txtMCECalLoc.Text.Trim = "" Then
            MessageBox.Show(MultiLang.Translate("Please select a CalValue.txt"), MultiLang.Translate("Select CalValue.txt"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            If Not ClassEvents.SetNewMCECalVal(txtMCECalLoc, lblMCECal) Then
                Application.DoEvents()
                MyBase.Cursor = Cursors.Default
                Exit Sub
            End If
            Application.DoEvents()
            MyBase.Cursor = Cursors.Default
        Else
            ClassEvents.ConvertMCECal(MainForm.StartUpPath, MainForm.MyPath, txtMCECalLoc.Text, lblMCECal)
            Application.DoEvents()
            MyBase.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub rbConvertDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbConvertDB.Click
        lblDBConvertDiscription.Text = MultiLang.Translate("Convert your WinVis database into an MCEGold database.")
    End Sub

    Private Sub rbInitialDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbInitialDB.Click
        lblDBConvertDiscription.Text = MultiLang.Translate("Create a new MCEGold database.")
    End Sub


    ''' <summary>
    ''' The result of the picker is ignored here; it only updates the textbox and label.
    ''' </summary>
    Private Sub btnChangeMCECalLoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeMCECalLoc.Click
        ClassEvents.SetNewMCECalVal(txtMCECalLoc, lblMCECal)
    End Sub

    Private Sub btnChangeEmaxCalLoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeEmaxCalLoc.Click
        ClassEvents.SetNewEmaxCalVal(txtEmaxCalLoc, lblEmaxCal)
    End Sub

    Sub init()

        ' An exception in any step ends init at that point, so the visibility and panel settings
        ' after it keep their designer values.
        Try
            'check to se if default files excists
            Dim txtResult As Boolean
            Dim mdbResult As Boolean

            'check if default calValtxt excist
            txtResult = ConvertCalFiles.DoesFileExist(_calTxtPath)

            If txtResult Then
                'set default location of calValue to controll
                txtMCECalLoc.Text = _calTxtPath
            Else
                txtMCECalLoc.Text = ""
            End If


            'check if default emaxCal.mbd excist
            mdbResult = ConvertCalFiles.DoesFileExist(_emaxMDBPath)

            If mdbResult Then
                'set default location of emaxCal.mdb to control
                txtEmaxCalLoc.Text = _emaxMDBPath
            Else
                txtEmaxCalLoc.Text = ""
            End If

            ' On hybrid installations every Emax control is hidden, so no Emax conversion can be
            ' started.
            If isHybrid() Then
                Me.Label2.Visible = False
                txtEmaxCalLoc.Visible = False
                btnChangeEmaxCalLoc.Visible = False
                lblEmaxCalDiscription.Visible = False
                emaxConvertBtn.Visible = False
                lblEmaxCal.Visible = False

            Else
                Me.Label2.Visible = True
                txtEmaxCalLoc.Visible = True
                btnChangeEmaxCalLoc.Visible = True
                lblEmaxCalDiscription.Visible = True
                emaxConvertBtn.Visible = True
                lblEmaxCal.Visible = True
            End If

            'hide mce cal 
            If isMseries() Then
                Me.PanelChild.Panel1Collapsed = True
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the path to mcegold.dss from the startup folder, e.g. C:\Prog\Utility\bin gives
    ''' C:\Prog\UI\bin\mcegold.dss and C:\Prog\Utility gives C:\Prog\UI\mcegold.dss. It then returns
    ''' True when the name in the first row of the model table contains the letter m in any case. It
    ''' has no Try block, so a missing file or table reaches init's handler.
    ''' </summary>
    Function isMseries() As Boolean
        Dim mcegoldDt As New DataSet
        Dim dssPath As String
        Dim installation As String
        Dim result As Boolean = False
        'locate mcegold.dss from installation directory
        If Application.StartupPath.ToLower.EndsWith("bin") Then
            dssPath = Directory.GetParent(Application.StartupPath).ToString
            dssPath = Directory.GetParent(dssPath).ToString
            dssPath = dssPath + Path.DirectorySeparatorChar + "UI" + Path.DirectorySeparatorChar + "bin"


        Else
            dssPath = Directory.GetParent(Application.StartupPath).ToString
            dssPath = dssPath + Path.DirectorySeparatorChar + "UI"

        End If

        'set directory path
        dssPath = Path.Combine(dssPath, "mcegold.dss")

        'read file from installation directory
        mcegoldDt = General.getEncodedXMLFileWithUnknownEncoding(dssPath)

        'get installation name
        installation = mcegoldDt.Tables("model").Rows(0)("name").ToString

        'check if installation is M series
        If installation.ToLower.Contains("m") Then result = True


        Return result
    End Function

    ''' <summary>
    ''' Resolves mcegold.dss the same way as isMseries but leaves the check to
    ''' installations.isHybrid; any exception yields False, which keeps the Emax controls visible.
    ''' </summary>
    Function isHybrid() As Boolean
        Dim dssPath As String
        Dim result As Boolean = False

        Try

            Dim inst As New installations

            'locate mcegold.dss from installation directory
            If Application.StartupPath.ToLower.EndsWith("bin") Then
                dssPath = Directory.GetParent(Application.StartupPath).ToString
                dssPath = Directory.GetParent(dssPath).ToString
                dssPath = dssPath + Path.DirectorySeparatorChar + "UI" + Path.DirectorySeparatorChar + "bin"
            Else
                dssPath = Directory.GetParent(Application.StartupPath).ToString
                dssPath = dssPath + Path.DirectorySeparatorChar + "UI"
            End If

            'set directory path
            dssPath = Path.Combine(dssPath, "mcegold.dss")

            'check if installation is hybrid
            result = inst.isHybrid(dssPath)

        Catch ex As Exception
            result = False
        End Try


        Return result
    End Function

End Class
