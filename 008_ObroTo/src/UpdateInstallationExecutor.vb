' Runs the installer's update path. It takes over the host window's buttons, reads setup.isn files
' to choose the first page, and swaps that page's panel into the host window. When the installed
' and packaged major versions match, the user may see a subscription notice before the update
' page. Otherwise a license key page comes first, and Next then moves on to the update page.
' MainForm must be set before runInstallationUpdateLogic, since every step reads or changes its
' controls.
Imports System.IO

Partial Public Class UpdateInstallationExecutor

    ''' <summary>
    ''' _nextPage is the page installationNext loads on a Next click, _currentPage is the page on
    ''' screen, and _currentForm is the page object whose panel is shown.
    ''' </summary>
    Public _nextPage, _currentPage As updateForms
    Public _currentForm As Object
    Public MainForm As ObroTo

    Public Enum updateForms
        licenseKeyForm
        formUpdate
    End Enum

    Public Sub runInstallationUpdateLogic(ByVal appInfo As applicationInfo, ByVal appInfoFromReg As appInfoFromRegistry)

        ' Next and Cancel are hidden, and Close takes Cancel's position, so Close is the visible
        ' way out.
        MainForm.nextPB.Visible = False
        MainForm.cancelPB.Visible = False
        MainForm.closePB.Location = MainForm.cancelPB.Location
        addHandlers()

        ' A repair goes straight to the update page. The notice's return value is not used here;
        ' answering No closes MainForm inside informUserOfSubscription.
        If appInfo.isRepair = False Then
            If doMajorVersionsMatch(appInfo) Then
                informUserOfSubscription(appInfo)
                loadFormUpdate()
            Else
                loadFormLicenseKey()
            End If
        Else
            loadFormUpdate()
        End If

    End Sub


    Private Sub loadUpdateButtonText(ByVal isRepair As Boolean)

        If isRepair Then

        End If
    End Sub

    Private Sub installationNext()

        ' Only formUpdate is handled, so while _nextPage holds licenseKeyForm (also its default),
        ' a Next click does nothing.
        Select Case _nextPage

            Case updateForms.formUpdate

                loadFormUpdate()

        End Select

    End Sub

#Region "Load Forms"

    Private Sub loadFormLicenseKey()

        _currentPage = updateForms.licenseKeyForm
        AddHandler MainForm.nextPB.Click, AddressOf installationNext
        AddHandler MainForm.nextPB.MouseEnter, AddressOf buttonEnter
        AddHandler MainForm.MouseLeave, AddressOf buttonLeave

        Dim formLK As New FormLicenseKey
        _currentForm = formLK
        formLK.isUpdate = True
        resetAndAddPanelToMainForm(formLK.PanelChild, formLK)


        MainForm.nextPB.Visible = False

        ' The next Next click therefore loads the update page through installationNext.
        _nextPage = updateForms.formUpdate

    End Sub

    ''' <summary>
    ''' Next advances the page, hovering Next switches the cursor, Close closes the host window and
    ''' Cancel goes to CancelPageDecider.
    ''' </summary>
    Private Sub addHandlers()

        AddHandler MainForm.nextPB.Click, AddressOf installationNext
        AddHandler MainForm.nextPB.MouseEnter, AddressOf buttonEnter
        AddHandler MainForm.nextPB.MouseLeave, AddressOf buttonLeave

        AddHandler MainForm.closePB.Click, AddressOf closeClick
        AddHandler MainForm.cancelPB.Click, AddressOf cancelClick

    End Sub

    Private Sub buttonEnter(sender As Object, e As EventArgs)

        MainForm.Cursor = Cursors.Hand

    End Sub

    Private Sub buttonLeave(sender As Object, e As EventArgs)

        MainForm.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The update page receives the host window and this executor so it can call back into both; it
    ''' is initialized before its panel is shown.
    ''' </summary>
    Private Sub loadFormUpdate()

        Dim installationUtil As New updater.installations
        Dim formUpdate As New FormUpdate
        Dim isNewInstallationDirNeeded As Boolean = False

        _currentForm = formUpdate
        formUpdate.MainForm = MainForm
        formUpdate.updateInstallerExecutor = Me
        formUpdate.formInitialize()

        resetAndAddPanelToMainForm(formUpdate.PanelChild, formUpdate)

    End Sub

    ''' <summary>
    ''' Compares only the text before the first dot of the installed and packaged versions. For
    ''' example, 3.1.5 and 3.2.10 both give "3" and match, while 2.9 and 3.0 do not.
    ''' </summary>
    Private Function doMajorVersionsMatch(ByVal appInfo As applicationInfo) As Boolean

        Dim isUpdate As Boolean = False
        Dim localIsnPath, localVersion, repairIsnPath, repairVersion As String
        Dim localVersionSplitted(), repairVerionSplitted() As String
        Dim repairVersionDataSet As New DataSet
        Dim appInfoFromReg As New appInfoFromRegistry
        Dim userCanUpdate As Boolean = False

        ''get the local version
        localIsnPath = Path.Combine(appInfo.getIntendedInstallationUtilityPath(), "setup.isn")
        repairIsnPath = Path.Combine(Application.StartupPath, "setup.isn")

        updater.encoder.getEncodedXMLFile(localIsnPath, repairVersionDataSet)
        localVersion = repairVersionDataSet.Tables("AppInfo").Rows(0).Item("version")
        localVersionSplitted = localVersion.Split(".")

        '' get the repair version 
        updater.encoder.getEncodedXMLFile(repairIsnPath, repairVersionDataSet)
        repairVersion = repairVersionDataSet.Tables("AppInfo").Rows(0).Item("version")
        repairVerionSplitted = repairVersion.Split(".")

        If localVersionSplitted(0) = repairVerionSplitted(0) Then
            userCanUpdate = True
        End If

        Return userCanUpdate

    End Function

    ''' <summary>
    ''' Returns True only when the user answers Yes to the notice. A missing file, a repair run, an
    ''' exception or a case that needs no notice returns False without asking.
    ''' </summary>
    Private Function informUserOfSubscription(ByVal appInfo As applicationInfo) As Boolean

        Dim userAccepted As Boolean = False

        Try

            'get the local version
            Dim intendedIsnPath = IO.Path.Combine(appInfo.getIntendedInstallationUtilityPath(), "setup.isn")
            Dim repairIsnPath = IO.Path.Combine(Application.StartupPath, "setup.isn")

            '' if this is the first time installing the application there is no local isn file to indicate the version
            If String.IsNullOrEmpty(intendedIsnPath) OrElse Not File.Exists(intendedIsnPath) Then
                ' No setup.isn in the intended Utility folder means nothing is installed there
                ' yet, so there is no notice.
                Return False
            End If

            '' do not tell the user about subscribe if repairing
            If appInfo IsNot Nothing AndAlso appInfo.isRepair Then Return False

            '' do not proceed if the repair isn file isn't there 
            If Not File.Exists(repairIsnPath) Then Return False

            '' make sure we have the needed *.dss file
            Dim dssFilePath = Path.Combine(appInfo.getIntendedInstallationPath, "UI/mcegold.dss")
            If Not File.Exists(dssFilePath) Then Return False

            '' folder is proper and correct version, repair traditional installation present
            Dim installedVersion As System.Version = Nothing, repairVersion As System.Version = Nothing, subscriptionVersion As Version = Nothing
            
            '' load the local version installed to determine which method to use for updating
            Dim installedVersionDs As New DataSet()
            updater.encoder.getEncodedXMLFile(intendedIsnPath, installedVersionDs)
            Dim installedVersionString As String = installedVersionDs.Tables("AppInfo").Rows(0).Item("version").ToString.Trim

            '' installing using full installer
            Dim repairVersionDs As New DataSet()
            updater.encoder.getEncodedXMLFile(repairIsnPath, repairVersionDs)
            Dim repairVersionString As String = repairVersionDs.Tables("AppInfo").Rows(0).Item("version").ToString.Trim

            '' determine if we are updating an traditional to traditional or traditional to subscription 
            Dim modeDS As New DataSet()
            updater.encoder.getEncodedXMLFile(dssFilePath, modeDS)
            Dim modeNum = modeDS.Tables("appmode").Rows(0).Item(0).ToString.Trim
            ' System.Version compares each part as a number, so 3.2.9 is below 3.2.10 even though
            ' it sorts higher as text. A malformed version string throws and ends in the Catch.
            installedVersion = New System.Version(installedVersionString)
            repairVersion = New System.Version(repairVersionString)
            subscriptionVersion = New Version("3.2.10")

            ' Example: installed 3.1.5, packaged 3.2.10 and a mode above 1 shows the notice; an
            ' installed 3.2.10 does not, since it is not below the threshold.
            If installedVersion < subscriptionVersion AndAlso repairVersion >= subscriptionVersion AndAlso modeNum > 1 Then
                '' if the user is updating from a trad to subscription, notify them of the change
                Dim userResponse As System.Windows.Forms.DialogResult = MessageBox.Show("Updating MCEGold to version 3.2.10 will change your" & vbCrLf &
                                                                                        "MCEGold Program to an Annual Subscription Software." & vbCrLf & vbCrLf &
                                                                                        "Do you want to continue?", "Subscription Notice", MessageBoxButtons.YesNo,
                                                                                        MessageBoxIcon.Warning)

                If userResponse = DialogResult.Yes Then
                    Return True
                Else
                    '' the user selected no so close the installer 
                    MainForm.Close()
                    Return False
                End If
            End If

        Catch
            Return False
        End Try

        Return userAccepted
    End Function

    ''' <summary>
    ''' Clearing first leaves exactly one page panel in the host window. The page object is recorded
    ''' as the host's currentForm.
    ''' </summary>
    Private Sub resetAndAddPanelToMainForm(ByVal childPanel As Panel, ByVal childForm As Object)

        MainForm.PanelChild.Controls.Clear()
        MainForm.PanelChild.Controls.Add(childPanel)
        MainForm.currentForm = childForm

    End Sub

#End Region
#Region "Button Clicks"

    Private Sub cancelClick()

        Dim cancel As New CancelPageDecider
        cancel.CancelUpdateInstallation(Me, MainForm)

    End Sub

    Private Sub closeClick()

        MainForm.Close()

    End Sub

#End Region

End Class
