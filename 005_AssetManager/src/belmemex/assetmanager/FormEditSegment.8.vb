Imports System.IO
Imports BelteDor
Imports ZenroLin.TableDefinitions
Imports belmemex.util
Imports Microsoft.VisualBasic
Imports AssetManager.belmemex.bll.BelmemexBOManager
Imports FarPoint.Win.Spread
Imports Newtonsoft.Json
Imports BelmemexTypes
Namespace belmemex.assetmanager
#Region "Assets"

    Partial Public Class FormEditSegment
        Inherits BelmemexForm

#Region "Class Data"
        ' class used to save fields for asset_type
        Public Class assetTypeCBItem
            Public _assetTypeName As String
            Public _belmemexAsTypeID As String
            Public Sub New(asset_type_name As String, belmemex_as_type_id As String)
                _assetTypeName = asset_type_name
                _belmemexAsTypeID = belmemex_as_type_id
            End Sub
            ''' <summary>
            ''' ToString supplies the text a ComboBox shows for this item, while the ID stays on the
            ''' object.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return _assetTypeName
            End Function
        End Class

        Public Class eamCBItem
            Public _eamName As String
            Public _eamUUID As String
            Public _eacUUID As String
            Public _multiMode As String

            Public Sub New(eac_UUID As String, eam_UUID As String, eam_name As String, multi_mode As String)
                _eacUUID = eac_UUID
                _eamName = eam_name
                _eamUUID = eam_UUID
                _multiMode = multi_mode
            End Sub
            Public Overrides Function ToString() As String
                Return _eamName
            End Function
        End Class

        Public Class dynamicCBItem
            Public _itemName As String
            Public _itemTag As Object

            Public Sub New(item_name As String, item_tag As Object)
                _itemName = item_name
                _itemTag = item_tag
            End Sub
            Public Overrides Function ToString() As String
                Return _itemName
            End Function
        End Class

#End Region


#Region "Asset SQL-Based Calls"

#Region "Assets via SQL calls"

        ''' <summary>
        ''' Returns the segment's stored real-time data config. When there is no config row, or its
        ''' data_value is DBNull or empty, it loads segmentRTDVTemplate.xml from beside the assembly
        ''' instead. Returns Nothing if that template is missing or any read fails, so callers must
        ''' check for Nothing.
        ''' </summary>
        Private Function getSegmentRTDVDataset() As DataSet
            Dim rtdv_dataset As New DataSet("segment_rt_dv")
            Dim xml_config_templatePath As String = Path.Combine(AssetManager.assemblyLocation, "segmentRTDVTemplate.xml")
            Dim read_default_template As Boolean = False
            Try
                If _dsSegment.Tables("segment_rt_configs").Rows.Count > 0 Then
                    If _dsSegment.Tables("segment_rt_configs").Rows(0)("data_value") IsNot DBNull.Value Then
                        If Not _dsSegment.Tables("segment_rt_configs").Rows(0)("data_value") = "" Then
                            ' Only the first row of segment_rt_configs is read; any later rows are
                            ' ignored.
                            rtdv_dataset.ReadXml(New StringReader(_dsSegment.Tables("segment_rt_configs").Rows(0)("data_value")))
                        Else
                            read_default_template = True
                        End If
                    Else
                        read_default_template = True
                    End If
                Else
                    read_default_template = True
                End If
                If read_default_template Then
                    If File.Exists(xml_config_templatePath) Then
                        rtdv_dataset.ReadXml(xml_config_templatePath)
                    Else
                        rtdv_dataset = Nothing
                    End If
                End If
            Catch ex As Exception
                rtdv_dataset = Nothing
            End Try
            Return rtdv_dataset
        End Function

#Region "Common UC_EditAssets Functions"

        Private Function GetParentSegmentUUID(segment_site As String, segment_uuid As String) As String
            Dim ds_segments As DataSet = PdO.getBelmeMexSegmentParentsList(segment_site, segment_uuid)
            Dim segment_count = ds_segments.Tables("segment").Rows.Count
            Dim parent_segment_uuid As String
            ' The second-to-last row is taken as the parent, e.g. with 3 rows it reads row index
            ' 1. With fewer than 2 rows the site's virtual segment is used. No errors are caught
            ' here, so an empty result table throws to the caller.
            If segment_count < 2 Then
                Dim ds_siteVirtualSegment As DataSet = PdO.getSiteVirtualSegment(segment_site)
                parent_segment_uuid = ds_siteVirtualSegment.Tables(0).Rows(0)("segment_uuid").ToString
            Else
                parent_segment_uuid = ds_segments.Tables("segment").Rows(segment_count - 2)("segment_uuid").ToString
            End If
            Return parent_segment_uuid
        End Function


        Private Function GetSegmentName(segment_site As String, segment_uuid As String) As String
            Dim segment_name As String = ""
            Try
                ' A uuid of "0" stands for the site itself, so the site's user_tag_ident is
                ' returned. If no site_code matches, or any lookup fails, the result is an empty
                ' string.
                If segment_uuid = "0" Then
                    Dim ds_site As DataSet = PdO.getSitesList(segment_site)

                    For Each row As DataRow In ds_site.Tables("site").Rows
                        If row("site_code") = segment_site Then
                            segment_name = row("user_tag_ident")
                            Exit For
                        End If
                    Next
                Else
                    Dim ds_segment As DataSet = PdO.getSegment(segment_uuid)
                    segment_name = ds_segment.Tables("segment").Rows(0)("user_tag_ident")
                End If
            Catch ex As Exception
                segment_name = ""
            End Try
            Return segment_name
        End Function
#End Region


#End Region
#End Region



        ''' <summary>
        ''' Stops at the first empty required TextBox or ComboBox, then shows its tab, warns and
        ''' focuses it. Only direct children of each tab page are checked, so fields inside nested
        ''' containers are skipped. Each checked control's Tag must expose a required member.
        ''' Otherwise the late-bound call throws and False is returned with no message.
        ''' </summary>
        Public Function CheckRequired() As Boolean
            Dim result As Boolean = False
            Dim msg_title As String = MultiLang.Translate("Required Field")
            Dim msg_Text As String = MultiLang.Translate("Please fill out all required fields.")

            Try
                Cursor.Current = Cursors.WaitCursor

                For Each pg As TabPage In TabControl1.Controls
                    For Each CTRL As Object In pg.Controls

                        If TypeOf CTRL Is TextBox Then
                            If CTRL.Tag.required = True And CTRL.Text = "" Then
                                TabControl1.SelectedTab = pg
                                Cursor.Current = Cursors.Default
                                MessageBox.Show(msg_Text, msg_title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                CTRL.Focus()
                                result = False
                                ' Exit Try jumps past both loops to the cursor reset below,
                                ' leaving result False.
                                Exit Try
                            End If
                        ElseIf TypeOf CTRL Is ComboBox Then
                            If CTRL.Tag.required = True And CTRL.SelectedItem Is DBNull.Value Then
                                If CTRL.Text = "" Then
                                    TabControl1.SelectedTab = pg
                                    Cursor.Current = Cursors.Default
                                    MessageBox.Show(msg_Text, msg_title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    CTRL.Focus()
                                    result = False
                                    Exit Try
                                End If
                            End If
                        End If
                    Next
                Next
                result = True
            Catch ex As Exception
                result = False
            End Try
            ' This runs on every path, including after an exception, so the wait cursor is always
            ' cleared.
            Cursor.Current = Cursors.Default
            Return result
        End Function

    End Class
#End Region
End Namespace
