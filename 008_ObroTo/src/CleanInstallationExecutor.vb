' Runs a clean installation as a chain of page forms, all shown in MainForm.PanelChild. Each
' loader creates its page, records it with setPage and swaps its panel in. nextClick then uses
' _currentPage to choose the next loader. The file transfer runs in line on the UI thread. Once it
' returns, MainForm._cancel decides whether the final page is the completion page or the cancel
' page.
Imports System.IO

''' <summary>
''' Drives a clean installation through its pages on the main form, as UpdateInstallationExecutor
''' drives an update: licence agreement, licence key, installation path, missing prerequisites
''' (only when some are missing), file transfer, then the completion page. Next moves on; Cancel asks
''' through CancelPageDecider; Close ends the installer.
''' </summary>
Public Class CleanInstallationExecutor

    Public MainForm As ObroTo
    Public appInfo As applicationInfo
    ''' <summary>
    ''' nextClick branches only on this field, so every loader has to set it through setPage before
    ''' Next can be clicked again.
    ''' </summary>
    Public _currentPage As currentPage
    ''' <summary>
    ''' Holds the same page form as MainForm.currentForm; resetAndAddPanelToMainForm keeps the two
    ''' in step.
    ''' </summary>
    Public _currentForm As Object

    ''' <summary>
    ''' installationComplete is used for both the Complete and the Cancelled page, and nextClick has
    ''' no case for it.
    ''' </summary>
    Public Enum currentPage
        licenseAgreement
        licenseKey
        selectInstallationPath
        formInstallations
        fileTransfer
        installationComplete
    End Enum

    Public Sub runCleanInstallLogic()

        ' Each call adds another set of handlers, so calling this a second time would run every
        ' click handler twice.
        AddHandler MainForm.nextPB.Click, AddressOf nextClick
        AddHandler MainForm.cancelPB.Click, AddressOf cancelClick
        AddHandler MainForm.closePB.Click, AddressOf closeClick
        loadLicenseAgreement()

    End Sub

    ''' <summary>
    ''' The child form's panel is hosted in the main form, and currentForm records which form owns it.
    ''' </summary>
    Public Sub resetAndAddPanelToMainForm(ByVal childPanel As Panel, ByVal childForm As Object)

        ' Clearing first leaves only the new page's panel in the host.
        MainForm.PanelChild.Controls.Clear()
        MainForm.PanelChild.Controls.Add(childPanel)
        MainForm.currentForm = childForm
        _currentForm = childForm

    End Sub

    Private Sub setPage(ByVal page As currentPage, ByVal pageName As String)

        _currentPage = page
        MainForm._pageName = pageName
        ' With an application name of X and the page "License Key", the title becomes "X
        ' Installation - License Key".
        MainForm.Text = MainForm.getApplicationInstallationName & " Installation - " & pageName

    End Sub

#Region "Pages"

    Private Sub loadLicenseAgreement()

        Dim agreement As New LicenseAgreement
        agreement.MainForm = MainForm
        setPage(currentPage.licenseAgreement, "License Agreement")
        resetAndAddPanelToMainForm(agreement.PanelChild, agreement)
        agreement.formInitialize()

    End Sub

    Private Sub loadLicenseKey()

        Dim formLK As New FormLicenseKey
        formLK.MainForm = MainForm
        ' Next stays hidden on this page until loadSelectInstallationPath makes it visible again.
        MainForm.nextPB.Visible = False
        setPage(currentPage.licenseKey, "License Key")
        resetAndAddPanelToMainForm(formLK.PanelChild, formLK)

    End Sub

    Private Sub loadSelectInstallationPath()

        Dim formPath As New FormSelectInstallationPath
        formPath.MainForm = MainForm
        setPage(currentPage.selectInstallationPath, "Installation Path")
        resetAndAddPanelToMainForm(formPath.PanelChild, formPath)
        formPath.formInitialize()
        MainForm.nextPB.Visible = True

    End Sub

    Private Sub loadFormInstallations()

        Dim formInstall As New FormInstallations
        formInstall.MainForm = MainForm
        setPage(currentPage.formInstallations, "Component Installation")
        resetAndAddPanelToMainForm(formInstall.PanelChild, formInstall)
        ' Next is hidden while the component installation page is shown.
        MainForm.nextPB.Visible = False
        formInstall.formInitialize(MainForm._appInfo, MainForm._licenseKeyInfo)

    End Sub

    Private Sub loadFileTransfer()

        Dim transfer As New FormFileTransfer
        transfer.MainForm = MainForm
        setPage(currentPage.fileTransfer, "File Transfer")
        resetAndAddPanelToMainForm(transfer.PanelChild, transfer)
        MainForm.nextPB.Visible = False
        ' Lets the File Transfer page paint before beginTransfer runs on this same thread.
        Application.DoEvents()
        transfer.beginTransfer()
        ' MainForm._cancel is read only after beginTransfer returns; when it is True, the cancel
        ' page is shown instead of the completion page.
        loadCompletionOrCancel(Not MainForm._cancel)

    End Sub

    Private Sub loadCompletionOrCancel(ByVal transferred As Boolean)

        If Not transferred Then
            Dim cancelForm As New FormCancelPage
            cancelForm.MainForm = MainForm
            ' The cancel page also sets installationComplete, so a later Next click matches no
            ' case and does nothing.
            setPage(currentPage.installationComplete, "Cancelled")
            resetAndAddPanelToMainForm(cancelForm.PanelChild, cancelForm)
            cancelForm.formInitialize()
        Else
            Dim formComplete As New FormInstallationComplete
            setPage(currentPage.installationComplete, "Complete")
            resetAndAddPanelToMainForm(formComplete.PanelChild, formComplete)
            Dim finalizer As New FinalizeInstallation(MainForm, formComplete)
            finalizer.finishInstallationProcess(False, MainForm._appInfo.isComponentInstall)
        End If
        ' Next and Cancel are hidden, and Close takes Cancel's place, so Close is the only button
        ' left.
        MainForm.nextPB.Visible = False
        MainForm.cancelPB.Visible = False
        MainForm.closePB.Location = MainForm.cancelPB.Location
        MainForm.closePB.Visible = True

    End Sub

#End Region

#Region "Button Clicks"

    ''' <summary>
    ''' The prerequisites page is shown only when some component is missing for the key's mode and model.
    ''' </summary>
    Private Sub nextClick(sender As Object, e As EventArgs)

        Select Case _currentPage
            Case currentPage.licenseAgreement
                loadLicenseKey()
            Case currentPage.licenseKey
                loadSelectInstallationPath()
            Case currentPage.selectInstallationPath
                ' This FormInstallations is used only to count the missing components;
                ' loadFormInstallations creates its own instance.
                Dim formInstall As New FormInstallations
                formInstall.MainForm = MainForm
                ' A count above zero shows the prerequisites page; a count of zero goes straight
                ' to the file transfer.
                If formInstall.getInstallCount(MainForm._licenseKeyInfo, MainForm._appInfo, Nothing, False) > 0 Then
                    loadFormInstallations()
                Else
                    loadFileTransfer()
                End If
            Case currentPage.formInstallations
                loadFileTransfer()
        End Select

    End Sub

    Private Sub cancelClick(sender As Object, e As EventArgs)

        Dim cancel As New CancelPageDecider
        ' The executor and the main form are passed to CancelPageDecider, which handles the cancel
        ' request.
        cancel.CancelCleanInstallation(Me, MainForm)

    End Sub

    Private Sub closeClick(sender As Object, e As EventArgs)

        MainForm.Close()

    End Sub

#End Region

End Class
