' Shows a modal dialog that asks for an asset's power factor, service factor and efficiency when
' its stored numeric data has none for them. On load, it looks up three rows of the as_num_data
' table by type id. Each row is bound to the input control whose Tag holds that id, and the
' control is either prefilled or enabled, depending on the stored value. A field is checked when
' it loses focus or on Enter or Tab, which colours it by range and reruns RunChecks to copy
' in-range values into insData. The caller must supply the DataSet and insData before calling
' init.
Imports belmemex.util

Public Class FormInsufficientData
    ''' <summary>
    ''' DataSet whose as_num_data table supplies the data_value, min_value, max_value, list_style
    ''' and decimal_point columns read in Load and CheckValues.
    ''' </summary>
    Private asset As DataSet
    ''' <summary>
    ''' Receives each value that passes RunChecks; the caller reads it after the dialog closes.
    ''' </summary>
    Public insData As InsufficientData
    Private cancelExits As Boolean
#Region "Constructors"
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region
#Region "InterfaceMethods"
    Public Sub setAssetDSRef(ByVal asset As Object)
        Me.asset = asset
    End Sub
    Public Sub setInsData(ByRef insData As InsufficientData)
        Me.insData = insData
    End Sub
    ''' <summary>
    ''' ShowDialog blocks until the dialog closes, so Focus and the button change run only
    ''' afterwards. The asset DataSet must already be set, because Load reads it as soon as the
    ''' dialog is shown.
    ''' </summary>
    Public Sub init()
        Me.setAssetDSRef(asset)
        Me.CenterToScreen()
        Me.TopMost = True
        ShowDialog()
        Me.Focus()
        btnOK.Enabled = False
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog. The failure message box has only an OK button,
    ''' so its result is also OK and the dialog closes with OK either way, leaving out-of-range
    ''' fields unset in insData.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If RunChecks() Then
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            DialogResult = MessageBox.Show(MultiLang.Translate("Missing values still remain. The calculations may be incorrect."), MultiLang.Translate("Missing Data!"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Sub

    Private serviceFactorValues As List(Of Double)

    ''' <summary>
    ''' success is set when a check fails, so the function returns True only when all three fields
    ''' are in range. Each passing field is still written to insData when another field fails. An
    ''' exception is swallowed and the function falls through, returning the default False.
    ''' </summary>
    Private Function RunChecks() As Boolean
        Try
            Dim success As Boolean = False
            If CheckValues(tbPowerFactor) Then
                insData.powerFactor = tbPowerFactor.Text
            Else
                success = True
            End If
            If CheckValues(serviceFactorCBox) Then
                insData.serviceFactor = serviceFactorCBox.Text

            Else
                success = True
            End If
            If CheckValues(tbEfficiency) Then
                insData.efficiency = tbEfficiency.Text
            Else
                success = True
            End If
            If Not success Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

        End Try

    End Function


#End Region

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' sender must be a control whose Tag is a DataRow set in Load. A string Tag, a missing column
    ''' or unparseable text throws and yields False. Both limits are inclusive: with min 0.5 and max
    ''' 1.5, "1.5" passes and "1.55" fails.
    ''' </summary>
    Private Function CheckValues(ByVal sender As Object) As Boolean
        Try
            Dim minValue, maxValue As Double
            Dim row As System.Data.DataRow = sender.tag
            minValue = row("min_value")
            maxValue = row("max_value")
            Dim value As Double = MultiLang.ParseNumberToInvariantCulture(sender.text)
            If value >= minValue And value <= maxValue Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub FormInsufficientData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim as_num_data As DataTable = asset.Tables("as_num_data")
            ' Each pair holds a type id, which is matched against control Tags, and the row found
            ' for it. Length counts all six cells, so halving it gives the three ids, and y runs
            ' from 0 to 2.
            Dim num_belmemex_as_id = New Object(,) {{12, Nothing}, {11, Nothing}, {6, Nothing}}
            Dim zero As Double = 0.0
            Dim y As Integer
            For y = 0 To (num_belmemex_as_id.Length / 2) - 1
                Dim row As System.Data.DataRow = Nothing
                Try
                    ' With no matching row, row stays Nothing. The matching control is then only
                    ' enabled and keeps its id string Tag.
                    row = as_num_data.Select("belmemex_as_nc_type_id = '" & num_belmemex_as_id(y, 0) & "'")(0)
                    num_belmemex_as_id(y, 1) = row
                Catch ex As Exception

                End Try

                ' Every control in the group box must carry a Tag, because a Nothing Tag throws
                ' and sends execution to the catch block.
                For Each c As Windows.Forms.Control In gboxInputs.Controls
                    'set control's tag = row if the tag matches
                    If c.Tag.Equals(num_belmemex_as_id(y, 0).ToString) Then
                        If row Is Nothing Then
                            c.Enabled = True
                            Continue For
                        End If
                        c.Tag = row
                        ' Equals on boxed values also compares types, so the zero test matches
                        ' only a Double 0.0. A stored DBNull or zero counts as missing and must be
                        ' entered by the user.
                        If row.Item("data_value").Equals(DBNull.Value) Or row.Item("data_value").Equals(zero) Then
                            c.Enabled = True
                            Dim type As Byte = 2
                            ' list_style matches only when the column holds a Byte, which is why
                            ' type is declared Byte. Style 2 means the control is a ComboBox to
                            ' fill.
                            If row.Item("list_style").Equals(type) Then
                                Dim comboBx As Windows.Forms.ComboBox = c

                                comboBx.Items.Clear()
                                Dim min_value, max_value, decimal_point As Object
                                min_value = row.Item("min_value")
                                max_value = row.Item("max_value")
                                decimal_point = row.Item("decimal_point")
                                ' Items run from min_value upward in 0.05 steps while below
                                ' max_value, each shown with decimal_point digits. With min 0.5
                                ' and 2 digits, the list starts "0.50", "0.55".
                                Dim step1 As Single = min_value
                                Do While step1 < max_value
                                    comboBx.Items.Add(FormatNumber(step1, CInt(decimal_point), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
                                    step1 += 0.05
                                Loop
                            Else
                            End If
                        Else
                            ' A stored nonzero value is shown as the field's text, and the
                            ' control's enabled state is left as it was.
                            c.Text = row.Item("data_value")
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any failure while binding, such as a missing table, enables every input and fills an
            ' empty service factor list from 0.5 while below 1.55 in 0.05 steps. Tags that were
            ' not replaced stay strings, so CheckValues fails for those fields.
            For Each c As Windows.Forms.Control In gboxInputs.Controls
                c.Enabled = True
                If serviceFactorCBox.Items.Count < 1 Then
                    Dim s As Single = 0.5
                    Do While s < 1.55
                        serviceFactorCBox.Items.Add(FormatNumber(s))
                        s += 0.05
                    Loop
                End If
            Next
        End Try
    End Sub

    Private Sub servicefactorcbox_Leave(sender As Object, e As EventArgs) Handles serviceFactorCBox.Leave
        HandleServiceFactor(sender)
    End Sub

    ''' <summary>
    ''' Enter validates and moves focus to the next control; Tab validates and is marked handled.
    ''' Leave also validates, so a field is checked whenever focus leaves it.
    ''' </summary>
    Private Sub serviceFactorCBox_KeyDown(sender As Object, e As KeyEventArgs) Handles serviceFactorCBox.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                HandleServiceFactor(sender)
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Tab Then
                HandleServiceFactor(sender)
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tbEfficiency_Leave(sender As Object, e As EventArgs) Handles tbEfficiency.Leave
        HandleEfficiency(sender)
    End Sub

    Private Sub tbEfficiency_KeyDown(sender As Object, e As KeyEventArgs) Handles tbEfficiency.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                HandleEfficiency(sender)
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Tab Then
                HandleEfficiency(sender)
                e.Handled = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tbPowerFactor_Leave(sender As Object, e As EventArgs) Handles tbPowerFactor.Leave
        HandlePowerFactor(sender)
    End Sub

    Private Sub tbPowerFactor_KeyDown(sender As Object, e As KeyEventArgs) Handles tbPowerFactor.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                HandlePowerFactor(sender)
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Tab Then
                HandlePowerFactor(sender)
                e.Handled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Colours the field by its row's limits. RunChecks in Finally then updates insData whatever
    ''' happened, and its result is not used here.
    ''' </summary>
    Private Sub HandleServiceFactor(sender As ComboBox)
        Try
            If CheckValues(sender) Then
                sender.BackColor = Color.White
            Else
                sender.BackColor = Color.OrangeRed
            End If
        Catch ex As Exception
            sender.BackColor = Color.OrangeRed

        Finally

            RunChecks()
        End Try
    End Sub

    ''' <summary>
    ''' The colour uses a fixed -1 to 1 range, while RunChecks still applies the row's min_value and
    ''' max_value.
    ''' </summary>
    Private Sub HandlePowerFactor(sender As TextBox)
        Try
            Dim value As Double = MultiLang.ParseNumberToInvariantCulture(sender.Text)
            If value >= -1 And value <= 1 Then
                sender.BackColor = Color.White
            Else
                sender.BackColor = Color.OrangeRed
            End If
        Catch ex As Exception
            sender.BackColor = Color.OrangeRed

        Finally

            RunChecks()
        End Try
    End Sub

    ''' <summary>
    ''' Values in (0, 1] are kept as they are. Anything else outside (1, 100], including zero and
    ''' negatives, is marked red.
    ''' </summary>
    Private Sub HandleEfficiency(sender As TextBox)
        Try
            Dim value As Double = MultiLang.ParseNumberToInvariantCulture(sender.Text)
            Dim success As Boolean = False
            ' Values above 1 up to 100 are read as percentages and divided by 100. For example,
            ' 85 becomes 0.85.
            If value <= 1 And value > 0 Then
                success = True
            ElseIf value <= 100 And value > 1 Then
                ' 100 becomes 1.0 and the loop stops, because it runs only while the value is
                ' above 1.
                Do While value > 1
                    If value > 0 Then
                        value /= 100
                    End If
                    success = True
                Loop
            Else
                success = False
            End If
            ' The normalised value is written back, so typing 85 leaves 0.85 in the field before
            ' RunChecks reads it.
            sender.Text = value
            If success Then
                sender.BackColor = Color.White
            Else
                sender.BackColor = Color.OrangeRed
            End If
        Catch ex As Exception
            sender.BackColor = Color.OrangeRed
        Finally

            RunChecks()
        End Try
    End Sub

End Class
