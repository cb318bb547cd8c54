' Sets up the model-management form. Callers first pass in an external model id or asset type, the
' late-bound data object PdO, the UI form and an asset interface through the setters, then call
' formInitialize. formInitialize resets its flags, takes the site code from the active selection,
' builds the toolbar, wires the threshold text boxes and the asset list columns, applies user
' rights, and finally builds the tree. loadTreeAssetTypes fills a two-level tree of asset-type
' folders holding model nodes, then setInitialDisplayModel chooses which node starts selected.
' Edits to the model name are written to the DataRow held in that text box's Tag and raise
' _AADataSetUpdated until ButtonAssign applies them.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports FarPoint.Win.Spread
Imports System.Reflection.Emit
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports Newtonsoft.Json
Imports belmemex.util


Namespace belmemex.assetmanager
    Partial Public Class FormManageModels
        Inherits Global.belmemex.util.BelmemexForm



        ''' <summary>
        ''' Read by setInitialDisplayModel, which selects the model node whose model_id equals this
        ''' value, so it must be set before formInitialize builds the tree.
        ''' </summary>
        Public WriteOnly Property set_external_model_id() As String
            Set(ByVal Value As String)
                _externalModelID = Value
            End Set
        End Property

        ''' <summary>
        ''' Used by setInitialDisplayModel only when no external model id is set, and compared
        ''' against each folder row's belmemex_as_type_id.
        ''' </summary>
        Public WriteOnly Property set_external_asset_type() As String
            Set(ByVal Value As String)
                _externalAssetType = Value
            End Set
        End Property

        ''' <summary>
        ''' PdO is typed Object and called late-bound under Option Strict Off; formInitialize calls
        ''' it at once, so this must run before formInitialize.
        ''' </summary>
        Public Sub setpdoRef(ByRef pdoRef As Object)
            PdO = pdoRef
        End Sub

        ''' <summary>
        ''' formInitialize reads activeSelection and getComponentRef from this form, so it must be
        ''' set beforehand.
        ''' </summary>
        Public Sub setUiRef(ByRef UI As System.Windows.Forms.Form)
            Me.UI = UI
        End Sub
        ''' <summary>
        ''' No type is declared, so the value is stored as Object without conversion.
        ''' </summary>
        Public WriteOnly Property setAssetInterface()
            Set(value)
                _assetInterface = value
            End Set
        End Property

        Public Sub formInitialize(Optional ByVal single_mode As Boolean = False,
                                  Optional ByVal set_read_only As Boolean = False)

            ButtonResetAssetAA.Enabled = False
            ButtonResetAssetTS.Enabled = False

            pnlAssetControls.Visible = False

            _readOnly = set_read_only
            _singleMode = single_mode
            _inTextBoxSetup = False
            _inMinMaxCheck = False
            _isSelected = False

            ' Asset types are cached here, but loadTreeAssetTypes fetches its own copy for the
            ' tree.
            _dsAssetType = PdO.getBelmeMexAssetTypesList

            _charting = UI.getComponentRef("Charting")

            ' A node type other than site, asset or segment leaves _siteCode at whatever value it
            ' already had.
            Dim sType As String = UI.activeselection.nodeType.ToString

            Select Case sType

                Case "site"
                    _siteCode = UI.activeSelection.site.site_code

                Case "asset"
                    ' For an asset selection the site comes from ActiveAsset, not from
                    ' UI.activeSelection.
                    _siteCode = ActiveAsset.asset_segmentsite

                Case "segment"
                    _siteCode = UI.activeSelection.segment.segment_site

            End Select

            ' createMenu must run before any code that looks up ToolBar1.Buttons by name; before
            ' that the named buttons do not exist and those lookups return Nothing.
            loadNavigationImageList()
            createMenu()

            ' remove delete if we are an asset manager
            If UI.activeSelection.appmode = AppMode.ASSET_MANAGER Then
                ToolBar1.Buttons("removeModelTBB").Visible = False
            End If

            _tsBELMEMEXTechClassId = "1"
            ' All eight alert and alarm threshold boxes share one KeyPress handler and one
            ' LostFocus handler. Each call to formInitialize attaches them again.
            AddHandler TextBoxAlertAbove1.KeyPress, AddressOf TextBox_KeyPress
            AddHandler TextBoxAlertBelow2.KeyPress, AddressOf TextBox_KeyPress
            AddHandler TextBoxAlertAbovePercent3.KeyPress, AddressOf TextBox_KeyPress
            AddHandler TextBoxAlertBelowPercent4.KeyPress, AddressOf TextBox_KeyPress
            AddHandler TextBoxAlarmAbove5.KeyPress, AddressOf TextBox_KeyPress
            AddHandler TextBoxAlarmBelow6.KeyPress, AddressOf TextBox_KeyPress
            AddHandler TextBoxAlarmAbovePercent7.KeyPress, AddressOf TextBox_KeyPress
            AddHandler TextBoxAlarmBelowPercent8.KeyPress, AddressOf TextBox_KeyPress

            AddHandler TextBoxAlertAbove1.LostFocus, AddressOf TextBox_LostFocus
            AddHandler TextBoxAlertBelow2.LostFocus, AddressOf TextBox_LostFocus
            AddHandler TextBoxAlertAbovePercent3.LostFocus, AddressOf TextBox_LostFocus
            AddHandler TextBoxAlertBelowPercent4.LostFocus, AddressOf TextBox_LostFocus
            AddHandler TextBoxAlarmAbove5.LostFocus, AddressOf TextBox_LostFocus
            AddHandler TextBoxAlarmBelow6.LostFocus, AddressOf TextBox_LostFocus
            AddHandler TextBoxAlarmAbovePercent7.LostFocus, AddressOf TextBox_LostFocus
            AddHandler TextBoxAlarmBelowPercent8.LostFocus, AddressOf TextBox_LostFocus

            ' Clear removes both columns and items, so the four columns below are rebuilt from
            ' scratch on each initialization.
            lvAssetList.Clear()

            lvAssetList.Columns.Add(MultiLang.Translate("Asset Name"), 200, HorizontalAlignment.Left)
            lvAssetList.Columns.Add(MultiLang.Translate("Model Warning Settings"), 150, HorizontalAlignment.Left)
            lvAssetList.Columns.Add(MultiLang.Translate("Model Created"), 150, HorizontalAlignment.Left)
            lvAssetList.Columns.Add(MultiLang.Translate("Site"), 150, HorizontalAlignment.Left)


            ' checkRights has to run before the two rights flags are tested below.
            checkRights()

            ' Without the manage right, a user loses Ok, Assign and add/remove model; in
            ' asset-manager mode removeModelTBB is already hidden.
            If _manageModelRight = False Then
                ButtonOk.Visible = False
                ButtonAssign.Visible = False
                ToolBar1.Buttons("addModelTBB").Enabled = False
                ToolBar1.Buttons("removeModelTBB").Enabled = False
            End If

            If _createAssetRight = False Then
                ToolBar1.Buttons("addAssetTBB").Enabled = False
            End If

            SetTreeRightClickMenu()
            ' loadTreeAssetTypes catches its own failures inside its Try, so this handler only
            ' sees errors raised outside that block.
            Try
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                loadTreeAssetTypes()
                System.Windows.Forms.Cursor.Current = Cursors.AppStarting
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Unable to load the Tree"), MultiLang.Translate("Load Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub
        Private Sub loadNamePlateInfo(ByVal model_db_site As String, ByVal model_db_id As String, ByVal model_id As String)
            ' Children are disposed from the last index down; disposing a control removes it from
            ' the collection, and counting down keeps the remaining indices valid.
            For i As Integer = panelNP.Controls.Count - 1 To 0 Step -1
                panelNP.Controls(i).Dispose()
            Next
            panelNP.Controls.Clear()
            Dim nplateds As DataSet = PdO.getBelmeMexModelSummaryList(model_db_site, model_db_id, model_id)

            Dim nplatepanel As Panel = Spreads.CreateModelNamePlatePanel(UI, nplateds, True, True, True, Nothing)
            ' The padding is set before the panel is docked to fill panelNP, so the nameplate
            ' content starts 10 pixels from the left edge.
            nplatepanel.DockPadding.Left = 10
            panelNP.Controls.Add(nplatepanel)
            nplatepanel.Dock = System.Windows.Forms.DockStyle.Fill
        End Sub

        Private Sub createMenu()

            Dim m As System.Windows.Forms.ToolBarButton
            Dim i As Integer
            ' headingNames and lookUpNames are parallel arrays: index i pairs a translated caption
            ' with the key used for later lookups, so both must keep the same order and length.
            Dim headingNames() As String = {MultiLang.Translate("Add Model"), MultiLang.Translate("Add Asset"), MultiLang.Translate("Remove Model"), MultiLang.Translate("Refresh")}
            Dim lookUpNames As String() = {"addModelTBB", "addAssetTBB", "removeModelTBB", "refreshTBB"}

            For i = 0 To lookUpNames.Length - 1
                ' A failure on one button is swallowed, so the remaining buttons are still added,
                ' but later lookups of the failed key find nothing.
                Try
                    m = New ToolBarButton(headingNames(i))
                    m.Name = lookUpNames(i)
                    ToolBar1.Buttons.Add(m)
                Catch ex As Exception

                End Try
            Next

            ToolBar1.TextAlign = ToolBarTextAlign.Right
            ToolBar1.AutoSize = True
            ToolBar1.Refresh()

        End Sub

        ''' <summary>
        ''' Picks the first node to show. With no external model id or asset type, it picks the
        ''' first model under the first folder. With a model id, it searches every folder's models
        ''' for that model_id. With only an asset type, it picks the first model under the folder
        ''' whose belmemex_as_type_id matches. An unset id is Nothing, which VB compares equal to "",
        ''' so it counts as empty.
        ''' </summary>
        Private Sub setInitialDisplayModel()
            Dim anode As System.Windows.Forms.TreeNode = Nothing
            Dim chnode As System.Windows.Forms.TreeNode
            Dim btnmodel As TreeViewTag
            Dim nodeFound As Boolean = False
            Dim r As DataRow

            For Each anode In TreeViewLeft.Nodes
                Dim atnode As System.Windows.Forms.TreeNode
                If Not nodeFound Then
                    If _externalModelID = "" And _externalAssetType = "" Then
                        atnode = anode
                        nodeFound = True
                    ElseIf Not _externalModelID = "" Then
                        atnode = anode
                        nodeFound = True
                    Else
                        btnmodel = anode.Tag
                        r = btnmodel.row
                        If r("belmemex_as_type_id") = _externalAssetType Then
                            atnode = anode
                            nodeFound = True
                        End If
                    End If
                End If

                ' A folder with no model children has nothing to iterate, so in the default case
                ' selection lands on the first model of the first non-empty folder.
                For Each chnode In anode.Nodes
                    If _externalModelID = "" And _externalAssetType = "" Then
                        TreeViewLeft.SelectedNode = chnode
                        Exit Sub
                    End If
                    If _externalModelID = "" Then
                        ' In the asset-type case the folder's own Tag row is tested, not the
                        ' child's, so the first child of the matching folder is chosen.
                        btnmodel = anode.Tag
                        r = btnmodel.row
                        If r("belmemex_as_type_id") = _externalAssetType Then
                            TreeViewLeft.SelectedNode = chnode
                            Exit Sub
                        End If
                    Else
                        btnmodel = chnode.Tag
                        r = btnmodel.row
                        If r("model_id") = _externalModelID Then
                            TreeViewLeft.SelectedNode = chnode
                            Exit Sub
                        End If

                    End If
                Next
            Next

            ' Reached only when no child matched. After the loop anode holds the last root node,
            ' so an unknown model id such as "42" selects the last folder; with an empty tree it
            ' is Nothing.
            TreeViewLeft.SelectedNode = anode

        End Sub


        ''' <summary>
        ''' Rebuilds the whole tree. Each asset_type_list row becomes a folder node, and each
        ''' q_belmemex_model_list row with the same as_type_code becomes a model child sorted by
        ''' user_tag_ident. Every node's Tag is a TreeViewTag holding its dataset, its row and a
        ''' "folder" or "model" type string.
        ''' </summary>
        Public Sub loadTreeAssetTypes()
            ' clear active selection
            _isSelected = False
            TreeViewLeft.Nodes.Clear()
            Dim r As DataRow
            Dim btnmodel As DataRow
            Dim dschild As DataSet
            Dim Parent As System.Windows.Forms.TreeNode
            Dim chnode As System.Windows.Forms.TreeNode


            Try
                Dim ds As DataSet = PdO.getBelmeMexAssetTypesList
                dschild = PdO.getModelListByAsType
                Change_Refresh_Selection()
                For Each r In ds.Tables("asset_type_list").Rows
                    ' Create a root tree node based on the current asset type.
                    Parent = New System.Windows.Forms.TreeNode(r("name"))
                    Dim btnAssetType As New TreeViewTag
                    btnAssetType.ds = ds
                    btnAssetType.row = r
                    btnAssetType.type = "folder"
                    btnAssetType.belmemex_as_class_id = r("belmemex_as_class_id")
                    Parent.Tag = btnAssetType
                    ' Folders show image 0, or 1 while selected; model nodes use image 2 in both
                    ' states.
                    Parent.ImageIndex = 0
                    Parent.SelectedImageIndex = 1
                    TreeViewLeft.Nodes.Add(Parent)
                    ' When the model table is missing, the folders are still added, just without
                    ' children.
                    If dschild.Tables("q_belmemex_model_list") IsNot Nothing Then

                        ' as_type_code is wrapped in single quotes inside the filter text, so a
                        ' code that contains a quote makes the expression invalid, and the Catch
                        ' below reports it.
                        For Each btnmodel In dschild.Tables("q_belmemex_model_list").Select("as_type_code=" & "'" & r("as_type_code") & "'", "user_tag_ident Asc")

                            chnode = New TreeNode(btnmodel("user_tag_ident"))

                            Dim btnModelRow As New TreeViewTag
                            btnModelRow.ds = dschild
                            btnModelRow.row = btnmodel
                            btnModelRow.type = "model"
                            chnode.Tag = btnModelRow
                            chnode.ImageIndex = 2
                            chnode.SelectedImageIndex = 2

                            Parent.Nodes.Add(chnode)
                        Next
                    End If
                Next
                TreeViewLeft.ExpandAll()
                ' Cleared so that no asset list loaded before the rebuild stays attached to the
                ' new selection.
                _dsAssetList = Nothing

                ' Must run after every node is added and expanded, because it walks
                ' TreeViewLeft.Nodes to choose the selection.
                setInitialDisplayModel()
            Catch ex As Exception

                MessageBox.Show(MultiLang.Translate("Unable to load the tree"), MultiLang.Translate("Manage Models"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End Try

        End Sub


        ''' <summary>
        ''' Searches depth-first through a control collection and returns the first ListView found,
        ''' or Nothing. The exact type-name comparison means a class derived from ListView does not
        ''' match.
        ''' </summary>
        Private Function getListView(ByRef ctrl_object As Object) As ListView

            For Each ctrl In ctrl_object

                If ctrl.GetType.ToString.ToLower = "system.windows.forms.listview" Then
                    Return ctrl
                Else
                    Dim found As ListView = getListView(ctrl.controls)
                    If found IsNot Nothing Then Return found
                End If

            Next

            Return Nothing

        End Function

        Private Sub TabControl2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl2.SelectedIndexChanged
            ' Each time the Assets tab is shown, the asset list is reloaded through setAssetList.
            If TabControl2.SelectedTab.Name = "tpAssets" Then
                setAssetList("", False)
            End If
        End Sub

        ''' <summary>
        ''' Despite its name, passing True locks input: the text boxes become read-only and the
        ''' toolbar, Assign, Ok and test-location controls are disabled.
        ''' </summary>
        Private Sub disableUserInput(enable_ui As Boolean)

            rtbFZDesc.ReadOnly = enable_ui
            rtbFZCaution.ReadOnly = enable_ui
            rtbFZSevere.ReadOnly = enable_ui
            rtbMlocDesc.ReadOnly = enable_ui

            TextBoxAlertBelow2.ReadOnly = enable_ui
            TextBoxAlertAbove1.ReadOnly = enable_ui

            TextBoxAlertBelowPercent4.ReadOnly = enable_ui
            TextBoxAlertAbovePercent3.ReadOnly = enable_ui

            TextBoxAlarmBelow6.ReadOnly = enable_ui
            TextBoxAlarmAbove5.ReadOnly = enable_ui

            TextBoxAlarmBelowPercent8.ReadOnly = enable_ui
            TextBoxAlarmAbovePercent7.ReadOnly = enable_ui

            ToolBar1.Enabled = Not enable_ui
            ButtonAssign.Enabled = Not enable_ui
            ButtonOk.Enabled = Not enable_ui
            testLocBtn.Enabled = Not enable_ui
            testLocationCB.Enabled = Not enable_ui

        End Sub

        Private Sub TextBoxModelName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxModelName.KeyPress
            ' With no DataRow in Tag, no model is loaded, so every keystroke is swallowed and the
            ' box cannot be edited.
            If sender.tag Is Nothing Then
                e.Handled = True
                Exit Sub
            End If
            ' Enter (character 13) commits the text to the row's tmp_name and marks the data set
            ' as changed.
            If Asc(e.KeyChar) = 13 Then
                Dim r As DataRow
                r = sender.tag
                r("tmp_name") = sender.text
                _AADataSetUpdated = True

            End If
        End Sub

        Private Sub TextBoxModelName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxModelName.LostFocus
            If sender.tag Is Nothing Then Exit Sub
            Dim r As DataRow
            r = sender.tag
            ' Leaving the box without changing the text does not mark the data set as changed, so
            ' unchanged models are not treated as edited.
            If r("tmp_name") = sender.Text Then Exit Sub
            r("tmp_name") = sender.Text

            _AADataSetUpdated = True

        End Sub

        Private Sub ButtonAssign_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButtonAssign.Click
            ' Writes the pending tmp_name and threshold edits through applyTheChanges.
            applyTheChanges()
        End Sub

    End Class
End Namespace
