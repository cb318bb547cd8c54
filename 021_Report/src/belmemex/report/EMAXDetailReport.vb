' Builds a section report in which each selected asset gets one block of cloned labels and lines
' showing its latest power and rotor test values. forminitialize gathers the data through pdo and
' LastTestReportData, and builds a per-asset AABatchData table with BuildAADataset. It then calls
' addAsset for each asset; addAsset calls addSection for each asset section, and addSection calls
' addTestWithAA for each test event. Every drawn control is a copy of a designer template made by
' addLabelClone or addHorizLineClone and shifted down by lastrowpos. Shared state carries the work
' between these calls: lastrowpos and stupidindex for layout and naming, testDS for alarm marking,
' printtest to keep or drop an asset, and assetcount against selectionDScount to find the last
' asset. InitializeReport runs in the constructor and binds the templates. forminitialize reads
' ReportSelection, pdo, ui, the date fields and ShowColor, so the caller sets these first.
Imports GrapeCity.ActiveReports
Imports belmemex.util


Namespace belmemex.report
    ''' <summary>
    ''' The layout loading used in InitializeReport comes from BaseReport; the rest of the report
    ''' logic is in this class.
    ''' </summary>
    Public Class EMAXDetailReport
        Inherits BaseReport


#Region " Global declarations "
        ''' <summary>
        ''' The "item" table supplies the asset rows, the health name and the colour code;
        ''' forminitialize deletes the rows of assets with no drawn test, so afterwards the caller
        ''' sees only printed assets.
        ''' </summary>
        Protected selection As DataSet
        Protected first_record_empty As Boolean = True
        ''' <summary>
        ''' Added to the template Y of every clone; it grows by defaultdetailheight after each asset
        ''' that printed, so asset n is drawn (n-1) block heights down.
        ''' </summary>
        Protected lastrowpos As Double = 0  'last row height location
        ''' <summary>
        ''' Appended after "BelmeMex" to each clone's name and incremented by both clone methods, so
        ''' no two added controls share a name.
        ''' </summary>
        Protected stupidindex As Integer = 0  'this structure in report save creates unique field names in the xml file


        '==================================
        Protected defaultdetailheight As Double
        '==================================

        'entirely adhoc constants relating to the detail and its location in the
        ' database and the fields in the report 
        Public Const RTG_MLOC As Integer = 15
        ''' <summary>
        ''' Each *_MLOC value is compared as text against belmemex_mloc_type_id in AABatchData; the
        ''' ones listed in mloclist in forminitialize are the measurement types whose data is
        ''' fetched.
        ''' </summary>
        Public Const CTG_MLOC As Integer = 88
        Public Const RES_MLOC As Integer = 29
        Public Const RES_IMB_MLOC As Integer = 4
        Public Const IND_MLOC As Integer = 38
        Public Const IND_IMB_MLOC As Integer = 3
        Public Const VoltLtLFundRMSavg_12_MLOC As Integer = 9
        Public Const VoltLtLFundRMSImbal_13_MLOC As Integer = 82
        Public Const VoltLtNCrest1_19_MLOC As Integer = 78
        Public Const VoltLtNCrest2_23_MLOC As Integer = 147
        Public Const VoltLtNCrest3_27_MLOC As Integer = 148
        Public Const VoltLtNTHD1_20_MLOC As Integer = 80
        Public Const VoltLtNTHD2_24_MLOC As Integer = 151
        Public Const VoltLtNTHD3_28_MLOC As Integer = 152
        Public Const AvgCurrent_MLOC As Integer = 6
        Public Const PercentFullLoadAmp_MLOC As Integer = 2
        Public Const CurrentFundRMSImbal_47_MLOC As Integer = 19
        Public Const PF_PhaseAverage_72_MLOC As Integer = 70
        Public Const ApproxEfficiency_77_MLOC As Integer = 27
        Public Const ImpSelMag_Pos_93_MLOC As Integer = 59
        Public Const Current_Phase_1_MLOC As Integer = 30
        Public Const Current_Phase_2_MLOC As Integer = 129
        Public Const Current_Phase_3_MLOC As Integer = 130
        ''' <summary>
        ''' Passed as test type ids to LastTestReportData and to each pdo query, once for power and
        ''' once for rotor data.
        ''' </summary>
        Public Const Power_ID As Integer = 13
        Public Const Rotor_ID As Integer = 14
        ''' <summary>
        ''' Declared without a type, so every call on pdo and ui is resolved at run time; ui
        ''' supplies DateTimeFormat for the test dates.
        ''' </summary>
        Public pdo
        Public ui
        ''' <summary>
        ''' True colours value labels with their display colour code; False instead appends
        ''' "(Alert)" or "(Alarm)" from the severity rank, see addLabelClone.
        ''' </summary>
        Public ShowColor As Boolean
        ''' <summary>
        ''' Reset to False before each asset and set to True by addTestWithAA when a power or rotor
        ''' test is drawn; forminitialize keeps the asset only if it is True.
        ''' </summary>
        Public printtest As Boolean = False
        ''' <summary>
        ''' Set to True by addTestWithAA when a power test, or for rotorevaltestfire a rotor test,
        ''' is drawn; this class does not clear them.
        ''' </summary>
        Public powertestfire As Boolean = False
        Public rotorevaltestfire As Boolean = False
        ''' <summary>
        ''' Holds the current test's AABatchData and numeric rows; addSection sets it before each
        ''' addTestWithAA, and addLabelClone reads its severity ranks when ShowColor is False. It
        ''' stays Nothing until the first addSection call.
        ''' </summary>
        Private testDS As DataSet
        Private assetcount As Integer = 0  'needed to be able to tell if we process the last asset to add extra space above the datezone header
        ''' <summary>
        ''' Set to the item row count before the loop; addLabelClone compares it with assetcount to
        ''' detect the last asset.
        ''' </summary>
        Private selectionDScount As Integer = 0  'as above
        Private detailheightcount As Double = 1
        Private pagestatus As Double = 0

        ''' <summary>
        ''' One-shot flag so the extra padding for the last asset is added to the Detail only once.
        ''' </summary>
        Private willfireDetailHeight As Boolean = True

#End Region

#Region "report UI elements-ish"
        ''' <summary>
        ''' seldatesRB, fromDTP and toDTP are handed to LastTestReportData to choose the test
        ''' events; alldatesRB is not read here.
        ''' </summary>
        Public seldatesRB As Boolean
        Public alldatesRB As Boolean
        Public fromDTP As DateTime
        Public toDTP As DateTime
        ''' <summary>
        ''' After forminitialize it holds the last test events merged with their numeric and scalar
        ''' data for power and rotor tests.
        ''' </summary>
        Public ds As DataSet
        ''' <summary>
        ''' Counts processed assets, deleted or not, and drives the progress bar value.
        ''' </summary>
        Public count As Integer = 0
        Public heightdiff As Double = 0

#End Region

#Region "With Events components"
        ''' <summary>
        ''' Late-bound status window; its ShowStatus, SetStatusText and progress bar properties are
        ''' set from forminitialize.
        ''' </summary>
        Public ReportSelection
#End Region

        Private changeinheight As Double = 0

#Region "BEGIN: Designer Controls."

        ''' <summary>
        ''' Looked up by name in InitializeReport; the Detail height is changed at run time to make
        ''' room for the asset blocks.
        ''' </summary>
        Private WithEvents PageHeader As SectionReportModel.PageHeader = Nothing
        Private WithEvents Detail As SectionReportModel.Detail = Nothing
        Private WithEvents PageFooter As SectionReportModel.PageFooter = Nothing
#End Region

#Region "BEGIN: Designer Control Declarations."

        'The Report Designer modifies the following section of code. 
        'Do not make manual changes in this section.
        Dim Line1 As SectionReportModel.Line = Nothing
        ''' <summary>
        ''' These designer controls act as templates: apart from submitter, desc and rptdate, which
        ''' get their text directly, they are never filled themselves but copied at an offset by
        ''' addLabelClone and addHorizLineClone.
        ''' </summary>
        Dim Line2 As SectionReportModel.Line = Nothing
        Dim summaryL As SectionReportModel.Label = Nothing
        Dim submitterL As SectionReportModel.Label = Nothing
        Dim submitter As SectionReportModel.Label = Nothing
        Dim descL As SectionReportModel.Label = Nothing
        Dim desc As SectionReportModel.Label = Nothing
        Dim rptdateL As SectionReportModel.Label = Nothing
        Dim rptdate As SectionReportModel.Label = Nothing
        Dim Line3 As SectionReportModel.Line = Nothing
        Dim assetnameL As SectionReportModel.Label = Nothing
        Dim assetname As SectionReportModel.Label = Nothing
        Dim conditioncodeL As SectionReportModel.Label = Nothing
        Dim conditioncode As SectionReportModel.Label = Nothing
        Dim assetsec As SectionReportModel.Label = Nothing
        Dim powerdateL As SectionReportModel.Label = Nothing
        Dim currentdateL As SectionReportModel.Label = Nothing
        Dim powerdate As SectionReportModel.Label = Nothing
        Dim currentdate As SectionReportModel.Label = Nothing
        Dim voltageL As SectionReportModel.Label = Nothing
        Dim currentL As SectionReportModel.Label = Nothing
        Dim otherL As SectionReportModel.Label = Nothing
        Dim voltageavgL As SectionReportModel.Label = Nothing
        Dim voltageavg As SectionReportModel.Label = Nothing
        Dim voltageimbalL As SectionReportModel.Label = Nothing
        Dim voltageimbal As SectionReportModel.Label = Nothing
        Dim voltagecfL As SectionReportModel.Label = Nothing
        Dim voltagecf As SectionReportModel.Label = Nothing
        Dim voltagethdL As SectionReportModel.Label = Nothing
        Dim voltagethd As SectionReportModel.Label = Nothing
        Dim currentavgL As SectionReportModel.Label = Nothing
        Dim currentavg As SectionReportModel.Label = Nothing
        Dim currentflaL As SectionReportModel.Label = Nothing
        Dim currentFLA As SectionReportModel.Label = Nothing
        Dim currentimbalL As SectionReportModel.Label = Nothing
        Dim currentimbal As SectionReportModel.Label = Nothing
        Dim otherpfL As SectionReportModel.Label = Nothing
        Dim otherpf As SectionReportModel.Label = Nothing
        Dim othereffL As SectionReportModel.Label = Nothing
        Dim othereff As SectionReportModel.Label = Nothing
        Dim otherimpedimbalL As SectionReportModel.Label = Nothing
        Dim otherimpedimbal As SectionReportModel.Label = Nothing
        Dim currentdeltadbL As SectionReportModel.Label = Nothing
        Dim currentdeltadb As SectionReportModel.Label = Nothing
        Dim assetsecL As SectionReportModel.Label = Nothing


#End Region

        Public Sub New()
            MyBase.New()


            'This call is required by the ActiveReports Designer.
            InitializeReport()
        End Sub


        'This method was moved outside the constructor to ensure compatibility 
        'with the European Common Language Specification (CLS)languages.
        'The Report Designer modifies the InitializeReport method. 
        'Do not make manual changes to this method. If you need to make manual 
        'changes to this method, it is recommended that you place the code 
        'in the constructor.
        Public Sub InitializeReport()
            ' Loads the layout from the embedded resource for this type. The Controls.Item indices
            ' below follow the control order in that layout, so adding, removing or reordering
            ' controls there binds the wrong control to a field or makes the assignment fail.
            MyBase.LoadLayout(Me.GetType, "Report.EMAXDetailReport.rpx")
            Me.PageHeader = Sections("PageHeader")
            Me.Detail = Sections("Detail")
            Me.PageFooter = Sections("PageFooter")
            Me.Line1 = PageHeader.Controls.Item(0)
            Me.Line2 = PageHeader.Controls.Item(1)
            Me.summaryL = PageHeader.Controls.Item(2)
            Me.submitterL = PageHeader.Controls.Item(3)
            Me.submitter = PageHeader.Controls.Item(4)
            Me.descL = PageHeader.Controls.Item(5)
            Me.desc = PageHeader.Controls.Item(6)
            Me.rptdateL = PageHeader.Controls.Item(7)
            Me.rptdate = PageHeader.Controls.Item(8)
            ' Detail indices 0 to 35 map to the line and label templates that each asset block
            ' copies.
            Me.Line3 = Detail.Controls.Item(0)
            Me.assetnameL = Detail.Controls.Item(1)
            Me.assetname = Detail.Controls.Item(2)
            Me.conditioncodeL = Detail.Controls.Item(3)
            Me.conditioncode = Detail.Controls.Item(4)
            Me.assetsec = Detail.Controls.Item(5)
            Me.powerdateL = Detail.Controls.Item(6)
            Me.currentdateL = Detail.Controls.Item(7)
            Me.powerdate = Detail.Controls.Item(8)
            Me.currentdate = Detail.Controls.Item(9)
            Me.voltageL = Detail.Controls.Item(10)
            Me.currentL = Detail.Controls.Item(11)
            Me.otherL = Detail.Controls.Item(12)
            Me.voltageavgL = Detail.Controls.Item(13)
            Me.voltageavg = Detail.Controls.Item(14)
            Me.voltageimbalL = Detail.Controls.Item(15)
            Me.voltageimbal = Detail.Controls.Item(16)
            Me.voltagecfL = Detail.Controls.Item(17)
            Me.voltagecf = Detail.Controls.Item(18)
            Me.voltagethdL = Detail.Controls.Item(19)
            Me.voltagethd = Detail.Controls.Item(20)
            Me.currentavgL = Detail.Controls.Item(21)
            Me.currentavg = Detail.Controls.Item(22)
            Me.currentflaL = Detail.Controls.Item(23)
            Me.currentFLA = Detail.Controls.Item(24)
            Me.currentimbalL = Detail.Controls.Item(25)
            Me.currentimbal = Detail.Controls.Item(26)
            Me.otherpfL = Detail.Controls.Item(27)
            Me.otherpf = Detail.Controls.Item(28)
            Me.othereffL = Detail.Controls.Item(29)
            Me.othereff = Detail.Controls.Item(30)
            Me.otherimpedimbalL = Detail.Controls.Item(31)
            Me.otherimpedimbal = Detail.Controls.Item(32)
            Me.currentdeltadbL = Detail.Controls.Item(33)
            Me.currentdeltadb = Detail.Controls.Item(34)
            Me.assetsecL = Detail.Controls.Item(35)
        End Sub

        ''' <summary>
        ''' The caller sets this before forminitialize; afterwards it holds only the assets that got
        ''' at least one drawn test.
        ''' </summary>
        Public Property SelectedAssets() As DataSet
            Get
                Return selection
            End Get
            Set(ByVal value As DataSet)
                selection = value
            End Set
        End Property

        ''' <summary>
        ''' True until a test of a selected asset is drawn; the caller shows no report while it is.
        ''' </summary>
        Public is_empty As Boolean = True

        ''' <summary>
        ''' Gathers the last power and rotor tests of the selected assets with their scalar and numeric
        ''' values and the baseline tests, has the Alert Alarm component rate them, and draws one block
        ''' per asset, each block the height of the designed Detail below the one before.
        ''' </summary>
        Public Sub forminitialize(ByVal username As String, ByVal desc As String, ByVal thisrptdate As String)
            ' Collects the events returned by getlasttestevent with its flag set to True, together
            ' with their scalar data; BuildAADataset reads them as the baseline tests.
            Dim yearEnd As New DataSet
            ' Measurement types fetched for both test types; a newly displayed value needs its
            ' constant here as well as in addTestWithAA.
            Dim mloclist As New ArrayList(New Integer() {VoltLtLFundRMSavg_12_MLOC, VoltLtLFundRMSImbal_13_MLOC, VoltLtNCrest1_19_MLOC, VoltLtNCrest2_23_MLOC, VoltLtNCrest3_27_MLOC,
                                           VoltLtNTHD1_20_MLOC, VoltLtNTHD2_24_MLOC, VoltLtNTHD3_28_MLOC, AvgCurrent_MLOC, PercentFullLoadAmp_MLOC, CurrentFundRMSImbal_47_MLOC,
                                           PF_PhaseAverage_72_MLOC, ApproxEfficiency_77_MLOC, ImpSelMag_Pos_93_MLOC, Current_Phase_1_MLOC, Current_Phase_2_MLOC, Current_Phase_3_MLOC})

            ' Shown before the Try and hidden both in the Catch and after it, so the status window
            ' closes on both paths.
            ReportSelection.ShowStatus = True
            Try
                ReportSelection.SetStatusText = MultiLang.Translate("Gathering Report Data...")
                ' Without a valid "item" table nothing is drawn and is_empty stays True.
                If General.isValidDatatable(selection, "item") Then
                    ' Captured before any clone grows the Detail, so it is the height of one asset
                    ' block for the whole run.
                    defaultdetailheight = Detail.Height
                    submitter.Text = username
                    Me.desc.Text = desc
                    rptdate.Text = thisrptdate

                    Dim data As New LastTestReportData(pdo, ui, selection, {Power_ID, Rotor_ID}, seldatesRB, fromDTP, toDTP)
                    ds = data.Events

                    ' events is a separate copy and each query gets its own Copy, so the merges
                    ' into ds do not change what later queries receive.
                    Dim events As DataSet = ds.Copy
                    ds.Merge(pdo.getReportTestEventNumData(events.Copy, Power_ID, mloclist))
                    ds.Merge(pdo.getReportTestEventNumData(events.Copy, Rotor_ID, mloclist))
                    ds.Merge(pdo.getreporttestscalardata(events.Copy, Power_ID, mloclist))
                    ds.Merge(pdo.getreporttestscalardata(events.Copy, Rotor_ID, mloclist))
                    yearEnd.Merge(pdo.getlasttestevent(events.Copy, Power_ID, True))
                    yearEnd.Merge(pdo.getlasttestevent(events.Copy, Rotor_ID, True))
                    ' yearEnd.Copy is taken after the two event merges, so the scalar queries see
                    ' the baseline events just added.
                    yearEnd.Merge(pdo.getreporttestscalardata(yearEnd.Copy, Power_ID, mloclist))
                    yearEnd.Merge(pdo.getreporttestscalardata(yearEnd.Copy, Rotor_ID, mloclist))

                    ReportSelection.SetStatusText = MultiLang.Translate("Creating report...")
                    ReportSelection.SetProgressbarMaxValue = selection.Tables("item").Rows.Count

                    ' With no last test events every item row is cleared, so the caller ends with
                    ' an empty selection.
                    If General.isValidDatatable(ds, "q_belmemex_last_test_event") Then
                        selectionDScount = selection.Tables("item").Rows.Count
                        ' Select returns a sorted array snapshot, so deleting the current row
                        ' inside the loop does not disturb the iteration.
                        For Each row As DataRow In selection.Tables("item").Select("", "name ASC")
                            ' BuildAADataset returns Nothing on any error, and that Nothing is
                            ' what AssetData then receives.
                            Dim aads As DataSet = BuildAADataset(ds, yearEnd, row("asset_org_site"), row("asset_UUID").ToString)
                            Dim AssetDS As DataSet = data.AssetData(row, ds, aads)

                            ' Incremented before drawing, so during the last asset's clones
                            ' assetcount equals selectionDScount and addLabelClone adds the final
                            ' padding.
                            assetcount += 1
                            printtest = False
                            If General.isValidDatatable(AssetDS, "AABatchData") Then addAsset(AssetDS)
                            ' For example, with three assets where only the second has no drawn
                            ' test, lastrowpos ends at two block heights and the item table keeps
                            ' two rows after AcceptChanges.
                            If printtest Then
                                is_empty = False
                                ' The next asset's block starts one designed Detail lower.
                                lastrowpos += defaultdetailheight
                            Else
                                ' Delete only marks the row; the AcceptChanges call below removes
                                ' it from the table.
                                row.Delete()
                            End If
                            count += 1
                            ReportSelection.SetProgressbarValue = count
                        Next
                    Else
                        selection.Tables("item").Rows.Clear()
                    End If
                    selection.AcceptChanges()
                End If
                ' For example, with a block height of 2 and three printed assets lastrowpos is 6,
                ' so the Detail is made at least 6 high and every block fits.
                If Detail.Height < lastrowpos Then Detail.Height = lastrowpos
            Catch ex As Exception
                ' Any exception ends the loop and shows the no-results message; controls added
                ' before it stay in the section.
                ReportSelection.ShowStatus = False
                MsgBox(MultiLang.Translate("No results to display for the EMAX Detail Report!"))
            End Try
            ReportSelection.ShowStatus = False
        End Sub

#Region "Public Method"
        ''' <summary>
        ''' add asset has to create the first asset line when the 
        ''' report is initialized and when the datezone changes in the subreport
        ''' </summary>
        ''' <param name="assetds"></param>
        ''' <remarks></remarks>
        Public Sub addAsset(ByRef assetds As DataSet)
            ' Draws one asset's header (name, condition and separator line) at lastrowpos, then
            ' one section block per asset section in its last test events.
            Dim selectionDS As DataSet
            Dim condition_code As String
            Dim sev_code As String
            Dim items As DataRow()
            Dim shortcolorcode As String
            Dim sectionrows As DataRowCollection

            ' Both tables are needed for the asset name and the section split; otherwise nothing
            ' is drawn and the asset is treated as not printed.
            If General.isValidDatatable(assetds, "q_belmemex_last_test_scalar_data") And General.isValidDatatable(assetds, "q_belmemex_last_test_event") Then
                condition_code = ""
                sev_code = ""
                shortcolorcode = ""

                Dim eventrow As DataRow

                'addlabelclone has two behaviors
                addLabelClone(Sections(1), assetnameL)
                ' The asset name is taken from the first scalar data row.
                addLabelClone(Sections(1), assetname, assetds.Tables("q_belmemex_last_test_scalar_data").Rows(0).Item("asset_name"))

                ' The first AABatchData row serves only to find the asset's row in the selection
                ' by org site and UUID.
                eventrow = assetds.Tables("AABatchData").Rows(0)
                items = selection.Tables("item").Select("asset_org_site = '" & eventrow.Item("asset_org_site") & "' AND " & _
                    "asset_UUID = '" & eventrow.Item("asset_UUID").ToString() & "'")
                eventrow = Nothing

                ' With no matching selection row the condition text and colour stay empty strings.
                If (items.Length > 0) Then
                    condition_code = items(0)("belmemex_health_name")
                    shortcolorcode = items(0)("lc_color_code")
                End If

                addLabelClone(Sections(1), conditioncodeL)
                ' The condition label is the only header label given a colour code; with ShowColor
                ' False it goes through the severity lookup with TestMLOC 0.
                addLabelClone(Sections(1), conditioncode, condition_code, shortcolorcode)
                ' The separator line is drawn at the template Y plus lastrowpos, on the same
                ' offset as the labels.
                addHorizLineClone(Sections(1), Line3, lastrowpos)

                ' Each returned row drives one section block, selected by its belmemex_as_sect_id.
                sectionrows = General.getSampleRowset(assetds.Tables("q_belmemex_last_test_event"), New String() {"belmemex_as_sect_id"})
                For Each aRow As DataRow In sectionrows
                    ' Builds a dataset of the events for this section, then merges in the scalar,
                    ' AABatchData and numeric rows that share each event's gmt_event before
                    ' handing it to addSection.
                    selectionDS = General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event"), "belmemex_as_sect_id = '" & aRow.Item("belmemex_as_sect_id") & "'", "NewDataSet")
                    For Each testevent As DataRow In selectionDS.Tables("q_belmemex_last_test_event").Rows
                        selectionDS.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_scalar_data"), "gmt_event = '" & testevent.Item("gmt_event") & "'", "NewDataSet"))
                        selectionDS.Merge(General.copySelectionToNewDataset(assetds.Tables("AABatchData"), "gmt_event = '" & testevent.Item("gmt_event") & "'", "NewDataSet"))
                        selectionDS.Merge(General.copySelectionToNewDataset(assetds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & testevent.Item("gmt_event") & "'", "NewDataSet"))
                    Next
                    addSection(selectionDS)
                Next aRow
            Else
                printtest = False
            End If
        End Sub

        ''' <summary>
        ''' This sucker draws the labels
        ''' </summary>
        ''' <param name="section">The section to be added to</param>
        ''' <param name="somelabel">The label being cloned</param>
        ''' <param name="newtext">the text you want to change</param>
        ''' <param name="lc_color_code"></param>
        ''' <param name="TestMLOC"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function addLabelClone(ByRef section As SectionReportModel.Section, ByRef somelabel As SectionReportModel.Label, _
               Optional ByVal newtext As String = Nothing, Optional ByVal lc_color_code As String = Nothing, Optional ByVal TestMLOC As Integer = 0) As Boolean
            ' Copies a template label into the section at the template's X and at its Y plus
            ' lastrowpos; for example, a template at Y 0.25 with lastrowpos 4.0 lands at 4.25. It
            ' returns False, and adds nothing, if any step fails.
            Dim xpos As Double = 0
            Dim ypos As Double = 0
            Dim success As Boolean = True
            Dim minialarmtext As String = ""

            xpos = somelabel.Location.X

            ypos = somelabel.Location.Y
            ypos += lastrowpos  'add the location of the last row to get the correct distance
            Dim rgbcolor As Integer

            Try
                ' Before the clone is placed, the Detail height is checked against lastrowpos on
                ' every call.
                Dim testlabel As SectionReportModel.Label = ReportsUtility.copyLabel(somelabel)

                ' find if there is room left on the paper in record location,
                ' make it longer by the height of one line if there is not (at the detail only
                If (lastrowpos > Detail.Height - 0.9) Then  'allow for small differences because of rounding

                    ' For example, with a Detail height of 2.0 and lastrowpos 2.0 after one asset,
                    ' 2.0 > 1.1 and the Detail becomes 4.0; later clones of that block see 2.0 >
                    ' 3.1 as false, so it grows once per block.
                    Detail.Height = Detail.Height + defaultdetailheight ' make it longer by the one detail
                ElseIf (selectionDScount = assetcount) And willfireDetailHeight Then
                    Detail.Height = Detail.Height + 3 'make it n "more longer"
                    willfireDetailHeight = False
                End If

                testlabel.Visible = True
                testlabel.Location = New System.Drawing.PointF(xpos, ypos)
                ' For example, a template named assetname with index 12 becomes
                ' "assetnameBelmeMex12".
                testlabel.Name = testlabel.Name + "BelmeMex" + CStr(stupidindex)
                stupidindex += 1

                'make no mistake, if you recreate the new datarow without picking up a color code
                ' you probably blew something that happens in the datarow section
                If newtext IsNot Nothing Then testlabel.Text = newtext
                ' A Nothing newtext keeps the template's caption. Colouring needs both a colour
                ' code and ShowColor; FromWin32 reads the integer as a Win32 colour value. With
                ' ShowColor True but no colour code, only the text is set.
                If lc_color_code IsNot Nothing And ShowColor = True Then
                    rgbcolor = General.convertRGBStringToInteger(lc_color_code)
                    testlabel.BackColor = System.Drawing.ColorTranslator.FromWin32(rgbcolor)
                    testlabel.ForeColor = System.Drawing.Color.Black
                ElseIf ShowColor = False Then
                    Try

                        If testDS.Tables.Count > 0 Then
                            ' The rank text is converted with CInt; ranks 5 and 10 add a marker
                            ' and take the assetnameL font, while 0 and any other rank add
                            ' nothing.
                            Select Case CInt(getseverityrankUsingMloc(testDS.Tables("AABatchData"), TestMLOC))
                                Case 0 : minialarmtext = ""
                                Case 5 : minialarmtext = MultiLang.Translate("(Alert)")
                                    testlabel.Font = assetnameL.Font
                                Case 10 : minialarmtext = MultiLang.Translate("(Alarm)")
                                    testlabel.Font = assetnameL.Font
                            End Select

                            ' The caption becomes the value text followed by a space and the
                            ' marker, or the value and a trailing space when there is no marker.
                            testlabel.Text = newtext + " " + minialarmtext
                        End If

                    Catch
                        ' Reached whenever the marking above throws. Examples are testDS still
                        ' Nothing before the first addSection, or a caption with TestMLOC 0 whose
                        ' lookup returns "" when no row has type 0, so CInt("") fails. In that
                        ' case the Voltage, Current and Other captions get the "(Alert Alarm)"
                        ' suffix and other labels keep their text.
                        Select Case testlabel.Text
                            Case MultiLang.Translate("Voltage")
                                testlabel.Text = MultiLang.Translate("Voltage (Alert Alarm)")
                            Case MultiLang.Translate("Current")
                                testlabel.Text = MultiLang.Translate("Current (Alert Alarm)")
                            Case MultiLang.Translate("Other")
                                testlabel.Text = MultiLang.Translate("Other (Alert Alarm)")
                            Case Else
                        End Select
                    End Try
                End If

                section.Controls.Add(testlabel)
            Catch testex As Exception
                success = False
            End Try

            Return success
        End Function
        ''' <summary>
        ''' and this sucker draws the lines that go with the labels.
        ''' </summary>
        ''' <param name="section"></param>
        ''' <param name="someline"></param>
        ''' <param name="yposition"></param>
        ''' <remarks></remarks>
        Public Sub addHorizLineClone(ByRef section As SectionReportModel.Section, _
        ByRef someline As SectionReportModel.Line, Optional ByVal yposition As Double = -1)
            ' Copies a template line and sets both ends to the template Y plus yposition, so the
            ' line stays horizontal at the block's offset; X is left as the copy has it.
            Dim testline As SectionReportModel.Line = ReportsUtility.copyLine(someline)
            Dim xpos As Double = 0
            Dim ypos As Double = 0

            xpos = someline.Location.X
            ypos = someline.Location.Y
            If yposition < 0 Then
            End If
            testline.Y1 = ypos + yposition
            testline.Y2 = ypos + yposition

            testline.Visible = True
            testline.Name = testline.Name + "BelmeMex" + CStr(stupidindex)
            stupidindex += 1
            section.Controls.Add(testline)
        End Sub

        ''' <summary>
        ''' This routine adds sections based on datezone and on section within datezone
        ''' </summary>
        ''' <param name="sectionds"></param>

        Public Sub addSection(ByRef sectionds As DataSet)
            'add the sections and the dates and the AA data

            Dim eventrows As DataRowCollection

            ' Draws the section caption and name from the first event row, then one test per
            ' distinct gmt_event in the scalar data.
            If General.isValidDatatable(sectionds, "q_belmemex_last_test_event") And General.isValidDatatable(sectionds, "q_belmemex_last_test_scalar_data") Then

                addLabelClone(Sections(1), assetsecL)
                addLabelClone(Sections(1), assetsec, sectionds.Tables("q_belmemex_last_test_event").Rows(0).Item("belmemex_as_sect_name"))

                eventrows = General.getSampleRowset(sectionds.Tables("q_belmemex_last_test_scalar_data"), New String() {"gmt_event"})
                For Each eventrow As DataRow In eventrows

                    ' testDS is rebuilt for each event from that event's AABatchData and numeric
                    ' rows and is left set afterwards, so the next asset's header clones read the
                    ' last test's data.
                    testDS = General.copySelectionToNewDataset(sectionds.Tables("AABatchData"), "gmt_event = '" & eventrow.Item("gmt_event") & "'", "NewDataSet")
                    testDS.Merge(General.copySelectionToNewDataset(sectionds.Tables("q_belmemex_last_test_event_num_data"), "gmt_event = '" & eventrow.Item("gmt_event") & "'", "NewDataSet"))
                    addTestWithAA(testDS)
                Next eventrow
            Else
                printtest = False
            End If

        End Sub

        ''' <summary>
        ''' Draws the captions for every test, then the values of either a power test or a rotor
        ''' test, and sets printtest when values are drawn. A test is recognised as power by a row
        ''' of type VoltLtLFundRMSavg_12_MLOC and as rotor by a row of type Current_Phase_1_MLOC.
        ''' </summary>
        Public Sub addTestWithAA(ByRef testds As DataSet)

            Dim testpower As DataRow()
            Dim testrotor As DataRow()
            Dim strGMT As String
            Dim strEventDisplayDateTime As String

            ' Returns without touching printtest when the test has no AABatchData.
            If Not General.isValidDatatable(testds, "AABatchData") Then
                Return
            End If

            testpower = testds.Tables("AABatchData").Select("belmemex_mloc_type_id = '" & VoltLtLFundRMSavg_12_MLOC & "'")
            testrotor = testds.Tables("AABatchData").Select("belmemex_mloc_type_id = '" & Current_Phase_1_MLOC & "'")

            Try
                ' The date comes from the first AABatchData row, converted with CDate and
                ' formatted with ui.DateTimeFormat.
                strGMT = testds.Tables("AABatchData").Rows(0).Item("display_gmt_event")
                strEventDisplayDateTime = BelmemexTimeZoneInformation.FormatDisplayDateTime(CDate(strGMT), ui.DateTimeFormat)
                ' All captions, both date captions included, are drawn for each test whatever its
                ' type.
                addLabelClone(Sections(1), powerdateL)
                addLabelClone(Sections(1), currentdateL)

                addLabelClone(Sections(1), voltageL)
                addLabelClone(Sections(1), currentL)
                addLabelClone(Sections(1), otherL)

                addLabelClone(Sections(1), voltageavgL)
                addLabelClone(Sections(1), voltageimbalL)
                addLabelClone(Sections(1), voltagecfL)
                addLabelClone(Sections(1), voltagethdL)
                addLabelClone(Sections(1), currentavgL)
                addLabelClone(Sections(1), currentflaL)
                addLabelClone(Sections(1), currentimbalL)
                addLabelClone(Sections(1), otherpfL)
                addLabelClone(Sections(1), othereffL)
                addLabelClone(Sections(1), otherimpedimbalL)
                addLabelClone(Sections(1), currentdeltadbL)


                ' A non-zero match count counts as True; the power branch returns, so a test that
                ' also has rotor rows shows only power values.
                If testpower.Length Then

                    ' Each value label gets its text, its colour and its MLOC, so addLabelClone
                    ' can either colour it or mark it with the rank.
                    addLabelClone(Sections(1), voltageavg, getDisplayValueUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSavg_12_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSavg_12_MLOC), VoltLtLFundRMSavg_12_MLOC)
                    addLabelClone(Sections(1), voltageimbal, getDisplayValueUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSImbal_13_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), VoltLtLFundRMSImbal_13_MLOC), VoltLtLFundRMSImbal_13_MLOC)
                    addLabelClone(Sections(1), currentavg, getDisplayValueUsingMloc(testds.Tables("AABatchData"), AvgCurrent_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), AvgCurrent_MLOC), AvgCurrent_MLOC)

                    'the voltage used for cf
                    ' Mean of the three crest factors, for example (1.40 + 1.42 + 1.44) / 3 =
                    ' 1.42; a blank or non-numeric phase shows the phase-1 text instead. It is passed
                    ' without a colour or MLOC, so no alarm marking applies to it.
                    addLabelClone(Sections(1), voltagecf, averageOrFirst(getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNCrest1_19_MLOC), getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNCrest2_23_MLOC), getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNCrest3_27_MLOC)))

                    'the voltage used for thd
                    ' Mean of the three THD readings, for example (2.10 + 2.40 + 2.70) / 3 = 2.40,
                    ' displayed as "2.40"; a blank or non-numeric phase shows the phase-1 text instead.
                    addLabelClone(Sections(1), voltagethd, averageOrFirst(getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNTHD1_20_MLOC), getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNTHD2_24_MLOC), getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), VoltLtNTHD3_28_MLOC)))

                    addLabelClone(Sections(1), currentFLA, getDisplayValueUsingMloc(testds.Tables("AABatchData"), PercentFullLoadAmp_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), PercentFullLoadAmp_MLOC), PercentFullLoadAmp_MLOC)
                    addLabelClone(Sections(1), currentimbal, getDisplayValueUsingMloc(testds.Tables("AABatchData"), CurrentFundRMSImbal_47_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), CurrentFundRMSImbal_47_MLOC), CurrentFundRMSImbal_47_MLOC)
                    addLabelClone(Sections(1), otherpf, getDisplayValueUsingMloc(testds.Tables("AABatchData"), PF_PhaseAverage_72_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), PF_PhaseAverage_72_MLOC), PF_PhaseAverage_72_MLOC)
                    addLabelClone(Sections(1), othereff, getDisplayValueUsingMloc(testds.Tables("AABatchData"), ApproxEfficiency_77_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), ApproxEfficiency_77_MLOC), ApproxEfficiency_77_MLOC)
                    addLabelClone(Sections(1), otherimpedimbal, getDisplayValueUsingMloc(testds.Tables("AABatchData"), ImpSelMag_Pos_93_MLOC), getDisplayColorUsingMloc(testds.Tables("AABatchData"), ImpSelMag_Pos_93_MLOC), ImpSelMag_Pos_93_MLOC)

                    addLabelClone(Sections(1), powerdate, strEventDisplayDateTime)
                    printtest = True
                    powertestfire = True
                    Return
                End If

                ' Reached only when the test has no power row.
                If testrotor.Length Then

                    ' Mean of the three phase currents, for example (10.2 + 10.5 + 10.0) / 3 =
                    ' 10.2333, displayed as "10.23"; a blank or non-numeric phase shows the phase-1 text instead.
                    addLabelClone(Sections(1), currentdeltadb, averageOrFirst(getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), Current_Phase_1_MLOC), getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), Current_Phase_2_MLOC), getDisplayValueUsingMlocwithoutlabel(testds.Tables("AABatchData"), Current_Phase_3_MLOC)))

                    addLabelClone(Sections(1), currentdate, strEventDisplayDateTime)
                    printtest = True
                    rotorevaltestfire = True
                    Return
                End If

            Catch ex As Exception
                ' A failure shows a message for this test only and leaves printtest as it was, so
                ' other tests of the asset can still print.
                MsgBox(MultiLang.Translate("Add Test Data Failed"))

            End Try
        End Sub

        ''' <summary>
        ''' Get the BaseLine AA and create new AABatchData table, the reason we recreate a new table is that we have to set BaseLine value in to this table
        ''' </summary>
        ''' <param name="ds">The dataset which contains last test data</param>
        ''' <param name="dsBaseLineTests">The dataset which contains first test date</param>
        ''' <param name="asset_org_site">The asset_org_site value where check the AA</param>
        ''' <param name="asset_UUID">The asset_UUID value where check the AA</param>
        ''' <returns>Return the new AABatchData table after calculating baseline value. If dsBaseLineTests doesn't contain required data then the new AABatchData table's baseline will be null.</returns>
        ''' <remarks></remarks>
        Private Function BuildAADataset(ByVal ds As DataSet, ByVal dsBaseLineTests As DataSet, ByVal asset_org_site As String, ByVal asset_UUID As String) As DataSet
            ' Builds a fresh alarm dataset with one AABatchData row per scalar value of each of
            ' the asset's last test events, ready for the Alert Alarm rating, and fills in the
            ' baseline values where a baseline test exists.
            Try
                ' Create new AABatchData table and add it to ds
                Dim ds1 As DataSet = BelmemexDataset.GetAlarmDataset()
                Dim RowsData_LastTest() As DataRow
                ' Last test events of this asset only, matched by org site and UUID.
                Dim Row_Events_Last() As DataRow = ds.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "'")
                Dim RowsData_baseline_value() As DataRow
                Dim RowsData_baseline() As DataRow
                Dim Row As DataRow

                For Each Row_Event As DataRow In Row_Events_Last
                    RowsData_LastTest = ds.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and gmt_event = '" & Row_Event("gmt_event") & "'")
                    ' Baseline events matching the asset, its section and its test type; only the
                    ' first match is used below.
                    RowsData_baseline = dsBaseLineTests.Tables("q_belmemex_last_test_event").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_as_sect_id = '" & Row_Event("belmemex_as_sect_id") & "' and test_type_id = '" & Row_Event("test_type_id") & "'")
                    For Each Row_Last As DataRow In RowsData_LastTest
                        ' Add header row to new table
                        Row = ds1.Tables("AABatchData").NewRow()
                        ' severity_rank starts as null for the rating step. Display_label starts
                        ' as the raw data_value, and Precision holds the decimal count that
                        ' getDisplayValueUsingMloc uses later.
                        Row("asset_org_site") = Row_Last("asset_org_site")
                        Row("asset_UUID") = Row_Last("asset_UUID").ToString()
                        Row("belmemex_mloc_id") = Row_Last("belmemex_mloc_id")
                        Row("belmemex_mloc_type_id") = Row_Last("belmemex_mloc_type_id")
                        Row("data_value") = Row_Last("data_value")
                        Row("data_status") = Row_Last("lc_status")
                        Row("severity_rank") = System.DBNull.Value
                        Row("Display_label") = Row_Last("data_value")
                        Row("belmemex_ml_name") = Row_Last("belmemex_ml_name")
                        Row("belmemex_eu_name") = Row_Last("belmemex_eu_name")
                        Row("Precision") = Row_Last("decimal_point")
                        Row("belmemex_as_sect_id") = Row_Event("belmemex_as_sect_id")

                        ' Set baseline value
                        If (RowsData_baseline.Length > 0) Then
                            ' When the baseline event is the last test itself, the baseline
                            ' columns stay null. For example, if the last test is at X and the
                            ' baseline at Y, this row takes the value Y has for the same MLOC
                            ' type.
                            If RowsData_baseline(0).Item("gmt_event") <> Row_Last("gmt_event") Then
                                RowsData_baseline_value = dsBaseLineTests.Tables("q_belmemex_last_test_scalar_data").Select("asset_org_site = '" & asset_org_site & "' and asset_UUID = '" & asset_UUID & "' and belmemex_mloc_type_id = '" & Row_Last("belmemex_mloc_type_id") & "' and gmt_event = '" & RowsData_baseline(0).Item("gmt_event") & "'")
                                ' Without a baseline scalar row for the same MLOC type the
                                ' baseline columns stay null.
                                If (RowsData_baseline_value.Length > 0) Then
                                    Row.Item("baseline_value") = RowsData_baseline_value(0).Item("data_value")
                                    Row.Item("baseline_status") = RowsData_baseline_value(0).Item("lc_status")
                                    Row.Item("baseline_display_label") = RowsData_baseline_value(0).Item("data_value")
                                End If
                            End If
                        End If

                        Row("gmt_event") = Row_Last("gmt_event")
                        Row("display_gmt_event") = Row_Event.Item("display_gmt_event")

                        ' Add row to new AABatchData table
                        ds1.Tables("AABatchData").Rows.Add(Row)
                    Next
                Next

                ' Return
                Return ds1
            Catch ex As Exception
                ' Any error returns Nothing rather than a partial dataset.
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' get displayValue will return either - based on null data_value 
        ''' meaning we don't have to check the value
        ''' or 0 value data status meaning again we don't check the value.
        ''' </summary>
        ''' <param name="belmemex_mloc_type_id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getDisplayValueUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
            ' Returns the first row of the given MLOC type as text. Status "0" gives the number at
            ' Precision decimals plus the unit, e.g. "460.123" with Precision 1 and unit "V" gives
            ' "460.1 V"; any other status gives display_label as is. No table or no row gives "".
            Dim testrow As DataRow()
            Dim datavalue As String = ""


            If General.isValidDatatable(dt) Then

                testrow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If testrow.Length <> 0 Then
                    If testrow(0).Item("data_status") <> "0" Then
                        datavalue = testrow(0).Item("display_label")
                    Else
                        datavalue = setToDecimalFormat(testrow(0).Item("display_label"), testrow(0).Item("Precision")) & " " & testrow(0).Item("belmemex_eu_name")
                    End If
                End If

            End If

            If datavalue Is Nothing Then
                datavalue = ""
            End If

            Return datavalue
        End Function

        ''' <summary>
        ''' Need to get the number as a formatted value for the inactive number fields
        ''' </summary>
        ''' <param name="data_value"></param>
        ''' <param name="decimal_point"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function setToDecimalFormat(ByVal data_value As String, ByVal decimal_point As Integer) As String
            ' Parses with Single under the current culture and formats with FormatNumber, which
            ' also applies digit grouping, e.g. 1234.5 at 1 decimal gives "1,234.5" in en-US. Text
            ' that does not parse is returned unchanged.
            Try
                Dim testc As Single = Single.Parse(data_value)
                Return FormatNumber(testc, decimal_point)
            Catch ex As Exception
                Return data_value
            End Try
        End Function

        ''' <summary>
        ''' Inputs come from getDisplayValueUsingMlocwithoutlabel, so a status text or a missing row
        ''' ("") fails TryParse and text1 is returned, which is "" when phase 1 is missing. The
        ''' Double mean is converted to text and formatted at 2 decimals.
        ''' </summary>
        Private Function averageOrFirst(ByVal text1 As String, ByVal text2 As String, ByVal text3 As String) As String
            Dim value1, value2, value3 As Double
            If Double.TryParse(text1, value1) AndAlso Double.TryParse(text2, value2) AndAlso Double.TryParse(text3, value3) Then
                Return setToDecimalFormat((value1 + value2 + value3) / 3, 2)
            End If
            Return text1
        End Function
        ''' <summary>
        ''' Returns "" when the table is invalid or has no row of that type, Nothing when
        ''' display_color is null, and the stored code otherwise. In addLabelClone only Nothing
        ''' skips the colouring.
        ''' </summary>
        Public Function getDisplayColorUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
            Dim testrow As DataRow()
            Dim color_code As String = ""

            If General.isValidDatatable(dt) Then

                testrow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If testrow.Length <> 0 Then
                    If testrow(0).Item("display_color") Is System.DBNull.Value Then
                        color_code = Nothing
                    Else
                        color_code = testrow(0).Item("display_color")
                    End If
                End If

            End If

            Return color_code
        End Function

        ''' <summary>
        ''' Same lookup as getDisplayValueUsingMloc but always 2 decimals and no unit, so the result
        ''' stays numeric for averageOrFirst; for example, "1.4" with status 0 gives "1.40".
        ''' </summary>
        Public Function getDisplayValueUsingMlocwithoutlabel(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
            Dim testrow As DataRow()
            Dim datavalue As String = ""


            If General.isValidDatatable(dt) Then

                testrow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")
                If testrow.Length <> 0 Then
                    If testrow(0).Item("data_status") <> "0" Then
                        datavalue = testrow(0).Item("display_label")
                    Else
                        datavalue = setToDecimalFormat(testrow(0).Item("display_label"), 2)
                    End If
                End If

            End If

            If datavalue Is Nothing Then
                datavalue = ""
            End If

            Return datavalue
        End Function

        ''' <summary>
        ''' Returns the first matching row's severity_rank, "" when no row matches, and the
        ''' translated "None" when the table is invalid. Only numeric text lets the CInt in
        ''' addLabelClone succeed.
        ''' </summary>
        Public Function getseverityrankUsingMloc(ByRef dt As DataTable, ByVal belmemex_mloc_type_id As Integer) As String
            Dim testrow As DataRow()
            Dim severity_rank As String = ""


            If General.isValidDatatable(dt) Then

                testrow = dt.Select("belmemex_mloc_type_id = '" & belmemex_mloc_type_id & "'")

                If testrow.Length <> 0 Then
                    severity_rank = testrow(0).Item("severity_rank")
                End If
            Else
                severity_rank = MultiLang.Translate("None")
            End If

            If severity_rank Is Nothing Then
                severity_rank = ""
            End If

            Return severity_rank
        End Function

#End Region

    End Class
End Namespace
