' Shows the measured speed values from the active test data and lets the user choose between the
' SP and FP speed, returning the choice through SelectedSpeed. The caller must assign
' SetActiveTestData before calling FormInitialize, which fills the text boxes from it. When the
' spec flags percent FLA above 150, both speeds read N\A, the choices are disabled and only a
' centred OK button remains.
Imports ZenroLin.belmemex.emax
Imports belmemex.util

Public Class FormDemodAutoSpeedWarning
#Region " Private Variables"
        ''' <summary>
        ''' FormInitialize reads this without a check, so it must be set first.
        ''' </summary>
        Private atd As ActiveTestData
#End Region
#Region " Public Properties "
    Public WriteOnly Property SetActiveTestData As ActiveTestData
            Set(value As ActiveTestData)
            atd = value
            End Set
        End Property

        ''' <summary>
        ''' 0 means cancelled, 1 means the SP speed and 2 means the FP speed; the caller reads it
        ''' after the form closes.
        ''' </summary>
        Public SelectedSpeed As Byte = 0
#End Region
#Region " Public Methods "
        ''' <summary>
        ''' A selectedItem of 0 leaves the boxes untouched and 1 preselects SP. Any other nonzero
        ''' value preselects FP, because SelectCheckBox treats everything but 1 as FP.
        ''' </summary>
        Public Sub FormInitialize(selectedItem As Byte)
            Try
            txtNPSpeed.Text = FormatNumber(atd.com.m_NPSpeed, 2)
            txtFLA.Text = FormatNumber(atd.demod.PctFLA, 2)

            ' A zero current shows as N\A instead of 0.00.
            If atd.demod.CurrentRMS_1 <> 0 Then
                txtCurrentRMS.Text = FormatNumber(atd.demod.CurrentRMS_1, 2)
            Else
                txtCurrentRMS.Text = MultiLang.Translate("N\A")
            End If

            If Not atd.demod.Spec.bPercentFLAAbove150 Then
                'atd.demod.Speed_lc_status = 1 indicates Interp, which means mechanical speed is used.
                If atd.com.isAutoTest Then
                    ' In auto tests, status 0 shows the computed Speed and any other status falls
                    ' back to the mechanical speed.
                    If atd.demod.Speed_lc_status = 0 Then
                        txtSpeedFromSP.Text = FormatNumber(atd.demod.Speed, 2)
                    Else
                        txtSpeedFromSP.Text = FormatNumber(atd.demod.Spec.MechanicalSpeed, 2)
                    End If
                Else
                    txtSpeedFromSP.Text = FormatNumber(atd.demod.Speed, 2)
                End If
                txtSpeedFromFP.Text = FormatNumber(atd.demod.Spec.fpSpeed, 2)
                If selectedItem > 0 Then
                    SelectCheckBox(selectedItem)
                End If

            Else
                    txtSpeedFromSP.Text = MultiLang.Translate("N\A")
                    txtSpeedFromFP.Text = MultiLang.Translate("N\A")
                    txtSpeedFromSP.Enabled = False
                    txtSpeedFromFP.Enabled = False
                    chkSpeedFromFP.Enabled = False
                    chkSpeedFromSP.Enabled = False
                    cmdAccept.Visible = False
                    cmdCancel.Text = MultiLang.Translate("OK")
                    ' Centres the lone button; for example, a form 400 wide and a button 80 wide
                    ' give Left 160.
                    cmdCancel.Left = CInt(Me.Width / 2 - cmdCancel.Width / 2)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region
#Region " Private Subs "
        Private Sub cmdAccept_Click(sender As System.Object, e As System.EventArgs) Handles cmdAccept.Click
            ' Any state without SP checked yields 2.
            If chkSpeedFromSP.Checked Then
                SelectedSpeed = 1
            Else
                SelectedSpeed = 2
            End If
            Me.Close()
        End Sub

        Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
            SelectedSpeed = 0
            Close()
        End Sub

        ''' <summary>
        ''' Routing both clicks through SelectCheckBox keeps the two boxes mutually exclusive, like
        ''' a radio pair.
        ''' </summary>
        Private Sub chkSpeedFromSP_Click(sender As System.Object, e As System.EventArgs) Handles chkSpeedFromSP.Click
            SelectCheckBox(1)
        End Sub

        Private Sub chkSpeedFromFP_Click(sender As System.Object, e As System.EventArgs) Handles chkSpeedFromFP.Click
            SelectCheckBox(2)
        End Sub

        Private Sub SelectCheckBox(i As Byte)
            Try
                If i = 1 Then
                    chkSpeedFromSP.Checked = True
                    ' The chosen speed's text box is tinted light cyan and the other is reset to
                    ' white.
                    txtSpeedFromSP.BackColor = Color.LightCyan
                    chkSpeedFromFP.Checked = False
                    txtSpeedFromFP.BackColor = Color.White
                Else
                    chkSpeedFromFP.Checked = True
                    txtSpeedFromFP.BackColor = Color.LightCyan
                    chkSpeedFromSP.Checked = False
                    txtSpeedFromSP.BackColor = Color.White
                End If
                ' Accept becomes usable only once a speed has been chosen here.
                cmdAccept.Enabled = True
            Catch ex As Exception
            End Try
        End Sub

#End Region
    End Class
