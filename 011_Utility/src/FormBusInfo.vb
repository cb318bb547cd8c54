''' <summary>
''' The Bus page: the message bus settings of the connection file (mcegold.dbc, table bus: address, sender_topic,
''' receiver_topic), which the main program reads (DBCFile.AzureBus*). Shown in the main window's PanelChild like the
''' other pages; Submit writes the table back, encoded as the connection page writes the file.
''' </summary>
Public Class FormBusInfo
    Inherits Form

    ''' <summary>
    ''' MyParent and MainForm are passed to ClassEvents.Back by Back; CloseForm sets both to
    ''' Nothing.
    ''' </summary>
    Public MyParent As Object
    Public MainForm As Object
    ''' <summary>
    ''' The host window shows this docked panel, not the form itself, so every control is added to
    ''' the panel.
    ''' </summary>
    Public WithEvents PanelChild As New Panel With {.Dock = DockStyle.Fill}
    Friend WithEvents addressTB As New TextBox With {.Location = New Point(160, 40), .Width = 400}
    Friend WithEvents senderTopicTB As New TextBox With {.Location = New Point(160, 75), .Width = 400}
    Friend WithEvents receiverTopicTB As New TextBox With {.Location = New Point(160, 110), .Width = 400}
    Friend WithEvents submitBtn As New Button With {.Location = New Point(160, 150), .Width = 100}
    ''' <summary>
    ''' Set by formInitialize; submitBtn_Click reads the file from this path, so formInitialize must
    ''' run before Submit.
    ''' </summary>
    Private _dbcFullPath As String

    Public Sub New()
        Text = MultiLang.Translate("Bus")
        PanelChild.Controls.Add(New Label With {.Text = MultiLang.Translate("Bus address"), .Location = New Point(20, 43), .AutoSize = True})
        PanelChild.Controls.Add(New Label With {.Text = MultiLang.Translate("Sender topic"), .Location = New Point(20, 78), .AutoSize = True})
        PanelChild.Controls.Add(New Label With {.Text = MultiLang.Translate("Receiver topic"), .Location = New Point(20, 113), .AutoSize = True})
        submitBtn.Text = MultiLang.Translate("Submit")
        PanelChild.Controls.AddRange(New Control() {addressTB, senderTopicTB, receiverTopicTB, submitBtn})
        Controls.Add(PanelChild)
    End Sub

    Public Sub formInitialize(ByVal dbc_full_path As String)
        _dbcFullPath = dbc_full_path
        ' If the file cannot be read, has no bus table, has no rows or lacks a column, the
        ' matching boxes stay empty.
        Dim dbc = General.getEncodedXMLFileWithUnknownEncoding(_dbcFullPath)
        If dbc IsNot Nothing AndAlso dbc.Tables.Contains("bus") AndAlso dbc.Tables("bus").Rows.Count > 0 Then
            ' Only the first row of the bus table is shown and edited.
            Dim row = dbc.Tables("bus").Rows(0)
            If row.Table.Columns.Contains("address") Then addressTB.Text = row("address").ToString
            If row.Table.Columns.Contains("sender_topic") Then senderTopicTB.Text = row("sender_topic").ToString
            If row.Table.Columns.Contains("receiver_topic") Then receiverTopicTB.Text = row("receiver_topic").ToString
        End If
    End Sub

    Private Sub submitBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles submitBtn.Click
        ' The file is read again at save time, so its other tables are written back as they are on
        ' disk now.
        Dim dbc = General.getEncodedXMLFileWithUnknownEncoding(_dbcFullPath)
        ' If the file cannot be read, the method stops here, so nothing is written and the file is
        ' left untouched.
        If dbc Is Nothing Then
            MessageBox.Show(MultiLang.Translate("The connection file could not be read."), MultiLang.Translate("Bus"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' The table, its three columns and its first row are created as needed, so Submit also
        ' works on a file that has no bus settings yet.
        If Not dbc.Tables.Contains("bus") Then dbc.Tables.Add("bus")
        Dim bus = dbc.Tables("bus")
        For Each column In {"address", "sender_topic", "receiver_topic"}
            If Not bus.Columns.Contains(column) Then bus.Columns.Add(column)
        Next
        If bus.Rows.Count = 0 Then bus.Rows.Add(bus.NewRow)
        bus.Rows(0)("address") = addressTB.Text
        bus.Rows(0)("sender_topic") = senderTopicTB.Text
        bus.Rows(0)("receiver_topic") = receiverTopicTB.Text
        ' The whole data set is written back, replacing the file.
        General.WriteUnicodeEncodedXmlFile(dbc.GetXml(), _dbcFullPath)
        MessageBox.Show(MultiLang.Translate("The bus settings were saved."), MultiLang.Translate("Bus"), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Sub Back()
        ClassEvents.Back(MainForm, MyParent)
        ' The page is closed and disposed after ClassEvents.Back has been given both references.
        Me.Close()
        Me.Dispose()
    End Sub

    Public Sub CloseForm()
        ' The references are cleared before the form is closed and disposed.
        Me.MyParent = Nothing
        Me.MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

End Class
