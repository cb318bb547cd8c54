' Hosts a nameplate tab control in a child form and ties the form's Apply and OK buttons to saving
' the nameplate. Callers set the asset interface, PdO and UI references before calling
' constructTab, because constructTab hands all three to the new tab control and checkRights reads
' UI. OK saves through UpdateNameplate and, only on success, may offer to open the warning
' settings form for the same asset when numeric data changed, then closes and disposes itself.
' Cancel closes without saving.
Imports System.Windows.Forms
Imports System.Drawing
Imports belteDor
Imports belmemex
Imports belmemex.util
Namespace belmemex.assetmanager
Partial Public Class FormNamePlateChild
  Dim _tabControl As NamePlateTabControl
  Dim _assetInterface As AssetInterface
  ''' <summary>
  ''' Decided once by checkRights during constructTab, and it enables both Apply and OK.
  ''' </summary>
  Dim _editRights As Boolean = False
  Dim _assetUUID As String = ""
  Dim _assetOrgSite As String = ""
  Dim _assetDBSite As String = ""
  ''' <summary>
  ''' Stays -1 until constructTab parses the id strings it is given.
  ''' </summary>
  Dim _assetDBID As Integer = -1
  Dim _assetTypeCode As Integer = -1
  Dim _isPassed As Boolean = False

  Public Sub New(ByRef referenceObject As ReferenceObjects)
    MyBase.New(referenceObject)
    InitializeComponent()
  End Sub

  Public WriteOnly Property setAssetInterface As Object
    Set
      _assetInterface = Value
    End Set
  End Property

  Public Sub setpdoRef(ByRef pdo As Object)
    MyBase.PdO = pdo
  End Sub

  Public Sub setUiRef(ByRef UI As Form)
    MyBase.UI = UI
  End Sub

  Public Property isPassed As Boolean
    Get
      Return _isPassed
    End Get
    Set(value As Boolean)
      _isPassed = value
    End Set
  End Property

  ''' <summary>
  ''' The setter discards any value, so assignments leave the base maximum size in effect.
  ''' </summary>
  Public Overrides Property MaximumSize As Size
    Get
      Return MyBase.MaximumSize
    End Get
    Set(value As Size)
    End Set
  End Property

  Private Sub ButtonApply_Click(sender As Object, e As EventArgs) Handles buttonApply.Click
    UpdateNameplate()
  End Sub
  Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
    Close()
    Dispose()
  End Sub

  Private Sub buttonOk_Click(sender As Object, e As EventArgs) Handles buttonOk.Click
    ' The form closes only when UpdateNameplate reports success, so a failed save leaves it open
    ' for correction.
    If UpdateNameplate() Then
      runChangeAACheck()
      Close()
      Dispose()
    End If
  End Sub

  Private Sub runChangeAACheck()
    If _tabControl.numDataChanged Then
      If MessageBox.Show(
        MultiLang.TranslateFormat("Changes have been made to the Nameplate.{0}Do you wish to manually change the warning settings?", System.Environment.NewLine),
        MultiLang.Translate("Change Warning Settings"),
        MessageBoxButtons.YesNo,
        MessageBoxIcon.Exclamation,
        MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
        ' Clearing the flag on Yes stops a later OK from prompting again for the same edits; on No
        ' the flag stays set.
        _tabControl.numDataChanged = False
        Dim aa = New FormAssetAA With {
            .asset_org_site = _assetOrgSite,
            .asset_UUID = _assetUUID,
            .References = References
          }
        aa.setUiRef(UI)
        aa.setpdoRef(PdO)

        ' The warning settings form gets the same site, id and type code that constructTab stored
        ' for this asset.
        aa.Setas_db_id = _assetDBID
        aa.Setas_db_site = _assetDBSite
        aa.Setas_type_code = _assetTypeCode
        aa.formInitialize()
        UI.addform(aa)
        aa.Show(False)
      End If
    End If
  End Sub
  Protected Overrides Sub OnGotFocus(e As EventArgs)
    ' set tab selected value
    UI.openFormData.selectedForm = Me.GetHashCode
    UI.activeFormSelectionGroup = UI.openFormData.componentName
  End Sub


  Public Sub constructTab(asset_org_site As String, as_db_site As String, as_db_id As String, as_type_code As String, asset_uuid As String)
    _assetOrgSite = asset_org_site
    _assetDBSite = as_db_site
    ' CInt throws on non-numeric strings, and this happens before the tab control is created.
    _assetDBID = CInt(as_db_id)
    _assetTypeCode = CInt(as_type_code)
    _assetUUID = asset_uuid
    _tabControl = New NamePlateTabControl
    _tabControl.setAssetInterface = _assetInterface
    _tabControl.setpdoRef(PdO)
    _tabControl.setUiRef(UI)
    ' Must run before init, because init receives _editRights.
    checkRights()
    Try
      _tabControl.init(asset_org_site, asset_uuid, buttonApply, buttonOk, as_db_site, as_db_id, as_type_code, _editRights)
      _isPassed = _tabControl.isPassed
    Catch ex As Exception
      ' If init throws, the method returns before the tab is added to the panel and before the
      ' buttons are enabled or disabled.
      Return
    End Try
    PanelMiddle.Controls.AddRange(New Control() {_tabControl})
    _tabControl.Dock = DockStyle.Fill
    buttonApply.Enabled = _editRights
    buttonOk.Enabled = _editRights
  End Sub

  Private Sub checkRights()
    ' Outside edit mode, rights come from the CanSave agent right; in edit mode they are granted
    ' outright.
    If UI.activeSelection.appMode <> AppMode.EditMode Then
      _editRights = UI.activeselection.agentrights.checkRights(agentRightsEnum.CanSave)
    Else
      _editRights = True
    End If
  End Sub

End Class
End Namespace
