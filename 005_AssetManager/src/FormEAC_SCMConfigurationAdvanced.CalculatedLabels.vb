' Derives conversion ratios for up to four SCM slots and then rebuilds the panel of each visible
' slot. For each slot whose combo box is visible and which has a row in _dtChannelItems with a
' nonzero application_type, it writes the quotient of the sensor in and out ratings to the slot's
' ratio text box. It also sets the slot's _magnelab_ratio field, using the slot's row in
' _dtSCMOnChannel to pick the formula. Both tables and the rating text boxes must be filled before
' this runs. The four slot blocks differ only in slot number, so a change to one needs the same
' change in the others.
Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

    Private Sub buildCalculatedLabels()
        ' Any exception, such as non-numeric rating text or a missing SCM row, is swallowed and
        ' stops the method at that point, so later slots and every buildDevModePanelALL call are
        ' skipped.
        Try
            Dim row As DataRow
            'Compute Ratio for SCM1
            If comboSCMConfig_slot1.Visible Then

                'fetch the sensor type on SCM channel 1


                row = _dtChannelItems.Rows.Cast(Of Object).Where(Function(column) column("slot") = "1" And column("application_type") <> 0).FirstOrDefault

                ' Row is Nothing when no slot 1 channel row has a nonzero application_type; the
                ' ratio text and _magnelab_ratio_slot1 then keep their earlier values.
                If Not IsNothing(row) Then
                    ' Example: an in rating of 100 and an out rating of 5 give 20. This is Double
                    ' division, so an out rating of 0 gives Infinity or NaN rather than an
                    ' exception.
                    txtSensorRatio_slot1.Text = (Convert.ToDouble(txtBoxSensorInRating_slot1.Text.Trim) / Convert.ToDouble(txtBoxSensorOutRating_slot1.Text.Trim)).ToString

                    Dim row_scm_slot_1 As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(column) column("slot") = "1").FirstOrDefault
                    ' If _dtSCMOnChannel has no slot "1" row, row_scm_slot_1 is Nothing, this
                    ' access throws, and the catch ends the method.
                    If row_scm_slot_1("scm_physical_type").ToString = "20" Then
                        ' The combo text is divided by the channel row's magnelab_output_rating,
                        ' for example 100 / 5 = 20; only physical type "20" takes this path.
                        _magnelab_ratio_slot1 = Convert.ToDouble(comboSCMConfig_slot1.Text.Trim) / Convert.ToDouble((Convert.ToDouble(row("magnelab_output_rating").ToString.Trim)))
                    Else
                        ' Every other physical type gets a neutral ratio of 1.
                        _magnelab_ratio_slot1 = 1
                    End If


                End If


            End If

            'Compute Ratio for SCM2
            If comboSCMConfig_slot2.Visible Then

                'fetch the sensor type on SCM channel 2
                row = _dtChannelItems.Rows.Cast(Of Object).Where(Function(column) column("slot") = "2" And column("application_type") <> 0).FirstOrDefault

                If Not IsNothing(row) Then
                    txtSensorRatio_slot2.Text = (Convert.ToDouble(txtBoxSensorInRating_slot2.Text.Trim) / Convert.ToDouble(txtBoxSensorOutRating_slot2.Text.Trim)).ToString

                    Dim row_scm_slot_2 As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(column) column("slot") = "2").FirstOrDefault
                    If row_scm_slot_2("scm_physical_type").ToString = "20" Then
                        _magnelab_ratio_slot2 = Convert.ToDouble(comboSCMConfig_slot2.Text.Trim) / Convert.ToDouble((Convert.ToDouble(row("magnelab_output_rating").ToString.Trim)))
                    Else
                        _magnelab_ratio_slot2 = 1
                    End If
                End If
            End If
            'Compute Ratio for SCM3
            If comboSCMConfig_slot3.Visible Then

                'fetch the sensor type on SCM channel 3
                row = _dtChannelItems.Rows.Cast(Of Object).Where(Function(column) column("slot") = "3" And column("application_type") <> 0).FirstOrDefault

                If Not IsNothing(row) Then
                    txtSensorRatio_slot3.Text = (Convert.ToDouble(txtBoxSensorInRating_slot3.Text.Trim) / Convert.ToDouble(txtBoxSensorOutRating_slot3.Text.Trim)).ToString

                    Dim row_scm_slot_3 As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(column) column("slot") = "3").FirstOrDefault
                    If row_scm_slot_3("scm_physical_type").ToString = "20" Then
                        _magnelab_ratio_slot3 = Convert.ToDouble(comboSCMConfig_slot3.Text.Trim) / Convert.ToDouble((Convert.ToDouble(row("magnelab_output_rating").ToString.Trim)))
                    Else
                        _magnelab_ratio_slot3 = 1
                    End If
                End If
            End If
            'Compute Ratio for SCM4
            If comboSCMConfig_slot4.Visible Then

                'fetch the sensor type on SCM channel 4
                row = _dtChannelItems.Rows.Cast(Of Object).Where(Function(column) column("slot") = "4" And column("application_type") <> 0).FirstOrDefault

                If Not IsNothing(row) Then
                    txtSensorRatio_slot4.Text = (Convert.ToDouble(txtBoxSensorInRating_slot4.Text.Trim) / Convert.ToDouble(txtBoxSensorOutRating_slot4.Text.Trim)).ToString

                    Dim row_scm_slot_4 As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(column) column("slot") = "4").FirstOrDefault
                    If row_scm_slot_4("scm_physical_type").ToString = "20" Then
                        _magnelab_ratio_slot4 = Convert.ToDouble(comboSCMConfig_slot4.Text.Trim) / Convert.ToDouble((Convert.ToDouble(row("magnelab_output_rating").ToString.Trim)))
                    Else
                        _magnelab_ratio_slot4 = 1
                    End If
                End If
            End If
            ' Runs only after all four ratio blocks finish without throwing, and only for visible
            ' slots, so each panel is built after every ratio field has been set.
            If comboSCMConfig_slot1.Visible Then buildDevModePanelALL(1)
            If comboSCMConfig_slot2.Visible Then buildDevModePanelALL(2)
            If comboSCMConfig_slot3.Visible Then buildDevModePanelALL(3)
            If comboSCMConfig_slot4.Visible Then buildDevModePanelALL(4)
        Catch ex As Exception
        End Try
    End Sub

End Class
