' Shows a tree of the available auto tests and their windows, and lets the user open, close or
' close all of those windows across several ActiveTestData entries. The caller sets the
' controller, the ActiveTestData array and the test selection, then calls FormInitialize.
' FormInitialize builds a root node, and AddAvailableEmaxTest adds one TopNode per matching test
' and one FormNode per entry in that test's form list. Every FormNode is collected in
' TreeNodeList, and that same list is handed to each entry's com.TreeNodeList. Button and
' context-menu state follow the selected node's tag type and image index, where image index 1
' enables Close instead of Open.
Imports Emax.belmemex.emax.FormControlSharedMethods
Imports ZenroLin.belmemex.emax
Imports belmemex.util

Public Class formAutoTestManager
    Implements ISaveTestData

    Private PDO As Object
    '-- There should only be one ActiveTestData array inthe ClsFormControlUtil class. Other values that need to be specific to an ATD will be pulled off the 'short' when one is needed
    Dim AtdList(3) As ActiveTestData 'This is used just to hold the references until the form initialize has been called.
    ''' <summary>
    ''' Compared case-insensitively in FormInitialize and used as the interface name of the Fault
    ''' Zone node. It must be set before FormInitialize, because a Nothing value throws at ToLower.
    ''' </summary>
    Private TestSelection_Val As String
    ''' <summary>
    ''' Reused as scratch: each node gets a fresh NodeTagData instance before being tagged, so this
    ''' field only holds the last tag that was built.
    ''' </summary>
    Dim nodeTagData As NodeTagData
    ''' <summary>
    ''' Holds every FormNode added to the tree. FormInitialize gives this same ArrayList instance to
    ''' every test entry, and FindCheckMark scans it to decide whether Close All is enabled.
    ''' </summary>
    Private TreeNodeList As New ArrayList
    ''' <summary>
    ''' Must be set through SetEmaxAutoTestFormController before a window is opened, displayed or
    ''' speed-updated, or before Close All is answered Yes. Otherwise those calls hit a null
    ''' reference.
    ''' </summary>
    Private _formController As EmaxAutoTestFormController
    ''' <summary>
    ''' Late-bound UI object stored by FormInitialize and used only by ShowChangeHealthLevel.
    ''' </summary>
    Private _ui As Object

    ''' <summary>
    ''' Built by BuildTreeContextMenu. EnableCmdbuttons attaches it to the tree only while an
    ''' unopened FormNode is selected.
    ''' </summary>
    Public WithEvents showOpenFormMenu As ContextMenu
    Public WithEvents ctxtMenuShowFullSize As New MenuItem
    Public WithEvents ctxtMenuShowCompact As New MenuItem

    Dim menuBar As New System.Windows.Forms.MenuStrip

    ''' <summary>
    ''' The references are passed to the base form before the designer controls are created.
    ''' </summary>
    Sub New(references As ReferenceObjects)
        MyBase.New(references)
        InitializeComponent()
        initMenu()
    End Sub

    Public WriteOnly Property SetEmaxAutoTestFormController() As EmaxAutoTestFormController
        Set(value As EmaxAutoTestFormController)
            _formController = value
        End Set
    End Property

    '-- This value is set once during the initial creation of this form. 
    Public WriteOnly Property ActiveTestDataList() As ActiveTestData()
        Set(ByVal Value As ActiveTestData())
            ' Assigns the caller's array reference, so later changes the caller makes to its
            ' elements are seen here.
            AtdList = Value
        End Set
    End Property

    Public WriteOnly Property TestSelection() As String
        Set(value As String)
            ' Read by FormInitialize, so this must be assigned before that call.
            TestSelection_Val = value
        End Set
    End Property

    Private Sub initMenu()
    End Sub
    '----------------------------------------------------------------------------

    '-- Exits just the current form
    '----------------------------------------------------------------------------
    Private Sub ExitMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


    '--  Exits all windows
    '---------------------------------------------------------------------
    Private Sub exitAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ix As Integer

        ' Each entry is flagged with CloseAll before ReleaseChildren is called for it, and only
        ' then is this window closed.
        For ix = 0 To AtdList.GetUpperBound(0)
            AtdList(ix).com.CloseAll = True
            ReleaseChildren(AtdList(ix))
        Next

        Me.Close()
    End Sub
    '---------------------------------------------------------------------

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        '-- 03/17/2009 Set these all to nothing to prevent memory leaks with Selection Manager. There may be more to it than this
        '-- (All the TreeNodes Items are dimensioned not new, maybe new & nothing would be better), but this get things working as they are supposed to.
        Dim ix As Integer
        ' Breaks each entry's link to the shared node list before the window's record is removed
        ' from the open-form data.
        For ix = 0 To AtdList.GetUpperBound(0)
            AtdList(ix).com.TreeNodeList = Nothing
        Next
        ' The record is keyed by this form's GetHashCode value, so it must have been registered
        ' under the same key.
        UI.openFormData.removeForm(Me.GetHashCode())
    End Sub

    '-- This initializes the form. It is called from the WorkSpaceParent after the form is created.
    'It sets up the test tree.
    '---------------------------------------------------------------------------------
    Public Sub FormInitialize(ByRef ui As Object)
        Dim RootNode As TreeNode
        Dim ix As Short

        ' Any exception during setup is caught and logged here, so the auto test windows still
        ' open. The tree keeps whatever nodes were added before the failure.
        Try
            ' Kept for the late-bound health-level call made after Close All.
            _ui = ui

            treAvailableTestView.Nodes.Clear()

            'code for the Auto Tree

            '-- here are the test that can be selected. These need to be checked agains what ever test tree nodes
            'we really have. 
            RootNode = New TreeNode(MultiLang.TranslateFormat("Motor : {0} - {1}", AtdList(0).com.m_AssetName, AtdList(0).com.m_GMTDisplayTestDateTime))
            ' The root is tagged "Testnode", so selecting or expanding it moves the selection to
            ' its first child. Its label comes from entry 0 alone.
            RootNode.ImageIndex = 0
            RootNode.SelectedImageIndex = 0
            nodeTagData = New NodeTagData
            nodeTagData.nodeType = "Testnode"
            nodeTagData.TestName = "Auto"
            RootNode.Tag = nodeTagData


            ' The test selection is lowered on both sides, so "autoshowgraphs" and
            ' "AutoShowGraphs" match alike.
            If TestSelection_Val.ToLower() = "AutoShowGraphs".ToLower() Then
                AddAvailableEmaxTest(RootNode)
            Else
                AddAvailableEmaxTest(RootNode)
            End If

            ' The root is expanded only after it is in the view, so its children are visible
            ' straight away.
            treAvailableTestView.Nodes.Add(RootNode)
            RootNode.Expand()

            ' Every entry receives the same list instance, not a copy.
            For ix = 0 To AtdList.GetUpperBound(0)
                AtdList(ix).com.TreeNodeList = TreeNodeList
            Next

            ' When nothing is selected, this disables Open and Close and sets Close All from
            ' FindCheckMark.
            EnableCmdbuttons(treAvailableTestView.SelectedNode)


        Catch exp As System.Exception
            Debug.DisplayError(exp, "")
        End Try
    End Sub
    '---------------------------------------------------------------------------------

    ''' <summary>
    ''' Sends the command to the X-Machine to update the speed setting in response to the user having modified the speed setting
    ''' on one of the Auto Test windows.
    ''' </summary>
    ''' <param name="speed"></param>
    ''' <remarks></remarks>
    Public Sub UpdateAndSaveSpeedForAllAtd(speed As Single)
        ' Forwards the speed to the controller, which updates the forms it manages.
        _formController.UpdateSpeedOnForms(speed)
    End Sub

    'Add the available EMAX Tests to the test tree.
    '-------------------------------------------------------------------------------------------------------
    Private Sub AddAvailableEmaxTest(ByVal t_node As TreeNode)
        Dim RootNode As TreeNode
        Dim SubRootNode As TreeNode
        Dim ix As Short
        Dim jx As Short
        Dim Interfaces(,) As Object
        ' One form-definition DataSet is loaded from entry 0's assembly location and used for
        ' every entry.
        Dim ds As DataSet = getFormControlDef(AtdList(0).assemblyLocation)
        Dim test As String

        Dim mode As String
        Dim rows() As DataRow

        Try
            For ix = 0 To AtdList.GetUpperBound(0)
                Interfaces = AtdList(ix).com.FormList
                ' Builds a DataTable filter. For example, with test name "T1" and mode 2 it
                ' becomes "name = 'T1' AND (mode = '2' OR mode = '0')", so rows with mode 0 match
                ' every mode.
                test = "name = '" & AtdList(ix).com.CurrentTestName & "'"
                mode = "(mode = '" & CStr(AtdList(ix).com.m_Mode) & "' OR mode = '0')"
                ' Rows are sorted by Rank ascending, so the lowest-ranked match supplies the
                ' display name.
                rows = ds.Tables("Test").Select(test & " AND " & mode, "Rank ASC")
                ' An entry whose test has no matching row adds no TopNode, and none of its forms
                ' appear.
                If rows.Length > 0 Then
                    RootNode = New TreeNode(CStr(rows(0).Item("TestDisplayName")))
                    RootNode.ImageIndex = 0
                    RootNode.SelectedImageIndex = 0
                    nodeTagData = New NodeTagData
                    nodeTagData.nodeType = "TopNode"
                    nodeTagData.TestName = AtdList(ix).com.CurrentTestName
                    RootNode.Tag = nodeTagData

                    '-- Add the forms
                    For jx = 0 To Interfaces.GetUpperBound(0)
                        SubRootNode = New TreeNode(CStr(Interfaces(jx, 3)))
                        ' A non-empty column 1 gives image index 1. That index is what the
                        ' selection handlers, EnableCmdbuttons and FindCheckMark use to offer
                        ' Close rather than Open.
                        If Interfaces(jx, 1) IsNot Nothing Then
                            SubRootNode.ImageIndex = 1
                            SubRootNode.SelectedImageIndex = 1
                        Else
                            SubRootNode.ImageIndex = 0
                            SubRootNode.SelectedImageIndex = 0
                        End If
                        nodeTagData = New NodeTagData
                        nodeTagData.loaded = "False"
                        nodeTagData.nodeType = "FormNode"
                        nodeTagData.TestName = AtdList(ix).com.CurrentTestName
                        ' The test name and button name stored here are what the Close, Open and
                        ' display handlers use later to find the matching entry and form.
                        nodeTagData.interfacename = CStr(Interfaces(jx, 0))
                        nodeTagData.Title = CStr(Interfaces(jx, 2))
                        nodeTagData.ButtonName = CStr(Interfaces(jx, 3))
                        SubRootNode.Tag = nodeTagData
                        ' Added to the shared list as well as to the tree, so FindCheckMark sees
                        ' every form node.
                        TreeNodeList.Add(SubRootNode)
                        RootNode.Nodes.Add(SubRootNode)
                    Next
                    '-- Add the form
                    t_node.Nodes.Add(RootNode)
                End If

            Next
        Catch ex As System.Exception
            ' Sends the failure on to FormInitialize's handler, which logs it.
            Throw ex
        End Try
    End Sub
    'Add the available EMAX Tests to the fault zone part of the Auto Show tree
    '-------------------------------------------------------------------------------------------------------
    Private Sub AddFaultZone(ByVal t_node As TreeNode)
        ' Builds a "Report" Testnode holding one "Fault Zone" FormNode. That node's interface name
        ' is the test selection, and it starts with image 0, so it is offered for opening.
        Dim RootNode As TreeNode
        Dim SubRootNode As TreeNode

        Try

            RootNode = New TreeNode("Report")
            RootNode.ImageIndex = 0
            RootNode.SelectedImageIndex = 0
            nodeTagData = New NodeTagData
            nodeTagData.nodeType = "Testnode"
            nodeTagData.TestName = "Auto"
            RootNode.Tag = nodeTagData

            SubRootNode = New TreeNode("Fault Zone")
            SubRootNode.ImageIndex = 0
            SubRootNode.SelectedImageIndex = 0
            nodeTagData = New NodeTagData
            nodeTagData.loaded = "False"
            nodeTagData.nodeType = "FormNode"
            nodeTagData.TestName = "Fault Zone"
            nodeTagData.interfacename = TestSelection_Val
            SubRootNode.Tag = nodeTagData
            TreeNodeList.Add(SubRootNode)
            RootNode.Nodes.Add(SubRootNode)
            t_node.Nodes.Add(RootNode)

        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    Private Sub treAvailableTestView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treAvailableTestView.AfterSelect

        Try
            ' Checks run in order: a collapsed Testnode expands, an expanded Testnode hands the
            ' selection to its first child (which raises this event again), a TopNode disables
            ' both buttons, image 1 enables Close, and anything else enables Open.
            If sender.selectedNode.isExpanded = False And sender.selectedNode.Tag.Nodetype = "Testnode" Then
                treAvailableTestView.SelectedNode.Expand()
            ElseIf sender.selectedNode.Tag.Nodetype = "Testnode" Then
                treAvailableTestView.SelectedNode = sender.selectedNode.FirstNode
            ElseIf sender.selectedNode.Tag.Nodetype = "TopNode" Then
                EnableCloseForm(False)
                EnableCmdOpen(False)
            ElseIf sender.selectedNode.imageindex = 1 Then
                EnableCloseForm(True)
                EnableCmdOpen(False)
            Else
                EnableCloseForm(False)
                EnableCmdOpen(True)
            End If
        Catch ex As System.Exception
            Throw ex
        End Try

    End Sub

    Private Sub treAvailableTestView_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treAvailableTestView.AfterExpand
        Try
            ' Expanding a Testnode selects its first child. If it has no children, FirstNode is
            ' Nothing and the selection is cleared.
            If e.Node.Tag.Nodetype = "Testnode" Then
                treAvailableTestView.SelectedNode = e.Node.FirstNode
            End If
        Catch ex As System.Exception
            Throw ex
        End Try

    End Sub

    Private Sub treAvailableTestView_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treAvailableTestView.AfterCollapse

        ' Clearing the selection after a collapse keeps a hidden child from staying selected.
        treAvailableTestView.SelectedNode = Nothing
    End Sub

    Private Sub treAvailableTestView_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles treAvailableTestView.BeforeCollapse

        ' The selection is cleared and both buttons disabled before the collapse, so no button
        ' stays enabled for a node that is about to be hidden.
        treAvailableTestView.SelectedNode = Nothing
        EnableCloseForm(False)
        EnableCmdOpen(False)
    End Sub
    '----------------------------------------------------------------------------------------------------------

    Private Sub EnableCloseForm(ByVal isEnabled As Boolean)
        Me.cmdClose.Enabled = isEnabled
    End Sub

    Private Sub EnableCmdOpen(ByVal isEnabled As Boolean)
        Me.cmdOpen.Enabled = isEnabled
    End Sub

    Private Sub cmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Try
            Dim ixa As Integer
            For ixa = 0 To AtdList.GetUpperBound(0)
                ' Every entry whose current test name matches the node's test name is checked, and
                ' its window is looked up by the node's button name.
                If AtdList(ixa).com.CurrentTestName = treAvailableTestView.SelectedNode.Tag.TestName Then
                    Dim form_obj As Object = FormControlSharedMethods.GetFormObjectFromFormList(treAvailableTestView.SelectedNode.Tag.buttonName, AtdList(ixa))
                    If form_obj IsNot Nothing Then
                        form_obj.Close()
                    End If
                End If
            Next
            ' Button state is recomputed from the node's image index as it stands after the close.
            EnableCmdbuttons(treAvailableTestView.SelectedNode)
            treAvailableTestView.Select()

        Catch exp As Exception
            Throw exp
        End Try

    End Sub

    Private Sub cmdCloseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCloseAll.Click
        Try
            Dim ixa As Integer

            ' Each entry is flagged and released in its own Try, so an error on one entry is
            ' ignored and the remaining entries are still released.
            For ixa = 0 To AtdList.GetUpperBound(0)
                Try
                    AtdList(ixa).com.CloseAll = True
                    ReleaseChildren(AtdList(ixa))
                Catch ex As System.Exception
                End Try
            Next
            EnableCmdbuttons(treAvailableTestView.SelectedNode)
            treAvailableTestView.Select()
        Catch ex As System.Exception
            Throw ex
        End Try

        ' The question is asked once per manager window: the flag is set whatever the answer, so
        ' later Close All clicks skip the prompt.
        If Not hasAskedToCloseWindow Then
            If MessageBox.Show(MultiLang.Translate("Would you like to close the EMAX window?"), MultiLang.Translate("Close Windows"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' The controller closes the window only when this form has a parent; without one,
                ' answering Yes does nothing.
                If Me.Parent IsNot Nothing Then
                    _formController.CloseEmaxWindow()
                    ShowChangeHealthLevel()
                End If
            End If
            hasAskedToCloseWindow = True
        End If

    End Sub

    Private hasAskedToCloseWindow As Boolean = False
    Private Sub ShowChangeHealthLevel()
        'When running in the simplified user interface, show the 
        'component details screen upon close.
        If _ui.RunningInSimplified Then
            ' Late-bound call into the asset manager component, made only when the UI reports the
            ' simplified mode.
            _ui.getComponentRef("AssetManager").methodinterface("showhealthlevel", Nothing)
        End If
    End Sub

    Private Sub cmdOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        If treAvailableTestView.SelectedNode IsNot Nothing Then
            ' Only a FormNode with image 0 is opened, so a window already shown is not opened
            ' twice from this button.
            If treAvailableTestView.SelectedNode.ImageIndex = 0 And treAvailableTestView.SelectedNode.Tag.nodeType = "FormNode" Then
                OpenForm()
            End If
        End If
    End Sub


    '-- Apparently the Auto Test form doesn't work when the form is opened as modal (true), so the false has be explicity passed in.
    Private Function OpenForm(Optional ByVal isCompact As Boolean = True) As Boolean
        ' isCompact defaults to True, so the Open button and double click open compact windows.
        ' Only the full-size menu passes False.
        Try
            Dim ix As Integer
            Dim newFormName As String

            For ix = 0 To AtdList.GetUpperBound(0)
                ' Every entry whose test name matches opens its own window, so more than one
                ' window can open from a single node.
                If AtdList(ix).com.CurrentTestName = treAvailableTestView.SelectedNode.Tag.TestName Then
                    ' Made compact, shown whole below when asked full size: a window made full size is the main window's
                    ' child (InitForms.SetChildAttributes), which Mono cannot move into the container (its MDI handlers
                    ' stay on the window and fail on its first move).
                    AtdList(ix).com.FormSizeIsCompact = True

                    ' The window name is resolved from the node's button name for that entry
                    ' before the form is created.
                    newFormName = FormControlSharedMethods.GetNameFromXML(treAvailableTestView.SelectedNode.Tag.buttonName, AtdList(ix))
                    Dim f As Object = FormInitializer.InitForm(AtdList(ix), newFormName)

                    ' Only forms for this one test type receive a reference back to this manager.
                    If AtdList(ix).com.m_TestTypeId = BelmemexTestTypes._12BandMarineAutoTestPlusVib Then
                        'Tuple, give the AutoTest manager a reference to the form, so the form can interact with the building tree. 
                        f.formmanager = Me
                    End If

                    ' Full size is applied after creation with MenuShowAll, which fits the note
                    ' above about every window starting compact.
                    If Not isCompact Then f.MenuShowAll()

                    ' The form is registered with the workspace under its own Name.
                    _formController.AddFormToWorkspace(f.name, f)
                End If
            Next

            EnableCmdbuttons(treAvailableTestView.SelectedNode)
            treAvailableTestView.Select()

        Catch exp As Exception
            Throw exp
        End Try

    End Function

    '-- Disable all test buttons until a test is selected.
    Private Sub EnableCmdbuttons(ByVal treeNode As TreeNode)

        ' The context menu is removed first and re-attached below only for an unopened FormNode,
        ' so opened windows and group nodes get no open menu.
        treAvailableTestView.ContextMenu = Nothing

        '-- This disables and hides the open form menu.
        If treeNode Is Nothing Then
            EnableCloseForm(False)
            EnableCmdOpen(False)
        ElseIf treeNode.Tag.Nodetype = "Testnode" Or treeNode.Tag.Nodetype = "TopNode" Then
            EnableCloseForm(False)
            EnableCmdOpen(False)
        Else
            If treeNode.ImageIndex = 1 Then
                EnableCloseForm(True)
                EnableCmdOpen(False)
            Else
                EnableCloseForm(False)
                EnableCmdOpen(True)
                treAvailableTestView.ContextMenu = showOpenFormMenu
            End If
        End If

        ' Close All is enabled whenever any form node in the shared list shows image index 1,
        ' whichever node is selected.
        cmdCloseAll.Enabled = FindCheckMark()

    End Sub
    '------Function loops through tree to find a form opened
    '------Returns true if a form is opened, false if none are open
    Private Function FindCheckMark() As Boolean
        Dim iy As Integer
        Dim thnode As TreeNode
        Try
            ' Returns True at the first node with image 1. If the loop ends or the list is empty,
            ' the function falls through and returns False, the Boolean default.
            For iy = 0 To TreeNodeList.Count - 1
                thnode = CType(TreeNodeList.Item(iy), TreeNode)
                If thnode.ImageIndex = 1 Then
                    Return True
                End If
            Next

        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    '-- Code used to create a right click menu on a tree node.
    '------------------------------------------------------------------------------------------
    Private Sub BuildTreeContextMenu()
        Try

            ' Menu texts are set before the items are added to the new menu.
            ctxtMenuShowFullSize.Text = "Open Full Size"
            ctxtMenuShowCompact.Text = "Open Compact"

            '-- This initializes the context menue for the tree
            showOpenFormMenu = New ContextMenu()
            showOpenFormMenu.MenuItems.Add(ctxtMenuShowFullSize)
            showOpenFormMenu.MenuItems.Add(ctxtMenuShowCompact)
            ' The menu is attached straight away, but EnableCmdbuttons later removes or
            ' re-attaches it according to the selection.
            treAvailableTestView.ContextMenu = showOpenFormMenu

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub ctxtMenuShowCompact_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowCompact.Click
        Try
            If treAvailableTestView.SelectedNode IsNot Nothing Then
                If treAvailableTestView.SelectedNode.ImageIndex = 0 And treAvailableTestView.SelectedNode.Tag.nodeType = "FormNode" Then
                    ' The Open Compact menu item opens the window with the same compact setting
                    ' the Open button uses.
                    OpenForm(True)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub ctxtMenuShowFullSize_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowFullSize.Click
        Try
            If treAvailableTestView.SelectedNode IsNot Nothing Then
                If treAvailableTestView.SelectedNode.ImageIndex = 0 And treAvailableTestView.SelectedNode.Tag.nodeType = "FormNode" Then
                    ' Passing False makes OpenForm show the window whole with MenuShowAll.
                    OpenForm(False)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub treAvailableTestView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles treAvailableTestView.DoubleClick
        Try
            If treAvailableTestView.SelectedNode IsNot Nothing Then
                If treAvailableTestView.SelectedNode.ImageIndex = 0 And treAvailableTestView.SelectedNode.Tag.nodeType = "FormNode" Then
                    ' Applies the same image-0 FormNode check as the Open button before opening
                    ' compact.
                    OpenForm(True)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub treAvailableTestView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treAvailableTestView.MouseDown

        Try
            ' Only left clicks are handled; right clicks leave the button state and context menu
            ' as they were.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If treAvailableTestView.SelectedNode IsNot Nothing Then
                    ' This sets the buttons from the image index alone; the single-click branch
                    ' below recalculates them with the node type taken into account.
                    If sender.selectedNode.imageindex = 1 Then
                        EnableCloseForm(True)
                        EnableCmdOpen(False)
                    Else
                        EnableCloseForm(False)
                        EnableCmdOpen(True)
                    End If

                    ' A double click opens an unopened form compact, or brings an already shown
                    ' form forward through the controller.
                    If e.Clicks > 1 Then
                        If treAvailableTestView.SelectedNode IsNot Nothing Then
                            If treAvailableTestView.SelectedNode.ImageIndex = 0 And treAvailableTestView.SelectedNode.Tag.nodeType = "FormNode" Then
                                OpenForm(True)
                            ElseIf treAvailableTestView.SelectedNode.ImageIndex = 1 And treAvailableTestView.SelectedNode.Tag.nodetype = "FormNode" Then

                                ' Stops at the first entry whose test name matches, so only one
                                ' window is brought forward. If the form cannot be found, the user
                                ' sees an error message.
                                For Each atd As ActiveTestData In AtdList
                                    If atd.com.CurrentTestName = treAvailableTestView.SelectedNode.Tag.testname Then
                                        Dim windowForm As Form = GetFormObjectFromFormList(treAvailableTestView.SelectedNode.Tag.buttonName, atd)
                                        If windowForm IsNot Nothing Then
                                            _formController.DisplayForm(windowForm.Name)
                                        Else
                                            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to display that window."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            Debug.WriteLine("ERROR ------------- in treAvailableTestView_MouseDown, form was nothing when retrieved from GetFormObjectFromFormList()")
                                        End If

                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' A single click rebuilds the full button and context-menu state for the
                        ' selected node.
                        EnableCmdbuttons(treAvailableTestView.SelectedNode)
                    End If

                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' The body assigns no result, so the call returns False, the Boolean default.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData

    End Function
End Class
