Imports belmemex.util

Namespace belmemex.assetmanager
''' <summary>The window an asset's nameplate is edited in.</summary>
Partial Public Class FormNamePlateChild

    ''' <summary>
    ''' Saves the edited nameplate when the required fields are filled and the frequency range is valid
    ''' (the tabs' setNamePlateData). False when a check refuses or the save fails.
    ''' </summary>
    Private Function UpdateNameplate() As Boolean
        If _tabControl Is Nothing Then Return False
        If Not _tabControl.CheckRequired() Then Return False
        If Not _tabControl.compareFrequencyBoxRange() Then Return False
        Try
            _tabControl.setNamePlateData(False)
            _tabControl.dataChanged = False
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "UpdateNameplate")
            MessageBox.Show(MultiLang.Translate("The nameplate could not be saved."), MultiLang.Translate("Nameplate"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

End Class
End Namespace
