' Provides shared helpers that a UI calls to do setup work. They swap child panels into the main
' form's PanelChild host, write license and feature keys through ClassStart, let the user pick and
' convert calibration files, run pjtConvert.exe to create or convert a database, rewrite the
' localserver and application sections of the recon config XML, and decode a server license key.
' Forms are handled late-bound as Object, so the main form must expose PanelChild and currentForm.
' A child form must expose PanelChild, MyParent and MainForm. Long-running helpers write progress
' to an optional Label and pump messages so it repaints while the UI thread is busy.
Imports System.IO
Imports belmemex.util


Public Class ClassEvents
    ''' <summary>
    ''' Returns to the previous screen by putting the parent form's PanelChild back into the host
    ''' panel and making the parent the current form. It relies on the links LoadNextForm stored, so
    ''' callers pass child.MyParent as parent_object.
    ''' </summary>
    Public Shared Sub Back(ByRef main_form As Object, ByRef parent_object As Object)
        Dim childForm = parent_object
        main_form.PanelChild.Controls.Clear()
        main_form.PanelChild.Controls.Add(childForm.PanelChild)
        main_form.currentForm = parent_object
    End Sub


    ''' <summary>
    ''' Shows child_form in the main form's host panel. It first records current_form and main_form
    ''' on the child so Back and later navigation can find them.
    ''' </summary>
    Public Shared Sub LoadNextForm(ByRef main_form As Object, ByRef current_form As Object, ByRef child_form As Object)
        ' These must be set before the panel swap so the child can step back even if showing it is
        ' its only action.
        child_form.MyParent = current_form
        child_form.MainForm = main_form

        Dim childForm
        childForm = child_form
        main_form.PanelChild.Controls.Clear()
        main_form.PanelChild.Controls.Add(childForm.PanelChild)
        main_form.currentForm = child_form
    End Sub

    ''' <summary>
    ''' Each key write makes a fresh ClassStart and returns its result unchanged, so no state is
    ''' kept between calls.
    ''' </summary>
    Public Shared Function WriteLicenseKey(License_key_val As String, company_name As String, license_key_info As KeyCommon.MCEGoldKeyInfo, default_password As String, Optional destination_path As String = Nothing, Optional sp_version As String = "", Optional local_connect_token As belmemex.util.ConnectionToken = Nothing) As Boolean
        Dim obj_class_start As New ClassStart
        Return obj_class_start.writeKeyInfoToDSS(License_key_val, company_name, license_key_info, default_password, destination_path, sp_version, local_connect_token)
    End Function
    Public Shared Function WriteFeaturesKey(License_key_val As String, Optional destination_path As String = Nothing) As Boolean
        Dim obj_class_start As New ClassStart
        Return obj_class_start.WriteFeaturesKey(License_key_val, destination_path)
    End Function

    ''' <summary>
    ''' Returns True only when a calibration file was selected. The textbox and status label change
    ''' only in that case, and any exception is reported as False with the UI left as it was.
    ''' </summary>
    Public Shared Function SetNewMCECalVal(ByRef mce_cal_loc_textbox As TextBox, ByRef label_obj As Label) As Boolean
        Try
            Dim new_cal_path As String = ""
            Dim cal_selected = ConvertCalFiles.SelectNewMCECal(new_cal_path)
            If cal_selected = True Then
                mce_cal_loc_textbox.Text = new_cal_path
                label_obj.Text = ""
            End If
            Return cal_selected
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same flow as SetNewMCECalVal, using the Emax selection routine instead.
    ''' </summary>
    Public Shared Function SetNewEmaxCalVal(ByRef emax_cal_loc_textbox As TextBox, ByRef label_obj As Label) As Boolean

        Try
            Dim new_cal_path As String = ""
            Dim cal_selected = ConvertCalFiles.SelectNewEmaxCal(new_cal_path)
            If cal_selected = True Then
                emax_cal_loc_textbox.Text = new_cal_path
                label_obj.Text = ""
            End If
            Return cal_selected
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function ConvertMCECal(ByVal recon_full_path As String,
                                         ByVal my_path As String,
                                         ByVal cal_file_path As String,
                                         Optional ByRef label_object As Label = Nothing) As Boolean
        Try
            Dim cal_converted As Boolean
            Dim return_message As String = ""
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("MCE calibration conversion started")
                ' DoEvents lets the label repaint before the blocking conversion call below
                ' occupies the UI thread.
                Application.DoEvents()
            End If
            ' The converter fills return_message, which is shown as-is whether the conversion
            ' succeeded or not.
            cal_converted = ConvertCalFiles.ConvertMCECal(recon_full_path, cal_file_path, return_message)
            If label_object IsNot Nothing Then
                label_object.Text = return_message
                Application.DoEvents()
            End If
            Return cal_converted

        Catch ex As Exception
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("Error in MCE calibration conversion")
                Application.DoEvents()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Mirrors ConvertMCECal for Emax calibration files, including the optional label updates and
    ''' the False result on exception.
    ''' </summary>
    Public Shared Function ConvertEmaxCal(ByVal recon_full_path As String,
                                          ByVal my_path As String,
                                          ByVal cal_file_path As String,
                                          Optional ByRef label_object As Label = Nothing) As Boolean
        Dim cal_converted As Boolean
        Dim return_message As String = ""
        Try
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("Emax calibration conversion started")
                Application.DoEvents()
            End If
            cal_converted = ConvertCalFiles.ConvertEMAXCal(recon_full_path, cal_file_path, return_message)
            If label_object IsNot Nothing Then
                label_object.Text = return_message
                Application.DoEvents()
            End If
            Return cal_converted
        Catch ex As Exception
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("Error in Emax calibration conversion")
                Application.DoEvents()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs pjtConvert.exe from pj_convert_folder_path with the Newdb verb and the quoted server
    ''' name and password. It waits for the process to finish before reporting completion.
    ''' </summary>
    Public Shared Function CreatNewDatabase(recon_full_path As String, pj_convert_folder_path As String, server_name As String, db_password As String,
                                          Optional ByRef label_object As Label = Nothing) As Boolean

        Try
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("Creating new database started")
                Application.DoEvents()
            End If
            Dim command_to_run As String
            Dim pjtconvert_path As String
            Dim pid_run As Integer
            pjtconvert_path = Path.Combine(pj_convert_folder_path, "pjtConvert.exe")
            ' The exe path is wrapped in plain quotes, while the arguments go through
            ' QuoteArgument so embedded quotes, spaces and trailing backslashes reach pjtConvert
            ' as single arguments.
            command_to_run = """" + pjtconvert_path + """" + " Newdb " + QuoteArgument(server_name) + " " + QuoteArgument(db_password)
            ' Wait=True blocks until pjtConvert exits. The result only reflects that launching and
            ' waiting did not throw, because the tool's exit code is not read.
            pid_run = Shell(command_to_run, AppWinStyle.NormalFocus, True)
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("Creating new database completed")
                Application.DoEvents()
            End If
            Return True
        Catch ex As Exception
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("Error creating new database")
                Application.DoEvents()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same launch-and-wait sequence as CreatNewDatabase, but with the WinvisConvertdb verb.
    ''' </summary>
    Public Shared Function ConvertWinVisDatabase(recon_full_path As String, pj_convert_folder_path As String, server_name As String, db_password As String,
                                          Optional ByRef label_object As Label = Nothing) As Boolean

        Try
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("Converting new database started")
                Application.DoEvents()
            End If
            Dim command_to_run As String
            Dim pjtconvert_path As String
            Dim pid_run As Integer
            pjtconvert_path = Path.Combine(pj_convert_folder_path, "pjtConvert.exe")
            command_to_run = """" + pjtconvert_path + """" + " WinvisConvertdb " + QuoteArgument(server_name) + " " + QuoteArgument(db_password)
            pid_run = Shell(command_to_run, AppWinStyle.NormalFocus, True)
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("Converting new database completed")
                Application.DoEvents()
            End If
            Return True
        Catch ex As Exception
            If label_object IsNot Nothing Then
                label_object.Text = MultiLang.Translate("Error converting new database")
                Application.DoEvents()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Quotes one argument using the Windows C runtime command-line parsing rules, so the child
    ''' process sees exactly the original string. Nothing becomes an empty quoted argument "".
    ''' </summary>
    Private Shared Function QuoteArgument(value As String) As String
        If value Is Nothing Then value = ""
        Dim result As New System.Text.StringBuilder("""")
        Dim backslashes As Integer = 0
        ' Backslashes are only counted here, since how many to emit depends on what follows them.
        ' Before a quote they are doubled plus one escape; before any other character they stay
        ' literal.
        For Each ch As Char In value
            If ch = "\"c Then
                backslashes += 1
            ElseIf ch = """"c Then
                ' For example, x\"y gives "x\\\"y": one pending backslash becomes three, and the
                ' last of them escapes the quote.
                result.Append("\"c, backslashes * 2 + 1)
                result.Append(ch)
                backslashes = 0
            Else
                result.Append("\"c, backslashes)
                result.Append(ch)
                backslashes = 0
            End If
        Next
        ' Trailing backslashes are doubled so they do not escape the closing quote. For example,
        ' C:\dir\ becomes "C:\dir\\".
        result.Append("\"c, backslashes * 2)
        result.Append(""""c)
        Return result.ToString()
    End Function


    ''' <summary>
    ''' Loads the config XML into a DataSet, makes sure a localserver table with the needed columns
    ''' and a first row exists, and fills it for the chosen mode. It then stores the mode in the
    ''' application table and writes the whole DataSet back to the same file. Any failure returns
    ''' False and leaves the file unwritten.
    ''' </summary>
    Public Shared Function UpdateReconCfg_local(recon_full_path As String, server_name As String, db_password As String, application_mode As AppMode) As Boolean

        Try
            Dim recon_cfg_ds As New DataSet("reconcfg")
            Dim recon_cfg_row As DataRow
            Dim recon_cfg_file_path As String
            Dim DB_PASSWROD_INPUT As Boolean = False
            Dim dc As DataColumn
            Dim dt As DataTable
            recon_cfg_file_path = recon_full_path
            ' Under VB string comparison Nothing equals "", so both a null and an empty password
            ' skip the userid and password columns.
            If Not db_password = "" Then DB_PASSWROD_INPUT = True
            recon_cfg_ds = General.getEncodedXMLFileWithUnknownEncoding(recon_cfg_file_path)

            ' Missing columns are added to an existing table, so older config files gain the new
            ' fields without losing their other data.
            If recon_cfg_ds.Tables.Contains("localserver") Then
                If Not recon_cfg_ds.Tables("localserver").Columns.Contains("alias") Then
                    dc = New DataColumn("alias")
                    recon_cfg_ds.Tables("localserver").Columns.Add(dc)
                End If
                If Not recon_cfg_ds.Tables("localserver").Columns.Contains("databasetype") Then
                    dc = New DataColumn("databasetype")
                    recon_cfg_ds.Tables("localserver").Columns.Add(dc)
                End If
                If Not recon_cfg_ds.Tables("localserver").Columns.Contains("server") Then
                    dc = New DataColumn("server")
                    recon_cfg_ds.Tables("localserver").Columns.Add(dc)
                End If
                If Not recon_cfg_ds.Tables("localserver").Columns.Contains("database") Then
                    dc = New DataColumn("database")
                    recon_cfg_ds.Tables("localserver").Columns.Add(dc)
                End If
                If DB_PASSWROD_INPUT = True Then
                    If Not recon_cfg_ds.Tables("localserver").Columns.Contains("userid") Then
                        dc = New DataColumn("userid")
                        recon_cfg_ds.Tables("localserver").Columns.Add(dc)
                    End If
                    If Not recon_cfg_ds.Tables("localserver").Columns.Contains("password") Then
                        dc = New DataColumn("password")
                        recon_cfg_ds.Tables("localserver").Columns.Add(dc)
                    End If
                End If
                ' An existing localserver table must already hold a row. If it has none, Rows(0)
                ' throws and the method returns False.
                recon_cfg_row = recon_cfg_ds.Tables("localserver").Rows(0)
            Else
                dt = New DataTable("localserver")
                dt.Columns.Add("alias")
                dt.Columns.Add("databasetype")
                dt.Columns.Add("server")
                dt.Columns.Add("database")
                If DB_PASSWROD_INPUT = True Then
                    dt.Columns.Add("userid")
                    dt.Columns.Add("password")
                End If
                recon_cfg_ds.Tables.Add(dt)
                ' A newly created table gets one empty row, so the assignments below always target
                ' row 0.
                recon_cfg_row = recon_cfg_ds.Tables("localserver").NewRow
                recon_cfg_ds.Tables("localserver").Rows.Add(recon_cfg_row)
            End If
            Select Case application_mode
                Case AppMode.Localdb
                    recon_cfg_row("alias") = "MCEGold_Local"
                    recon_cfg_row("database") = "MCEGold_Local"
                Case AppMode.FTdb
                    recon_cfg_row("alias") = "MCEGold_FT"
                    recon_cfg_row("database") = "MCEGold_FT"
                ' Cloud mode blanks alias and database but still sets the server and database type
                ' below.
                Case AppMode.Clouddb
                    recon_cfg_row("alias") = ""
                    recon_cfg_row("database") = ""
            End Select
            recon_cfg_row("databasetype") = "SQL"
            recon_cfg_row("server") = server_name
            If DB_PASSWROD_INPUT = True Then
                ' The login name is fixed. Only the password comes from the caller.
                recon_cfg_row("userid") = "sa"
                recon_cfg_row("password") = db_password
            End If
            Dim app_row As DataRow
            ' The application table must already be in the file. If it is missing,
            ' Tables("application") yields Nothing and the call fails with False.
            If recon_cfg_ds.Tables("application").Rows.Count > 0 Then
                recon_cfg_ds.Tables("application").Rows(0)("mode") = application_mode
            Else
                app_row = recon_cfg_ds.Tables("application").NewRow
                app_row("mode") = application_mode
                recon_cfg_ds.Tables("application").Rows.Add(app_row)
            End If
            ' The XML of the whole DataSet replaces the file, so sections this method did not
            ' touch are written back as loaded.
            General.WriteEncodedXMLFile(recon_cfg_ds.GetXml, recon_cfg_file_path)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Validates the key against the licensee name through ClassStart and unpacks the decoded
    ''' fields into the ByRef outputs as strings. On an invalid key or a conversion error it clears
    ''' the three outputs, shows a warning and returns False. A successful decode falls through to
    ''' the implicit default result.
    ''' </summary>
    Public Shared Function ValidateServerKey(license_key As String, licensee_name As String, ByRef num_of_seats As String, ByRef nom_of_sites As String, ByRef server_type_val As String) As Boolean
        Dim class_start_form As New ClassStart
        Dim product_type As UInt16
        Dim OEM_type As UInt16
        Dim sw_version As UInt16
        Dim num_units As UInt16
        Dim features As Byte
        Dim bit_array(7) As Boolean
        Dim sub_array(1) As Boolean
        Dim version As UInt16
        Dim gen_obj As New General
        ' ValidateKey fills OEM_type, sw_version, product_type and num_units via ByRef. The
        ' outputs below are taken from these fields in the order written, so num_of_seats comes
        ' from sw_version.
        If class_start_form.ValidateKey(license_key, licensee_name, OEM_type, sw_version, product_type, num_units) Then

            Try
                version = System.Convert.ToString(product_type)
                num_of_seats = System.Convert.ToString(sw_version)
                ' num_units packs two values: its low byte is the site count and its high byte is
                ' a feature bit field.
                nom_of_sites = System.Convert.ToString(class_start_form.LoByte(num_units))
                features = System.Convert.ToString(class_start_form.HiByte(num_units))

                class_start_form.ByteToBitArray(features, bit_array)

                ' Feature bits 6 and 7 form a two-bit server type code, which is read back as a
                ' number by BitArrayToByte.
                sub_array(0) = bit_array(6)
                sub_array(1) = bit_array(7)
                ' Only codes 0, 1 and 2 are mapped. Any other code leaves server_type_val as the
                ' caller passed it.
                Select Case class_start_form.BitArrayToByte(sub_array)
                    Case 0
                        server_type_val = "SQL Express"
                    Case 1
                        server_type_val = "Professional"
                    Case 2
                        server_type_val = "Enterprise"
                End Select
            Catch ex As Exception
                num_of_seats = ""
                nom_of_sites = ""
                server_type_val = ""
                MessageBox.Show(MultiLang.Translate("Invalid Server License Information"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End Try
        Else
            num_of_seats = ""
            nom_of_sites = ""
            server_type_val = ""
            MessageBox.Show(MultiLang.Translate("Invalid Server License Information"), MultiLang.Translate("MCEGold"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
    End Function


End Class
