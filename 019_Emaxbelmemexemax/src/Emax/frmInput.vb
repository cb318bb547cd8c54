' Single-value dialog for changing speed or bar count on the form that opened it. The caller
' passes its own reference and the starting value through the write-only properties, then calls
' FormInitialize with "Speed" or "Bars" to pick the captions. Apply and OK parse the trimmed text
' with Val and compare it to the stored default. Only when the value differs do they call
' ChangeSpeed or Changebars on the parent, late-bound through an Object reference. isModified
' follows the Apply button's enabled state, so OK resends nothing that Apply already sent.
Imports Emax.belmemex.emax
Imports ZenroLin
Imports belmemex.constants
Imports belmemex.util

Namespace Global.Emax
Public Class frmInput
    Private PForm As Object 'Window instance that created this input form
    Private defEntry As String 'Default on startup & cancel input
    Private DialogType As String 'Type of dialog to load ie speed, power
    Private isNumeric As Boolean 'Boolean flags for validation fxn's
    Private isLenRestricted As Boolean
    Private isUpBound As Boolean
    Private isLowBound As Boolean
    Private valLower As Short   'numeric value of lower limit for autoValidate
    Private isModified As Boolean 'Model changed flag

    Public WriteOnly Property setParentFormRef() As Object
        Set(ByVal Value As Object)
            PForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before FormInitialize, which copies defEntry into the text box, and before Apply
    ''' or OK, which trim it.
    ''' </summary>
    Public WriteOnly Property setDefaultEntry() As Object
        Set(ByVal Value As Object)
            defEntry = Value
        End Set
    End Property

    Public Sub FormInitialize(ByVal Type As String)
        DialogType = Type

        Select Case DialogType
            Case "Speed"
                Me.Text = MultiLang.Translate("Change Speed")
                Me.lblPrompt.Text = MultiLang.Translate("Enter new speed:")
                Me.txtInput.Text = defEntry
                isNumeric = True
                isLowBound = True
                valLower = 0
            Case "Bars"
                Me.Text = MultiLang.Translate("Change Bars")
                Me.lblPrompt.Text = MultiLang.Translate("Enter new bars:")
                Me.txtInput.Text = defEntry
                isNumeric = True
                isLowBound = True
                valLower = 0
        End Select
        ' Writing txtInput.Text above raises TextChanged, which enables Apply, so it is disabled
        ' again afterwards.
        Me.cmdApply.Enabled = False
    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApply.Click
        'Send Text to Test
        'Displays a warning if the value hasn't changed

        Dim txtArg As String

        'trim stray blanks
        txtArg = Me.txtInput.Text.Trim

        Me.txtInput.Text = txtArg.Trim

        ' Val reads only the leading number, so " 1500.0 " equals "1500" and text such as "abc"
        ' reads as 0.
        If Val(txtArg) <> Val(defEntry.Trim) Then
            'reset default value to current value
            defEntry = CStr(Val(txtArg.Trim))
            Select Case DialogType
                Case "Speed"
                    ' PForm is typed Object, so this resolves at run time and the parent must
                    ' expose ChangeSpeed.
                    PForm.ChangeSpeed(Val(txtArg))
                Case "Bars"
                    PForm.Changebars(Val(txtArg))
            End Select
        Else
            Select Case DialogType
                Case "Speed"
                    MessageBox.Show(MultiLang.Translate("Speed has not changed"))
                Case "Bars"
                    MessageBox.Show(MultiLang.Translate("Bars have not changed"))
            End Select
        End If

        ' Disabling Apply also clears isModified through EnabledChanged, so OK will not resend
        ' this value.
        Me.cmdApply.Enabled = False
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        'Send changes to test if they're different
        Dim txtArg As String

        ' False when nothing was typed since the last Apply or since FormInitialize. OK then just
        ' closes.
        If Me.isModified = True Then
            'validate and send changes
            txtArg = Me.txtInput.Text.Trim
            Me.txtInput.Text = txtArg
            ' Unlike Apply, an unchanged value closes silently without a warning.
            If Val(Me.txtInput.Text) <> Val(Me.defEntry.Trim) Then
                'reset default value to current value
                defEntry = CStr(Val(txtArg))
                Select Case DialogType
                    Case "Speed"
                        PForm.ChangeSpeed(Val(txtArg))
                    Case "Bars"
                        PForm.Changebars(Val(txtArg))
                End Select
            End If
        End If
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Any edit, including one back to the original text, enables Apply.
    ''' </summary>
    Private Sub txtInput_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtInput.TextChanged
        Me.cmdApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Keeps isModified in step with Apply, so both buttons share one changed flag.
    ''' </summary>
    Private Sub cmdApply_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmdApply.EnabledChanged
        Me.isModified = Me.cmdApply.Enabled
    End Sub
End Class
End Namespace
