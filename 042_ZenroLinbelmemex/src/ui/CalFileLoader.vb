' Decides whether a calibration file should be applied, finds its path from the tech component's
' Modular flag, reads it into a DataSet and hands that DataSet to the DataSync component through
' methodInterface("updateserverprobes"). The ui argument is late-bound, so every member it uses is
' resolved at run time. Errors raised while loading reach the user through InformUser.ProgramError
' rather than propagating.
Namespace ui
    Public Class CalFileLoader


#Region " Calibration Methods "

        Public Shared Sub LoadCalFile(ByRef ui As Object)
            Dim ApplyCalFile As Boolean = False

            ' And is not short-circuiting here, so IsInternal is read even when the override check
            ' is False.
            If Global.belmemex.util.enterpriseOverride.isIDAEnterpriseOverride(ui.Licensing.EnterpriseID) And ui.Licensing.IsInternal Then
                ApplyCalFile = True
            ElseIf ui.TesterMatch = True And ui.TesterFound = True Or ui.IsPractice Then
                If ui.IsAppModeTester Then
                    If ui.ContainsEMaxTech = True Then
                        ApplyCalFile = True
                    End If
                End If
            End If

            If ApplyCalFile Then
                Try
                    Dim CalFileLocation As String = ""
                    Dim configDS As DataSet

                    ' A NotSupportedException from an unknown hardware type is raised outside the
                    ' inner Try, so the outer handler shows it.
                    CalFileLocation = GetLocationOfCalFile(ui)
                    Try
                        ' Make the dataset
                        configDS = Global.belmemex.util.General.ReadFileToDS(CalFileLocation)

                        Try
                            ui.getComponentRef("DataSync").methodInterface("updateserverprobes", configDS)
                        Catch ex As Exception
                            ' The original exception is replaced, so the user sees only the
                            ' translated message with its error code.
                            Throw New Exception(Global.belmemex.util.MultiLang.Translate("An error occurred while attempting to update the server probes. Error Code:#956-LCFUSP"))
                        End Try
                    Catch ex As IO.FileNotFoundException
                        ' Only a missing file gets this message, and any other read failure falls
                        ' to the outer handler, which shows ex.Message.
                        InformUser.ProgramError(Global.belmemex.util.MultiLang.Translate("Emax Calibration Files are Missing."), Global.belmemex.util.MultiLang.Translate("Missing Files"))
                    End Try

                Catch ex As Exception
                    InformUser.ProgramError(ex.Message, Global.belmemex.util.MultiLang.Translate("Calibration Load Error"))
                End Try
            End If

        End Sub
#End Region

        Public Shared Function GetLocationOfCalFile(ui As Object) As String
            Dim CalFileLocation = ""
            Dim locationOfSegmentFiles As String = ui.GetComponentAssemblyLocation("2")
            ' Only the first row of the "emax" table is read, and an empty table throws
            ' IndexOutOfRangeException. Modular 0 selects EmaxCal.xml, 1 selects emaxprb.xml, and
            ' any other value throws.
            Dim hardwareType As Integer = ui.GetTechComponentDS.Tables("emax").Rows(0).Item("Modular")
            Select Case hardwareType
                Case 0 'BMC
                    CalFileLocation = IO.Path.Combine(locationOfSegmentFiles, "EmaxCal.xml")
                Case 1 'Modular
                    CalFileLocation = IO.Path.Combine(locationOfSegmentFiles, "emaxprb.xml")
                Case Else
                    Throw New NotSupportedException(Global.belmemex.util.MultiLang.Translate("That hardware type is not supported: ") & CStr(hardwareType))
            End Select
            Return CalFileLocation
        End Function
    End Class
End Namespace
