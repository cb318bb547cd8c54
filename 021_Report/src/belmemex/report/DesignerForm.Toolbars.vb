' Connects the report designer form's toolbars, combo boxes, property grid and toolbox to the
' ActiveReports designer held in CurrentDesigner. When the selection changes, the selChange
' methods copy the selected controls' font name, size and class name into the combo boxes, set the
' layout toolbar mode and load the property grid. Going the other way, combo box handlers write
' values back through setFont or setClassName, and toolbar buttons turn their Tag strings into
' designer actions or rich text font styles. The _executeCbo flags are shared between both
' directions: a refresh clears them so that the combo event that follows does not write back to
' the report. A separate chain of combo boxes, tagged section, test, type, available and date,
' enables and reloads each combo further down the chain.
Imports GrapeCity.ActiveReports.Design


Namespace belmemex.report
Partial Public Class DesignerForm
    Inherits System.Windows.Forms.Form

    ' members for form
    ' this member is used in the toolbar and menu functions.

#Region " Generated Code "

    ''' <summary>
    ''' WinForms needs a single-threaded apartment for the message loop. Only a
    ''' NullReferenceException is caught here, and it is shown with its message, source and stack
    ''' trace; any other exception leaves Main uncaught.
    ''' </summary>
    <System.STAThread()> _
    Public Shared Sub Main()
        Try
            Application.Run(New DesignerForm)

        Catch exception As NullReferenceException
            MessageBox.Show(exception.Message & ":" & exception.Source & ":" & exception.StackTrace, "Null Reference Exception", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region
#Region " Form ToolBar "

    ''' <summary>
    ''' Rebuilds the font list from scratch with one entry per installed family name, in the order
    ''' the collection returns them.
    ''' </summary>
    Private Sub fillFonts()
        cmbFonts.Items.Clear()
        Dim installedFonts As New System.Drawing.Text.InstalledFontCollection
        Dim cntr As Integer
        For cntr = 0 To installedFonts.Families.Length - 1
            cmbFonts.Items.Add(installedFonts.Families(cntr).Name)
        Next
    End Sub

    ''' <summary>
    ''' Fixed list of point sizes. setFont later reads these with Single.Parse, whose default style
    ''' accepts the leading space in the " 8" and " 9" entries.
    ''' </summary>
    Private Sub fillFontSizes()
        cmbFontSize.Items.Clear()
        cmbFontSize.Items.Add(" 8")
        cmbFontSize.Items.Add(" 9")
        cmbFontSize.Items.Add("10")
        cmbFontSize.Items.Add("11")
        cmbFontSize.Items.Add("12")
        cmbFontSize.Items.Add("14")
        cmbFontSize.Items.Add("16")
        cmbFontSize.Items.Add("18")
        cmbFontSize.Items.Add("20")
        cmbFontSize.Items.Add("22")
        cmbFontSize.Items.Add("24")
        cmbFontSize.Items.Add("26")
        cmbFontSize.Items.Add("28")
        cmbFontSize.Items.Add("36")
        cmbFontSize.Items.Add("48")
        cmbFontSize.Items.Add("72")
    End Sub

    ''' <summary>
    ''' Lists the report style sheet names in index order, so the report must be loaded in
    ''' CurrentDesigner first. An empty style sheet leaves the list empty.
    ''' </summary>
    Private Sub fillClassName()
        cmbClassName.Items.Clear()
        Dim cntr As Integer
        Dim len As Integer = CurrentDesigner.Report.StyleSheet.Count
        For cntr = 0 To len - 1
            cmbClassName.Items.Add(CurrentDesigner.Report.StyleSheet(cntr).Name)
        Next
    End Sub

    ''' <summary>
    ''' Gathers the distinct font names, sizes and class names of the selected TextBox, Label and
    ''' CheckBox controls, then shows them in the three combo boxes. A single shared value is shown
    ''' as text. With more than one control selected the boxes are blanked but stay enabled. With no
    ''' supported control they are blanked and disabled.
    ''' </summary>
    Private Sub selChangeReportToolbar()

        Dim fontArrayName As New ArrayList() 'holds the fonts found
        Dim fontArraySize As New ArrayList()  'holds the font sizes found
        Dim fontArrayClassName As New ArrayList()  'holds the class names found
        Dim fontName As String = Nothing
        Dim fontSize As String = Nothing
        Dim fontClassname As String = Nothing
        Dim selCount As Integer = CurrentDesigner.Selection.Count

        ' The combo update further down sits inside this loop, so the boxes are updated after each
        ' control is read, and the final pass decides what the user sees.
        For selInt As Integer = 0 To selCount - 1

        ' Converting a Type to a string gives its full name, for example
        ' GrapeCity.ActiveReports.SectionReportModel.TextBox. The IndexOf checks need the short
        ' name at a position past 0, and the Select Case then needs an exact full-name match. Any
        ' other control type adds nothing to the lists.
        Dim type1 As String = Convert.ToString(CurrentDesigner.Selection(selInt).GetType,System.Globalization.CultureInfo.CurrentCulture)
        If type1.IndexOf("TextBox")>0 OrElse type1.IndexOf("CheckBox")>0 OrElse type1.IndexOf("Label")>0 Then
                Select Case type1

                    Case "GrapeCity.ActiveReports.SectionReportModel.TextBox"

                        ' Clearing the flags makes each combo's next SelectedIndexChanged only
                        ' re-arm its flag, so setting the combo text below does not write the same
                        ' value back to the report.
                        _executeCboClassName = False
                        _executeCboFontName = False
                        _executeCboFontSize = False
                        fontName = DirectCast(CurrentDesigner.Selection(selInt), GrapeCity.ActiveReports.SectionReportModel.TextBox).Font.Name.ToString(System.Globalization.CultureInfo.CurrentCulture)
                        fontSize = DirectCast(CurrentDesigner.Selection(selInt), GrapeCity.ActiveReports.SectionReportModel.TextBox).Font.Size.ToString(System.Globalization.CultureInfo.CurrentCulture)
                        fontClassname = DirectCast(CurrentDesigner.Selection(selInt), GrapeCity.ActiveReports.SectionReportModel.TextBox).ClassName.ToString(System.Globalization.CultureInfo.CurrentCulture)

                        ' The ArrayLists keep only distinct strings. For example, two text boxes
                        ' both in Arial 10 give one name and one size, while Arial 10 and Arial 12
                        ' give two sizes.
                        If (Not (fontArrayName.Contains(fontName))) Then
                            fontArrayName.Add(fontName)
                        End If
                        If (Not (fontArraySize.Contains(fontSize))) Then
                            fontArraySize.Add(fontSize)
                        End If
                        If (Not (fontArrayClassName.Contains(fontClassname))) Then
                            fontArrayClassName.Add(fontClassname)
                        End If

                    Case "GrapeCity.ActiveReports.SectionReportModel.Label"
                        _executeCboClassName = False
                        _executeCboFontName = False
                        _executeCboFontSize = False
                        fontName = DirectCast(CurrentDesigner.Selection(selInt), GrapeCity.ActiveReports.SectionReportModel.Label).Font.Name.ToString(System.Globalization.CultureInfo.CurrentCulture)
                        fontSize = DirectCast(CurrentDesigner.Selection(selInt), GrapeCity.ActiveReports.SectionReportModel.Label).Font.Size.ToString(System.Globalization.CultureInfo.CurrentCulture)
                        fontClassname = DirectCast(CurrentDesigner.Selection(selInt), GrapeCity.ActiveReports.SectionReportModel.Label).ClassName.ToString(System.Globalization.CultureInfo.CurrentCulture)

                        If (Not (fontArrayName.Contains(fontName))) Then
                            fontArrayName.Add(fontName)
                        End If
                        If (Not (fontArraySize.Contains(fontSize))) Then
                            fontArraySize.Add(fontSize)
                        End If
                        If (Not (fontArrayClassName.Contains(fontClassname))) Then
                            fontArrayClassName.Add(fontClassname)
                        End If

                    Case "GrapeCity.ActiveReports.SectionReportModel.CheckBox"
                        _executeCboClassName = False
                        _executeCboFontName = False
                        _executeCboFontSize = False
                        fontName = DirectCast(CurrentDesigner.Selection(selInt), GrapeCity.ActiveReports.SectionReportModel.CheckBox).Font.Name.ToString(System.Globalization.CultureInfo.CurrentCulture)
                        fontSize = DirectCast(CurrentDesigner.Selection(selInt), GrapeCity.ActiveReports.SectionReportModel.CheckBox).Font.Size.ToString(System.Globalization.CultureInfo.CurrentCulture)
                        fontClassname = DirectCast(CurrentDesigner.Selection(selInt), GrapeCity.ActiveReports.SectionReportModel.CheckBox).ClassName.ToString(System.Globalization.CultureInfo.CurrentCulture)

                        If (Not (fontArrayName.Contains(fontName))) Then
                            fontArrayName.Add(fontName)
                        End If
                        If (Not (fontArraySize.Contains(fontSize))) Then
                            fontArraySize.Add(fontSize)
                        End If
                        If (Not (fontArrayClassName.Contains(fontClassname))) Then
                            fontArrayClassName.Add(fontClassname)
                        End If

                End Select
            End If

            'font name
            If fontArrayName.Count >= 1 AndAlso selCount > 1 Then
                cmbFonts.Text = ""
                cmbFonts.Enabled = True
            ElseIf fontArrayName.Count = 0 Then
                cmbFonts.Text = ""
                cmbFonts.Enabled = False
            ElseIf fontArrayName.Count = 1 Then
                cmbFonts.Text = fontArrayName(0).ToString()
                cmbFonts.Enabled = True
            End If

            'font size
            If fontArrayName.Count >= 1 AndAlso selCount > 1 Then
                cmbFontSize.Text = ""
                cmbFontSize.Enabled = True
            ElseIf fontArraySize.Count = 0 Then
                cmbFontSize.Text = ""
                cmbFontSize.Enabled = False
            ElseIf fontArraySize.Count = 1 Then
                cmbFontSize.Text = fontArraySize(0).ToString()
                cmbFontSize.Enabled = True
            End If

            'class name
            If fontArrayName.Count >= 1 AndAlso selCount > 1 Then
                cmbClassName.Text = ""
                cmbClassName.Enabled = True
            ElseIf fontArrayClassName.Count = 0 Then
                cmbClassName.Text = ""
                cmbClassName.Enabled = False
            ElseIf fontArrayClassName.Count = 1 Then
                cmbClassName.Text = fontArrayClassName(0).ToString()
                cmbClassName.Enabled = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps the number of selected items to a toolbar mode. For a single item whose base type is
    ''' Section or System.Object, no case calls setModes, so the mode set by the previous selection
    ''' stays as it was.
    ''' </summary>
    Private Sub selChangeLayoutToolbar()
        Select Case CurrentDesigner.Selection.Count
            Case 0 : setModes(ToolbarMode.NoControls)
            Case 1
                If CurrentDesigner.Selection(0).GetType.BaseType.ToString <> "GrapeCity.ActiveReports.SectionReportModel.Section" AndAlso CurrentDesigner.Selection(0).GetType.BaseType.ToString <> "System.Object" Then
                    setModes(ToolbarMode.SingleControl)
                End If
            Case 2 : setModes(ToolbarMode.TwoControls)
            Case Is > 2 : setModes(ToolbarMode.MultiControls)
        End Select
    End Sub

#End Region
#Region " Form PropertyGrid "

    ''' <summary>
    ''' With an empty selection the array is declared with upper bound -1, which gives a zero-length
    ''' array, so the grid shows no object. Otherwise the grid edits every selected item together.
    ''' </summary>
    Private Sub selChangePropGrid()
        Dim ar(CurrentDesigner.Selection.Count - 1) As Object
        For cntr As Integer = 0 To CurrentDesigner.Selection.Count - 1
            ar.SetValue(CurrentDesigner.Selection(cntr), cntr)
        Next
        Me.pgMain.SelectedObjects = ar
    End Sub

#End Region
#Region " Form Toolbox "

    ''' <summary>
    ''' A button's Tag string becomes the designer's current toolbox item. The "Pointer" tag clears
    ''' it to Nothing so that clicks go back to selecting controls.
    ''' </summary>
    Private Sub tlbARToolbox_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        If e.Button.Tag.ToString <> "Pointer" Then
            CurrentDesigner.ToolBoxItem = e.Button.Tag.ToString
        Else
            CurrentDesigner.ToolBoxItem = Nothing
        End If
    End Sub

#End Region
#Region " Form Menu "

    Private Sub tlbReport_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        executeReportAction(e.Button.Tag.ToString)
    End Sub

    ''' <summary>
    ''' Maps toolbar and menu tag strings to designer actions. "Center" and "Justify" map to
    ''' AlignCenter and AlignJustify. A tag not listed here does nothing.
    ''' </summary>
    Private Sub executeReportAction(ByVal action_string As String)
        Select Case action_string
            Case "Bold" : CurrentDesigner.ExecuteAction(DesignerAction.Bold)
            Case "Italic" : CurrentDesigner.ExecuteAction(DesignerAction.Italic)
            Case "Underline" : CurrentDesigner.ExecuteAction(DesignerAction.Underline)
            Case "Bullets" : CurrentDesigner.ExecuteAction(DesignerAction.Bullets)
            Case "IncreaseIndent" : CurrentDesigner.ExecuteAction(DesignerAction.IncreaseIndent)
            Case "DecreaseIndent" : CurrentDesigner.ExecuteAction(DesignerAction.DecreaseIndent)
            Case "EditScript" : CurrentDesigner.ExecuteAction(DesignerAction.EditScript)
            Case "ReorderGroups" : CurrentDesigner.ExecuteAction(DesignerAction.ReorderGroups)
            Case "ViewGrid" : CurrentDesigner.ExecuteAction(DesignerAction.ViewGrid)
            Case "AlignLeft" : CurrentDesigner.ExecuteAction(DesignerAction.AlignLeft)
            Case "Center" : CurrentDesigner.ExecuteAction(DesignerAction.AlignCenter)
            Case "AlignRight" : CurrentDesigner.ExecuteAction(DesignerAction.AlignRight)
            Case "Justify" : CurrentDesigner.ExecuteAction(DesignerAction.AlignJustify)
        End Select
    End Sub

#End Region
#Region " Form Design, HTML and Script Pages - RichTextBoxes "

    ' action from the richtexttoolbars
    Private Sub ToolBarRichTextBox_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        executeRichTextBoxAction(e.Button.Tag.ToString(), CType(sender, ToolBar), e.Button)
    End Sub

    ''' <summary>
    ''' Sets the clicked button's pushed state, then rebuilds the rich text selection font from the
    ''' Bold, Italic and Underline buttons. The action "regular" skips reading the buttons, so the
    ''' font drops to FontStyle.Regular.
    ''' </summary>
    Private Sub executeRichTextBoxAction(Optional ByVal action_string As String = "regular", Optional ByVal tool_bar As ToolBar = Nothing, Optional ByVal toolbar_buuton As ToolBarButton = Nothing, Optional ByVal push_style As PushStyle = PushStyle.Opposite)

        ' Any exception raised in the block is caught and discarded, and the selection font is
        ' left as it was.
        Try
            ' push the button and add the style we want to addto the richtext box
            ' push style was use for pushing
            ' non script and non html pages. They are multi-line and tool knows about style.
            ' but they are mutually exclusive. Script and non-multi line they both have limitations
            ' so we hand that logic her and setmode will setup the buttons and menu items so they can be used correctly
            Select Case push_style
                Case PushStyle.Pushed_True : toolbar_buuton.Pushed = True
                Case PushStyle.Pushed_False : toolbar_buuton.Pushed = False
                Case PushStyle.Opposite : toolbar_buuton.Pushed = Not toolbar_buuton.Pushed
            End Select

            ' see if a button is pushed and then apply that style
            Dim pushedStyles(2) As FontStyle
            Dim numOfPushedStyles As Int16
            If action_string <> "regular" Then
                If ToolBarButtonBold.Pushed Then
                    pushedStyles(numOfPushedStyles) = FontStyle.Bold : numOfPushedStyles += 1
                End If
                If ToolBarButtonItalic.Pushed Then
                    pushedStyles(numOfPushedStyles) = FontStyle.Italic : numOfPushedStyles += 1
                End If
                If ToolBarButtonUnderline.Pushed Then
                    pushedStyles(numOfPushedStyles) = FontStyle.Underline : numOfPushedStyles += 1
                End If
            End If

            ' apply font style now
            Dim richTextBoxes As RichTextBox = RichTextBoxShared
            ' FontStyle values are separate bit flags, so adding them works the same as Or. For
            ' example, Bold (1) plus Underline (4) gives 5, bold underline. A count of zero resets
            ' the selection to Regular.
            Select Case numOfPushedStyles
                Case 0 : richTextBoxes.SelectionFont = New System.Drawing.Font(richTextBoxes.SelectionFont, FontStyle.Regular)
                Case 1 : richTextBoxes.SelectionFont = New System.Drawing.Font(richTextBoxes.SelectionFont, pushedStyles(0))
                Case 2 : richTextBoxes.SelectionFont = New System.Drawing.Font(richTextBoxes.SelectionFont, pushedStyles(0) + pushedStyles(1))
                Case 3 : richTextBoxes.SelectionFont = New System.Drawing.Font(richTextBoxes.SelectionFont, pushedStyles(0) + pushedStyles(1) + pushedStyles(2))
            End Select

        Catch ex As Exception
        End Try

    End Sub

#End Region
#Region " Form ToolBar Controls "

    ''' <summary>
    ''' Applies the chosen style sheet class only when the flag is armed and the box is not empty.
    ''' If selChangeReportToolbar cleared the flag, this event only sets it back to True.
    ''' </summary>
    Private Sub cmbClassName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _executeCboClassName = True Then
            If cmbClassName.Text.Length > 0 Then
                setClassName()
            End If
        Else
            _executeCboClassName = True
        End If
    End Sub

    ''' <summary>
    ''' Cascading selection chain in the order section, test, type, available, date. Each handler
    ''' disables the combos further down, enables the next one when the user has picked anything but
    ''' the first entry or the box is enabled with just one item, and then reloads that next combo.
    ''' Calls on sender are late bound. Any exception is caught and discarded, which can leave the
    ''' chain partly updated.
    ''' </summary>
    Private Sub comboBoxFromFile_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Select Case CStr(sender.tag)
                Case "type"
                    ComboBoxDate.Enabled = False
                    ' Or and And evaluate both sides. A "test history" type keeps the available
                    ' box disabled. Otherwise that box is enabled only when the selected test's
                    ' test_type_id is not 5.
                    If sender.selectedIndex <> 0 Or (sender.enabled = True And sender.items.count = 1) Then
                        If sender.SelectedItem.text.ToString.ToLower = "test history" Then
                            ComboBoxAvailable.Enabled = False
                        Else
                            If ComboBoxTest.SelectedItem.tag.item("test_type_id") <> 5 Then
                                ComboBoxAvailable.Enabled = True
                            End If
                        End If
                    End If

                    LoadComboBoxAvailable()
                Case "section"
                    ComboBoxTest.Enabled = False
                    ComboBoxAvailable.Enabled = False
                    ComboBoxType.Enabled = False
                    ComboBoxDate.Enabled = False
                    If sender.selectedIndex <> 0 Or (sender.enabled = True And sender.items.count = 1) Then
                        ComboBoxTest.Enabled = True
                    End If

                    LoadComboBoxTest()
                Case "test"
                    ComboBoxAvailable.Enabled = False
                    ComboBoxDate.Enabled = False
                    If sender.selectedIndex <> 0 Or (sender.enabled = True And sender.items.count = 1) Then
                        ComboBoxType.Enabled = True
                    End If

                    LoadComboBoxType()
                Case "available"
                    If sender.selectedIndex <> 0 Or (sender.enabled = True And sender.items.count = 1) Then
                        ' A test whose test_type_id is 5 keeps the date box disabled. Any other
                        ' test type enables it.
                        If ComboBoxTest.SelectedItem.tag.item("test_type_id") <> 5 Then
                            ComboBoxDate.Enabled = True
                        Else
                            ComboBoxDate.Enabled = False
                        End If
                    End If

                    LoadComboBoxDate()
                Case "date"

            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Font name changes follow the same flag rule as the class name box. setFont reads both the
    ''' name box and the size box.
    ''' </summary>
    Private Sub cmbFonts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _executeCboFontName = True Then
            If cmbFonts.Text.Length > 0 Then
                setFont()
            End If
        Else
            _executeCboFontName = True
        End If
    End Sub

    ''' <summary>
    ''' A size change calls the same setFont as a name change, so setFont applies the current
    ''' contents of both boxes together.
    ''' </summary>
    Private Sub cmbFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _executeCboFontSize = True Then
            If cmbFontSize.Text.Length > 0 Then
                setFont()
            End If
        Else
            _executeCboFontSize = True
        End If
    End Sub

    ''' <summary>
    ''' Gives each selected TextBox, Label or CheckBox a new Font. When the size box has text, the
    ''' size comes from that box and the name comes from the font box, or from the control's current
    ''' font if the font box is empty. When the size box is empty, the name comes from the font box
    ''' and the size is the control's current size.
    ''' </summary>
    Private Sub setFont()

        Dim glb_int As Integer
        For glb_int = 0 To CurrentDesigner.Selection.Count - 1
            Dim type1 As String = Convert.ToString(CurrentDesigner.Selection(glb_int).GetType,System.Globalization.CultureInfo.CurrentCulture)
            If type1.IndexOf("TextBox")>0 OrElse type1.IndexOf("CheckBox")>0 OrElse type1.IndexOf("Label")>0 Then
                Select Case type1
                    Case "GrapeCity.ActiveReports.SectionReportModel.TextBox"
                        If cmbFontSize.Text.Length > 0 Then
                            ' Example: the font box is empty, the size box shows "12" and the
                            ' control is Arial 10. The control becomes Arial 12.
                            DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.TextBox).Font = New System.Drawing.Font(If(cmbFonts.Text.Length > 0, cmbFonts.Text, DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.TextBox).Font.Name), Single.Parse(cmbFontSize.Text,System.Globalization.CultureInfo.CurrentCulture))
                        Else
                            ' The current size is turned into a string and parsed back under the
                            ' same culture, so the decimal separator matches in both steps.
                            DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.TextBox).Font = New System.Drawing.Font(cmbFonts.Text, Single.Parse(DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.TextBox).Font.Size.ToString(System.Globalization.CultureInfo.CurrentCulture),System.Globalization.CultureInfo.CurrentCulture))
                        End If
                    Case "GrapeCity.ActiveReports.SectionReportModel.Label"
                        If cmbFontSize.Text.Length > 0 Then
                            DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.Label).Font = New System.Drawing.Font(If(cmbFonts.Text.Length > 0, cmbFonts.Text, DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.Label).Font.Name), Single.Parse(cmbFontSize.Text,System.Globalization.CultureInfo.CurrentCulture))
                        Else
                            DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.Label).Font = New System.Drawing.Font(cmbFonts.Text, Single.Parse(DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.Label).Font.Size.ToString(System.Globalization.CultureInfo.CurrentCulture),System.Globalization.CultureInfo.CurrentCulture))
                        End If
                    Case "GrapeCity.ActiveReports.SectionReportModel.CheckBox"
                        If cmbFontSize.Text.Length > 0 Then
                            DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.CheckBox).Font = New System.Drawing.Font(If(cmbFonts.Text.Length > 0, cmbFonts.Text, DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.CheckBox).Font.Name), Single.Parse(cmbFontSize.Text,System.Globalization.CultureInfo.CurrentCulture))
                        Else
                            DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.CheckBox).Font = New System.Drawing.Font(cmbFonts.Text, Single.Parse(DirectCast(CurrentDesigner.Selection(glb_int), GrapeCity.ActiveReports.SectionReportModel.CheckBox).Font.Size.ToString(System.Globalization.CultureInfo.CurrentCulture),System.Globalization.CultureInfo.CurrentCulture))
                        End If
                End Select
            End If
        Next
    End Sub

#End Region

End Class
End Namespace
