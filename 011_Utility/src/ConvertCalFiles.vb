' Converts two kinds of calibration source into XML files under a recon folder: a space-delimited
' text file for MCE and an Access .mdb database for Emax. Each converter uses the given path if
' the file exists, otherwise asks the user with an OpenFileDialog, and returns False with a
' translated message when nothing is chosen. Source rows are copied into in-memory DataSet tables
' built by the AddTable helpers, timestamps are shifted from local time to UTC, and
' DataSet.WriteXml writes the result. Errors inside a converter are caught, shown in a MessageBox,
' and reported through the ByRef return_message and a False result.
Imports System.Windows.Forms

Public Class ConvertCalFiles
    ''' <summary>
    ''' Starting folder for every file dialog in this class; it is Public Shared and writable, so a
    ''' change affects all later dialogs.
    ''' </summary>
    Public Shared winVisnPath As String = "C:" & System.IO.Path.DirectorySeparatorChar & "Winvisn"
    ''' <summary>
    ''' Converts a MCECal.txt file into xml
    ''' </summary>
    ''' <param name="recon_file_path"></param>
    ''' <param name="cal_file_path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertMCECal(ByVal recon_file_path As String, ByVal cal_file_path As String, ByRef return_message As String) As Boolean
        ' Any exception below, such as a non-numeric tester id or a date line without "at", ends
        ' in the Catch and returns False.
        Try
            Dim cal_dataset As New DataSet("MCE_Cal")
            Dim file_path As String = cal_file_path
            Dim cal_file_location As String = ""
            Dim seach_file As Boolean = False
            Dim has_default As Boolean = False
            Dim has_test As Boolean = False
            ' Every MCE row goes into this one table, and row_counter supplies its Index column,
            ' so the Default row is always 0 and measured rows follow from 1 upward.
            Dim table_name As String = "Cal_Values"
            Dim row_counter As Integer = 0

            AddTableToMCEDataSet(cal_dataset, table_name)
            If IO.File.Exists(file_path) Then
                seach_file = True
                cal_file_location = file_path
            Else
                ' The dialog opens in winVisnPath with Calvalue.txt preselected; cancelling leaves
                ' seach_file False, which leads to the error return below.
                Dim findFile As New OpenFileDialog
                findFile.Filter = "Text File |*.txt"
                findFile.Title = "Select your Calvalue.txt File"
                findFile.InitialDirectory = winVisnPath
                findFile.FileName = "Calvalue.txt"
                If findFile.ShowDialog() = DialogResult.OK Then
                    seach_file = True
                    cal_file_location = findFile.FileName
                End If
            End If
            If seach_file Then
                ' Get the defalt row
                Dim sr As New System.IO.StreamReader(cal_file_location)
                Dim ln As String
                Dim work As String = ""
                Dim front As String
                ' First pass: only the first line whose leading token is DEFAULT is used, because
                ' has_default then blocks later DEFAULT lines.
                Do While sr.Peek() <> -1
                    ln = sr.ReadLine().Trim
                    ' GetFirstValue returns the leading space-delimited token and writes the
                    ' trimmed remainder into work, e.g. "DEFAULT 1.2 3.4" gives "DEFAULT" and "1.2
                    ' 3.4".
                    front = GetFirstValue(ln, work)
                    If front = "DEFAULT" And Not has_default Then
                        ' GetValuesInArray returns 21 slots matching Cal_Val_0 to Cal_Val_20; a
                        ' line with more than 21 values throws and the conversion fails.
                        Dim cal_values() As String = GetValuesInArray(work)
                        AddDataToMCEDataSet(cal_dataset, cal_values, table_name, row_counter, "Default", 0)
                        row_counter += 1
                        has_default = True
                    End If
                Loop
                If Not has_default Then
                    ' Built-in row of 21 values used when the file has no DEFAULT line, so the
                    ' output always starts with a Default row.
                    Dim cal_values() As String = {"1.2000", "0000000", "1.2000", "1.0000", "499.0", "30.10", "1.2000", "604.0", "1.2000", "1210.0", "1.2000", "978000", "1902.7", "500.0", "0.96000", "10000", "1220", "305", "10000", "1.000", "150000"}
                    AddDataToMCEDataSet(cal_dataset, cal_values, table_name, row_counter, "Default", 0)
                    row_counter += 1
                End If

                ' Second pass reopens the file from the start, since the first pass read it to the
                ' end.
                sr = New System.IO.StreamReader(cal_file_location)
                Do While sr.Peek() <> -1
                    ln = sr.ReadLine().Trim
                    front = GetFirstValue(ln, work)
                    ' A line beginning with "The" carries the timestamp; the line right after it
                    ' starts with the tester id, followed by the calibration values.
                    If front = "The" Then ' Gets AT inf
                        Dim date_time_str As String = GetMCECalDateTime(work)
                        ' Reads the paired values line; if the file ends here, ReadLine returns
                        ' Nothing and Trim throws into the Catch.
                        ln = sr.ReadLine.Trim
                        front = GetFirstValue(ln, work)
                        Dim cal_values() As String = GetValuesInArray(work)
                        ' CInt(front) turns the leading token of the values line into TesterID; a
                        ' non-numeric token throws.
                        AddDataToMCEDataSet(cal_dataset, cal_values, table_name, row_counter, date_time_str, CInt(front))
                        row_counter += 1
                    End If
                Loop
            Else
                return_message = belmemex.util.MultiLang.Translate("Error finding MCE calibration file")
                Return False
            End If
            ' Writes recon_file_path\Mce\Req\MCECal.xml; WriteXml does not create missing folders,
            ' so a missing folder throws and ends in the Catch.
            cal_dataset.WriteXml(System.IO.Path.Combine(recon_file_path, "Mce", "Req", "MCECal.xml"))
            return_message = belmemex.util.MultiLang.Translate("MCE calibration conversion completed")
        Catch ex As Exception
            return_message = belmemex.util.MultiLang.Translate("Error converting MCE calibration")
            ' The user sees the raw exception text, while return_message only gets a translated
            ' generic message.
            MessageBox.Show(ex.Message, belmemex.util.MultiLang.Translate("Error converting MCE cal"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Converts the calvalue.txt file to cal_file_path + Emax/EmaxCal.xml
    ''' </summary>
    ''' <param name="recon_file_path">path for recon file</param>
    ''' <param name="cal_file_path">path for the emaxcal.mdb file</param>
    ''' <param name="return_message">translated message for process</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertEMAXCal(ByVal recon_file_path As String, ByVal cal_file_path As String, ByRef return_message As String) As Boolean
        Try
            Dim cal_dataset As New DataSet("Emax_Cal")
            Dim cal_file_location As String = ""
            Dim file_path As String = cal_file_path
            Dim seach_file As Boolean = False
            ' Current and power tables carry probe index and name columns; Voltage_Cal is built
            ' without them, so the voltage loop must not set those columns.
            AddTableToEmaxDataSet(cal_dataset, "Current_Cal")
            AddTableToEmaxDataSet(cal_dataset, "Power_Cal")
            AddTableToEmaxDataSet(cal_dataset, "Voltage_Cal", False)

            ' Same lookup as the MCE converter, but the dialog filters for .mdb files.
            If IO.File.Exists(file_path) Then
                seach_file = True
                cal_file_location = file_path
            Else
                Dim findFile As New OpenFileDialog
                findFile.Filter = "Cal File |*.mdb"
                findFile.Title = "Select your EmaxCal.mdb File"
                findFile.InitialDirectory = winVisnPath
                findFile.FileName = "EmaxCal.mdb"
                If findFile.ShowDialog() = DialogResult.OK Then
                    cal_file_location = findFile.FileName
                    seach_file = True
                End If
            End If

            If seach_file Then

                Dim strProviderName As String
                ' Builds a Jet 4.0 OLE DB connection string pointing at the chosen .mdb file.
                Dim conn_builder As New System.Data.OleDb.OleDbConnectionStringBuilder()
                conn_builder.Provider = "Microsoft.Jet.OLEDB.4.0"
                conn_builder.DataSource = cal_file_location
                strProviderName = conn_builder.ConnectionString

                Dim myconnection As New System.Data.OleDb.OleDbConnection()
                myconnection.ConnectionString = strProviderName
                myconnection.Open()

                Dim str_sql As String = "Select * from [tbl_current_cal]"

                Dim myCommand As New System.Data.OleDb.OleDbDataAdapter(str_sql, myconnection)
                Dim ds_current_cal As New DataSet
                ' Because myconnection is already open, Fill uses it and leaves it open for the
                ' next two queries; every row of tbl_current_cal is read.
                myCommand.Fill(ds_current_cal, "tbl_current_cal")
                Dim dr_current_cal_row As DataRow
                Dim tmp_datarow As DataRow

                For Each dr_current_cal_row In ds_current_cal.Tables("tbl_current_cal").Rows
                    tmp_datarow = cal_dataset.Tables("Current_Cal").NewRow
                    tmp_datarow("INT_PROBE_INDEX") = dr_current_cal_row("INT_PROBE_INDEX")
                    ' Source timestamps are treated as local time and rewritten as UTC strings by
                    ' ESTtoGMTEmax; CDate throws on a null DAT_DATE_TIME.
                    tmp_datarow("DAT_DATE_TIME") = ESTtoGMTEmax(CDate(dr_current_cal_row("DAT_DATE_TIME")))
                    tmp_datarow("TXT_PROBE_NAME") = dr_current_cal_row("TXT_PROBE_NAME")
                    ' The three coefficients go through MultiLang.ParseNumberToString before
                    ' landing in the string columns.
                    tmp_datarow("SGL_CAL_A") = belmemex.util.MultiLang.ParseNumberToString(dr_current_cal_row("SGL_CAL_A"))
                    tmp_datarow("SGL_CAL_B") = belmemex.util.MultiLang.ParseNumberToString(dr_current_cal_row("SGL_CAL_B"))
                    tmp_datarow("SGL_CAL_C") = belmemex.util.MultiLang.ParseNumberToString(dr_current_cal_row("SGL_CAL_C"))
                    cal_dataset.Tables("Current_Cal").Rows.Add(tmp_datarow)
                Next
                str_sql = "Select * from [tbl_power_cal]"

                myCommand = New System.Data.OleDb.OleDbDataAdapter(str_sql, myconnection)
                Dim ds_power_cal As New DataSet
                myCommand.Fill(ds_power_cal, "tbl_power_cal")
                Dim dr_power_cal_row As DataRow

                ' Power rows are copied field for field exactly like current rows.
                For Each dr_power_cal_row In ds_power_cal.Tables("tbl_power_cal").Rows
                    tmp_datarow = cal_dataset.Tables("Power_Cal").NewRow
                    tmp_datarow("INT_PROBE_INDEX") = dr_power_cal_row("INT_PROBE_INDEX")
                    tmp_datarow("DAT_DATE_TIME") = ESTtoGMTEmax(CDate(dr_power_cal_row("DAT_DATE_TIME")))
                    tmp_datarow("TXT_PROBE_NAME") = dr_power_cal_row("TXT_PROBE_NAME")
                    tmp_datarow("SGL_CAL_A") = belmemex.util.MultiLang.ParseNumberToString(dr_power_cal_row("SGL_CAL_A"))
                    tmp_datarow("SGL_CAL_B") = belmemex.util.MultiLang.ParseNumberToString(dr_power_cal_row("SGL_CAL_B"))
                    tmp_datarow("SGL_CAL_C") = belmemex.util.MultiLang.ParseNumberToString(dr_power_cal_row("SGL_CAL_C"))
                    cal_dataset.Tables("Power_Cal").Rows.Add(tmp_datarow)
                Next
                str_sql = "Select * from [tbl_voltage_cal]"

                myCommand = New System.Data.OleDb.OleDbDataAdapter(str_sql, myconnection)
                Dim ds_volt_cal As New DataSet
                myCommand.Fill(ds_volt_cal, "tbl_voltage_cal")
                Dim dr_volt_cal_row As DataRow

                ' Voltage rows have no probe fields, only the timestamp and the three
                ' coefficients.
                For Each dr_volt_cal_row In ds_volt_cal.Tables("tbl_voltage_cal").Rows
                    tmp_datarow = cal_dataset.Tables("Voltage_Cal").NewRow
                    tmp_datarow("DAT_DATE_TIME") = ESTtoGMTEmax(CDate(dr_volt_cal_row("DAT_DATE_TIME")))
                    tmp_datarow("SGL_CAL_A") = belmemex.util.MultiLang.ParseNumberToString(dr_volt_cal_row("SGL_CAL_A"))
                    tmp_datarow("SGL_CAL_B") = belmemex.util.MultiLang.ParseNumberToString(dr_volt_cal_row("SGL_CAL_B"))
                    tmp_datarow("SGL_CAL_C") = belmemex.util.MultiLang.ParseNumberToString(dr_volt_cal_row("SGL_CAL_C"))
                    cal_dataset.Tables("Voltage_Cal").Rows.Add(tmp_datarow)
                Next
                ' Replaces cal_dataset with a copy that also holds the DC_Offset table; if that
                ' step fails, the original dataset comes back unchanged.
                cal_dataset = AddDCEmaxCalVals(cal_dataset)
            Else
                return_message = belmemex.util.MultiLang.Translate("Error finding Emax calibration file")
                Return False
            End If
            ' Output goes to recon_file_path\Emax\EmaxCal.xml.
            cal_dataset.WriteXml(System.IO.Path.Combine(recon_file_path, "Emax" & System.IO.Path.DirectorySeparatorChar & "EmaxCal.xml"))
            return_message = belmemex.util.MultiLang.Translate("Emax calibration conversion completed")
        Catch ex As Exception
            return_message = belmemex.util.MultiLang.Translate("Error converting Emax calibration")
            MessageBox.Show(ex.Message, belmemex.util.MultiLang.Translate("Error converting Emax cal"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Returns a copy of output_dataset with an added DC_Offset table holding one fixed row: a
    ''' constant timestamp string and the integers 275 and 350, which are stored as text because the
    ''' columns are String. Working on a copy means a failure part-way leaves the caller's dataset
    ''' untouched, since the Catch returns the original.
    ''' </summary>
    Private Shared Function AddDCEmaxCalVals(ByVal output_dataset As DataSet) As DataSet
        Try
            Dim tmp_dataset As DataSet = output_dataset.Copy
            Dim tmp_datarow As DataRow

            Dim table_name As String = "DC_Offset"
            Dim new_dt As DataTable = New DataTable(table_name)
            new_dt.Columns.Add("DAT_DATE_TIME", GetType(String))
            new_dt.Columns.Add("Current", GetType(String))
            new_dt.Columns.Add("Voltage", GetType(String))
            tmp_dataset.Tables.Add(new_dt)

            tmp_datarow = tmp_dataset.Tables("DC_Offset").NewRow
            tmp_datarow("DAT_DATE_TIME") = "1899-12-30T12:10:00.0000000-05:00"
            tmp_datarow("Current") = 275
            tmp_datarow("Voltage") = 350
            tmp_dataset.Tables("DC_Offset").Rows.Add(tmp_datarow)
            Return tmp_dataset
        Catch ex As Exception
            Return output_dataset
        End Try
    End Function

    ''' <summary>
    ''' Returns False both for a missing file and for any exception raised while checking.
    ''' </summary>
    Public Shared Function DoesFileExist(ByVal file_location As String) As Boolean
        Try
            Return IO.File.Exists(file_location)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Lets the user pick a new Calvalue.txt; return_location is only written when the dialog is
    ''' confirmed, otherwise it keeps the caller's value and False is returned.
    ''' </summary>
    Public Shared Function SelectNewMCECal(ByRef return_location As String) As Boolean
        Dim return_val As Boolean
        Dim findFile As New OpenFileDialog
        Try
            return_val = False
            findFile.Filter = "Text File |*.txt"
            findFile.Title = "Select your Calvalue.txt File"
            findFile.InitialDirectory = winVisnPath
            findFile.FileName = "Calvalue.txt"
            If findFile.ShowDialog() = DialogResult.OK Then
                return_location = findFile.FileName()
                return_val = True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return return_val
    End Function
    ''' <summary>
    ''' Same as SelectNewMCECal, but for an EmaxCal.mdb file.
    ''' </summary>
    Public Shared Function SelectNewEmaxCal(ByRef return_location As String) As Boolean
        Dim return_val As Boolean
        Dim findFile As New OpenFileDialog
        Try
            return_val = False
            findFile.Filter = "Cal File |*.mdb"
            findFile.Title = "Select your EmaxCal.mdb File"
            findFile.InitialDirectory = winVisnPath
            findFile.FileName = "EmaxCal.mdb"
            If findFile.ShowDialog() = DialogResult.OK Then
                return_location = findFile.FileName()
                return_val = True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return return_val
    End Function
    ''' <summary>
    ''' Converts a DateTime to UTC using the machine's current time zone, whatever it is, and
    ''' formats it as "yyyy-MM-dd HH:mm:ss" with no zone marker; used for MCE timestamps.
    ''' </summary>
    Private Shared Function ESTtoGMT(ByVal incoming_date As DateTime) As String
        Dim tzone As TimeZone
        ' Convert to GMT
        tzone = TimeZone.CurrentTimeZone
        incoming_date = tzone.ToUniversalTime(incoming_date)
        Return incoming_date.ToString("yyyy-MM-dd HH:mm:ss")
    End Function
    ''' <summary>
    ''' Same UTC conversion as ESTtoGMT, but in the sortable "s" pattern with a literal ".0000000"
    ''' appended, giving "yyyy-MM-ddTHH:mm:ss.0000000" for Emax rows.
    ''' </summary>
    Private Shared Function ESTtoGMTEmax(ByVal incoming_date As DateTime) As String
        Dim tzone As TimeZone
        ' Convert to GMT
        tzone = TimeZone.CurrentTimeZone
        incoming_date = tzone.ToUniversalTime(incoming_date)
        Return incoming_date.ToString("s") + ".0000000"
    End Function

    ''' <summary>
    ''' Parses the remainder of a "The ..." line: tokens are dropped up to and including "at", the
    ''' next token is the time, one token is skipped, and the following token is the date.
    ''' </summary>
    Private Shared Function GetMCECalDateTime(ByVal input_string As String) As String
        Dim work_string As String = ""
        Dim test_string As String = input_string
        Dim date_string As String
        Dim time_string As String
        ' Stops once "at" has been consumed or the text runs out; if "at" is missing, the time and
        ' date come out empty and the index lookups below throw.
        While Not work_string = "at" And test_string <> ""
            work_string = GetFirstValue(test_string, test_string)
        End While
        time_string = GetFirstValue(test_string, test_string)
        work_string = GetFirstValue(test_string, test_string)
        date_string = GetFirstValue(test_string, test_string)
        ' Date parts are read as month-day-year and time parts as hours:minutes:seconds, e.g. a
        ' time token 14:05:30 gives hour 14, minute 5, second 30.
        Dim date_vals As String() = date_string.Split("-"c)
        Dim time_vals As String() = time_string.Split(":"c)
        Dim date_time As DateTime = New DateTime(CInt(date_vals(2)), CInt(date_vals(0)), CInt(date_vals(1)), CInt(time_vals(0)), CInt(time_vals(1)), CInt(time_vals(2)))
        Return ESTtoGMT(date_time)
    End Function
    ''' <summary>
    ''' Fills one Cal_Values row: Index, TesterID and DATE_TIME go in columns 0 to 2, then value ii
    ''' goes in column ii + 3, so value 0 lands in Cal_Val_0 and value 20 in Cal_Val_20.
    ''' </summary>
    Private Shared Sub AddDataToMCEDataSet(ByRef mce_dataset As DataSet, ByVal incoming_values As String(), ByVal table_name As String, ByVal incoming_index As Integer, ByVal date_time_string As String, ByVal tester_id As Integer)
        Dim mc_eval_datarow As DataRow
        mc_eval_datarow = mce_dataset.Tables(table_name).NewRow
        mc_eval_datarow(0) = incoming_index
        mc_eval_datarow(1) = tester_id
        mc_eval_datarow(2) = date_time_string

        For ii As Integer = 0 To incoming_values.Length - 1
            mc_eval_datarow(ii + 3) = incoming_values(ii)
        Next
        mce_dataset.Tables(table_name).Rows.Add(mc_eval_datarow)
    End Sub
    ''' <summary>
    ''' Creates the 24-column MCE table; columns added without a type default to String, so every
    ''' value is kept as text.
    ''' </summary>
    Private Shared Sub AddTableToMCEDataSet(ByRef incoming_dataset As DataSet, ByVal table_name As String)
        Dim new_dt As DataTable = New DataTable(table_name)
        new_dt.Columns.Add("Index")
        new_dt.Columns.Add("TesterID")
        new_dt.Columns.Add("DATE_TIME")
        new_dt.Columns.Add("Cal_Val_0")
        new_dt.Columns.Add("Cal_Val_1")
        new_dt.Columns.Add("Cal_Val_2")
        new_dt.Columns.Add("Cal_Val_3")
        new_dt.Columns.Add("Cal_Val_4")
        new_dt.Columns.Add("Cal_Val_5")
        new_dt.Columns.Add("Cal_Val_6")
        new_dt.Columns.Add("Cal_Val_7")
        new_dt.Columns.Add("Cal_Val_8")
        new_dt.Columns.Add("Cal_Val_9")
        new_dt.Columns.Add("Cal_Val_10")
        new_dt.Columns.Add("Cal_Val_11")
        new_dt.Columns.Add("Cal_Val_12")
        new_dt.Columns.Add("Cal_Val_13")
        new_dt.Columns.Add("Cal_Val_14")
        new_dt.Columns.Add("Cal_Val_15")
        new_dt.Columns.Add("Cal_Val_16")
        new_dt.Columns.Add("Cal_Val_17")
        new_dt.Columns.Add("Cal_Val_18")
        new_dt.Columns.Add("Cal_Val_19")
        new_dt.Columns.Add("Cal_Val_20")
        incoming_dataset.Tables.Add(new_dt)
    End Sub
    ''' <summary>
    ''' Creates an Emax table of untyped (String) columns; has_probes False leaves out
    ''' INT_PROBE_INDEX and TXT_PROBE_NAME, as the voltage table needs.
    ''' </summary>
    Private Shared Sub AddTableToEmaxDataSet(ByRef incoming_dataset As DataSet, ByVal table_name As String, Optional ByVal has_probes As Boolean = True)
        Dim new_dt As DataTable = New DataTable(table_name)

        If has_probes Then new_dt.Columns.Add("INT_PROBE_INDEX")
        new_dt.Columns.Add("DAT_DATE_TIME")
        If has_probes Then new_dt.Columns.Add("TXT_PROBE_NAME")
        new_dt.Columns.Add("SGL_CAL_A")
        new_dt.Columns.Add("SGL_CAL_B")
        new_dt.Columns.Add("SGL_CAL_C")
        incoming_dataset.Tables.Add(new_dt)
    End Sub

    ''' <summary>
    ''' Returns the trimmed text before the first splitter_val (a space by default) and puts the
    ''' trimmed rest into rest_of_string; with no splitter, the whole string is returned and the
    ''' rest is empty. Because the rest is trimmed, runs of spaces act as one separator: "a   b"
    ''' gives "a" and "b".
    ''' </summary>
    Private Shared Function GetFirstValue(ByVal incoming_string As String, Optional ByRef rest_of_string As String = "", Optional ByVal splitter_val As String = " ") As String
        Dim ret_val As String
        Dim index As Integer
        index = incoming_string.IndexOf(splitter_val)
        If incoming_string = "" Or index < 0 Then
            rest_of_string = ""
            ret_val = incoming_string
        Else
            ret_val = incoming_string.Substring(0, index).Trim()
            rest_of_string = incoming_string.Substring(index + splitter_val.Length).Trim()
        End If
        Return ret_val
    End Function
    ''' <summary>
    ''' Builds an array of Num_of_vals + 1 slots (21 by default, indexes 0 to 20); unused slots stay
    ''' Nothing, and more tokens than slots throw IndexOutOfRangeException.
    ''' </summary>
    Private Shared Function GetValuesInArray(ByVal incoming_string As String, Optional ByVal Num_of_vals As Integer = 20) As String()
        Dim string_array(Num_of_vals) As String
        Dim current_index As Integer = 0
        Dim work_string As String = incoming_string
        While Not work_string = ""
            string_array(current_index) = GetFirstValue(work_string, work_string)
            current_index += 1
        End While
        Return string_array
    End Function
End Class
