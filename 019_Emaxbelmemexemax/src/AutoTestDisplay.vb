Imports Emax.belmemex.emax.Formtemplate
Imports ZenroLin.belmemex.emax
Imports belmemex.emax.FormControlDefinitions
Imports belmemex.emax.FormControlDefinitions.FormControlSharedMethods

''' <summary>
''' Presents auto test results either as tiled result forms in the workspace or as a summary
''' DataSet.
''' </summary>
Public Class AutoTestDisplay

#Region "Variables"

    'ReferenceObject
    Private _refs As ReferenceObjects

#End Region


#Region "Constructors"

    Public Sub New(ByRef refs As ReferenceObjects)
        _refs = refs
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns a DataSet only for "AutoTestXMLResults". The graph selections show forms and
    ''' return Nothing, and any other selection does nothing but return Nothing.
    ''' </summary>
    Public Function DisplayTestResults(ByRef selection As String, selectedFormsArray As DataRow(), RotEvalATD As ZenroLin.belmemex.emax.ActiveTestData, PowerATD As ZenroLin.belmemex.emax.ActiveTestData,
                         Optional ByVal EccenATD As ZenroLin.belmemex.emax.ActiveTestData = Nothing, Optional ByVal DemodATD As ZenroLin.belmemex.emax.ActiveTestData = Nothing)
        _refs.UI.SetCursorToWait()

        ' Display the auto test results.
        If selection.ToLower = "AutoShowGraphs".ToLower Or selection.ToLower = "dcautoshowgraphs" Or
           selection.ToLower = "autoshowgraphssimple" Then

            ' Build the form test managers to manage each test.
            Dim container As New FormAutoTestContainer(_refs)
            Dim atcontroller As New EmaxAutoTestFormController(container)

            'get the form control def file
            Dim fcDef As DataSet = GetFormControlDef(_refs.Location)

            Dim atdList As ZenroLin.belmemex.emax.ActiveTestData()

            ' Eccentricity and demodulation are left out of the list when they are
            ' Nothing.
            If EccenATD Is Nothing And DemodATD Is Nothing Then
                atdList = {RotEvalATD, PowerATD}
            Else
                atdList = {EccenATD, DemodATD, RotEvalATD, PowerATD}.Where(Function(a) a IsNot Nothing).ToArray()
            End If

            'set this atd's report title name
            Dim realtestname As String
            For Each atd In atdList
                ' LIKE matches the test type id as a prefix, so id 1 would also match "13" or
                ' "15". The first row found is used, and a missing match throws on index 0.
                realtestname = fcDef.Tables("test").Select("ReportTypeID Like '" & CInt(atd.com.m_TestTypeId) & "%'")(0)("name")
                atd.com.controlDefTestName = realtestname
            Next

            'create list of test interface user controls for the report manager
            Dim CtrlList = selectedFormsArray
            ' Six slots, indexed by position in selectedFormsArray, so at most six selected
            ' forms fit. Test type ids not listed below leave their slot Nothing.
            Dim Forms(5)
            Dim TestTypeID As Integer = 0
            Dim formControlUtil As ClsFormControlUtil = Nothing
            Dim CtrlInfo As DataRow = Nothing

            'build the navigation menu for the report
            BuildNavigationMenu(atdList)

            If CtrlList IsNot Nothing Then
                For ctrlIdx As Integer = 0 To CtrlList.Length - 1
                    CtrlInfo = CtrlList(ctrlIdx)
                    If CtrlInfo IsNot Nothing Then
                        ' The id is parsed as a Single before conversion, so a stored "15.0"
                        ' becomes 15.
                        TestTypeID = CInt(Single.Parse(CtrlInfo("TestTypeID")))
                        Dim FormInterface As String = CtrlInfo("Interface")
                        Select Case TestTypeID
                            Case 11
                                Forms(ctrlIdx) = FormInitializer.InitForm(EccenATD, FormInterface)
                            Case 13, 19, 21
                                Forms(ctrlIdx) = FormInitializer.InitForm(PowerATD, FormInterface)
                            Case 14, 20
                                Forms(ctrlIdx) = FormInitializer.InitForm(RotEvalATD, FormInterface)
                            Case 15
                                Forms(ctrlIdx) = FormInitializer.InitForm(DemodATD, FormInterface)
                                ' Only the demodulation form's util is kept for linking to the
                                ' manager. If several demodulation forms are selected, the
                                ' last one wins.
                                formControlUtil = Forms(ctrlIdx)

                        End Select
                    End If
                Next
            End If

            ' Build a form test manager for the auto test.
            Dim manager As New formAutoTestManager(_refs)
            manager.TestSelection = selection.ToLower
            manager.ActiveTestDataList = atdList

            manager.FormInitialize(_refs.UI)
            manager.Dock = DockStyle.Fill
            ' Out of the top level for the container's panel below, not as a child of the main window (UI.addform):
            ' .NET drops that MDI parent again in the panel, Mono refuses the form.
            manager.TopLevel = False

            atcontroller.SetFormAsWorkplaceManagerForm(manager.Name, manager)

            If formControlUtil IsNot Nothing Then
                formControlUtil.formManager = manager
            End If

            manager.SetEmaxAutoTestFormController = atcontroller

            atcontroller.AddFormsToWorkspace(Forms)

            ' Tile the windows so that they fill the UI workplace.
            atcontroller.TileWindowsHandler()

            manager.Show()
        ElseIf selection.ToLower = "AutoTestXMLResults".ToLower Then
            'return a data set that holds the current test results for the auto test
            Dim dtAutoResults As DataSet
            Dim dt As DataTable
            Dim cols(1) As DataColumn
            dtAutoResults = New DataSet
            dtAutoResults.DataSetName = "AutoResults"


            dt = New DataTable
            dt.TableName = "Results"
            cols(0) = New DataColumn("TestName", Type.GetType("System.String"), "")
            cols(1) = New DataColumn("DateTime", Type.GetType("System.String"), "")

            ' Both columns are strings, so the date is stored as its display text.
            For Each col1 In cols
                dt.Columns.Add(col1)

            Next

            dtAutoResults.Tables.Add(dt)

            ' Rows are added in the order eccentricity, demodulation, rotor evaluation, power.
            ' A Nothing ATD, or any other error in adding a row, drops only that row because
            ' the exception is caught and ignored.
            addRowTo_dsAutoResults(EccenATD, dtAutoResults)
            addRowTo_dsAutoResults(DemodATD, dtAutoResults)
            addRowTo_dsAutoResults(RotEvalATD, dtAutoResults)
            addRowTo_dsAutoResults(PowerATD, dtAutoResults)

            _refs.UI.SetToDefaultCursor()
            Return dtAutoResults
        End If

        ' Set cursor to default: Cursors.Default
        _refs.UI.SetToDefaultCursor()
        Return Nothing
    End Function

    Private Sub addRowTo_dsAutoResults(ByVal atd As ZenroLin.belmemex.emax.ActiveTestData, ByRef dsAutoResults As DataSet)
        'each row contains the info for each test run.
        'Each row shows the auto test name and the date the data was taken.
        Dim drAutoResults As DataRow
        Try
            drAutoResults = dsAutoResults.Tables("Results").NewRow
            drAutoResults("TestName") = atd.com.m_TestName
            drAutoResults("DateTime") = atd.com.m_GMTDisplayTestDateTime
            dsAutoResults.Tables("Results").Rows.Add(drAutoResults)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The menu is built only for an ATD whose CurrentTestName is still Nothing. Later calls
    ''' keep the existing FormList.
    ''' </summary>
    Private Sub BuildNavigationMenu(atdList As ZenroLin.belmemex.emax.ActiveTestData())
        'create the navigation menu for the auto test report
        For Each atd In atdList
            Dim TestInterface As String = ""
            Dim controlDef As DataSet = GetFormControlDef(atd.assemblyLocation)
            Dim formsList(,) As Object = atd.com.FormList
            Dim buildMenu As Boolean = False

            If atd.com.CurrentTestName Is Nothing Then
                buildMenu = True
                atd.com.CurrentTestName = atd.com.controlDefTestName
            End If

            'Populate the row(col) and matrix(row) array if has not been done for this test(Avoids repopulating)
            Dim strSelect = "name = '" & atd.com.CurrentTestName & "'"
            Dim strSelect1 = "(mode = '" & atd.com.m_Mode & "' OR mode = '0')"
            ' Takes rows for this test whose mode equals the ATD's mode or '0', ordered by
            ' Rank.
            Dim forms As DataRow() = controlDef.Tables("Test").Select(strSelect & " AND " & strSelect1, "Rank ASC")
            Dim rowIdx As Short
            If buildMenu Then
                ' Sizes the array from the upper bound, giving one row per form and four
                ' columns, with column 1 left empty. For example, 3 forms give New Object(2,
                ' 3). With no forms, the bound is -1, the array has no rows and the loop does
                ' not run.
                atd.com.FormList = New Object((forms.GetUpperBound(0)), 3) {}
                formsList = DirectCast(atd.com.FormList, Object(,))
                For rowIdx = 0 To CShort(forms.GetUpperBound(0))
                    formsList(rowIdx, 0) = forms(rowIdx)("Interface")
                    formsList(rowIdx, 2) = forms(rowIdx)("FullTitle")
                    formsList(rowIdx, 3) = forms(rowIdx)("ButtonName")
                Next
            End If
        Next
    End Sub

#End Region

End Class
