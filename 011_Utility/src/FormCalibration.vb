' Lets the user choose and convert two calibration sources, an EmaxCal.mdb database and a
' CalValue.txt file, through the ClassEvents helpers. When the form is built, init fills each path
' box with a fixed default path if that file exists, and hides the Emax controls when isHybrid
' finds a hybrid install. A convert click with an empty path asks the user to pick a file instead
' of converting. MyParent and MainForm are used without null checks, so the caller must set both
' before any button or navigation method runs.
Imports belmemex.util
Public Class FormCalibration
    ''' <summary>
    ''' Declared without a type, so members such as CloseForm, StartUpPath and MyPath on these
    ''' references are resolved late-bound at run time.
    ''' </summary>
    Public MyParent
    Public MainForm

    ''' <summary>
    ''' init must run after InitializeComponent because it writes to the designer's controls.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        init()
    End Sub

    Private Sub pbCalEmax_MouseLeave(sender As System.Object, e As System.EventArgs) Handles emaxConvertBtn.MouseLeave, mceConvertBtn.MouseLeave
        ' The cursor is set on MainForm rather than this form, so the hand cursor shows on the
        ' host window.
        MainForm.Cursor = Cursors.Default
    End Sub

    Private Sub pbCalEmax_MouseEnter(sender As System.Object, e As System.EventArgs) Handles emaxConvertBtn.MouseEnter, mceConvertBtn.MouseEnter
        MainForm.Cursor = Cursors.Hand
    End Sub

    Public Sub Back()
        Call ClassEvents.Back(Me.MainForm, Me.MyParent)
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' The parent is closed first, then both references are cleared before this form closes and
    ''' disposes itself.
    ''' </summary>
    Public Sub CloseForm()
        MyParent.CloseForm()
        MyParent = Nothing
        MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' These default locations are only read by init to prefill the path boxes.
    ''' </summary>
    Dim _emaxMDBPath As String = "c:" & System.IO.Path.DirectorySeparatorChar & "winvisn" & System.IO.Path.DirectorySeparatorChar & "EmaxCal.mdb"
    Dim _calTxtPath As String = "c:" & System.IO.Path.DirectorySeparatorChar & "winvisn" & System.IO.Path.DirectorySeparatorChar & "Calvalue.txt"

    Private Sub pbCalEmax_Click(ByVal sender As Object, ByVal e As EventArgs) Handles emaxConvertBtn.Click
        Me.Cursor = Cursors.WaitCursor
        ' If the path is empty, a successful pick only fills the box; nothing is converted until
        ' the user clicks again.
        If txtEmaxCalLoc.Text.Trim = "" Then
            MessageBox.Show(MultiLang.Translate("Please select an EmaxCal.mdb"), MultiLang.Translate("Select EmaxCal.mdb"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            If ClassEvents.SetNewEmaxCalVal(Me.txtEmaxCalLoc, Me.lblEmaxCal) = False Then
                ' DoEvents processes pending window messages before the wait cursor is reset.
                Application.DoEvents()
                Me.Cursor = Cursors.Default
                Return
            End If
        Else
            ' The box text is passed unchanged, so a path the user edited by hand is converted as
            ' typed.
            ClassEvents.ConvertEmaxCal(MainForm.StartUpPath, MainForm.MyPath, Me.txtEmaxCalLoc.Text, Me.lblEmaxCal)
        End If
        Application.DoEvents()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub pdcalMCE_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mceConvertBtn.Click
        Me.Cursor = Cursors.WaitCursor
        If txtMCECalLoc.Text.Trim = "" Then
            MessageBox.Show(MultiLang.Translate("Please select a CalValue.txt"), MultiLang.Translate("Select CalValue.txt"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            If ClassEvents.SetNewMCECalVal(Me.txtMCECalLoc, Me.lblMCECal) = False Then
                Application.DoEvents()
                Me.Cursor = Cursors.Default
                Return
            End If
        Else
            ClassEvents.ConvertMCECal(MainForm.StartUpPath, MainForm.MyPath, Me.txtMCECalLoc.Text, Me.lblMCECal)
        End If
        Application.DoEvents()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnChangeMCECalLoc_Click(sender As System.Object, e As System.EventArgs) Handles btnChangeMCECalLoc.Click
        ClassEvents.SetNewMCECalVal(Me.txtMCECalLoc, Me.lblMCECal)
    End Sub

    Private Sub btnChangeEmaxCalLoc_Click(sender As System.Object, e As System.EventArgs) Handles btnChangeEmaxCalLoc.Click
        ClassEvents.SetNewEmaxCalVal(Me.txtEmaxCalLoc, Me.lblEmaxCal)
    End Sub

    Sub init()
        Try
            Dim triedToExistMCEcalval As Boolean = False
            Dim p As String = Me._calTxtPath
            If ConvertCalFiles.DoesFileExist(p) Then
                Me.txtMCECalLoc.Text = p
            Else
                Me.txtMCECalLoc.Text = ""
            End If

            Dim triedToExist As Boolean = False
            Dim pEmax As String = Me._emaxMDBPath
            If ConvertCalFiles.DoesFileExist(pEmax) Then
                Me.txtEmaxCalLoc.Text = pEmax
            Else
                Me.txtEmaxCalLoc.Text = ""
            End If

            ' On a hybrid install all six Emax controls are hidden, though the Emax path box may
            ' still have been filled above.
            If isHybrid() Then
                Me.Label2.Visible = False
                Me.txtEmaxCalLoc.Visible = False
                Me.btnChangeEmaxCalLoc.Visible = False
                Me.lblEmaxCalDiscription.Visible = False
                Me.emaxConvertBtn.Visible = False
                Me.lblEmaxCal.Visible = False
            Else
                Me.Label2.Visible = True
                Me.txtEmaxCalLoc.Visible = True
                Me.btnChangeEmaxCalLoc.Visible = True
                Me.lblEmaxCalDiscription.Visible = True
                Me.emaxConvertBtn.Visible = True
                Me.lblEmaxCal.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' From a startup path such as C:\app\Utility\bin this checks C:\app\UI\bin\mcegold.dss. From
    ''' C:\app\Utility it checks C:\app\UI\mcegold.dss. Any exception gives False.
    ''' </summary>
    Function isHybrid() As Boolean
        isHybrid = False
        Dim f As String
        Try
            Dim inst As New installations
            Dim mPath As String
            If Application.StartupPath.ToLower.EndsWith("bin") Then
                mPath = System.IO.Directory.GetParent(Application.StartupPath).ToString
                mPath = System.IO.Directory.GetParent(mPath).ToString
                mPath = mPath & System.IO.Path.DirectorySeparatorChar & "UI" & System.IO.Path.DirectorySeparatorChar & "bin"
            Else
                mPath = System.IO.Directory.GetParent(Application.StartupPath).ToString
                mPath = mPath & System.IO.Path.DirectorySeparatorChar & "UI"
            End If
            f = System.IO.Path.Combine(mPath, "mcegold.dss")
            isHybrid = inst.isHybrid(f)
        Catch ex As Exception
            isHybrid = False
        End Try
    End Function
End Class
