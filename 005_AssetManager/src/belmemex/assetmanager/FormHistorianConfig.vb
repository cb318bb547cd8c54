' Runs a settings dialog for historian chart options, kept as JSON in a text file under the "req"
' folder beside the running assembly. On load the file is deserialized into userConfig, the combo
' boxes are filled from the shared option tables, and stored values are matched back to list
' positions. On save, each control is read back by selected index into the same tables, so combo
' item order must stay equal to table order. The color buttons only change panel colors, and
' nothing reaches the file until Save. A failure in loading or saving shows a translated error box
' instead of throwing.
Imports Newtonsoft.Json
Imports belmemex.util

Namespace belmemex.assetmanager
Public Class FormHistorianConfig

    ''' <summary>
    ''' Each display label is paired with the scale saved as TextScale, and the combo index equals
    ''' the array index, so picking "Large" (index 2) saves 1.2.
    ''' </summary>
    Private Shared ReadOnly _textSizeOptions As Tuple(Of String, Double)() = {
        Tuple.Create("Small", 0.85),
        Tuple.Create("Default", 1.0),
        Tuple.Create("Large", 1.2),
        Tuple.Create("Extra Large", 1.4),
        Tuple.Create("Huge", 1.6)
    }

    ''' <summary>
    ''' Each value appears in the thickness combos as text formatted "0.0", and the selected index
    ''' maps straight back into this array.
    ''' </summary>
    Private Shared ReadOnly _thicknessOptions As Single() = {1.0F, 1.5F, 2.0F, 2.5F, 3.0F, 4.0F, 5.0F}

    ''' <summary>
    ''' Item1 is the label shown to the user and Item2 is the name persisted as the line style, so
    ''' "Dense Dashed" is stored as "DenselyDashed".
    ''' </summary>
    Private Shared ReadOnly _lineStyleOptions As Tuple(Of String, String)() = {
        Tuple.Create("Solid", "Solid"),
        Tuple.Create("Dashed", "Dashed"),
        Tuple.Create("Dotted", "Dotted"),
        Tuple.Create("Dense Dashed", "DenselyDashed")
    }

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Replaced during load by the object read from the file and filled from the controls on save,
    ''' so a caller can read it after the dialog returns OK.
    ''' </summary>
    Public userConfig As New clsCustomHistorian

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Try
            Dim lineColor = pnlLineColor.BackColor
            Dim cursorLineColor = pnlCursorLineColor.BackColor

            ' Colors are stored as "#RRGGBB" strings, so any alpha in the panel color is not kept.
            userConfig.LineColor = ColorToHex(lineColor)
            userConfig.CusorLineColor = ColorToHex(cursorLineColor)
            userConfig.LockYAxisToZero = chkLockYAxisToZero.Checked

            ' An index outside the table, such as -1 when nothing is selected, saves the default
            ' scale 1.0.
            If cboTextSize.SelectedIndex >= 0 AndAlso cboTextSize.SelectedIndex < _textSizeOptions.Length Then
                userConfig.TextScale = _textSizeOptions(cboTextSize.SelectedIndex).Item2
            Else
                userConfig.TextScale = 1.0
            End If

            userConfig.ShowWarningAbove = chkShowWarningAbove.Checked
            userConfig.ShowWarningBelow = chkShowWarningBelow.Checked
            userConfig.ShowAlertAbove = chkShowAlertAbove.Checked
            userConfig.ShowAlertBelow = chkShowAlertBelow.Checked
            userConfig.WarningLineColor = ColorToHex(pnlWarningColor.BackColor)
            userConfig.AlertLineColor = ColorToHex(pnlAlertColor.BackColor)
            userConfig.WarningLineThickness = SelectedThickness(cboWarningThickness, 2.0F)
            ' The 2.2 fallback is used only when no thickness is selected.
            userConfig.AlertLineThickness = SelectedThickness(cboAlertThickness, 2.2F)
            userConfig.WarningLineStyle = SelectedLineStyle(cboWarningStyle, "DenselyDashed")
            userConfig.AlertLineStyle = SelectedLineStyle(cboAlertStyle, "Solid")

            Dim json As String = JsonConvert.SerializeObject(userConfig)
            ' This path must be built exactly as in the Load handler so that both read and write
            ' the same file.
            Dim path As String = System.IO.Directory.GetParent(
                    System.Reflection.Assembly.GetExecutingAssembly().Location).ToString()
            path = IO.Path.Combine(path, "req", "HistorianConfiguration.txt")

            If Not IO.File.Exists(path) Then
                IO.File.Create(path).Dispose()
            End If

            IO.File.WriteAllText(path, json)
            ' Setting DialogResult before Close lets the caller of ShowDialog see OK; if anything
            ' above throws, the dialog stays open after the message.
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Failed to save configuration"), MultiLang.Translate("Historian"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        DialogResult = DialogResult.Cancel
        Close()

    End Sub

    Private Sub FormHistorianConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            Dim path As String = System.IO.Directory.GetParent(
                    System.Reflection.Assembly.GetExecutingAssembly().Location).ToString()
            path = IO.Path.Combine(path, "req", "HistorianConfiguration.txt")

            ' When the file is missing, an empty one is created, and on a later load an empty file
            ' deserializes to Nothing, which the next check handles.
            If System.IO.File.Exists(path) Then
                Dim json As String = System.IO.File.ReadAllText(path)
                userConfig = JsonConvert.DeserializeObject(Of clsCustomHistorian)(json)
            Else
                System.IO.File.Create(path).Dispose()
            End If

            ' With no stored config a fresh default object is used and the line panels keep their
            ' designer colors; otherwise a LineColor string that FromHtml cannot parse throws and
            ' skips the rest of the form setup.
            If userConfig Is Nothing Then
                userConfig = New clsCustomHistorian()
            Else
                pnlLineColor.BackColor =
                    System.Drawing.ColorTranslator.FromHtml(userConfig.LineColor)
                pnlCursorLineColor.BackColor =
                    System.Drawing.ColorTranslator.FromHtml(userConfig.CusorLineColor)
            End If

            chkLockYAxisToZero.Checked = (userConfig IsNot Nothing AndAlso userConfig.LockYAxisToZero)

            cboTextSize.Items.Clear()
            For Each item In _textSizeOptions
                cboTextSize.Items.Add(item.Item1)
            Next

            ' A missing or non-positive scale counts as 1.0, and matching uses a 0.001 tolerance:
            ' a stored 1.2 selects "Large", while 1.3 matches nothing and falls back to the entry
            ' equal to 1.0, "Default" at index 1.
            Dim targetScale As Double = If((userConfig IsNot Nothing AndAlso userConfig.TextScale > 0), userConfig.TextScale, 1.0)
            Dim foundIndex As Integer = -1
            For idx As Integer = 0 To _textSizeOptions.Length - 1
                If Math.Abs(_textSizeOptions(idx).Item2 - targetScale) < 0.001 Then
                    foundIndex = idx
                    Exit For
                End If
            Next
            If foundIndex < 0 Then
                For idx As Integer = 0 To _textSizeOptions.Length - 1
                    If _textSizeOptions(idx).Item2 = 1.0 Then
                        foundIndex = idx
                        Exit For
                    End If
                Next
            End If
            ' If neither search finds an entry, the current selection is left as it is.
            If foundIndex >= 0 Then
                cboTextSize.SelectedIndex = foundIndex
            End If

            chkShowWarningAbove.Checked = userConfig.ShowWarningAbove
            chkShowWarningBelow.Checked = userConfig.ShowWarningBelow
            chkShowAlertAbove.Checked = userConfig.ShowAlertAbove
            chkShowAlertBelow.Checked = userConfig.ShowAlertBelow

            ' A blank or unparsable stored color falls back to these fixed RGB defaults.
            pnlWarningColor.BackColor = ParseHexSafe(userConfig.WarningLineColor, Color.FromArgb(222, 192, 0))
            pnlAlertColor.BackColor = ParseHexSafe(userConfig.AlertLineColor, Color.FromArgb(220, 20, 60))

            cboWarningThickness.Items.Clear()
            cboAlertThickness.Items.Clear()
            For Each t In _thicknessOptions
                cboWarningThickness.Items.Add(t.ToString("0.0"))
                cboAlertThickness.Items.Add(t.ToString("0.0"))
            Next
            ' A stored value of zero or less uses the fallback, and the nearest table entry is
            ' chosen, so the alert fallback 2.2 selects 2.0 (0.2 away) rather than 2.5 (0.3 away).
            cboWarningThickness.SelectedIndex = NearestThicknessIndex(userConfig.WarningLineThickness, 2.0F)
            cboAlertThickness.SelectedIndex = NearestThicknessIndex(userConfig.AlertLineThickness, 2.2F)

            cboWarningStyle.Items.Clear()
            cboAlertStyle.Items.Clear()
            For Each s In _lineStyleOptions
                cboWarningStyle.Items.Add(s.Item1)
                cboAlertStyle.Items.Add(s.Item1)
            Next
            cboWarningStyle.SelectedIndex = LineStyleIndex(userConfig.WarningLineStyle, "DenselyDashed")
            cboAlertStyle.SelectedIndex = LineStyleIndex(userConfig.AlertLineStyle, "Solid")
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Failed to load configuration"), MultiLang.Translate("Historian"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Each color button seeds the shared ColorDialog1 with its panel's current color and changes
    ''' the panel only when the user confirms with OK.
    ''' </summary>
    Private Sub btnChangeLineColor_Click(sender As Object, e As EventArgs) Handles btnChangeLineColor.Click

        ColorDialog1.Color = pnlLineColor.BackColor

        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            pnlLineColor.BackColor = ColorDialog1.Color
        End If

    End Sub
    Private Sub btnChangeCursorColor_Click(sender As Object, e As EventArgs) Handles btnChangeCursorColor.Click

        ColorDialog1.Color = pnlCursorLineColor.BackColor

        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            pnlCursorLineColor.BackColor = ColorDialog1.Color
        End If

    End Sub

    Private Sub btnChangeWarningColor_Click(sender As Object, e As EventArgs) Handles btnChangeWarningColor.Click

        ColorDialog1.Color = pnlWarningColor.BackColor

        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            pnlWarningColor.BackColor = ColorDialog1.Color
        End If

    End Sub

    Private Sub btnChangeAlertColor_Click(sender As Object, e As EventArgs) Handles btnChangeAlertColor.Click

        ColorDialog1.Color = pnlAlertColor.BackColor

        If ColorDialog1.ShowDialog() = DialogResult.OK Then
            pnlAlertColor.BackColor = ColorDialog1.Color
        End If

    End Sub

    Private Shared Function ColorToHex(c As Color) As String
        ' Each channel is written as two uppercase hex digits, so (222, 192, 0) becomes "#DEC000".
        Return String.Format("#{0:X2}{1:X2}{2:X2}", c.R, c.G, c.B)
    End Function

    ''' <summary>
    ''' Trims the input before parsing, and any parse error returns the fallback instead of
    ''' propagating.
    ''' </summary>
    Private Shared Function ParseHexSafe(hex As String, fallback As Color) As Color
        If String.IsNullOrWhiteSpace(hex) Then Return fallback
        Try
            Return ColorTranslator.FromHtml(hex.Trim())
        Catch
            Return fallback
        End Try
    End Function

    ''' <summary>
    ''' Scans the whole table for the smallest difference. Because the comparison is strict, a tie
    ''' keeps the earlier entry, so 2.25 picks 2.0 at index 2 rather than 2.5.
    ''' </summary>
    Private Shared Function NearestThicknessIndex(value As Single, fallback As Single) As Integer
        If _thicknessOptions Is Nothing OrElse _thicknessOptions.Length = 0 Then Return 0
        Dim target As Single = If(value > 0F, value, fallback)
        Dim bestIndex As Integer = 0
        Dim bestDelta As Single = Math.Abs(_thicknessOptions(0) - target)
        For idx As Integer = 1 To _thicknessOptions.Length - 1
            Dim delta As Single = Math.Abs(_thicknessOptions(idx) - target)
            If delta < bestDelta Then
                bestDelta = delta
                bestIndex = idx
            End If
        Next
        Return bestIndex
    End Function

    ''' <summary>
    ''' Reverses NearestThicknessIndex by reading the value at the selected index, which works only
    ''' because the combo items were added in table order.
    ''' </summary>
    Private Shared Function SelectedThickness(cbo As ComboBox, fallback As Single) As Single
        Dim idx As Integer = cbo.SelectedIndex
        If idx < 0 OrElse idx >= _thicknessOptions.Length Then Return fallback
        Return _thicknessOptions(idx)
    End Function

    ''' <summary>
    ''' Looks for the trimmed persisted name first, then the fallback name, then returns index 0
    ''' ("Solid"). All comparisons ignore case, so "dotted" returns index 2.
    ''' </summary>
    Private Shared Function LineStyleIndex(persisted As String, fallback As String) As Integer
        Dim target As String = If(String.IsNullOrWhiteSpace(persisted), fallback, persisted.Trim())
        For idx As Integer = 0 To _lineStyleOptions.Length - 1
            If String.Equals(_lineStyleOptions(idx).Item2, target, StringComparison.OrdinalIgnoreCase) Then
                Return idx
            End If
        Next
        For idx As Integer = 0 To _lineStyleOptions.Length - 1
            If String.Equals(_lineStyleOptions(idx).Item2, fallback, StringComparison.OrdinalIgnoreCase) Then
                Return idx
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Returns the persisted name (Item2), not the label shown in the combo, which keeps the saved
    ''' value readable by LineStyleIndex.
    ''' </summary>
    Private Shared Function SelectedLineStyle(cbo As ComboBox, fallback As String) As String
        Dim idx As Integer = cbo.SelectedIndex
        If idx < 0 OrElse idx >= _lineStyleOptions.Length Then Return fallback
        Return _lineStyleOptions(idx).Item2
    End Function

End Class
End Namespace
