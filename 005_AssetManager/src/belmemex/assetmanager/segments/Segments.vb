' Folder (segment) actions are driven from the current tree selection: editing, moving, removing
' and adding folders, plus loading a chosen folder into the selection. Each action first checks
' ActiveSelection.NodeType and the shared form slots on clsFormRef, then opens its window. Move,
' Remove and Add store their new window in a clsFormRef slot before initialising it. The other
' actions read those slots to bring an open window forward or to refuse with a warning, so only
' one such window of each kind is open at a time. UpdateActiveSelections copies one segment row
' from the Pdo into ActiveSelection and switches it to single-select segment mode.
Imports belmemex.util.selection

Namespace belmemex.assetmanager.segments
Public Class Segments
    ''' <summary>
    ''' ByRef on this reference parameter only matters if the constructor reassigns it; here the
    ''' reference is just stored for every later action.
    ''' </summary>
    Sub New(ByRef references As ReferenceObjects)
        _refs = references
    End Sub

    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Read through _refs on every access, so a selection object replaced on the shared references
    ''' is picked up without rebuilding this class.
    ''' </summary>
    Private ReadOnly Property ActiveSelection() As ActiveSelection
        Get
            Return _refs.ActiveSelection
        End Get
    End Property


    ''' <summary>
    ''' Only the selection type is checked here; no clsFormRef slot is read or set. Several edit
    ''' windows can therefore be open together, and an open edit window neither blocks nor is
    ''' blocked by move, remove or add.
    ''' </summary>
    Public Sub Edit()
        If (Not ActiveSelection.NodeType = "segment") Then
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Select an Active Folder."), Global.belmemex.util.MultiLang.Translate("Edit Folder"))
            Exit Sub
        End If
        Try
            Dim FormEditSegment As New FormEditSegment
            FormEditSegment.PdO = _refs.Pdo
            FormEditSegment.UI = _refs.UI
            _refs.UI.addForm(FormEditSegment)
            FormEditSegment.setAssetInterface = AssetInterface.GetInstance
            FormEditSegment.init()
            FormEditSegment.Show(False)
        Catch ex As Exception
            ' Failures are reported through Debug.DisplayError; no state is left to undo because
            ' no slot was set.
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The order of checks matters: an already open move window is brought forward even when the
    ''' selection is no longer a folder. The selection type is checked next, then the windows for
    ''' removing folders, adding folders, adding assets and moving assets.
    ''' </summary>
    Public Sub Move()
        'Perform Safety Checks on the Active Selection
        If (Not clsFormRef.FormMoveSegment Is Nothing) Then
            clsFormRef.FormMoveSegment.BringToFront()
            Exit Sub
        End If
        If (Not ActiveSelection.NodeType = "segment") Then
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Select a Folder."), Global.belmemex.util.MultiLang.Translate("Move Folder"))
            Exit Sub
        End If
        If Not clsFormRef.FormRemoveSegment Is Nothing Then
            clsFormRef.FormRemoveSegment.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Removing Folders."), Global.belmemex.util.MultiLang.Translate("Move Folder"))
            Exit Sub
        End If
        If Not clsFormRef.FormAddSegment Is Nothing Then
            clsFormRef.FormAddSegment.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Adding Folders."), Global.belmemex.util.MultiLang.Translate("Move Folder"))
            Exit Sub
        End If
        If Not clsFormRef.FormAddAsset Is Nothing Then
            clsFormRef.FormAddAsset.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Adding Assets."), Global.belmemex.util.MultiLang.Translate("Move Folder"))
            Exit Sub
        End If
        If Not clsFormRef.FormMoveAsset Is Nothing Then
            clsFormRef.FormMoveAsset.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Moving Assets."), Global.belmemex.util.MultiLang.Translate("Move Folder"))
            Exit Sub
        End If

        Try
            ' The slot is filled before formInitialize and Show, so the other actions already see
            ' the window as open while it starts up.
            Dim frm As New FormMoveSegment(_refs)
            clsFormRef.FormMoveSegment = frm
            _refs.UI.addForm(frm)
            frm.formInitialize()
            frm.Show(False)
        Catch ex As Exception
            ' Clearing the slot on failure keeps a window that never opened from blocking every
            ' later move, remove or add; no message is shown here, unlike in Add.
            clsFormRef.FormMoveSegment = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The checks mirror Move: an open remove window is brought forward first, then the selection
    ''' type is checked, then any move-folder, add-folder, add-asset or move-asset window blocks the
    ''' removal.
    ''' </summary>
    Public Sub Remove()
        'Perform Safety Checks on the Active Selection

        If (Not clsFormRef.FormRemoveSegment Is Nothing) Then
            clsFormRef.FormRemoveSegment.BringToFront()
            Exit Sub
        End If

        If (Not ActiveSelection.NodeType = "segment") Then
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Select a Folder."), Global.belmemex.util.MultiLang.Translate("Delete Folder"))
            Exit Sub
        End If

        If Not clsFormRef.FormMoveSegment Is Nothing Then
            clsFormRef.FormMoveSegment.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Moving Folders."), Global.belmemex.util.MultiLang.Translate("Delete Folder"))
            Exit Sub
        End If

        If Not clsFormRef.FormAddSegment Is Nothing Then
            clsFormRef.FormAddSegment.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Adding Folders."), Global.belmemex.util.MultiLang.Translate("Delete Folder"))
            Exit Sub
        End If

        If Not clsFormRef.FormAddAsset Is Nothing Then
            clsFormRef.FormAddAsset.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Adding Assets."), Global.belmemex.util.MultiLang.Translate("Delete Folder"))
            Exit Sub
        End If

        If Not clsFormRef.FormMoveAsset Is Nothing Then
            clsFormRef.FormMoveAsset.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Moving Assets."), Global.belmemex.util.MultiLang.Translate("Delete Folder"))
            Exit Sub
        End If

        If (Not ActiveSelection.NodeType = "segment") Then
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Select a Folder."), Global.belmemex.util.MultiLang.Translate("Delete Folder"))
            Exit Sub
        End If

        Try
            ' Pdo and ui are set on the form before addForm and formInitialize, so initialisation
            ' can use both.
            Dim FormRemoveSegment As New FormRemoveSegment
            clsFormRef.FormRemoveSegment = FormRemoveSegment
            FormRemoveSegment.Pdo = _refs.Pdo
            FormRemoveSegment.ui = _refs.UI
            _refs.UI.addForm(FormRemoveSegment)
            FormRemoveSegment.formInitialize()
            FormRemoveSegment.Show()
        Catch ex As Exception
            ' Resetting the slot lets a later Remove try again instead of bringing forward a
            ' window that does not exist.
            clsFormRef.FormRemoveSegment = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Opens the add window for a segment or a folder (FormAddSegment.setupType, as
    ''' ReferenceObjects.SegmentTypeConstants gives it) under the selected site or segment. An open add
    ''' window is brought forward; open remove or move windows block adding, as they block moving.
    ''' </summary>
    Public Sub Add(ByVal setup_segment_type As Integer)
        ' An open add window wins before the selection is checked. Open asset windows are not
        ' checked here, so asset work does not block adding folders.
        If Not clsFormRef.FormAddSegment Is Nothing Then
            clsFormRef.FormAddSegment.BringToFront()
            Exit Sub
        End If
        If Not (ActiveSelection.NodeType = "segment" OrElse ActiveSelection.NodeType = "site") Then
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Select a Site or a Folder."), Global.belmemex.util.MultiLang.Translate("Add Folder"))
            Exit Sub
        End If
        If Not clsFormRef.FormRemoveSegment Is Nothing Then
            clsFormRef.FormRemoveSegment.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Removing Folders."), Global.belmemex.util.MultiLang.Translate("Add Folder"))
            Exit Sub
        End If
        If Not clsFormRef.FormMoveSegment Is Nothing Then
            clsFormRef.FormMoveSegment.BringToFront()
            InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Please Finish Moving Folders."), Global.belmemex.util.MultiLang.Translate("Add Folder"))
            Exit Sub
        End If

        Try
            Dim frm As New FormAddSegment(_refs)
            clsFormRef.FormAddSegment = frm
            _refs.UI.addForm(frm)
            ' setup_segment_type is passed unchanged, so the form itself decides whether it builds
            ' a segment or a folder.
            frm.formInitialize(setup_segment_type)
            frm.Show(False)
        Catch ex As Exception
            clsFormRef.FormAddSegment = Nothing
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' If the lookup returns no segment row, Rows(0) throws and the catch path runs. Because
    ''' NodeType and single-select mode are set only after every field is copied, a failure part way
    ''' leaves earlier fields overwritten but NodeType unchanged.
    ''' </summary>
    Public Sub UpdateActiveSelections(ByVal segment_site As String, ByVal segment_uuid As String)
        Try
            Dim pData As DataSet = _refs.Pdo.getSegment(segment_uuid)
            Dim row As DataRow = pData.Tables("segment").Rows(0)
            ActiveSelection.segment.name = row("name")
            ActiveSelection.segment.segment_uuid = segment_uuid
            ActiveSelection.segment.segment_site = segment_site
            ActiveSelection.segment.sg_db_site = row("sg_db_site")
            ActiveSelection.segment.sg_db_id = row("sg_db_id")
            ActiveSelection.segment.sg_type_code = row("sg_type_code")
            ActiveSelection.segment.sg_type_code = row("sg_type_code")
            ActiveSelection.segment.isDriveSegment = False
            ' A null has_drive or the value "0" leaves isDriveSegment False; any other value, for
            ' example "1", marks the folder as a drive segment.
            If Not row("has_drive") Is DBNull.Value Then
                If Not row("has_drive") = "0" Then
                    ActiveSelection.segment.isDriveSegment = True
                End If
            End If

            ' With no EAM attached, eamUUID is reset to Guid.Empty so no value from a previously
            ' selected folder remains. A non-null value that Guid.Parse cannot read throws and
            ' ends in the catch below.
            If (row("eam_UUID") Is System.DBNull.Value) Then
                ActiveSelection.segment.hasEAMAttached = False
                ActiveSelection.segment.eamUUID = Guid.Empty
            Else
                ActiveSelection.segment.hasEAMAttached = True
                ActiveSelection.segment.eamUUID = Guid.Parse(row("eam_UUID").ToString)
            End If

            row = Nothing
            ' The node type is switched only after the copy succeeds, so menu actions that test
            ' for "segment" see a fully loaded folder.
            ActiveSelection.NodeType = "segment"
            ActiveSelection.setSingleSelectMode()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.ProgramError(Global.belmemex.util.MultiLang.Translate("Error with selecting folder."), Global.belmemex.util.MultiLang.Translate("Select Folder"))
            ' After the error message, the navigator reloads the given site and folder, so the
            ' tree can be brought back in line with the stored data.
            clsFormRef.FormSiteNavigator.refreshSite(segment_site, segment_uuid)
        End Try

    End Sub

End Class
End Namespace
