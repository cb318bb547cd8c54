' Collects the form's two 3x3 grids of channel checkboxes, one processed and one raw, into
' matrices. Shared button handlers use these matrices to tick or clear a whole row or a whole
' column at once. Rows are current, phase voltage and phase-to-phase voltage, and columns are
' phases 1 to 3. Each button's Tag supplies the row or column index. AssignCheckboxesToArray must
' run before any toggle button is clicked, or the handlers index into empty matrix cells.
Partial Class SixChannelInRushForm
    Inherits Global.Emax.belmemex.emax.ClsFormControlUtil
    Implements ZenroLin.Simplified.IFormStackable, ISaveTestData

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Base disposal sits in Finally so that it still runs if disposing the component list
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    Private Sub AssignCheckboxesToArray()
        ' Row 0 holds currents, row 1 phase voltages and row 2 phase-to-phase pairs, and the
        ' column is the phase, so column 0 holds phase 1 and the 1-to-2 pair.
        _channelDisplayArray(0, 0) = cbCurrent1
        _channelDisplayArray(0, 1) = cbCurrent2
        _channelDisplayArray(0, 2) = cbCurrent3

        _channelDisplayArray(1, 0) = cbVoltage1
        _channelDisplayArray(1, 1) = cbVoltage2
        _channelDisplayArray(1, 2) = cbVoltage3

        _channelDisplayArray(2, 0) = cbVoltage1to2
        _channelDisplayArray(2, 1) = cbVoltage2to3
        _channelDisplayArray(2, 2) = cbVoltage3to1
        '-----------------------------------------------------
        _channelDisplayArrayRaw(0, 0) = cbRawCurrent1
        _channelDisplayArrayRaw(0, 1) = cbRawCurrent2
        _channelDisplayArrayRaw(0, 2) = cbRawCurrent3

        _channelDisplayArrayRaw(1, 0) = cbRawVoltage1
        _channelDisplayArrayRaw(1, 1) = cbRawVoltage2
        _channelDisplayArrayRaw(1, 2) = cbRawVoltage3

        _channelDisplayArrayRaw(2, 0) = cbRawVoltage1to2
        _channelDisplayArrayRaw(2, 1) = cbRawVoltage2to3
        _channelDisplayArrayRaw(2, 2) = cbRawVoltage3to1
    End Sub

    Private Sub ToggleRow(ByRef matrix As CheckBox(,), row As Integer, enable As Boolean)
        ' GetUpperBound(1) is the last column index, which is 2 for this 3x3 grid, so three boxes
        ' change.
        For i = 0 To matrix.GetUpperBound(1)
            matrix(row, i).Checked = enable
        Next
    End Sub

    Private Sub ToggleColumn(ByRef matrix As CheckBox(,), column As Integer, enable As Boolean)
        ' GetUpperBound(0) is the last row index, so each of the three categories is set for the
        ' chosen phase.
        For i = 0 To matrix.GetUpperBound(0)
            matrix(i, column).Checked = enable
        Next
    End Sub

    Private Sub btnTogglePhase1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTogglePhase1On.Click, btnTogglePhase2On.Click, btnTogglePhase3On.Click
        ' Tag is late-bound and converted to Integer. If the Tag is 1, the handler checks
        ' cbCurrent2, cbVoltage2 and cbVoltage2to3. A Tag outside 0 to 2 or a non-numeric Tag
        ' throws.
        Call ToggleColumn(_channelDisplayArray, sender.tag, True)
    End Sub

    Private Sub btnTogglePhase1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTogglePhase1Off.Click, btnTogglePhase2Off.Click, btnTogglePhase3Off.Click
        Call ToggleColumn(_channelDisplayArray, sender.tag, False)
    End Sub

    Private Sub btnToggleCurrentOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToggleCurrentOn.Click, btnToggleVoltageOn.Click, btnTogglePhaseToPhaseOn.Click
        ' Here the Tag selects a category row, so a Tag of 2 affects all three phase-to-phase
        ' boxes.
        Call ToggleRow(_channelDisplayArray, sender.tag, True)
    End Sub

    Private Sub btnToggleCurrentOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToggleCurrentOff.Click, btnToggleVoltageOff.Click, btnTogglePhaseToPhaseOff.Click
        Call ToggleRow(_channelDisplayArray, sender.tag, False)
    End Sub

    Private Sub btnTogglePhaseRawOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRawTogglePhase1On.Click, btnRawTogglePhase2On.Click, btnRawTogglePhase3On.Click
        Call ToggleColumn(_channelDisplayArrayRaw, sender.tag, True)
    End Sub

    Private Sub btnTogglePhaseRawOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRawTogglePhase1Off.Click, btnRawTogglePhase2Off.Click, btnRawTogglePhase3Off.Click
        Call ToggleColumn(_channelDisplayArrayRaw, sender.tag, False)
    End Sub

    Private Sub btnToggleCurrentRawOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRawTogglePhaseToPhaseOn.Click, btnRawToggleVoltageOn.Click, btnRawToggleCurrentOn.Click
        Call ToggleRow(_channelDisplayArrayRaw, sender.tag, True)
    End Sub

    Private Sub btnToggleCurrentRawOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRawTogglePhaseToPhaseOff.Click, btnRawToggleVoltageOff.Click, btnRawToggleCurrentOff.Click
        Call ToggleRow(_channelDisplayArrayRaw, sender.tag, False)
    End Sub

    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' The current atd is wrapped in SaveInRushData for SaveTest. True is returned whenever
        ' SaveTest completes without throwing.
        SaveTest(New SaveInRushData(atd))
        Return True
    End Function

    Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Close()
    End Sub

    ''' <summary>
    ''' Overloads hides the base Show so the interface member can bind here. The call still shows
    ''' the form modelessly through the base class.
    ''' </summary>
    Public Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub

End Class
