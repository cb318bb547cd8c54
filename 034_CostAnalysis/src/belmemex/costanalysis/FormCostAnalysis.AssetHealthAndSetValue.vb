' Turns an asset's stored health level into a translated status caption and colour scheme on a
' label, and routes an incoming column value to one value set of the existing or replacement asset
' held in CAO. Both members catch every exception: the label falls back to "-" and the setter
' reports False.
Imports belmemex.util

Namespace belmemex.costanalysis
Partial Public Class FormCostAnalysis
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The label is typed Object, so ForeColor, BackColor and Text are resolved at run time; a
    ''' target without these properties throws, and the Catch below handles it.
    ''' </summary>
    Private Sub getAssetHealthLevel(ByVal lbl_condition_status As Object)
        Try
            Dim aLevelID As Integer = pdo.getAssetHealthLevelID(_fAssetOrgSite, _fAssetUUID)
            Dim rString As String = ""
            ' Levels 1 and 2 both read Severe. Level 0 and any unlisted value, such as 7 or -1,
            ' both read Un-Assigned, but level 0 gets the Window background while the others get
            ' Transparent.
            Select Case aLevelID
                Case 0
                    rString = MultiLang.Translate("Un-Assigned")
                    lbl_condition_status.ForeColor = Color.Black
                    lbl_condition_status.BackColor = SystemColors.Window
                Case 1, 2
                    rString = MultiLang.Translate("Severe")
                    lbl_condition_status.ForeColor = Color.White
                    lbl_condition_status.BackColor = Color.Red
                Case 3
                    rString = MultiLang.Translate("Caution")
                    lbl_condition_status.ForeColor = Color.Black
                    lbl_condition_status.BackColor = Color.Yellow
                Case 4
                    rString = MultiLang.Translate("Observe")
                    lbl_condition_status.ForeColor = Color.White
                    lbl_condition_status.BackColor = Color.Blue
                Case 5
                    rString = MultiLang.Translate("Normal")
                    lbl_condition_status.ForeColor = Color.Black
                    lbl_condition_status.BackColor = Color.LawnGreen
                Case Else
                    rString = MultiLang.Translate("Un-Assigned")
                    lbl_condition_status.ForeColor = Color.Black
                    lbl_condition_status.BackColor = Color.Transparent

            End Select
            lbl_condition_status.Text = rString
        Catch ex As Exception
            ' If the level lookup throws, only the text changes, and the label keeps the colours
            ' it had before this call.
            lbl_condition_status.Text = "-"
        End Try
    End Sub

    ''' <summary>
    ''' Returns SetAssetVal's result for a recognised table name, and False for any other name or
    ''' any exception.
    ''' </summary>
    Private Function setValue(ByVal table_name As String, ByVal column_name As String, ByVal incoming_value As Object) As Boolean
        Try
            Select Case table_name
                Case "existingNameplate"
                    Return SetAssetVal(CAO, CAO.ExistingAsset, CAO.ExistingAsset.Asset.NameplateValues, column_name, incoming_value)
                Case "existingMeasured"
                    Return SetAssetVal(CAO, CAO.ExistingAsset, CAO.ExistingAsset.Asset.MeasuredValues, column_name, incoming_value)
                Case "replacementNameplate"
                    Return SetAssetVal(CAO, CAO.ReplacementAsset, CAO.ReplacementAsset.Asset.NameplateValues, column_name, incoming_value)
                Case "replacementEstimated"
                    ' The "replacementEstimated" name writes into the replacement asset's
                    ' MeasuredValues collection.
                    Return SetAssetVal(CAO, CAO.ReplacementAsset, CAO.ReplacementAsset.Asset.MeasuredValues, column_name, incoming_value)
                Case "payback"
                    ' "payback" writes to the same existing-asset nameplate values as
                    ' "existingNameplate".
                    Return SetAssetVal(CAO, CAO.ExistingAsset, CAO.ExistingAsset.Asset.NameplateValues, column_name, incoming_value)
                Case Else
                    Return False

            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
End Namespace
