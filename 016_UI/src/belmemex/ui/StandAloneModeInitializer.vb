' Decides at startup whether stand-alone mode may go on. A hardware key lets it continue without
' any tester checks. Otherwise tester initialization runs, and a missing tester ends the
' application. isThereAUsbKey does the key lookup and posts a status line to the UI, while
' IsTesterValid folds the UI's tester flags and the key result into one verdict.
Imports belmemex.util

Namespace belmemex.ui
Public Class StandAloneModeInitializer
    Implements IModeInitializer

    Private ui As IUI
    Private _testerInit As ITechnologyInitializer

    Public Sub New(ByRef ui_ref As IUI, ByVal tech_initializer As ITechnologyInitializer)
        If ui_ref IsNot Nothing Then
            Me.ui = ui_ref
        Else
            Throw New ArgumentNullException("UI cannot be null")
        End If

        If tech_initializer IsNot Nothing Then
            _testerInit = tech_initializer
        Else
            Throw New ArgumentNullException("TechInitializer cannot be null")
        End If
    End Sub

    Public Sub RunModeSpecificTesterInitialization(ByVal reg_memory_stream As System.IO.MemoryStream) Implements belmemex.ui.IModeInitializer.RunModeSpecificTesterInitialization
        ' Check if there is a USB key present
        Dim is_usb_key = isThereAUsbKey()
        ' With a key present, tester initialization and every check below are skipped.
        If Not is_usb_key Then

            ' Run the Tester Initialization
            _testerInit.RunTesterInitialization(reg_memory_stream)

            ' Give them a warning if they can't run tests
            If Not ui.IsPractice And Not ui.IsInternal Then
                If ui.TesterFound And Not ui.TesterMatch Then
                    MessageBox.Show(MultiLang.Translate("A tester was found, but the current key is not valid for this tester.  Therefore, you will not be allowed to run tests."),
                                    MultiLang.Translate("Tester Mismatch"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' End terminates the whole application once this error is closed, so the session
                ' cannot continue without a tester.
                If Not ui.TesterFound Then
                    MessageBox.Show(MultiLang.Translate("A Tester was not found.  To run in standalone mode, you require a tester or a USB key"),
                                    MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End If
                If Not IsTesterValid(ui, is_usb_key) Then
                    MessageBox.Show(MultiLang.Translate("A Valid MCEGold Hardware License Key is Required."), MultiLang.Translate("MCEGold Logon"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Application.DoEvents()
                    End
                End If
            End If
        End If
    End Sub

    Public Function IsTesterValid(ByVal ui_ref As IUI, ByVal is_usb_key As Boolean) As Boolean
        ' Returns False only when every term holds: no match, no tester, internal, not practice
        ' and no key. For example, TesterMatch False, TesterFound False, IsInternal True,
        ' IsPractice False and is_usb_key False gives False, and changing any one of them gives
        ' True.
        If Not ui_ref.TesterMatch And (Not ui_ref.TesterFound And ui_ref.IsInternal And (Not ui_ref.IsPractice And Not is_usb_key)) Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function isThereAUsbKey() As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        If ui.GetAppMode() = AppMode.StandAlone Then
            Dim streamingKey As String = "2E44"
            Dim disk As String = ""
            Application.DoEvents()
            If General.checkHardwareKey(streamingKey, disk) Then
                ui.UpdateTextStatus(MultiLang.Translate("A MCEGold hardware key has been found."))
                Application.DoEvents()
                ' The early return skips the timer log, so the elapsed time is logged only when no
                ' key is found, which includes every mode other than StandAlone.
                Return True
            End If
        End If
        sw.Stop()
        Debug.DisplayTimer("+-- Checking for a USB key", sw)
        Return False
    End Function
End Class
End Namespace
