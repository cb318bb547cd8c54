' Runs one import, export or merge job in a progress dialog that is started by a single TimerStart
' tick. The tick picks a routine by appMode. Each routine builds a clsImportExport from the UI,
' location and pdo references, passes in this form, and closes the form when the call returns. The
' cancel and skip buttons set flags through confirmation boxes, and other code reads them through
' the read-only properties. The references and the fields for the chosen mode must be set before
' the timer fires.
Imports System.Data
Imports System.IO
Imports belmemex.util

Partial Public Class FormImportExportProgress
    ''' <summary>
    ''' Chooses which routine TimerStart_Tick dispatches to.
    ''' </summary>
    Public Enum runType
        [Export]
        Import
        ImportFromFolder
        ImportXML
        ImportMerge
        Merge
        MIT1020Import
        MultiExport
        MultiImport
    End Enum

    Friend assemblyLocation As String
    Dim _pdo
    Dim _ui
    Dim _child
    ''' <summary>
    ''' Outside code can set the same pause flag that the cancel and skip buttons raise while their
    ''' confirmation box is open.
    ''' </summary>
    WriteOnly Property setProgressPause As Boolean
        Set(value As Boolean)
            _pause = value
        End Set
    End Property
    ReadOnly Property isProgressPaused As Boolean
        Get
            Return _pause
        End Get
    End Property
    ReadOnly Property isProgressCancelled As Boolean
        Get
            Return _cancelled
        End Get
    End Property

    ReadOnly Property skipTheRestOfTheTests As Boolean
        Get
            Return _concludeTestExport
        End Get
    End Property

    WriteOnly Property setLocation As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property

    Sub setUiRef(ByRef ui_ref)
        _ui = ui_ref
    End Sub
    ''' <summary>
    ''' The reference is late-bound, so it must expose connectToken.IsWebServices. The data usage
    ''' label is only shown for web-service connections.
    ''' </summary>
    Sub setpdoRef(ByRef pdo_ref)
        _pdo = pdo_ref
        If _pdo.connectToken.IsWebServices Then
            dataUsageLbl.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Hides the cancel, skip and data usage controls, including a label that setpdoRef made
    ''' visible earlier.
    ''' </summary>
    Sub setupDisplayImportForm()
        skipTestBtn.Visible = False
        cancelBtn.Visible = False
        dataUsageLbl.Visible = False
    End Sub


    Public AssetOrgSite As String
    Public AssetUUID As String
    Public AssetName As String
    Public SegmentSite As String
    Public SegmentUUID As String
    Public SavePath As String
    Public appMode As runType
    Public FilePath As String
    Public dsAssetMerge As DataSet
    Public refreshWindows As Boolean = True
    Public dsMultiAssets As DataSet

    Public multipleImportFilePath() As String

    Private _pause As Boolean = False
    Private _cancelled As Boolean = False
    Private _concludeTestExport As Boolean = False

    ''' <summary>
    ''' Exports each row of the first table in dsMultiAssets, which needs the columns name,
    ''' asset_UUID and asset_org_site. For example, name "P1" with UUID "u9" is written to
    ''' SavePath\asset_P1_u9.pdp.
    ''' </summary>
    Sub getMultiAssetExportData()
        multiStatusLabel.Visible = True

        Dim fullFilePath As String = ""

        For i = 0 To dsMultiAssets.Tables(0).Rows.Count - 1
            Dim thisRow As DataRow = dsMultiAssets.Tables(0).Rows.Item(i)
            multiStatusLabel.Text = MultiLang.Translate("Exporting Asset [ ") & i + 1 & MultiLang.Translate(" of ") & dsMultiAssets.Tables(0).Rows.Count & " ] - " & thisRow.Item("name")
            ProgressBar.Value = 0
            ' Lets the label and reset bar repaint, and lets button clicks run, before the next
            ' blocking export.
            Application.DoEvents()

            fullFilePath = Path.Combine(SavePath, "asset_" & thisRow.Item("name") & "_" & thisRow.Item("asset_UUID") & ".pdp")

            ' Each asset gets its own clsImportExport. The loop itself never checks
            ' isProgressCancelled.
            Dim ie As Object = New clsImportExport(_ui, assemblyLocation, _pdo)
            ie.belmemexSingleAssetExport(thisRow.Item("asset_org_site"), thisRow.Item("asset_UUID"), fullFilePath, Me, False)


        Next
        ' Explorer opens on the output folder only after every row has been processed.
        System.Diagnostics.Process.Start("explorer.exe", SavePath)
        ' Each run mode ends the dialog (closes the form) once its work returns.
        Me.Close()
    End Sub

    Sub getSingleAssetMergeData()
        Dim ie As Object = New clsImportExport(_ui, assemblyLocation, _pdo)
        ie.belmemexSingleAssetMerge(dsAssetMerge, Me, refreshWindows)
        Me.Close()
    End Sub
    Sub getSingleAssetImportDataFromXML()
        Dim ie As Object = New clsImportExport(_ui, assemblyLocation, _pdo)
        ie.importAsssetFromXML(SavePath, Me)
        Me.Close()
    End Sub


    ''' <summary>
    ''' The timer is switched off before the work starts, so the job runs once even if the work or
    ''' DoEvents lets another tick arrive.
    ''' </summary>
    Private Sub TimerStart_Tick(sender As Object, e As EventArgs) Handles TimerStart.Tick
        TimerStart.Enabled = False
        Select Case appMode
            Case runType.Export
                getSingleAssetExportData()
            Case runType.MultiExport
                getMultiAssetExportData()
            Case runType.MultiImport
                getMultiAssetImportData()
            Case runType.Import
                getSingleAssetImportData()
            Case runType.ImportFromFolder
                getSingleAssetImportDataFromFolder()
            Case runType.ImportXML
                getSingleAssetImportDataFromXML()
            Case runType.ImportMerge
                getSingleAssetImportMergeData()
            Case runType.Merge
                getSingleAssetMergeData()
            Case runType.MIT1020Import
                getMIT1020ImportData()
        End Select
    End Sub
    ''' <summary>
    ''' Handles any cell click. Clicking a header gives RowIndex -1, and the exception message is
    ''' then shown in logTB instead of the row's log.
    ''' </summary>
    Private Sub assetsDGV_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles assetsDGV.CellClick

        Try
            logTB.Text = assetsDGV.DataSource.rows(e.RowIndex).item("log").ToString
        Catch ex As Exception
            logTB.Text = ex.Message
        End Try
    End Sub

    Private Sub closeBtn_Click(sender As Object, e As EventArgs) Handles closeBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pause is held while the box is open and is released whatever the answer. Answering No does
    ''' not clear an earlier cancel.
    ''' </summary>
    Private Sub cancelBtn_Click(sender As Object, e As EventArgs) Handles cancelBtn.Click

        _pause = True
        Dim showCancel As DialogResult = MessageBox.Show(MultiLang.Translate("Are you sure you want to cancel the export?"), MultiLang.Translate("Cancel Export?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If showCancel = DialogResult.Yes Then
            _cancelled = True
        End If
        _pause = False

    End Sub

    ''' <summary>
    ''' Once the skip is confirmed, nothing here resets it.
    ''' </summary>
    Private Sub skipTestBtn_Click(sender As Object, e As EventArgs) Handles skipTestBtn.Click
        _pause = True
        Dim showSkipTests As DialogResult = MessageBox.Show(MultiLang.Translate("Do you want to skip exporting the rest of the tests?"), MultiLang.Translate("Skip Tests?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If showSkipTests = DialogResult.Yes Then
            _concludeTestExport = True
        End If
        _pause = False
    End Sub
End Class
