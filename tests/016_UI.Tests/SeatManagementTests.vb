' Tests the seat check of a network login against a data-layer double that answers the server
' calls: the licence count comes from Licensed, the taken seats from the Seats table, and every
' row the check creates is kept in Created. A test adds rows to Seats between calls to
' SeatManagement.GetSeatConnectionToken, so each call sees the seats taken so far. A second test
' runs a real sign-in, File > Exit and a second sign-in against a login database. A last test
' checks which application modes take a seat.
Imports UI.belmemex.ui

''' <summary>
''' The seat check of a network login (SeatManagement.GetSeatConnectionToken). The data layer is a
''' double answering the calls the check makes: the server's db_info (table seats, licensed) and
''' the seat rows (agent info list, rows of site 0 are taken seats).
''' </summary>
Public Class SeatManagementTests

    ''' <summary>
    ''' State shared between a test and the SeatManagement under test: the test sets Licensed and
    ''' adds seat rows, and the check reads them on each call.
    ''' </summary>
    Public Class DataLayerDouble
        Public Licensed As Integer
        Public Seats As New DataTable("q_belmemex_agent_info_list")
        Public Created As New List(Of DataRow)

        Public Sub New()
            For Each column In {"agent_uuid", "instance", "site_code", "gmt_logon", "logon_mode", "gmt_seat_expire", "gmt_last_updated", "rstat_type_code"}
                Seats.Columns.Add(column)
            Next
        End Sub

        Public Function getDBInfo() As DataSet
            Dim info As New DataSet
            info.Tables.Add("db_info").Columns.Add("data_value")
            ' The licence count travels as an XML document in the data_value of one row; with
            ' Licensed = 1 it reads <licensed>1</licensed>.
            info.Tables(0).Rows.Add($"<db_info><seats><licensed>{Licensed}</licensed></seats></db_info>")
            Return info
        End Function

        Public Function getAgentInfoList() As DataSet
            Dim list As New DataSet
            ' A copy, so the check gets a snapshot, while rows the test adds to Seats later show
            ' up on the next call.
            list.Tables.Add(Seats.Copy())
            Return list
        End Function

        Public Function getDBServerTimeAsString() As String
            ' A fixed server time keeps the logon and expiry values the check writes the same from
            ' run to run.
            Return "2024-01-01 10:00:00"
        End Function

        Public Function getAgentInfoTemplate() As DataSet
            Dim template As New DataSet
            ' Clone copies the columns but no rows, so the template starts empty under the temp
            ' table's name.
            Dim table = Seats.Clone()
            table.TableName = "q_belmemex_agent_info_tmp"
            template.Tables.Add(table)
            Return template
        End Function

        Public Function createAgentInfo(agent_info As DataSet, site As String) As Boolean
            ' Every row handed over is recorded, so a test can see which agent was given a seat,
            ' and creation always reports success.
            Created.AddRange(agent_info.Tables(0).Rows.Cast(Of DataRow))
            Return True
        End Function

        Public Function editAgentInfo(agent_info As DataSet, site As String) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Each call writes to a new folder named by a fresh GUID, so the session tokens of separate
    ''' logins never share one mcegold.dbc.
    ''' </summary>
    Private Shared Function DbcFileWithSession(session As String) As DBCFile
        Dim folder = Path.Combine(Path.GetTempPath(), "mcegold-seat-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Global.belmemex.util.General.WriteUnicodeEncodedXmlFile($"<dbc><application><LogonToken>{session}</LogonToken></application></dbc>", Path.Combine(folder, "mcegold.dbc"))
        Return New DBCFile(folder)
    End Function

    <Fact>
    Public Sub SeatIsGiven_WhileLicensedSeatsAreFree_AndRefusedWhenAllAreTaken()
        Dim data As New DataLayerDouble With {.Licensed = 1}
        Dim seats As New SeatManagement(data)
        Dim status As Boolean

        ' One seat is licensed and no seat row exists yet, so the first agent gets a seat, a
        ' non-empty session and one created row.
        Dim session = seats.GetSeatConnectionToken(DbcFileWithSession("0"), Global.belmemex.util.AppMode.NetworkDesktop, "S1", "agent-a", status, "S1")
        Assert.True(status)
        Assert.NotEqual("", session)
        Assert.Equal("agent-a", data.Created.Single()("agent_uuid"))

        ' The one licensed seat is now taken (a row of site 0): a second agent is refused with a message.
        data.Seats.Rows.Add("agent-a", session, "0", "", "4", "", "", "1")
        Dim refused As String = Nothing
        ' Every message box is answered OK and its text collected, so the refusal is counted
        ' without a person at the screen.
        Dim shown = MessageBoxAnswerer.Run(Sub() refused = seats.GetSeatConnectionToken(DbcFileWithSession("0"), Global.belmemex.util.AppMode.NetworkDesktop, "S1", "agent-b", status, "S1"),
                                           Function(caption, text) DialogResult.OK)
        Assert.False(status)
        Assert.Equal("", refused)
        Assert.Single(shown)

        ' The agent holding the seat with its session renews it and keeps the session.
        Assert.Equal(session, seats.GetSeatConnectionToken(DbcFileWithSession(session), Global.belmemex.util.AppMode.NetworkDesktop, "S1", "agent-a", status, "S1"))
        Assert.True(status)
    End Sub

    <Fact>
    Public Sub FileExit_ReleasesTheSeat_SoTheAgentLogsInAgain()
        Dim form = NewMainForm()
        Using db As New LoginDatabase
            Dim seats_held As Integer
            Dim again As Boolean
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    Dim login = LoginTests.OpenLoginDialog(form, db)
                    Assert.True(LoginTests.SignIn(login, LoginDatabase.AgentPassword))
                    ' After the first sign-in, exactly one agent_info row should hold the seat.
                    seats_held = CInt(db.Scalar("select count(*) from agent_info"))
                    ' File > Exit: the main window releases the seat as it closes (its closing handler, joined as its constructor joins it).
                    AddHandler form.Closing, CType([Delegate].CreateDelegate(GetType(ComponentModel.CancelEventHandler), form, "MainForm_Closing"), ComponentModel.CancelEventHandler)
                    form.ConstructUIMenus()
                    form.Show()
                    ' The first item of the first menu is File > Exit, whose "uiclose" method
                    ' closes the form and runs the closing handler.
                    CType(form.Menu.MenuItems(0).MenuItems(0), BelmemexMenuItem).PerformClick()
                    again = LoginTests.SignIn(login, LoginDatabase.AgentPassword)
                End Sub, Function(caption, text) DialogResult.OK)

            Assert.Equal(1, seats_held)
            Assert.False(form.Visible)
            ' The collected message-box texts serve as the failure message when the second sign-in
            ' is refused.
            Assert.True(again, String.Join(" / ", shown))
            ' After the exit and the second sign-in there is still one agent_info row, not two.
            Assert.Equal(1, CInt(db.Scalar("select count(*) from agent_info")))
        End Using
    End Sub

    <Fact>
    Public Sub ServiceModes_TakeNoSeat()
        Dim seats As New SeatManagement(New DataLayerDouble)
        ' Each service mode is checked to take no seat, and the desktop mode is checked to take
        ' one.
        Assert.False(seats.doesApplicationModeTakeASeat(Global.belmemex.util.AppMode.pdacom))
        Assert.False(seats.doesApplicationModeTakeASeat(Global.belmemex.util.AppMode.server_op_setup))
        Assert.False(seats.doesApplicationModeTakeASeat(Global.belmemex.util.AppMode.session_install))
        Assert.True(seats.doesApplicationModeTakeASeat(Global.belmemex.util.AppMode.NetworkDesktop))
    End Sub

End Class
