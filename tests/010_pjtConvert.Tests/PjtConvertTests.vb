Imports System.Data.SqlClient
Imports SqlServerStandIn

''' <summary>
''' pjtConvert.exe (install/Utility/), the database creation tool Utility.exe starts as "pjtConvert.exe Newdb server
''' password": it stops without the licence file; behind the check Newdb makes the new database on the SQL Server
''' stand-in from the DataSync default database, with its enterprise, site and administrator rows.
''' </summary>
Public Class PjtConvertTests
    Implements IClassFixture(Of StandInFixture)

    ''' <summary>The installed program folders, in one place.</summary>
    Private Shared ReadOnly InstallFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(PjtConvertTests).Assembly.CodeBase).LocalPath), "..", "..", "..", "install"))

    Private ReadOnly _server As StandInFixture

    Public Sub New(ByVal server As StandInFixture)
        _server = server
    End Sub

    ''' <summary>An installation in a folder the test made: MCEGold\UI (no licence file), Utility with the tool, DataSync's default database.</summary>
    Private Shared Function Installation() As String
        Dim root = Path.Combine(Path.GetTempPath(), "pjtconvert-" & Guid.NewGuid.ToString("N"), "MCEGold")
        Directory.CreateDirectory(Path.Combine(root, "UI"))
        Directory.CreateDirectory(Path.Combine(root, "Utility", "Req"))
        Directory.CreateDirectory(Path.Combine(root, "DataSync", "db", "default"))
        For Each name In {"pjtConvert.exe", "belmemex.util.dll", Path.Combine("Req", "conv.xml")}
            File.Copy(Path.Combine(InstallFolder, "Utility", name), Path.Combine(root, "Utility", name))
        Next
        For Each name In {"default.mdf", "default.ldf"}
            File.Copy(Path.Combine(InstallFolder, "DataSync", "db", "default", name), Path.Combine(root, "DataSync", "db", "default", name))
        Next
        Return root
    End Function

    Private Function Scalar(ByVal sql As String) As Object
        Using c As New SqlConnection(_server.ConnectionString("MCEGold_Local")), command As New SqlCommand(sql, c)
            c.Open()
            Return command.ExecuteScalar()
        End Using
    End Function

    Private Function DatabaseExists() As Boolean
        Using c As New SqlConnection(_server.ConnectionString("master")), command As New SqlCommand("select count(*) from sys.databases where name = 'MCEGold_Local'", c)
            c.Open()
            Return CInt(command.ExecuteScalar()) > 0
        End Using
    End Function

    ''' <summary>Window titles on the X display the tests run on.</summary>
    Private Shared Function WindowTitles() As String
        Using xwininfo = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text = xwininfo.StandardOutput.ReadToEnd()
            xwininfo.WaitForExit()
            Return text
        End Using
    End Function

    <Fact>
    Public Sub StartedAsUtilityStartsItItStopsWithoutTheLicenceFile()
        Dim root = Installation()
        Dim arguments = """" & Path.Combine(root, "Utility", "pjtConvert.exe") & """ Newdb 127.0.0.1," & _server.Port & " " & StandInFixture.Password
        Using program = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False})
            Try
                Dim titles = ""
                Dim until = DateTime.Now.AddSeconds(60)
                Do Until titles.Contains("""MCEGold"":") OrElse program.HasExited OrElse DateTime.Now > until
                    Threading.Thread.Sleep(300)
                    titles = WindowTitles()
                Loop
                ' Its licence message (caption MCEGold) waits for the user; no site window, no database.
                Assert.Contains("""MCEGold"":", titles)
                Assert.DoesNotContain("Create New Database", titles)
                Assert.False(program.HasExited)
                Assert.False(DatabaseExists())
            Finally
                If Not program.HasExited Then program.Kill()
                program.WaitForExit()
                Directory.Delete(Path.GetDirectoryName(root), True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NewdbCreatesTheDatabaseWithItsEnterpriseSiteAndAdministrator()
        Dim root = Installation()
        ' The run behind the check starts from the copied Utility folder, with this test assembly and its libraries beside the tool.
        Dim here = Path.GetDirectoryName(New Uri(GetType(PjtConvertTests).Assembly.CodeBase).LocalPath)
        For Each file_path In Directory.GetFiles(here).Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe"))
            Dim target = Path.Combine(root, "Utility", Path.GetFileName(file_path))
            If Not File.Exists(target) Then File.Copy(file_path, target)
        Next
        Dim arguments = """" & Path.Combine(root, "Utility", "010_pjtConvert.Tests.exe") & """ 127.0.0.1," & _server.Port & " " & StandInFixture.Password & " ""North Plant"""
        Using program = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = program.StandardOutput.ReadToEndAsync()
            Dim ended = program.WaitForExit(120000)
            If Not ended Then program.Kill()
            Assert.True(ended, "the run did not end: " & output.Result)
            Assert.Equal("", output.Result.Trim())
        End Using

        ' Site code: the enterprise (77) and site (1234) numbers in hexadecimal, 8 digits each.
        Const site_code = "0000004D000004D2"
        Assert.Equal("Test Company", Scalar("select name from enterprise where enterprise_id = 77"))
        Assert.Equal("North Plant", Scalar("select user_tag_ident from site where site_code = '" & site_code & "'"))
        Assert.Equal(2, CInt(Scalar("select count(*) from site_database where db_site = '" & site_code & "'")))
        Assert.Equal(1, CInt(Scalar("select count(*) from segment_on_site where site_code = '" & site_code & "'")))
        Assert.Equal("ADMINISTRATOR", CStr(Scalar("select name from agent where agent_uuid in (select agent_uuid from agent_on_site where site_code = '" & site_code & "')")).ToUpper())
        Assert.Equal(1, CInt(Scalar("select count(*) from agent_on_site where site_code = '" & site_code & "'")))
        ' Its data file is the copy of the default database at the chosen location.
        Assert.True(File.Exists(Path.Combine(root, "Utility", "belmemex_db.mdf")))
        Directory.Delete(Path.GetDirectoryName(root), True)
    End Sub

    ''' <summary>A table of the WinVis database: columns "name" (text), "name:int" or "name:date", rows of values in order.</summary>
    Private Shared Sub AddTable(ByVal source As DataSet, ByVal name As String, ByVal columns As String, ParamArray rows()() As Object)
        Dim table = source.Tables.Add(name)
        For Each column In columns.Split(","c)
            Dim parts = column.Split(":"c)
            table.Columns.Add(parts(0), If(parts.Length = 1, GetType(String), If(parts(1) = "int", GetType(Integer), GetType(DateTime))))
        Next
        For Each row In rows
            table.Rows.Add(row)
        Next
    End Sub

    ''' <summary>
    ''' WinvisConvertdb behind the check: a WinVis database (the Access source, here the stand-in's file) with two motors is
    ''' chosen, the site window started; the conversion makes the new database and converts each motor to an asset.
    ''' </summary>
    <Fact>
    Public Sub WinvisConversionConvertsTheMotorsToAssets()
        Dim root = Installation()
        Dim here = Path.GetDirectoryName(New Uri(GetType(PjtConvertTests).Assembly.CodeBase).LocalPath)
        For Each file_path In Directory.GetFiles(here).Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe"))
            Dim target = Path.Combine(root, "Utility", Path.GetFileName(file_path))
            If Not File.Exists(target) Then File.Copy(file_path, target)
        Next
        Dim winvis As New DataSet("WinVis")
        AddTable(winvis, "machine", "KeyVal,mtrtype:int,vlt,Date:date,ManuID,DateMan:date,DateInst:date,manumodel,Tag,Desc,machserial,AssetID",
                 New Object() {"M-100", 3, "480", New DateTime(2004, 3, 1), DBNull.Value, DBNull.Value, DBNull.Value, "", "Cooling Pump", "Pump house", "", ""},
                 New Object() {"M-200", 3, "4160", New DateTime(2004, 5, 2), DBNull.Value, DBNull.Value, DBNull.Value, "", "Feed Fan", "", "", ""})
        AddTable(winvis, "Test Setup", "KeyVal,MtrSection:int,DefProbeSetting:int,Def TestLoc,DefCarrierFreq:int",
                 New Object() {"M-100", 51, 0, "1", 50}, New Object() {"M-200", 51, 0, "1", 60})
        ' A top folder (under the WinVis root, 1) with a sub-folder, a motor in each.
        AddTable(winvis, "Treefolder", "FoldNum:int,FoldName,foldParent:int,FoldPrev:int,FoldNext:int", New Object() {2, "Pump House", 1, 0, 0}, New Object() {3, "Line 1", 2, 0, 0})
        AddTable(winvis, "TreeMotor", "KeyVal,MotParent:int,CondCode:int,MotPrev,MotNext", New Object() {"M-100", 2, 0, "0", "0"}, New Object() {"M-200", 3, 0, "0", "0"})
        AddTable(winvis, "Test Info", "KeyVal,TestDateTime:date,MtrSection:int,Test Type:int")
        ' The conversion's own tables beside them: test locations (of the motor type's location 3, WinVis point 1), section
        ' mapping (none here), measurement locations made, the set-up points' WinVis columns.
        AddTable(winvis, "BelmeMex_test_loc_items", "Test_Loc_Item_ID:int,name,ordering_seq:int,Test_Loc_ID:int,wv_point", New Object() {7, "Motor terminals", 1, 3, "1"})
        AddTable(winvis, "ref_BelmeMex_ts_nc_type", "ts_nc_id:int,wv_ts_name,ts_point_name,ts_point_name_abbr,rstat_type_code:int", New Object() {19, "DefCarrierFreq", "Carrier Frequency", "CF", 1})
        AddTable(winvis, "ref_BelmeMex_ts_setup", "belmemex_as_type_id:int,belmemex_as_sect_id:int,ts_nc_id:int,test_type_id:int,ts_list_id:int,ts_id:int", New Object() {3, 6, 19, 13, 19, 31})
        AddTable(winvis, "conv_ref_Sections", "belmemex_as_type_id:int,belmemex_as_sect_id:int,wv_test_type:int,wv_section:int,test_type_id:int")
        AddTable(winvis, "conv_ref_mlocs", "keyval,AssetUUId,belmemex_mloc_id:int,meas_loc_id:int,section_id:int,ml_db_site,ml_db_id:int,ml_type_code:int,meas_loc_site")
        AddTable(winvis, "Notes", "KeyVal,Notes,Test Type")
        AddTable(winvis, "TestNotes", "KeyVal,MtrSection:int,Date:date,Subject,User,Test Type,Notes")
        Dim source = Path.Combine(root, "winvis.mdb")
        winvis.WriteXml(source, XmlWriteMode.WriteSchema)
        Dim arguments = """" & Path.Combine(root, "Utility", "010_pjtConvert.Tests.exe") & """ 127.0.0.1," & _server.Port & " " & StandInFixture.Password & " ""South Plant"" """ & source & """"
        Using program = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = program.StandardOutput.ReadToEndAsync()
            Dim ended = program.WaitForExit(180000)
            If Not ended Then program.Kill()
            Assert.True(ended, "the run did not end: " & output.Result)
            Dim log = String.Join(Environment.NewLine, Directory.GetFiles(Path.Combine(root, "Utility", "LOG")).Select(Function(f) File.ReadAllText(f)))
            Assert.True(output.Result.StartsWith("Conversion Complete: 2 Asset"), output.Result & log)
        End Using
        Assert.Equal("Cooling Pump|Feed Fan", String.Join("|", From r In Rows("select user_tag_ident from asset order by user_tag_ident") Select r(0)))
        ' Placed on the segments made from their WinVis folders: the top folder under the site's virtual segment, its sub-folder under it.
        Assert.Equal("Cooling Pump Pump House Virtual Segment|Feed Fan Line 1 Pump House", String.Join("|", From r In Rows("select a.user_tag_ident, s.name, p.name from asset a inner join asset_on_segment o on o.asset_UUID = a.UUID inner join segment s on s.segment_UUID = o.segment_uuid inner join segment_child c on c.child_segment_UUID = s.segment_UUID inner join segment p on p.segment_UUID = c.segment_UUID order by a.user_tag_ident") Select String.Join(" ", r)))
        ' Each motor's test location from its test set-up's point: the stator's MCE test at the location item of point 1.
        Assert.Equal("Cooling Pump 5 6 7|Feed Fan 5 6 7", String.Join("|", From r In Rows("select a.user_tag_ident, t.test_type_id, t.belmemex_as_sect_id, t.test_loc_item_id from ts_test_location t inner join asset a on a.UUID = t.asset_UUID order by a.user_tag_ident") Select String.Join(" ", r)))
        ' Each motor's set-up value from its WinVis test set-up, in a row of its own UUID.
        Assert.Equal("Cooling Pump 50|Feed Fan 60", String.Join("|", From r In Rows("select a.user_tag_ident, n.data_value from ts_asset_num_data n inner join asset a on a.UUID = n.asset_UUID where n.ts_id = 31 and n.UUID is not null order by a.user_tag_ident") Select String.Join(" ", r)))
        Directory.Delete(Path.GetDirectoryName(root), True)
    End Sub

    ''' <summary>
    ''' WinvisConvertdb behind the check with a motor's WinVis notes: a note saved without a subject is converted like any
    ''' other note, and so is the note that follows it.
    ''' </summary>
    <Fact>
    Public Sub WinvisConversionConvertsANoteWithoutSubjectAndTheNotesAfterIt()
        Dim root = Installation()
        Dim here = Path.GetDirectoryName(New Uri(GetType(PjtConvertTests).Assembly.CodeBase).LocalPath)
        For Each file_path In Directory.GetFiles(here).Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe"))
            Dim target = Path.Combine(root, "Utility", Path.GetFileName(file_path))
            If Not File.Exists(target) Then File.Copy(file_path, target)
        Next
        Dim winvis As New DataSet("WinVis")
        AddTable(winvis, "machine", "KeyVal,mtrtype:int,vlt,Date:date,ManuID,DateMan:date,DateInst:date,manumodel,Tag,Desc,machserial,AssetID",
                 New Object() {"M-100", 3, "480", New DateTime(2004, 3, 1), DBNull.Value, DBNull.Value, DBNull.Value, "", "Cooling Pump", "Pump house", "", ""})
        AddTable(winvis, "Test Setup", "KeyVal,MtrSection:int,DefProbeSetting:int,Def TestLoc,DefCarrierFreq:int", New Object() {"M-100", 51, 0, "1", 50})
        AddTable(winvis, "Treefolder", "FoldNum:int,FoldName,foldParent:int,FoldPrev:int,FoldNext:int", New Object() {2, "Pump House", 1, 0, 0})
        AddTable(winvis, "TreeMotor", "KeyVal,MotParent:int,CondCode:int,MotPrev,MotNext", New Object() {"M-100", 2, 0, "0", "0"})
        AddTable(winvis, "Test Info", "KeyVal,TestDateTime:date,MtrSection:int,Test Type:int")
        AddTable(winvis, "BelmeMex_test_loc_items", "Test_Loc_Item_ID:int,name,ordering_seq:int,Test_Loc_ID:int,wv_point", New Object() {7, "Motor terminals", 1, 3, "1"})
        AddTable(winvis, "ref_BelmeMex_ts_nc_type", "ts_nc_id:int,wv_ts_name,ts_point_name,ts_point_name_abbr,rstat_type_code:int", New Object() {19, "DefCarrierFreq", "Carrier Frequency", "CF", 1})
        AddTable(winvis, "ref_BelmeMex_ts_setup", "belmemex_as_type_id:int,belmemex_as_sect_id:int,ts_nc_id:int,test_type_id:int,ts_list_id:int,ts_id:int", New Object() {3, 6, 19, 13, 19, 31})
        AddTable(winvis, "conv_ref_Sections", "belmemex_as_type_id:int,belmemex_as_sect_id:int,wv_test_type:int,wv_section:int,test_type_id:int")
        AddTable(winvis, "conv_ref_mlocs", "keyval,AssetUUId,belmemex_mloc_id:int,meas_loc_id:int,section_id:int,ml_db_site,ml_db_id:int,ml_type_code:int,meas_loc_site")
        AddTable(winvis, "Notes", "KeyVal,Notes,Test Type")
        ' The user's notes on the motor: the first saved without a subject.
        AddTable(winvis, "TestNotes", "KeyVal,MtrSection:int,Date:date,Subject,User,Test Type,Notes",
                 New Object() {"M-100", 1, New DateTime(2004, 4, 1), DBNull.Value, "jsmith", "1", "Fan guard loose"},
                 New Object() {"M-100", 1, New DateTime(2004, 4, 2), "Bearing", "jsmith", "1", "Bearing noise at drive end"})
        Dim source = Path.Combine(root, "winvis.mdb")
        winvis.WriteXml(source, XmlWriteMode.WriteSchema)
        Dim arguments = """" & Path.Combine(root, "Utility", "010_pjtConvert.Tests.exe") & """ 127.0.0.1," & _server.Port & " " & StandInFixture.Password & " ""East Plant"" """ & source & """"
        Using program = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = program.StandardOutput.ReadToEndAsync()
            Dim ended = program.WaitForExit(180000)
            If Not ended Then program.Kill()
            Assert.True(ended, "the run did not end: " & output.Result)
            Assert.True(output.Result.StartsWith("Conversion Complete: 1 Asset"), output.Result)
        End Using
        Assert.Equal("Fan guard loose|Bearing noise at drive end", String.Join("|", From r In Rows("select m.data_value from messages m inner join asset_msgs l on l.msg_uuid = m.UUID inner join asset a on a.UUID = l.asset_uuid where a.user_tag_ident = 'Cooling Pump' order by m.gmt_created") Select Text.Encoding.ASCII.GetString(CType(r(0), Byte()))))
        DetachDatabase()
        Directory.Delete(Path.GetDirectoryName(root), True)
    End Sub

    ''' <summary>
    ''' WinvisConvertdb behind the check with the system's condition code notes on a motor: a note whose text starts with its
    ''' code keeps that code (Good, 0), and one with no code is unmatched (-1).
    ''' </summary>
    <Fact>
    Public Sub WinvisConversionKeepsTheConditionCodeOfTheSystemsNotes()
        Dim root = Installation()
        Dim here = Path.GetDirectoryName(New Uri(GetType(PjtConvertTests).Assembly.CodeBase).LocalPath)
        For Each file_path In Directory.GetFiles(here).Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe"))
            Dim target = Path.Combine(root, "Utility", Path.GetFileName(file_path))
            If Not File.Exists(target) Then File.Copy(file_path, target)
        Next
        Dim winvis As New DataSet("WinVis")
        AddTable(winvis, "machine", "KeyVal,mtrtype:int,vlt,Date:date,ManuID,DateMan:date,DateInst:date,manumodel,Tag,Desc,machserial,AssetID",
                 New Object() {"M-100", 3, "480", New DateTime(2004, 3, 1), DBNull.Value, DBNull.Value, DBNull.Value, "", "Cooling Pump", "Pump house", "", ""})
        AddTable(winvis, "Test Setup", "KeyVal,MtrSection:int,DefProbeSetting:int,Def TestLoc,DefCarrierFreq:int", New Object() {"M-100", 51, 0, "1", 50})
        AddTable(winvis, "Treefolder", "FoldNum:int,FoldName,foldParent:int,FoldPrev:int,FoldNext:int", New Object() {2, "Pump House", 1, 0, 0})
        AddTable(winvis, "TreeMotor", "KeyVal,MotParent:int,CondCode:int,MotPrev,MotNext", New Object() {"M-100", 2, 0, "0", "0"})
        AddTable(winvis, "Test Info", "KeyVal,TestDateTime:date,MtrSection:int,Test Type:int")
        AddTable(winvis, "BelmeMex_test_loc_items", "Test_Loc_Item_ID:int,name,ordering_seq:int,Test_Loc_ID:int,wv_point", New Object() {7, "Motor terminals", 1, 3, "1"})
        AddTable(winvis, "ref_BelmeMex_ts_nc_type", "ts_nc_id:int,wv_ts_name,ts_point_name,ts_point_name_abbr,rstat_type_code:int", New Object() {19, "DefCarrierFreq", "Carrier Frequency", "CF", 1})
        AddTable(winvis, "ref_BelmeMex_ts_setup", "belmemex_as_type_id:int,belmemex_as_sect_id:int,ts_nc_id:int,test_type_id:int,ts_list_id:int,ts_id:int", New Object() {3, 6, 19, 13, 19, 31})
        AddTable(winvis, "conv_ref_Sections", "belmemex_as_type_id:int,belmemex_as_sect_id:int,wv_test_type:int,wv_section:int,test_type_id:int")
        AddTable(winvis, "conv_ref_mlocs", "keyval,AssetUUId,belmemex_mloc_id:int,meas_loc_id:int,section_id:int,ml_db_site,ml_db_id:int,ml_type_code:int,meas_loc_site")
        AddTable(winvis, "Notes", "KeyVal,Notes,Test Type")
        AddTable(winvis, "TestNotes", "KeyVal,MtrSection:int,Date:date,Subject,User,Test Type,Notes",
                 New Object() {"M-100", 1, New DateTime(2004, 4, 1), "Condition Code Change", "System", "1", "Good"},
                 New Object() {"M-100", 1, New DateTime(2004, 4, 2), "Condition Code Change", "System", "1", "Checked"})
        Dim source = Path.Combine(root, "winvis.mdb")
        winvis.WriteXml(source, XmlWriteMode.WriteSchema)
        Dim arguments = """" & Path.Combine(root, "Utility", "010_pjtConvert.Tests.exe") & """ 127.0.0.1," & _server.Port & " " & StandInFixture.Password & " ""North Plant"" """ & source & """"
        Using program = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = program.StandardOutput.ReadToEndAsync()
            Dim ended = program.WaitForExit(180000)
            If Not ended Then program.Kill()
            Assert.True(ended, "the run did not end: " & output.Result)
            Assert.True(output.Result.StartsWith("Conversion Complete: 1 Asset"), output.Result)
        End Using
        Assert.Equal("0|-1", String.Join("|", From r In Rows("select n.data_value from msg_num_data n inner join messages m on m.UUID = n.UUID where n.belmemex_msg_nc_type_id = 3 order by m.gmt_created") Select CStr(r(0))))
        DetachDatabase()
        Directory.Delete(Path.GetDirectoryName(root), True)
    End Sub

    ''' <summary>
    ''' WinvisConvertdb behind the check with a motor whose WinVis test set-up has no phase configuration: its other set-up
    ''' values are converted all the same.
    ''' </summary>
    <Fact>
    Public Sub WinvisConversionConvertsTheSetUpOfAMotorWithoutPhaseConfiguration()
        Dim root = Installation()
        Dim here = Path.GetDirectoryName(New Uri(GetType(PjtConvertTests).Assembly.CodeBase).LocalPath)
        For Each file_path In Directory.GetFiles(here).Where(Function(f) f.EndsWith(".dll") OrElse f.EndsWith(".exe"))
            Dim target = Path.Combine(root, "Utility", Path.GetFileName(file_path))
            If Not File.Exists(target) Then File.Copy(file_path, target)
        Next
        Dim winvis As New DataSet("WinVis")
        AddTable(winvis, "machine", "KeyVal,mtrtype:int,vlt,Date:date,ManuID,DateMan:date,DateInst:date,manumodel,Tag,Desc,machserial,AssetID",
                 New Object() {"M-100", 3, "480", New DateTime(2004, 3, 1), DBNull.Value, DBNull.Value, DBNull.Value, "", "Cooling Pump", "Pump house", "", ""})
        AddTable(winvis, "Test Setup", "KeyVal,MtrSection:int,DefProbeSetting:int,Def TestLoc,DefPhaseConfiguration:int,DefCarrierFreq:int", New Object() {"M-100", 51, 0, "1", DBNull.Value, 50})
        AddTable(winvis, "Treefolder", "FoldNum:int,FoldName,foldParent:int,FoldPrev:int,FoldNext:int", New Object() {2, "Pump House", 1, 0, 0})
        AddTable(winvis, "TreeMotor", "KeyVal,MotParent:int,CondCode:int,MotPrev,MotNext", New Object() {"M-100", 2, 0, "0", "0"})
        AddTable(winvis, "Test Info", "KeyVal,TestDateTime:date,MtrSection:int,Test Type:int")
        AddTable(winvis, "BelmeMex_test_loc_items", "Test_Loc_Item_ID:int,name,ordering_seq:int,Test_Loc_ID:int,wv_point", New Object() {7, "Motor terminals", 1, 3, "1"})
        ' The MCE test's set-up points: the phase configuration, then the carrier frequency.
        AddTable(winvis, "ref_BelmeMex_ts_nc_type", "ts_nc_id:int,wv_ts_name,ts_point_name,ts_point_name_abbr,rstat_type_code:int",
                 New Object() {18, "DefPhaseConfiguration", "Phase Configuration", "PC", 1}, New Object() {19, "DefCarrierFreq", "Carrier Frequency", "CF", 1})
        AddTable(winvis, "ref_BelmeMex_ts_setup", "belmemex_as_type_id:int,belmemex_as_sect_id:int,ts_nc_id:int,test_type_id:int,ts_list_id:int,ts_id:int",
                 New Object() {3, 6, 18, 13, 18, 30}, New Object() {3, 6, 19, 13, 19, 31})
        AddTable(winvis, "conv_ref_Sections", "belmemex_as_type_id:int,belmemex_as_sect_id:int,wv_test_type:int,wv_section:int,test_type_id:int")
        AddTable(winvis, "conv_ref_mlocs", "keyval,AssetUUId,belmemex_mloc_id:int,meas_loc_id:int,section_id:int,ml_db_site,ml_db_id:int,ml_type_code:int,meas_loc_site")
        AddTable(winvis, "Notes", "KeyVal,Notes,Test Type")
        AddTable(winvis, "TestNotes", "KeyVal,MtrSection:int,Date:date,Subject,User,Test Type,Notes")
        Dim source = Path.Combine(root, "winvis.mdb")
        winvis.WriteXml(source, XmlWriteMode.WriteSchema)
        Dim arguments = """" & Path.Combine(root, "Utility", "010_pjtConvert.Tests.exe") & """ 127.0.0.1," & _server.Port & " " & StandInFixture.Password & " ""West Plant"" """ & source & """"
        Using program = Process.Start(New ProcessStartInfo("mono", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output = program.StandardOutput.ReadToEndAsync()
            Dim ended = program.WaitForExit(180000)
            If Not ended Then program.Kill()
            Assert.True(ended, "the run did not end: " & output.Result)
            Assert.True(output.Result.StartsWith("Conversion Complete: 1 Asset"), output.Result)
        End Using
        Assert.Equal("Cooling Pump 50", String.Join("|", From r In Rows("select a.user_tag_ident, n.data_value from ts_asset_num_data n inner join asset a on a.UUID = n.asset_UUID where n.ts_id = 31 and a.user_tag_ident = 'Cooling Pump'") Select String.Join(" ", r)))
        DetachDatabase()
        Directory.Delete(Path.GetDirectoryName(root), True)
    End Sub

    ''' <summary>Leaves the stand-in without the new database, as the licence test expects to find it.</summary>
    Private Sub DetachDatabase()
        SqlConnection.ClearAllPools()
        Using c As New SqlConnection(_server.ConnectionString("master")), command As New SqlCommand("EXEC sp_detach_db 'MCEGold_Local'", c)
            c.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Rows(ByVal sql As String) As List(Of Object())
        Dim found As New List(Of Object())
        Using c As New SqlConnection(_server.ConnectionString("MCEGold_Local")), command As New SqlCommand(sql, c)
            c.Open()
            Using reader = command.ExecuteReader()
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    reader.GetValues(values)
                    found.Add(values)
                End While
            End Using
        End Using
        Return found
    End Function
End Class
