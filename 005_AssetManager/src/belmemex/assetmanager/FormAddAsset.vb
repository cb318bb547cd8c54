' Runs the dialog for adding a new asset. Choosing an asset class fills the type list through
' initCboAssetTypes. Choosing a type stores that type's codes and ids in fields and rebuilds the
' tab pages through initNPtabs. Both selection handlers share _dsAssetTemplate: when it holds
' unsaved changes they ask before discarding it, and if the user refuses they put the previous
' index back. The _inAssetTypeChange and _inAssetClassChange flags keep that reset from running
' the handler again. In simplified UI mode the constructor hides OK and Cancel and adds one button
' to a shared menu panel instead.
Imports AssetManager.belmemexTypeDefinitions
Imports ComponentFactory
Imports BelteDor.BaseActions
Imports BelteDor.util
Imports BelteDor
Imports belmemex.component.sql
Imports belmemex.eac
Imports belmemex.util
Imports System.ComponentModel
Namespace belmemex.assetmanager
Partial Public Class FormAddAsset
  Inherits BelmemexForm

  Private _slctNewLoc As Boolean
  Private _belmemexAssetTypeID As String
  Private _belmemexAssetTypeHasDriveOption As Boolean = False
  Private _asTypeCode As String
  Private _asDBSite As String
  Private _asDBID As String
  Private _util As New Util
  Private _tabPageIdentification As System.Windows.Forms.TabPage
  Private _tabPageManufacturer As System.Windows.Forms.TabPage
  Private _segmentTypeCode As Integer
  ''' <summary>
  ''' The last accepted type and class indexes. The handlers restore them when the user keeps the
  ''' entered data or picks a type other than the one linked to the channel.
  ''' </summary>
  Private _assetTypeSelectedIndex As Integer
  Private _assetClassSelectedIndex As Integer
  Private _assetTypeName As String
  Private _segmentName As String
  Private _segmentUUID As String
  Private _segmentSite As String
  Private _isCopy As Boolean
  Private _tabsInitialized As Boolean
  ''' <summary>
  ''' Re-entrancy guards, set while a selection handler runs, so that setting SelectedIndex inside
  ''' the handler returns at once instead of prompting again.
  ''' </summary>
  Private _inAssetTypeChange As Boolean
  Private _inAssetClassChange As Boolean
  Private _tooltip1 As ToolTip
  Private _dataDef As DataSet
  Private _dsCopyAsset As DataSet
  ''' <summary>
  ''' Data behind the tabs now shown. It is Nothing until a type is built, and while it is Nothing,
  ''' switching class or type needs no confirmation. Both handlers clear it before rebuilding.
  ''' </summary>
  Private _dsAssetTemplate As DataSet
  Private _dsGlobalAA As DataSet
  Private _pdmatestLocationItems As DataSet
  Private _assetAARow As DataRow
  Private _showOutOfRangePopUp As Boolean = True
  Private _isNewFolderNeeded As Boolean = False
  Private _newAssetSegmentUUID As String = ""
  Private _osTB As TextBox = Nothing
  Private _dtpGMTReceiving As clsDateTimePicker
  ''' <summary>
  ''' When not empty, this is the only asset type id the type handler accepts. Any other choice is
  ''' rejected with a message naming _belmemexAsTypeNameLinkedToChannel.
  ''' </summary>
  Private _belmemexAsTypeLinkedToChannel As String = ""
  Private _belmemexAsTypeNameLinkedToChannel As String = ""
  Private _shownChangeDestMessage As Boolean = False


  Private _assetInterface As AssetInterface = AssetInterface.GetInstance()
  ''' <summary>
  ''' Optional name from the constructor. After each type change it is written into the
  ''' user_tag_ident text box of the newly built tabs.
  ''' </summary>
  Private _userAssignedAssetName As String
  Private _saveButton As Button
  Private BELMEMEX_SITE_CODE As String = "000003F0066FD34F"

  Private WithEvents TxtBoxProvider As New ErrorProvider

  Private _cbEnabledOnCheckList As New List(Of Object)
  Private _cbEnabledOnUnCheckList As New List(Of Object)
  Private _driverCB As CheckBox = Nothing
  Private _driveMaxFreqTB As TextBox = Nothing
  Private _driveMinFreqTB As TextBox = Nothing
  Private _driveOnSegmentDS As DataSet = Nothing
  Private _fieldRegulatorCB As CheckBox = Nothing
  Private _fieldRegulatorConrols As List(Of Control)

  Public Sub New(ByRef ref_objects As ReferenceObjects, Optional asset_name As String = Nothing)
    MyBase.New(ref_objects, True)

    ' This call is required by the designer.
    TxtBoxProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
    ' The provider is a field initializer, so it already exists here and can be set up before
    ' InitializeComponent.
    TxtBoxProvider.Icon = My.Resources.InfoCircle
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    _userAssignedAssetName = asset_name

    Dim isSimplified As Boolean = UI.runninginsimplified

    ' A new button takes the place of the hidden OK and Cancel. It calls the same btnOk_Click
    ' handler and is registered with the simplified menu controller under this form's hash code.
    If isSimplified Then
      _saveButton = New Button
      _saveButton.Text = MultiLang.Translate("Okay")
      _saveButton.Width = 120
      _saveButton.Tag = New SimplifiedButtonTag("Add Asset", SimplifiedIconSelection.Okay, Nothing)
      AddHandler _saveButton.Click, AddressOf btnOk_Click

      UI.simplifiedmenucontroller.AddButtonToPanel(_saveButton, Me.GetHashCode())
      btnOk.Visible = False
      btnCancel.Visible = False
    End If

  End Sub

  ''' <inheritdoc cref="Form.Dispose(bool disposing)"/>
  Protected Overrides Sub Dispose(disposing As Boolean)
    ' Designer components are disposed only on an explicit Dispose call, not during finalization.
    If disposing Then
      If components IsNot Nothing Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents PanelBottom As System.Windows.Forms.Panel
  Friend WithEvents btnOk As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents btnApply As System.Windows.Forms.Button
  Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents PanelClass As System.Windows.Forms.Panel
  Friend WithEvents PanelType As System.Windows.Forms.Panel
  Friend WithEvents PanelTabs As System.Windows.Forms.Panel
  Friend WithEvents cboAssetClass As System.Windows.Forms.ComboBox
  Friend WithEvents lblAssetClass As System.Windows.Forms.Label
  Friend WithEvents lblClass As System.Windows.Forms.Label
  Friend WithEvents cboAssetType As System.Windows.Forms.ComboBox
  Friend WithEvents lblAssetType As System.Windows.Forms.Label
  Friend WithEvents lblType As System.Windows.Forms.Label
  Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider

  <DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(FormAddAsset))
    Me.PanelBottom = New Panel()
    Me.btnOk = New Button()
    Me.btnCancel = New Button()
    Me.btnApply = New Button()
    Me.PanelClass = New Panel()
    Me.cboAssetClass = New ComboBox()
    Me.lblAssetClass = New Label()
    Me.lblClass = New Label()
    Me.TabControl1 = New TabControl()
    Me.PanelType = New Panel()
    Me.cboAssetType = New ComboBox()
    Me.lblAssetType = New Label()
    Me.lblType = New Label()
    Me.PanelTabs = New Panel()
    Me.PanelBottom.SuspendLayout()
    Me.PanelClass.SuspendLayout()
    Me.PanelType.SuspendLayout()
    Me.PanelTabs.SuspendLayout()
    Me.SuspendLayout()
    '
    'PanelBottom
    '
    Me.PanelBottom.BorderStyle = BorderStyle.FixedSingle
    Me.PanelBottom.Controls.Add(Me.btnOk)
    Me.PanelBottom.Controls.Add(Me.btnCancel)
    Me.PanelBottom.Controls.Add(Me.btnApply)
    resources.ApplyResources(Me.PanelBottom, "PanelBottom")
    Me.PanelBottom.Name = "PanelBottom"
    '
    'btnOk
    '
    resources.ApplyResources(Me.btnOk, "btnOk")
    Me.btnOk.Name = "btnOk"
    '
    'btnCancel
    '
    resources.ApplyResources(Me.btnCancel, "btnCancel")
    Me.btnCancel.Name = "btnCancel"
    '
    'btnApply
    '
    resources.ApplyResources(Me.btnApply, "btnApply")
    Me.btnApply.Name = "btnApply"
    '
    'PanelClass
    '
    Me.PanelClass.BorderStyle = BorderStyle.FixedSingle
    Me.PanelClass.Controls.Add(Me.cboAssetClass)
    Me.PanelClass.Controls.Add(Me.lblAssetClass)
    Me.PanelClass.Controls.Add(Me.lblClass)
    resources.ApplyResources(Me.PanelClass, "PanelClass")
    Me.PanelClass.Name = "PanelClass"
    '
    'cboAssetClass
    '
    Me.cboAssetClass.DropDownStyle = ComboBoxStyle.DropDownList
    resources.ApplyResources(Me.cboAssetClass, "cboAssetClass")
    Me.cboAssetClass.Name = "cboAssetClass"
    '
    'lblAssetClass
    '
    Me.lblAssetClass.BackColor = System.Drawing.Color.White
    Me.lblAssetClass.BorderStyle = BorderStyle.Fixed3D
    resources.ApplyResources(Me.lblAssetClass, "lblAssetClass")
    Me.lblAssetClass.Name = "lblAssetClass"
    '
    'lblClass
    '
    resources.ApplyResources(Me.lblClass, "lblClass")
    Me.lblClass.Name = "lblClass"
    '
    'TabControl1
    '
    resources.ApplyResources(Me.TabControl1, "TabControl1")
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    '
    'PanelType
    '
    Me.PanelType.BorderStyle = BorderStyle.FixedSingle
    Me.PanelType.Controls.Add(Me.cboAssetType)
    Me.PanelType.Controls.Add(Me.lblAssetType)
    Me.PanelType.Controls.Add(Me.lblType)
    resources.ApplyResources(Me.PanelType, "PanelType")
    Me.PanelType.Name = "PanelType"
    '
    'cboAssetType
    '
    Me.cboAssetType.DropDownStyle = ComboBoxStyle.DropDownList
    resources.ApplyResources(Me.cboAssetType, "cboAssetType")
    Me.cboAssetType.Name = "cboAssetType"
    '
    'lblAssetType
    '
    Me.lblAssetType.BackColor = System.Drawing.Color.White
    Me.lblAssetType.BorderStyle = BorderStyle.Fixed3D
    resources.ApplyResources(Me.lblAssetType, "lblAssetType")
    Me.lblAssetType.Name = "lblAssetType"
    '
    'lblType
    '
    resources.ApplyResources(Me.lblType, "lblType")
    Me.lblType.Name = "lblType"
    '
    'PanelTabs
    '
    Me.PanelTabs.Controls.Add(Me.TabControl1)
    resources.ApplyResources(Me.PanelTabs, "PanelTabs")
    Me.PanelTabs.Name = "PanelTabs"
    '
    'FormAddAsset
    '
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.PanelTabs)
    Me.Controls.Add(Me.PanelType)
    Me.Controls.Add(Me.PanelClass)
    Me.Controls.Add(Me.PanelBottom)
    Me.MaximizeBox = False
    Me.Name = "FormAddAsset"
    Me.PanelBottom.ResumeLayout(False)
    Me.PanelClass.ResumeLayout(False)
    Me.PanelType.ResumeLayout(False)
    Me.PanelTabs.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

  ''' <summary>
  ''' The setter ignores the assigned value, so reading this property returns the base class value
  ''' whatever is assigned through it.
  ''' </summary>
  Public Overrides Property MaximumSize() As System.Drawing.Size
    Get
      Return MyBase.MaximumSize
    End Get
    Set(ByVal Value As System.Drawing.Size)
    End Set
  End Property

  ''' <summary>
  ''' Applies a newly chosen asset type. It checks the pending-data and channel-link rules, copies
  ''' the codes and ids from the AsType in the item's tag, then clears the tab control and rebuilds
  ''' the tabs.
  ''' </summary>
  Private Sub cboAssetType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssetType.SelectedIndexChanged
    Cursor = Cursors.WaitCursor
    Try
      ' A SelectedIndex reset made by this handler itself arrives here and is ignored.
      If _inAssetTypeChange Then
        Return
      End If

      _inAssetTypeChange = True

      ' The prompt appears only when a template exists, has at least one table and reports
      ' changes. The empty branches skip it.
      If _dsAssetTemplate Is Nothing Then
      Else
        If _dsAssetTemplate.Tables.Count < 1 Then
        Else
          If _dsAssetTemplate.HasChanges Then
            If MessageBox.Show(MultiLang.TranslateFormat("This will cause you to lose all information you have entered.{0}Do you wish to continue?", Environment.NewLine), MultiLang.Translate("New Asset Type"), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
              ' Restoring the index raises this event again, and the flag, still set, turns it
              ' away.
              cboAssetType.SelectedIndex = _assetTypeSelectedIndex
              _inAssetTypeChange = False
              Cursor = Cursors.Default
              Return
            End If
          End If
        End If
      End If
      Dim selectedType As AsType = cboAssetType.SelectedItem.tag

      If _belmemexAsTypeLinkedToChannel <> "" Then
        ' For example, if the link holds type id A and the user picks type B, the message names
        ' the linked type and the selection returns to _assetTypeSelectedIndex.
        If _belmemexAsTypeLinkedToChannel <> selectedType.belmemex_as_type_id Then
          MessageBox.Show(MultiLang.TranslateFormat("The segment has an asset type of '{1}' linked to it.{0}You can only select that type.{0}Please remove that PdMAEYE link if you want to add a different asset type", Environment.NewLine, _belmemexAsTypeNameLinkedToChannel), MultiLang.Translate("Mismatch Asset Type"), MessageBoxButtons.OK)
          cboAssetType.SelectedIndex = _assetTypeSelectedIndex
          _inAssetTypeChange = False
          Cursor = Cursors.Default
          Return
        End If
      End If
      _asTypeCode = selectedType.As_Type_Code
      _belmemexAssetTypeID = selectedType.belmemex_as_type_id
      _asDBSite = selectedType.as_db_site
      _asDBID = selectedType.as_db_id
      _assetTypeName = cboAssetType.Text
      TabControl1.Controls.Clear()
      _dsAssetTemplate = Nothing
      ' Processes pending messages, such as repainting the emptied tab control, before the tabs
      ' are rebuilt.
      Application.DoEvents()
      btnOk.Enabled = True
      btnApply.Enabled = True
      initNPtabs()
      ' Recorded only after a successful rebuild, so a later refusal returns to this type.
      _assetTypeSelectedIndex = cboAssetType.SelectedIndex

      If Not String.IsNullOrEmpty(_userAssignedAssetName) Then
        AssignValueToTextBox("user_tag_ident", _userAssignedAssetName)
      End If

    Catch ex As Exception
      ' On an error the index is not recorded. The flag and cursor are still reset by the lines
      ' after the Try block.
      Debug.DisplayError(ex, "")
      _inAssetTypeChange = False
    End Try
    _inAssetTypeChange = False
    Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' Applies a newly chosen asset class. After the same discard confirmation as the type handler,
  ''' it clears the tabs and template, loads the class's types using the class code in the item's
  ''' tag, and enables the type panel.
  ''' </summary>
  Private Sub cboAssetClass_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssetClass.SelectedIndexChanged
    Cursor = Cursors.WaitCursor
    Try
      ' Read before the re-entrancy check through late binding on sender, so the item must expose
      ' tag and text members.
      Dim assetclass As String = sender.SelectedItem.tag
      Dim assetclassname As String = sender.SelectedItem.text

      If _inAssetClassChange Then
        Return
      End If

      _inAssetClassChange = True

      If _dsAssetTemplate Is Nothing Then
      Else
        If _dsAssetTemplate.Tables.Count < 1 Then
        Else
          If _dsAssetTemplate.HasChanges Then
            If MessageBox.Show(MultiLang.TranslateFormat("This will cause you to lose all information you have entered.{0}Do you wish to continue?",
                                                     Environment.NewLine),
                               MultiLang.Translate("New Asset Class"),
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Exclamation) = DialogResult.No Then
              cboAssetClass.SelectedIndex = _assetClassSelectedIndex
              _inAssetClassChange = False
              Cursor = Cursors.Default
              Return
            End If
          End If
        End If
      End If
      TabControl1.Controls.Clear()
      _dsAssetTemplate = Nothing
      Application.DoEvents()
      initCboAssetTypes(assetclass)
      PanelType.Enabled = True
      ' Stored after the type list loads, so a refused later change returns to this class.
      _assetClassSelectedIndex = cboAssetClass.SelectedIndex
    Catch ex As Exception
      Debug.DisplayError(ex, "")
      ' On failure the class controls go back to a choosable state, the class label is emptied and
      ' hidden, and the type panel is disabled so no type can be chosen.
      MessageBox.Show(MultiLang.Translate("Error with selected class."),
                      MultiLang.Translate("Asset Class Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
      cboAssetClass.Visible = True
      lblClass.Enabled = True
      lblAssetClass.Text = ""
      lblAssetClass.Visible = False
      PanelType.Enabled = False
      _inAssetClassChange = False
    End Try
    ' Runs after both the normal path and the Catch block, clearing the guard and restoring the
    ' cursor. The early returns set these themselves.
    _inAssetClassChange = False
    Cursor = Cursors.Default
  End Sub
End Class
End Namespace
