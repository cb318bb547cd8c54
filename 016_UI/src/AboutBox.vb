' Shows the about form: licensing details in fixed labels, and a row of three labels for each
' activated technology. formInitialize copies non-empty licensing fields into labels that already
' exist on the form. SetActivatedTechLabel builds new labels from a collection of data tables and
' stacks them in PanelActivatedTech. The two methods share only the form's controls, so they can
' be called in either order.
Imports belmemex.data
Imports belmemex.util

Partial Public NotInheritable Class AboutBox
    ''' <summary>
    ''' These three arrays are index-aligned. For table i, the type label, the detail-name label and
    ''' the detail-value label all sit at index i. SetActivatedTechLabel resizes the arrays on each
    ''' call.
    ''' </summary>
    Dim lblActivatedTech() As Label = New Label(0) {}
    Dim lblTechDetailName() As Label = New Label(0) {}
    Dim lblTechDetail() As Label = New Label(0) {}
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' A null or empty field leaves that label's designer text unchanged. The incoming_licensing
    ''' argument itself must not be Nothing.
    ''' </summary>
    Public Sub formInitialize(ByVal incoming_licensing As Licensing)
        If Not String.IsNullOrEmpty(incoming_licensing.LicensedToName) Then
            LabelLicensedTo.Text = incoming_licensing.LicensedToName
        End If

        If Not String.IsNullOrEmpty(incoming_licensing.AppModeName) Then
            LabelAppMode.Text = incoming_licensing.AppModeName
        End If

        ' In escan mode the model and serial captions are hidden and the method returns early. The
        ' model and serial value labels then keep their default text.
        If Not String.IsNullOrEmpty(incoming_licensing.AppMode) Then
            If incoming_licensing.AppMode = AppMode.escan Then
                lblModelCaption.Visible = False
                lblSerNumberCaption.Visible = False
                Return
            End If
        End If


        If Not String.IsNullOrEmpty(incoming_licensing.ModelName) Then
            LabelModel.Text = incoming_licensing.ModelName
        End If

        If Not String.IsNullOrEmpty(incoming_licensing.SerialNumber) Then
            LabelSerialNumber.Text = incoming_licensing.SerialNumber
        End If

    End Sub
    Public Sub SetActivatedTechLabel(ByVal tech_data_tables As DataTableCollection)

        Dim activated_tech_count As Integer = 0
        ' An upper bound of Count - 1 gives one slot per table. With zero tables the bound is -1,
        ' which makes an empty array, and the loop never runs.
        ReDim lblActivatedTech(tech_data_tables.Count - 1)
        ReDim lblTechDetailName(tech_data_tables.Count - 1)
        ReDim lblTechDetail(tech_data_tables.Count - 1)
        ' All values come from row 0 of each table, so every table needs at least one row.
        For Each tech_table As DataTable In tech_data_tables
            Dim tech_type_label As New Label
            Dim tech_detail_name_label As New Label
            Dim tech_detail_label As New Label
            lblActivatedTech(activated_tech_count) = tech_type_label
            lblTechDetailName(activated_tech_count) = tech_detail_name_label
            lblTechDetail(activated_tech_count) = tech_detail_label

            With lblActivatedTech(activated_tech_count)
                .Height = 25
                .Width = 70
                .Font = New Font("Microsoft Sans Serif", CSng(9.0), FontStyle.Regular)
                .Text = tech_table.Rows(0)("tech_type_name")
                ' Rows stack 25 pixels apart, so the third table (count 2) gets Top 50.
                .Top = activated_tech_count * lblActivatedTech(activated_tech_count).Height
                .Left = 0
                .TextAlign = ContentAlignment.MiddleLeft
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                .Visible = True
                PanelActivatedTech.Controls.Add(lblActivatedTech(activated_tech_count))
            End With

            With lblTechDetailName(activated_tech_count)
                .Height = 25
                .Width = 150
                .Font = New Font("Microsoft Sans Serif", CSng(9.0), FontStyle.Regular)
                ' A component name matching neither case leaves this label's text empty.
                Select Case tech_table.Rows(0)("componentName").ToString
                    Case ComponentName.eScanPower
                        .Text = MultiLang.Translate("Voltage: ")
                    Case ComponentName.eScanLvps
                        .Text = MultiLang.Translate("Board Version: ")
                End Select

                .Top = activated_tech_count * lblTechDetailName(activated_tech_count).Height
                ' The columns chain from left to right: the detail name starts at 75 (70 + 5).
                .Left = lblActivatedTech(activated_tech_count).Width + 5
                .TextAlign = ContentAlignment.MiddleRight
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                .Visible = True
                PanelActivatedTech.Controls.Add(lblTechDetailName(activated_tech_count))
            End With

            With lblTechDetail(activated_tech_count)
                .Height = 25
                .Width = 75
                .Font = New Font("Microsoft Sans Serif", CSng(9.0), FontStyle.Regular)

                Select Case tech_table.Rows(0)("componentName").ToString
                    Case ComponentName.eScanPower
                        ' Voltage must parse as a Double. A reading of exactly zero is displayed
                        ' as 5000. The assignment converts the integer to text implicitly.
                        If CDbl(tech_table.Rows(0)("Voltage").ToString) = 0 Then
                            .Text = 5000
                        Else
                            .Text = tech_table.Rows(0)("Voltage").ToString
                        End If

                    Case ComponentName.eScanLvps
                        .Text = tech_table.Rows(0)("BoardType").ToString
                End Select

                .Top = activated_tech_count * lblTechDetail(activated_tech_count).Height
                ' The detail value starts at 230 (75 + 150 + 5), just right of the detail name.
                .Left = lblTechDetailName(activated_tech_count).Left + lblTechDetailName(activated_tech_count).Width + 5
                .TextAlign = ContentAlignment.MiddleLeft
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left
                .Visible = True
                PanelActivatedTech.Controls.Add(lblTechDetail(activated_tech_count))
            End With

            ' The counter drives both the array index and the vertical position of the next row.
            activated_tech_count = activated_tech_count + 1
        Next
    End Sub
End Class
