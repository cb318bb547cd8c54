' Builds the main form's menu bar and toolbar from XML interface files, one file for the "ui"
' shell and one per registered component. BuildMenus is the entry point and must run first: it
' reads the shell file, then each component's file through the same parser, then lays out the
' toolbar, and finally adds simplified or static menus. While parsing, every toolbarbutton element
' goes into a shared list. The buttons for each component are then filtered, checked against
' requirements by reflection, sorted, given icons from a shared 32x32 image list, and added to the
' form's toolbar. Menu clicks go to a MenuItemEventHandler and toolbar clicks go to a
' ToolbarButtonEventHandler.
Imports System.Xml
Imports System.IO
Imports System.Reflection
Namespace belmemex.ui
    Public Class UIConstruction
        Private _mainForm As MainForm
        Private _menuItemEventHandler As MenuItemEventHandler
        ''' <summary>
        ''' Shared by every toolbar button across all components; a button's ImageIndex is its
        ''' position in this list, and AddToolbar attaches the list to the toolbar.
        ''' </summary>
        Private _toolBarImageList As New ImageList
        ''' <summary>
        ''' Holds ToolBarAttributes from every parsed file; it is never cleared, so
        ''' loadToolBarButtons filters it by component name on each call.
        ''' </summary>
        Private _toolBarArrayList As New ArrayList
        Private _makComponents As MakComponent
        ''' <summary>
        ''' Creates one MenuItemEventHandler that every dynamic and static menu item shares, and
        ''' fixes the icon size so that .ico files are later loaded at 32x32.
        ''' </summary>
        Public Sub New(ByRef ui_ref As MainForm, _
                       ByRef mak_components As MakComponent)
            _mainForm = ui_ref
            _makComponents = mak_components
            _menuItemEventHandler = New Global.UI.belmemex.ui.MenuItemEventHandler(_mainForm, _makComponents)
            _toolBarImageList.ImageSize = New System.Drawing.Size(32, 32)
            _toolBarImageList.ColorDepth = ColorDepth.Depth32Bit

        End Sub

        ''' <summary>
        ''' Builds the shell's menus first, and does the rest only if that succeeds, so a missing or
        ''' malformed shell file leaves the form with no component menus and no toolbar.
        ''' </summary>
        Public Sub BuildMenus(ByVal xml_config_file As String, _
                              ByVal app_mode As Integer, _
                              ByVal suite_name As String, _
                              ByRef component_array_list As List(Of ComponentAttributes))
            ' "ui" becomes the componentName of the shell's own menu items and toolbar entries.
            If buildUserInterfaceMenus(xml_config_file, "ui", app_mode, suite_name) = True Then
                FillOutMenuAndToolBars(app_mode, suite_name, component_array_list)
                AddToolbar()

                ' Simplified mode replaces the static Windows and Help menus. Either way they are
                ' added after all component menus, so they land at the end of MainMenu1.
                If _mainForm.RunningInSimplified() = True Then
                    _mainForm.InitializeSimplifiedMenus()
                Else
                    'The ORDER for adding these static menus makes a big difference.
                    loadStaticMenus()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Streams the file once with a forward-only reader. It keeps the current parent menu in
        ''' mi_node, attaches each new item beneath it, and returns False only when the file is
        ''' missing or the XML is malformed.
        ''' </summary>
        Private Function buildUserInterfaceMenus(ByVal xml_config_file As String, _
                                                 ByVal component_name As String, _
                                                 ByVal app_mode As Integer, _
                                                 ByVal suite_name As String) As Boolean
            ' Returns before any menu is touched, so the caller skips the rest of the build.
            If Not System.IO.File.Exists(xml_config_file) Then
                InformUser.ProgramError(Global.belmemex.util.MultiLang.TranslateFormat("Please check the UIComp.xml file, this file cannot be Loaded.{0}Trying Location: {1}", Environment.NewLine, xml_config_file), _
                                        Global.belmemex.util.MultiLang.Translate("Unable to Load Menus"))
                Return False
            End If


            ' Acts as the current parent; a submenu or menuitem must appear inside a menu element,
            ' because mi_node is Nothing until the first menu is read.
            Dim mi_node As BelmemexMenuItem = Nothing
            Dim sub_mi_node As BelmemexMenuItem
            Dim sub_mi As BelmemexMenuItem
            Dim tb_attributes As ToolBarAttributes
            Dim xmlr As New XmlTextReader(xml_config_file)
            Try
                xmlr.WhitespaceHandling = WhitespaceHandling.None
                ' Moves the reader to the section for the requested suite and app mode, so the
                ' loop below sees only that section's elements.
                CompFileReaderShifter.SetReaderToSuite(xmlr, suite_name)
                CompFileReaderShifter.SetReaderToAppMode(xmlr, CStr(app_mode))

                ' Captions are translated against the component's own assembly, falling back as
                ' described in GetCorrectAssembly.
                Dim correct_assembly As Assembly = GetCorrectAssembly(component_name)
                Do While (xmlr.Read())
                    ' A fresh object is made for each node, so each toolbarbutton element gets its
                    ' own attributes and never shares them with an earlier one.
                    tb_attributes = New ToolBarAttributes
                    Select Case xmlr.NodeType
                        Case XmlNodeType.Element
                            Select Case xmlr.Name
                                ' A top-level menu is added straight to the menu bar and becomes
                                ' the parent for any following submenu or menuitem elements.
                                Case "menu"
                                    xmlr.MoveToAttribute("caption")
                                    xmlr.ReadAttributeValue()
                                    Dim caption As String
                                    caption = Global.belmemex.util.MultiLang.TranslateFromAssembly(xmlr.Value, correct_assembly)

                                    sub_mi = New BelmemexMenuItem()
                                    sub_mi.Text = caption

                                    xmlr.MoveToAttribute("method")
                                    xmlr.ReadAttributeValue()
                                    sub_mi.method = xmlr.Value
                                    xmlr.MoveToAttribute("eventType")
                                    xmlr.ReadAttributeValue()
                                    sub_mi.eventType = xmlr.Value
                                    sub_mi.componentName = component_name
                                    sub_mi.type = "menu"

                                    ' Each MoveToAttribute/ReadAttributeValue pair puts the reader
                                    ' on that attribute's text, so Value returns the attribute
                                    ' value instead of the element's.
                                    _mainForm.MainMenu1.MenuItems.Add(sub_mi)
                                    mi_node = sub_mi

                                    'IN ORDER TO STORE MENUS IN ARRAYLIST
                                    _mainForm.menuItemRefArrayList.Add(sub_mi)

                                    AddHandler sub_mi.Click, AddressOf _menuItemEventHandler.MenuItem_Click
                                    AddHandler sub_mi.Select, AddressOf _menuItemEventHandler.MenuItem_Select
                                    xmlr.MoveToAttribute("name")
                                    xmlr.ReadAttributeValue()
                                    mi_node.name = xmlr.Value
                                ' A submenu nests under the current parent and then becomes the
                                ' parent itself until its end element restores the previous one.
                                Case "submenu"
                                    sub_mi = New BelmemexMenuItem()
                                    xmlr.MoveToAttribute("caption")
                                    xmlr.ReadAttributeValue()
                                    sub_mi.Text = Global.belmemex.util.MultiLang.TranslateFromAssembly(xmlr.Value, correct_assembly)
                                    xmlr.MoveToAttribute("name")
                                    xmlr.ReadAttributeValue()
                                    sub_mi.name = xmlr.Value
                                    xmlr.MoveToAttribute("method")
                                    xmlr.ReadAttributeValue()
                                    sub_mi.method = xmlr.Value
                                    xmlr.MoveToAttribute("eventType")
                                    xmlr.ReadAttributeValue()
                                    sub_mi.eventType = xmlr.Value
                                    sub_mi.componentName = component_name
                                    sub_mi.type = "submenu"
                                    ' For example, in menu A > submenu B > menuitem C, B is added
                                    ' under A, mi_node becomes B, and C lands under B.
                                    mi_node.MenuItems.Add(sub_mi)
                                    mi_node = sub_mi

                                    'IN ORDER TO STORE MENUS IN ARRAYLIST
                                    _mainForm.menuItemRefArrayList.Add(sub_mi)

                                    AddHandler sub_mi.Click, AddressOf _menuItemEventHandler.MenuItem_Click
                                    AddHandler sub_mi.Select, AddressOf _menuItemEventHandler.MenuItem_Select

                                ' A menuitem is a leaf: it is added under the current parent and
                                ' does not change mi_node.
                                Case "menuitem"
                                    sub_mi_node = New BelmemexMenuItem()
                                    xmlr.MoveToAttribute("method")
                                    xmlr.ReadAttributeValue()
                                    sub_mi_node.method = xmlr.Value.ToString

                                    xmlr.MoveToAttribute("caption")
                                    xmlr.ReadAttributeValue()
                                    sub_mi_node.Text = Global.belmemex.util.MultiLang.TranslateFromAssembly(xmlr.Value, correct_assembly)

                                    xmlr.MoveToAttribute("name")
                                    xmlr.ReadAttributeValue()
                                    sub_mi_node.name = xmlr.Value.ToString
                                    xmlr.MoveToAttribute("eventType")
                                    xmlr.ReadAttributeValue()
                                    sub_mi_node.eventType = xmlr.Value
                                    sub_mi_node.componentName = component_name
                                    sub_mi_node.type = "menuitem"
                                    mi_node.MenuItems.Add(sub_mi_node)
                                    sub_mi = mi_node

                                    'IN ORDER TO STORE MENUS IN ARRAYLIST
                                    _mainForm.menuItemRefArrayList.Add(sub_mi_node)

                                    AddHandler sub_mi_node.Click, AddressOf _menuItemEventHandler.MenuItem_Click
                                    AddHandler sub_mi_node.Select, AddressOf _menuItemEventHandler.MenuItem_Select

                                ' Toolbar buttons are not created here; only their attributes are
                                ' collected, and loadToolBarButtons builds the buttons later.
                                Case "toolbarbutton"
                                    xmlr.MoveToAttribute("caption")
                                    xmlr.ReadAttributeValue()
                                    tb_attributes.Caption = Global.belmemex.util.MultiLang.TranslateFromAssembly(xmlr.Value, correct_assembly)

                                    xmlr.MoveToAttribute("imagetoload")
                                    xmlr.ReadAttributeValue()
                                    tb_attributes.ImageToLoad = xmlr.Value.ToString

                                    ' A non-numeric order raises InvalidCastException, which the
                                    ' XmlException handler below does not catch, so it leaves this
                                    ' method.
                                    xmlr.MoveToAttribute("order")
                                    xmlr.ReadAttributeValue()
                                    tb_attributes.Order = CType(xmlr.Value.ToString, Integer)

                                    xmlr.MoveToAttribute("method")
                                    xmlr.ReadAttributeValue()
                                    tb_attributes.Method = xmlr.Value.ToString

                                    xmlr.MoveToAttribute("istest")
                                    xmlr.ReadAttributeValue()
                                    ' Only the exact text "0" marks a normal button; any other
                                    ' value, including "false", marks it as a test button.
                                    Try
                                        If xmlr.Value.ToString = "0" Then
                                            tb_attributes.IsTest = False
                                        Else
                                            tb_attributes.IsTest = True
                                        End If
                                    Catch
                                        tb_attributes.IsTest = False
                                    End Try

                                    ' checkReq is set only when ReadAttributeValue reports a
                                    ' value; otherwise it stays Nothing, and loadToolBarButtons
                                    ' treats that as passed.
                                    Try
                                        tb_attributes.checkReq = Nothing
                                        xmlr.MoveToAttribute("checkReq")
                                        If xmlr.ReadAttributeValue() = True Then
                                            tb_attributes.checkReq = xmlr.Value.ToString
                                        End If
                                    Catch ex As Exception
                                        Debug.DisplayError(ex, "")
                                    End Try

                                    ' checkReqAction defaults to 0; only the value 1 means "show
                                    ' disabled" when the requirement fails.
                                    Try
                                        tb_attributes.checkReqAction = 0
                                        xmlr.MoveToAttribute("checkReqAction")
                                        If xmlr.ReadAttributeValue() = True Then
                                            tb_attributes.checkReqAction = CType(xmlr.Value.ToString, Integer)
                                        End If
                                    Catch ex As Exception
                                        Debug.DisplayError(ex, "")
                                    End Try
                                    tb_attributes.ComponentName = component_name
                                    _toolBarArrayList.Add(tb_attributes)

                            End Select
                        ' End-element names are lowercased here, but start elements above are
                        ' matched case-sensitively.
                        Case XmlNodeType.EndElement
                            Select Case xmlr.Name.ToLower
                                Case "submenu"
                                    ' Climbs back to the enclosing menu when a submenu closes,
                                    ' which keeps mi_node in step with the XML nesting.
                                    mi_node = CType(mi_node.Parent, BelmemexMenuItem)
                                ' Stops at the end of the selected suite or app mode section, so
                                ' later sections in the same file are never read.
                                Case "suite", "appmode"
                                    Exit Do
                            End Select
                    End Select
                Loop
            Catch ex As XmlException
                ' Items already added before the error stay on the menu bar.
                Debug.DisplayError(ex, "building UI Menus")
                MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("An error occurred while trying to build the menu using - {0}", xml_config_file), _
                                Global.belmemex.util.MultiLang.TranslateFormat("Component - {0}", component_name))
                Return False
            Finally
                ' Runs on both success and failure, so the file handle is released even when other
                ' exceptions leave the method.
                xmlr.Close()
            End Try
            ' Assigned on every successful call; repeating the assignment for each component is
            ' harmless.
            _mainForm.Menu = _mainForm.MainMenu1
            Return True
        End Function

        ''' <summary>
        ''' Parses each component's interface file and then loads its toolbar buttons, so the shared
        ''' list already holds that component's entries when they are filtered.
        ''' </summary>
        Private Sub FillOutMenuAndToolBars(ByVal app_mode As Integer, _
                                           ByVal suite_name As String, _
                                           ByRef component_array_list As List(Of ComponentAttributes))
            For Each component_attribute As ComponentAttributes In component_array_list
                Dim service_location As New FileInfo(component_attribute.ServiceLocation)
                Dim interface_location As New FileInfo(component_attribute.InterfaceLocation.Trim)
                ' Both the service and interface files must exist; if either is missing, the
                ' component gets no menus or buttons and no message is shown.
                If service_location.Exists And interface_location.Exists Then
                    ' A practice session overrides the lockout. `Or` does not short-circuit, so
                    ' checkLockoutComponent is always called.
                    If _mainForm.checkLockoutComponent(component_attribute.ComponentName) = False _
                        Or _mainForm.activeSelection.isPractice = 1 Then
                        ' The Boolean result is ignored, so a component whose file fails to parse
                        ' does not stop the remaining components.
                        buildUserInterfaceMenus(component_attribute.InterfaceLocation.Trim, component_attribute.ComponentName, app_mode, suite_name)
                        loadToolBarButtons(component_attribute.ComponentName)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds the Windows and Help menus in code rather than from XML.
        ''' </summary>
        Private Sub loadStaticMenus()
            Dim win_mi As New MenuItem(Global.belmemex.util.MultiLang.Translate("Windows"))
            ' MdiList makes WinForms append the open MDI child windows to this menu automatically.
            win_mi.MdiList = True
            ' These three items carry method names that MenuItem_Click dispatches on, the same way
            ' XML-defined items do.
            Dim tileCasc_mi As New BelmemexMenuItem
            Dim tile_mi As New BelmemexMenuItem
            Dim closeChildren_mi As New BelmemexMenuItem
            tileCasc_mi.method = "tileCascade"
            tile_mi.method = "tile"
            closeChildren_mi.method = "closeChildren"
            tileCasc_mi.Text = Global.belmemex.util.MultiLang.Translate("Cascade Windows")

            tile_mi.Text = Global.belmemex.util.MultiLang.Translate("Tile Windows")
            closeChildren_mi.Text = Global.belmemex.util.MultiLang.Translate("Close All")


            tileCasc_mi.name = "tileCascade"
            tile_mi.name = "tile"
            closeChildren_mi.name = "closeChildren"

            tileCasc_mi.eventType = "click"
            tile_mi.eventType = "click"
            closeChildren_mi.eventType = "click"

            tileCasc_mi.type = "menuitem"
            tile_mi.type = "menuitem"
            closeChildren_mi.type = "menuitem"

            ' "ui" routes the dispatch to the shell rather than to a component.
            tileCasc_mi.componentName = "ui"
            tile_mi.componentName = "ui"
            closeChildren_mi.componentName = "ui"

            AddHandler tileCasc_mi.Click, AddressOf _menuItemEventHandler.MenuItem_Click
            AddHandler tile_mi.Click, AddressOf _menuItemEventHandler.MenuItem_Click
            AddHandler closeChildren_mi.Click, AddressOf _menuItemEventHandler.MenuItem_Click

            win_mi.MenuItems.Add(tileCasc_mi)
            win_mi.MenuItems.Add(tile_mi)
            win_mi.MenuItems.Add(closeChildren_mi)

            ' Unlike XML items, these get no Select handler and are not added to
            ' menuItemRefArrayList.
            _mainForm.MainMenu1.MenuItems.Add(win_mi)


            Dim helpMenu As New MenuItem(Global.belmemex.util.MultiLang.Translate("Help"))
            _mainForm.MainMenu1.MenuItems.Add(helpMenu)

            Dim productManual As New MenuItem(Global.belmemex.util.MultiLang.Translate("Product Manual"))
            AddHandler productManual.Click, AddressOf _menuItemEventHandler.ProductMenu_Click
            helpMenu.MenuItems.Add(productManual)

            Dim Video_Tutorials As New MenuItem(Global.belmemex.util.MultiLang.Translate("Home Window"))
            Video_Tutorials.Tag = "Home_Window"

            Dim Condition As New MenuItem(Global.belmemex.util.MultiLang.Translate("Site Condition"))
            Condition.Tag = "Site_Condition"
            Dim navigator As New MenuItem(Global.belmemex.util.MultiLang.Translate("Site Navigator"))
            navigator.Tag = "Site_Navigator"
            Dim watchlist As New MenuItem(Global.belmemex.util.MultiLang.Translate("Watchlist"))
            watchlist.Tag = "WatchList"
            Dim message_center As New MenuItem(Global.belmemex.util.MultiLang.Translate("Message Center"))
            message_center.Tag = "Message_Center"
            Dim detailed_report As New MenuItem(Global.belmemex.util.MultiLang.Translate("Detailed Report"))
            detailed_report.Tag = "Detailed_Report"

            AddHandler Video_Tutorials.Click, AddressOf _menuItemEventHandler.TutorialMenu_Click
            AddHandler Condition.Click, AddressOf _menuItemEventHandler.TutorialMenu_Click
            AddHandler navigator.Click, AddressOf _menuItemEventHandler.TutorialMenu_Click
            AddHandler watchlist.Click, AddressOf _menuItemEventHandler.TutorialMenu_Click
            AddHandler message_center.Click, AddressOf _menuItemEventHandler.TutorialMenu_Click
            AddHandler detailed_report.Click, AddressOf _menuItemEventHandler.TutorialMenu_Click


            ' WinForms draws a MenuItem whose text is "-" as a separator line.
            Dim seprator As New MenuItem("-")
            helpMenu.MenuItems.Add(seprator)

            Dim aboutMenu As New MenuItem(Global.belmemex.util.MultiLang.Translate("About"))
            AddHandler aboutMenu.Click, AddressOf _menuItemEventHandler.AboutMenu_Click
            helpMenu.MenuItems.Add(aboutMenu)
        End Sub

        ''' <summary>
        ''' Keeps only this component's entries from the shared list, evaluates their requirements,
        ''' sorts them, and appends one button per entry, each with an icon.
        ''' </summary>
        Private Sub loadToolBarButtons(ByVal component_name As String)
            Dim tba As New ToolBarAttributes
            Dim tbArray As New ArrayList
            Dim sorted_tbArray As New ArrayList
            Dim x As Integer
            For x = 0 To _toolBarArrayList.Count - 1
                tbArray.Add(_toolBarArrayList(x))

                tba = CType(_toolBarArrayList(x), ToolBarAttributes)
                ' The stored name is trimmed but the argument is not, so component_name must
                ' already be free of surrounding spaces to match.
                If tba.ComponentName.Trim = component_name Then
                    If tba.checkReq IsNot Nothing Then
                        ' The requirement method is run once per load, and its result decides
                        ' below whether the button is enabled, disabled or omitted.
                        tba.checkReqPassed = checkToolBarRequirements(tba.checkReq)
                    Else
                        tba.checkReqPassed = True
                    End If
                    sorted_tbArray.Add(_toolBarArrayList(x))
                End If
            Next
            ' A new ToolBarAttributes instance serves as the comparer that sets the order of the
            ' buttons.
            sorted_tbArray.Sort(New ToolBarAttributes)

            'ONLY LOADS BUTTONS ACCORDING TO ITS COMPONENT
            For x = 0 To sorted_tbArray.Count - 1
                tba = CType(sorted_tbArray(x), ToolBarAttributes)
                ' Icons are searched in three places in turn: the component's Icons folder, then
                ' the shell's Icons folder, then the form's default icon.
                Dim iconPath As String = System.IO.Path.Combine(_mainForm.getComponentAssemblyLocation(tba.ComponentName), _
                                                                "Icons", _
                                                                tba.ImageToLoad)

                If Not File.Exists(iconPath) Then
                    iconPath = System.IO.Path.Combine(_mainForm.getComponentAssemblyLocation("ui"), _
                                                      "Icons", _
                                                      tba.ImageToLoad)
                    If Not File.Exists(iconPath) Then
                        iconPath = _mainForm.returnDefaultIcon
                    End If
                End If

                ' The image is added even when the button is later skipped, which keeps each index
                ' equal to the list count minus one.
                Dim imageIndex As Integer = Me.addImage(iconPath)
                Dim tb As New ToolBarButton
                Dim tbtd As New ToolBarTagData
                tb.Style = ToolBarButtonStyle.PushButton
                tb.ToolTipText = tba.Caption
                ' addImage returns the count after adding, so the first icon gives count 1 and
                ' index 0. If loading fails, the count is unchanged and the button reuses the
                ' previous image's index.
                tb.ImageIndex = imageIndex - 1
                tbtd.ComponentName = tba.ComponentName
                tbtd.Method = tba.Method

                ' A failed requirement with checkReqAction 1 gives a visible but disabled button.
                If tba.checkReqPassed = False And tba.checkReqAction = 1 Then
                    tb.Enabled = False
                End If

                ' Test buttons are filtered here; non-test buttons always pass.
                If AllowedToInsertButtonIntoToolbar(tba.IsTest) = True Then
                    tbtd.IsTest = tba.IsTest
                    tb.Tag = tbtd
                    'Keeps the Dynamic buttons from being disabled.
                    If tba.checkReqPassed = True Or (tba.checkReqPassed = False And tba.checkReqAction = 1) Then
                        ' Passed requirement: added enabled. Failed with action 1: added disabled.
                        ' Failed with any other action: the button is never added.
                        _mainForm.MainToolBar.Buttons.Add(tb)
                    End If
                    Debug.WriteLine(String.Format("Added Button: {0} | TesterMatch: {1} | TesterFound: {2}", tba.Caption, _mainForm.TesterMatch, _mainForm.TesterFound))
                Else
                    Debug.WriteLine(String.Format("SKIPPED Button: {0} | TesterMatch: {1} | TesterFound: {2}", tba.Caption, _mainForm.TesterMatch, _mainForm.TesterFound))
                End If

            Next
        End Sub

        ''' <summary>
        ''' Adds the image file to the shared list and returns the new image count, which the caller
        ''' turns into a zero-based index. An empty path adds nothing.
        ''' </summary>
        Private Function addImage(ByVal image_to_load As String) As Integer
            If image_to_load <> "" Then
                Try
                    ' The extension match is case-sensitive, so ".ICO" takes the Image.FromFile
                    ' branch.
                    If System.IO.Path.GetExtension(image_to_load) = ".ico" Then
                        Using iconBmp = New Icon(image_to_load, _toolBarImageList.ImageSize)
                            _toolBarImageList.Images.Add(iconBmp.ToBitmap())
                        End Using
                    Else
                        _toolBarImageList.Images.Add(System.Drawing.Image.FromFile(image_to_load))
                    End If
                Catch ex As System.IO.FileNotFoundException
                    ' Only a missing file is caught; other load errors leave this method.
                    MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Please check the reg.xml file, and the Icon Location it is pointing to.{0}Cannot Load: {1}", Environment.NewLine, image_to_load), _
                                    Global.belmemex.util.MultiLang.Translate("Unable to Load Icon"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
            ' Returns the count whether or not an image was added.
            Return _toolBarImageList.Images.Count
        End Function

        ''' <summary>
        ''' Runs the named public method on a toolbarInstallations instance by reflection, and
        ''' treats a missing method or any exception as a failed requirement.
        ''' </summary>
        Private Function checkToolBarRequirements(ByVal method_name As String) As Boolean
            Dim output As Boolean = False
            Try
                Dim tbi_class As New toolbarInstallations
                ' The instance is given the "pdl" component and the active selection before the
                ' check, since the requirement methods work on that state.
                tbi_class.pdo(_mainForm.getComponentRef("pdl"))
                tbi_class.activeSelection = _mainForm.activeSelection
                Dim t As Type = tbi_class.GetType()
                ' GetMethod finds public methods only; an overloaded name throws
                ' AmbiguousMatchException, which is caught and yields False.
                Dim mi As System.Reflection.MethodInfo = t.GetMethod(method_name)
                If mi IsNot Nothing Then
                    ' Invoked with no arguments, so a requirement method that takes parameters
                    ' throws and yields False.
                    output = CBool(mi.Invoke(tbi_class, _
                                             System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.SuppressChangeType, _
                                             Nothing, Nothing, Nothing))
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
            Return output
        End Function

        ''' <summary>
        ''' Test buttons are allowed on an exact tester match, for a found tester on an internal
        ''' license, or in practice mode.
        ''' </summary>
        Private Function AllowedToInsertButtonIntoToolbar(is_test_button As Boolean) As Boolean
            If is_test_button = False Then Return True
            If is_test_button And _mainForm.TesterMatch = True Then Return True
            ' `And` does not short-circuit, so Licensing.IsInternal is read even when TesterFound
            ' is False.
            If is_test_button And _mainForm.TesterFound And _mainForm.Licensing.IsInternal Then Return True
            ' Reached only by test buttons, since non-test buttons returned on the first line.
            If _mainForm.activeSelection.isPractice = 1 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Picks the assembly whose resources translate a component's captions: the loaded
        ''' component's own assembly, or the caller's assembly when no reference exists.
        ''' </summary>
        Private Function GetCorrectAssembly(ByVal component_name As String) As System.Reflection.Assembly
            Dim tools_ref As Object = _mainForm.getComponentRef(component_name)
            If tools_ref Is Nothing Then
                ' The caller is buildUserInterfaceMenus, so this gives this class's own assembly,
                ' which is where "ui" and unloaded components fall back.
                Return System.Reflection.Assembly.GetCallingAssembly
            Else
                Return System.Reflection.Assembly.GetAssembly(tools_ref.GetType)
            End If
        End Function

        ''' <summary>
        ''' Shows the toolbar only when at least one button was added, and hides the status bar
        ''' either way.
        ''' </summary>
        Private Sub AddToolbar()
            Dim _toolbarButtonEH As New ToolbarButtonEventHandler(_mainForm, _makComponents)
            Dim mainUITB As ToolBar = _mainForm.MainToolBar
            ' With no buttons, the toolbar is never added to the form's controls and gets no click
            ' handler.
            If mainUITB.Buttons.Count > 0 Then
                mainUITB.Appearance = ToolBarAppearance.Flat
                mainUITB.ImageList = _toolBarImageList
                mainUITB.Dock = DockStyle.Top
                mainUITB.AutoSize = True
                AddHandler mainUITB.ButtonClick, AddressOf _toolbarButtonEH.MainToolBarButtonClick
                _mainForm.Controls.Add(_mainForm.MainToolBar)
                ' Hiding and undocking the status bar frees the space it would take.
                _mainForm.MainStatusBar.Visible = False
                _mainForm.MainStatusBar.Dock = DockStyle.None
            Else
                _mainForm.MainStatusBar.Visible = False
                _mainForm.MainStatusBar.Dock = DockStyle.None
            End If
            ' Clears only the local reference; the form keeps its toolbar.
            mainUITB = Nothing
        End Sub
    End Class
End Namespace
