Namespace belmemex.util

    ''' <summary>Helpers the result windows and test savers call: raw-data byte forms, file names, health and baseline lookups.</summary>
    Partial Public Class General

        ''' <summary>The date formats convertTestDateTimeStandardFormat takes (Std: the global standard form).</summary>
        Public Class DateFormats
            Public Const Std As BELMEMEX_GlobalDateTimeFormatEnum = BELMEMEX_GlobalDateTimeFormatEnum.GlobalStandard
        End Class

        ''' <summary>Raw samples as IEEE single-precision bytes (4 a value, little-endian), the form raw data is stored in.</summary>
        Public Shared Function IEEEtoBinary(ByVal values As Object, ByRef bytes As Byte()) As Boolean
            If values Is Nothing Then
                bytes = New Byte() {}
                Return False
            End If
            Dim source As Array = CType(values, Array)
            Dim result(source.Length * 4 - 1) As Byte
            For i As Integer = 0 To source.Length - 1
                Dim b = BitConverter.GetBytes(CSng(source.GetValue(i)))
                Array.Copy(b, 0, result, i * 4, 4)
            Next
            bytes = result
            Return True
        End Function

        ''' <summary>The same as IEEEtoBinary: 32-bit IEEE values.</summary>
        Public Shared Function IEEE32toBinary(ByVal values As Object, ByRef bytes As Byte()) As Boolean
            Return IEEEtoBinary(values, bytes)
        End Function

        ''' <summary>One value as its four IEEE single-precision bytes.</summary>
        Public Shared Sub NumberToieee(ByVal value As Single, ByRef bytes As Byte())
            bytes = BitConverter.GetBytes(value)
        End Sub


        ''' <summary>
        ''' Whether the asset section has a baseline test of the test type (the data layer's
        ''' getBelmeMexBaselineTestDataDataSet); the baseline's data set comes back in baseline_dataset.
        ''' </summary>
        Public Shared Function isTestEventBaselineExist(ByVal pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String,
                                                        ByVal asset_name As String, ByVal section_id As String, ByVal test_type_id As String,
                                                        ByVal min_gmt_event As String, ByVal max_gmt_event As String, ByVal count_only As Boolean,
                                                        ByVal test_name As String, ByRef message As String, ByRef baseline_dataset As DataSet) As Boolean
            Try
                baseline_dataset = pdo.getBelmeMexBaselineTestDataDataSet(asset_org_site, asset_uuid, section_id, test_type_id, min_gmt_event)
                If baseline_dataset Is Nothing Then Return False
                For Each table As DataTable In baseline_dataset.Tables
                    If table.Rows.Count > 0 Then Return True
                Next
                Return False
            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>The first method of obj (its own Friend ones too) whose name is in names (case-insensitive when ignore_case).</summary>
        Public Shared Function getMember(ByVal obj As Object, ByVal names() As String, ByVal ignore_case As Boolean) As Reflection.MethodInfo
            If obj Is Nothing Then Return Nothing
            Dim type As Type = If(TypeOf obj Is Type, CType(obj, Type), obj.GetType())
            Dim flags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static
            If ignore_case Then flags = flags Or Reflection.BindingFlags.IgnoreCase
            For Each name In names
                Dim method = type.GetMethod(name, flags)
                If method IsNot Nothing Then Return method
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The channel items (rows of channel_items) of the section that serve the test type: those whose
        ''' test_type_id is the test's (or not set) and whose belmemex_as_sect_id is the section's (or not set).
        ''' </summary>
        Public Shared Function hasValidApplicationType(ByVal test_type_id As Object, ByVal section_id As Object, ByVal channel_items As DataTable,
                                                       Optional ByVal scm_config_dataset As DataSet = Nothing) As DataTable
            Dim result As DataTable = channel_items.Clone()
            result.TableName = "BELMEMEXChannels"
            For Each row As DataRow In channel_items.Rows
                Dim fits As Boolean = True
                If channel_items.Columns.Contains("test_type_id") AndAlso Not IsDBNull(row("test_type_id")) Then fits = CStr(row("test_type_id")) = CStr(test_type_id)
                If fits AndAlso channel_items.Columns.Contains("belmemex_as_sect_id") AndAlso Not IsDBNull(row("belmemex_as_sect_id")) Then fits = CStr(row("belmemex_as_sect_id")) = CStr(section_id)
                If fits Then result.ImportRow(row)
            Next
            Return result
        End Function
    End Class

End Namespace
