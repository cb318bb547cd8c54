' Builds a cost analysis section report laid out in code. reportinitialize adds a page header, a
' detail and a footer section and places the title in the header, and populateFormFields then
' fills the detail with rows of labels. Each row is placed by addLine at a running top position in
' inches, which addLine advances by 0.22, so rows stack in the order of the calls. addFigure gives
' addLine the same figure formatted for the existing side and for the replacement side. The cost
' analysis object is read late-bound, so a missing member fails only at run time.
Imports GrapeCity.ActiveReports.SectionReportModel
Namespace belmemex.report
    ''' <summary>
    ''' The cost analysis report (showCostAnaylsisReport): the agent and date, then the figures of the cost analysis
    ''' window's Cost Analysis tab, formatted as the window shows them (034 FormCostAnalysis.PopulateTextFields), for the
    ''' existing motor and the replacement side by side, on the values chosen for each (0 nameplate, 1 measured or estimated).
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
            ' Heights and positions are in inches; 0.6 leaves room for the 0.3-inch title placed
            ' at 0.1.
            _header.Height = 0.6F
            _header.Controls.Add(New Label() With {.Name = "TitleLabel", .Text = Title, .Location = New PointF(0.2F, 0.1F), .Size = New SizeF(7.0F, 0.3F), .Style = "font-size: 14pt; font-weight: bold;"})
        End Sub

        Public Sub populateFormFields(ByVal CAO As Object, ByVal selectedExisting As Short, ByVal selectedReplacement As Short, ByVal agent As String)
            ' top is passed ByRef to every addLine, which moves it down one row per call.
            Dim top As Single = 0.1F
            addLine(MultiLang.Translate("Prepared by"), agent, top)
            addLine(MultiLang.Translate("Date"), BelmemexTimeZoneInformation.FormatDisplayDateTime(DateTime.Now), top)
            ' Without a cost analysis object, only the preparer and date rows are written.
            If CAO IsNot Nothing Then
                ' The cost analysis object (034 CostAnalysisObject), read late-bound: each side's asset, energy profile and
                ' accounting, and the bottom line (AccountingInfo).
                Dim existing As Object = CAO.ExistingAsset
                Dim replacement As Object = CAO.ReplacementAsset
                ' Leaves an extra 0.1-inch gap before the two-column block.
                top += 0.1F
                addLine("", MultiLang.Translate("Existing"), top, MultiLang.Translate("Replacement"))
                addLine(MultiLang.Translate("Motor name"), CStr(existing.Asset.NameplateIdentification.MotorName), top, CStr(replacement.Asset.NameplateIdentification.MotorName))
                ' 0 prints Nameplate; any other value prints Measured for the existing motor and
                ' Estimated for the replacement.
                addLine(MultiLang.Translate("Motor values"), MultiLang.Translate(If(selectedExisting = 0, "Nameplate", "Measured")), top, MultiLang.Translate(If(selectedReplacement = 0, "Nameplate", "Estimated")))
                addFigure("Energy price", Function(side) FormatCurrency(side.EnergyProfile.EnergyPrice, 5), existing, replacement, top)
                addFigure("Monthly demand", Function(side) FormatCurrency(side.EnergyProfile.MonthlyDemand, 2), existing, replacement, top)
                addFigure("Peak demand months", Function(side) CStr(side.EnergyProfile.PeakDemandMonths), existing, replacement, top)
                addFigure("Annual energy (kWh)", Function(side) FormatNumber(side.Accounting.AnnualEnergyUsage, 2), existing, replacement, top)
                addFigure("Annual demand charges", Function(side) FormatCurrency(side.Accounting.AnnualDemandCharges, 2), existing, replacement, top)
                addFigure("Annual energy cost", Function(side) FormatCurrency(side.Accounting.TotalAnnualEnergyCost, 2), existing, replacement, top)
                addFigure("Repair or replace", Function(side) FormatCurrency(side.Accounting.RepairReplace, 2), existing, replacement, top)
                addFigure("Removal, installation", Function(side) FormatCurrency(side.Accounting.RemoveInstall, 2), existing, replacement, top)
                addFigure("Discount", Function(side) FormatPercent(side.Accounting.Discount), existing, replacement, top)
                addFigure("Less salvage, rebate", Function(side) FormatCurrency(side.Accounting.Salvage, 2), existing, replacement, top)
                addFigure("Miscellaneous", Function(side) FormatCurrency(side.Accounting.MiscCosts, 2), existing, replacement, top)
                addFigure("Final motor cost", Function(side) FormatCurrency(side.Accounting.FinalCostMotor, 2), existing, replacement, top)
                addFigure("Total cost", Function(side) FormatCurrency(side.Accounting.TotalCost, 2), existing, replacement, top)
                ' Leaves an extra 0.1-inch gap between the side-by-side figures and the
                ' single-column bottom line.
                top += 0.1F
                ' The window shows the cost difference with its sign turned (a dearer replacement below zero).
                addLine(MultiLang.Translate("Annual savings"), FormatCurrency(CAO.AccountingInfo.AnnualSavings, 2), top)
                addLine(MultiLang.Translate("Cost difference"), FormatCurrency(-CAO.AccountingInfo.CostDifference, 2), top)
                addLine(MultiLang.Translate("Simple payback (years)"), FormatNumber(CAO.AccountingInfo.SimplePayback, 2), top)
                addLine(MultiLang.Translate("Interest rate (%)"), FormatPercent(CAO.AccountingInfo.InterestRate), top)
                addLine(MultiLang.Translate("Capital recovery (per year)"), FormatNumber(CAO.AccountingInfo.CapitalRecovery, 2), top)
            End If
            ' The detail height follows the last row plus a 0.1-inch margin; with only the two
            ' opening rows, top ends at 0.54 and the height is 0.64.
            _detail.Height = top + 0.1F
        End Sub

        ''' <summary>
        ''' With a replacement value, the value column narrows to 2 inches and a third label at 5.4
        ''' holds the replacement value; with Nothing, the value spans 4 inches. An empty string
        ''' still gives three columns.
        ''' </summary>
        Private Sub addLine(ByVal name As String, ByVal value As String, ByRef top As Single, Optional ByVal replacement_value As String = Nothing)
            _detail.Controls.Add(New Label() With {.Text = name, .Location = New PointF(0.2F, top), .Size = New SizeF(3.0F, 0.2F), .Style = bold})
            _detail.Controls.Add(New Label() With {.Text = value, .Location = New PointF(3.3F, top), .Size = New SizeF(If(replacement_value Is Nothing, 4.0F, 2.0F), 0.2F)})
            If replacement_value IsNot Nothing Then _detail.Controls.Add(New Label() With {.Text = replacement_value, .Location = New PointF(5.4F, top), .Size = New SizeF(2.0F, 0.2F)})
            top += 0.22F
        End Sub

        ''' <summary>One figure of both motors (the existing one's, then the replacement's) under the window's caption.</summary>
        Private Sub addFigure(ByVal caption As String, ByVal figure As Func(Of Object, String), ByVal existing As Object, ByVal replacement As Object, ByRef top As Single)
            ' Only the caption is translated; the figures come already formatted from the lambda,
            ' which is called once for each side.
            addLine(MultiLang.Translate(caption), figure(existing), top, figure(replacement))
        End Sub
    End Class
End Namespace
