Imports GrapeCity.ActiveReports.SectionReportModel
Namespace belmemex.report
    ''' <summary>
    ''' The cost analysis report (showCostAnaylsisReport): the agent and date in the header, then one line per
    ''' public value of the cost analysis object; a list of values shows the chosen existing motor's and the
    ''' chosen replacement's entries.
    ''' </summary>
    Public Class CostAnalysisReport
        Inherits BaseReport

        Private ReadOnly _header As New PageHeader()
        Private ReadOnly _detail As New Detail()
        Private ReadOnly _footer As New PageFooter()

        Public Sub reportinitialize()
            Title = MultiLang.Translate("Cost Analysis")
            Sections.Add(_header)
            Sections.Add(_detail)
            Sections.Add(_footer)
            _header.Height = 0.6F
            _header.Controls.Add(New Label() With {.Name = "TitleLabel", .Text = Title, .Location = New PointF(0.2F, 0.1F), .Size = New SizeF(7.0F, 0.3F), .Style = "font-size: 14pt; font-weight: bold;"})
        End Sub

        Public Sub populateFormFields(ByVal CAO As Object, ByVal selectedExisting As Short, ByVal selectedReplacement As Short, ByVal agent As String)
            Dim top As Single = 0.1F
            addLine(MultiLang.Translate("Prepared by"), agent, top)
            addLine(MultiLang.Translate("Date"), BelmemexTimeZoneInformation.FormatDisplayDateTime(DateTime.Now), top)
            If CAO IsNot Nothing Then
                For Each member As Reflection.MemberInfo In CAO.GetType().GetMembers(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
                    Dim value As Object
                    If TypeOf member Is Reflection.FieldInfo Then
                        value = CType(member, Reflection.FieldInfo).GetValue(CAO)
                    ElseIf TypeOf member Is Reflection.PropertyInfo AndAlso CType(member, Reflection.PropertyInfo).CanRead AndAlso CType(member, Reflection.PropertyInfo).GetIndexParameters().Length = 0 Then
                        value = CType(member, Reflection.PropertyInfo).GetValue(CAO, Nothing)
                    Else
                        Continue For
                    End If
                    If TypeOf value Is Array Then
                        Dim values As Array = CType(value, Array)
                        If selectedExisting >= 0 AndAlso selectedExisting < values.Length Then addLine(member.Name & " (" & MultiLang.Translate("existing") & ")", Convert.ToString(values.GetValue(selectedExisting)), top)
                        If selectedReplacement >= 0 AndAlso selectedReplacement < values.Length Then addLine(member.Name & " (" & MultiLang.Translate("replacement") & ")", Convert.ToString(values.GetValue(selectedReplacement)), top)
                    ElseIf value Is Nothing OrElse TypeOf value Is String OrElse value.GetType().IsPrimitive OrElse TypeOf value Is Decimal OrElse TypeOf value Is DateTime Then
                        addLine(member.Name, Convert.ToString(value), top)
                    End If
                Next
            End If
            _detail.Height = top + 0.1F
        End Sub

        Private Sub addLine(ByVal name As String, ByVal value As String, ByRef top As Single)
            _detail.Controls.Add(New Label() With {.Text = name, .Location = New PointF(0.2F, top), .Size = New SizeF(3.0F, 0.2F), .Style = bold})
            _detail.Controls.Add(New Label() With {.Text = value, .Location = New PointF(3.3F, top), .Size = New SizeF(4.0F, 0.2F)})
            top += 0.22F
        End Sub
    End Class
End Namespace
