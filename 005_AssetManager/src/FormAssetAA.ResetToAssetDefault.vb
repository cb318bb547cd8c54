Imports belmemex.util

''' <summary>An asset's warning settings.</summary>
Partial Public Class FormAssetAA

    ''' <summary>
    ''' Puts the asset's warning limits back to the defaults of its asset type (the global template, as a
    ''' new asset gets them) and saves them; the user is asked to reopen the window.
    ''' </summary>
    Private Sub resetAssetAAToAssetDefault()
        Try
            Dim aa_template As DataSet = PdO.getAssetAATemplate()
            Dim default_row As DataRow = Nothing
            SetDefaultAAFromGlobal(aa_template, default_row)
            UpdateDataBase(CType(default_row("data_value"), Byte()))
            MessageBox.Show(MultiLang.TranslateFormat("Warning Settings have been reset successfully.{0}This form will now close.{0}Please reopen the form to view the changes.", Environment.NewLine), MultiLang.Translate("Reset Warning Settings"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while resetting the asset Warning Settings"), MultiLang.Translate("Reset Warning Settings Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
