' Shared helpers for a measurement program. They set default numeric values in test-setup
' datasets, read and append calibration values in an MCECal.xml file under a Req folder beside the
' assembly, and clamp readings against over-range limits. They also include small form, timing and
' formatting utilities. SetAssetTestSetup and SetModelTestSetup both go through
' setTSNumDataDefaults, which picks ts_id lists by type and passes each list to
' updateTSNumDataWithTSIDs to overwrite data_value in place. GetCalValues and AddCalValues share
' the same file path and the Cal_Values table with columns Cal_Val_0 to Cal_Val_20, and both end
' in a catch rather than throwing to the caller. The class keeps no state between calls.
#Region "   Imports   "

Imports System.Math
Imports belmemex.util.ui
Imports C1.Win.C1Chart
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
Imports System.Runtime.InteropServices
#End Region

Public Class ClsUtil

    ''' <summary>
    ''' Win32 menu flags for RemoveMenu; MF_BYPOSITION makes the position argument a zero-based item
    ''' index rather than a command ID.
    ''' </summary>
    Private Const MF_BYPOSITION = &H400
    Private Const MF_DISABLED = &H2
#Region "   Declares   "

    Private Declare Function GetSystemMenu Lib "user32" (ByVal hwnd As Integer, ByVal revert As Integer) As Integer
    Private Declare Function GetMenuItemCount Lib "user32" (ByVal menu As Integer) As Integer
    Private Declare Function RemoveMenu Lib "user32" (ByVal menu As Integer, ByVal position As Integer, ByVal flags As Integer) As Integer
    Private Declare Function DrawMenuBar Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function FormatMessageA Lib "kernel32" (ByVal flags As Integer, ByRef source As Object, ByVal messageID As Integer, ByVal languageID As Integer, ByRef buffer As String, ByVal size As Integer, ByRef arguments As Integer) As Integer
#End Region

#Region "   Disable / Enable Controls   "

    ''' <summary>
    ''' Setting ControlBox to False hides the whole title-bar box (close, minimize, maximize and
    ''' system menu), not only the close button; EnableX shows it again.
    ''' </summary>
    Public Shared Sub DisableX(ByRef form As Form)
        form.ControlBox = False
    End Sub
    Public Shared Sub EnableX(ByRef form As Form)
        form.ControlBox = True
    End Sub
#End Region

#Region "   SetMCETestStup   "

    ''' <summary>
    ''' Applies the per-type defaults to q_belmemex_ts_num_data_by_asset first. Then, if
    ''' asset_num_tmp has a row with group_id 1 and an_type_code 98, it derives one sample rate from
    ''' that row's data_value and writes it to every row whose ts_id is in the two fixed lists
    ''' below.
    ''' </summary>
    Public Shared Sub SetAssetTestSetup(ByRef dsAssetTemp As DataSet)
        setTSNumDataDefaults(dsAssetTemp, "q_belmemex_ts_num_data_by_asset")
        'The section below used to reside in MCEorg.vb in the Mce Project....
        Dim drsNameValue() As DataRow
        ' Only the first matching row is used; with no match the whole sample-rate step is skipped
        ' and only the per-type defaults remain.
        drsNameValue = dsAssetTemp.Tables("asset_num_tmp").Select("group_id=1 and an_type_code=98")
        If drsNameValue.Length > 0 Then
            'Setup tab default values set here
            Dim SampleRate As Integer = 250
            Dim Sdata_value As Integer = CInt(drsNameValue(0).Item("data_value"))
            ' The four cases cover every integer, so the starting 250 is always replaced: 2500
            ' gives 500, 4000 gives 1000, 12000 gives 2500 and 12001 gives 5000.
            Select Case Sdata_value
                Case Is <= 2500
                    SampleRate = 500
                Case 2501 To 5000
                    SampleRate = 1000
                Case 5001 To 12000
                    SampleRate = 2500
                Case Is > 12000
                    SampleRate = 5000
                Case Else
            End Select
            'MCEs

            'VHF PreAmp/DownConv PreAmp/DownConversion IF 1 IF 2 ADC Output 3 dB Bandwidth Gain Reference Level
            Dim firstTsIdFilter As String = "ts_id=2 or ts_id=5 or ts_id=7 or ts_id=21 or ts_id=23 or ts_id=18 or ts_id=12 or ts_id=15 or ts_id=437 or ts_id=440 or ts_id=442 or ts_id=450 or ts_id=452 or ts_id=448 or ts_id=444 or ts_id=446"
            ' The two lists hold 16 ts_ids each and are joined with "or" so that one Select
            ' returns every targeted row, and all of them receive the same SampleRate.
            Dim secondTsIdFilter As String = "ts_id=275 or ts_id=281 or ts_id=299 or ts_id=304 or ts_id=310 or ts_id=287 or ts_id=315 or ts_id=293 or ts_id=526 or ts_id=531 or ts_id=546 or ts_id=550 or ts_id=555 or ts_id=536 or ts_id=559 or ts_id=541"
            drsNameValue = dsAssetTemp.Tables("q_belmemex_ts_num_data_by_asset").Select(firstTsIdFilter & " or " & secondTsIdFilter)
            If drsNameValue.Length > 0 Then
                Dim i As Integer
                For i = 0 To drsNameValue.Length - 1
                    drsNameValue(i).Item("data_value") = SampleRate
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies only the per-type defaults, to the user global table, with no sample-rate step.
    ''' </summary>
    Public Shared Sub SetModelTestSetup(ByRef asset_template_dataset As DataSet)
        setTSNumDataDefaults(asset_template_dataset, "q_belmemex_ts_user_global_num_data_tmp")
    End Sub

    ''' <summary>
    ''' Reads the type id from the first row of q_belmemex_groups and picks the ts_id lists and the
    ''' values for them. For example, type 2 sets ts_id 282 to 40, 207 and 300 to 25, and 209 and
    ''' 302 to 300.
    ''' </summary>
    Private Shared Sub setTSNumDataDefaults(ByRef asset_template_dataset As DataSet, table_name As String)
        Dim ts_id_array() As Integer
        Const AMPLITUDE_CAL_DEFAULT As Integer = 40
        Const VIF_DEFAULT As Integer = 300
        Const RES_BW_DEFAULT As Integer = 25
        ' Only the first row of q_belmemex_groups decides the tech class. An empty table throws, and a
        ' class outside 1 to 8 leaves the data unchanged.
        Dim techclassId = CInt(asset_template_dataset.Tables("q_belmemex_groups").Rows(0).Item("belmemex_as_type_id"))
        Select Case techclassId
            Case 1
                ts_id_array = {276}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, AMPLITUDE_CAL_DEFAULT)
            Case 2
                ts_id_array = {282}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, AMPLITUDE_CAL_DEFAULT)
                ' 3 Db BW
                ts_id_array = {207, 300}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, RES_BW_DEFAULT)
                ' VIF
                ts_id_array = {209, 302}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, VIF_DEFAULT)
            Case 3
                ts_id_array = {245, 288, 294, 316}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, AMPLITUDE_CAL_DEFAULT)
            Case 4
                ts_id_array = {76, 305}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, AMPLITUDE_CAL_DEFAULT)
                ' 3 dB BW
                ts_id_array = {81, 311}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, RES_BW_DEFAULT)
                ' VIF
                ts_id_array = {83}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, VIF_DEFAULT)
            Case 5
                ts_id_array = {457, 527}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, AMPLITUDE_CAL_DEFAULT)
            Case 6
                ts_id_array = {460, 532}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, AMPLITUDE_CAL_DEFAULT)
                ' 3 Db BW
                ts_id_array = {496, 547}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, RES_BW_DEFAULT)
                ' Base VIF
                ts_id_array = {498, 548}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, VIF_DEFAULT)
            Case 7
                ts_id_array = {463, 468, 523, 537, 542, 560}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, AMPLITUDE_CAL_DEFAULT)
            Case 8
                ts_id_array = {477, 551}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, AMPLITUDE_CAL_DEFAULT)
                ' 3 Db BW
                ts_id_array = {482, 556}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, RES_BW_DEFAULT)
                ' For type 8 this pair gets the literal 1200 instead of VIF_DEFAULT.
                ts_id_array = {479, 552}
                updateTSNumDataWithTSIDs(asset_template_dataset, table_name, ts_id_array, 1200)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' For each id, a string filter "ts_id = n" is run against the named table. Only the first
    ''' matching row gets replacement_value, so further rows with the same ts_id keep their old
    ''' value, and ids with no row are skipped without error. If the table name is not in the
    ''' dataset, Tables returns Nothing and the Select call throws.
    ''' </summary>
    Private Shared Sub updateTSNumDataWithTSIDs(ByRef asset_template_dataset As DataSet, table_name As String, ts_id_array As Integer(),
                                                ByVal replacement_value As Integer)
        'This sub works with SetModelTestSetup and SetAssetTestSetup
        Dim drsNameValue() As DataRow
        Dim i As Integer

        For i = 0 To ts_id_array.Length - 1
            drsNameValue = asset_template_dataset.Tables(table_name).Select("ts_id = " & CStr(ts_id_array(i)))
            If drsNameValue.Length > 0 Then
                drsNameValue(0).Item("data_value") = replacement_value
            End If
        Next
    End Sub
#End Region

#Region "   GetAddCalValues   "

    ''' <summary>
    ''' Fills CalValue with 21 values (indices 0 to 20) from the Cal_Values row for TesterID with
    ''' the latest DATE_TIME. It falls back to the tester 0 row and, if anything fails, to
    ''' GetDefaultCalValues. The ReDim gives the parse loop its 21 slots, and the caller's array is
    ''' replaced because the parameter is ByRef.
    ''' </summary>
    Public Shared Sub GetCalValues(ByVal AssemblyLocation As String, ByRef CalValue() As Single, ByVal TesterID As Integer)
        ReDim CalValue(20)
        Try
            Dim myDataSet As New DataSet("New DataSet")
            Dim myFile As String
            myFile = System.IO.Path.Combine(AssemblyLocation, "Req", "MCECal.xml")
            ' With no file, the user sees an error box, receives the built-in values, and the file
            ' is never read.
            If System.IO.File.Exists(myFile) = False Then
                MessageBox.Show(MultiLang.Translate("No MCE Calibration file was found. Default values will be used."), MultiLang.Translate("MCE Calibration File Missing"),
                                 MessageBoxButtons.OK, MessageBoxIcon.Error)
                CalValue = GetDefaultCalValues()
                Exit Sub
            End If
            myDataSet.ReadXml(myFile)

            Dim myDatarow() As DataRow
            ' TesterID is quoted in the filter, so it is compared as text; the sort puts the
            ' newest DATE_TIME first, and only row 0 is used.
            myDatarow = myDataSet.Tables("Cal_Values").Select(String.Format("TesterID = '{0}'", TesterID), "DATE_TIME desc")
            'if this tester doesn't have cal values, get the default values instead
            If myDatarow.Length < 1 Then
                Debug.WriteLine(String.Format("No cal values found for testerID {0}, looking for default values in the cal file...", TesterID))
                ' The tester 0 rows are not sorted, so if there are several, the first in table
                ' order wins. If there are none, myDatarow(0) throws after the message box and the
                ' catch supplies the built-in values.
                myDatarow = myDataSet.Tables("Cal_Values").Select("TesterID = '0'")
                MessageBox.Show(MultiLang.Translate("Unable to find Calibration Values for tester.  Default will be used."),
                    MultiLang.Translate("MCE Calibration"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Dim CalColumnName As String = "Cal_Val_"
            ' The invariant culture makes a "." decimal in the file parse the same way under any
            ' regional setting.
            Dim myNumberFormat As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            For i As Integer = 0 To CalValue.Length - 1
                ' A missing Cal_Val_n column or a value that cannot be parsed throws. The catch
                ' then replaces the whole array with defaults and discards the values already
                ' parsed.
                CalValue(i) = Single.Parse(CStr(myDatarow(0)(CalColumnName & i.ToString)), myNumberFormat)
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "An error occurred when getting the Cal values, therefore, falling back to the internal values in code")
            CalValue = GetDefaultCalValues()
        End Try
    End Sub
    ''' <summary>
    ''' Built-in set of 21 values, matching the length that GetCalValues fills and AddCalValues
    ''' writes.
    ''' </summary>
    Private Shared Function GetDefaultCalValues() As Single()
        Dim CalValue(20) As Single
        CalValue(0) = 1.2
        CalValue(1) = 0
        CalValue(2) = 1.2
        CalValue(3) = 1
        CalValue(4) = 499
        CalValue(5) = 30.1
        CalValue(6) = 1.2
        CalValue(7) = 604
        CalValue(8) = 1.2
        CalValue(9) = 1210
        CalValue(10) = 1.2
        CalValue(11) = 978000
        CalValue(12) = 1902.7
        CalValue(13) = 500
        CalValue(14) = 0.96
        CalValue(15) = 10000
        CalValue(16) = 1220
        CalValue(17) = 305
        CalValue(18) = 10000
        CalValue(19) = 1
        CalValue(20) = 150000
        Return CalValue
    End Function

    ''' <summary>
    ''' Appends one calibration row, with the next index and a UTC time stamp, and rewrites the
    ''' whole file. Unlike GetCalValues, it does not check that the file exists first, so a missing
    ''' file makes ReadXml throw and the catch reports it.
    ''' </summary>
    Public Shared Sub AddCalValues(ByVal AssemblyLocation As String, ByRef CalValue() As Single)
        Try
            Dim myDataSet As New DataSet("New DataSet")
            Dim myFile As String
            myFile = System.IO.Path.Combine(AssemblyLocation, "Req", "MCECal.xml")
            myDataSet.ReadXml(myFile)

            Dim myTable As DataTable = myDataSet.Tables("Cal_Values")
            Dim drsRowCount() As DataRow
            Dim myRow As DataRow
            myRow = myTable.NewRow
            drsRowCount = myTable.Select()
            Dim CurrentRows As Integer = drsRowCount.Length
            ' The index is the row count before the add: with 5 rows already stored, the new row
            ' gets index 5.
            myRow("index") = CurrentRows

            ' Date and Time of test record
            myRow("DATE_TIME") = Global.belmemex.util.General.convertTestDateTime(CStr(Now.ToUniversalTime), 0) 'UTC time
            ' CalValue needs at least 21 entries. Any failure here or in reading or writing is
            ' caught and reported, and then no row is saved.
            For N As Integer = 0 To 20
                myRow("Cal_Val_" & N) = CalValue(N)
            Next
            myTable.Rows.Add(myRow)
            ' WriteXml rewrites the complete file with all existing rows plus the new one.
            myDataSet.WriteXml(myFile)
        Catch ex As Exception
            Debug.DisplayError(ex, "An error occurred when saving the Cal values, therefore, the new calibration was not saved")
        End Try
    End Sub
#End Region

#Region "   FormatSystemErrorMessage   "
    ''' <summary>
    ''' Gets the system's text for a Win32 error code through a 999-character buffer pre-filled with
    ''' spaces, removes CR and LF characters, and keeps the text up to the first null character.
    ''' </summary>
    Private Shared Function FormatMessage(ByVal [error] As Integer) As String
        Dim Message As String

        Const FORMAT_MESSAGE_FROM_SYSTEM = &H1000&
        Dim StringLen As Integer

        Dim arguments As Integer

        Message = Space(999)

        ' A language ID of 0 lets the system choose the message language.
        StringLen = FormatMessageA(FORMAT_MESSAGE_FROM_SYSTEM, 0, [error], 0, Message, 999, _
        arguments)

        'remove cr characters
        Message = Replace(Replace(Message, Chr(13), ""), Chr(10), "")

        'remove trailing null
        FormatMessage = Message.Substring(0, Message.IndexOf(Chr(0)))

    End Function
#End Region

    ''' <summary>
    ''' Returns the Single's default text unchanged unless that text has an E exponent; otherwise it
    ''' builds a plain decimal string, taking the positive-exponent path or the negative-exponent
    ''' path below.
    ''' </summary>
    Public Shared Function ExponentToDecimal(ByVal Number As Single) As String
        Dim funcValue As String
        Dim exponent As Integer
        Dim WorkString As String
        Dim WorkNumber As Single
        Dim I As Integer
        Dim DigitPos As Integer
        Dim TokenPos As Integer
        WorkNumber = Number

        ' Implicit Single-to-String conversion, using the current culture; the E check is
        ' case-insensitive through ToUpper.
        funcValue = Number

        'no change is required if the string doesn't contain the "E" char
        If funcValue.ToUpper.IndexOf("E") = -1 Then
            ExponentToDecimal = funcValue
        Else
            ' The exponent comes from the text after the last E, converted implicitly to Integer:
            ' "1.5E-05" gives -5.
            exponent = funcValue.Substring(funcValue.ToUpper.LastIndexOf("E") + 1).Trim


            ' Each pass divides WorkNumber by 10 until its text has no E. The result is the text
            ' of the final WorkNumber followed by whatever funcValue collected during the passes.
            If exponent > 0 Then
                DigitPos = 0
                funcValue = ""
                WorkString = WorkNumber
                While WorkString.ToUpper.IndexOf("E") <> -1
                    TokenPos = WorkString.ToUpper.IndexOf("E")
                    WorkString = WorkString.Substring(0, WorkString.Length - 1 - TokenPos)
                    If (exponent + 2 <= WorkString.Length - 1) Then
                        funcValue = WorkString.Substring(WorkString.Length - 1 - DigitPos, 1)
                        DigitPos += 1
                    Else
                        funcValue &= "0"
                    End If
                    WorkNumber = WorkNumber / 10
                    WorkString = WorkNumber
                End While
                funcValue = CStr(WorkNumber) & funcValue
            Else
                ' For exponent -5 the loop runs I = 0 to 3, giving "0.0000" and scaling WorkNumber
                ' up by 10 four times. The digits after the point of the scaled value are then
                ' appended.
                exponent *= -1
                funcValue = "0."
                For I = 0 To exponent - 2
                    funcValue &= "0"
                    WorkNumber = WorkNumber * 10
                Next
                'Retain only digits to the right of the decimal
                Dim s As String = WorkNumber.ToString.Substring(WorkNumber.ToString.IndexOf(".") + 1)
                funcValue &= s
            End If
        End If

        ExponentToDecimal = funcValue

    End Function

#Region "   Public Methods   "

#Region "   Pause"
    ''' <summary>
    ''' Busy-waits for Msec milliseconds while pumping window messages with DoEvents, so event
    ''' handlers can run re-entrantly during the wait. DateAndTime.Timer counts seconds since
    ''' midnight and wraps to 0 at 86400.
    ''' </summary>
    Public Shared Sub pause(ByVal Msec As Integer)

        Dim StartTime As Single
        Dim StopTime As Single


        StartTime = DateAndTime.Timer
        StopTime = StartTime + Msec / 1000

        ' If the stop time passes midnight, the first loop waits for Timer to wrap below StartTime
        ' and the second waits for the remainder. For example, a start of 86399.5 with 1000 ms
        ' gives a stop of 86400.5, so it waits for the wrap and then until 0.5.
        If StopTime > 86400 Then
            Dim newStopTime As Single

            newStopTime = StopTime - 86400
            Do
                System.Windows.Forms.Application.DoEvents()         '   Release windows messages
            Loop Until DateAndTime.Timer < StartTime
            Do
                System.Windows.Forms.Application.DoEvents()         '   Release windows messages
            Loop Until DateAndTime.Timer >= newStopTime

        Else
            Do
                System.Windows.Forms.Application.DoEvents()         '   Release windows messages
            Loop Until DateAndTime.Timer >= StopTime
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Builds a fixed-point .NET format string, e.g. 2 gives "F2", which formats 3.14159 as "3.14".
    ''' </summary>
    Public Shared Function BuildDecimalFormatString(decimalPoints As Integer) As String
        Return String.Format("F{0}", decimalPoints)
    End Function

#End Region

    ''' <summary>
    ''' Returns how many seconds of TestLength fall after midnight when starting at CurrentTime
    ''' seconds since midnight. A length of 120 at 86350 gives 70; a negative result means the test
    ''' ends before midnight.
    ''' </summary>
    Public Shared Function AfterMidnight(ByVal TestLength As Single, ByVal CurrentTime As Double) As Double
        Dim after As Double

        after = TestLength - (86400 - CurrentTime)

        Return after
    End Function


    ''' <summary>
    ''' ui is late-bound, so activeselection.reportitems_dragdrop must exist at run time. The
    ''' dragged chart and a reference object carrying the chart and test identifiers are stored
    ''' there for the drag-and-drop operation.
    ''' </summary>
    Public Shared Sub SetUpForDragChart(ByRef ui As Object, ChartDragged As C1Chart, ChartID As String, asset_org_site As String, asset_UUID As String,
                                                   test_type_id As String, gmt_event As String, as_section_id As String)
        Dim ad As New Global.belmemex.util.methodInterfaceObjects.BelmemexRefType
        ad.ObjectID = ChartID
        ad.SiteID = asset_org_site
        ad.AssetUUID = asset_UUID
        ad.TestTypeID = test_type_id
        ad.GMTEvent = gmt_event
        ad.SectionID = as_section_id
        ui.activeselection.reportitems_dragdrop.chart = ChartDragged
        ui.activeselection.reportitems_dragdrop.dragitemslist = ad
    End Sub

    ''' <summary>
    ''' Checks the reading against the upper limit and then the lower limit from overrange_list for
    ''' class 1, the tech type and the mloc type. When a limit is reached, rawDataValue becomes that
    ''' row's plot_value; the display text, colour and over-range id come from that row, DataStatus
    ''' becomes 2, and the method returns. Otherwise DataStatus is 0 and the other ByRef values stay
    ''' as the caller passed them.
    ''' </summary>
    Public Shared Sub CheckForOverRange(ByRef displayText As String, ByRef displayColor As Integer, ByVal belmemexMlocTypeID As Integer, ByRef rawDataValue As Single,
                                        overRangeDataset As DataSet, Optional ByVal refValue As Object = Nothing,
                                        Optional ByVal belmemexTechTypeId As Integer = -1, Optional ByRef DataStatus As Integer = 1, Optional ByRef belmemex_mloc_over_id As Integer = -1)
        'defaults optional parameters
        If (belmemexTechTypeId = -1) Then belmemexTechTypeId = GetBelmemexTechTypeId.CurrentTester()

        ' set DataStatus to "invalid" by default to ensure DataStatus gets a value
        DataStatus = 1


        Dim upperLimit As Single
        Dim lowerLimit As Single
        Dim datapoints() As DataRow

        'Get the upper limit override value from the dataset
        ' Add test to apply ovveride for the right reference ie APPHI , NEM ...

        If (Not refValue Is Nothing) And (refValue <> 0) Then
            ' All filter values are quoted and concatenated, so they are compared as text; a
            ' refValue of Nothing or 0 drops the ref_value condition.
            datapoints = overRangeDataset.Tables("overrange_list").Select("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '" & belmemexTechTypeId & "' And belmemex_mloc_type_id = '" & belmemexMlocTypeID & "' And ref_value = '" & refValue & "'" & " And boundary = 'U'")
        Else
            datapoints = overRangeDataset.Tables("overrange_list").Select("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '" & belmemexTechTypeId & "' And belmemex_mloc_type_id = '" & belmemexMlocTypeID & "' And boundary = 'U'")
        End If

        ' Only the first matching row counts, and equality counts as over range: with ovr_value
        ' 100, a reading of 100 or 120 is replaced by plot_value.
        If datapoints.Length > 0 Then
            upperLimit = CSng(datapoints(0).Item("ovr_value"))
            'if the raw value is higher or equal to the upperlimit then assign it
            'the plot value of the upper limit
            If rawDataValue >= upperLimit Then
                'Make the raw value the upper limit
                rawDataValue = CSng(datapoints(0).Item("plot_value"))
                belmemex_mloc_over_id = CInt(datapoints(0).Item("belmemex_mloc_ovr_id"))
                DataStatus = 2
                displayText = CStr(datapoints(0).Item("display"))
                displayColor = Global.belmemex.util.General.convertRGBStringToInteger(CStr(datapoints(0).Item("display_color")))
                Exit Sub
            End If
        End If

        'Get the lower limit override value from the dataset
        If (Not refValue Is Nothing) And (refValue <> 0) Then
            datapoints = overRangeDataset.Tables("overrange_list").Select("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '" & belmemexTechTypeId & "' And belmemex_mloc_type_id = '" & belmemexMlocTypeID & "' And ref_value = '" & refValue & "'" & " And boundary = 'L'")
        Else
            datapoints = overRangeDataset.Tables("overrange_list").Select("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '" & belmemexTechTypeId & "' And belmemex_mloc_type_id = '" & belmemexMlocTypeID & "' And boundary = 'L'")
        End If

        ' Reached only when the upper check did not fire, so a reading that meets both limits is
        ' reported as over the upper one.
        If datapoints.Length > 0 Then
            lowerLimit = CSng(datapoints(0).Item("ovr_value"))
            'if the raw value is lower than (or equal to) the lower limit then assign it
            'the plot_value of the lower limit
            If rawDataValue <= lowerLimit Then
                'make the raw data value the lower limit
                rawDataValue = CSng(datapoints(0).Item("plot_value"))
                belmemex_mloc_over_id = CInt(datapoints(0).Item("belmemex_mloc_ovr_id"))
                DataStatus = 2
                displayText = CStr(datapoints(0).Item("display"))
                displayColor = Global.belmemex.util.General.convertRGBStringToInteger(CStr(datapoints(0).Item("display_color")))
                Exit Sub
            End If
        End If

        'no over-range value was found, so please put defaults in
        DataStatus = 0
        ' Reached only when neither limit applies; the trace shows the inputs, with displayText
        ' and displayColor still holding the caller's values.
        Debug.WriteLine("CheckForOverRange() -----------------------------")
        Debug.WriteLine(String.Format("    displayText: {0}", displayText))
        Debug.WriteLine(String.Format("    displayColor: {0}", displayColor))
        Debug.WriteLine(String.Format("    belmemexMlocTypeID: {0}", belmemexMlocTypeID))
        Debug.WriteLine(String.Format("    rawDataValue: {0}", rawDataValue))
        Debug.WriteLine(String.Format("    refValue: {0}", refValue))
        Debug.WriteLine(String.Format("    belmemexTechTypeId: {0}", belmemexTechTypeId))
        Debug.WriteLine(String.Format("    DataStatus: {0}", DataStatus))
        Debug.WriteLine(String.Format("    belmemex_mloc_over_id: {0}", belmemex_mloc_over_id))
        Debug.WriteLine("------------------ end --------------------------")
    End Sub

End Class
