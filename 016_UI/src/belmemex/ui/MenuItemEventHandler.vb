' Routes menu events to component methods through the main form's executeMethod. The click and
' select handlers read the sender late-bound, so it must expose eventType, tag, method and
' componentName. A handler ignores events whose eventType does not match its own. Before
' dispatching, the click handler checks component access from the tag and copies the main form's
' menu item references into the argument array. Site removal in Account Manager mode gets an extra
' role check and is followed by a tree refresh. The remaining handlers open the help PDF, the
' tutorial player or the About box.
Imports System.IO
Imports System.Xml.XPath
Imports belmemex.util

Namespace belmemex.ui

Public Class MenuItemEventHandler
    Private _mainForm As MainForm
    Private _makComponent As MakComponent

    Public Sub New(ByRef uiRef As MainForm, ByRef makComponents As MakComponent)
        _mainForm = uiRef
        _makComponent = makComponents
    End Sub

    Public Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim eventType As String = ""
            ' The same handler can be attached to items of either kind; an item whose eventType is
            ' not "click" is left to MenuItem_Select.
            If sender.eventType <> "click" Then Exit Sub

            If sender.tag IsNot Nothing Then
                ' A tag such as "COMP_ID=12" passes the lower-cased test, splits into
                ' {"COMP_ID","12"} and gives access id 12; a tag with no "=" throws and is caught
                ' below.
                If sender.tag.ToString.ToLower.StartsWith("comp_id") Then
                    Dim strArr() As String = sender.tag.ToString.Split("="c)
                    Dim id As String = strArr(1)

                    If _makComponent.checkComponentAccess(CShort(id), True) = False Then Exit Sub
                End If
            End If

            ' A VB array bound is its upper index, so with 3 menu references the array has indexes
            ' 0 to 3 and slot 3 stays Nothing.
            Dim newObjectArray(_mainForm.menuItemRefArrayList.Count) As Object
            For x As Integer = 0 To _mainForm.menuItemRefArrayList.Count - 1
                newObjectArray(x) = _mainForm.menuItemRefArrayList.Item(x)
            Next

            If sender.method = "pdmaremovesite" And (_mainForm.UIStartMode = UIMode.AccountManager) Then
                Dim agentds As New DataSet
                Dim belmemexAgentds As New DataSet
                Dim newObject As New Object
                newObject = _mainForm.getComponentRef("pdl")
                'used for listing the available agents
                agentds = newObject.getBelmeMexAgentList(_mainForm.activeSelection.agent.agent_uuid)
                belmemexAgentds = newObject.getBelmeMexAgentList

                ' The role comes from the first row returned for the active agent; an empty result
                ' throws and the removal is abandoned through the outer catch.
                Dim roletype As Integer = agentds.Tables("q_belmemex_belmemex_agent").Rows(0).Item("ag_role_type_code")
                If roletype <> UserRoleType.GlobalAdmin Then
                    'check for globaladmin
                    Dim asi_obj As New Object
                    asi_obj = _mainForm.getComponentRef("AccountManager")
                    ' A non-global-admin is blocked only if the AccountManager component exists
                    ' and reports a global admin; otherwise the removal goes ahead.
                    If asi_obj IsNot Nothing Then
                        If asi_obj.asi.hasGlobalAdmin = True Then
                            InformUser.Warning(MultiLang.Translate("Unable to remove site, contact your Global Administrator to perform this function."), MultiLang.Translate("Site Removal Error"))
                            Exit Sub
                        End If
                    End If
                End If
            End If

            _mainForm.executeMethod(sender.method, sender.componentName, newObjectArray)

            'refreshes the treeview within the account manager after a site/group is removed
            If sender.method = "pdmaremovesite" Then
                Dim returnObjects() As Object = {"site"}
                _mainForm.executeMethod("refresh", "AccountManager", returnObjects)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub MenuItem_Select(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim eventType As String = ""
            If sender.eventType <> "select" Then Exit Sub

            Dim newObjectArray(_mainForm.menuItemRefArrayList.Count) As Object
            For x As Integer = 0 To _mainForm.menuItemRefArrayList.Count - 1
                newObjectArray(x) = _mainForm.menuItemRefArrayList.Item(x)
            Next

            _mainForm.executeMethod(sender.method, sender.componentName, newObjectArray)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub ProductMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Using fileNameBrowser As New OpenFileDialog()
            Dim windowReturnInfo As DialogResult
            Dim dr As New DirectoryInfo(Windows.Forms.Application.StartupPath())
            ' With a startup path of "C:\App\bin" the dialog opens in "C:\App\help\MCEGold
            ' Manual".
            Dim strHelpDir As String = dr.Parent.FullName
            Dim filePath As String = IO.Path.Combine("help", "MCEGold Manual")
            Dim pdfLocation As String = IO.Path.Combine(strHelpDir, filePath)
            fileNameBrowser.Filter = "PDF Files(*.pdf)|*.pdf|All Files(*.*)|*.*"
            fileNameBrowser.Title = "Open PDF File"
            fileNameBrowser.InitialDirectory = pdfLocation

            Debug.Info("Help startup directory " & pdfLocation)
            windowReturnInfo = fileNameBrowser.ShowDialog()
            If (windowReturnInfo <> DialogResult.Cancel) Then
                If (fileNameBrowser.FileName <> "") Then
                    ' The chosen file opens in its associated program; a failure lands in the
                    ' catch, which suggests installing a PDF reader.
                    System.Diagnostics.Process.Start(fileNameBrowser.FileName)
                End If
            End If
            End Using
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Unable to open, verify you have a pdf reader installed"))
        End Try
    End Sub

    Public Sub TutorialMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strHelpDir As String = IO.Path.Combine(_mainForm.activeSelection.BasePath, "Help")
        Dim strMCETutorialExe As String = strHelpDir & IO.Path.DirectorySeparatorChar & "Player" & _
        IO.Path.DirectorySeparatorChar & "MCEGold Tutorial.exe"

        Dim windowReturnInfo As DialogResult
        ' A tag of "Intro" gives "<BasePath>\Help\Tutorials\Intro\Intro.avi", passed in quotes to
        ' the player.
        Dim strMpegFile As String = strHelpDir & IO.Path.DirectorySeparatorChar & "Tutorials" & _
        IO.Path.DirectorySeparatorChar & sender.tag & IO.Path.DirectorySeparatorChar & sender.tag & ".avi"

        Shell(strMCETutorialExe & " " & Chr(34) & strMpegFile & Chr(34), AppWinStyle.NormalFocus)
    End Sub

    Public Sub AboutMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _aboutBoxForm As New AboutBox()
        _aboutBoxForm.formInitialize(_mainForm.Licensing)
        Dim strServicePackVersion As String = ""
        ' The suffix is added only when the value is present and non-empty; for example "5.1", SP
        ' "2" and no SR give "Version: 5.1 SP 2".
        If _mainForm.Licensing.ServicePackVersion IsNot Nothing Then If _mainForm.Licensing.ServicePackVersion <> "" Then strServicePackVersion = " SP " & _mainForm.Licensing.ServicePackVersion
        Dim strSpecialReleaseVersion As String = ""
        If _mainForm.Licensing.SpecialReleaseVersion IsNot Nothing Then If _mainForm.Licensing.SpecialReleaseVersion <> "" Then strSpecialReleaseVersion = " SR " & _mainForm.Licensing.SpecialReleaseVersion
        _aboutBoxForm.Version.Text = MultiLang.Translate("Version: ") & _mainForm.UIVersion & strServicePackVersion & strSpecialReleaseVersion
        _aboutBoxForm.SetActivatedTechLabel(_mainForm.activeSelection.TechComponent.Tables)
        _aboutBoxForm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        _aboutBoxForm.Dispose()
    End Sub
End Class
End Namespace
