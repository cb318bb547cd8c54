' Runs the tester start-up sequence for the active selection, then reports the tester connection
' state in the status text. InitializeTester is the entry point. It reads a registry XML stream
' into a DataSet and walks the selection's technology-component tables. For each accessible
' component it looks up the interface file, asks the UI for a start-up method name, and invokes
' that method late-bound on the component object. All host access goes through the IUI reference
' kept from construction.
Imports System.IO
Imports MCEGoldGUI
Imports belmemex.util

Namespace belmemex.ui

    Public Class TesterStartup
        Private ui As IUI

        Public Sub New(ByRef uiRef As IUI)

            If (uiRef IsNot Nothing) Then
                ui = uiRef
            Else
                Throw New ArgumentNullException("UI cannot be null")
            End If

        End Sub

        Private Sub InitializeTesterTechnologyStartUp(ByRef msReg As MemoryStream)
            Dim ds As New DataSet
            Dim startup As Object
            Dim interfaceLocation As String
            Dim methodOfStartup As String
            Dim componentName As String
            Dim importParameters As Object = Nothing
            Dim baseDir As String

            ' The stream may already have been read or written, so it is rewound first; otherwise
            ' ReadXml would start at the current position.
            msReg.Position = 0
            ds.ReadXml(msReg)
            baseDir = ds.Tables("globals").Rows(0)("basedir")

            For Each table As DataTable In ui.GetTechComponentDS().Tables
                ' Only tables whose first row has access_right equal to 1 are started; the other
                ' rows of a table are not consulted.
                If table.Rows(0)("access_right") = 1 Then
                    importParameters = Nothing
                    componentName = table.Rows(0)("ComponentName")
                    ' The first assembly row with a matching ComponentName supplies the interface
                    ' path, which is appended to globals.basedir.
                    Dim dr As DataRow() = ds.Tables("assembly").Select("ComponentName='" & componentName & "'")
                    interfaceLocation = dr(0)("InterfaceLocation")

                    methodOfStartup = ui.GetStartupMethodName(baseDir & interfaceLocation)
                    startup = ui.GetComponentRef(componentName)
                    ' A blank or whitespace-only method name means the component is fetched but
                    ' nothing is invoked; importParameters is always Nothing when the call is
                    ' made.
                    If methodOfStartup.Trim <> "" Then
                        startup.methodinterface(methodOfStartup, importParameters)
                    End If

                    ' Outside M-series mode the loop ends after the mce table is handled, so any
                    ' tables after it are skipped.
                    If Not (ui.IsMSeries()) Then

                        If table.TableName = "mce" Then
                            Exit For
                        End If

                    End If


                End If


            Next
        End Sub

        Public Sub InitializeTester(ByRef registryMemoryStream As MemoryStream)
            If (ui.IsAppModeTester()) Then
                ui.UpdateTextStatus(MultiLang.Translate("Initializing Tester..."))
                Application.DoEvents()
                InitializeTesterTechnologyStartUp(registryMemoryStream)
                ' Practice mode skips the connection report.
                If Not (ui.IsPractice()) Then
                    UpdateStatusOfTesterCommunication()
                    Application.DoEvents()
                End If
            End If
            Application.DoEvents()
        End Sub


        Public Sub UpdateStatusOfTesterCommunication()
            Try

                If (Not (ui.TesterMatch) And Not (ui.TesterFound)) Then

                    ui.UpdateTextStatus(MultiLang.Translate("No tester is connected."))

                ElseIf (Not (ui.TesterMatch) And ui.TesterFound) Then

                    ui.UpdateTextStatus(MultiLang.TranslateFormat("A tester has been found," & "{0}but it does NOT match the current key.", Environment.NewLine))
                Else

                    ui.UpdateTextStatus(MultiLang.Translate("A matching tester has been found."))

                End If


            Catch ex As Exception
                ui.UpdateTextStatus(ex.Message)
            End Try

        End Sub

    End Class

End Namespace
