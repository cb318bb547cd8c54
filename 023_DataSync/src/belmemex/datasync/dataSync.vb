' Synchronizes individual records between a source and a destination data-access object, both
' late-bound through Object, and adds small helper classes. For deleted assets, it points the
' asset's segment link at a per-site segment of type "3", creating that segment first if the
' destination has no single match. For models, it copies an asset's model row and asset-model link
' from the source into the destination. For M-Tap ids, it copies the id with the newer timestamp.
' Alongside these it clears watch lists, keeps a singleton registry of open forms keyed by hash
' code, builds and reads a one-row version header dataset, and supplies a prompt that always
' refuses an import.
Imports belmemex.util

Namespace belmemex.datasync

Partial Public Class NewSync
    Enum syncMode
        downsync
        upsync
    End Enum

#Region "Transfer of Assets-SegmentOnAssets Elements"

    ''' <summary>
    ''' This function will move deleted assets to the deleted Assets virtual segment
    ''' </summary>
    ''' <param name="src_pdo">Source PDO</param>
    ''' <param name="dest_pdo">Destination PDO</param>
    ''' <param name="segment_ds">Segment Dataset returned by transferSegmentOnAsset</param>
    Protected Sub moveToDeletedAssetFolder(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByRef segment_ds As DataSet)
        Dim seg_uuid As String
        Dim seg_ds As DataSet
        Dim site As String
        Dim seg_type As String
        Dim insert_seg As DataSet
        Dim insert_seg_on_site As DataSet
        Dim drow As DataRow
        Dim seg_children_ds As DataSet
        Dim ord_seq As Integer

        ' Only the first row of "asset_on_segment" is read and rewritten. When
        ' General.isValidDatatable rejects the table, nothing happens.
        If (General.isValidDatatable(segment_ds, "asset_on_segment")) Then
            seg_uuid = segment_ds.Tables("asset_on_segment").Rows(0)("segment_uuid").ToString
            ' The asset's current segment is looked up in the source only to learn its site. If
            ' that segment is not found, site stays empty and the destination search below uses it
            ' as is.
            seg_ds = src_pdo.getSegment(seg_uuid)
            site = ""
            If (seg_ds.Tables(0).Rows.Count > 0) Then
                site = seg_ds.Tables(0).Rows(0)("segment_site")
            End If
            ' Type "3" is also the type this method writes into any segment it creates, so such a
            ' segment is found here on later calls. Exactly one match is reused; zero or several
            ' matches lead to creating a new segment.
            seg_ds = dest_pdo.getSegmentBySegmentType(site, "3")
            seg_children_ds = New DataSet
            ord_seq = 1

            If (seg_ds.Tables(0).Rows.Count = 1) Then
                site = seg_ds.Tables(0).Rows(0)("segment_site")
                seg_uuid = seg_ds.Tables(0).Rows(0)("segment_uuid").ToString
            Else
                ' The new segment is built from the destination's template with three rows: its
                ' site link, the segment itself, and a child link under the site's virtual segment
                ' at ordering_seq 1.
                insert_seg = dest_pdo.getSegmentTemplate
                ' This requires the site to already have a virtual segment in the destination,
                ' because the helper reads its first row.
                Dim site_virtual_segment As String = getSiteVirtualSegment(dest_pdo, site)
                drow = insert_seg.Tables("q_belmemex_sg_on_site_tmp").NewRow
                drow.Item("site_code") = site
                drow.Item("rstat_type_code") = 1
                drow.Item("lc_ispending") = 0
                insert_seg.Tables("q_belmemex_sg_on_site_tmp").Rows.Add(drow)


                drow = insert_seg.Tables("q_belmemex_sg_tmp").NewRow
                drow.Item("user_tag_ident") = "Deleted Assets"
                drow.Item("name") = "Deleted Assets"
                drow.Item("is_virtual") = "0"
                drow.Item("sg_db_site") = BELMEMEX_SITE
                drow.Item("sg_db_id") = "0"
                drow.Item("sg_type_code") = "3"
                drow.Item("segment_group_yn") = "n"
                drow.Item("rstat_type_code") = "1"
                drow.Item("lc_ispending") = "0"
                insert_seg.Tables("q_belmemex_sg_tmp").Rows.Add(drow)


                drow = insert_seg.Tables("segment_children").NewRow
                drow.Item("segment_uuid") = site_virtual_segment
                drow.Item("ordering_seq") = ord_seq
                drow.Item("rstat_type_code") = "1"
                drow.Item("lc_ispending") = "0"
                insert_seg.Tables("segment_children").Rows.Add(drow)


                ' createSegment reports the new key through the "keys" table of seg_children_ds.
                ' If creation fails or no key comes back, the sub exits before the rewrite below,
                ' so the asset keeps its original segment.
                If (dest_pdo.createSegment(insert_seg, seg_children_ds)) Then
                    If (General.isValidDatatable(seg_children_ds, "keys")) Then
                        seg_uuid = seg_children_ds.Tables("keys").Rows(0)("value")
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If

            ' The caller's dataset row is changed in place. The caller therefore sees the new site
            ' and segment uuid without any return value.
            With segment_ds.Tables("asset_on_segment").Rows(0)
                .Item("segment_site") = site
                .Item("segment_uuid") = seg_uuid
            End With

        End If
    End Sub

    ''' <summary>
    ''' Returns the segment_uuid of the first row. If the destination returns no rows, this throws.
    ''' </summary>
    Private Function getSiteVirtualSegment(ByRef dest_pdo As Object, site_code As String) As String
        Dim ds As DataSet

        ds = dest_pdo.getSiteVirtualSegment(site_code)
        Return ds.Tables(0).Rows(0)("segment_uuid").ToString
    End Function

#End Region

    ''' <summary>
    ''' Marks every watch-list row with rstat_type_code 0 and hands the dataset to deleteWatchList.
    ''' It returns True only when that call succeeds. Any exception is swallowed and gives False.
    ''' </summary>
    Public Function clearWatchLists() As Boolean
        Dim success_flag As Boolean = False
        Dim ds As DataSet
        Dim dr As DataRow

        Try
            ds = New DataSet
            ds = _localPDO.getWatchList
            If Not ds Is Nothing Then
                If ds.Tables.Count > 0 Then
                    If (ds.Tables(0).Columns.Contains("rstat_type_code")) Then
                        For Each dr In ds.Tables(0).Rows
                            dr.Item("rstat_type_code") = 0
                        Next
                    End If
                End If
            End If
            ' This call is made even when getWatchList returned Nothing or no table, in which case
            ' the dataset is passed unmarked.
            If _localPDO.deleteWatchList(ds) Then
                success_flag = True
            End If
        Catch ex As Exception
        End Try
        Return success_flag
    End Function

#Region "Model"
    Public Sub syncModel(ByRef src_pdo As Object, ByRef dest_pdo As Object, asset_org_site As String, asset_uuid As String, Optional ByVal form_datasync_progress As FormDataSyncProgress = Nothing, Optional is_upsync As Boolean = False)
        Dim model_list_ds As New DataSet
        Dim dr As DataRow
        Try
            ' Fetches the asset-model link for the asset from the source. The model key on its
            ' first row then pulls in the matching model row.
            model_list_ds = src_pdo.getAssetModelList(, , , asset_uuid)
            If (Not model_list_ds Is Nothing) Then
                If (model_list_ds.Tables.Count > 0) Then
                    If (model_list_ds.Tables(0).Rows.Count > 0) Then
                        dr = model_list_ds.Tables(0).Rows(0)
                        model_list_ds.Merge(src_pdo.getModelList(dr("model_db_site"), dr("model_db_id"), dr("model_id")))
                        ' The tables are renamed to "asset_model" and "model" because
                        ' transferModel looks them up by exactly those names.
                        model_list_ds.Tables("q_belmemex_as_mod_list").TableName = "asset_model"
                        model_list_ds.Tables("q_belmemex_model_list").TableName = "model"
                        ' AcceptChanges sets the merged rows to Unchanged before they are used as
                        ' the incoming copy.
                        model_list_ds.AcceptChanges()
                        transferModel(src_pdo, dest_pdo, model_list_ds, form_datasync_progress)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors are not handled here; they are rethrown to the caller.
            Throw ex
        End Try

    End Sub

    Public Sub transferModel(ByRef src_pdo As Object, ByRef dest_pdo As Object, model_insert_ds As DataSet, Optional ByVal form_datasync_progress As FormDataSyncProgress = Nothing)

        Dim dr As DataRow
        Dim model_ds As DataSet
        Try
            'Classic model - use asset_uuid
            If (model_insert_ds.Tables("asset_model").Rows.Count > 0) Then
                If (Not form_datasync_progress Is Nothing) Then
                    form_datasync_progress.LabelTask.Text = MultiLang.Translate("Synchronizing Model")
                    form_datasync_progress.TaskProgressBar.Maximum = model_insert_ds.Tables(0).Rows.Count
                    form_datasync_progress.TaskProgressBar.Value = 0
                    Application.DoEvents()
                End If
                model_ds = New DataSet

                dr = model_insert_ds.Tables("asset_model").Rows(0)
                ' Loads the destination's current rows for the same model key and asset uuid, then
                ' renames them the same way as the incoming set.
                model_ds = dest_pdo.getModelList(dr("model_db_site"), dr("model_db_id"), dr("model_id"))
                model_ds.Merge(dest_pdo.getAssetModelList(, , , dr("asset_UUID").ToString))
                model_ds.Tables("q_belmemex_as_mod_list").TableName = "asset_model"
                model_ds.Tables("q_belmemex_model_list").TableName = "model"

                ' This is an upsert: the existing destination row is overwritten, or a new row is
                ' filled. Values are copied column by column by name from the incoming first row.
                ' The incoming table must therefore contain every destination column, or the
                ' indexer throws.
                If (model_ds.Tables("model").Rows.Count = 0) Then
                    dr = model_ds.Tables("model").NewRow
                Else
                    dr = model_ds.Tables("model").Rows(0)
                End If
                For Each c As DataColumn In model_ds.Tables("model").Columns
                    dr.Item(c.ColumnName) = model_insert_ds.Tables("model").Rows(0).Item(c.ColumnName)
                Next

                If (model_ds.Tables(0).Rows.Count = 0) Then
                    model_ds.Tables("model").Rows.Add(dr)
                End If

                ' The same upsert is applied to the asset-model link row.
                If (model_ds.Tables("asset_model").Rows.Count = 0) Then
                    dr = model_ds.Tables("asset_model").NewRow
                Else
                    dr = model_ds.Tables("asset_model").Rows(0)
                End If
                For Each c As DataColumn In model_ds.Tables("asset_model").Columns
                    dr.Item(c.ColumnName) = model_insert_ds.Tables("asset_model").Rows(0).Item(c.ColumnName)
                Next

                If (model_ds.Tables("asset_model").Rows.Count = 0) Then
                    model_ds.Tables("asset_model").Rows.Add(dr)
                End If

                ' The combined model and link dataset is saved to the destination in a single
                ' call.
                dest_pdo.editLocalModelReference(model_ds)

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#End Region


#Region "M-Tap Data"
    ''' <summary>
    ''' Compares lc_gmt_mtap_id_last_updated on the asset in both databases. A newer source value is
    ''' written to the destination with create_message. Otherwise, in upload mode only, the
    ''' destination's value is written back to the source without a message. Any exception returns
    ''' False.
    ''' </summary>
    Public Function syncMTapData(ByRef src_pdo As Object, ByRef dest_pdo As Object, asset_org_site As String, asset_uuid As String, create_message As Boolean, is_upload As Boolean) As Boolean

        Dim src_as_list, dest_as_list As DataSet
        Dim src_tapid, dest_tapid, updated_tapid As String
        Dim is_new As Boolean = False
        Dim success As Boolean = False

        src_tapid = ""
        dest_tapid = ""
        updated_tapid = ""


        Try


            src_as_list = src_pdo.getAssetsList("", asset_uuid)
            dest_as_list = dest_pdo.getAssetsList("", asset_uuid)
            'if the asset does not exist in one of the database
            If Not (src_as_list Is Nothing And dest_as_list Is Nothing) Then
                ' if the asset for the src db is nothing then there is no mtapid to sync 
                If src_as_list.Tables(0).Rows.Count + dest_as_list.Tables(0).Rows.Count > 1 Then
                    is_new = True
                End If
            End If



            If is_new Then
                ' If the source has no timestamp, nothing is synced and the function returns
                ' False.
                If Not src_as_list.Tables(0).Rows(0)("lc_gmt_mtap_id_last_updated") Is DBNull.Value Then
                    src_tapid = src_as_list.Tables(0).Rows(0)("lc_gmt_mtap_id_last_updated")
                    'if there is no mtap id in the destination data should be synced, no need to test if it is greater
                    If dest_as_list.Tables(0).Rows(0)("lc_gmt_mtap_id_last_updated") Is DBNull.Value Then

                        is_new = True
                    Else
                        dest_tapid = dest_as_list.Tables(0).Rows(0)("lc_gmt_mtap_id_last_updated")
                        ' The timestamps are compared as text, not parsed. A source value that
                        ' sorts after the destination value counts as newer.
                        If src_tapid > dest_tapid Then

                            is_new = True
                        Else
                            is_new = False
                        End If
                    End If
                    ' A null source id is sent as an empty string together with the source
                    ' timestamp.
                    Dim m_tap_id As String = ""
                    If is_new Then
                        If Not src_as_list.Tables(0).Rows(0)("lc_mtap_id") Is DBNull.Value Then
                            m_tap_id = src_as_list.Tables(0).Rows(0)("lc_mtap_id")

                        End If


                        success = dest_pdo.SetAssetMTapID(asset_org_site, asset_uuid, m_tap_id, src_tapid, create_message)
                    Else
                        ' When the source is equal or older and this is not an upload, no write
                        ' happens and success stays False.
                        If is_upload Then
                            m_tap_id = ""
                            If Not dest_as_list.Tables(0).Rows(0)("lc_mtap_id") Is DBNull.Value Then
                                m_tap_id = dest_as_list.Tables(0).Rows(0)("lc_mtap_id")

                            End If
                            success = src_pdo.SetAssetMTapID(asset_org_site, asset_uuid, m_tap_id, dest_tapid, False)
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            success = False
        End Try

        Return success
    End Function

#End Region


End Class


#Region "OpenFormData"
''' <summary>
''' Holds what OpenFormData stores for each open form: its hash code, its name, and a reference to
''' it.
''' </summary>
Public Class OpenFormAttributes

    Dim nameVal As String
    Dim refVal As Object
    Dim hashCodeVal As Integer

    Public Property hashCode() As Integer
        Get
            Return hashCodeVal
        End Get
        Set(ByVal value As Integer)
            hashCodeVal = value
        End Set
    End Property

    Public Property ref() As Object
        Get
            Return refVal
        End Get
        Set(ByVal value As Object)
            refVal = value
        End Set
    End Property

    Public Property name() As String
        Get
            Return nameVal
        End Get
        Set(ByVal value As String)
            nameVal = value
        End Set
    End Property

End Class
''' <summary>
''' A single shared registry of open forms. The private constructor forces callers to go through
''' GetInstance.
''' </summary>
Public Class OpenFormData

    Shared myInstance As OpenFormData
    Private formList As Hashtable = New Hashtable

    Private Sub New()
    End Sub

    Friend Shared Function GetInstance() As OpenFormData
        ' Creates the instance lazily on the first call; every later call returns the same object.
        If myInstance Is Nothing Then
            myInstance = New OpenFormData
        End If

        Return myInstance
    End Function

    Dim selectedFormVal As Integer = -1
    Dim formCount As Integer

    Public Sub addForm(open_form_attr_hash_code As Integer, open_form_attr_name As String, ByRef open_form_attr_ref As Object)
        Dim new_open_form_attr As OpenFormAttributes = New OpenFormAttributes()
        new_open_form_attr.hashCode = open_form_attr_hash_code
        new_open_form_attr.name = open_form_attr_name
        new_open_form_attr.ref = open_form_attr_ref

        ' Hashtable.Add throws ArgumentException when a form with the same hash code is already
        ' registered.
        formList.Add(open_form_attr_hash_code, new_open_form_attr)
    End Sub

    Public Sub removeForm(hash_code As Integer)
        ' Removing a hash code that is not registered does nothing.
        formList.Remove(hash_code)
    End Sub

    Public Function getForm(hash_code As Integer) As Object
        ' Returns the stored OpenFormAttributes entry, not the form itself. An unknown hash code
        ' gives Nothing.
        Return formList(hash_code)
    End Function
    Public Property selectedForm As Integer
        Get
            ' Once the last form is removed, reading selectedForm resets the stored value to -1.
            ' Removing a form never clears the selection otherwise.
            If (formList.Count < 1) Then
                selectedFormVal = -1
            End If
            Return selectedFormVal
        End Get
        Set(ByVal value As Integer)
            selectedFormVal = value
        End Set
    End Property
    Public ReadOnly Property count As Integer
        Get
            Return formList.Count
        End Get
    End Property

End Class
#End Region

#Region "ExportVersion"
''' <summary>
''' Builds a dataset with one table, "db_version_header", holding one row with two text columns.
''' These are the table and column names ImportVersion reads back.
''' </summary>
Public Class ExportVersion

    Private Function CreateTableWithSchema() As DataTable
        Dim version_header_table = New DataTable("db_version_header")
        With version_header_table
            .Columns.Add("db_version")
            .Columns.Add("min_req_db_version")
            ' AcceptChanges runs before any row exists, so only the data row added later is in the
            ' Added state.
            .AcceptChanges()
        End With

        Return version_header_table
    End Function

    Private Sub InsertData(ByRef version_table As DataTable, ByVal db_version As String, ByVal min_req_db_version As String)
        ' Nothing becomes "", so both columns hold empty text instead of a missing value.
        SetStringToEmptyIfNull(db_version)
        SetStringToEmptyIfNull(min_req_db_version)

        Dim dr_with_header_data = version_table.NewRow
        dr_with_header_data.Item("db_version") = db_version
        dr_with_header_data.Item("min_req_db_version") = min_req_db_version
        version_table.Rows.Add(dr_with_header_data)
    End Sub

    ''' <summary>
    ''' The parameter is ByRef so that the caller's variable itself is replaced.
    ''' </summary>
    Private Sub SetStringToEmptyIfNull(ByRef string_to_check As String)
        If string_to_check Is Nothing Then
            string_to_check = ""
        End If
    End Sub

    Public Function CreateVersionDataset(db_version As String, Optional min_req_db_version As String = "") As DataSet
        Dim version_header_ds As New DataSet
        Dim version_header_table = CreateTableWithSchema()
        InsertData(version_header_table, db_version, min_req_db_version)
        version_header_ds.Tables.Add(version_header_table)

        Return version_header_ds
    End Function

End Class
#End Region

#Region "ImportVersion"
''' <summary>
''' Wraps a received version header dataset and checks it in the constructor. If the table is
''' missing, empty or the dataset is Nothing, an Exception carrying the reason is thrown, so a
''' constructed object always has at least one header row.
''' </summary>
Public Class ImportVersion

    Private _versionHeaderDS As DataSet
    Private _versionTable As DataTable

    Public Sub New(version_header_ds As DataSet)
        Dim error_message As String = Nothing

        ' Validation runs before anything is stored, so an invalid dataset is never kept.
        If (isDatasetValid(version_header_ds, error_message) = True) Then
            _versionHeaderDS = version_header_ds
        Else
            Throw New Exception(error_message)
        End If

        _versionTable = _versionHeaderDS.Tables("db_version_header")
    End Sub

    Private Function isDatasetValid(version_header_dataset As DataSet, Optional ByRef return_message As String = Nothing) As Boolean
        If version_header_dataset Is Nothing Then
            return_message = "Header Dataset cannot be null"
            Return False
        End If

        If version_header_dataset.Tables.Contains("db_version_header") = False Then
            return_message = "Database Version Header Table is missing"
            Return False
        End If

        If version_header_dataset.Tables("db_version_header").Rows.Count = 0 Then
            return_message = "The version table is empty"
            Return False
        End If

        Return True
    End Function

    Public Function GetIntendedDatabaseVersion() As String
        Return RetrieveValueFromColumn("db_version")
    End Function

    Public Function GetMinimumDatabaseVersionRequired() As String
        Return RetrieveValueFromColumn("min_req_db_version")
    End Function

    Private Function RetrieveValueFromColumn(column_name As String) As String
        Try
            Dim dr_with_header_data = GetFirstRow()
            ' A DBNull value, or any error such as a missing column, yields "" instead of an
            ' exception.
            If IsDBNull(dr_with_header_data.Item(column_name)) = False Then
                Return CType(dr_with_header_data.Item(column_name), String)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function GetFirstRow() As DataRow
        ' Select() with no filter returns all rows. The constructor guarantees at least one, so
        ' index 0 is safe to read.
        Return _versionTable.Select()(0)
    End Function
End Class
#End Region

#Region "BELMEMEX Health Check"
Public Class CannotImportHigherVersionUserPrompt : Implements IUserPrompt
    ''' <summary>
    ''' Ignores the message and title it receives, shows a fixed translated error, and always
    ''' returns False.
    ''' </summary>
    Public Function Prompt(message As String, title As String) As Boolean Implements IUserPrompt.Prompt

        MessageBox.Show(MultiLang.Translate("You cannot import the selected asset because it's intended database version is newer than your current systems database version."), MultiLang.Translate("Import Asset Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function
End Class
#End Region

End Namespace
