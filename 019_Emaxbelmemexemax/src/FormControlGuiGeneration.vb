Imports ZenroLin.belmemex.emax
Friend Module FormControlGuiGeneration
   ''' <summary>
   ''' Builds the View menu for the parent form at runtime with the form control buttons coming from the form control xml
   ''' </summary>
   ''' <param name="obj">the form that the form control buttons will be built on</param>
   Public Sub buildFormViewMenuButtons(ByVal obj As Object, ByVal atd As ActiveTestData, ByVal TestName As String, ByVal FormID As String)
     Try
         Dim buttonName As String = ""
         Dim nameViewControl As String
         Dim nameViewParent As String
         Dim DS As DataSet = FormControlSharedMethods.getFormControlDef(atd.assemblyLocation)
         Dim viewArray(,) As Object
         Dim firstTimeFlag As Boolean = False
         Dim x As Short

         '-- On each page [form], get array of views on that page
         '-- viewArray has views that are on the page
         viewArray = CType(atd.com.FormList, Object(,))
         ' FormList is built only when no test name is set yet; later calls reuse it and ignore
         ' TestName.
         If atd.com.CurrentTestName Is Nothing Then
            firstTimeFlag = True
            atd.com.CurrentTestName = TestName
         End If

         Dim nameFilter As String = "name = '" & atd.com.CurrentTestName & "'"
         Dim modeFilter As String = "(mode = '" & atd.com.m_Mode & "'" & " OR " & "mode = '0')"
         ' Mode '0' rows apply in every mode; Rank order fixes each view's row in FormList.
         Dim dr() As DataRow = DS.Tables("Test").Select(nameFilter & " AND " & modeFilter, "Rank ASC")
         If firstTimeFlag Then
            'set size of viewlist based on rows in the Test Table
            atd.com.FormList = New Object(dr.GetUpperBound(0), 3) {}
            viewArray = CType(atd.com.FormList, Object(,))
            For x = 0 To CShort(dr.GetUpperBound(0))
               viewArray(x, 0) = dr(x).Item("Interface")
               viewArray(x, 2) = dr(x).Item("FullTitle")
               viewArray(x, 3) = dr(x).Item("ButtonName")
            Next
         End If

         ' Rows owned by FormID mark obj as the open form for their view; buttonName keeps the
         ' last such row's name.
         dr = DS.Tables("Test").Select(nameFilter & " AND " & "ReportTypeID = '" & FormID & "'", "Rank ASC")
         For x = 0 To dr.Length - 1
            nameViewControl = CStr(dr(x).Item("Interface"))
            buttonName = CStr(dr(x).Item("ButtonName"))


            For z As Short = 0 To CShort(viewArray.GetUpperBound(0))
               ' Interface names match case-insensitively.
               If viewArray(z, 0).ToLower = nameViewControl.ToLower Then
                  viewArray(z, 1) = obj
                  Exit For
               End If
            Next
         Next

         ' The menu lists only views not owned by FormID, in the current mode.
         dr = DS.Tables("Test").Select(nameFilter & " AND " & "ReportTypeID <> '" & FormID & "'" _
                                             & " AND " & modeFilter, "Rank ASC")

         'create menu item structure from Test table
         For x = 0 To dr.Length - 1
            nameViewParent = CStr(dr(x).Item("Interface"))
            Dim buttonName2 As String = CStr(dr(x).Item("ButtonName"))
            ' obj is late bound and must expose viewMenu and formControlMenuButton_Click.
            Dim menuTool As New ToolStripMenuItem(buttonName2, Nothing, Sub(s, e) obj.formControlMenuButton_Click(s, e))

            For z As Short = 0 To CShort(viewArray.GetUpperBound(0))
               If viewArray(z, 0).ToLower = nameViewParent.ToLower Then
                  If Not (viewArray(z, 1)) Is Nothing Then
                     menuTool.Checked = True
                     Exit For
                  End If
               End If
            Next

            menuTool.Tag = nameViewParent
            obj.viewMenu.DropDownItems.Add(menuTool)
         Next

         ' Ticks this form's button, matched by text, in every open form's menu, obj included.
         For x = 0 To CShort(viewArray.GetUpperBound(0))
            If Not (viewArray(x, 1)) Is Nothing Then
               For y As Short = 0 To CShort(viewArray(x, 1).viewMenu.DropDownItems.count - 1)
                  'find the button that is for that form

                  If buttonName = viewArray(x, 1).viewMenu.DropDownItems(y).Text Then
                     viewArray(x, 1).viewMenu.DropDownItems(y).checked = True
                  End If
               Next
            End If
         Next
      Catch ex As Exception
         Throw (ex)
      End Try
   End Sub

   Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As EventArgs, atd As ActiveTestData)
      ' Checked holds the state set when the menu was built, so a ticked item means the view is
      ' open.
      If sender.checked Then
         'uncheck the view, find the form on the form control and close it
         Dim tempFormObject As Object = FormControlSharedMethods.GetFormObjectFromFormList(sender.Text, atd)

         If Not (tempFormObject Is Nothing) Then tempFormObject.Close()
      Else
         'check the view, find the form on the form control and show it, or if not create it then show it
         Dim formName As String = FormControlSharedMethods.GetNameFromXML(sender.text, atd)
         Dim tempFormObject As Object = FormInitializer.InitForm(atd, formName)

         If Not (tempFormObject Is Nothing) Then
            tempFormObject.show()
         End If
      End If
   End Sub
End Module
