' Static helpers that stage message data in the temporary tables of a DataSet the caller supplies.
' Three helpers add new rows: a message, an asset link and a blob. Two helpers edit the first
' existing row of the numeric or character table that matches a type id. All five set lc_ispending
' to 1 in offline mode and to 0 otherwise. The DataSet must already hold the named tables and
' columns, since each helper looks them up by literal name.
Imports Messaging.belmemex.Messaging
Namespace Global.Messaging
Public Class clsMsgUtil

    ''' <summary>
    ''' Adds one row to q_belmemex_msg_tmp. The row is flagged pending (lc_ispending = 1) only in
    ''' offline mode, otherwise 0.
    ''' </summary>
    Public Shared Sub InsertMessageRow(ByRef MsgTemplateDataSet As DataSet, ByVal app_mode As Global.belmemex.util.AppMode, _
                                       ByVal agent_org_site As String, ByVal agent_uuid As String, ByVal MsgClassID As String, _
                                       ByVal MsgTypeID As String, ByVal msg As String, ByVal title As String, _
                                       ByVal dateCreated As String)
        Dim mR As DataRow
        ' NewRow gives a row with the table's schema, but the row stays detached until Rows.Add at
        ' the end, so an exception while filling it leaves the table unchanged.
        mR = MsgTemplateDataSet.Tables("q_belmemex_msg_tmp").NewRow
        mR.Item("msg_class_id") = MsgClassID
        mR.Item("msg_type_id") = MsgTypeID
        mR.Item("data_value") = msg
        mR.Item("org_agent_site") = agent_org_site
        mR.Item("agent_uuid") = agent_uuid
        mR.Item("title") = title
        mR.Item("gmt_created") = dateCreated
        If app_mode = Global.belmemex.util.AppMode.offline Then
            mR.Item("lc_ispending") = 1
        Else
            mR.Item("lc_ispending") = 0
        End If
        MsgTemplateDataSet.Tables("q_belmemex_msg_tmp").Rows.Add(mR)
    End Sub

    ''' <summary>
    ''' Adds an asset row for the given site and UUID, always with rstat_type_code 1, and follows
    ''' the same offline pending rule as the message row.
    ''' </summary>
    Public Shared Sub InsertAssetMsgRow(ByRef MsgTemplateDataSet As DataSet, ByVal app_mode As Global.belmemex.util.AppMode, _
                                        ByVal asset_org_site As String, ByVal asset_UUID As String)
        Dim mR As DataRow
        mR = MsgTemplateDataSet.Tables("q_belmemex_asset_msg_tmp").NewRow
        mR.Item("asset_org_site") = asset_org_site
        mR.Item("asset_UUID") = asset_UUID
        ' Unlike InsertMessageRow, this row sets rstat_type_code, as the blob row and both update
        ' helpers do.
        mR.Item("rstat_type_code") = 1
        If app_mode = Global.belmemex.util.AppMode.offline Then
            mR.Item("lc_ispending") = 1
        Else
            mR.Item("lc_ispending") = 0
        End If
        MsgTemplateDataSet.Tables("q_belmemex_asset_msg_tmp").Rows.Add(mR)
    End Sub

    ''' <summary>
    ''' Copies name, extension, gmt_created and image_data from blobrow, which must have those
    ''' columns, into a new blob row with a random id.
    ''' </summary>
    Public Shared Sub InsertMsgBlobRow(ByRef MsgTemplateDataSet As DataSet, ByVal app_mode As Global.belmemex.util.AppMode, ByVal blobrow As DataRow)
        Dim mR As DataRow
        mR = MsgTemplateDataSet.Tables("q_belmemex_msg_blob_tmp").NewRow
        Dim bDataID As Integer
        ' Randomize reseeds the generator from the system timer, so each run does not start the
        ' same Rnd sequence.
        Randomize()
        ' Rnd returns a value from 0 up to but not including 1, so the id falls between 0 and
        ' 999,999,999. For example, Rnd 0.25 gives 250000000.
        bDataID = 0 + Int(Rnd() * 1000000000)
        mR.Item("msg_blob_data_id") = bDataID
        mR.Item("name") = blobrow.Item("name")
        mR.Item("extension") = blobrow.Item("extension")
        mR.Item("gmt_created") = blobrow.Item("gmt_created")
        mR.Item("image_data") = blobrow.Item("image_data")
        mR.Item("rstat_type_code") = 1
        If app_mode = Global.belmemex.util.AppMode.offline Then
            mR.Item("lc_ispending") = 1
        Else
            mR.Item("lc_ispending") = 0
        End If
        MsgTemplateDataSet.Tables("q_belmemex_msg_blob_tmp").Rows.Add(mR)
    End Sub

    ''' <summary>
    ''' Changes an existing row rather than adding one, so the numeric table must already hold a row
    ''' for this type id.
    ''' </summary>
    Public Shared Sub UpdateMsgNumData(ByRef MsgTemplateDataSet As DataSet, ByVal app_mode As Global.belmemex.util.AppMode, ByVal belmemex_msg_nc_type_id As String, ByVal data_value As String)
        Dim mR As DataRow
        ' The filter is built from text, so "5" gives "belmemex_msg_nc_type_id = 5". Only the first
        ' match is changed. With no match, (0) throws and nothing is updated.
        mR = MsgTemplateDataSet.Tables("q_belmemex_msg_num_tmp").Select("belmemex_msg_nc_type_id = " & belmemex_msg_nc_type_id)(0)
        mR.Item("rstat_type_code") = 1
        mR.Item("data_value") = data_value
        If app_mode = Global.belmemex.util.AppMode.offline Then
            mR.Item("lc_ispending") = 1
        Else
            mR.Item("lc_ispending") = 0
        End If
    End Sub

    Public Shared Sub UpdateMsgChrData(ByRef MsgTemplateDataSet As DataSet, ByVal app_mode As Global.belmemex.util.AppMode, ByVal belmemex_msg_nc_type_id As String, ByVal data_value As String)
        Dim mR As DataRow
        ' This uses the same text-built filter as the numeric version. Only the first matching row
        ' of the character table is changed, and an empty result makes (0) throw.
        mR = MsgTemplateDataSet.Tables("q_belmemex_msg_chr_tmp").Select("belmemex_msg_nc_type_id = " & belmemex_msg_nc_type_id)(0)
        mR.Item("rstat_type_code") = 1
        mR.Item("data_value") = data_value
        If app_mode = Global.belmemex.util.AppMode.offline Then
            mR.Item("lc_ispending") = 1
        Else
            mR.Item("lc_ispending") = 0
        End If
    End Sub

End Class
End Namespace
