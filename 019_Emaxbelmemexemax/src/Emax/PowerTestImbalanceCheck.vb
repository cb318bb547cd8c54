' Decides whether a captured power test can be accepted by checking its voltage and current
' imbalance, and builds translated troubleshooting text for the caller. The entry function rejects
' missing data. It lets genset and machine assets through unchecked unless the test is Power
' Quality, and otherwise checks voltage before current. Both checks append to the ByRef message
' rather than replace it, so text the caller already had is kept.
Imports Emax.belmemex.emax
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex
Imports belmemex.util
Namespace Global.Emax
Public Class PowerTestImbalanceCheck
    Public Shared Function IsPowerTestCaptureValid(com As ZenroLin.belmemex.emax.ActiveTestData.clsCommon, ByRef message As String) As Boolean

        If com Is Nothing Then
            ' Here the message is overwritten, unlike the imbalance checks, which append to it.
            message = MultiLang.Translate("No valid test data exists.")
            Return False
        End If
        ' Assets of any other type are checked whatever the test type is.
        If com.m_AssetTypeID = EnumAssetType.belmemex_as_type_genset Or com.m_AssetTypeID = EnumAssetType.belmemex_as_type_machine Then
            'if we are not testing Power Quality we do not go any further.
            If com.m_TestTypeId <> BelmemexTestTypes.PowerQuality Then
                Return True
            End If
        End If

        Dim isValid = True

        Debug.WriteLine("IsPowerTestCaptureValid - about to test IsVoltageImbalanceValid")
        ' A voltage failure returns at once, so current is not checked and the message holds only
        ' the voltage guidance.
        If Not IsVoltageImbalanceValid(com.vType, message) Then
            isValid = False
            Return isValid
        End If
        If Not IsCurrentImbalanceValid(com.vType, message) Then isValid = False
        Return isValid
    End Function

    Private Shared Function IsVoltageImbalanceValid(ByRef vtype As ClsVariableType, ByRef message As String) As Boolean
        Debug.WriteLine(String.Format("Performing Voltage Imbalance Validation: VoltLtNTotRMSImbal_105 was: {0}", vtype.VoltLtNTotRMSImbal_105.ToString()))
        ' NaN is tested on its own because NaN > 30 is False and would otherwise pass; a value of
        ' exactly 30 passes while 30.1 fails.
        If Single.IsNaN(vtype.VoltLtNTotRMSImbal_105) Or vtype.VoltLtNTotRMSImbal_105 > 30 Then
            ' Every translated line ends with a newline, so anything appended later starts on a
            ' fresh line.
            message = message & MultiLang.Translate("Voltage Imbalance is > 30%") & Environment.NewLine &
            MultiLang.Translate("Please Check the Following and Re-Test") & Environment.NewLine &
            MultiLang.Translate("• Voltage leads are properly connected") & Environment.NewLine &
            MultiLang.Translate("• Phase configuration selection is correct ") & Environment.NewLine &
            MultiLang.Translate("• Tester is connected to the correct motor") & Environment.NewLine &
            MultiLang.Translate("• Voltage test lead fuses are good") & Environment.NewLine &
            MultiLang.Translate("• If testing via MTAP contact BelmeMex Technical Support") & Environment.NewLine
            Return False
        End If
        Return True
    End Function
    Private Shared Function IsCurrentImbalanceValid(ByRef vtype As ClsVariableType, ByRef message As String) As Boolean
        Debug.WriteLine(String.Format("Performing Current Imbalance Validation: CurrentTotRMSImbal_106 was: {0}", vtype.CurrentTotRMSImbal_106.ToString()))
        ' Same rule as the voltage check: NaN or anything above 30 fails, and the probe checklist
        ' is appended instead.
        If Single.IsNaN(vtype.CurrentTotRMSImbal_106) Or vtype.CurrentTotRMSImbal_106 > 30 Then
            message = message & MultiLang.Translate("Current Imbalance is > 30%") & Environment.NewLine &
            MultiLang.Translate("Please Check the Following and Re-Test") & Environment.NewLine &
            MultiLang.Translate("- Current probes are properly connected to tester") & Environment.NewLine &
            MultiLang.Translate("- Current probe BNC connections are properly connected") & Environment.NewLine &
            MultiLang.Translate("- Current probe jaws are properly closed around cable") & Environment.NewLine &
            MultiLang.Translate("- Current probe range selection is correct") & Environment.NewLine &
            MultiLang.Translate("- Current probes are around the correct leads") & Environment.NewLine &
            MultiLang.Translate("- Current probe batteries (if applicable) are charged") & Environment.NewLine &
            MultiLang.Translate("- If testing via MTAP contact BelmeMex Technical Support") & Environment.NewLine
            Return False
        End If
        Return True
    End Function

End Class

End Namespace
