' Finishes a component installation. It adds the components listed in comp.reg to the installed
' mcegold.reg and hands the installed Utility\setup.isn and the component's setup.isn to
' updateIsnFile. It then removes the old link and UI.exe, creates shortcuts, runs the component's
' post-install calls and records the component in the system file. The path fields are set by
' initializers and set again by loadFilePaths before use. There is no error handling at this
' level, so an exception from any step propagates to the caller and skips the later steps.
Imports updater
Imports System.IO
Public Class FinalizeComponentInstallation
    Inherits FinalizeInstallation

    Private isnFilePath As String = Path.Combine(InstallationPath, "Utility" & Path.DirectorySeparatorChar & "setup.isn")
    Private compIsnFilePath As String = Path.Combine(Application.StartupPath, "setup.isn")
    ''' <summary>
    ''' The component's setup.isn, found beside the running setup, tells where mcegold.reg sits
    ''' relative to the installation folder.
    ''' </summary>
    Private mceGoldRegSubPath As String = InstallationsClass.getFilePathFromISN(compIsnFilePath, "mcegold.reg", "-1")

    Private mceRegFullPath As String = Path.Combine(InstallationPath, mceGoldRegSubPath)
    Private dssFullPath As String = Me.SysFile
    Private compRegFullPath As String = Path.Combine(Application.StartupPath, "comp.reg")

    Public Sub New(ByRef mainForm As ObroTo, ByRef formCompletion As FormInstallationComplete)
        MyBase.New(mainForm, formCompletion)

    End Sub

    Public Sub finalizeInstallation()

        loadFilePaths()
        addCompsToRegFile()
        InstallationsClass.updateIsnFile(isnFilePath, compIsnFilePath)
        removeUiexeAndIcon(InstallationPath)
        createProgramShortCuts(DepFilePath, MainForm._appInfo.appmode, MainForm._appInfo.appPath, MainForm._appInfo.appName)
        Application.DoEvents()
        runPostInstalls(compIsnFilePath, InstallationPath, FormComplete)
        Application.DoEvents()
        InstallationsClass.addComponentToDSS(dssFullPath, MainForm._appInfo.appName, MainForm._appInfo.appIsnVersion)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Recomputes every path from the current InstallationPath and SysFile; the values match the
    ''' initializers as long as those base fields are unchanged.
    ''' </summary>
    Private Sub loadFilePaths()
        Me.isnFilePath = Path.Combine(InstallationPath, "Utility", "setup.isn")
        Me.compIsnFilePath = Path.Combine(Application.StartupPath, "setup.isn")
        Me.mceGoldRegSubPath = InstallationsClass.getFilePathFromISN(compIsnFilePath, "mcegold.reg", "-1")

        Me.mceRegFullPath = Path.Combine(InstallationPath, mceGoldRegSubPath)
        Me.dssFullPath = Me.SysFile
        Me.compRegFullPath = Path.Combine(Application.StartupPath, "comp.reg")


    End Sub

    ''' <summary>
    ''' Both files are read as encoded XML. comp.reg must contain an "assembly" table, and each row
    ''' supplies the service location, class name, interface location and component name passed to
    ''' addToMCEReg, which writes them into the installed mcegold.reg.
    ''' </summary>
    Private Sub addCompsToRegFile()
        Dim compRegDataSet As New DataSet
        Dim newCompRow As DataRow
        Dim mceGoldRegDataSet As New DataSet
        encoder.getEncodedXMLFile(compRegFullPath, compRegDataSet)
        encoder.getEncodedXMLFile(mceRegFullPath, mceGoldRegDataSet)
        ' Each assembly row is added on its own, and a failing row ends the installation with an error.
        For Each newCompRow In compRegDataSet.Tables("assembly").Rows
            Try
                Application.DoEvents()
                InstallationsClass.addToMCEReg(mceRegFullPath, newCompRow.Item("ServiceLocation"), newCompRow.Item("className"), _
                                                      newCompRow.Item("interfaceLocation"), newCompRow.Item("componentName"))
                Application.DoEvents()
            Catch ex As Exception
                Throw
            End Try

        Next
    End Sub

End Class
